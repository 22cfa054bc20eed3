/*
 * Hosts a color editor inside a Windows Forms control and keeps the two in step. A lazily created
 * editor is wired to the control's events. A root UI element is also built lazily and puts that
 * editor into edit mode on its embedded element. Color, Text and the OLE, HTML and Win32 forms all
 * read and write the editor's color, then dirty the child elements so they redraw. When the
 * editor's value changes, four change events fire in a fixed order. Changes to the appearance
 * font, and control creation, recompute the control's height from the font, any image and the
 * border widths.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.Design;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// The UltraColorPicker displays the color that has been chosen
	/// </summary>
    [DesignerAttribute(typeof(UltraColorPickerDesigner), typeof(System.ComponentModel.Design.IDesigner))]	
    [DefaultPropertyAttribute("Color"), DefaultEvent("ColorChanged")]
	[ToolboxBitmap(typeof(UltraColorPicker))]
	[AppStyling.StyleClassification("UltraColorPicker")]
    [LicenseProvider(typeof(UltraLicenseProvider))]	
	public class UltraColorPicker : UltraControlBase, IProvidesEmbeddableEditor, IUltraLicensedComponent
	{
		#region Events

		#region ColorChanged Event

		/// <summary>
		/// Occurs when the value of the ColorPicker control has changed.
		/// </summary>
		[LocalizedDescription("LD_UltraColorPicker_E_ColorChanged")]
        [LocalizedCategory("LC_Action")]
        public event System.EventHandler ColorChanged;

		#endregion //ColorChanged Event

		#region ColorWin32Changed Event

		/// <summary>
		/// Occurs when the value of the ColorWin32 property has changed.
		/// </summary>
		[LocalizedDescription("LD_UltraColorPicker_E_ColorChanged")]
        [LocalizedCategory("LC_Action")]
        public event System.EventHandler ColorWin32Changed;

		#endregion //ColorWin32Changed Event

		#region ColorOleChanged Event

		/// <summary>
		/// Occurs when the value of the ColorOle property has changed.
		/// </summary>
		[LocalizedDescription("LD_UltraColorPicker_E_ColorChanged")]
        [LocalizedCategory("LC_Action")]
        public event System.EventHandler ColorOleChanged;

		#endregion //ColorOleChanged Event

		#region ColorHtmlChanged Event

		/// <summary>
		/// Occurs when the value of the ColorHtml property has changed.
		/// </summary>
		[LocalizedDescription("LD_UltraColorPicker_E_ColorChanged")]
        [LocalizedCategory("LC_Action")]
        public event System.EventHandler ColorHtmlChanged;

		#endregion //ColorHtmlChanged Event

		#region RaiseColorChanged

		/// <summary>
		/// Raises all four change events for a single editor value change with one shared
		/// EventArgs. Subscribers to any one format are therefore notified together, in the order
		/// plain, HTML, OLE, Win32.
		/// </summary>
		private void RaiseColorChanged()
		{
			EventArgs e = new EventArgs();

			// The order is fixed. A handler on ColorChanged runs before any HTML, OLE or Win32
			// handler sees the change.
			this.OnColorChanged(this, e);
			this.OnColorHtmlChanged(this, e);
			this.OnColorOleChanged(this, e);
			this.OnColorWin32Changed(this, e);
		}
		#endregion RaiseColorChanged

		#region OnColorChanged Event

		/// <summary>
		/// Invokes the ColorChanged delegate
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected void OnColorChanged(object sender, System.EventArgs e)
		{
			// A null check, because an event with no subscribers is null in C#. The control itself
			// is always passed as sender, whatever sender was given.
			if (this.ColorChanged != null)
			{
				this.ColorChanged(this, e);
			}
		} 
		#endregion //OnColorChanged Event

		#region OnColorHtmlChanged Event

		/// <summary>
		/// Invokes the ColorHtmlChanged delegate
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected void OnColorHtmlChanged(object sender, System.EventArgs e)
		{
			if (this.ColorHtmlChanged != null)
			{
				this.ColorHtmlChanged(this, e);
			}
		}

		#endregion //OnColorHtmlChanged Event
		
		#region OnColorOleChanged Event

		/// <summary>
		/// Invokes the ColorOleChanged delegate
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected void OnColorOleChanged(object sender, System.EventArgs e)
		{
			if (this.ColorOleChanged != null)
			{
				this.ColorOleChanged(this, e);
			}
		}
		#endregion //OnColorOleChanged Event

		#region OnColorWin32Changed Event

		/// <summary>
		/// Invokes the ColorWin32Changed delegate
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected void OnColorWin32Changed(object sender, System.EventArgs e)
		{
			if (this.ColorWin32Changed != null)
			{
				this.ColorWin32Changed(this, e);
			}
		}
		#endregion //OnColorWin32Changed Event

		#endregion //Events

		#region Member Variables

		/// <summary>
		/// Result of LicenseManager.Validate in the constructor. It is read back only through
		/// IUltraLicensedComponent.License, and it is null if the returned license is not an
		/// UltraLicense.
		/// </summary>
		private UltraLicense license				= null;
		/// <summary>
		/// Default is not drawn as is: BorderStyleResolved maps it to Inset.
		/// ShouldSerializeBorderStyle treats only non-Default values as worth saving.
		/// </summary>
		private UIElementBorderStyle borderStyle	= UIElementBorderStyle.Default;
		private System.ComponentModel.Container components = null;
        /// <summary>
        /// Root UI element, created on first access to ControlUIElement and disposed and cleared in
        /// Dispose.
        /// </summary>
        private UltraColorPickerUIElement uiElement = null;
		/// <summary>
		/// Cached delegate returned by SubObjectPropChangeHandler. Both appearance holders
		/// subscribe this same instance.
		/// </summary>
		private Infragistics.Shared.SubObjectPropChangeEventHandler	subObjectPropChangeHandler	= null;

		/// <summary>
		/// The embeddable editor used to display and edit the value in the control
		/// when it is in edit mode.<br />
		/// The content area will be the same whether the control is in edit mode or not
		/// in order to prevent the layout from appearing to "cycle".
		/// </summary>
		private ColorPickerEditor colorPickerEditor			= null;

		/// <summary>
		/// The embeddable editor used to display and edit the value in the control
		/// when it not in edit mode, in which case we draw the control rather than
		/// the editor. This was to accomodate owner draw, in which case it is 
		/// necessary to draw the control in order to compute its height.<br />
		/// The content area will be the same whether the control is in edit mode or not
		/// in order to prevent the layout from appearing to "cycle".
		/// </summary>
		private ColorPickerEditor colorPickerEditorNotInEditMode= null;

		/// <summary>
		/// Backs Appearance. It stays null until the Appearance getter or setter is first used, so
		/// HasAppearance can answer without allocating.
		/// </summary>
		private AppearanceHolder appearanceHolder		= null;
		private AppearanceHolder buttonAppearanceHolder = null;
		/// <summary>
		/// Owner info shared by the not-in-edit-mode editor and the embedded UI element. Created
		/// lazily by OwnerInfo.
		/// </summary>
		private ColorPickerControlOwnerInfo ownerInfo   = null;

		/// <summary>
		/// Used by OnGotFocus and OnEnter to prevent an infinite loop
		/// </summary>
		private bool processingChildChangingFocus   = false;

		#endregion //Member Variables

		#region Constructor and Destructor

		/// <summary>
		/// Creates an instance of an <see cref="UltraColorPicker"/> object.
		/// </summary> 
		public UltraColorPicker() : base()
		{
			// LicenseManager.Validate throws a LicenseException if no valid license is granted, so
			// construction fails before any editor wiring happens.
			this.license = LicenseManager.Validate(typeof(UltraColorPicker), this) as UltraLicense;
			// Reading ColorPickerEditor here creates the editor, and its getter subscribes the
			// value, text and key handlers first. OnEditorKeyDown is therefore added after
			// OnColorListItemKeyDown on the same KeyDown event.
			this.ColorPickerEditor.KeyDown      += new KeyEventHandler(this.OnEditorKeyDown);

			// Only allocates the components container that Dispose releases.
			this.InitializeComponent();
		}

		/// <summary>
		/// Returns the UIElement of the control.
		/// </summary>
		public UIElement UIElement
		{
            get 
			{ 
				return this.ControlUIElement; 
			}
		}

		#endregion //Constructor and Destructor

        #region InitializeComponent
        
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();

        }
    
        #endregion //InitializeComponent

		#region Overrides

		#region OnGotFocus

		/// <summary>
		/// Invoked just before the control gets focus.
		/// </summary>
		/// <param name="e">The EventArgs containing the event data.</param>
		protected override void OnGotFocus(System.EventArgs e)
		{
			// Runs the base first so GotFocus subscribers are notified even when the rest is
			// skipped below.
			base.OnGotFocus(e);

			// True only while OnEditorKeyDown is moving focus for a UserControl parent.
			// Re-entering edit mode and refocusing the editor then would pull focus back and loop.
			if (this.processingChildChangingFocus)
				return;

			// The embedded element exists only after child elements are positioned. If it is not
			// there yet, edit mode is left as it is.
			if ( false == this.ColorPickerEditor.IsInEditMode )
			{
				// Set the edit mode to true (it was false when we
				// were getting focus only because we were the parent
				// and we were looking for focusable children
				//
				EmbeddableColorPickerUIElement editorElement = this.ControlUIElement.GetDescendant(typeof(EmbeddableColorPickerUIElement)) as EmbeddableColorPickerUIElement;
				if ( null != editorElement )
					this.ColorPickerEditor.EnterEditMode(editorElement);
			}

			// Hands focus on to the editor so keystrokes go to it rather than to this control.
			if (this.ColorPickerEditor.IsInEditMode)
				this.ColorPickerEditor.Focus();
		}
		#endregion OnGotFocus

		#region OnEnter

		/// <summary>
		/// Invoked when the control is entered (i.e. gets focus)
		/// </summary>
		/// <param name="e">The EventArgs containing the event data.</param>
		protected override void OnEnter(System.EventArgs e)
		{
			base.OnEnter(e);

			// Same guard as in OnGotFocus: skipped while a Tab from a UserControl parent is being
			// processed.
			if (this.processingChildChangingFocus)
				return;

			// Force the child elements to get generated.
			this.ControlUIElement.DirtyChildElements(true);

			// Because we are not generating the child elements in the positionChildElements 
			// method, it's possible that it will never happen resulting in the embeddable element
			// always being null
			//
			if (this.ControlUIElement.ChildElements.Count == 0)
				this.Update();

			// Looked up after the forced generation above, so it is null only if positioning still
			// produced no children.
			EmbeddableColorPickerUIElement editorElement = this.ControlUIElement.GetDescendant(typeof(EmbeddableColorPickerUIElement)) as EmbeddableColorPickerUIElement;
			
			// Set the edit mode to true (it was false when we
			// were getting focus only because we were the parent
			// and we were looking for focusable children
			//
			if (null != editorElement && false == this.ColorPickerEditor.IsInEditMode)
				this.ColorPickerEditor.EnterEditMode(editorElement);
		}

		#endregion OnEnter

		#region OnEditorKeyDown

		/// <summary>
		/// Handles the KeyDown event coming from the embeddable editor and passes it 
		/// on in a way that we can implement behavior that allows the owning controls
		/// to fun, such as allowing the Enter key to be used to exit edit mode, switch
		/// cells or move focus and allowing the Tab key to move focus with optional
		/// shift state and allow the cell edit mode to be maintained if the shift
		/// state has not changed from what it was when this control got focus.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="args"></param>
		protected virtual void OnEditorKeyDown(object sender, KeyEventArgs args)
		{
			// The control's own KeyDown has already been raised by OnColorListItemKeyDown, so a
			// subscriber can set Handled and suppress both Tab navigation and forwarding to the editor.

			// A handled key ends processing here. The editor's listener never sees it.
			if ( args.Handled )
				return;

			// Tab/Shift-Tab is handled here rather than in ProcessKeyEditorBase.ProcessKeyTab
			// because if a Tab key is about to be entered into a TextBox that is embedded within
			// a Form that has an AcceptButton set, the TextBox will process the tab itself and will
			// never give the other controls a chance to hande the key.
			//
			bool	handled = false;

			// Matches only plain Tab or Shift+Tab exactly. For example, Ctrl+Tab has other bits in
			// KeyData and falls through to the editor.
			if ( args.KeyData == Keys.Tab || args.KeyData == (Keys.Tab|Keys.Shift) )
			{
				handled = true;

				bool forward = true;

				// Direction is read from the live modifier state rather than from KeyData. With
				// Shift held, KeyData is Tab|Shift and forward becomes false.
				if ( ((int)Control.ModifierKeys & (int)Keys.Shift) == (int)Keys.Shift )
					forward = false;

				try
				{
					// A UserControl parent gets the dialog key itself so it can run its own Tab
					// handling. Any other parent is navigated directly.
					if ( this.Parent is UserControl )
					{
						// Since the UserControl is going to process the shift-Tab key on its
						// own, we need to keep track of the fact
						// that that's what is going on so that OnLeave can account for it
						this.processingChildChangingFocus = true;
						// Focus() triggers OnGotFocus and OnEnter, which see the flag and return
						// early. ProcessDialogKey is only tried if focus actually moved to this
						// control.
						if (this.Focus())
							args.Handled = this.ProcessDialogKey(args.KeyData);
					}
					else
					{
						// Moves focus in the direction computed above.
						this.SetFocusToNextControl(forward);
					}
				}
				finally
				{
					// Cleared in finally so that an exception during focus change cannot leave
					// OnGotFocus and OnEnter permanently disabled.
					this.processingChildChangingFocus = false;
				}

				return;
			}

			// Keys other than Tab are passed on to the editor's text box listener, which does the
			// editing.
			IEmbeddableTextBoxListener listener = (IEmbeddableTextBoxListener)this.ColorPickerEditor;
			listener.OnKeyDown(args);
		}

		/// <summary>
		/// Exposes the protected IsInputKey to other types in this assembly. Because of the
		/// override below, it always returns true.
		/// </summary>
		internal bool IsInputKeysAccessor( Keys keyData )
		{
			return this.IsInputKey( keyData );
		}

		#endregion OnEditorKeyDown

		#region OnPaint

		/// <summary>
		/// Raises the <see cref="Control.Paint">Paint</see> event. 
		/// </summary>
		/// <param name="pe">A <see cref="PaintEventArgs"/> that contains the event data.</param>
		protected override void OnPaint(PaintEventArgs pe)
		{
			base.OnPaint (pe);
		}
		#endregion OnPaint

		#region Dispose

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Event unhooking happens only on an explicit Dispose, not when called from a
			// finalizer.
			if ( disposing )
			{
				if ( null != this.components )
				{
					this.components.Dispose();
				}

				// Removes the five handlers added in the ColorPickerEditor getter, using new
				// delegates that compare equal to the originals.
				if (null != this.colorPickerEditor)
				{
					this.colorPickerEditor.ValueChanged	-= new EventHandler(OnValueChanged);
					this.colorPickerEditor.TextChanged	-= new EventHandler(OnEditorTextChanged);
					this.colorPickerEditor.KeyDown		-= new KeyEventHandler(OnColorListItemKeyDown);
					this.colorPickerEditor.KeyPress		-= new KeyPressEventHandler(OnColorListItemKeyPress);
					this.colorPickerEditor.KeyUp		-= new KeyEventHandler(OnColorListItemKeyUp);
				}
			}

			// Both editors and the root element are disposed and their fields set to null. Any
			// later access to the lazy getters would build fresh instances.
			if (null != this.colorPickerEditor)
			{
				this.colorPickerEditor.Dispose();
				this.colorPickerEditor = null;
			}

			if (null != this.colorPickerEditorNotInEditMode)
			{
				this.colorPickerEditorNotInEditMode.Dispose();
				this.colorPickerEditorNotInEditMode = null;
			}
			if ( this.uiElement != null )
			{
				this.uiElement.Dispose();
				this.uiElement = null;
			}

			base.Dispose( disposing );
		}

		#endregion Dispose

		#endregion Overrides

		#region Properties

		#region Public properties

		/// <summary>
		/// Returns a flag indicating whether or not the <see cref="UltraColorPickerUIElement"/> is not null.
		/// </summary>
		private bool IsControlUIElementCreated() 
		{ 
			// Called for a side effect rather than its result. When the editor is not in edit
			// mode, reading UltraColorPickerUIElement goes through ControlUIElement, which creates
			// the root element and enters edit mode.
			return this.ColorPickerEditor.IsInEditMode || ! (null == this.UltraColorPickerUIElement ); 
		}

		/// <summary>
		/// Returns the main UIElement of the control.
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{
			get 
			{
				// The first access builds the element. Every later call returns the same instance
				// until Dispose clears it.
				if ( null == this.uiElement )
				{
					this.uiElement = new UltraColorPickerUIElement(this);

					// Edit mode is entered as soon as the element exists. From then on, the
					// embedded element shows the live editor rather than a static rendering.
					if ( false == this.ColorPickerEditor.IsInEditMode )
						this.ColorPickerEditor.EnterEditMode(this.uiElement.EmbeddableColorPickerElement);
				}

				return this.uiElement;
			}
		}
		
		/// <summary>
		/// A typed view of ControlUIElement. Reading it creates the root element if it does not
		/// exist yet.
		/// </summary>
		private UltraColorPickerUIElement UltraColorPickerUIElement
		{
			get
			{
				return this.ControlUIElement as UltraColorPickerUIElement;
			}
		}

		/// <summary>
		/// Reset the <see cref="Color"/> property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetColor()
		{
			// Reset and serialization of Color and DefaultColor are delegated to the editor, which
			// owns both values.
			this.ColorPickerEditor.ResetColor();
		}
		
		/// <summary>
		/// Reset the <see cref="DefaultColor"/> property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDefaultColor()
		{
			this.ColorPickerEditor.ResetDefaultColor();
		}

		/// <summary>
		/// Returns a boolean indicating whether the <see cref="Color"/> property needs to be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		protected bool ShouldSerializeColor()
		{
			return this.ColorPickerEditor.ShouldSerializeColor();
		}

		/// <summary>
		/// Returns a boolean indicating whether the <see cref="DefaultColor"/> property needs to be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		protected bool ShouldSerializeDefaultColor()
		{
			return this.ColorPickerEditor.ShouldSerializeDefaultColor();
		}

		/// <summary>
		/// Reset the <see cref="BorderStyle"/> property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetBorderStyle()
		{
			// Writes the field directly and only dirties the children, unlike the BorderStyle
			// setter, which also raises a property change notification.
			this.borderStyle = UIElementBorderStyle.Default;
			
			this.ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Returns a boolean indicating whether the <see cref="BorderStyle"/> property needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeBorderStyle()
		{
			// Default is never saved, even though it is drawn as Inset.
			return this.borderStyle != UIElementBorderStyle.Default;
		}
		#endregion Public properties

		#region Non-Public Properties

		
		internal ColorPickerEditor ColorPickerEditor
		{
			get 
			{
				// Created once and never replaced until Dispose. Every handler below runs for the
				// lifetime of the control.
				if ( null == this.colorPickerEditor )
				{
					this.colorPickerEditor = new ColorPickerEditor();
					// ValueChanged drives RaiseColorChanged, so all four color events come from
					// the editor rather than from the property setters.
					this.colorPickerEditor.ValueChanged		+= new EventHandler(OnValueChanged);
					this.colorPickerEditor.TextChanged	    += new EventHandler(OnEditorTextChanged);
					// KeyDown, KeyPress and KeyUp from the editor are re-raised as the control's
					// own key events.
					this.colorPickerEditor.KeyDown		    += new KeyEventHandler(OnColorListItemKeyDown);
					this.colorPickerEditor.KeyPress		    += new KeyPressEventHandler(OnColorListItemKeyPress);
					this.colorPickerEditor.KeyUp		    += new KeyEventHandler(OnColorListItemKeyUp);
				}

				return this.colorPickerEditor; 
			}
		}

		/// <summary>
		/// Forwards the editor's text change as this control's TextChanged.
		/// </summary>
		private void OnEditorTextChanged(object sender, EventArgs e)
		{
			this.OnTextChanged(e);
		}
		
		
		internal bool IsDesignMode
		{
			get { return base.DesignMode; }
		}
		

		internal UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// Example: Default resolves to Inset, and Solid stays Solid. The UI element and
				// the height calculation both use this resolved value.
				return UIElementBorderStyle.Default == this.borderStyle ? UIElementBorderStyle.Inset : this.borderStyle;
			}
		}

		#region BackColor

		/// <summary>
		/// Gets or sets the background color.
		/// </summary>
		/// <value>A <see cref="System.Drawing.Color"/> instance.</value>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[Browsable(false)]
		public override System.Drawing.Color BackColor 
		{
			get { return base.BackColor; }
			set { base.BackColor = value; }
		}

		#endregion //BackColor

		#region ForeColor

		/// <summary>
		/// Gets or sets the foreground color.
		/// </summary>
		/// <value>A <see cref="System.Drawing.Color"/> instance.</value>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[Browsable(false)]
		public override System.Drawing.Color ForeColor 
		{
			get { return base.ForeColor; }
			set { base.ForeColor = value; }
		}

		#endregion //ForeColor
		#region Font

		/// <summary>
		/// Gets or sets the default font.
		/// </summary>
		/// <value> A <see cref="System.Drawing.Font"/> object that represents the font to use when drawing text.</value>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[Browsable(false)]
		public override System.Drawing.Font Font
		{
			get { return base.Font; }
			set { base.Font = value; }
		}

		#endregion //Font

		#region BackgroundImage
		/// <summary>
		/// Gets or sets the background image displayed within the control.
		/// </summary>
		/// <value>An Image object that represents the background image displayed within the control.</value>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[Browsable(false)]
		public override System.Drawing.Image BackgroundImage 
		{
			get 
			{
				return base.BackgroundImage;
			}
			set 
			{
				base.BackgroundImage = value;
			}
		}

		#endregion //BackgroundImage

		#region Color
		/// <summary>
		/// Gets or sets the current Color.
		/// </summary>
		
		[LocalizedCategory("LC_Behavior")]
        [Bindable(true)]
		[LocalizedDescription("LD_UltraColorPicker_P_Color")]
		public System.Drawing.Color Color
		{
			// The color lives only in the editor. The control keeps no copy of its own.
			get { return this.ColorPickerEditor.Color; }
			set 
			{ 
				// Makes sure the root element and edit mode exist before the editor's value
				// changes, so RefreshEditText has an element to update.
				this.IsControlUIElementCreated();

				this.ColorPickerEditor.Color = value;
				// Refresh embeddable element according the new Color
				this.ColorPickerEditor.RefreshEditText();
				
				// Passing true regenerates the child elements so the swatch and text show the new
				// color on the next paint.
				this.ControlUIElement.DirtyChildElements(true); 
			}
		}

		#endregion Color

		#region ColorOle

		/// <summary>
		/// Gets or sets the color in the OLE color representation.
		/// </summary>

		[EditorBrowsable(EditorBrowsableState.Advanced)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Bindable(true)]
		[Browsable(false)]
		public int ColorOle
		{
			// ColorTranslator.ToOle gives the BGR-packed value, or a system color code for system
			// colors. Setting converts back and goes through Color, so change events come from the
			// editor as usual.
			get { return ColorTranslator.ToOle( Color ); }
			set { Color = ColorTranslator.FromOle( value ); }
		}

		#endregion ColorOle

		#region ColorHtml

		/// <summary>
		/// Gets or sets the color in the HTML color representation.
		/// </summary>
		[Bindable(true)]
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string ColorHtml
		{
			// For an unnamed color such as FromArgb(255, 0, 0) this gives "#FF0000". For named
			// colors it gives the name.
			get { return ColorTranslator.ToHtml( Color ); }
			set { Color = ColorTranslator.FromHtml( value ); }
		}

		#endregion //ColorHtml

		#region ColorWin32

		/// <summary>
		/// Gets or sets the color in the Win32 color representation.
		/// </summary>
		[Bindable(true)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public int ColorWin32
		{
			// ToWin32 packs R | G<<8 | B<<16 and drops alpha. For example, pure red gives 255 and
			// pure blue gives 16711680.
			get { return ColorTranslator.ToWin32( Color ); }
			set { Color = ColorTranslator.FromWin32( value ); }
		}

		#endregion ColorWin32

		#region DefaultColor
		/// <summary>
		/// Gets or sets the default color to use when Color is reset.
		/// </summary>
		[LocalizedDescription("LD_UltraColorPicker_P_DefaultColor")]
		[LocalizedCategory("LC_Behavior")]
		public System.Drawing.Color DefaultColor
		{
			// Stored in the editor. The same create, refresh and dirty sequence as Color is
			// applied when it is set.
			get { return this.ColorPickerEditor.DefaultColor; }
			set 
			{ 
				this.IsControlUIElementCreated();

				this.ColorPickerEditor.DefaultColor = value;
				// Refresh embeddable element according the new Color
				this.ColorPickerEditor.RefreshEditText();

				this.ControlUIElement.DirtyChildElements(true); 
			}
		}

		#endregion DefaultColor

		#region CustomColors
		/// <summary>
		/// Gets or sets a collection of custom colors associated with this instance.
		/// </summary>
		[ Browsable( false ) ]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public CustomColor[] CustomColors
		{
			// Passes the array straight through to the editor. It is not serialized by the
			// designer.
			get { return this.ColorPickerEditor.CustomColors; }
			set { this.ColorPickerEditor.CustomColors = value; }
		}

		#endregion CustomColors

		#region Appearance

		/// <summary>
		/// Determines the formatting attributes and background image, that 
		/// define the visual appearance of the control. 
		/// </summary>
		[ LocalizedDescription("LD_UltraColorPicker_P_Appearance"),
         DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase Appearance 
		{
			get 
			{
				// Just reading Appearance allocates a holder and hooks the change handler. Use
				// HasAppearance to test without allocating.
				if ( this.appearanceHolder == null )
				{
					// We're making the assumption here that it's being requested
					// because someone is going to add something to it.
					this.appearanceHolder = new AppearanceHolder();
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.appearanceHolder.Appearance; 
			}

			set
			{
				// Assignment is skipped only when a holder exists, already has an appearance, and
				// that appearance is the same object. Otherwise the value is stored and a change
				// is announced.
				if ( this.appearanceHolder == null ||
					false == this.appearanceHolder.HasAppearance ||
					value != this.appearanceHolder.Appearance )
				{
					if ( this.appearanceHolder == null )
					{
						this.appearanceHolder = new AppearanceHolder();
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.appearanceHolder.Appearance = value;
					// The notification is raised on every real assignment, including an assignment
					// to a holder that previously had no appearance.
					this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// Determines the formatting attributes that 
		/// define the visual appearance of the control's button. 
		/// </summary>
		[ LocalizedDescription("LD_UltraColorPicker_P_ButtonAppearance") ]
		[LocalizedCategory("LC_Appearance")]
		public AppearanceBase ButtonAppearance 
		{
			get 
			{
				if ( this.buttonAppearanceHolder == null )
				{
					// We're making the assumption here that it's being requested
					// because someone is going to add something to it.
					this.buttonAppearanceHolder = new AppearanceHolder();
					this.buttonAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.buttonAppearanceHolder.Appearance; 
			}

			set
			{
				// Same rule as Appearance, applied to the button holder.
				if ( this.buttonAppearanceHolder == null ||
					false == this.buttonAppearanceHolder.HasAppearance ||
					value != this.buttonAppearanceHolder.Appearance )
				{
					if ( this.buttonAppearanceHolder == null )
					{
						this.buttonAppearanceHolder = new AppearanceHolder();
						this.buttonAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.buttonAppearanceHolder.Appearance = value;
					// Button appearance changes are reported with the same Appearance property id
					// as the main appearance.
					this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );
				}
			}
		}

		/// <summary>
		/// Returns true if the Appearance object has been allocated.
		/// (Read Only)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasAppearance
		{
			// Never allocates: it is false when the holder was never created or when the holder
			// has no appearance object.
			get { return null != this.appearanceHolder && this.appearanceHolder.HasAppearance; }
		}

		/// <summary>
		/// Returns true if the ButtonAppearance object has been allocated.
		/// (Read Only)
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasButtonAppearance
		{
			get { return null != this.buttonAppearanceHolder && this.buttonAppearanceHolder.HasAppearance; }
		}

		#endregion //Appearance

		#region BorderStyle

		/// <summary>
		/// Specifies the border style for the control. 
		/// </summary>
		 [ LocalizedDescription("LD_UltraColorPicker_P_BorderStyle")]
		[LocalizedCategory("LC_Appearance")]
		public UIElementBorderStyle BorderStyle
		{
			get { return this.borderStyle; }
			set 
			{
				// Assigning the current value does nothing, so no layout and no notification
				// happen.
				if (value != this.borderStyle)
				{
					this.borderStyle = value;
					// The UI element reads BorderStyleResolved, so dirtying its children is enough
					// to redraw with the new border.
					this.ControlUIElement.DirtyChildElements();
                    this.NotifyPropChange(ColorPickerEditorPropertyIds.BorderStyle);
				}
			}
		}

		#endregion BorderStyle

		#endregion //Public properties

		#region Overrides

		/// <summary>
		/// Returns true if the specified key is a regular input key that the control should process 
		/// rather than allowing the parent Form to process it. 
		/// </summary>
		protected override bool IsInputKey(System.Windows.Forms.Keys keyData)
		{
			// Always return true to indicate that we want to handle all input keys.
			return true;
		}

		#region OnValueChanged
		
		/// <summary>
		/// Any value change reported by the editor raises all four color events through
		/// RaiseColorChanged.
		/// </summary>
		private void OnValueChanged(object sender, EventArgs e)
		{
			this.RaiseColorChanged();
		}

		#endregion OnValueChanged

		/// <summary>
		/// Raises the control's KeyDown, then passes the same args to the owner info's KeyDown.
		/// </summary>
		private void OnColorListItemKeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			this.OnKeyDown(e);
			this.OwnerInfo.RaiseKeyDown( e );
		}

		private void OnColorListItemKeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			this.OnKeyPress(e);
		}

		private void OnColorListItemKeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			this.OnKeyUp(e);
		}

		#region OnCreateControl

		/// <summary>
		/// Invoked when the control is loaded.
		/// </summary>
		protected override void OnCreateControl()
		{
			// The height is fixed from the font before the base creation logic runs. DefaultSize's
			// height of 24 is replaced here.
			this.ApplyAppearance();

			base.OnCreateControl();

		}
		#endregion OnCreateControl

		#region ApplyAppearance

		internal void ApplyAppearance()
		{
			// Starts from the control font. An appearance font, if any, is built from it and
			// replaces it for measuring.
			Font font = this.Font;

			// Take the font into account in the calculations below
			//
			Font appearanceFont = null;
			// A font made by CreateFont is owned here and disposed at the end of the method.
			if ( this.Appearance.Data.HasFontData )
			{
				appearanceFont = this.Appearance.Data.CreateFont( font );

				if ( null != appearanceFont )
					font = appearanceFont;
			}

			// Stays 0 when the appearance has no image, so the font alone decides the height.
			int imageHeight = 0;

			// It's not clear what image should be used here. Perhaps, the highlighted 
			// image should be used.
			//
			Image image = this.Appearance.Data.GetImage( null );

			// Two pixels of padding around the image. For example, a 16-pixel image needs 18.
			if ( null != image )
				imageHeight = image.Height + 2;

			Graphics g = this.CreateGraphics();

			// Measures "Wj" for a height that covers both ascent and descent, then adds 4 pixels
			// of padding.
			int fontHeight = g.MeasureString( "Wj", font ).ToSize().Height;
			fontHeight += 4;

			// The larger of text and image wins. For example, text measuring 15 becomes 19, and an
			// 18-pixel image would not raise it.
			fontHeight = Math.Max( fontHeight, imageHeight );

			// Add room for the borders, if any
			//
			UIElementBorderWidths borders = DrawUtility.CalculateBorderWidths( this.BorderStyleResolved, Border3DSide.All, this.uiElement );
			// Continuing the example: with a border 2 pixels thick on top and bottom, the height
			// becomes 19 + 4 = 23.
			fontHeight += borders.Bottom + borders.Top;

			// Documentation for SetBounds states that calling this methid will
			// cause the control the re-render itself, but neither fontHeight nor
			// fontHeight+1 cause that to happen
			//
			this.SetBounds( this.Left, this.Top, this.Width, fontHeight );

			// The disposal happens only after SetBounds, since measuring used the font above.
			if ( null != appearanceFont )
				appearanceFont.Dispose();

			g.Dispose();
		}

		#endregion ApplyAppearance
		#region OnLeaveEditor
		/// <summary>
		/// Handles the OnLeaveEditor overrideable operation for IProvidesEmbeddableEditor
		/// </summary>
		public void OnLeaveEditor(EmbeddableEditorBase editor)
		{
			// Nothing happens unless the edit-mode editor is active. After exiting, the children
			// are dirtied so they regenerate.
			if ( this.ColorPickerEditor.IsInEditMode )
			{
                this.ColorPickerEditor.ExitEditMode(true,true);

				this.ControlUIElement.DirtyChildElements();
			}
		}
		#endregion OnLeaveEditor
		#region IProvidesEmbeddableEditor Members

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		internal EmbeddableEditorOwnerBase OwnerInfo
		{
			get
			{
				// One instance is shared for the lifetime of the control. The UI element and the
				// Editor property both pass it to the editor.
				if ( null == this.ownerInfo )
					this.ownerInfo = new ColorPickerControlOwnerInfo(this);

				return this.ownerInfo;
			}
		}

		/// <summary>
		/// Returns the embeddable editor associated with this control
		/// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public Infragistics.Win.EmbeddableEditorBase Editor
		{
			get 
			{
				// editor used when the control is not in edit mode.
				//
				if ( null == this.colorPickerEditorNotInEditMode )
					this.colorPickerEditorNotInEditMode = new ColorPickerEditor( this.OwnerInfo );

				return this.colorPickerEditorNotInEditMode;
			}
		}

		/// <summary>
		/// Resolves the editor's appearance
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param> 
		public void ResolveAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Control appearance values are merged first. Merging clears the flags it satisfies
			// from requestedProps.
			if ( this.HasAppearance )
				AppearanceData.MergeAppearance( ref appearance, 
					this.Appearance.Data,
					ref requestedProps );

			// If no one supplied a back color, white is used. The flag is then cleared so
			// resolvers that run later do not override it.
			if ( (requestedProps & AppearancePropFlags.BackColor) != 0 &&
				 !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor) )
			{
				appearance.BackColor = Color.White;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
		}

		/// <summary>
		/// Resolves the editor's button appearance
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param> 
		public void ResolveButtonAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			if ( this.HasButtonAppearance )
				AppearanceData.MergeAppearance( ref appearance, 
					this.ButtonAppearance.Data,
					ref requestedProps );

			// The button falls back to system control colors: SystemColors.Control for the back
			// color and ControlText for the fore color below, each applied only if still requested
			// and unset.
			if ( (requestedProps & AppearancePropFlags.BackColor) != 0 &&
				!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor) )
			{
				appearance.BackColor = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( (requestedProps & AppearancePropFlags.ForeColor) != 0 &&
				!appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor) )
			{
				appearance.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}
		}
		#endregion IProvidesEmbeddableEditor Members

		#region Appearancerelated Code

		/// <summary>
		/// Property: SubObjectPropChangeHandler
		/// Returns the handler for the sub object property changes.
		/// </summary>
		protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
            // Lazily creates a single delegate, so every += on the appearance holders attaches the
            // same instance.
            get { return this.subObjectPropChangeHandler ?? (this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged)); }
		}

		/// <summary>
		/// Called when a sub object's property has changed
		/// </summary>
		/// <param name="propChangeInfo">PropChangeInfo</param>
		protected void OnSubObjectPropChanged( PropChangeInfo propChangeInfo )
        {
            // Changes before the window exists are ignored. OnCreateControl runs ApplyAppearance
            // at creation, so font changes made earlier still take effect.
            if ( this.Created )
            {
                // Needed to call ApplyAppearance() to account for potential font changes
                //
                if ( AppearancePropIds.FontData == (AppearancePropIds)propChangeInfo.PropId ||
                    AppearancePropIds.FontDataBold == (AppearancePropIds)propChangeInfo.PropId )
                {
                    // A font change can alter the measured height, so the control is resized
                    // rather than just redrawn.
                    this.ApplyAppearance();
                }
                else if ((ColorPickerEditorPropertyIds.BorderStyle == (ColorPickerEditorPropertyIds)propChangeInfo.PropId))
                    this.ControlUIElement.DirtyChildElements();



                // The outgoing notification always uses the Appearance id, whether the change came
                // from the main appearance or the button appearance.
                ColorPickerEditorPropertyIds propertyId = ColorPickerEditorPropertyIds.Appearance;

                // Compares against each holder's root appearance to decide whether the change
                // belongs to this control's own appearances. Either match dirties the children.
                if ( this.HasAppearance &&
                    propChangeInfo.Source == this.appearanceHolder.RootAppearance )
                {
                    // Force the child elements to get generated.
                    this.ControlUIElement.DirtyChildElements();
                }
                else if ( this.HasButtonAppearance &&
                    propChangeInfo.Source == this.buttonAppearanceHolder.RootAppearance )
                {
                    // Force the child elements to get generated.
                    this.ControlUIElement.DirtyChildElements();
                }

                // The original change info is passed along with the property id, so listeners
                // further up can see the nested source.
                this.NotifyPropChange( propertyId, propChangeInfo );
            }
        }

		/// <summary>
		/// Returns a flag indicating if the specified property needs to be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeAppearance() 
		{ 
			// HasAppearance is checked first, so asking the designer whether to serialize never
			// allocates a holder.
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize(); 
		}

		/// <summary>
		/// Resets the <see cref="Appearance"/> property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance() 
		{ 
			// Without an allocated appearance there is nothing to reset, so no notification or
			// repaint happens.
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset(); 
				this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );

				// Only invalidates. A font reset here does not pass through ApplyAppearance unless
				// the holder's reset raises a FontData change.
				this.Invalidate();
			}
		}

		/// <summary>
		/// Returns a flag indicating if the specified property needs to be serialized.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public bool ShouldSerializeButtonAppearance() 
		{ 
			return this.HasButtonAppearance && this.buttonAppearanceHolder.ShouldSerialize(); 
		}

		/// <summary>
		/// Resets the <see cref="ButtonAppearance"/> property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetButtonAppearance() 
		{ 
			if ( this.HasButtonAppearance )
			{
				this.buttonAppearanceHolder.Reset(); 
				this.NotifyPropChange( ColorPickerEditorPropertyIds.Appearance );

				this.Invalidate();
			}
		}

		#endregion Appearancerelated Code
		
		#region About

		/// <summary>
		/// Provides access to version / about box features. Double click on the 'About' property to view the UltraControl's version.
		/// </summary>
		/// <remarks>
		/// <p class="body">In addition to the <b>About</b> property which appears in the designer as a read-only string, an ellipsis button will also appear. Double clicking on this button or pressing the ALT-DOWN keyboard combination while the button has focus in the designer will invoke a modal version dialog.</p>
		/// <p class="note"><b>Note:</b> the <b>About</b> property can also be locked or unlocked to facilitate copying the version number and pasting it into the clipboard.</p>
		/// </remarks>
        [LocalizedCategory("LC_Design")]
		[Editor( typeof( AboutDialogEditor ), typeof( UITypeEditor ) )]
		[ParenthesizePropertyName( true )]
		[ LocalizedDescription("LD_UltraColorPicker_P_About")]		
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[DesignOnly(true)]
		public object About
		{
			// Always null: the property exists only as a designer entry point for the about dialog
			// editor.
			get { return null; }
		}

		#endregion
		#region IUltraLicensedComponent Members

        UltraLicense IUltraLicensedComponent.License
        {
            // Explicit implementation, so the license is visible only through the interface.
            get { return this.license; }
        }

		#endregion
		#region Text

		/// <summary>
		/// Gets or sets the current Text.
		/// </summary>
		public override string Text
		{
			// The text is derived from Color through the embedded element's naming, and it is not
			// stored. It reads the root element and creates it if needed.
			get { return this.UltraColorPickerUIElement.EmbeddableColorPickerElement.GetColorName(this.Color); }
			set 
			{
				// Comparing with the current derived name makes assigning the same name a no-op,
				// with no parse, no redraw and no TextChanged.
				if ( this.Text != value )
				{
					this.IsControlUIElementCreated();

					// The string is parsed by the editor, and the current color is passed as the
					// second argument to ColorFromString.
					this.ColorPickerEditor.Color = this.ColorPickerEditor.ColorFromString(value, this.Color);

					// Refresh embeddable element according the new Color
					this.ColorPickerEditor.RefreshEditText();

					this.ControlUIElement.DirtyChildElements(true); 

					// TextChanged is raised here explicitly, in addition to any text change the
					// editor itself forwards through OnEditorTextChanged.
					this.OnTextChanged(new EventArgs());
				}
			}
		}

		/// <summary>
		/// Resets the <see cref="Text"/> property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetText()
		{
			// Goes through the Text setter, so the default color's name is parsed back into a
			// color and the usual refresh follows.
			this.Text = this.DefaultColor.Name;
		}

		#endregion Text

		#region DefaultSize

		/// <summary>
		/// Gets the default size of the control.
		/// </summary>
		/// <value>A <see cref="System.Drawing.Size"/> instance which represents the default size for the control.</value>
		protected override System.Drawing.Size DefaultSize
		{
			get
			{
				// The width of 96 is kept, but the height of 24 is replaced by ApplyAppearance
				// once the control is created.
				return new Size( 96, 24 );
			}
		}

		#endregion DefaultSize
    }
    #endregion Overrides

    #endregion Properties
}
