// Stands in for the suite's embeddable editor framework: an editor renders values for an owner
// through embeddable elements and edits one element at a time (enter/exit edit mode, drop-down,
// owner key events, value-changed notification).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
	public interface IProvidesEmbeddableEditor
	{
		EmbeddableEditorBase Editor { get; }
	}

	public interface IEmbeddableTextBoxListener
	{
		void OnKeyDown( KeyEventArgs e );
		void OnLeave();
		void OnMouseWheel( MouseEventArgs e );
		void OnTextChanged();
	}

	public delegate void EmbeddableMouseDownEventHandler( object sender, EmbeddableMouseDownEventArgs e );

	public abstract partial class EmbeddableEditorBase : SubObjectBase
	{
		private EmbeddableEditorOwnerBase defaultOwner;
		private EmbeddableUIElementBase elementBeingEdited;
		private bool isInEditMode;
		private bool isDroppedDown;
		private EmbeddableEditorOwnerBase hookedOwner;

		public event EventHandler ValueChanged;
		public event EventHandler<BeforeExitEditModeEventArgs> BeforeExitEditMode;
		public event KeyEventHandler KeyDown;
		public event KeyEventHandler KeyUp;
		public event KeyPressEventHandler KeyPress;

		protected EmbeddableEditorBase()
		{
		}

		protected EmbeddableEditorBase( EmbeddableEditorOwnerBase defaultOwner )
		{
			this.defaultOwner = defaultOwner;
		}

		public EmbeddableEditorOwnerBase DefaultOwner { get { return this.defaultOwner; } }

		public bool IsInEditMode { get { return this.isInEditMode; } }

		public EmbeddableUIElementBase ElementBeingEdited { get { return this.elementBeingEdited; } }

		public abstract bool CanEditType( Type type );
		public abstract bool CanRenderType( Type type );
		public abstract bool CanFocus { get; }
		public abstract string CurrentEditText { get; }
		public abstract bool Focus();
		public abstract bool Focused { get; }
		public abstract EmbeddableUIElementBase GetEmbeddableElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip, EmbeddableUIElementBase previousElement );
		public abstract Type GetEmbeddableElementType();
		public abstract Size GetSize( EmbeddableEditorOwnerBase owner, object ownerContext, bool valueOnly, bool full, bool includeBorders );
		public abstract bool IsInputKey( Keys keyData );
		public abstract bool IsValid { get; }
		public abstract object Value { get; set; }

		public virtual bool SupportsDropDown { get { return false; } }

		public virtual bool SupportsSelectableText { get { return false; } }

		public virtual int SelectionStart { get { return 0; } set { } }

		public virtual int SelectionLength { get { return 0; } set { } }

		public virtual string SelectedText { get { return string.Empty; } set { } }

		public virtual int TextLength { get { string text = this.CurrentEditText; return text == null ? 0 : text.Length; } }

		protected virtual bool WantsOwnerKeyEvents { get { return false; } }

		// A copy of the source's settings; derived editors add their own.
		protected virtual void InitializeFrom( EmbeddableEditorBase source )
		{
			if ( this.defaultOwner == null )
				this.defaultOwner = source.defaultOwner;
		}

		protected void RaiseValueChangedEvent()
		{
			EventHandler handler = this.ValueChanged;
			if ( handler != null )
				handler( this, EventArgs.Empty );
		}

		// The value converted to the data type of the element's owner.
		protected object ValueToDataValue( object value, EmbeddableUIElementBase element )
		{
			Type type = element != null && element.Owner != null ? element.Owner.GetDataType( element.OwnerContext ) : null;
			if ( value == null || value is DBNull || type == null || type.IsInstanceOfType( value ) )
				return value;
			Type target = Nullable.GetUnderlyingType( type ) ?? type;
			if ( value is IConvertible && typeof( IConvertible ).IsAssignableFrom( target ) )
				return Convert.ChangeType( value, target );
			return TypeDescriptor.GetConverter( target ).ConvertFrom( value );
		}

		#region Edit mode

		public bool EnterEditMode( EmbeddableUIElementBase element )
		{
			if ( element == null )
				return false;
			if ( this.isInEditMode && !this.ExitEditMode( false, true ) )
				return false;
			this.elementBeingEdited = element;
			this.isInEditMode = true;
			this.UnhookOwnerKeys();
			if ( this.WantsOwnerKeyEvents && element.Owner != null )
			{
				this.hookedOwner = element.Owner;
				this.hookedOwner.KeyDown += new KeyEventHandler( this.OwnerKeyDown );
				this.hookedOwner.KeyUp += new KeyEventHandler( this.OwnerKeyUp );
				this.hookedOwner.KeyPress += new KeyPressEventHandler( this.OwnerKeyPress );
			}
			if ( element.Owner != null )
				element.Owner.OnEnterEditor( this );
			this.OnAfterEnterEditMode();
			element.DirtyChildElements();
			return true;
		}

		// Returns false when the exit was cancelled.
		public bool ExitEditMode( bool forceExit, bool applyChanges )
		{
			if ( !this.isInEditMode )
				return true;
			bool cancel = false;
			this.OnBeforeExitEditMode( ref cancel, forceExit, applyChanges );
			if ( cancel && !forceExit )
				return false;
			if ( this.IsDroppedDown )
				this.CloseUp();
			this.UnhookOwnerKeys();
			EmbeddableUIElementBase element = this.elementBeingEdited;
			this.isInEditMode = false;
			if ( element.Owner != null )
				element.Owner.OnLeaveEditor( this );
			this.OnAfterExitEditMode();
			this.elementBeingEdited = null;
			if ( !element.Disposed )
				element.DirtyChildElements();
			return true;
		}

		protected virtual void OnAfterEnterEditMode()
		{
		}

		protected virtual void OnBeforeExitEditMode( ref bool cancel, bool forceExit, bool applyChanges )
		{
			EventHandler<BeforeExitEditModeEventArgs> handler = this.BeforeExitEditMode;
			if ( handler == null )
				return;
			BeforeExitEditModeEventArgs e = new BeforeExitEditModeEventArgs( applyChanges );
			e.Cancel = cancel;
			handler( this, e );
			cancel = e.Cancel;
		}

		protected virtual void OnAfterExitEditMode()
		{
		}

		#endregion

		#region Drop-down

		public virtual bool IsDroppedDown
		{
			get
			{
				if ( this.isDroppedDown && this.elementBeingEdited != null && this.elementBeingEdited.Control != null
					&& !DropDownManager.IsDroppedDown( this.elementBeingEdited.Control ) )
					this.isDroppedDown = false;
				return this.isDroppedDown;
			}
		}

		public bool DropDown()
		{
			if ( !this.SupportsDropDown || !this.isInEditMode || this.IsDroppedDown )
				return false;
			this.isDroppedDown = this.DoDropDown();
			return this.isDroppedDown;
		}

		public void CloseUp()
		{
			if ( !this.isDroppedDown )
				return;
			this.isDroppedDown = false;
			this.DoCloseUp();
		}

		protected virtual bool DoDropDown()
		{
			return false;
		}

		protected virtual void DoCloseUp()
		{
		}

		#endregion

		#region Owner keys

		private void OwnerKeyDown( object sender, KeyEventArgs e )
		{
			this.OnOwnerKeyDown( sender, e );
		}

		private void OwnerKeyUp( object sender, KeyEventArgs e )
		{
			this.OnOwnerKeyUp( sender, e );
		}

		private void OwnerKeyPress( object sender, KeyPressEventArgs e )
		{
			this.OnOwnerKeyPress( sender, e );
		}

		protected virtual void OnOwnerKeyPress( object sender, KeyPressEventArgs e )
		{
		}

		protected virtual void OnOwnerKeyDown( object sender, KeyEventArgs e )
		{
		}

		protected virtual void OnOwnerKeyUp( object sender, KeyEventArgs e )
		{
		}

		protected void RaiseKeyPress( KeyPressEventArgs e )
		{
			KeyPressEventHandler handler = this.KeyPress;
			if ( handler != null )
				handler( this, e );
		}

		#endregion

		protected override void OnDispose()
		{
			if ( this.isInEditMode )
				this.DropEditMode();
			base.OnDispose();
		}
	}

	// An element that shows one owner value through an editor.
	public abstract partial class EmbeddableUIElementBase : UIElement
	{
		private EmbeddableEditorOwnerBase owner;
		private EmbeddableEditorBase editor;
		private object ownerContext;
		private bool includeEditElements, drawOuterBorders, isHotTracking;

		public event EmbeddableMouseDownEventHandler MouseDown;

		protected EmbeddableUIElementBase( UIElement parentElement, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip )
			: base( parentElement )
		{
			this.Initialize( owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );
		}

		public virtual void Initialize( EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip )
		{
			this.owner = owner;
			this.editor = editor;
			this.ownerContext = ownerContext;
			this.includeEditElements = includeEditElements;
			this.drawOuterBorders = drawOuterBorders;
			this.childElementsCollectionDirty = true;
		}

		public EmbeddableEditorOwnerBase Owner { get { return this.owner; } }
		public EmbeddableEditorBase Editor { get { return this.editor; } }
		public object OwnerContext { get { return this.ownerContext; } }
		public bool IncludeEditElements { get { return this.includeEditElements; } }
		public bool DrawOuterBorders { get { return this.drawOuterBorders; } }
		public bool IsHotTracking { get { return this.isHotTracking; } }

		// Whether the whole value fits inside the element.
		public virtual bool IsDataFullyVisible
		{
			get
			{
				Size size = this.editor.GetSize( this.owner, this.ownerContext, true, true, false );
				Rectangle rect = this.RectInsideBorders;
				return size.Width <= rect.Width && size.Height <= rect.Height;
			}
		}

		public override bool Enabled
		{
			get { return base.Enabled && ( this.owner == null || this.owner.IsEnabled( this.ownerContext ) ); }
			set { base.Enabled = value; }
		}

		public override object GetContext( Type type, bool checkParentElementContexts )
		{
			if ( this.ownerContext != null && type != null && type.IsInstanceOfType( this.ownerContext ) )
				return this.ownerContext;
			return base.GetContext( type, checkParentElementContexts );
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.owner != null )
				this.owner.ResolveAppearance( this.ownerContext, ref appearance, ref requestedProps, EmbeddableEditorArea.Default, this.isHotTracking );
		}

		protected override bool DrawsFocusRect
		{
			get { return this.owner != null && this.owner.ShouldDrawFocus( this.ownerContext ); }
		}

		// Raises MouseDown; returns whether a handler asked for the message to be eaten.
		public bool RaiseMouseDownEvent( UIElement element, MouseEventArgs e, bool isButton )
		{
			EmbeddableMouseDownEventHandler handler = this.MouseDown;
			if ( handler == null )
				return false;
			EmbeddableMouseDownEventArgs args = new EmbeddableMouseDownEventArgs( this, isButton, e, false );
			handler( element, args );
			return args.EatMessage;
		}

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			return this.RaiseMouseDownEvent( this, e, false );
		}

		protected override void OnMouseEnter()
		{
			this.isHotTracking = true;
			if ( this.owner != null && this.owner.IsHotTrackingEnabled( this.ownerContext ) )
				this.Invalidate();
		}

		protected override void OnMouseLeave()
		{
			this.isHotTracking = false;
			if ( this.owner != null && this.owner.IsHotTrackingEnabled( this.ownerContext ) )
				this.Invalidate();
		}

		protected override void OnDispose()
		{
			if ( this.editor != null && this.editor.ElementBeingEdited == this && !this.editor.Disposed )
				this.editor.ExitEditMode( true, false );
			this.MouseDown = null;
			base.OnDispose();
		}
	}

	// The text box an editor places over its element while editing.
	public partial class EmbeddableTextBox : TextBox
	{
		private IEmbeddableTextBoxListener listener;

		public EmbeddableTextBox()
		{
		}

		// Binds the box to the element's editor, which hears its keys, text changes and leave.
		public void Initialize( EmbeddableUIElementBase element )
		{
			this.listener = element != null ? element.Editor as IEmbeddableTextBoxListener : null;
		}

		public void ApplyAppearance( AppearanceData appearance )
		{
			if ( !appearance.BackColor.IsEmpty && appearance.BackColor.A == 255 )
				this.BackColor = appearance.BackColor;
			if ( !appearance.ForeColor.IsEmpty )
				this.ForeColor = appearance.ForeColor;
			Font font = appearance.CreateFont( this.Parent != null ? this.Parent.Font : this.Font );
			if ( font != null )
				this.Font = font;
			switch ( appearance.TextHAlign )
			{
				case HAlign.Center: this.TextAlign = HorizontalAlignment.Center; break;
				case HAlign.Right: this.TextAlign = HorizontalAlignment.Right; break;
				default: this.TextAlign = HorizontalAlignment.Left; break;
			}
		}

		protected override void OnKeyDown( KeyEventArgs e )
		{
			if ( !this.RaiseEditorKeyDown( e ) && this.listener != null )
				this.listener.OnKeyDown( e );
			base.OnKeyDown( e );
		}

		protected override void OnTextChanged( EventArgs e )
		{
			if ( this.listener != null )
				this.listener.OnTextChanged();
			base.OnTextChanged( e );
		}

		protected override void OnLeave( EventArgs e )
		{
			if ( this.listener != null )
				this.listener.OnLeave();
			base.OnLeave( e );
		}

		protected override void OnMouseWheel( MouseEventArgs e )
		{
			if ( this.listener != null )
				this.listener.OnMouseWheel( e );
			base.OnMouseWheel( e );
		}
	}

	// The same text box, created where the caller may assert window permissions.
	public partial class EmbeddableTextBoxWithUIPermissions : EmbeddableTextBox
	{
	}
}
