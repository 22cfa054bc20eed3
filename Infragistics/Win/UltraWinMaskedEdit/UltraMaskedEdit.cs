/*
 * Wraps a masked-text editing engine in a Windows Forms control. Settings such as EditAs,
 * InputMask, PromptChar and the mask modes are kept here. Text, value, selection, clipboard and
 * key handling go to a lazily created EditorWithMask held in maskEditor, whose InvalidChar,
 * InvalidOperation and ValueChanged events are raised again as this control's own events. The
 * Value and Text setters cache what was assigned and clear textIsModified, so the getters return
 * the cached data until the editor reports an edit. All appearance objects share one change
 * handler that resizes, repaints and re-notifies, and the height follows the editor's preferred
 * size while AutoSize is on.
 */
using System;
using System.Text;
using System.Globalization;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Security;
using System.Security.Permissions;
using System.Windows.Forms;

using Infragistics.Shared;

using Infragistics.Win;
namespace Infragistics.Win.UltraWinMaskedEdit
{
	/// <summary>
	/// Masked Edit control description.
	/// </summary>
	[LicenseProvider(typeof(UltraLicenseProvider))]
	[UltraMaskedEditLicense("UltraMaskedEdit")]
	[ToolboxBitmapAttribute(typeof(UltraMaskedEdit))]
	[DefaultEvent("MaskChanged")]
	[DefaultProperty ("EditAs")]
	[Designer(typeof(Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEditDesigner))]
	public class UltraMaskedEdit : Infragistics.Win.UltraControlBase, Infragistics.Shared.IUltraLicensedComponent, Infragistics.Win.IProvidesEmbeddableEditor
	{
		#region Constants

		/// <summary>
		/// These defaults feed both the field initialisers and the matching Reset and
		/// ShouldSerialize methods, so changing one also moves the point at which the designer
		/// stops writing that property out; for example, a Padding of 1 or a prompt of '_' is never
		/// serialized.
		/// </summary>
		internal const int			DefaultPadding		= 1;
		internal const char			DefaultPromptChar	= '_';
		internal const char			DefaultPadChar		= ' ';
		/// <summary>
		/// Default mask modes: the display includes both prompts and literals, while data and
		/// clipboard text include literals only.
		/// </summary>
		internal const MaskMode		DefaultDisplayMode	= MaskMode.IncludeBoth;
		internal const MaskMode		DefaultDataMode		= MaskMode.IncludeLiterals;
		internal const MaskMode		DefaultClipMode		= MaskMode.IncludeLiterals;

		#endregion Constants

		#region Delegates

		/// <summary>
		/// Event fires when the control's DataType changes.
		/// </summary>
		public delegate void DataTypeChangedEventHandler (object sender, DataTypeChangedEventArgs e);

		/// <summary>
		/// Event fires when the user types a character that doesn't match the mask
		/// </summary>
		public delegate void InvalidCharEventHandler (object sender, InvalidCharEventArgs e);

		/// <summary>
		/// Event fires when something invalid happens because of user key strokes
		/// </summary>
		public delegate void InvalidOperationEventHandler (object sender, InvalidOperationEventArgs e);

		/// <summary>
		/// Event fires when the mask is changed.
		/// </summary>
		public delegate void MaskChangedEventHandler (object sender, MaskChangedEventArgs e);

		/// <summary>
		/// Raised when some sort of validation error occurs.
		/// </summary>
		public delegate void MaskValidationErrorEventHandler (object sender, MaskValidationErrorEventArgs e);

		#endregion Delegates

		#region Events

		/// <summary>
		/// Occurs when the data type of the control changes.
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_E_DataTypeChanged")]
		public event DataTypeChangedEventHandler DataTypeChanged;

		/// <summary>
		/// Occurs when the mask changes.
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_E_MaskChanged")]
		public event MaskChangedEventHandler MaskChanged;

		/// <summary>
		/// Occurs when the user performs an invalid operation.
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_E_InvalidOperation")]
		public event InvalidOperationEventHandler InvalidOperation;

		/// <summary>
		/// Occurs when the user types a character that doesn't match the mask.
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_E_InvalidChar")]
		public event InvalidCharEventHandler InvalidChar;

		/// <summary>
		/// Occurs when a validation error occurs.
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_E_MaskValidationError")]
		public event MaskValidationErrorEventHandler MaskValidationError;

		/// <summary>
		/// Occurs when the value changes.
		/// </summary>
		[LocalizedDescription("LDR_UltraMaskedEdit_E_ValueChanged")]
		public event EventHandler ValueChanged;

		#endregion Events

		#region Private Members

		// license
		//
		private Infragistics.Shared.UltraLicense license = null;  

		/// <summary>
		/// Editor handed out through the public Editor property. It is built with this control's
		/// owner info and only receives the spin-button and selection-colour settings that setters
		/// copy into it; every editing call in this class goes through maskEditor instead.
		/// </summary>
		private EditorWithMask editor = null;

		/// <summary>
		/// Editor that does the actual work for this control: text, value, selection, clipboard
		/// actions, sizing and key tests. The MaskEditor property creates it lazily and subscribes
		/// this control to its events at the same time.
		/// </summary>
		private EditorWithMask maskEditor = null;

		/// <summary>
		/// Owner object passed to the public editor and used by IdealHeight and the key overrides;
		/// it is created on first use with this control as its argument.
		/// </summary>
		private Infragistics.Win.EmbeddableEditorOwnerBase editorOwnerInfo = null;

		// Control's UI element
		private MaskedEditControlUIElement		controlUIElement		= null;

		// Auto Size field
		private bool							autoSize				= true; 

		// Border Style field
		private UIElementBorderStyle			borderStyle				= UIElementBorderStyle.Default;

		// Appearance collection object
		private AppearancesCollection	appearancesCollection = null;

		// Private appearance holder objects
		//
		private AppearanceHolder appearanceHolder     = null;
		/// <summary>
		/// Holders for the literal and prompt-character appearances. Like appearanceHolder, each is
		/// created on first get or set, subscribed to SubObjectPropChangeHandler, and unsubscribed
		/// and reset in Dispose.
		/// </summary>
		private AppearanceHolder maskedTextAppearance = null;
		private AppearanceHolder promptCharAppearance = null;

		// Event manager
		private EventManager  eventManager = null;

		// Current culture info
		private CultureInfo		ctlCultureInfo		= null;

		// The input mask string
		private string			ctlInputMask		= null; 

		// Current Edit As type
		private EditAsType		ctlEditAs			= EditAsType.AutoSense;

		// Current edit As type requested
		private EditAsType		requestedDataType	= EditAsType.AutoSense;

		// Requested input mask
		private string			requestedInputMask	= null;

		// The character to use for prompting
		private char			ctlPromptCharacter	= DefaultPromptChar; 

		// The character to use for padding
		private char			ctlPaddingCharacter	= DefaultPadChar;

		// The display mode
		private MaskMode		ctlDisplayMode		= DefaultDisplayMode;

		// The data mode
		private MaskMode		ctlDataMode			= DefaultDataMode;

		// The clip mode
		private MaskMode		ctlClipMode			= DefaultClipMode;

		// If true value is nullable
		private bool			ctlNullable			= true;

		// When the control gets the focus we want to automatically select
		// the text.
		//
		private bool			selectInOnEnter		= true;

		// Padding
		private int				ctlPadding			= DefaultPadding;

		// The value we're currently storing
		private object			ctlValue			= null;

		// The text last set through the Text property.
		private string			ctlNullText			= null;

		// Flag indicates whether the text has been modified since
		// the last time a value or text was set.
		// 
		// If this flag is not set, then the control will return the ctlValue
		// instead of asking the editor.
		//
		private bool			textIsModified		= false;

		// Timer used to activate the control asynchronously
		private Timer			activationTimer		= null;

		// Read only flag
		private bool			ctlReadOnly			= false;

		/// <summary>
		/// Created once by SubObjectPropChangeHandler and reused for every subscription and
		/// unsubscription on the appearance objects.
		/// </summary>
		private SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;

		/// <summary>
		/// Plain storage for DisplayStyle and SpinButtonStyle; their setters only resize, repaint
		/// and notify, unlike SpinButtonDisplayStyle, whose value lives in the editors.
		/// </summary>
		private Infragistics.Win.EmbeddableElementDisplayStyle	displayStyle		= Infragistics.Win.EmbeddableElementDisplayStyle.Standard;
		private Infragistics.Win.UIElementButtonStyle		spinButtonStyle		= UIElementButtonStyle.Button;

		// Minimum and maximum values
		private object			minValue			= null;
		/// <summary>
		/// MinValue and MaxValue are stored exactly as given, with no type check against the
		/// current EditAs, and are serialized only when non-null.
		/// </summary>
		private object			maxValue			= null;

		// The type of the last value that was set
		private Type			currentType			= null;

		// The text to display for null values
		private string			nullText			= null;

		// Set while a mouse down is being processed. We don't want to
		// select all the text in OnEnter in that case.
		private bool			doubleClick = false;

		// The control waiting to be activated by the activation timer
		private static UltraMaskedEdit pendingActivationControl = null;

		#endregion Private Members	
    
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="UltraMaskedEdit"/> control.
		/// </summary>
		public UltraMaskedEdit () : base()
		{
			// add & verify license
			this.license = LicenseManager.Validate(typeof(UltraMaskedEdit), this) as Infragistics.Shared.UltraLicense;		

			// InitializeControl runs only after the license check, so when LicenseManager.Validate
			// throws, no editor or UI element has been built.
			this.InitializeControl();
		}

		/// <summary>
		/// Constructs an UltraMaskedEditEditor contained within the specified owner. For
		/// use in the designer.
		/// </summary>
		/// <param name="owner">The owner control</param>
		public UltraMaskedEdit (object owner): base()
		{
			// The designer constructor accepts only an owner that is a Control whose type, or one
			// of its base types short of Control itself, passes HasSamePublicKey; a null owner is
			// rejected at once.
			if( owner == null )
				throw new ArgumentException( StringResources.GetString("LE_ArgumentException_5") , StringResources.GetString("LE_V2_Exception_37"));

			Type ownerType = owner.GetType();
			// Walks up the owner's base types until one passes HasSamePublicKey. A step up is
			// allowed only while the current type is a strict subclass of Control, so reaching
			// Control, or starting from a non-Control type, without a match throws. For a class
			// deriving directly from Form, the walk tries that class, then Form, ContainerControl
			// and ScrollableControl, and throws on reaching Control.
			while( !Infragistics.Shared.DisposableObject.HasSamePublicKey (ownerType))
			{
				if(ownerType != typeof(System.Windows.Forms.Control) && 
					ownerType.IsSubclassOf( typeof(System.Windows.Forms.Control) ) )
				{
					ownerType = ownerType.BaseType;
				}
				else
				{
					throw new ArgumentException ( StringResources.GetString("LE_ArgumentException_5"), StringResources.GetString("LE_V2_Exception_37"));
				}
			}
			
			this.InitializeControl();
		}

		/// <summary>
		/// Set-up shared by both constructors. Reset calls the selection-colour resets, which go
		/// through MaskEditor and Editor. As a result, the mask editor, the public editor, the
		/// owner info and the root UI element that MaskEditor looks up are all created here. The
		/// appearance resets do nothing at this point because no holder exists yet.
		/// </summary>
		private void InitializeControl()
		{
			SetStyle( System.Windows.Forms.ControlStyles.DoubleBuffer, false );
			SetStyle( System.Windows.Forms.ControlStyles.Selectable, true );

			this.Reset ();

			// Reset has already called ResetInputMask; clearing the field here leaves the control
			// with no mask whatever Reset did.
			this.ctlInputMask = null;

			this.BackColor = System.Drawing.SystemColors.Window;
		}

		#endregion // Constructors

		#region Base Class Overrides

		#region BackColor
		/// <summary>
		/// The background color of the control.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override System.Drawing.Color BackColor
		{
			// The colour, image, cursor and font overrides are hidden from the designer and from
			// serialization but pass straight through to Control. ResolveAppearance reads
			// BackColor and ForeColor as fallbacks when no appearance sets them.
			get
			{
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
			}
		}

		#endregion // BackColor

