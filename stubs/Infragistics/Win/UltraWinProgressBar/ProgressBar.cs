// Stands in for the suite's progress bar pieces that the progress bar files use: the information
// interfaces, the property ids, the element that paints the bar and its label, and the
// design-time designer and value editor named in attributes.
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Infragistics.Win.UltraWinProgressBar
{
	public interface IProgressBarInfo
	{
		AppearanceBase Appearance { get; }
		AppearanceBase FillAppearance { get; }
		UIElementBorderStyle BorderStyle { get; }
		IFormatProvider FormatInfo { get; }
		string Label { get; }
		int Maximum { get; }
		int Minimum { get; }
		int Value { get; }
		Orientation Orientation { get; }
		string PercentFormat { get; }
		int SegmentWidth { get; }
		bool ShowLabel { get; }
		ProgressBarStyle Style { get; }
		void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps );
		void ResolveFillAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps );
	}

	public interface IProgressBarInfoEx : IProgressBarInfo
	{
		PercentSettingsCollection PercentSettings { get; }
	}

	public enum ProgressBarPropertyIds { Appearance, Appearances, BorderStyle, FillAppearance, FormatInfo, Maximum, Minimum, Orientation, Percent, PercentFormat, PercentSetting, PercentSettings, SegmentWidth, Style, Text, TextVisible, Value }

	// Paints the bar: the filled part in the fill appearance, the rest in the main appearance,
	// and the formatted label over both.
	public partial class ProgressBarUIElement : UIElement
	{
		private IProgressBarInfo info;

		public ProgressBarUIElement( UIElement parent, IProgressBarInfo info ) : base( parent )
		{
			this.info = info;
		}

		public IProgressBarInfo ProgressInfo { get { return this.info; } }

		public override UIElementBorderStyle BorderStyle { get { return this.info.BorderStyle; } }

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.info.ResolveAppearance( ref appearance, ref requestedProps );
		}

		// The part of the inside area that the value fills.
		public Rectangle FillRect
		{
			get
			{
				Rectangle rect = this.RectInsideBorders;
				int range = this.info.Maximum - this.info.Minimum;
				double ratio = range <= 0 ? 0 : Math.Max( 0, Math.Min( 1, (double)( this.info.Value - this.info.Minimum ) / range ) );
				if ( this.info.Orientation == Orientation.Vertical )
				{
					int height = (int)Math.Round( rect.Height * ratio );
					return new Rectangle( rect.X, rect.Bottom - height, rect.Width, height );
				}
				return new Rectangle( rect.X, rect.Y, (int)Math.Round( rect.Width * ratio ), rect.Height );
			}
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Graphics g = drawParams.Graphics;
			Rectangle fill = this.FillRect;
			AppearanceData fillData = new AppearanceData();
			AppearancePropFlags fillFlags = AppearancePropFlags.AllRender;
			this.info.ResolveFillAppearance( ref fillData, ref fillFlags );
			if ( fill.Width > 0 && fill.Height > 0 )
			{
				if ( this.info.Style == ProgressBarStyle.Blocks )
					this.DrawSegments( g, ref fillData, fill, drawParams.InvalidRect );
				else
					DrawUtility.DrawBackColor( g, ref fillData, fill, Rectangle.Intersect( fill, drawParams.InvalidRect ), this.Enabled );
			}
			string text = UltraProgressBar.FormatText( this.info, null );
			if ( text == null || text.Length == 0 )
				return;
			Rectangle rect = this.RectInsideBorders;
			Font font = drawParams.AppearanceData.CreateFont( this.Control != null ? this.Control.Font : Control.DefaultFont );
			try
			{
				Font useFont = font != null ? font : ( this.Control != null ? this.Control.Font : Control.DefaultFont );
				using ( StringFormat format = TextUIElementBase.CreateStringFormat( drawParams.AppearanceData.TextHAlign, drawParams.AppearanceData.TextVAlign, drawParams.AppearanceData.TextTrimming, false ) )
				{
					Region oldClip = g.Clip;
					using ( Brush back = new SolidBrush( drawParams.AppearanceData.GetForeColor( this.Enabled ) ) )
					{
						g.SetClip( fill, System.Drawing.Drawing2D.CombineMode.Exclude );
						g.DrawString( text, useFont, back, rect, format );
					}
					g.Clip = oldClip;
					using ( Brush front = new SolidBrush( fillData.GetForeColor( this.Enabled ) ) )
					{
						g.SetClip( fill, System.Drawing.Drawing2D.CombineMode.Intersect );
						g.DrawString( text, useFont, front, rect, format );
					}
					g.Clip = oldClip;
					oldClip.Dispose();
				}
			}
			finally
			{
				if ( font != null )
					font.Dispose();
			}
		}

		private void DrawSegments( Graphics g, ref AppearanceData fillData, Rectangle fill, Rectangle invalidRect )
		{
			bool vertical = this.info.Orientation == Orientation.Vertical;
			int width = this.info.SegmentWidth > 0 ? this.info.SegmentWidth : Math.Max( 2, ( vertical ? fill.Width : fill.Height ) * 2 / 3 );
			int extent = vertical ? fill.Height : fill.Width;
			for ( int offset = 0; offset < extent; offset += width + 2 )
			{
				int size = Math.Min( width, extent - offset );
				Rectangle block = vertical ? new Rectangle( fill.X, fill.Bottom - offset - size, fill.Width, size )
					: new Rectangle( fill.X + offset, fill.Y, size, fill.Height );
				DrawUtility.DrawBackColor( g, ref fillData, block, Rectangle.Intersect( block, invalidRect ), this.Enabled );
			}
		}
	}

	public partial class UltraProgressBarDesigner : ControlDesigner
	{
	}

	public partial class ProgressBarValueTypeEditor : UITypeEditor
	{
	}
}
