// Stands in for the suite's common elements: text, image, buttons (the drop-down button), the
// colour box and the expansion indicator, plus a brush cache for painting.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Windows.Forms;

namespace Infragistics.Win
{
	// Solid and hatch brushes kept for reuse while painting.
	public partial class DrawCache : IDisposable
	{
		private Hashtable brushes = new Hashtable();

		public Brush GetSolidBrush( Color color )
		{
			Brush brush = (Brush)this.brushes[color];
			if ( brush == null )
				this.brushes[color] = brush = new SolidBrush( color );
			return brush;
		}

		public HatchBrush GetHatchBrush( HatchStyle style, Color foreColor, Color backColor )
		{
			string key = style + "|" + foreColor.ToArgb() + "|" + backColor.ToArgb();
			HatchBrush brush = (HatchBrush)this.brushes[key];
			if ( brush == null )
				this.brushes[key] = brush = new HatchBrush( style, foreColor, backColor );
			return brush;
		}

		public void Dispose()
		{
			foreach ( Brush brush in this.brushes.Values )
				brush.Dispose();
			this.brushes.Clear();
		}
	}

	// An element that paints a line of text in its parent's fore colour and font.
	public abstract partial class TextUIElementBase : UIElement
	{
		private HotkeyPrefix hotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
		private int charactersRendered;
		private bool trackCharactersRendered;

		protected TextUIElementBase( UIElement parent ) : base( parent )
		{
		}

		public abstract string Text { get; set; }

		public virtual HotkeyPrefix HotkeyPrefix
		{
			get { return this.hotkeyPrefix; }
			set { this.hotkeyPrefix = value; }
		}

		public bool TrackCharactersRendered
		{
			get { return this.trackCharactersRendered; }
			set { this.trackCharactersRendered = value; }
		}

		// How many characters of the text fitted when it was last painted.
		public int CharactersRendered { get { return this.charactersRendered; } }

		protected virtual bool WrapText { get { return false; } }

		protected virtual HAlign ResolveTextHAlign( ref AppearanceData appearance )
		{
			return appearance.TextHAlign;
		}

		protected virtual VAlign ResolveTextVAlign( ref AppearanceData appearance )
		{
			return appearance.TextVAlign;
		}