		#region ForeColor
		/// <summary>
		/// The foreground color of the control.
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override System.Drawing.Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}
			set
			{
				base.ForeColor = value;
			}
		}
		#endregion // ForeColor

		#region BackgroundImage
		/// <summary>
		/// Hides the BackgroundImage property of the base class
		/// </summary>
		[Browsable(false)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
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
		#endregion // BackgroundImage

		#region Cursor
		/// <summary>
		/// Gets or sets the cursor of the control.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public override Cursor Cursor
		{
			get
			{
				return base.Cursor;
			}
			set
			{
				base.Cursor = value;
			}
		}
		#endregion //Cursor

		#region Font
		/// <summary>
		/// Hides the Font property of the base class
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable(false)]
		public override System.Drawing.Font Font
		{
			// Font remains usable from code; a change reaches OnFontChanged, which reapplies the
			// ideal height.
			get
			{
				return base.Font;
			}
			set
			{
				base.Font = value;
			}
		}
		#endregion // Font
		#endregion // Base Class Overrides

		#region Embeddable Editor Support

		/// <summary>
		/// Returns a reference to the EmbeddableEditor used by this control
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[Browsable (false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public EmbeddableEditorBase Editor
		{
			get
			{
				// Created on first access and reused afterwards. It receives the same lazily
				// created owner info that sizing and key forwarding use.
				if (null == this.editor)
				{
					this.editor = new Infragistics.Win.EditorWithMask(this.EditorOwnerInfo);
				}

				return this.editor;
			}
		}

		/// <summary>
		/// Returns the editor owner info specific to the UltraMaskedEdit
		/// </summary>
		internal EmbeddableEditorOwnerBase EditorOwnerInfo
		{
			get
			{
				// A single MaskedEditOwner per control, shared by Editor, IdealHeight and the
				// KeyDown, KeyUp and KeyPress overrides.
				if (null == this.editorOwnerInfo)
				{
					this.editorOwnerInfo = new MaskedEditOwner (this);
				}

				return this.editorOwnerInfo;
			}
		}

		#region MaskEditor Property
		/// <summary>
		/// Associated EditorWithMask object.
		/// </summary>
		internal Infragistics.Win.EditorWithMask MaskEditor
		{
			get
			{
				// The first access builds the editor and hooks its events. Every member that
				// delegates to MaskEditor can trigger this, including Reset during construction.
				if ( null == this.maskEditor )
				{
					this.maskEditor = new EditorWithMask();

					// These subscriptions send the editor's notifications through this control's
					// event raisers, so InvalidChar, InvalidOperation, TextChanged and
					// ValueChanged all reach subscribers with this control as the sender.
					maskEditor.InvalidChar += new Infragistics.Win.EditorWithMask.InvalidCharEventHandler(this.HandleInvalidChar);
					maskEditor.InvalidOperation += new Infragistics.Win.EditorWithMask.InvalidOperationEventHandler(this.HandleInvalidOperation);
					this.maskEditor.ValueChanged += new EventHandler(this.HandleMaskEditorValueChanged);

					// Turns on the editor's null-text display for when the control is not focused;
					// the NullText string itself is kept in this control.
					this.maskEditor.DisplayNullTextWhenNotFocused = true;

					// Reading ControlUIElement here creates the root UI element if it does not
					// exist yet.
					EditorWithMaskEmbeddableUIElement editorUIElement = 
						(EditorWithMaskEmbeddableUIElement)this.ControlUIElement.GetDescendant(
						typeof(EditorWithMaskEmbeddableUIElement));
				}

				return this.maskEditor;
			}
		}
		#endregion // MaskEditor Property

		/// <summary>
		/// Runs on every change the editor reports. Setting textIsModified makes the Text and Value
		/// getters stop returning the cached ctlNullText and ctlValue and ask the editor instead.
		/// TextChanged is always raised before ValueChanged.
		/// </summary>
		private void HandleMaskEditorValueChanged (object sender, EventArgs e)
		{
			this.textIsModified = true;

			// We need to dirty the UIElement when the text is modified so that
			// the null text display gets updated.
			if (this.IsShowingNullText && this.UIElement != null)
				this.UIElement.DirtyChildElements ();
		
			this.OnTextChanged (e );
			this.OnValueChanged (e);
		}

		#region HandleInvalidChar / HandleInvalidOperation	
		/// <summary>
		/// Handler used to raise the InvalidChar event from the EditorWithMask
		/// </summary>
		private void HandleInvalidChar(object sender, InvalidCharEventArgs e)
		{
			this.OnInvalidChar(e);

		}

		/// <summary>
		/// Handler used to raise the InvalidOperation event from the EditorWithMask
		/// </summary>
		private void HandleInvalidOperation(object sender, InvalidOperationEventArgs e)
		{
			this.OnInvalidOperation(e);
		}
		#endregion // HandleInvalidChar / HandleInvalidOperation

		#endregion // Embeddable Editor Support

		#region Dispose
		/// <summary>
		/// Disposes of component resources.
		/// </summary>
		/// <param name="disposing">True if resources should be disposed of.</param>
		protected override void Dispose( bool disposing )
		{
			// Managed clean-up runs only on explicit disposal. The Tick handler is removed before
			// the timer is disposed, so the timer no longer refers to this control.
			if ( disposing )
			{
				if ( null != this.activationTimer )
				{
					this.activationTimer.Tick -= new System.EventHandler(this.OnActivationTimerTick);
					this.activationTimer.Dispose();
					this.activationTimer = null;
				}

				// This is only necessary because the appearance objects keep
				// references to the control.
				//
				// Release the objects created to handle custom appearances 
				//
				if ( null != this.appearanceHolder )
				{
					// Each holder is unsubscribed first and then reset, which releases its
					// appearance. The field is then cleared, so the matching Has...Appearance
					// property reports false afterwards.
					this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.appearanceHolder.Reset ();
					this.appearanceHolder = null;
				}

				if ( null != this.maskedTextAppearance )
				{
					this.maskedTextAppearance.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.maskedTextAppearance.Reset ();
					this.maskedTextAppearance = null;
				}

				if ( null != this.promptCharAppearance )
				{
					this.promptCharAppearance.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.promptCharAppearance.Reset ();
					this.promptCharAppearance = null;
				}

				if (null != this.license)
				{
					// The license obtained in the constructor is disposed once and the field
					// cleared, so a second Dispose call skips it.
					this.license.Dispose();

					this.license = null;
				}
			}

			base.Dispose (disposing);
		}
		#endregion Dispose

		#region Event Raisers

		#region OnMaskValidationError
		/// <summary>
		/// OnMaskValidationError
		/// </summary>
		/// <param name="e"></param>
		protected virtual void OnMaskValidationError( MaskValidationErrorEventArgs e )
		{
			// Every event raiser here follows the same pattern. It returns when nobody has
			// subscribed, returns when the EventManager does not allow the event, and otherwise
			// brackets the call with IncrementInProgress and DecrementInProgress. The finally
			// block keeps that count balanced even when a handler throws, while the exception
			// still propagates to the caller.
			if ( null == this.MaskValidationError )
				return;

			if ( ! this.EventManager.CanFireEvent( Infragistics.Win.UltraWinMaskedEdit.EventIds.MaskValidationError ) )
				return;

			this.EventManager.IncrementInProgress( EventIds.MaskValidationError );

			try
			{
				this.MaskValidationError( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( EventIds.MaskValidationError );
			}
		}
		#endregion OnMaskValidationError

		#region OnValueChanged
		/// <summary>
		/// OnValueChanged
		/// </summary>
		/// <param name="e"></param>
		protected virtual void OnValueChanged( EventArgs e )
		{
			// Raised from HandleMaskEditorValueChanged, immediately after TextChanged, whenever
			// the editor reports a change.
			if ( null == this.ValueChanged )
				return;

			if ( ! this.EventManager.CanFireEvent( Infragistics.Win.UltraWinMaskedEdit.EventIds.ValueChanged ) )
				return;

			this.EventManager.IncrementInProgress( EventIds.ValueChanged );

			try
			{
				this.ValueChanged( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( EventIds.ValueChanged );
			}
		}
		#endregion OnValueChanged

		#region OnInvalidOperation
		/// <summary>
		/// OnInvalidOperation
		/// </summary>
		protected virtual void OnInvalidOperation( InvalidOperationEventArgs e )
		{
			// Reached through HandleInvalidOperation for operations the editor rejects; it is
			// gated like the other raisers.
			if ( null == this.InvalidOperation )
				return;

			if ( ! this.EventManager.CanFireEvent( Infragistics.Win.UltraWinMaskedEdit.EventIds.InvalidOperation ) )
				return;

			this.EventManager.IncrementInProgress( EventIds.InvalidOperation );

			try
			{
				this.InvalidOperation( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( EventIds.InvalidOperation );
			}
		}
		#endregion OnInvalidOperation

		#region OnInvalidChar
		/// <summary>
		/// OnInvalidChar
		/// </summary>
		protected virtual void OnInvalidChar( InvalidCharEventArgs e )
		{
			// Reached through HandleInvalidChar when the editor refuses a typed character; it is
			// gated like the other raisers.
			if ( null == this.InvalidChar )
				return;

			if ( ! this.EventManager.CanFireEvent( Infragistics.Win.UltraWinMaskedEdit.EventIds.InvalidChar ) )
				return;

			this.EventManager.IncrementInProgress( EventIds.InvalidChar );

			try
			{
				this.InvalidChar( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( EventIds.InvalidChar );
			}
		}
		#endregion OnInvalidChar

		#region OnMaskChanged
		/// <summary>
		/// OnMaskChanged
		/// </summary>
		protected virtual void OnMaskChanged( MaskChangedEventArgs e )
		{
			// Raised by the EditAs and InputMask setters after the new setting is stored, and by
			// OnCreateControl for a requested mask. The setters pass ResolvedInputMask, so
			// handlers see the mask actually in force rather than the raw InputMask.
			if ( null == this.MaskChanged )
				return;			

			if ( ! this.EventManager.CanFireEvent( Infragistics.Win.UltraWinMaskedEdit.EventIds.MaskChanged ) )
				return;

			this.EventManager.IncrementInProgress( EventIds.MaskChanged );

			try
			{
				this.MaskChanged( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( EventIds.MaskChanged );
			}
		}
		#endregion OnMaskChanged

		#region OnDataTypeChanged
		/// <summary>
		/// OnDataTypeChanged
		/// </summary>
		protected virtual void OnDataTypeChanged( DataTypeChangedEventArgs e )
		{
			// Raised by the Value setter when EditAs has the zero value and the new value's type
			// maps to an edit type, and by OnCreateControl for a nonzero requestedDataType.
			if ( null == this.DataTypeChanged )
				return;

			if ( ! this.EventManager.CanFireEvent( Infragistics.Win.UltraWinMaskedEdit.EventIds.DataTypeChanged ) )
				return;

			this.EventManager.IncrementInProgress( EventIds.DataTypeChanged );

			try
			{
				this.DataTypeChanged ( this, e );
			}
			finally
			{
				this.EventManager.DecrementInProgress( EventIds.DataTypeChanged );
			}
		}
		#endregion OnDataTypeChanged

		#endregion // Event Raisers

		#region Public Properties

		#region Appearances
		/// <summary>
		/// A collection of AppearanceBase objects.
		/// </summary>
		/// <remarks>
		/// <p class="body">Individual appearance objects represent reusable appearances that can be shared by multiple objects.</p>
		/// <p class="body">For more information about 'sharing' appearances, see the topic 'Controlling the Look of Objects with Appearances' in the UltraWinMaskedEdit's User's Guide.</p>
		/// <seealso cref="Appearance"/>
		/// </remarks>	
		[Category("Appearance")]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Content)]
		[Description("Appearances collection.")]
		public AppearancesCollection Appearances
		{
			get
			{
				// Created on first read without an image list provider and subscribed to the
				// shared change handler. An edit to any appearance in the collection therefore
				// resizes and repaints the control.
				if ( this.appearancesCollection == null )
				{
					this.appearancesCollection = new AppearancesCollection( (IImageListProvider)null );

					this.appearancesCollection.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.appearancesCollection;
			}

			set
			{
				// The old collection is unsubscribed before the new one is subscribed, so only the
				// current collection can trigger the handler. Null is accepted, and the next read
				// of the getter then creates a fresh, empty collection.
				if (null != this.appearancesCollection)
				{
					this.appearancesCollection.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				}

				this.appearancesCollection = value;

				if (null != this.appearancesCollection)
				{
					this.appearancesCollection.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.NotifyPropChange (PropertyIds.Appearances );    
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if any appearances were created
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Never )]		
		protected bool ShouldSerializeAppearances()
		{
			// Only a non-empty collection is written, so merely reading Appearances, which creates
			// it, adds nothing to the designer output.
			if (this.appearancesCollection != null &&
				this.appearancesCollection.Count > 0)
				return true;

			return false;
		}

		/// <summary>
		/// Resets the Appearances to their default state
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced)]
		public void ResetAppearances ()
		{
			// Drops the collection entirely. The next read of Appearances, including the one
			// inside each appearance getter, creates a new, empty collection.
			if (null == this.appearancesCollection)
				return;

			this.appearancesCollection.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			this.appearancesCollection = null;
			this.ControlUIElement.Invalidate();
		}
		#endregion  // Appearances

		#region Appearance

		/// <summary>
		/// Default appearance for the control
		/// </summary>
		/// <remarks>
		///<p class="body">Use this property to specify the display characteristics (appearance) of an UltraWinMaskedEdit control.</p>
		/// <p class="body">For more information about setting the appearance properties of the control, see the topic 'Controlling the Look of Controls and Objects with Appearances' in the UltraWinMaskedEdit's User's Guide.</p>
		/// <seealso cref="MaskLiteralsAppearance"/>
		/// <seealso cref="PromptCharacterAppearance"/>
		/// </remarks>
		[Description("Default appearance for the control.")]
		[Category("Appearance")]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Visible)]
		public AppearanceBase Appearance 
		{
			get 
			{
				// The holder is created and subscribed on the first read. Its Collection is
				// re-pointed on every read, so it always refers to the current Appearances
				// collection, even after that collection has been replaced or reset.
				if (null == this.appearanceHolder)
				{
					this.appearanceHolder = new Infragistics.Win.AppearanceHolder();

					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.appearanceHolder.Collection = this.Appearances;
				return this.appearanceHolder.Appearance;
			}
			set 
			{
				// The assignment is skipped only when the holder already exists and already holds
				// this exact appearance. Otherwise the holder is created if needed, re-pointed at
				// the current collection and given the value, and one property change is raised.
				// Assigning the same object twice therefore notifies only once.
				if (null == this.appearanceHolder ||
					!this.appearanceHolder.HasAppearance ||
					value != this.appearanceHolder.Appearance) 
				{
					if (null == this.appearanceHolder)
					{
						this.appearanceHolder = new Infragistics.Win.AppearanceHolder();

						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.appearanceHolder.Collection = this.Appearances;
					this.appearanceHolder.Appearance = value;
					this.NotifyPropChange (PropertyIds.Appearance);

				}
			}
		}

		/// <summary>
		/// Appearance that defines the display of literal characters
		/// </summary>
		[Category("Appearance")]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Visible)]
		[Description("Appearance object for literal characters.")]
		public AppearanceBase MaskLiteralsAppearance 
		{
			// Same lazy-holder scheme as Appearance, used for the characters that are literals in
			// the mask.
			get 
			{
				if (null == this.maskedTextAppearance)
				{
					this.maskedTextAppearance = new Infragistics.Win.AppearanceHolder();

					this.maskedTextAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.maskedTextAppearance.Collection = this.Appearances;
				return this.maskedTextAppearance.Appearance;
			}
			set 
			{
				if (null == this.maskedTextAppearance ||
					!this.maskedTextAppearance.HasAppearance ||
					value != this.maskedTextAppearance.Appearance) 
				{
					if (null == this.maskedTextAppearance)
					{
						this.maskedTextAppearance = new Infragistics.Win.AppearanceHolder();

						this.maskedTextAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.maskedTextAppearance.Collection = this.Appearances;
					this.maskedTextAppearance.Appearance = value;
					this.NotifyPropChange (PropertyIds.MaskLiteralsAppearance);
				}
			}
		}

		/// <summary>
		/// Indicates whether this object has an Appearance
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public bool HasMaskLiteralsAppearance
		{
			get
			{
				return null != this.maskedTextAppearance && this.maskedTextAppearance.HasAppearance;
			}
		}


		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]		
		public bool ShouldSerializeMaskLiteralsAppearance()
		{
			// Serializes only when a holder exists, holds an appearance, and that holder itself
			// reports something worth writing.
			return this.HasMaskLiteralsAppearance && this.maskedTextAppearance.ShouldSerialize();
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]	
		public void ResetMaskLiteralsAppearance()
		{
			// Works only when an appearance is held. After the reset the control repaints,
			// notifies, and recomputes its height, since the removed appearance may have affected
			// the preferred size.
			if ( this.HasMaskLiteralsAppearance )
			{
				this.maskedTextAppearance.Reset();
				this.ControlUIElement.Invalidate ();
				this.NotifyPropChange( PropertyIds.MaskLiteralsAppearance );
				this.AutoSizeEditor();
			}
		}

		/// <summary>
		/// Appearance that defines the display of prompt characters
		/// </summary>
		[Category("Appearance")]
		[Description("Appearance object for prompt characters.")]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Visible)]
		public AppearanceBase PromptCharacterAppearance 
		{
			// Same lazy-holder scheme as Appearance, used for the prompt characters shown in
			// unfilled positions.
			get 
			{
				if (null == this.promptCharAppearance)
				{
					this.promptCharAppearance = new Infragistics.Win.AppearanceHolder();

					this.promptCharAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				this.promptCharAppearance.Collection = this.Appearances;
				return this.promptCharAppearance.Appearance;
			}
			set 
			{
				if (null == this.promptCharAppearance ||
					!this.promptCharAppearance.HasAppearance ||
					value != this.promptCharAppearance.Appearance) 
				{
					if (null == this.promptCharAppearance)
					{
						this.promptCharAppearance = new Infragistics.Win.AppearanceHolder();

						this.promptCharAppearance.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					}

					this.promptCharAppearance.Collection = this.Appearances;
					this.promptCharAppearance.Appearance = value;
					this.NotifyPropChange (PropertyIds.PromptCharacterAppearance);

				}
			}
		}

		/// <summary>
		/// Indicates whether this object has an Appearance
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public bool HasPromptCharacterAppearance
		{
			get
			{
				return null != this.promptCharAppearance && this.promptCharAppearance.HasAppearance;
			}
		}


		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]		
		public bool ShouldSerializePromptCharacterAppearance()
		{
			return this.HasPromptCharacterAppearance && this.promptCharAppearance.ShouldSerialize();
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]	
		public void ResetPromptCharacterAppearance()
		{
			if ( this.HasPromptCharacterAppearance )
			{
				this.promptCharAppearance.Reset();
				this.ControlUIElement.Invalidate ();
				this.NotifyPropChange( PropertyIds.PromptCharacterAppearance );
				this.AutoSizeEditor();

			}
		}


		/// <summary>
		/// Indicates whether this object has an Appearance
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public bool HasAppearance
		{
			get
			{
				return null != this.appearanceHolder && this.appearanceHolder.HasAppearance;
			}
		}


		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]		
		public bool ShouldSerializeAppearance()
		{
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]	
		public void ResetAppearance()
		{
			if ( this.HasAppearance )
			{
				this.appearanceHolder.Reset();
				this.ControlUIElement.Invalidate ();
				this.NotifyPropChange( PropertyIds.Appearance );
				this.AutoSizeEditor();
			}
		}
		#endregion //Appearance

		#region ShouldSerialize / Reset
		/// <summary>
		/// Returns true if any property needs to be serialized.
		/// </summary>
		public bool ShouldSerialize()
		{
			// True when any of the listed properties differs from its default. The list covers the
			// appearances, border, mask modes, EditAs, the two characters and the selection
			// colours. InputMask, Padding, Nullable, NullText, AutoSize, the spin settings and
			// Min/MaxValue are not part of it; they have their own ShouldSerialize methods.
			return this.ShouldSerializeAppearance() ||
				this.ShouldSerializeMaskLiteralsAppearance() ||
				this.ShouldSerializePromptCharacterAppearance() ||
				this.ShouldSerializeBorderStyle() ||
				this.ShouldSerializeClipMode() ||
				this.ShouldSerializeDataMode() ||
				this.ShouldSerializeDisplayMode() ||
				this.ShouldSerializeEditAs() ||
				this.ShouldSerializePadChar() ||
				this.ShouldSerializePromptChar() ||
				this.ShouldSerializePromptChar() ||
				this.ShouldSerializeSelectedTextBackColor() ||
				this.ShouldSerializeSelectedTextForeColor();
		}

		/// <summary>
		/// Resets the properties to their default state.
		/// </summary>
		public void Reset()
		{
			// Mostly writes fields directly, so apart from the appearance resets it raises no
			// property notifications and no repaints. The selection-colour resets go through their
			// properties and therefore update both editors.
			this.ResetAppearance();
			this.ResetMaskLiteralsAppearance();
			this.ResetPromptCharacterAppearance();
			this.ResetBorderStyle();
			this.ResetClipMode();
			this.ResetDataMode();
			this.ResetDisplayMode();
			this.ResetEditAs();
			this.ResetInputMask();
			this.ResetPadChar();
			this.ResetPromptChar();
			this.ResetSelectedTextBackColor();
			this.ResetSelectedTextForeColor();
		}
		#endregion // ShouldSerialize / Reset

		#region ResolveAppearance
		/// <summary>
		/// Resolves the appearance of the control, supplying defaults for the requested properties that were not set.
		/// </summary>
		/// <param name="appData">The appearance data to update.</param>
		/// <param name="requestedProps">The properties to resolve.</param>
		public void ResolveAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			// The control's own appearance is merged first, so anything it sets wins. Once the
			// merge has cleared every requested flag, there is nothing left to default.
			if ( this.HasAppearance )
			{
				AppearanceData.MergeAppearance( ref appData, this.Appearance.Data, ref requestedProps );

				if ( 0 == requestedProps )
					return;
			}

			// Each block below fills in a property only when it is both requested and still unset,
			// then clears its flag so the caller can see what remains. Clearing with ^= has the
			// same effect as &= ~ here because the flag is known to be set.
			if ( 0 == requestedProps )
				return;

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appData.ForeColor = this.ForeColor;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				// A read-only control defaults to the Control system colour instead of BackColor.
				// For example, with ReadOnly true and no appearance back colour, the result is
				// SystemColors.Control.
				if ( this.ReadOnly )
					appData.BackColor = SystemColors.Control;
				else
					appData.BackColor = this.BackColor;

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorDisabled ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BackColorDisabled ) )
			{
				appData.BackColorDisabled = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColorDisabled;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appData.BorderColor = SystemColors.WindowFrame;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor3DBase ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) )
			{
				appData.BorderColor3DBase = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
			}

			// Alpha is set to 255 only while the current level is still zero, so a nonzero level
			// already present in appData is left alone even when its flag is unset.
			if ( 0 != ( requestedProps & AppearancePropFlags.AlphaLevel ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.AlphaLevel ) &&
				0 == appData.AlphaLevel )
			{
				appData.AlphaLevel = 255;
				requestedProps ^= AppearancePropFlags.AlphaLevel;
			}

			// Images default to left alignment and vertical centring, text to the top-left corner,
			// and background images to Centered.
			if ( 0 != ( requestedProps & AppearancePropFlags.ImageHAlign ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.ImageHAlign ) )
			{
				appData.ImageHAlign = HAlign.Left;
				requestedProps ^= AppearancePropFlags.ImageHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageVAlign ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.ImageVAlign ) )
			{
				appData.ImageVAlign = VAlign.Middle;
				requestedProps ^= AppearancePropFlags.ImageVAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appData.TextHAlign = HAlign.Left;
				requestedProps ^= AppearancePropFlags.TextHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appData.TextVAlign = VAlign.Top;
				requestedProps ^= AppearancePropFlags.TextVAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ImageBackgroundStyle ) &&
				!appData.HasPropertyBeenSet( AppearancePropFlags.ImageBackgroundStyle ) )
			{
				appData.ImageBackgroundStyle = ImageBackgroundStyle.Centered;
				requestedProps ^= AppearancePropFlags.ImageBackgroundStyle;
			}
		}
		#endregion // ResolveAppearance

		#region SpinButtonDisplayStyle
		/// <summary>
		/// Gets or sets a value that determines how the spin buttons displayed.
		/// </summary>
		/// <seealso cref="Value"/>
		[LocalizedDescription("LD_UltraMaskedEdit_P_SpinButtonDisplayStyle")]
		[LocalizedCategory("LC_Appearance")]
		public SpinButtonDisplayStyle SpinButtonDisplayStyle
		{
			get
			{
				// There is no backing field: the setting lives in MaskEditor and is copied to the
				// public Editor, so both editors draw the same spin buttons.
				return this.MaskEditor.SpinButtonDisplayStyle;
			}
			set
			{
				this.MaskEditor.SpinButtonDisplayStyle = value;
				((EditorWithMask)this.Editor).SpinButtonDisplayStyle = value;

				if ( null != this.UIElement )
					this.UIElement.DirtyChildElements();

				this.NotifyPropChange (PropertyIds.SpinButtonDisplayStyle);
			}
		}
		#endregion // SpinButtonDisplayStyle

		#region SpinButtonStyle
		/// <summary>
		/// Gets or sets the appearance of the spin buttons
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_SpinButtonStyle")]
		public UIElementButtonStyle SpinButtonStyle
		{
			get
			{
				return this.spinButtonStyle;
			}
			set
			{
				if (this.spinButtonStyle != value)
				{
					this.spinButtonStyle = value;

					// Repaints only when the style actually changed and the root element already
					// exists.
					if ( null != this.UIElement )
						this.UIElement.DirtyChildElements();

					this.NotifyPropChange( PropertyIds.SpinButtonStyle );
				}
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeSpinButtonStyle()
		{
			return UIElementButtonStyle.Button != this.SpinButtonStyle;
		}

		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetSpinButtonStyle()
		{
			this.SpinButtonStyle = UIElementButtonStyle.Button;
		}
		#endregion //SpinButtonStyle

		#region SpinButtonDisplayStyle serialization
		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeSpinButtonDisplayStyle()
		{
			// None counts as the default. ResetSpinButtonDisplayStyle writes None back through the
			// property, which updates both editors.
			return SpinButtonDisplayStyle.None != this.SpinButtonDisplayStyle;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetSpinButtonDisplayStyle()
		{
			this.SpinButtonDisplayStyle = SpinButtonDisplayStyle.None;
		}
		#endregion // SpinButtonDisplayStyle serialization

		#region DisplayStyle
		/// <summary>
		/// Returns a value indicating how the editor and/or editor button will appear when it does not have the focus.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		public EmbeddableElementDisplayStyle DisplayStyle
		{
			get
			{
				return this.displayStyle;
			}
			set
			{
				// A change recomputes the height and repaints, but only once the root element
				// exists; before that, only the field and the notification change.
				if ( value != this.displayStyle )
				{
					this.displayStyle = value;
					
					if ( null != this.UIElement )
					{
						this.AutoSizeEditor();

						this.UIElement.DirtyChildElements();
					}

					this.NotifyPropChange( PropertyIds.DisplayStyle );
				}
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeDisplayStyle()
		{
			return EmbeddableElementDisplayStyle.Standard != this.displayStyle;
		}

		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetDisplayStyle()
		{
			this.DisplayStyle = EmbeddableElementDisplayStyle.Standard;
		}
		#endregion // DisplayStyle

		#region BorderStyle
		/// <summary>
		/// Gets or sets the border style for the control.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_BorderStyle")]
		public UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.borderStyle;
			}
			set
			{
				// Values outside the enum, such as an arbitrary integer cast to it, are rejected
				// before anything is stored.
				if (!Enum.IsDefined(typeof(UIElementBorderStyle), value))
				{
					throw new System.ComponentModel.InvalidEnumArgumentException(StringResources.GetString("LER_Exception_28"),(int)value, typeof(UIElementBorderStyle));
				}

				if ( value != this.borderStyle )
				{

					this.borderStyle = value;
					// Border style takes part in the ideal height, so AutoSizeEditor runs before
					// the repaint.
					this.AutoSizeEditor ();

					if ( null != this.UIElement )
						this.UIElement.DirtyChildElements();

					this.NotifyPropChange( PropertyIds.BorderStyle );
				}
			}
		}

		internal UIElementBorderStyle BorderStyleResolved
		{
			get
			{
				// Default resolves to Solid when themes are in use and to Inset otherwise; any
				// explicit style is returned unchanged.
				return this.BorderStyle == UIElementBorderStyle.Default ? (this.ThemesBeingUsed ? UIElementBorderStyle.Solid : UIElementBorderStyle.Inset) : this.BorderStyle;
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeBorderStyle()
		{
			return UIElementBorderStyle.Default != this.borderStyle;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetBorderStyle()
		{
			// Writes the field only, with no resize or repaint.
			this.borderStyle = UIElementBorderStyle.Default;
		}
		#endregion // BorderStyle

		#region EditAs
		/// <summary>
		/// Gets or sets the type of data represented by the control
		/// </summary>
		/// <remarks>
		///<p class="body">You use this property to specify how the control should interpret text entries, format the data, and determine the appropriate editing mask for the control’s embeddable editor. The selected Edit As type can also determine the displayed masked text format as well as paste text formats.</p>
		/// <p class="body">By default, the control interprets text according to the Value type of the UltraMaskEdit.SelectedText range. For example, if the Text value is set to  “1300.35” and the EditAs property is set to 'AutoSense', the displayed Text value defaults to the 'Currency' Edit As type mask style (“$1,300.35”). </p>
		/// <p class="body">If you select “UseSpecifiedMask” as the Edit As type, the control uses edit masks  that you define in the Masked Edit Control Properties dialog.</p>
		/// <p class="body">For examples of control settings <seealso cref="ResolvedInputMask"/>.</p>
		/// </remarks>
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_EditAs")]
		public EditAsType EditAs
		{
			get
			{
				return this.ctlEditAs;
			}
			set
			{
				// Out-of-range values throw first. A switch to a typed EditAs is then refused when
				// an InputMask is set and IsMaskValidForEditAs rejects it; the zero value and
				// UseSpecifiedMask accept any mask. For example, if IsMaskValidForDataType rejects
				// the current mask for decimal, switching to Currency throws, while switching to
				// UseSpecifiedMask succeeds.
				if (!Enum.IsDefined(typeof(EditAsType), value))
				{
					throw new System.ComponentModel.InvalidEnumArgumentException(StringResources.GetString("LER_Exception_27"),(int)value, typeof(EditAsType));
				}

				if (value != this.ctlEditAs)
				{
					if (EditAsType.UseSpecifiedMask != value && 
						0 != (int)value && 
						null != this.InputMask && 
						!string.Empty.Equals (this.InputMask) && 
						!this.IsMaskValidForEditAs (value, this.InputMask) )
					{
						throw new System.ArgumentException (value.ToString () + " is not a valid edit as type for specified " + this.InputMask +" input mask" );
					}

					this.ctlEditAs = value;

					this.UIElement.DirtyChildElements();

					// The event carries ResolvedInputMask, so switching to Date while InputMask is
					// empty reports the culture's default date mask.
					MaskChangedEventArgs e = 
						new MaskChangedEventArgs (this.ResolvedInputMask);

					this.OnMaskChanged (e);

					this.NotifyPropChange (PropertyIds.EditAs);								
				}
			}
		}
		#endregion // EditAs

		#region EventManager

		/// <summary>
		/// Editor external events reference
		/// </summary>
		[Browsable (false)]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public EventManager EventManager
		{
			get
			{   
				// Created on first use with this control, and consulted by every event raiser
				// before firing.
				if (null == this.eventManager)
					this.eventManager = new EventManager (this);

				return this.eventManager;
			}
		}
		#endregion //EventManager

		#region EditAs serialization
		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeEditAs()
		{
			return EditAsType.AutoSense != this.ctlEditAs;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetEditAs()
		{
			this.ctlEditAs = EditAsType.AutoSense;
		}
		#endregion // EditAs serialization

		#region InputMask
		/// <summary>
		/// Gets or sets the input mask string
		/// </summary>
		/// <remarks>
		///<p class="body">Use this property to override the masks that are automatically applied when you use the EditAs properties for the Edit As types Date, DateTime, and Time. The input mask applies rules about how user input should be formatted and maps user input to a literal or prompt character position.</p>
		/// <p class="body">For examples of setting masks for individual elements within a date, time, or datetime mask, see the <seealso cref="ResolvedInputMask"/> property.</p>
		/// </remarks>
		[RefreshProperties (RefreshProperties.All)]
		[LocalizedDescription("LD_UltraMaskedEdit_P_InputMask")]
		[LocalizedCategory("LC_Mask related")]
		public string InputMask
		{
			get
			{
				return this.ctlInputMask;
			}
			set
			{
				// string.Equals treats two nulls as equal, so assigning the same mask again, or
				// null twice, does nothing. A new non-empty mask is checked against a typed EditAs
				// in the same way as in the EditAs setter, and throws before anything is stored.
				if (!string.Equals( value, this.ctlInputMask ))
				{
					if (null != value && !string.Empty.Equals (value) && 
						EditAsType.UseSpecifiedMask != this.EditAs && 
						0 != (int)this.EditAs &&
						!this.IsMaskValidForEditAs(this.EditAs, value))
					{
						throw new ArgumentException(value + " is not a valid mask for specified " + this.EditAs + " edit as type" );
					}

					this.ctlInputMask = value;

					// If a mask is being set while the edit as type is the auto sense
					// one, switch it to use the specified mask.
					//
					if ( null != this.ctlInputMask && !string.Empty.Equals( this.ctlInputMask ) &&
						0 == (int)this.ctlEditAs )
					{
						// The EditAs switch and its notification happen before MaskChanged is
						// raised, so MaskChanged handlers already see UseSpecifiedMask.
						this.ctlEditAs = EditAsType.UseSpecifiedMask;
						this.NotifyPropChange( PropertyIds.EditAs );
					}

					if ( null != this.UIElement )
						this.UIElement.DirtyChildElements();

					MaskChangedEventArgs e = 
						new MaskChangedEventArgs (this.ResolvedInputMask);

					this.OnMaskChanged (e);

					this.NotifyPropChange (PropertyIds.InputMask);
				}
			}
		}
		
		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeInputMask()
		{
			return null != this.InputMask && 
				!string.Empty.Equals (this.ctlInputMask);
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetInputMask()
		{
			// Clears the field without raising MaskChanged or touching EditAs, so an EditAs that
			// was switched to UseSpecifiedMask stays that way.
			this.ctlInputMask = null;
		}
		#endregion // InputMask

		#region CultureInfo
		/// <summary>
		/// Gets or sets the CultureInfo associated with the control.
		/// </summary>
		/// <remarks>
		///<p class="body">The CultureInfo determines the formatting of user input (i.e. the syntax of date and currency characters) in the control.</p>
		/// <p class="note">Note: For more information about culture-specific settings, see Internationalization in .Net.</p>
		/// </remarks>
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public CultureInfo CultureInfo
		{
			get
			{
				// With no culture assigned, the current thread culture is read on every access, so
				// default masks follow later culture changes. Once a culture is assigned, it is
				// kept.
				if (null == this.ctlCultureInfo)
					return CultureInfo.CurrentCulture;

				return this.ctlCultureInfo;
			}
			set
			{
				// CultureInfo has no equality operator, so this is a reference comparison against
				// the stored field; assigning the current culture explicitly therefore still
				// stores it.
				if (value != this.ctlCultureInfo)
				{
					this.ctlCultureInfo = value;
					this.UIElement.DirtyChildElements();
				}
			}
		}
		#endregion //CultureInfo

		#region Text/Value

		/// <summary>
		/// Controls what the Text property returns and how Text gets set
		/// </summary>
		/// <param name="maskMode">Controls how the text gets returned.</param>
		/// <returns>Returns the text for the control using the specified
		/// MaskMode.</returns>
		/// <remarks>
		/// <p class="body">This method is used to set the DataMode on a per-example basis.</p>
		/// </remarks>
		public string GetText (MaskMode maskMode)
		{
			// Reads the editor's current text in the given mode, bypassing the cached ctlNullText
			// that the Text getter may return.
			return this.MaskEditor.GetText (maskMode);
		}

		/// <summary>
		/// Returns true if the text has been modified since the last time a value or text was set.
		/// </summary>
		internal bool IsTextModified
		{
			get
			{
				return this.textIsModified;
			}
		}

		/// <summary>
		/// The text to display in the control
		/// </summary>
		public override string Text
		{
			get 
			{
				// return the text that was set if it hasn't been modified since
				if (false == this.IsTextModified && null != this.ctlNullText)
				{
					return this.ctlNullText;
				}

				// Otherwise the text comes from the editor in DataMode. If that throws, the last
				// assigned text is returned, or an empty string when none was assigned. For
				// example, after Text = "abc" and no edits, Text returns "abc" whatever the mask
				// kept.
				try
				{
					// call the method to the get the text
					return this.GetText (this.DataMode);
				}
				catch (System.Exception )
				{
					if (null != this.ctlNullText)
					{
						return this.ctlNullText;
					}
					else
					{
						// return empty string if text can't be converted
						return "";
					}
				}
			}
			set
			{
				// handle an exception by simply not setting the text. We
				// need to do this in case the user is manually typing and
				// needs to back-up to correct something.
				//
				try
				{
					// All fields are updated before SetText. Even when the editor rejects the text
					// and the exception is swallowed, Text keeps returning what was assigned until
					// the user edits. ctlValue is cleared, so Value then reads from the editor.
					this.ctlNullText = value;

					this.ctlValue = null;

					this.textIsModified = false;

					// Re-arms select-all for the next time focus enters the control.
					this.selectInOnEnter = true;

					this.MaskEditor.SetText(value);
				}
				catch (System.Exception)
				{
				}
			}
		}

		/// <summary>
		/// Used by ResolvedInputMask to turn the current value's text into a mask. Each character
		/// is preceded by a backslash, which doubles the length: "12" becomes a backslash, 1, a
		/// backslash, 2.
		/// </summary>
		internal static string EscapeMask(string mask) 
		{ 
			// Escape all special chars. 
			StringBuilder sb = new StringBuilder(1 + mask.Length); 

			for (int i = 0, count = mask.Length; i < count; i++) 
			{ 
				sb.Append('\\'); 
				sb.Append(mask[i]); 
			} 

			return sb.ToString(); 
		}

		internal string ResolvedInputMask
		{
			get
			{
				// An explicit InputMask always wins. Without one, UseSpecifiedMask with a stored
				// value uses the escaped value text. Date, Time and DateTime use the editor's
				// culture defaults, with DateTime joining the date and time masks by one space.
				// Any other case returns the null or empty InputMask unchanged.
				string resolvedMask = this.InputMask;

				if (null == resolvedMask || "".Equals (resolvedMask))
				{
					if (EditAsType.UseSpecifiedMask == this.EditAs && null != this.ctlValue)
					{
						resolvedMask = EscapeMask(this.ctlValue.ToString());
					}

					if (EditAsType.Date == this.EditAs)
					{
						resolvedMask = this.MaskEditor.CalcDefaultDateMask (this.CultureInfo);
					}
					else if (EditAsType.Time == this.EditAs)
					{
						resolvedMask = this.MaskEditor.CalcDefaultTimeMask (this.CultureInfo);
					}
					else if (EditAsType.DateTime == this.EditAs)
					{
						resolvedMask = this.MaskEditor.CalcDefaultDateMask (this.CultureInfo)
							+ " " + this.MaskEditor.CalcDefaultTimeMask (this.CultureInfo);

					}
				}

				return resolvedMask;
			}
		}

		internal bool IsMaskValidForEditAs (EditAsType editAs, string mask)
		{
			// The zero value and UseSpecifiedMask always give false, so callers exclude them
			// before calling and accept any mask in those modes. Other edit types are mapped to a
			// data type before the editor performs the check.
			if (0 == (int)editAs || EditAsType.UseSpecifiedMask == editAs)
				return false;

			Type inputType = this.GetDataTypeForEditAs (editAs);

			return EditorWithMask.IsMaskValidForDataType (inputType, mask, this.CultureInfo);
		}

		/// <summary>
		/// Maps a runtime value to an edit type; editAs is always assigned, defaulting to
		/// UseSpecifiedMask. DateTime maps to Date; 8-, 16- and 32-bit integers map to Integer;
		/// 64-bit integers to Long; decimal to Currency. Null, float or any other type returns
		/// false, so 2.5f leaves UseSpecifiedMask while the double 2.5 gives Double.
		/// </summary>
		internal bool TryGetEditAsType(object o, out EditAsType editAs)
		{
			// find default mask for value
			editAs = EditAsType.UseSpecifiedMask;

			if (null == o)
				return false;

			if (o is System.DateTime)
				editAs = EditAsType.Date;
			else if (o is short || o is UInt16)
				editAs = EditAsType.Integer;
			else if (o is int || o is UInt32)
				editAs = EditAsType.Integer;
			else if (o is Int64 || o is UInt64)
				editAs = EditAsType.Long;
			else if (o is byte || o is sbyte)
				editAs = EditAsType.Integer;
			else if (o is decimal)
				editAs = EditAsType.Currency;
			else if (o is string)
				editAs = EditAsType.String;
			else if (o is double)
				editAs = EditAsType.Double;
			else 
				return false;

			return true;
		}

		/// <summary>
		/// Returns ctlValue converted to GetDataType() when its runtime type differs, and the
		/// stored value otherwise. With EditAs Integer and ctlValue (short)7, GetDataType gives int
		/// and Convert.ChangeType returns 7 as an int. A failed conversion is swallowed and the raw
		/// ctlValue returned; null stays null.
		/// </summary>
		internal object GetConvertedValue ()
		{
			if (null != this.ctlValue)
			{
				Type inputType = this.GetDataType ();

				if (this.ctlValue.GetType () != inputType)
				{
					try
					{
						object inlineConvert = System.Convert.ChangeType (this.ctlValue, inputType);
						if (null != inlineConvert)
						{
							return inlineConvert;
						}
					}
					catch (System.Exception )
					{
					}
				}
			}

			return this.ctlValue;

		}

		/// <summary>
		/// For Date, Time and DateTime, the mask follows the control's current EditAs rather than
		/// the argument. For any other current EditAs, the argument is mapped to a type and the
		/// editor supplies the mask for that type.
		/// </summary>
		internal string GetDefaultMaskFor (EditAsType editAs)
		{
			string mask = null;

			if (EditAsType.Date == this.EditAs)
			{
				mask = this.MaskEditor.CalcDefaultDateMask (this.CultureInfo);
			}
			else if (EditAsType.Time == this.EditAs)
			{
				mask = this.MaskEditor.CalcDefaultTimeMask (this.CultureInfo);
			}
			else if (EditAsType.DateTime == this.EditAs)
			{
				mask = this.MaskEditor.CalcDefaultDateMask (this.CultureInfo)
					+ " " + this.MaskEditor.CalcDefaultTimeMask (this.CultureInfo);
			}
			else
			{
				Type inputType = this.GetDataTypeForEditAs (editAs);

				mask = this.MaskEditor.GetMaskForType (inputType, this.CultureInfo);
			}
			return mask;
		}


		/// <summary>
		/// Date, DateTime and Time all share System.DateTime. UseSpecifiedMask and the zero value
		/// fall through to the default and yield null.
		/// </summary>
		private Type GetDataTypeForEditAs (EditAsType editAs)
		{
			switch (editAs)
			{
				case EditAsType.Currency:
					return typeof (decimal);

				case EditAsType.Date:
				case EditAsType.DateTime:
				case EditAsType.Time:
					return typeof (System.DateTime);

				case EditAsType.Double:
					return typeof (double);

				case EditAsType.Integer:
					return typeof (int);

				case EditAsType.String:
					return typeof (string);

				case EditAsType.Long:
					return typeof (Int64);

				default:
					return null;
			}
		}

		/// <summary>
		/// UseSpecifiedMask always edits strings, and typed modes use the fixed mapping. With the
		/// zero value, the type of the last Value assignment wins, then the type implied by the
		/// stored value, and finally string; for example, after Value = 5L, currentType is Int64.
		/// </summary>
		internal Type GetDataType()
		{
			if (EditAsType.UseSpecifiedMask == this.EditAs)
				return typeof (string);

			if (0 == (int)this.EditAs)
			{
				if (null != this.currentType)
					return this.currentType;

				EditAsType editAs;

				if (TryGetEditAsType(this.ctlValue, out editAs))
				{
					return GetDataTypeForEditAs (editAs);
				}
				
				return typeof (string);
			}

			return this.GetDataTypeForEditAs (this.EditAs);
		}

		/// <summary>
		/// The value as an object
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Bindable( true )]
		public object Value
		{
			get
			{
				// An unedited value comes back exactly as stored, so Value = (short)7 returns a
				// short. After an edit, or when nothing is cached, the editor's value is used. If
				// reading it throws, GetConvertedValue supplies a fallback, and DBNull replaces
				// null.
				if (false == this.IsTextModified && null != this.ctlValue)
				{
					return this.ctlValue;
				}

				try
				{
					return this.MaskEditor.Value;
				}
				catch (System.Exception )
				{
					object retValue = this.GetConvertedValue ();
					return retValue != null ? retValue : System.DBNull.Value;
				}

			}
			set
			{
				// The cache is written before the editor receives the value, so the getter returns
				// this value until the user edits, even if the editor's setter throws.
				this.ctlValue = value;

				// The ctlValue is the current value so the 
				// text is NOT modified at the time this is set.
				//
				this.textIsModified = false;

				this.selectInOnEnter = true;

				this.MaskEditor.Value = value;

				EditAsType editAs;
				// Only the zero-valued EditAs reacts to the value's type. currentType records the
				// type, and the mask is the editor's mask for that exact type, or
				// GetDefaultMaskFor when the editor has none. DataTypeChanged then reports the
				// type, the edit type and the mask. An explicitly set EditAs leaves type and mask
				// untouched.
				if (0 == (int)this.EditAs && TryGetEditAsType(this.ctlValue, out editAs))
				{
					this.currentType = this.ctlValue.GetType ();
					string mask = this.MaskEditor.GetMaskForType(this.currentType, this.CultureInfo);
					if (null == mask || mask.Length <= 0)
						mask = this.GetDefaultMaskFor(editAs);

					DataTypeChangedEventArgs e = 
						new DataTypeChangedEventArgs (this.currentType, editAs, mask);

					this.OnDataTypeChanged (e);
				}
			}
		}
		#endregion //Text/Value

		#region Nullable
		/// <summary>
		/// Gets or sets whether the editable value is nullable
		/// </summary>
		[LocalizedDescription("LDR_Nullable")]
		[LocalizedCategory("LC_Behavior")]
		public bool Nullable
		{
			get
			{
				return this.ctlNullable;
			}
			set
			{
				if (value != this.ctlNullable)
				{
					this.ctlNullable = value;
					this.NotifyPropChange (PropertyIds.Nullable);
				}
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		protected bool ShouldSerializeNullable()
		{
			// Serialized only when false, since true is the default.
			return false == this.ctlNullable;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetNullable()
		{
			this.ctlNullable = true;
		}
		#endregion // Nullable

		#region NullText
		/// <summary>
		/// Gets or sets the text value to associate with null values 
		/// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LDR_NullText")]
		public string NullText
		{
			get
			{
				return this.nullText;
			}
			set
			{
				// There is no equality check, so every assignment repaints once the root element
				// exists.
				this.nullText = value;

				if ( null != this.UIElement )
					this.UIElement.DirtyChildElements();
			}
		}
		#endregion //NullText

		#region PromptChar
		/// <summary>
		/// The character used to prompt for input
		/// </summary>
		/// <remarks>
		///<p class="body">Setting this property has no affect on the default masks for the date and time Edit As types.</p>
		/// <p class="body">If you are using a non-default prompt character, you should also change the character to be consistent in any custom masks you apply to the editor.</p>
		/// </remarks>
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_PromptChar")]
		public char PromptChar
		{
			get
			{
				return this.ctlPromptCharacter;
			}
			set
			{
				if (value != this.ctlPromptCharacter)
				{
					// A zero character is stored as a space rather than rejected, while the three
					// control characters listed below throw instead.
					if (0 == value)
						value = ' ';

					if ("\u0008\t\u0013".IndexOf (value) >= 0)
					{
						throw new System.Exception (StringResources.GetString("LE_V2_Exception_39"));
					}

					this.ctlPromptCharacter = value;
					this.UIElement.DirtyChildElements();
					this.NotifyPropChange (PropertyIds.PromptChar);
				}
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeNullText()
		{
			return (null != this.nullText);
		}

		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetNullText()
		{
			this.NullText = null;
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializePromptChar()
		{
			return DefaultPromptChar != this.ctlPromptCharacter;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetPromptChar()
		{
			this.ctlPromptCharacter = DefaultPromptChar;
		}
		#endregion // PromptChar

		#region SelectedTextBackColor

		/// <summary>
		/// The background color for selected text.
		/// </summary>
		/// <remarks>
		///<p class="body">The selected text color affects the color used to shade text in the active portion of the control when there is a selected section.</p>
		/// <seealso cref="SelectedTextForeColor"/>
		/// </remarks>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_SelectedTextBackColor")]
		public System.Drawing.Color SelectedTextBackColor
		{
			get
			{
				// The colour is held by the editor, so reading it, as
				// ShouldSerializeSelectedTextBackColor does, creates the editor if needed.
				return this.MaskEditor.SelectedTextBackColor;
			}
			set
			{
				this.MaskEditor.SelectedTextBackColor = value;

				// The MaskEditor & Editor share these values, so the Editor's
				// settings must be updated as well.
				// 
				((Infragistics.Win.EditorWithMask)this.Editor).SelectedTextBackColor = value;
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeSelectedTextBackColor()
		{
			// Compared against the system highlight colour, so a colour equal to it is never
			// serialized.
			return SystemColors.Highlight != this.SelectedTextBackColor;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetSelectedTextBackColor()
		{
			this.SelectedTextBackColor = SystemColors.Highlight;
		}
		#endregion // SelectedTextBackColor

		#region SelectedTextForeColor

		/// <summary>
		/// The foreground color for selected text.
		/// </summary>
		/// <remarks>
		///<p class="body">The selected text color affects the color used to shade text in the active portion of the control when there is a selected section.</p>
		/// <seealso cref="SelectedTextBackColor"/>
		/// </remarks>
		[LocalizedDescription("LD_UltraMaskedEdit_P_SelectedTextForeColor")]
		[LocalizedCategory("LC_Appearance")]
		public System.Drawing.Color SelectedTextForeColor
		{
			get
			{
				return this.MaskEditor.SelectedTextForeColor;
			}
			set
			{
				this.MaskEditor.SelectedTextForeColor = value;

				// The MaskEditor & Editor share these values, so the Editor's
				// settings must be updated as well.
				// 
				((Infragistics.Win.EditorWithMask)this.Editor).SelectedTextForeColor = value;
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeSelectedTextForeColor()
		{
			return SystemColors.HighlightText != this.SelectedTextForeColor;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetSelectedTextForeColor()
		{
			this.SelectedTextForeColor = SystemColors.HighlightText;
		}
		#endregion // SelectedTextForeColor

		#region PadChar
		/// <summary>
		/// The character to use to pad empty positions
		/// </summary>
		[LocalizedCategory("LC_Mask related")]
		[TypeConverter(typeof(CharTypeConverter))]
		[LocalizedDescription("LD_UltraMaskedEdit_P_PadChar")]
		public char PadChar
		{
			get
			{
				return this.ctlPaddingCharacter;
			}
			set
			{
				if (value != this.ctlPaddingCharacter)
				{
					// Unlike PromptChar, a zero pad character throws rather than becoming a space;
					// the same three control characters are also refused.
					if (0 == value)
					{
						throw new System.Exception (StringResources.GetString("LE_Exception_5"));
					}

					if ("\u0008\t\u0013".IndexOf (value) >= 0)
					{
						throw new System.Exception (StringResources.GetString("LE_Exception_6"));
					}

					this.ctlPaddingCharacter = value;
					this.UIElement.DirtyChildElements();
					this.NotifyPropChange (PropertyIds.PadChar);
				}
			}
		}

		/// <summary>
		/// Gets or sets a value representing the number of characters to buffer when the input does not completely match the mask for the text.
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_P_Padding")]
		[LocalizedCategory("LC_Appearance")]
		public int Padding
		{
			get
			{
				return this.ctlPadding;
			}
			set
			{
				// Zero is allowed and only negative values throw; a valid change reapplies the
				// auto height.
				if (value != this.ctlPadding)
				{
					// Return an argument out of range exception if an illegal value is being set.
					//
					if ( value < 0 )
						throw new ArgumentOutOfRangeException( StringResources.GetString("LER_Exception_29"), value, StringResources.GetString("LER_Exception_30") );

					this.ctlPadding = value;
					this.AutoSizeEditor();
					this.NotifyPropChange (PropertyIds.Padding);
				}
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializePadding()
		{
			return DefaultPadding != this.ctlPadding;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetPadding()
		{
			// Writes the field without resizing.
			this.ctlPadding = DefaultPadding;
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializePadChar()
		{
			return DefaultPadChar != this.ctlPaddingCharacter;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetPadChar()
		{
			this.ctlPaddingCharacter = DefaultPadChar;
		}
		#endregion // PadChar

		#region Sections
		/// <summary>
		/// The available sections (corresponding to the mask)
		/// </summary>
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public SectionsCollection Sections
		{
			get
			{
				// Sections come from the editor; HandleSubObjectPropChange re-raises changes from
				// this collection as PropertyIds.Sections.
				return this.MaskEditor.Sections;
			}
		}
		#endregion //Sections

		#region DisplayChars
		/// <summary>
		/// Collection of display characters that determine what can be input in the control and how it gets formatted
		/// </summary>
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public DisplayCharsCollection DisplayChars
		{
			get
			{
				// Design-time callers get null instead of the editor's collection.
				if (this.DesignMode)
					return null;

				return this.MaskEditor.DisplayChars;
			}
		}
		#endregion //DisplayChars

		#region DesignMode
		/// <summary>
		/// Indicates whether the control is in design mode.
		/// </summary>
		internal new bool DesignMode
		{
			// Hides Control.DesignMode with an internal property that returns the same value.
			get
			{
				return base.DesignMode;
			}
		}
		#endregion // DesignMode

		#region ReadOnly
		/// <summary>
		/// Makes the text in the control read-only
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_P_ReadOnly")]
		public bool ReadOnly
		{
			get
			{
				return this.ctlReadOnly;
			}
			set
			{
				// Stored without an equality check. ResolveAppearance uses the flag to choose the
				// read-only back colour on the next repaint.
				this.ctlReadOnly = value;
				this.UIElement.DirtyChildElements();
			}
		}
		#endregion //ReadOnly

		#region DisplayMode
		/// <summary>
		/// Controls how text will be returned by the Text and SelectedText properties by default
		/// </summary>
		/// <remarks>
		///<p class="body">You can display the control and all of its elements using the control’s masked and unmasked modes by setting the DataMode, DisplayMode, and ClipMode properties. You can also use the DataMode property to control how the text is returned by the Text and SelectedText properties.</p>
		/// <seealso cref="DataMode"/>
		/// <seealso cref="ClipMode"/>
		/// <seealso cref="ResolvedInputMask"/>
		/// </remarks>
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_DisplayMode")]
		public MaskMode DisplayMode
		{
			get
			{
				return this.ctlDisplayMode;
			}
			set
			{
				// Out-of-range modes throw. A focused control is not repainted here, so it keeps
				// its current display until something else dirties it, for instance OnLostFocus.
				if (!Enum.IsDefined(typeof(MaskMode), value))
				{
					throw new System.ComponentModel.InvalidEnumArgumentException(StringResources.GetString("LER_Exception_31"),(int)value, typeof(MaskMode));
				}

				if (value != this.ctlDisplayMode)
				{
					this.ctlDisplayMode = value;

					// If not focused, dirty the child elements as well.
					//
					if ( !this.Focused )
						this.UIElement.DirtyChildElements();

					this.NotifyPropChange (PropertyIds.DisplayMode);				
				}
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeDisplayMode()
		{
			return DefaultDisplayMode != this.ctlDisplayMode;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetDisplayMode()
		{
			this.ctlDisplayMode = DefaultDisplayMode;
		}

		#endregion // DisplayMode

		#region DataMode
		/// <summary>
		/// Controls how the control returns data to its Text and SelectedText properties
		/// </summary>
		/// <remarks>
		///<p class="body">By default, the control returns the text including literals. You can display the control and all of its elements using the control’s masked and unmasked modes by setting the DataMode, DisplayMode, and ClipMode properties. You can also use the DataMode property to control how the text is returned by the Text and SelectedText properties.</p>
		/// <seealso cref="DisplayMode"/>
		/// <seealso cref="ClipMode"/>
		/// <seealso cref="ResolvedInputMask"/>
		/// </remarks>
		[LocalizedCategory("LC_Mask related")]
		[LocalizedDescription("LD_UltraMaskedEdit_P_DataMode")]
		public MaskMode DataMode
		{
			get
			{
				return this.ctlDataMode;
			}
			set
			{
				if (!Enum.IsDefined(typeof(MaskMode), value))
				{
					throw new System.ComponentModel.InvalidEnumArgumentException(StringResources.GetString("LER_Exception_32"),(int)value, typeof(MaskMode));
				}

				if (value != this.ctlDataMode)
				{
					// DataMode changes what the Text getter asks the editor for; no repaint is
					// done.
					this.ctlDataMode = value;
					this.NotifyPropChange (PropertyIds.DataMode);
				}	
			}
		}
		#endregion // DataMode

		#region ClipMode
		/// <summary>
		/// Controls how data is returned from the editing control
		/// </summary>
		/// <remarks>
		///<p class="body">By default, the control copies the text including literals. You can display the control and all of its elements using the control’s masked and unmasked modes by setting the DataMode, DisplayMode, and ClipMode properties. You can also use the DataMode property to control how the text is returned by the Text and SelectedText properties. </p>
		/// <seealso cref="DataMode"/>
		/// <seealso cref="DisplayMode"/>
		/// <seealso cref="ResolvedInputMask"/>
		/// </remarks>
		[LocalizedDescription("LD_UltraMaskedEdit_P_ClipMode")]
		[LocalizedCategory("LC_Mask related")]
		public MaskMode ClipMode
		{
			get
			{
				return this.ctlClipMode;
			}
			set
			{
				if (!Enum.IsDefined(typeof(MaskMode), value))
				{
					throw new System.ComponentModel.InvalidEnumArgumentException(StringResources.GetString("LER_Exception_33"),(int)value, typeof(MaskMode));
				}

				if (value != this.ctlClipMode)
				{
					// Stored and notified only; nothing is repainted.
					this.ctlClipMode = value;
					this.NotifyPropChange (PropertyIds.ClipMode);
				}

			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeDataMode()
		{
			return DefaultDataMode != this.ctlDataMode;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetDataMode()
		{
			this.ctlDataMode = DefaultDataMode;
		}


		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeClipMode()
		{
			return DefaultClipMode != this.ctlClipMode;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetClipMode()
		{
			this.ctlClipMode = DefaultClipMode;
		}

		#endregion // ClipMode

		#region CurrentState
		/// <summary>
		/// Returns an object representing various editing information about the current state. Used during undo/redo
		/// </summary>
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public MaskedEditState CurrentState
		{
			get
			{
				return this.MaskEditor.CurrentState;
			}
		}
		#endregion //CurrentState

		#region KeyActionMappings
		/// <summary>
		/// Returns the mapping of key presses to actions used while editing this control. Used during undo/redo
		/// </summary>
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public KeyActionMappings KeyActionMappings
		{
			get
			{
				return this.MaskEditor.KeyActionMappings;
			}
		}
		#endregion //KeyActionMappings

		#region PerformAction
		/// <summary>
		/// Executes the specified mask action
		/// </summary>
		/// <param name="actionCode">Indicates the action to perform</param>
		/// <param name="shift">Indicates whether the shift key was pressed</param>
		/// <param name="control">Indicates whether the control key was pressed</param>
		/// <returns>True if the action was executed, otherwise false</returns>
		/// <remarks>
		/// <p class="code">The specified action is executed, and it’s effect is prescribed by the current state of the control.</p>
		/// </remarks>
		public virtual bool PerformAction (MaskedEditAction actionCode, bool shift, bool control)
		{
			// Cut, Copy and Paste all go through this virtual method, so an override sees
			// clipboard actions as well as direct calls.
			return this.MaskEditor.PerformAction (actionCode, shift, control);
		}
		#endregion //PerformAction

		#region OnVisibleChanged (override)
		/// <summary>
		/// Raised when the value of the Visible property has changed
		/// </summary>
		protected override void OnVisibleChanged (EventArgs e)
		{
			// Every visibility change re-arms select-all for the next entry. An editor already in
			// edit mode has its caret moved to the start with nothing selected.
			base.OnVisibleChanged (e);

			// when the control is displayed, it should be selected
			this.selectInOnEnter = true;

			if ( this.MaskEditor.IsInEditMode )
			{
				this.MaskEditor.SelectionStart = 0;
				this.MaskEditor.SelectionLength = 0;
			}
		}
		#endregion //OnVisibleChanged	
    
		#region PlayBeep
		/// <summary>
		/// Causes the control to Beep.
		/// </summary>
		internal void PlayBeep ()
		{
			this.MaskEditor.Beep ();
		}
		#endregion //PlayBeep

		#region IsFullyInput
		/// <summary>
		/// Indicates whether the text field is now fully input.
		/// </summary>
		[Browsable( false )]
		public bool IsFullyInput
		{
			get
			{
				return this.MaskEditor.IsValid;
			}
		}
		#endregion //IsFullyInput

		#region Activation Timer
		/// <summary>
		/// Runs once per StartActivationTimer call; the timer is stopped first so it does not tick
		/// again. The UI permission is asserted around making this control its container's active
		/// control, and any failure is ignored. pendingActivationControl is cleared afterwards in
		/// every case.
		/// </summary>
		private void OnActivationTimerTick(object sender, EventArgs e)
		{
			if ( null != this.activationTimer )
				this.activationTimer.Stop();

			try
			{
				UIPermission permission = new UIPermission(UIPermissionWindow.AllWindows);
				permission.Assert();

				IContainerControl container = this.GetContainerControl();

				if ( null != container )
					container.ActiveControl = this;

				CodeAccessPermission.RevertAssert();
			}
			catch
			{
			}

			pendingActivationControl = null;
		}

		/// <summary>
		/// Makes this control active on a later timer tick instead of immediately. The 5 ms timer
		/// is created once per control and reused. pendingActivationControl is static, so starting
		/// a second control overwrites the first one's entry, although each control keeps its own
		/// timer.
		/// </summary>
		internal void StartActivationTimer()
		{
			if ( null == this.activationTimer )
			{
				this.activationTimer = Infragistics.Win.Utilities.CreateTimer();
				this.activationTimer.Interval = 5;
				this.activationTimer.Tick += new System.EventHandler(this.OnActivationTimerTick);
			}

			pendingActivationControl = this;
			this.activationTimer.Start();
		}
		#endregion // Activation Timer

		#region OnEnter
		/// <summary>
		/// Raised when the control is entered.
		/// </summary>
		protected override void OnEnter(EventArgs e)
		{
			// Select-all on entry happens only when it was re-armed by a Text or Value assignment
			// or a visibility change. It is skipped while a mouse press is being processed, so
			// entering by a click does not select everything.
			if ( this.selectInOnEnter && false == this.doubleClick )
			{
				this.SelectAll ();
			}
			
			// This should happen after the select all.
			//
			this.selectInOnEnter = false;

			base.OnEnter (e);
		}
		#endregion //OnEnter

		#region ToggleInsertMode

		/// <summary>
		/// Toggles the insert mode of edit control
		/// </summary>
		public void ToggleInsertMode ()
		{
			this.MaskEditor.ToggleInsertMode();
		}
		#endregion //ToggleInsertMode

		#region OnCreateControl
		/// <summary>
		/// Raised when the control is loaded.
		/// </summary>
		protected override void OnCreateControl()
		{
			base.OnCreateControl();

			// The requested data type and mask are replayed as events once the control is created.
			// Each is raised only when set, carrying the type of ctlValue, or null when no value
			// is stored.
			if ( 0 != (int)this.requestedDataType )
			{
				DataTypeChangedEventArgs e = new DataTypeChangedEventArgs( 
					null != this.ctlValue ? this.ctlValue.GetType() : null, 
					this.requestedDataType, 
					this.requestedInputMask );

				this.OnDataTypeChanged( e );
			}

			if ( null != this.requestedInputMask && !string.Empty.Equals( this.requestedInputMask ) )
			{
				MaskChangedEventArgs e = new MaskChangedEventArgs (this.requestedInputMask);
				this.OnMaskChanged( e );
			}
		}
		#endregion // OnCreateControl

		#region OnKeyDown
		/// <summary>
		/// Raised when the control gets a key down message.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
		{
			// The base call runs first, so KeyDown subscribers can mark a key handled and keep it
			// from the editor. Only keys that the editor counts as input keys are forwarded.
			base.OnKeyDown(e);

			// don't bother processing since this key has already been handled.
			//
			if ( e.Handled )
				return;

			if (this.MaskEditor.IsInputKey(e.KeyData))
			{
				this.EditorOwnerInfo.RaiseKeyDown (e);
			}
		}
		#endregion // OnKeyDown

		#region OnKeyUp (override)
		/// <summary>
		/// Raised whenever the user releases a keyboard key
		/// </summary>
		protected override void OnKeyUp(KeyEventArgs e)
		{
			// Mirrors OnKeyDown: KeyUp subscribers run first, and only unhandled input keys reach
			// the owner.
			base.OnKeyUp(e);

			// don't bother processing since this key has already been handled.
			//
			if ( e.Handled )
				return;

			if (this.MaskEditor.IsInputKey(e.KeyData))
			{
				this.EditorOwnerInfo.RaiseKeyUp (e);
			}
		}
		#endregion // OnKeyUp (override)

		#region OnKeyPress
		/// <summary>
		/// Event raised when the control receives a KeyPress message
		/// </summary>
		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			// Unlike KeyDown and KeyUp, key presses are forwarded without an input-key test; only
			// presses already marked handled are held back.
			base.OnKeyPress(e);

			// don't bother processing since this key has already been handled.
			//
			if ( e.Handled )
				return;

			// let the embeddable editor owner process any keys
			// that were not sent to the editor
			// 
			EditorOwnerInfo.RaiseKeyPress(e);
		}
		#endregion // OnKeyPress

		#region IsInputChar
		/// <summary>
		/// Determines whether the character that was pressed is a valid input character.
		/// </summary>
		/// <param name="charCode">The character to test.</param>
		/// <returns>True if the character is a valid input character; false if the character should be handled in the process chars method.</returns>
		protected override bool IsInputChar(char charCode)
		{
			// Characters typed with Ctrl held are reported as non-input, so Windows Forms first
			// offers them to dialog-character processing such as mnemonics. All other characters
			// count as input.
			if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
				return false;

			return true;
		}

		#endregion // IsInputChar

		#region IsInputKey
		/// <summary>
		/// Determines if the key is an input key (indicating that it needs to be sent to the KeyDown/Up event)
		/// </summary>
		/// <param name="keyData">The key to process.</param>
		/// <returns>True if the key is an input key (or should be redirected into the edit); otherwise false.</returns>
		protected override bool IsInputKey(Keys keyData)
		{
			// The same editor test that filters KeyDown and KeyUp forwarding decides which keys
			// Windows Forms treats as input keys for this control.
			return this.MaskEditor.IsInputKey(keyData);
		}
		#endregion // IsInputKey

		#region InsertMode	
		/// <summary>
		/// Indicates whether or not the control is in insert mode.
		/// </summary>
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public bool InsertMode
		{
			get
			{
				return this.MaskEditor.InsertMode;
			}
			set
			{
				this.MaskEditor.InsertMode = value;
				this.NotifyPropChange (PropertyIds.InsertMode);
			}
		}
		#endregion // InsertMode
    
		#region ControlUIElement
		/// <summary>
		/// The control's root UI element
		/// </summary>
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		protected override Infragistics.Win.ControlUIElementBase ControlUIElement
		{
			get
			{
				// Built on first access using the control's Bounds; OnResize later replaces that
				// rectangle with ClientRectangle. UIElement returns the field without creating it,
				// so it stays null until something reads ControlUIElement, which is why callers
				// check it for null.
				if ( null == this.controlUIElement )
				{
					this.controlUIElement = new MaskedEditControlUIElement(this);
					this.controlUIElement.Rect = this.Bounds;
				}

				return this.controlUIElement;
			}
		}
		#endregion // ControlUIElement

		#region UIElement
		/// <summary>
		/// Returns the control's root UI element
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		public Infragistics.Win.ControlUIElementBase UIElement
		{
			get
			{
				return this.controlUIElement;
			}
		} 
		#endregion // UIElement

		#region IsInitialized
		/// <summary>
		/// Indicates to the outside world whether the control is initialized.
		/// </summary>
		/// <returns>True if the UI element exists and the sections cache is valid.</returns>
		[Browsable( false )]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		public bool IsInitialized
		{
			get
			{
				// True only when the root element exists and the editor reports at least one
				// section; reading Sections creates the editor if needed.
				if ( null == this.UIElement )
					return false;

				if ( null == this.Sections || this.Sections.Count <= 0 )
					return false;

				return true;
			}
		}
		#endregion // IsInitialized

		#region SelectionStart
		/// <summary>
		/// Gets or sets the starting point of text selected in the text box.
		/// </summary>
		/// <remarks>
		/// <p class="code">The SelectionStart property specifies where to start highlighting the text in a text box. The SelectionStart property value ranges from zero to the number of characters in the text box. A value equal to the number of characters in the text box specifies that the selection is empty and that the insertion point is at the end of the text. The default SelectionStart value is zero indicating insertion point is at the beginning of text.</p>
		/// </remarks>
		[Browsable( false )]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		public int SelectionStart 
		{
			get
			{
				return this.MaskEditor.SelectionStart;
			}
			set
			{
				this.MaskEditor.SelectionStart = value;
			}
		}
		#endregion // SelectionStart

		#region SelectionLength
		/// <summary>
		/// Gets or sets the number of characters selected in the text box.
		/// </summary>
		/// <remarks>
		/// <p class="code">The SelectionLength property specifies the number of characters selected in a text box and ranges from zero to the text length minus the start selection position. Setting SelectionLength to zero clears the selection and only the location for insertion is available.</p>
		/// </remarks>
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public int SelectionLength 
		{
			get
			{
				return this.MaskEditor.SelectionLength;
			}
			set
			{
				this.MaskEditor.SelectionLength = value;
			}
		}
		#endregion // SelectionLength

		#region Delete
		/// <summary>
		/// Performs a deletion of the current selection or current section
		/// </summary>
		public virtual bool Delete()
		{
			return this.MaskEditor.Delete ();
		}
		#endregion // Delete

		#region Cut
		/// <summary>
		/// Cuts the currently selected text in the control and copies it to the Clipboard.
		/// </summary>
		/// <remarks>
		/// <p class="body">Like the other Clipboard Editing methods, the <seealso cref="Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.Cut()"/> method allows an UltraWinMaskedEdit control to emulate an edit control. This probably won’t be used as often as the <seealso cref="Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.Copy()"/> method.</p>
		/// <p class="body">For more information about using the Clipboard from the control, see <seealso cref="Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.Copy()"/>.</p>
		/// </remarks>
		public void Cut ()
		{
			this.PerformAction(MaskedEditAction.Cut, false, false);
		}
		#endregion // Cut

		#region Paste
		/// <summary>
		/// Pastes the contents of the Clipboard into the control.
		/// </summary>
		public void Paste ()
		{
			this.PerformAction (MaskedEditAction.Paste, false, false);
		}
		#endregion // Paste

		#region SelectAll
		/// <summary>
		/// Selects all text/sections in the control
		/// </summary>
		public void SelectAll()
		{
			this.MaskEditor.SelectAll();
		}
		#endregion // SelectAll

		#region Select
		/// <summary>
		/// Selects the specified range of text.
		/// </summary>
		/// <param name="start">Selection starting position.</param>
		/// <param name="length">Selection length.</param>
		public void Select (int start, int length)
		{
			// Start is written before length, each as a separate call to the editor.
			this.SelectionStart = start;
			this.SelectionLength = length;
		}
		#endregion // Select

		#region Copy
		/// <summary>
		/// Copies the text in the editor to the Clipboard.
		/// </summary>
		/// <remarks>
		/// <p class="body">When <see cref="Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.Copy()"/> is called, the text currently selected in the control is copied to the Clipboard. Like the other Clipboard Editing methods, the <see cref="Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.Cut()"/> and <see cref="Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.Paste()"/> methods allow an UltraMaskedEdit control to emulate an edit control.</p>
		/// <p class="body">The text copied to the Clipboard depends on the DataMode, the DisplayMode and the ClipMode properties.</p>
		/// </remarks>		
		public void Copy ()
		{
			this.PerformAction(MaskedEditAction.Copy, false, false);
		}
		#endregion // Copy

		#region SelectedText
		/// <summary>
		/// Gets or sets the currently selected text in the control.
		/// </summary>
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden )]
		[Browsable( false )]
		public string SelectedText 
		{
			get
			{
				return this.MaskEditor.SelectedText;
			}
			set
			{
				this.MaskEditor.SelectedText = value;
				this.NotifyPropChange (PropertyIds.SelectedText);
			}
		}
		#endregion // SelectedText

		#region DefaultSize
		/// <summary>
		/// Gets the default size of the control.
		/// </summary>
		/// <value>The default size is 100 X the ideal height</value>
		protected override Size DefaultSize
		{
			get
			{
				// Width is fixed at 100. Height comes from IdealHeight, so the editor and owner
				// info are created the first time the default size is read.
				return new Size(100, this.IdealHeight);
			}
		}
		#endregion // DefaultSize

		#region AutoSizeEditor
		private void AutoSizeEditor()
		{
			// Only the height is forced; the width is untouched, and with AutoSize off nothing
			// changes.
			if ( this.AutoSize )
				this.Height = this.IdealHeight;
		}
		#endregion // AutoSizeEditor

		#region AutoSize
		/// <summary>
		/// Gets or sets whether the editor resizes itself to fit the default size
		/// </summary>
		[LocalizedDescription("LD_UltraMaskedEdit_P_AutoSize")]
		[LocalizedCategory("LC_Behavior")]
		public bool AutoSize
		{
			get
			{
				return this.autoSize;
			}
			set
			{
				if (value != this.autoSize)
				{
					this.autoSize = value;

					// Turning AutoSize on snaps the height immediately; turning it off keeps the
					// current height.
					if ( this.autoSize )
					{
						// resize the editor to match the default height
						// 
						this.AutoSizeEditor();
					}

					this.NotifyPropChange (PropertyIds.AutoSize);
				}
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeAutoSize()
		{
			return false == this.autoSize;
		}


		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public bool ResetAutoSize()
		{
			// Sets the field and returns its new value, true; no resize is done.
			return this.autoSize = true;
		}
		#endregion // AutoSize

		#region IdealHeight
		/// <summary>
		/// Returns the ideal height based on the current font and border style
		/// </summary>
		private int IdealHeight
		{
			get
			{
				// Asks the editor for its preferred size, with the vertical dimension preferred
				// and fixed and the horizontal one not preferred, and keeps only the height.
				return this.MaskEditor.GetSize(
					this.EditorOwnerInfo,
					null,
					true,							// VerticalPreferred
					false,							// HorizontalPreferred
					true							// VerticalFixed
					).Height;
			}
		}
		#endregion // IdealHeight

		#region NotifyPropChange override

		internal void RefreshAfterPropChange (PropChangeInfo propChange)
		{
			// Performs the resize-and-repaint half of HandleSubObjectPropChange without raising
			// any notification.
			this.AutoSizeEditor ();

			if ( null != this.UIElement )
				this.UIElement.DirtyChildElements();
		}

		/// <summary>
		/// Event subscribed to by the PropertyCollection objects
		/// </summary>
		protected SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				// Created once, so the same delegate instance is added to and removed from every
				// appearance object.
				if (null == this.subObjectPropChangeHandler)
					this.subObjectPropChangeHandler = new SubObjectPropChangeEventHandler (this.HandleSubObjectPropChange);

				return this.subObjectPropChangeHandler;
			}
		}
		/// <summary>
		/// Called when a sub object generates a propchange notification
		/// </summary>
		/// <param name="propChange"></param>
		internal void HandleSubObjectPropChange (Infragistics.Shared.PropChangeInfo propChange)
		{
			// Every sub-object change resizes and repaints first. The change is then re-raised
			// under the property whose root appearance, or whose Sections collection, produced it.
			// A change from any other source, such as an appearance that lives only in the
			// Appearances collection, stops after the repaint.
			this.AutoSizeEditor();

			if ( null != this.UIElement )
				this.UIElement.DirtyChildElements();

			PropertyIds propId;

			if ( this.HasAppearance &&
				propChange.Source == this.appearanceHolder.RootAppearance )
				propId = PropertyIds.Appearance;
			else if ( this.HasMaskLiteralsAppearance &&
				propChange.Source == this.maskedTextAppearance.RootAppearance )
				propId = PropertyIds.MaskLiteralsAppearance;
			else if ( this.HasPromptCharacterAppearance &&
				propChange.Source == this.promptCharAppearance.RootAppearance )
				propId = PropertyIds.PromptCharacterAppearance;
			else if ( propChange.Source == this.Sections )
				propId = PropertyIds.Sections;
			else
				return;

			this.NotifyPropChange (propId, propChange);
		}
		#endregion // NotifyPropChange override

		#region OnFontChanged

		/// <summary>
		/// Called when the value of the Font property has been changed.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged (e);

			// A new font can change the editor's preferred height, so the auto height is
			// reapplied.
			this.AutoSizeEditor ();
		}
		#endregion // OnFontChanged

		#region About
		/// <summary>
		/// This property is not meant to be used directly. Returns the About property meant just for
		/// displaying the UltraLicense information.
		/// </summary>
		[DesignOnly(true)]
		[Editor(typeof(Infragistics.Shared.AboutDialogEditor),typeof(System.Drawing.Design.UITypeEditor))]
		[LocalizedDescription("LD_UltraMaskedEdit_P_About")]
		[LocalizedCategory("LC_Design")]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility (DesignerSerializationVisibility.Hidden)]
		[ParenthesizePropertyName(true)]
		public object About
		{
			get
			{
				// Always null; the attributes only attach the about-dialog editor to this entry in
				// the designer.
				return null;
			}
		}
		#endregion //About

		#region IUltralicensedComponentImplementation
		Infragistics.Shared.UltraLicense Infragistics.Shared.IUltraLicensedComponent.License
		{
			// Returns the license validated in the constructor, or null after Dispose.
			get
			{
				// our license
				return this.license;
			}
		}
		#endregion //IUltralicensedComponentImplementation

		#region OnResize
		/// <summary>
		/// OnResize override
		/// </summary>
		/// <param name="e"></param>
		protected override void OnResize(EventArgs e)
		{
			// The height is forced before base.OnResize raises Resize, so subscribers see the auto
			// height. The root element is then fitted to the client area rather than the outer
			// bounds.
			this.AutoSizeEditor ();

			base.OnResize (e);

			if ( null != this.controlUIElement )
			{
				this.controlUIElement.Rect = this.ClientRectangle;
			}
		}
		#endregion //OnResize

		#region OnValidating
		/// <summary>
		/// Occurs when the control is validating.
		/// </summary>
		/// <param name="e">A CancelEventArgs that contains the event data.</param>
		protected override void OnValidating(System.ComponentModel.CancelEventArgs e)
		{
			// If an activation is pending, cancel it and the validation.
			if ( null != this.activationTimer && this.activationTimer.Enabled )
			{
				// While the activation timer is running, validation is cancelled and the timer
				// stopped, so the queued activation does not happen. The static entry is cleared
				// only if it still names this control.
				if ( this == pendingActivationControl )
					pendingActivationControl = null;

				this.activationTimer.Stop();

				e.Cancel = true;
				return;
			}

			base.OnValidating (e);
		}
		#endregion // OnValidating

		#region MinValue / MaxValue
		/// <summary>
		/// Gets or sets the minimum value.
		/// </summary>
		[Editor(typeof(Infragistics.Shared.PrimitiveTypeUITypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LDR_MinValue")]
		[TypeConverter(typeof(Infragistics.Shared.PrimitiveTypeConverter))]
		public object MinValue
		{
			get
			{
				return this.minValue;
			}
			set
			{
				this.minValue = value;
			}
		}

		/// <summary>
		/// Gets or sets the maximum value.
		/// </summary>
		[Editor(typeof(Infragistics.Shared.PrimitiveTypeUITypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LDR_MaxValue")]
		[TypeConverter(typeof(Infragistics.Shared.PrimitiveTypeConverter))]
		public object MaxValue
		{
			get
			{
				return this.maxValue;
			}
			set
			{
				this.maxValue = value;
			}
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeMinValue()
		{
			return null != this.minValue;
		}

		/// <summary>
		/// Serialization Method
		/// Returns true if valid property settings have been made
		/// </summary>
		public bool ShouldSerializeMaxValue()
		{
			return null != this.maxValue;
		}

		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetMinValue()
		{
			this.MinValue = null;
		}

		/// <summary>
		/// Resets the property to its default state
		/// </summary>
		public void ResetMaxValue()
		{
			this.MaxValue = null;
		}
		#endregion // MinValue / MaxValue

		#endregion // Public Properties

		#region IsShowingNullText
		/// <summary>
		/// Indicates whether the control is showing the Null Text or not
		/// </summary>
		internal bool IsShowingNullText
		{
			get
			{
				// Returns true when there is no root element, or when the root has no
				// EditorWithMaskEmbeddableUIElement descendant, and false as soon as one is found.
				// HandleMaskEditorValueChanged, OnMouseDown and OnGotFocus all branch on this
				// value.
				if (this.UIElement != null)
				{
					EditorWithMaskEmbeddableUIElement elem = 
						(EditorWithMaskEmbeddableUIElement)this.UIElement.GetDescendant (
						typeof(EditorWithMaskEmbeddableUIElement));

					if (elem != null)
						return false;
				}

				return true;
			}
		}
		#endregion // IsShowingNullText

		#region Focus and Mouse Handling
		/// <summary>
		/// Raised when a mouse button is pressed over the control.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			try
			{
				// The flag is set only for the duration of the mouse-down, so an OnEnter caused by
				// this click skips select-all; the finally block clears it even if a handler
				// throws.
				this.doubleClick = true;

				// Without an editor element, the control focuses itself explicitly after the base
				// handling and dirties its child elements.
				if ( this.IsShowingNullText )
				{
					base.OnMouseDown(e);

					this.Focus();

					if ( null != this.UIElement )
						this.UIElement.DirtyChildElements();
				}
				else
				{
					base.OnMouseDown(e);
				}
			}
			finally
			{
				this.doubleClick = false;
			}
		}

		/// <summary>
		/// Raised when the control loses the focus.
		/// </summary>
		protected override void OnLostFocus(EventArgs e)
		{
			base.OnLostFocus(e);

			// Losing focus repaints, which also shows any DisplayMode change that was skipped
			// while the control was focused.
			if ( null != this.UIElement )
				this.UIElement.DirtyChildElements();
		}

		/// <summary>
		/// Raised when the control receives the focus.
		/// </summary>
		protected override void OnGotFocus(EventArgs e)
		{
			// When focus arrives without an editor element, the children are dirtied with true and
			// the caret moved to the start before the base GotFocus handling runs.
			if ( this.IsShowingNullText )
			{
				if ( null != this.UIElement )
					this.UIElement.DirtyChildElements(true);

				this.SelectionStart = 0;
			}

			base.OnGotFocus(e);
		}
		#endregion // Focus and Mouse Handling

		#region ThemesBeingUsed
		internal bool ThemesBeingUsed
		{
			// Themes count only when the control supports them and XP themes are supported, active
			// and applied to this application's controls; BorderStyleResolved uses this to choose
			// Solid over Inset.
			get { return SupportThemes && XPThemes.ThemesSupported && XPThemes.IsThemeActive && XPThemes.AppControlsThemeThemed; }
		}
		#endregion // ThemesBeingUsed

	}
}
