// Stands in for the framework members the grid (002) needs that the framework stand-ins lack: the
// appearance request, the button element, the text editor the grid edits its cells
// with, and a few overloads its fragments call.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
	// Overloads the grid's fragments call that the framework lacks.
	// The list box filled with the items given, the item given selected (ColumnUITypeEditor.vb).
	public partial class DropDownListBox
	{
		public DropDownListBox( object[] items, object selectedItem ) : this()
		{
			this.Items.AddRange( items );
			this.SelectedItem = selectedItem;
		}
	}

	// A release over a pressed button is the button's click; by default it raises ElementClick
	// (the grid's cell and edit buttons override OnClick).
	public abstract partial class ButtonUIElementBase
	{
		protected override void OnClick()
		{
			this.OnElementClick();
		}
	}

	public partial class DrawUtility
	{
		// Moves a region of the control by (dx, dy); without ScrollWindowEx the source and its
		// destination are repainted instead.
		public static void ScrollControl( Control control, int dx, int dy, Rectangle regionRect, Rectangle scrollSource, ref Rectangle updateRect, bool scrollChildren, bool invalidate, bool update, short flags )
		{
			Rectangle moved = scrollSource;
			moved.Offset( dx, dy );
			updateRect = Rectangle.Union( scrollSource, Rectangle.Intersect( regionRect, moved ) );
			if ( invalidate )
				control.Invalidate( updateRect, scrollChildren );
			if ( update )
				control.Update();
		}
	}

	public partial struct AppearanceData
	{
		// True when this appearance's font, resolved over baseFont, is the font given.
		public bool IsSameFont( Font baseFont, Font font )
		{
			string name; float size; FontStyle style;
			( this.fontData ?? new FontData() ).Resolve( baseFont, out name, out size, out style );
			return font != null && name == font.Name && size == font.Size && style == font.Style;
		}
	}

	public abstract partial class UIElement
	{
		public UIElement GetDescendant( Type type, object context1, object context2, params object[] moreContexts )
		{
			object[] contexts = new object[2 + moreContexts.Length];
			contexts[0] = context1;
			contexts[1] = context2;
			moreContexts.CopyTo( contexts, 2 );
			return this.GetDescendant( type, contexts );
		}
	}

	// What an element asks to have resolved; the props still unresolved shrink as they are filled.
	public partial class AppearanceRequest
	{
		private AppearancePropFlags requestedProps;
		private AppearancePropFlags unresolvedProps;
		private AppearancePropFlags allowedProps;
		private bool resolveSelectedRowAppearance;

		public AppearanceRequest( Type context, AppearancePropFlags requestedProps )
		{
			this.requestedProps = requestedProps;
			this.unresolvedProps = requestedProps;
			this.allowedProps = requestedProps;
		}

		public AppearancePropFlags RequestedProps { get { return this.requestedProps; } }

		public AppearancePropFlags UnresolvedProps
		{
			get { return this.unresolvedProps & this.allowedProps; }
			set { this.unresolvedProps = value; }
		}

		public AppearancePropFlags AllowedProps
		{
			get { return this.allowedProps; }
			set { this.allowedProps = value; }
		}

		// Set while a selected row's appearance is wanted instead of its plain row appearance.
		public bool ResolveSelectedRowAppearance
		{
			get { return this.resolveSelectedRowAppearance; }
			set { this.resolveSelectedRowAppearance = value; }
		}
	}

	// A push button with a caption.
	public partial class ButtonUIElement : ButtonUIElementBase
	{
		protected TextUIElement textElement;
		private string text;

		public ButtonUIElement( UIElement parent ) : base( parent )
		{
		}

		public string Text
		{
			get { return this.text; }
			set
			{
				this.text = value;
				this.DirtyChildElements();
			}
		}

		public new virtual bool Enabled { get { return base.Enabled; } }

		protected override void PositionChildElements()
		{
			if ( this.textElement == null )
				this.textElement = new TextUIElement( this, this.text );
			this.textElement.Text = this.text;
			this.textElement.TextHAlign = HAlign.Center;
			this.textElement.Rect = this.RectInsideBorders;
			this.ChildElements.Clear();
			this.ChildElements.Add( this.textElement );
		}
	}

	public partial class ValueList
	{
		// Marks a value list type as bindable (or not) at design time.
		[AttributeUsage( AttributeTargets.Class )]
		public sealed class ValueListBindableAttribute : Attribute
		{
			public ValueListBindableAttribute( bool bindable )
			{
			}
		}
	}

	public partial class ToolTip
	{
		public void Show()
		{
			this.Show( Cursor.Position );
		}

		public void Show( Rectangle rect, int delay, bool stayInRect, bool adjustToScreen, bool topMost, Rectangle exclusionRect, bool keepOnScreen, bool stayOpen )
		{
			this.Show( rect );
		}

		public void Show( Rectangle rect, bool stayInRect, bool adjustToScreen, bool topMost, Rectangle exclusionRect, bool keepOnScreen, bool stayOpen, EmbeddableEditorBase editor, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			object value = owner.GetValue( ownerContext );
			this.ToolTipText = value == null || value is DBNull ? string.Empty : value.ToString();
			this.Show( rect );
		}
	}

	// Edits a value as text: painted as the owner's formatted value, edited in a text box laid
	// over the element.
	public partial class EditorWithText : EmbeddableEditorBase
	{
		private EditorTextBox textBox;
		private bool acceptsReturn;
		private object value;

		public EditorWithText()
		{
		}

		public EditorWithText( EmbeddableEditorOwnerBase defaultOwner ) : base( defaultOwner )
		{
		}

		public bool AcceptsReturn
		{
			get { return this.acceptsReturn; }
			set { this.acceptsReturn = value; }
		}

		public override bool CanEditType( Type type ) { return true; }

		public override bool CanRenderType( Type type ) { return true; }

		public override bool CanFocus { get { return this.IsInEditMode && this.textBox != null; } }

		public override bool Focused { get { return this.textBox != null && this.textBox.Focused; } }

		public override bool Focus()
		{
			return this.textBox != null && this.textBox.Focus();
		}

		// The owner's value as the element shows it: formatted, or the null text.
		public static string GetDisplayText( EmbeddableEditorOwnerBase owner, object ownerContext, object value )
		{
			if ( value == null || value is DBNull )
			{
				string nullText;
				return owner.GetNullText( ownerContext, out nullText ) && nullText != null ? nullText : string.Empty;
			}
			string format;
			IFormatProvider provider;
			owner.GetFormatInfo( ownerContext, out format, out provider );
			IFormattable formattable = value as IFormattable;
			if ( formattable != null && format != null && format.Length > 0 )
				return formattable.ToString( format, provider );
			return Convert.ToString( value, provider );
		}

		public override string CurrentEditText
		{
			get
			{
				if ( this.IsInEditMode && this.textBox != null )
					return this.textBox.Text;
				return this.value == null ? string.Empty : Convert.ToString( this.value );
			}
		}

		public override EmbeddableUIElementBase GetEmbeddableElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip, EmbeddableUIElementBase previousElement )
		{
			EditorWithTextUIElement element = previousElement as EditorWithTextUIElement;
			if ( element == null || element.Parent != parentElement )
				return new EditorWithTextUIElement( parentElement, owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );
			element.Initialize( owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );
			return element;
		}

		public override Type GetEmbeddableElementType() { return typeof( EditorWithTextUIElement ); }

		public override Size GetSize( EmbeddableEditorOwnerBase owner, object ownerContext, bool valueOnly, bool full, bool includeBorders )
		{
			Control control = owner.GetControl( ownerContext );
			string text = GetDisplayText( owner, ownerContext, owner.GetValue( ownerContext ) );
			Size size = TextRenderer.MeasureText( text.Length == 0 ? " " : text, control != null ? control.Font : Control.DefaultFont );
			return new Size( size.Width + 4, size.Height + 2 );
		}

		public override bool IsInputKey( Keys keyData )
		{
			Keys key = keyData & Keys.KeyCode;
			return this.IsInEditMode && ( key == Keys.Left || key == Keys.Right || key == Keys.Home || key == Keys.End );
		}

		public override bool IsValid
		{
			get
			{
				try
				{
					object v = this.Value;
					return true;
				}
				catch ( Exception )
				{
					return false;
				}
			}
		}

		// In edit mode the typed text converted to the owner's data type (empty text is DBNull).
		public override object Value
		{
			get
			{
				if ( !this.IsInEditMode || this.textBox == null )
					return this.value;
				string text = this.textBox.Text;
				Type type = this.ElementBeingEdited.Owner.GetDataType( this.ElementBeingEdited.OwnerContext );
				if ( text.Length == 0 && type != null && type != typeof( string ) )
					return DBNull.Value;
				return this.ValueToDataValue( text, this.ElementBeingEdited );
			}
			set
			{
				this.value = value;
				if ( this.IsInEditMode && this.textBox != null )
					this.textBox.Text = value == null || value is DBNull ? string.Empty : Convert.ToString( value );
			}
		}

		public override bool SupportsSelectableText { get { return true; } }

		public override int SelectionStart
		{
			get { return this.textBox != null ? this.textBox.SelectionStart : 0; }
			set { if ( this.textBox != null ) this.textBox.SelectionStart = value; }
		}

		public override int SelectionLength
		{
			get { return this.textBox != null ? this.textBox.SelectionLength : 0; }
			set { if ( this.textBox != null ) this.textBox.SelectionLength = value; }
		}

		public override string SelectedText
		{
			get { return this.textBox != null ? this.textBox.SelectedText : string.Empty; }
			set { if ( this.textBox != null ) this.textBox.SelectedText = value; }
		}

		// Lays the text box over the element being edited, holding the owner's value.
		protected override void OnAfterEnterEditMode()
		{
			EmbeddableUIElementBase element = this.ElementBeingEdited;
			Control control = element.Control;
			if ( control != null )
			{
				if ( this.textBox == null || this.textBox.IsDisposed )
					this.textBox = new EditorTextBox( this );
				this.textBox.Element = element;
				if ( this.textBox.Parent != control )
					control.Controls.Add( this.textBox );
				AppearanceData appearance = new AppearanceData();
				AppearancePropFlags props = AppearancePropFlags.AllRender;
				element.Owner.ResolveAppearance( element.OwnerContext, ref appearance, ref props );
				this.textBox.ApplyAppearance( appearance );
				this.textBox.Multiline = this.acceptsReturn || element.Owner.IsMultiLine( element.OwnerContext );
				this.textBox.AcceptsReturn = this.acceptsReturn;
				int maxLength;
				this.textBox.MaxLength = element.Owner.GetMaxLength( element.OwnerContext, out maxLength ) && maxLength > 0 ? maxLength : 32767;
				this.textBox.ReadOnly = element.Owner.IsReadOnly( element.OwnerContext );
				object ownerValue = element.Owner.GetValue( element.OwnerContext );
				this.value = ownerValue;
				this.textBox.SetText( ownerValue == null || ownerValue is DBNull ? string.Empty : Convert.ToString( ownerValue ) );
				Rectangle rect = element.RectInsideBorders;
				rect.Inflate( -1, -1 );
				this.textBox.Bounds = rect;
				this.textBox.Visible = true;
				this.textBox.BringToFront();
			}
			base.OnAfterEnterEditMode();
		}

		protected override void OnAfterExitEditMode()
		{
			if ( this.textBox != null )
			{
				bool hadFocus = this.textBox.Focused;
				this.textBox.Visible = false;
				if ( hadFocus && this.textBox.Parent != null )
					this.textBox.Parent.Focus();
			}
			base.OnAfterExitEditMode();
		}

		protected override void OnDispose()
		{
			if ( this.textBox != null )
				this.textBox.Dispose();
			base.OnDispose();
		}

		internal void OnTextBoxTextChanged()
		{
			this.RaiseValueChangedEvent();
		}

		// The text box over the cell; the owner's mapped keys (Tab, Enter, Escape, ...) are input keys.
		private sealed class EditorTextBox : TextBox
		{
			private EditorWithText editor;
			private bool settingText;
			internal EmbeddableUIElementBase Element;

			internal EditorTextBox( EditorWithText editor )
			{
				this.editor = editor;
				this.BorderStyle = System.Windows.Forms.BorderStyle.None;
				this.Visible = false;
			}

			internal void SetText( string text )
			{
				this.settingText = true;
				try
				{
					this.Text = text;
				}
				finally
				{
					this.settingText = false;
				}
			}

			internal void ApplyAppearance( AppearanceData appearance )
			{
				if ( !appearance.BackColor.IsEmpty && appearance.BackColor.A == 255 )
					this.BackColor = appearance.BackColor;
				if ( !appearance.ForeColor.IsEmpty )
					this.ForeColor = appearance.ForeColor;
				this.TextAlign = appearance.TextHAlign == HAlign.Right ? HorizontalAlignment.Right : appearance.TextHAlign == HAlign.Center ? HorizontalAlignment.Center : HorizontalAlignment.Left;
			}

			private bool IsMapped( Keys keyData )
			{
				return this.Element != null && this.Element.Owner != null && this.Element.Owner.IsKeyMapped( keyData, this.Element );
			}

			protected override bool IsInputKey( Keys keyData )
			{
				return keyData == Keys.Enter || keyData == Keys.Escape || this.IsMapped( keyData ) || base.IsInputKey( keyData );
			}

			// The editor's KeyDown/KeyPress/KeyUp hand the keys typed here to the owner's control
			// (the grid raises its own key events and performs its key actions from them).
			protected override void OnKeyDown( KeyEventArgs e )
			{
				this.editor.RaiseTextBoxKeyDown( e );
				if ( e.Handled )
				{
					e.SuppressKeyPress = true;
					return;
				}
				base.OnKeyDown( e );
			}

			protected override void OnKeyPress( KeyPressEventArgs e )
			{
				this.editor.RaiseTextBoxKeyPress( e );
				if ( !e.Handled )
					base.OnKeyPress( e );
			}

			protected override void OnKeyUp( KeyEventArgs e )
			{
				this.editor.RaiseTextBoxKeyUp( e );
				base.OnKeyUp( e );
			}

			protected override void OnTextChanged( EventArgs e )
			{
				base.OnTextChanged( e );
				if ( !this.settingText )
					this.editor.OnTextBoxTextChanged();
			}
		}
	}

	// Paints the owner's value as text, with the appearance's image at its left.
	public partial class EditorWithTextUIElement : EmbeddableUIElementBase
	{
		public EditorWithTextUIElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip )
			: base( parentElement, owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip )
		{
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			if ( this.Editor.IsInEditMode && this.Editor.ElementBeingEdited == this )
				return;
			Rectangle rect = this.RectInsideBorders;
			Control control = this.Control;
			ImageList images = this.Owner.GetImageList( this.OwnerContext );
			Image image = drawParams.AppearanceData.GetImage( images );
			if ( image != null )
			{
				int size = Math.Min( image.Height, rect.Height );
				drawParams.Graphics.DrawImage( image, rect.X + 1, rect.Y + ( rect.Height - size ) / 2, size * image.Width / Math.Max( 1, image.Height ), size );
				rect.X += size + 3;
				rect.Width -= size + 3;
			}
			string text = EditorWithText.GetDisplayText( this.Owner, this.OwnerContext, this.Owner.GetValue( this.OwnerContext ) );
			if ( text.Length == 0 || rect.Width <= 0 )
				return;
			Font baseFont = control != null ? control.Font : Control.DefaultFont;
			Font font = drawParams.AppearanceData.CreateFont( baseFont );
			Color color = drawParams.AppearanceData.GetForeColor( this.Enabled );
			if ( color.IsEmpty )
				color = SystemColors.WindowText;
			rect.Inflate( -2, 0 );
			using ( StringFormat format = TextUIElementBase.CreateStringFormat( drawParams.AppearanceData.TextHAlign, drawParams.AppearanceData.TextVAlign, TextTrimming.EllipsisCharacter, this.Owner.WrapText( this.OwnerContext ) ) )
			using ( Brush brush = new SolidBrush( color ) )
				drawParams.Graphics.DrawString( text, font ?? baseFont, brush, rect, format );
			if ( font != null )
				font.Dispose();
		}
	}
}

namespace Infragistics.Win.UltraWinScrollBar
{
	public partial class ScrollBarInfo
	{
		public void CancelScroll( bool endScroll )
		{
			this.CancelScroll();
		}
	}
}

namespace Infragistics.Shared
{
	// The property grid of the columns dialog.
	public partial class UltraPropPagePropertyGrid : PropertyGrid
	{
		public void Initialize( object component )
		{
			this.Site = component is IComponent ? ( (IComponent)component ).Site : null;
			this.ToolbarVisible = false;
		}
	}
}
