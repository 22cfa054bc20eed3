// Stands in for the suite's adjustable elements: an element the user drags (a splitter) shows a
// reversible bar while dragging, kept within a range, and applies the distance moved on release.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace Infragistics.Win
{
	// How far an adjustment may go from the start point, and the bars drawn while dragging.
	public partial struct UIElementAdjustmentRangeParams
	{
		public int maxDeltaLeft, maxDeltaRight, maxDeltaUp, maxDeltaDown;
		public Rectangle leftRightAdjustmentBar, upDownAdjustmentBar;
	}

	public static partial class ReversibleFrameDrawer
	{
		public static void DrawFrame( Rectangle screenRect )
		{
			ControlPaint.FillReversibleRectangle( screenRect, Color.Black );
		}
	}

	public abstract partial class AdjustableUIElement : UIElement
	{
		private bool supportsLeftRight, supportsUpDown;
		private bool adjusting;
		private Point startPoint;
		private Point delta;
		private UIElementAdjustmentRangeParams range;

		protected AdjustableUIElement( UIElement parent, bool supportsLeftRightAdjustments, bool supportsUpDownAdjustments ) : base( parent )
		{
			this.supportsLeftRight = supportsLeftRightAdjustments;
			this.supportsUpDown = supportsUpDownAdjustments;
		}

		public bool SupportsLeftRightAdjustments { get { return this.supportsLeftRight; } }

		public bool SupportsUpDownAdjustments { get { return this.supportsUpDown; } }

		public override bool Adjustable { get { return true; } }

		public override bool PointInAdjustableArea( Point point )
		{
			return this.Rect.Contains( point );
		}

		public override Cursor GetAdjustableCursor( Point point )
		{
			if ( this.supportsLeftRight && this.supportsUpDown )
				return Cursors.SizeAll;
			return this.supportsLeftRight ? Cursors.VSplit : Cursors.HSplit;
		}

		// By default the element may move anywhere inside the control; the bars are the element.
		public virtual void GetAdjustmentRange( Point point, out UIElementAdjustmentRangeParams range )
		{
			range = new UIElementAdjustmentRangeParams();
			Rectangle client = this.Control != null ? this.Control.ClientRectangle : this.Rect;
			range.maxDeltaLeft = client.Left - this.Rect.Left;
			range.maxDeltaRight = client.Right - this.Rect.Right;
			range.maxDeltaUp = client.Top - this.Rect.Top;
			range.maxDeltaDown = client.Bottom - this.Rect.Bottom;
			range.leftRightAdjustmentBar = this.Rect;
			range.upDownAdjustmentBar = this.Rect;
		}

		// Applies the distance the element was dragged; the control's elements are laid out again.
		public virtual void ApplyAdjustment( Point delta )
		{
			if ( this.ControlElement != null )
				this.ControlElement.DirtyChildElements();
		}

		public virtual void OnElementAdjustmentAborted()
		{
			if ( this.ControlElement != null )
				this.ControlElement.Invalidate();
		}

		protected virtual void InvertLine( Rectangle rect )
		{
			this.InvertRect( rect );
		}

		public void InvertRect( Rectangle rect )
		{
			if ( this.Control != null )
				ReversibleFrameDrawer.DrawFrame( this.Control.RectangleToScreen( rect ) );
		}

		private Rectangle Bar
		{
			get
			{
				Rectangle bar = this.supportsLeftRight ? this.range.leftRightAdjustmentBar : this.range.upDownAdjustmentBar;
				bar.Offset( this.supportsLeftRight ? this.delta.X : 0, this.supportsUpDown ? this.delta.Y : 0 );
				return bar;
			}
		}

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			if ( e.Button != MouseButtons.Left || !this.Adjustable )
				return false;
			this.startPoint = e.Location;
			this.delta = Point.Empty;
			this.GetAdjustmentRange( e.Location, out this.range );
			this.adjusting = true;
			this.InvertLine( this.Bar );
			captureMouseForElement = this;
			return true;
		}

		protected override void OnMouseMove( MouseEventArgs e )
		{
			if ( !this.adjusting )
				return;
			this.InvertLine( this.Bar );
			int dx = this.supportsLeftRight ? Math.Max( this.range.maxDeltaLeft, Math.Min( this.range.maxDeltaRight, e.X - this.startPoint.X ) ) : 0;
			int dy = this.supportsUpDown ? Math.Max( this.range.maxDeltaUp, Math.Min( this.range.maxDeltaDown, e.Y - this.startPoint.Y ) ) : 0;
			this.delta = new Point( dx, dy );
			this.InvertLine( this.Bar );
		}

		protected override bool OnMouseUp( MouseEventArgs e )
		{
			if ( !this.adjusting )
				return false;
			this.adjusting = false;
			this.InvertLine( this.Bar );
			if ( this.delta != Point.Empty )
				this.ApplyAdjustment( this.delta );
			return true;
		}

		protected override void OnCaptureAborted()
		{
			if ( !this.adjusting )
				return;
			this.adjusting = false;
			this.InvertLine( this.Bar );
			this.OnElementAdjustmentAborted();
		}
	}

	// A bar between two areas; a vertical splitter moves left and right.
	public abstract partial class SplitterUIElement : AdjustableUIElement
	{
		protected SplitterUIElement( UIElement parent, bool vertical ) : base( parent, vertical, !vertical )
		{
		}

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.RaisedSoft; } }

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
		}
	}

	// Makes the border style of an image-and-text element settable.
	public abstract partial class ImageAndTextUIElementBase : UIElement
	{
		internal UIElementBorderStyle borderStyleValue = UIElementBorderStyle.None;

		protected ImageAndTextUIElementBase( UIElement parent ) : base( parent )
		{
		}

		public override UIElementBorderStyle BorderStyle { get { return this.borderStyleValue; } }
	}

	// An image followed by a text; the image is scaled to ScaledImageSize as ScaleImage asks.
	public partial class ImageAndTextUIElementEx : ImageAndTextUIElementBase
	{
		private ImageUIElement imageElement;
		private TextUIElement textElement;
		private Size scaledImageSize;
		private ScaleImage scaleImage = ScaleImage.OnlyWhenNeeded;
		private HAlign imageHAlign;
		private VAlign imageVAlign;
		private bool reserveShadowSpace, shadowImage;

		public ImageAndTextUIElementEx( UIElement parent ) : base( parent )
		{
			this.imageElement = new ImageUIElement( this, null );
			this.textElement = new TextUIElement( this, null );
		}

		public new UIElementBorderStyle BorderStyle
		{
			get { return this.borderStyleValue; }
			set { this.borderStyleValue = value; this.DirtyChildElements(); }
		}

		public ImageUIElement ImageElement { get { return this.imageElement; } }

		public TextUIElementBase TextElement { get { return this.textElement; } }

		public Image Image
		{
			get { return this.imageElement.Image; }
			set { this.imageElement.Image = value; this.DirtyChildElements(); }
		}

		public string Text
		{
			get { return this.textElement.Text; }
			set { this.textElement.Text = value; }
		}

		public HAlign TextHAlign { get { return this.textElement.TextHAlign; } set { this.textElement.TextHAlign = value; } }

		public VAlign TextVAlign { get { return this.textElement.TextVAlign; } set { this.textElement.TextVAlign = value; } }

		public HAlign ImageHAlign { get { return this.imageHAlign; } set { this.imageHAlign = value; this.DirtyChildElements(); } }

		public VAlign ImageVAlign { get { return this.imageVAlign; } set { this.imageVAlign = value; this.DirtyChildElements(); } }

		public Size ScaledImageSize { get { return this.scaledImageSize; } set { this.scaledImageSize = value; this.DirtyChildElements(); } }

		public ScaleImage ScaleImage { get { return this.scaleImage; } set { this.scaleImage = value; this.DirtyChildElements(); } }

		// Space for the shadow is kept to the right of and below the image.
		public bool ReserveShadowSpace { get { return this.reserveShadowSpace; } set { this.reserveShadowSpace = value; this.DirtyChildElements(); } }

		public bool ShadowImage { get { return this.shadowImage; } set { this.shadowImage = value; this.imageElement.Shadow = value; } }

		// The size the image is drawn at.
		private Size ImageSize
		{
			get
			{
				Image image = this.imageElement.Image;
				if ( image == null )
					return Size.Empty;
				Size size = image.Size;
				bool scale = this.scaleImage == ScaleImage.Always || ( this.scaleImage == ScaleImage.OnlyWhenNeeded && !this.scaledImageSize.IsEmpty
					&& ( size.Width > this.scaledImageSize.Width || size.Height > this.scaledImageSize.Height ) );
				if ( scale && !this.scaledImageSize.IsEmpty )
					size = this.scaledImageSize;
				if ( this.reserveShadowSpace )
					size += new Size( 2, 2 );
				return size;
			}
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.Parent != null )
			{
				AppearancePropFlags textProps = requestedProps & ( AppearancePropFlags.ForeColor | AppearancePropFlags.ForeColorDisabled | AppearancePropFlags.FontData | AppearancePropFlags.BorderColor );
				this.Parent.ResolveAppearance( ref appearance, ref textProps );
			}
		}

		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
		}

		protected override void PositionChildElements()
		{
			this.ChildElements.Clear();
			Rectangle rect = this.RectInsideBorders;
			Size imageSize = this.ImageSize;
			if ( !imageSize.IsEmpty )
			{
				Rectangle imageRect = new Rectangle( rect.Location, new Size( Math.Min( imageSize.Width, rect.Width ), Math.Min( imageSize.Height, rect.Height ) ) );
				Rectangle imageArea = string.IsNullOrEmpty( this.Text ) ? rect : new Rectangle( rect.X, rect.Y, imageRect.Width, rect.Height );
				DrawUtility.AdjustHAlign( this.imageHAlign == HAlign.Default ? HAlign.Left : this.imageHAlign, ref imageRect, imageArea );
				DrawUtility.AdjustVAlign( this.imageVAlign == VAlign.Default ? VAlign.Middle : this.imageVAlign, ref imageRect, imageArea );
				this.imageElement.Rect = imageRect;
				this.imageElement.Scaled = true;
				this.ChildElements.Add( this.imageElement );
				rect.Width -= imageRect.Right + 2 - rect.X;
				rect.X = imageRect.Right + 2;
			}
			if ( !string.IsNullOrEmpty( this.Text ) && rect.Width > 0 )
			{
				this.textElement.Rect = rect;
				this.ChildElements.Add( this.textElement );
			}
		}
	}
}
