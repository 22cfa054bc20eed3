/*
 * Lets a color be edited in a cell element by typing a color name or hex digits into a hosted text
 * box, or by choosing from a lazily created tabbed drop-down. On entering edit mode, the text box
 * is parented into the element and filled with the current color's name. Key-up, leave, drop-down
 * and exit all run the text through ColorFromString and write the result to Value, which requires
 * edit mode and raises the value-changed event. The edited color, the default color and three
 * per-tab appearance holders are shared state read by the element and by designer serialization.
 * F4 toggles the drop-down and Escape closes it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel;
using System.Security.Permissions;

// Resource file support for localized strings.
using Infragistics.Shared;

namespace Infragistics.Win
{
	/// <summary>
	/// EmbeddableEditor class for rendering colors
	/// </summary>
	public class ColorPickerEditor : EmbeddableEditorBase, IEmbeddableTextBoxListener
	{
		#region Private Members

		/// <summary>
		/// Occurs when the Text of the Editors Control has changed.
		/// </summary>
		public event EventHandler TextChanged;
		/// <summary>
		/// Fixed baseline compared by the ShouldSerialize methods and restored by the Reset
		/// methods, so only colors that differ from the control color are persisted.
		/// </summary>
		private readonly System.Drawing.Color originalColor = System.Drawing.SystemColors.Control;
		/// <summary>
		/// Used when Value is set to DBNull, and also when the text box is emptied in OnKeyUp or
		/// OnLeave.
		/// </summary>
		private System.Drawing.Color defaultColor = System.Drawing.SystemColors.Control;
		/// <summary>
		/// Backing store shared by Value and Color, and passed as the fallback to ColorFromString,
		/// so unparsable text leaves it unchanged.
		/// </summary>
		private System.Drawing.Color color = System.Drawing.SystemColors.Control;
		/// <summary>
		/// Created on first use by the TabbedColorPicker property and disposed in OnDispose.
		/// </summary>
		private Infragistics.Win.TabbedColorPicker colorPicker = null;

		// The edit control we host for EmbeddableTexBoxes
		private EmbeddableTextBox textBox = null;
		
		/// <summary>
		/// Each holder stays null until its tab appearance is read or assigned, which is why the
		/// Has properties check for null before asking HasAppearance.
		/// </summary>
		private AppearanceHolder systemAppearanceHolder = null;
		private AppearanceHolder webAppearanceHolder = null;
		private AppearanceHolder customAppearanceHolder = null;

		/// <summary>
		/// Cached so the same delegate instance is attached to the text box each time it is
		/// created.
		/// </summary>
		private MouseEventHandler textBoxMouseDownEventHandler = null;
		private EventHandler		textBoxTextChangedEventHandler = null;
		#endregion Private Members

		#region Constructor
		/// <summary>
		/// Creates a new instance of a color picker editor
		/// </summary>
		public ColorPickerEditor() : base()
		{
		}

		/// <summary>
		///Creates a new instance of a color picker editor with the specified owner
		/// </summary>
		/// <param name="defaultOwner"></param>
		public ColorPickerEditor(EmbeddableEditorOwnerBase defaultOwner)
		: base(defaultOwner)
		{
		}
		#endregion Constructor
		#region Base Class Overrides
		/// <summary>
		/// Called after the ElementBeingEdited exits edit mode.  The editor should detach the embedded control from the element, if appropriate.
		/// </summary>
		protected override void OnAfterExitEditMode( )
		{
			// Disassociate the edit control from the element and hide it.
			this.TextBox.Parent = null;
			// After it is detached, the box is also hidden, so it never shows outside an element
			// being edited.
			this.TextBox.Visible = false;			

			base.OnAfterExitEditMode();
		}

		/// <summary>
		/// Called after the ElementBeingEdited has entered edit mode.  The editor should put the edit control back in the element being edited.
		/// </summary>
		protected override void OnAfterEnterEditMode()
		{
			// If the ElementBeingEdited is NOT being edited in VisualStudio's Designer...
			if ( !this.ElementBeingEdited.Owner.DesignMode )
			{
				// Parent the edit control back into the element.
				this.TextBox.Parent = this.ElementBeingEdited.Control;

				EmbeddableTextBox textBox = this.TextBox;
                // The element's children are dirtied before the text box is initialized against
                // the element.
                this.ElementBeingEdited.DirtyChildElements(false);
				// The box is initialized against the element being edited before its text is set.
				textBox.Initialize( this.ElementBeingEdited );
				textBox.AutoSize = true;

				// Configure the edit control based on the current editor
				// state and conditions.
				this.color = ((EmbeddableColorPickerUIElement)ElementBeingEdited).GetColorValue(true);
				// The displayed text comes from the element's current color through GetColorName,
				// so the box shows a name rather than the raw text the user last typed.
				textBox.Text = ((EmbeddableColorPickerUIElement)ElementBeingEdited).GetColorName(((EmbeddableColorPickerUIElement)ElementBeingEdited).GetCurrentColor());
			}

			base.OnAfterEnterEditMode();
		}

		/// <summary>
		/// Called before the element being edited exits edit mode.
		/// </summary>
		/// <param name="cancel">Indicates if we should proceed with the exit edit mode.</param>
		/// <param name="forceExit">Indicates to force an exit, if possible.</param>
		/// <param name="applyChanges">Indicates to commit edits, if appropriate.</param>
		protected override void OnBeforeExitEditMode( ref bool cancel, bool forceExit, bool applyChanges )
		{
			// If we are not going to cancel...
			if ( !cancel )
			{
                // The typed text is committed before base exit processing. Unparsable text falls
                // back to this.color, so a bad entry keeps the last good color.
                this.Value = this.ColorFromString(this.TextBox.Text, this.color);

				this.ElementBeingEdited.DirtyChildElements();
			}

			base.OnBeforeExitEditMode( ref cancel, forceExit, applyChanges );
		}

		/// <summary>
		/// Called when the user releases a key.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected override void OnOwnerKeyUp( object sender, System.Windows.Forms.KeyEventArgs e )
		{   
            // Empty text also yields this.color here, because ColorFromString returns its fallback
            // for an empty string. OnKeyUp instead maps empty text to DefaultColor.
            Color value = this.ColorFromString(this.TextBox.Text, this.color);

            // Value is written only when the color actually changed, because every Value set
            // raises the value-changed event.
            if (!value.Equals(this.Value))
            {
                this.Value = value;
                this.ElementBeingEdited.DirtyChildElements();
            }

			base.OnOwnerKeyUp( sender, e );
		}		
		
		/// <summary>
		/// Called when the editor get disposed.
		/// </summary>
		protected override void OnDispose()
		{
			// The picker and the text box are disposed and nulled, and the TextBox getter's
			// Disposed check stops the box from being recreated afterwards.
			if ( this.colorPicker != null )
			{
				this.colorPicker.Dispose();
				this.colorPicker = null;
			}

			if ( this.textBox != null )
			{
				this.textBox.Dispose();
				this.textBox = null;
			}
			
			this.systemAppearanceHolder = null;
			this.webAppearanceHolder = null;
			this.customAppearanceHolder = null;

			base.OnDispose();
		}

		/// <summary>
		/// Determines whether this editor can render the specified type.
		/// </summary>
		/// <param name="type">Type we want to know if this editor can render.</param>
		/// <returns>True if this editor can render the specified type, False otherwise.</returns>
		public override bool CanEditType( System.Type type )
		{
			if ( type != null )
			{
				// If it's a Color, we definitely handle it.
				if ( typeof( System.Drawing.Color ) == type )
					return true;

				// Check to see if the given type has a TypeConverter that
				// converts to Color.
				System.ComponentModel.TypeConverter typeConverter = 
					System.ComponentModel.TypeDescriptor.GetConverter( type );

				// Besides Color itself, any type whose TypeDescriptor converter reports that it
				// can convert to Color is accepted.
				if ( typeConverter != null && typeConverter.CanConvertTo( typeof( System.Drawing.Color ) ) )
					return true;
			}

			return false;
		}

		/// <summary>
		/// Gets whether the edit control can have input focus.
		/// </summary>
		public override bool CanFocus
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Returns true if this EmbeddableEditorBase can draw the passed in type, false otherwise.
		/// </summary>
		/// <param name="type">The type that this EmbeddableEditorBase is checking to see if it can draw.</param>
		/// <returns>true if this EmbeddableEditorBase can draw the passed in type, false otherwise.</returns>
		public override bool CanRenderType( System.Type type )
		{
			if ( type != null )
			{
				// If it's a Color, we definitely handle it.
				if ( typeof( System.Drawing.Color ) == type )
					return true;

				// Check to see if the given type has a TypeConverter that
				// converts to Color.
				System.ComponentModel.TypeConverter typeConverter = 
					System.ComponentModel.TypeDescriptor.GetConverter( type );

				if ( typeConverter != null && typeConverter.CanConvertTo( typeof( System.Drawing.Color ) ) )
					return true;
			}

			return false;
		}

		/// <summary>
		/// Sets the input focus to the edit control if it can be focused.
		/// </summary>
		/// <returns>True if the focus was set, False otherwise.</returns>
		public override bool Focus()
		{
			// We can't set the focus if we're not in edit mode.
			if ( !this.IsInEditMode )
				return false;

			// Focus is only forwarded to the text box in edit mode, because outside it the box is
			// not parented into any element.
			return this.TextBox.Focus();
		}

		/// <summary>
		/// Gets whether the edit control has the input focus.
		/// </summary>
		public override bool Focused
		{
			get
			{
				if ( !this.IsInEditMode )
					return false;

				return this.TextBox.Focused;
			}
		}

		/// <summary>
		/// The list of custom colors to show as part of the ColorPickerEditor.
		/// </summary>
		public CustomColor[] CustomColors 
		{
			get
			{
				// Reading or writing CustomColors creates the drop-down picker if it does not
				// exist yet.
				return this.TabbedColorPicker.CustomColors;
			}
			set
			{
				this.TabbedColorPicker.CustomColors = value;
			}	
		}

		/// <summary>
		/// Returns the type of EmbeddableUIElementBase which this EmbeddableEditorBase will return from its GetEmbeddableElement method.
		/// </summary>
		/// <returns>The type of EmbeddableUIElementBase which this EmbeddableEditorBase will return from its GetEmbeddableElement method.</returns>
		public override System.Type GetEmbeddableElementType()
		{
			return typeof( EmbeddableColorPickerUIElement );
		}

		/// <summary>
		/// Returns an EmbeddableUIElementBase object that can be used to render the value.
		/// </summary>
		/// <param name="parentElement">Element to which the returned element will be parented.</param>
		/// <param name="owner">EmbeddableEditorOwnerBase and owner for the returned element.</param>
		/// <param name="ownerContext">Owner context for the returned element.</param>
		/// <param name="includeEditElements">Whether the element should include those button elements associated with the edit state of the value.</param>
		/// <param name="reserveSpaceForEditElements">Whether the element should reserve space for the element even when not in edit mode. This is useful for maintaining alignment within a sorted/filtered list.</param>
		/// <param name="drawOuterBorders">Whether the element should draw outer borders.</param>
		/// <param name="isToolTip">Whether the element is being used to render a valuetip, as opposed to a cell.</param>
		/// <param name="previousElement">Previous element to use if possible when creating the returned element.</param>
		/// <returns></returns>
		public override EmbeddableUIElementBase GetEmbeddableElement(UIElement parentElement, EmbeddableEditorOwnerBase owner, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip, EmbeddableUIElementBase previousElement)
		{
			EmbeddableColorPickerUIElement previousButtonElement = null;
			// previousButtonElement is set only when the previous element is exactly an
			// EmbeddableColorPickerUIElement, not a subclass.
			if ( previousElement != null && previousElement.GetType() == typeof(EmbeddableColorPickerUIElement) )
				previousButtonElement = previousElement as EmbeddableColorPickerUIElement;

			// The element currently being edited is always reused and re-initialized, so the text
			// box parented into it stays attached.
			if ( previousElement != null && this.ElementBeingEdited == previousElement )
			{
				previousElement.Initialize(owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip);
				return ( previousElement as EmbeddableColorPickerUIElement );
			}

			// Any other previous color picker element is reused only when it already sits under
			// the same parent. Otherwise a new element is built.
			if ( previousButtonElement != null && previousButtonElement.Parent == parentElement && previousElement is EmbeddableColorPickerUIElement )
			{                                      
				previousElement.Initialize(owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip);
				return ( previousElement as EmbeddableColorPickerUIElement );
			}

			return new EmbeddableColorPickerUIElement(
				parentElement, owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip);
		}
        
		/// <summary>
		/// Gets the extent of the embeddable editor.
		/// </summary>
		/// <param name="owner">Owner of the element for which we'll return a size</param>
		/// <param name="ownerContext">Owner context of the element for which we'll return a size</param>
		/// <param name="valueOnly">Whether we should return a size for the value only region of the element</param>
		/// <param name="full">Whether we should return a 'full' size (as if in edit mode and the row were active) of the cell, as opposed to the 'entry'/unselected size</param>
		/// <param name="includeBorders">Whether we should include the outer borders in the size. May be ignored if the value doesn't have any outer borders</param>
		/// <returns></returns>
		public override System.Drawing.Size GetSize(EmbeddableEditorOwnerBase owner, object ownerContext, bool valueOnly, bool full, bool includeBorders)
		{
			// While editing, the element's own minimum size is reported.
			if ( ElementBeingEdited != null )    
				return ((EmbeddableColorPickerUIElement)ElementBeingEdited).GetMinimumSize();

			// Otherwise, return a reasonable default
			return new Size(65,0);                 
		}


		/// <summary>
		/// Determines if the specified keyboard input should be handled by the editor embedded in a ValueList
		/// </summary>
		/// <param name="keyData"></param>
		/// <returns></returns>
		public override bool IsInputKey( Keys keyData )
		{
			// In edit mode every key except Tab is claimed as input, so Tab can still move focus
			// out of the editor.
			if( IsInEditMode && keyData != Keys.Tab )
			{
				return true;
			}

			return false;
		}

		/// <summary>
		/// Gets whether the value currently in the edit control is valid.
		/// </summary>
		public override bool IsValid
		{
			get
			{
				// Outside edit mode this throws. Inside edit mode any text counts as valid,
				// because unparsable text falls back to the current color instead of failing.
				if ( !this.IsInEditMode )
					throw new NotSupportedException( StringResources.GetString( "LE_NotSupportedException_5" ) );

				return true;
			}
		}

		/// <summary>
		/// Gets or sets the value being edited by this Embeddable editor.
		/// </summary>
		public override object Value
		{
			get
			{
				if ( !this.IsInEditMode )
					throw new NotSupportedException( StringResources.GetString( "LE_NotSupportedException_5" ) );

				return this.color;
			}

			set
			{
				if ( !this.IsInEditMode )
					throw new NotSupportedException( StringResources.GetString( "LE_NotSupportedException_5" ) );

				// DBNull maps to DefaultColor. Any other value must be a Color, or the cast
				// throws.
				if ( value == System.DBNull.Value )
					this.color = this.defaultColor;
				else
					this.color = (System.Drawing.Color)value;

				// The event is raised on every set, even when the color is unchanged. The Color
				// setter and the key handlers filter out unchanged colors before calling this.
				this.RaiseValueChangedEvent();
			}
		}

		/// <summary>
		/// Property that can be used to get the string the editor is currently using for editing.
		/// </summary>
		public override string CurrentEditText
		{
			get
			{
				// This is built from the committed color's Name, not from the text box. While a
				// typed entry is unparsed, the previous color's name is returned.
				return this.Color.Name;
			}
		}		
		#endregion Base Class Overrides 
				
		#region Appearance Properties
		/// <summary>
		/// The <see cref="Appearance"/> for the tab containing the predefined system colors.
		/// </summary>
		public AppearanceBase SystemColorTabAppearance
		{
			get
			{
				// The holder is created lazily and hooked to SubObjectPropChangeHandler, so later
				// edits to the returned appearance are reported.
				if ( this.systemAppearanceHolder == null )
				{
					this.systemAppearanceHolder = new AppearanceHolder();
					this.systemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.systemAppearanceHolder.Appearance;
			}

			set
			{
				// The holder is updated only if it is missing, has no appearance, or holds a
				// different object. Assigning the appearance it already holds does nothing.
				if ( this.systemAppearanceHolder == null
					|| !this.systemAppearanceHolder.HasAppearance
					|| value != this.systemAppearanceHolder.Appearance )
				{
					if ( this.systemAppearanceHolder == null )
					{
						this.systemAppearanceHolder = new AppearanceHolder();
						this.systemAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.systemAppearanceHolder.Appearance = value;

					// All three tab appearances report the same Appearance property id, so a
					// listener cannot tell which tab changed.
					this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// The <see cref="Appearance"/> for the tab containing the predefined web colors.
		/// </summary>
		public AppearanceBase WebColorTabAppearance
		{
			get
			{
				if ( this.webAppearanceHolder == null )
				{
					this.webAppearanceHolder = new AppearanceHolder();
					this.webAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.webAppearanceHolder.Appearance;
			}

			set
			{
				if ( this.webAppearanceHolder == null
					|| !this.webAppearanceHolder.HasAppearance
					|| value != this.webAppearanceHolder.Appearance )
				{
					if ( this.webAppearanceHolder == null )
					{
						this.webAppearanceHolder = new AppearanceHolder();
						this.webAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.webAppearanceHolder.Appearance = value;

					this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// The <see cref="Appearance"/> for the tab containing the custom colors.
		/// </summary>
		public AppearanceBase CustomColorTabAppearance
		{
			get
			{
				if ( this.customAppearanceHolder == null )
				{
					this.customAppearanceHolder = new AppearanceHolder();
					this.customAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.customAppearanceHolder.Appearance;
			}

			set
			{
				if ( this.customAppearanceHolder == null
					|| !this.customAppearanceHolder.HasAppearance
					|| value != this.customAppearanceHolder.Appearance )
				{
					if ( this.customAppearanceHolder == null )
					{
						this.customAppearanceHolder = new AppearanceHolder();
						this.customAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.customAppearanceHolder.Appearance = value;

					this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );
				}
			}
		}
		
		/// <summary>
		/// Returns a value indicating whether the system color tab has an <see cref="Appearance"/> object.
		/// </summary>
		public bool HasSystemColorTabAppearance
		{
			get
			{
				return ( this.systemAppearanceHolder != null ) && this.systemAppearanceHolder.HasAppearance;
			}
		}	
	
		/// <summary>
		/// Returns a value indicating whether the web color tab has an <see cref="Appearance"/> object.
		/// </summary>
		public bool HasWebColorTabAppearance
		{
			get
			{
				return ( this.webAppearanceHolder != null ) && this.webAppearanceHolder.HasAppearance;
			}
		}	
		/// <summary>
		/// Returns a value indicating whether the custom color tab has an <see cref="Appearance"/> object.
		/// </summary>
		public bool HasCustomColorTabAppearance
		{
			get
			{
				return ( this.customAppearanceHolder != null ) && this.customAppearanceHolder.HasAppearance;
			}
		}	

		#endregion Appearance Properties

		#region Other Properties

		/// <summary>
		/// Determines if the Default Value should be serialized.
		/// </summary>
		/// <returns></returns>
		public bool ShouldSerializeDefaultColor()
		{
			// The default color is persisted only when it differs from the control color it starts
			// as.
			return !this.originalColor.Equals( this.DefaultColor );
		}

		/// <summary>
		/// Determines if the Value of the editor should be serialized.
		/// </summary>
		/// <returns></returns>
		public bool ShouldSerializeColor()
		{
			// Reads Color, which returns the backing field directly, so this check works outside
			// edit mode.
			return !this.originalColor.Equals( this.Color );
		}

		/// <summary>
		/// Resets the default value to the original color.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetDefaultColor()
		{
			this.DefaultColor = this.originalColor;
		}

		/// <summary>
		/// Resets the Color to the original color.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetColor()
		{
			// In edit mode this goes through the Color setter, which calls Value only when the
			// color differs. Outside edit mode, where Value throws, the field is set directly.
			if ( this.IsInEditMode )
				this.Color = this.originalColor;
			else
				this.color = this.originalColor;
            // The element is repainted only when one is being edited.
            if (this.ElementBeingEdited != null)
                this.ElementBeingEdited.DirtyChildElements();
		}

		/// <summary>
		/// Returns a bool value indicating whether the Appearance for the SystemColorTabAppearance is set.
		/// </summary>
		public bool ShouldSerializeSystemColorTabAppearance()
		{
			// A tab appearance is serialized only if its holder exists, holds an appearance, and
			// the holder itself reports something worth writing.
			return this.HasSystemColorTabAppearance && this.systemAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Returns a bool value indicating whether the Appearance for the WebColorTabAppearance is set.
		/// </summary>
		public bool ShouldSerializeWebColorTabAppearance()
		{
			return this.HasWebColorTabAppearance && this.webAppearanceHolder.ShouldSerialize();
		}
		/// <summary>
		/// Returns a bool value indicating whether the Appearance for the CustomColorTabAppearance is set.
		/// </summary>
		public bool ShouldSerializeCustomColorTabAppearance()
		{
			return this.HasCustomColorTabAppearance && this.customAppearanceHolder.ShouldSerialize();
		}

		/// <summary>
		/// Resets the SystemColorTabAppearance to its default values.  SystemColorTabAppearance will be removed if currently set.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetSystemColorTabAppearance()
		{
			if ( this.HasSystemColorTabAppearance )
			{
				// Resetting a holder that was never given an appearance raises no notification.
				this.systemAppearanceHolder.Reset();
				this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );
			}
		}	

		/// <summary>
		/// Resets the WebColorTabAppearance to its default values.  WebColorTabAppearance will be removed if currently set.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetWebColorTabAppearance()
		{
			if ( this.HasWebColorTabAppearance )
			{
				this.webAppearanceHolder.Reset();
				this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );
			}
		}	
		/// <summary>
		/// Resets the CustomColorTabAppearance to its default values.  Appearance will be removed if currently set.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public void ResetCustomColorTabAppearance()
		{
			if ( this.HasCustomColorTabAppearance )
			{
				this.customAppearanceHolder.Reset();
				this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );
			}
		}	
		#endregion Other Properties

		#region Public Properties

		/// <summary>
		/// Gets or sets the value being edited by this Embeddable editor.
		/// </summary>
		public System.Drawing.Color Color
		{
			get
			{
				return this.color;
			}

			set
			{
				// The comparison avoids redundant value-changed events. Because Value requires
				// edit mode, assigning a different color outside edit mode throws
				// NotSupportedException.
				if ( this.color != value )
					this.Value = value;
			}
		}

		/// <summary>
		/// Gets or sets the 'default' color - the one that will surface in the edit control when the user hits the DEL key, or when the edit control text is an empty string (and, in the case of combos, when validation is on).
		/// </summary>
		public System.Drawing.Color DefaultColor
		{
			get
			{
				return this.defaultColor;
			}

			set
			{
				// Changing the default neither alters the current color nor raises a notification.
				// It is only consulted on the next DBNull or empty-text input.
				this.defaultColor = value;                 
			}
		}

        internal Infragistics.Win.TabbedColorPicker TabbedColorPicker
        {
            get
            {
                if ( this.colorPicker == null )
				{
					this.colorPicker = new Infragistics.Win.TabbedColorPicker();
					// The handler is attached once, when the picker is created, so mouse-ups on a
					// swatch can close the drop-down.
					this.colorPicker.MouseUpOnColor += new MouseEventHandler(colorPicker_MouseUpOnColor);
				}

                return this.colorPicker;
            }
        }

        private void colorPicker_MouseUpOnColor(object sender, MouseEventArgs e)
        {
            // Only a left-button release on a swatch while an element is being edited closes the
            // drop-down.
            if (this.ElementBeingEdited != null && e.Button == MouseButtons.Left)
                DropDownManager.CloseDropDown(this.ElementBeingEdited.Control);
        }
        
        #endregion Public Properties 
				
		#region Internal Properties
		/// <summary>
		/// Internal property to return text box instance, creating a new one if necessary (ALWAYS use this internal property to reference the textbox, so we can lazily create it!).
		/// </summary>
		internal EmbeddableTextBox TextBox
		{
			get
			{
                // After disposal this returns null instead of recreating the box, so callers that
                // run after OnDispose get null.
                if ( this.textBox == null && !this.Disposed )
				{  
					try
					{
						// Creating the permission-aware text box needs an asserted unmanaged-code
						// permission. If the assert or the creation throws, the catch falls back
						// to a plain EmbeddableTextBox.
						SecurityPermission permission = new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
						permission.Assert();

						this.textBox = new EmbeddableTextBoxWithUIPermissions();
					}
					catch (Exception)
					{

						// Actually create the textbox.
						this.textBox = new EmbeddableTextBox();
					}
					finally
					{
					
						// Hook up to its events.
						this.textBox.MouseDown += this.TextBoxMouseDownEventHandler;
						// This runs in the finally block, so the handlers, visibility and border
						// are applied whichever text box was created.
						this.textBox.TextChanged += this.TextBoxTextChangedEventHandler;
						
						// Get the editCtrl ready for hosting in the owner.
						this.textBox.Visible = false;
						// The box starts hidden and borderless. OnAfterEnterEditMode parents it
						// into the element, and the element supplies the border.
						this.textBox.BorderStyle = BorderStyle.None;
					}
				}

				return this.textBox;
			}
		}
		/// <summary>
		/// Refreshes the edit text.
		/// </summary>
		public void RefreshEditText()
		{
			if ( this.ElementBeingEdited != null)
			{
				EmbeddableColorPickerUIElement colorPickerElement = (EmbeddableColorPickerUIElement)this.ElementBeingEdited;
				// The text is rewritten to the name of the element's current color, which replaces
				// whatever the user typed with the canonical name.
				this.TextBox.Text = colorPickerElement.GetColorName( colorPickerElement.GetCurrentColor() );
			}
		}
		#endregion Internal Properties 
		
		#region Private Properties
		
		private MouseEventHandler TextBoxMouseDownEventHandler
		{
			get
			{
				if ( this.textBoxMouseDownEventHandler == null )
				{
					// Built once and reused, so the handler attached to the box is always the same
					// delegate instance.
					this.textBoxMouseDownEventHandler = new MouseEventHandler(ColorPickerEditor_OnTextBoxMouseDown);
				}
				return this.textBoxMouseDownEventHandler;
			}
		}
		private EventHandler TextBoxTextChangedEventHandler
		{
			get
			{
				if ( this.textBoxTextChangedEventHandler == null )
				{
					this.textBoxTextChangedEventHandler = new EventHandler(this.OnTextBoxTextChanged);
				}
				return this.textBoxTextChangedEventHandler;
			}
		}
		#endregion Private Properties 

		#region Events
		private void ColorPickerEditor_OnTextBoxMouseDown(object sender, MouseEventArgs e)
		{		
			// A click in the text box is reported as a mouse-down on the element being edited.
			this.ElementBeingEdited.RaiseMouseDownEvent( this.ElementBeingEdited, e, true );
		}
		private void OnTextBoxTextChanged(object sender, EventArgs e)
		{
			// TextChanged is raised with this editor as sender for every change in the text box,
			// including programmatic ones such as RefreshEditText.
			if (this.TextChanged != null)
				this.TextChanged(this, new EventArgs());
		}
		#endregion Events 

		#region IEmbeddableTextBoxListener Implementation and Parent Process Key

		/// <summary>
		/// Called when a key is released in the edit control associated with this embeddable editor.
		/// </summary>
		/// <param name="e"></param>
		public void OnKeyUp(System.Windows.Forms.KeyEventArgs e)
		{
            // This parses the text the same way as OnOwnerKeyUp, but here an empty box then
            // switches to DefaultColor, so deleting all text selects the default color.
            Color value = this.ColorFromString(this.TextBox.Text, this.color);


            if (this.TextBox.Text == string.Empty)
                value = this.DefaultColor;

            // Value is read and written here, so this handler relies on edit mode being active.
            if (!value.Equals(this.Value))
            {
                this.Value = value;
                this.ElementBeingEdited.DirtyChildElements();
            }

		}

		/// <summary>
		/// Called when a key is pressed.
		/// </summary>
		/// <param name="e"></param>
		public void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
		{
		}

		/// <summary>
		/// Determines whether this editor supports a drop-down
		/// </summary>
		public override bool SupportsDropDown
		{
			get
			{
				return true;
			}
		}
        
		
		/// <summary>
		/// Called when the editor is asked to drop down a drop-down control
		/// </summary>
		/// <returns></returns>
		protected override bool DoDropDown()
		{			
			EmbeddableColorPickerUIElement colorPickerElement = this.ElementBeingEdited as EmbeddableColorPickerUIElement;
			if ( colorPickerElement != null )
			{
                // The typed text is committed first, so the drop-down opens on the color currently
                // shown in the box.
                this.Value = this.ColorFromString(this.TextBox.Text, this.color);

                // The element's children are dirtied just before the picker is shown.
                colorPickerElement.DirtyChildElements(true);
                colorPickerElement.ShowColorPickerDropDown();
                // The box is moved far off screen rather than hidden or detached, so it stays
                // parented and can take focus again on close-up.
                this.TextBox.Location = new Point(-10000, -10000);
				return true;
			}
			return false;
		}

        /// <summary>
        /// Called to close the color picker.
        /// </summary>
        protected override void DoCloseUp()
        {
            EmbeddableColorPickerUIElement colorPickerElement = this.ElementBeingEdited as EmbeddableColorPickerUIElement;
            if (colorPickerElement != null)
            {
                // Set Focus so that the value tip can be shown correctly.
                this.TextBox.Focus();

                colorPickerElement.CloseColorPicker();
            }
        }

		void IEmbeddableTextBoxListener.OnTextChanged()
		{
		}

		void IEmbeddableTextBoxListener.OnLeave()
		{
            // When focus leaves, empty text gives DefaultColor. Any other text is parsed, with the
            // current color as fallback.
            Color color = this.DefaultColor;

            if (this.TextBox.Text != string.Empty)
                color = this.ColorFromString(this.TextBox.Text, this.color);

			if (!color.Equals(this.Color))
                this.Color = color;

            // RefreshEditText then rewrites the box with the canonical color name, so the box
            // shows a name in place of hex digits or an unknown word.
            this.RefreshEditText();
			if ( this.ElementBeingEdited != null )        
				this.ElementBeingEdited.DirtyChildElements();    

		}

		void IEmbeddableTextBoxListener.OnMouseWheel(System.Windows.Forms.MouseEventArgs e)
		{
		}
        
        /// <summary>
        /// Returns a Color from a string
        /// </summary>
        /// <param name="text"></param>
        /// <param name="original">The color returned when the text cannot be converted.</param>
        /// <returns>A color from the source string.</returns>
        public Color ColorFromString(string text, Color original)
        {		
			// The fallback is returned for empty text and for anything that cannot be parsed,
			// because every exception below is caught.
			Color color = original;
			try
			{

                // This check must stay ahead of IsHexString, which returns true for an empty
                // string.
                if (text == string.Empty)
                    return original;                

				// Text made only of hex digits is read as raw components. For example, FF8000 goes
				// to ParseHexColor, while Red or #FF8000 go to the type converter.
				if (this.IsHexString(text))
				{
                    color = this.ParseHexColor(text);
					return color;
				}

				// The framework color converter handles named colors, system color names and
				// numeric forms such as 255, 128, 0. Unknown names throw and reach the catch.
				TypeConverter converter = System.ComponentModel.TypeDescriptor.GetConverter(typeof(Color));
				color = (Color)converter.ConvertFromString(text);
			}
			catch
			{
				// Any failure, including hex text of the wrong length, leaves the caller's
				// fallback color.
				color = original;
			}
			return color;
        }

		internal bool IsHexString(string source)
		{
			// Every character must be a hex digit, in either case.
			for(int i = 0; i < source.Length; i++)
			{
				if( !Uri.IsHexDigit( source[i] ) )
					return false;
			}

			return true;
		}

		internal Color ParseHexColor( string source)
		{
			// Each unused slot defaults to 255, so missing components come out fully on.
			int[] hexValues = new int[4]{255,255,255,255};
			int counter = 0;
			for(int i = 0;i < source.Length; i = i + 2)
			{
				// Digits are consumed two at a time, high digit first. For FF8000 this gives 255,
				// 128 and 0. A string of odd length reads past the end and throws, which
				// ColorFromString catches.
				hexValues[counter] = (this.GetDigitValue(source[i+1]) + GetDigitValue(source[i]) * 16);
				counter++;
			}
			// Eight digits are read as alpha, red, green and blue, so 80FF0000 is half-transparent
			// red. Any other length uses the first three slots as opaque red, green and blue. For
			// example, 4 digits give a blue of 255.
			if ( source.Length == 8 )
				return Color.FromArgb(hexValues[0], hexValues[1] ,hexValues[2] ,hexValues[3]);

			return Color.FromArgb(hexValues[0], hexValues[1] ,hexValues[2]);
		}

		private int GetDigitValue( char c )
		{
			// The character is upper-cased so lower-case letters match the cases below. For
			// example, c becomes C, which maps to 12.
			char ch = char.ToUpper(c);
			int number;
			try
			{
				// Decimal digits parse directly. For a letter, the parse throws and the switch
				// below handles it.
				number = int.Parse(ch.ToString());
				return number;
			}
			catch
			{
			}
			switch (ch)
			{
				case 'A':
					return 10;
				case 'B':
					return 11;
				case 'C':
					return 12;
				case 'D':
					return 13;
				case 'E':
					return 14;
				case 'F':
					return 15;
			}
			// This is reached only for non-hex characters, which IsHexString rules out before
			// ParseHexColor is called.
			return -1;
		}

		/// <summary>
		/// This method is called when the user is presssing a key. It allows the editor to 
		/// either get the key pressed event or else let the editor pass the event down
		/// to the editing control.
		/// </summary>
		/// <param name="sender">object that sent the event</param>
		/// <param name="e">event parameters</param>
		protected override void OnOwnerKeyDown( object sender, System.Windows.Forms.KeyEventArgs e )
		{				
			// While dropped down, F4 or Escape closes the picker. While closed, F4 opens it
			// through the element, so F4 works as a toggle.
			if ( this.IsDroppedDown )
			{
				if ( e.KeyData == ( Keys.F4 ) )
				{
					EmbeddableColorPickerUIElement colorPickerElement = this.ElementBeingEdited as
						EmbeddableColorPickerUIElement;
					if ( colorPickerElement != null )
					{
						if (colorPickerElement != null)
							this.CloseUp();
					}
				}

				else if ( e.KeyData == ( Keys.Escape ) )
					this.CloseUp();
			}
			else if ( e.KeyData == ( Keys.F4 ) )
			{
				EmbeddableColorPickerUIElement colorPickerElement = this.ElementBeingEdited as
					EmbeddableColorPickerUIElement;
				if ( colorPickerElement != null )
                    colorPickerElement.ShowDropDown();
			}

			// The base handler runs for every key, including the ones that toggled the drop-down.
			base.OnOwnerKeyDown( sender, e );
		}

		/// <summary>
		/// Gets a flag indicating whether the editor wants external Key Events
		/// </summary>
		protected override bool WantsOwnerKeyEvents 
		{
			get
			{
				// Returning true makes the owner forward its key events to OnOwnerKeyDown and
				// OnOwnerKeyUp.
				return true;
			}
		}
		#endregion
	}
}