		// The text takes its fore colour, font and alignment from the parent element.
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.Parent == null )
				return;
			AppearancePropFlags textProps = requestedProps & ( AppearancePropFlags.ForeColor | AppearancePropFlags.ForeColorDisabled
				| AppearancePropFlags.FontData | AppearancePropFlags.TextHAlign | AppearancePropFlags.TextVAlign | AppearancePropFlags.TextTrimming );
			AppearancePropFlags before = textProps;
			this.Parent.ResolveAppearance( ref appearance, ref textProps );
			requestedProps &= ~( before & ~textProps );
		}

		public static StringFormat CreateStringFormat( HAlign hAlign, VAlign vAlign, TextTrimming trimming, bool wrap )
		{
			StringFormat format = new StringFormat( wrap ? 0 : StringFormatFlags.NoWrap );
			format.Alignment = hAlign == HAlign.Center ? StringAlignment.Center : hAlign == HAlign.Right ? StringAlignment.Far : StringAlignment.Near;
			format.LineAlignment = vAlign == VAlign.Top ? StringAlignment.Near : vAlign == VAlign.Bottom ? StringAlignment.Far : StringAlignment.Center;
			switch ( trimming )
			{
				case TextTrimming.Character: format.Trimming = StringTrimming.Character; break;
				case TextTrimming.Word: format.Trimming = StringTrimming.Word; break;
				case TextTrimming.EllipsisCharacter: format.Trimming = StringTrimming.EllipsisCharacter; break;
				case TextTrimming.EllipsisWord: format.Trimming = StringTrimming.EllipsisWord; break;
				case TextTrimming.EllipsisPath: format.Trimming = StringTrimming.EllipsisPath; break;
				default: format.Trimming = StringTrimming.None; break;
			}
			return format;
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			string text = this.Text;
			if ( text == null || text.Length == 0 )
				return;
			Control control = this.Control;
			Font baseFont = control != null ? control.Font : Control.DefaultFont;
			Font font = drawParams.AppearanceData.CreateFont( baseFont );
			Color color = drawParams.AppearanceData.GetForeColor( this.Enabled );
			if ( color.IsEmpty )
				color = control != null ? control.ForeColor : SystemColors.ControlText;
			Rectangle rect = this.RectInsideBorders;
			using ( StringFormat format = CreateStringFormat( this.ResolveTextHAlign( ref drawParams.AppearanceData ), this.ResolveTextVAlign( ref drawParams.AppearanceData ), drawParams.AppearanceData.TextTrimming, this.WrapText ) )
			using ( Brush brush = new SolidBrush( color ) )
			{
				format.HotkeyPrefix = this.hotkeyPrefix;
				drawParams.Graphics.DrawString( text, font != null ? font : baseFont, brush, rect, format );
				if ( this.trackCharactersRendered )
				{
					int chars, lines;
					drawParams.Graphics.MeasureString( text, font != null ? font : baseFont, rect.Size, format, out chars, out lines );
					this.charactersRendered = chars;
				}
			}
			if ( font != null )
				font.Dispose();
		}
	}

	public partial class TextUIElement : TextUIElementBase
	{
		private string text;
		private HAlign textHAlign;
		private VAlign textVAlign;

		public TextUIElement( UIElement parent, string text ) : base( parent )
		{
			this.text = text;
		}

		public override string Text
		{
			get { return this.text; }
			set
			{
				if ( value == this.text )
					return;
				this.text = value;
				this.Invalidate();
			}
		}

		// Alignments set here win over the appearance's.
		public HAlign TextHAlign
		{
			get { return this.textHAlign; }
			set { this.textHAlign = value; }
		}

		public VAlign TextVAlign
		{
			get { return this.textVAlign; }
			set { this.textVAlign = value; }
		}

		protected override HAlign ResolveTextHAlign( ref AppearanceData appearance )
		{
			return this.textHAlign != HAlign.Default ? this.textHAlign : appearance.TextHAlign;
		}

		protected override VAlign ResolveTextVAlign( ref AppearanceData appearance )
		{
			return this.textVAlign != VAlign.Default ? this.textVAlign : appearance.TextVAlign;
		}
	}

	// Paints an image, centred, scaled down to fit when Scaled, colours remapped by ColorMaps.
	public partial class ImageUIElement : UIElement
	{
		private Image image;
		private bool scaled;
		private ColorMap[] colorMaps;
		private bool shadow;

		public ColorMap[] ColorMaps
		{
			get { return this.colorMaps; }
			set { this.colorMaps = value; }
		}

		// Draws a grey copy of the image down and to the right, the image itself up and left.
		public bool Shadow
		{
			get { return this.shadow; }
			set { this.shadow = value; }
		}

		public ImageUIElement( UIElement parent, Image image ) : base( parent )
		{
			this.image = image;
		}

		public Image Image
		{
			get { return this.image; }
			set { this.image = value; }
		}

		public bool Scaled
		{
			get { return this.scaled; }
			set { this.scaled = value; }
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			if ( this.image == null )
				return;
			Rectangle rect = this.RectInsideBorders;
			Size size = this.image.Size;
			if ( this.scaled && ( size.Width > rect.Width || size.Height > rect.Height ) && size.Width > 0 && size.Height > 0 )
			{
				double ratio = Math.Min( (double)rect.Width / size.Width, (double)rect.Height / size.Height );
				size = new Size( (int)( size.Width * ratio ), (int)( size.Height * ratio ) );
			}
			Rectangle target = new Rectangle( rect.X + ( rect.Width - size.Width ) / 2, rect.Y + ( rect.Height - size.Height ) / 2, size.Width, size.Height );
			if ( this.shadow && this.Enabled )
			{
				ControlPaint.DrawImageDisabled( drawParams.Graphics, this.image, target.X + 1, target.Y + 1, Color.Empty );
				target.Offset( -1, -1 );
			}
			if ( this.Enabled && this.colorMaps != null )
			{
				using ( ImageAttributes attributes = new ImageAttributes() )
				{
					attributes.SetRemapTable( this.colorMaps );
					drawParams.Graphics.DrawImage( this.image, target, 0, 0, this.image.Width, this.image.Height, GraphicsUnit.Pixel, attributes );
				}
			}
			else if ( this.Enabled )
				drawParams.Graphics.DrawImage( this.image, target );
			else
				ControlPaint.DrawImageDisabled( drawParams.Graphics, this.image, target.X, target.Y, Color.Empty );
		}
	}

	// A button: pressed while the mouse is held down over it, ElementClick when released over it.
	public abstract partial class ButtonUIElementBase : UIElement
	{
		private UIElementButtonState buttonState;

		public event UIElementEventHandler ElementClick;

		protected ButtonUIElementBase( UIElement parent ) : base( parent )
		{
		}

		public UIElementButtonState ButtonState
		{
			get { return this.Enabled ? this.buttonState : UIElementButtonState.Inactive; }
		}

		public virtual UIElementButtonStyle ButtonStyle { get { return UIElementButtonStyle.Button3D; } }

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.None; } }

		public override UIElementBorderWidths GetBorderWidths( UIElementBorderStyle borderStyle, Border3DSide sides )
		{
			return DrawUtility.CalculateButtonBorderWidths( this.ButtonStyle, this.ButtonState, sides, this, false );
		}

		private void SetState( UIElementButtonState state, bool on )
		{
			UIElementButtonState old = this.buttonState;
			this.buttonState = on ? old | state : old & ~state;
			if ( old != this.buttonState )
				this.Invalidate();
		}

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			if ( e.Button != MouseButtons.Left || !this.Enabled )
				return false;
			this.SetState( UIElementButtonState.MouseDown | UIElementButtonState.MouseOver, true );
			captureMouseForElement = this;
			return true;
		}

		protected override void OnMouseMove( MouseEventArgs e )
		{
			this.SetState( UIElementButtonState.MouseOver, this.Rect.Contains( e.X, e.Y ) );
		}

		protected override bool OnMouseUp( MouseEventArgs e )
		{
			bool wasDown = ( this.buttonState & UIElementButtonState.MouseDown ) != 0;
			this.SetState( UIElementButtonState.MouseDown, false );
			if ( wasDown && this.Rect.Contains( e.X, e.Y ) )
				this.OnClick();
			return wasDown;
		}

		protected override void OnMouseEnter()
		{
			this.SetState( UIElementButtonState.MouseOver, true );
		}

		protected override void OnMouseLeave()
		{
			this.SetState( UIElementButtonState.MouseOver, false );
		}

		protected override void OnCaptureAborted()
		{
			this.SetState( UIElementButtonState.MouseDown, false );
		}

		protected virtual void OnElementClick()
		{
			UIElementEventHandler handler = this.ElementClick;
			if ( handler != null )
				handler( this, new UIElementEventArgs( this ) );
		}

		protected override void DrawBorders( ref UIElementDrawParams drawParams )
		{
			bool down = ( this.ButtonState & ( UIElementButtonState.MouseDown | UIElementButtonState.MouseOver ) ) == ( UIElementButtonState.MouseDown | UIElementButtonState.MouseOver );
			ControlPaint.DrawBorder3D( drawParams.Graphics, this.Rect, down ? Border3DStyle.Sunken : Border3DStyle.Raised, this.BorderSides );
		}

		protected override void DrawFocus( ref UIElementDrawParams drawParams )
		{
			Rectangle rect = this.RectInsideBorders;
			rect.Inflate( -1, -1 );
			ControlPaint.DrawFocusRectangle( drawParams.Graphics, rect );
		}
	}

	// A button showing a down arrow.
	public partial class DropDownButtonUIElement : ButtonUIElementBase
	{
		public DropDownButtonUIElement( UIElement parent ) : base( parent )
		{
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Rectangle rect = this.RectInsideBorders;
			int width = Math.Max( 3, Math.Min( rect.Width, rect.Height ) / 2 ) | 1;
			int x = rect.X + ( rect.Width - width ) / 2, y = rect.Y + ( rect.Height - width / 2 ) / 2;
			Color color = drawParams.AppearanceData.GetForeColor( this.Enabled );
			using ( Brush brush = new SolidBrush( color.IsEmpty ? SystemColors.ControlText : color ) )
				drawParams.Graphics.FillPolygon( brush, new Point[] { new Point( x, y ), new Point( x + width, y ), new Point( x + width / 2, y + width / 2 + 1 ) } );
		}
	}

	// A swatch of one colour with a thin frame.
	public partial class ColorBoxUIElement : UIElement
	{
		private Color color;

		public ColorBoxUIElement( UIElement parent ) : base( parent )
		{
		}

		public Color Color
		{
			get { return this.color; }
			set
			{
				if ( value == this.color )
					return;
				this.color = value;
				this.Invalidate();
			}
		}

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.Solid; } }

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			using ( Brush brush = new SolidBrush( this.color ) )
				drawParams.Graphics.FillRectangle( brush, this.RectInsideBorders );
		}
	}

	// The plus/minus box that opens or closes an expandable item when clicked.
	public abstract partial class ExpansionIndicatorUIElement : UIElement
	{
		protected ExpansionIndicatorUIElement( UIElement parent ) : base( parent )
		{
		}

		public abstract bool IsOpen { get; }

		protected internal virtual bool CanExpand { get { return true; } }

		protected abstract void Toggle();

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.Solid; } }

		protected override void OnClick()
		{
			if ( this.CanExpand )
				this.Toggle();
		}

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			return e.Button == MouseButtons.Left;
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Rectangle rect = this.RectInsideBorders;
			Color color = drawParams.AppearanceData.GetForeColor( this.Enabled );
			using ( Pen pen = new Pen( color.IsEmpty ? SystemColors.ControlText : color ) )
			{
				int midY = rect.Y + rect.Height / 2, midX = rect.X + rect.Width / 2;
				drawParams.Graphics.DrawLine( pen, rect.X + 1, midY, rect.Right - 2, midY );
				if ( !this.IsOpen )
					drawParams.Graphics.DrawLine( pen, midX, rect.Y + 1, midX, rect.Bottom - 2 );
			}
		}
	}
}
