// Stands in for the suite's image-and-text measuring helpers and the button element whose image
// and text come from a provider; only the status bar uses them.
using System;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;

namespace Infragistics.Win
{
	// Supplies the text and image a dependent button shows.
	public interface IUIElementImageAndTextProvider
	{
		string GetText( UIElement element );
		Image GetImage( UIElement element );
	}

	// A button showing its provider's image and text; state buttons stay down while checked.
	public abstract class DependentImageAndTextButtonUIElement : ButtonUIElementBase
	{
		private IUIElementImageAndTextProvider provider;
		private UIElementButtonType buttonType;
		private ImageAndTextUIElementEx imageAndTextElement;
		private bool isChecked;

		protected DependentImageAndTextButtonUIElement( IUIElementImageAndTextProvider provider, UIElement parent, UIElementButtonType buttonType ) : base( parent )
		{
			this.provider = provider;
			this.buttonType = buttonType;
		}

		public bool IsChecked { get { return this.isChecked; } }

		public ImageAndTextUIElementEx ImageAndTextElement
		{
			get
			{
				if ( this.imageAndTextElement == null )
					this.imageAndTextElement = new ImageAndTextUIElementEx( this );
				return this.imageAndTextElement;
			}
		}

		protected void InitializeCheckState( bool isChecked )
		{
			if ( this.isChecked == isChecked )
				return;
			this.isChecked = isChecked;
			this.Invalidate();
		}

		protected virtual bool CanClickButton { get { return this.Enabled; } }

		// Called when a click changes the checked state of a state or MDI button.
		protected virtual void OnCheckStateChange()
		{
			this.Invalidate();
		}

		protected override void OnElementClick()
		{
			if ( !this.CanClickButton )
				return;
			if ( this.buttonType != UIElementButtonType.Button )
			{
				this.isChecked = this.buttonType == UIElementButtonType.MDIButton || !this.isChecked;
				this.OnCheckStateChange();
			}
			base.OnElementClick();
		}

		protected override void PositionChildElements()
		{
			ImageAndTextUIElementEx element = this.ImageAndTextElement;
			element.Text = this.provider.GetText( this );
			element.Image = this.provider.GetImage( this );
			element.Rect = this.RectInsideBorders;
			element.TextElement.TrackCharactersRendered = true;
			this.ChildElements.Clear();
			this.ChildElements.Add( element );
		}

		protected override void DrawBorders( ref UIElementDrawParams drawParams )
		{
			if ( this.isChecked )
				ControlPaint.DrawBorder3D( drawParams.Graphics, this.Rect, Border3DStyle.Sunken, this.BorderSides );
			else
				base.DrawBorders( ref drawParams );
		}
	}
}

namespace Infragistics.Win.UIElementDrawing
{
	// Measures images and texts the way image-and-text elements lay them out.
	public static class ImageAndTextUIElement
	{
		public delegate Size MeasureStringDelegate( Graphics g, Font font, StringFormat format, string text );

		public static Size CalculateImageSize( Image image, ScaleImage scaleImages, Size scaledImageSize, bool vertical )
		{
			if ( image == null )
				return Size.Empty;
			Size size = image.Size;
			bool scale = scaleImages == ScaleImage.Always || ( scaleImages == ScaleImage.OnlyWhenNeeded
				&& ( size.Width > scaledImageSize.Width || size.Height > scaledImageSize.Height ) );
			if ( scale && !scaledImageSize.IsEmpty )
				size = scaledImageSize;
			return vertical ? new Size( size.Height, size.Width ) : size;
		}

		public static Size CalculateTextSize( string text, HotkeyPrefix hotkeyPrefix, bool vertical, Control control, ref AppearanceData appearance, MeasureStringDelegate measure )
		{
			Font baseFont = control != null ? control.Font : Control.DefaultFont;
			Font font = appearance.CreateFont( baseFont );
			using ( Graphics g = DrawUtility.CreateReferenceGraphics( control ) )
			using ( StringFormat format = new StringFormat( StringFormat.GenericTypographic ) )
			{
				format.HotkeyPrefix = hotkeyPrefix;
				format.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces;
				format.SetTabStops( 0, new float[] { 48 } );
				Font useFont = font != null ? font : baseFont;
				Size size = measure != null ? measure( g, useFont, format, text )
					: text == null || text.Length == 0 ? Size.Empty : Size.Ceiling( g.MeasureString( text, useFont, PointF.Empty, format ) );
				if ( font != null )
					font.Dispose();
				return vertical ? new Size( size.Height, size.Width ) : size;
			}
		}

		// Image beside the text, or above or below it when the image is centred horizontally;
		// the paddings are added on both sides.
		private static Size Combine( Size imageSize, Size textSize, Size imagePadding, Size textPadding, Size outerPadding, bool vertical, ContentAlignment imageAlign )
		{
			if ( !imageSize.IsEmpty )
				imageSize += imagePadding + imagePadding;
			if ( !textSize.IsEmpty )
				textSize += textPadding + textPadding;
			bool stacked = imageAlign == ContentAlignment.TopCenter || imageAlign == ContentAlignment.BottomCenter;
			Size size = stacked
				? new Size( Math.Max( imageSize.Width, textSize.Width ), imageSize.Height + textSize.Height )
				: new Size( imageSize.Width + textSize.Width, Math.Max( imageSize.Height, textSize.Height ) );
			size += outerPadding + outerPadding;
			return vertical ? new Size( size.Height, size.Width ) : size;
		}

		public static Size CalculateImageAndTextSize( Size imageSize, Size textSize, Size imagePadding, Size textPadding, Size outerPadding, bool vertical,
			UIElementBorderStyle borderStyle, Border3DSide borderSides, ContentAlignment imageAlign )
		{
			Size size = Combine( imageSize, textSize, imagePadding, textPadding, outerPadding, vertical, imageAlign );
			UIElementBorderWidths borders = DrawUtility.CalculateBorderWidths( borderStyle, borderSides );
			return new Size( size.Width + borders.Left + borders.Right, size.Height + borders.Top + borders.Bottom );
		}

		public static Size CalculateButtonImageAndTextSize( Size imageSize, Size textSize, Size imagePadding, Size textPadding, Size outerPadding, bool vertical,
			UIElementButtonStyle buttonStyle, UIElementButtonType buttonType, Border3DSide borderSides, ContentAlignment imageAlign )
		{
			Size size = Combine( imageSize, textSize, imagePadding, textPadding, outerPadding, vertical, imageAlign );
			UIElementButtonState state = buttonType == UIElementButtonType.Button ? UIElementButtonState.Inactive : UIElementButtonState.StateButtonDown;
			UIElementBorderWidths borders = DrawUtility.CalculateButtonBorderWidths( buttonStyle, state );
			return new Size( size.Width + borders.Left + borders.Right, size.Height + borders.Top + borders.Bottom );
		}
	}
}

namespace Infragistics.Win
{
	// One shared timer whose ticks reach every listener (the key state monitor polls on it).
	internal static class TimerManager
	{
		private static Timer timer;
		private static EventHandler timeElapsed;

		public static event EventHandler TimeElapsed
		{
			add
			{
				timeElapsed += value;
				if ( timer == null )
				{
					timer = Utilities.CreateTimer();
					timer.Interval = 28;
					timer.Tick += delegate( object sender, EventArgs e ) { if ( timeElapsed != null ) timeElapsed( sender, e ); };
					timer.Start();
				}
			}
			remove
			{
				timeElapsed -= value;
				if ( timeElapsed == null && timer != null )
				{
					timer.Dispose();
					timer = null;
				}
			}
		}
	}
}
