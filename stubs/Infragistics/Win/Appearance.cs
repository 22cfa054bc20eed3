// Stands in for the suite's appearance model: the resolved appearance values (AppearanceData)
// with merging of requested properties, the appearance objects, their holders and collections.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
	[Flags]
	public enum AppearancePropFlags : long
	{
		None = 0,
		BackColor = 1L << 0,
		BackColor2 = 1L << 1,
		BackColorDisabled = 1L << 2,
		BackGradientStyle = 1L << 3,
		BackHatchStyle = 1L << 4,
		BorderColor = 1L << 5,
		BorderColor3DBase = 1L << 6,
		Cursor = 1L << 7,
		FontBold = 1L << 8,
		FontItalic = 1L << 9,
		FontName = 1L << 10,
		FontSize = 1L << 11,
		FontStrikeout = 1L << 12,
		FontUnderline = 1L << 13,
		ForeColor = 1L << 14,
		ForeColorDisabled = 1L << 15,
		Image = 1L << 16,
		ImageBackground = 1L << 17,
		ImageBackgroundStyle = 1L << 18,
		ImageBackgroundOrigin = 1L << 19,
		ImageHAlign = 1L << 20,
		ImageVAlign = 1L << 21,
		TextHAlign = 1L << 22,
		TextVAlign = 1L << 23,
		TextTrimming = 1L << 24,
		AlphaLevel = 1L << 25,
		ThemedElementAlpha = 1L << 26,
		DisabledAppearance = 1L << 32,
		FontData = FontBold | FontItalic | FontName | FontSize | FontStrikeout | FontUnderline,
		AllRender = ( ( 1L << 27 ) - 1 ) & ~Cursor,
		AllRenderAndCursor = AllRender | Cursor,
	}

	public interface IImageListProvider
	{
		ImageList ImageList { get; }
	}

	// Font settings of an appearance; unset values leave the base font's.
	[TypeConverter( typeof( ExpandableObjectConverter ) )]
	public partial class FontData : SubObjectBase
	{
		private string name;
		private float sizeInPoints;
		private DefaultableBoolean bold, italic, underline, strikeout;

		public string Name
		{
			get { return this.name; }
			set { if ( value != this.name ) { this.name = value; this.NotifyPropChange( AppearancePropIds.FontDataName ); } }
		}

		public float SizeInPoints
		{
			get { return this.sizeInPoints; }
			set { if ( value != this.sizeInPoints ) { this.sizeInPoints = value; this.NotifyPropChange( AppearancePropIds.FontDataSize ); } }
		}

		public DefaultableBoolean Bold
		{
			get { return this.bold; }
			set { if ( value != this.bold ) { this.bold = value; this.NotifyPropChange( AppearancePropIds.FontDataBold ); } }
		}

		public DefaultableBoolean Italic
		{
			get { return this.italic; }
			set { if ( value != this.italic ) { this.italic = value; this.NotifyPropChange( AppearancePropIds.FontDataItalic ); } }
		}

		public DefaultableBoolean Underline
		{
			get { return this.underline; }
			set { if ( value != this.underline ) { this.underline = value; this.NotifyPropChange( AppearancePropIds.FontDataUnderline ); } }
		}

		public DefaultableBoolean Strikeout
		{
			get { return this.strikeout; }
			set { if ( value != this.strikeout ) { this.strikeout = value; this.NotifyPropChange( AppearancePropIds.FontDataStrikeout ); } }
		}

		internal AppearancePropFlags SetFlags
		{
			get
			{
				AppearancePropFlags flags = AppearancePropFlags.None;
				if ( this.name != null && this.name.Length > 0 ) flags |= AppearancePropFlags.FontName;
				if ( this.sizeInPoints > 0 ) flags |= AppearancePropFlags.FontSize;
				if ( this.bold != DefaultableBoolean.Default ) flags |= AppearancePropFlags.FontBold;
				if ( this.italic != DefaultableBoolean.Default ) flags |= AppearancePropFlags.FontItalic;
				if ( this.underline != DefaultableBoolean.Default ) flags |= AppearancePropFlags.FontUnderline;
				if ( this.strikeout != DefaultableBoolean.Default ) flags |= AppearancePropFlags.FontStrikeout;
				return flags;
			}
		}

		public override bool ShouldSerialize()
		{
			return this.SetFlags != AppearancePropFlags.None;
		}

		public void Reset()
		{
			this.name = null;
			this.sizeInPoints = 0;
			this.bold = this.italic = this.underline = this.strikeout = DefaultableBoolean.Default;
			this.NotifyPropChange( AppearancePropIds.FontData );
		}

		internal FontData Clone()
		{
			FontData clone = new FontData();
			clone.CopyFrom( this, AppearancePropFlags.FontData );
			return clone;
		}

		internal void CopyFrom( FontData source, AppearancePropFlags flags )
		{
			if ( ( flags & AppearancePropFlags.FontName ) != 0 ) this.name = source.name;
			if ( ( flags & AppearancePropFlags.FontSize ) != 0 ) this.sizeInPoints = source.sizeInPoints;
			if ( ( flags & AppearancePropFlags.FontBold ) != 0 ) this.bold = source.bold;
			if ( ( flags & AppearancePropFlags.FontItalic ) != 0 ) this.italic = source.italic;
			if ( ( flags & AppearancePropFlags.FontUnderline ) != 0 ) this.underline = source.underline;
			if ( ( flags & AppearancePropFlags.FontStrikeout ) != 0 ) this.strikeout = source.strikeout;
		}

		private static FontStyle Apply( FontStyle style, FontStyle bit, DefaultableBoolean value )
		{
			if ( value == DefaultableBoolean.True ) return style | bit;
			if ( value == DefaultableBoolean.False ) return style & ~bit;
			return style;
		}

		internal void Resolve( Font baseFont, out string fontName, out float size, out FontStyle style )
		{
			fontName = this.name != null && this.name.Length > 0 ? this.name : ( baseFont != null ? baseFont.Name : Control.DefaultFont.Name );
			size = this.sizeInPoints > 0 ? this.sizeInPoints : ( baseFont != null ? baseFont.SizeInPoints : Control.DefaultFont.SizeInPoints );
			style = baseFont != null ? baseFont.Style : FontStyle.Regular;
			style = Apply( style, FontStyle.Bold, this.bold );
			style = Apply( style, FontStyle.Italic, this.italic );
			style = Apply( style, FontStyle.Underline, this.underline );
			style = Apply( style, FontStyle.Strikeout, this.strikeout );
		}

		// A new font built from the base font and these settings.
		public Font GetFont( Font baseFont )
		{
			string fontName; float size; FontStyle style;
			this.Resolve( baseFont, out fontName, out size, out style );
			return new Font( fontName, size, style, GraphicsUnit.Point );
		}

		public override string ToString()
		{
			return this.name;
		}
	}

	// The resolved values of an appearance. Unset values are the defaults of their types.
	public partial struct AppearanceData
	{
		public Color BackColor, BackColor2, BackColorDisabled, BorderColor, BorderColor3DBase, ForeColor, ForeColorDisabled;
		public GradientStyle BackGradientStyle;
		public BackHatchStyle BackHatchStyle;
		public Cursor Cursor;
		public object Image;
		public Image ImageBackground;
		public ImageBackgroundStyle ImageBackgroundStyle;
		public ImageBackgroundOrigin ImageBackgroundOrigin;
		public HAlign ImageHAlign, TextHAlign;
		public VAlign ImageVAlign, TextVAlign;
		public TextTrimming TextTrimming;
		public short AlphaLevel;
		public Alpha ThemedElementAlpha;
		private FontData fontData;

		public FontData FontData
		{
			get
			{
				if ( this.fontData == null )
					this.fontData = new FontData();
				return this.fontData;
			}
			set { this.fontData = value; }
		}

		public bool HasFontData
		{
			get { return this.fontData != null && this.fontData.SetFlags != AppearancePropFlags.None; }
		}

		internal AppearancePropFlags SetFlags
		{
			get
			{
				AppearancePropFlags f = this.fontData != null ? this.fontData.SetFlags : AppearancePropFlags.None;
				if ( !this.BackColor.IsEmpty ) f |= AppearancePropFlags.BackColor;
				if ( !this.BackColor2.IsEmpty ) f |= AppearancePropFlags.BackColor2;
				if ( !this.BackColorDisabled.IsEmpty ) f |= AppearancePropFlags.BackColorDisabled;
				if ( this.BackGradientStyle != GradientStyle.Default ) f |= AppearancePropFlags.BackGradientStyle;
				if ( this.BackHatchStyle != BackHatchStyle.Default ) f |= AppearancePropFlags.BackHatchStyle;
				if ( !this.BorderColor.IsEmpty ) f |= AppearancePropFlags.BorderColor;
				if ( !this.BorderColor3DBase.IsEmpty ) f |= AppearancePropFlags.BorderColor3DBase;
				if ( this.Cursor != null ) f |= AppearancePropFlags.Cursor;
				if ( !this.ForeColor.IsEmpty ) f |= AppearancePropFlags.ForeColor;
				if ( !this.ForeColorDisabled.IsEmpty ) f |= AppearancePropFlags.ForeColorDisabled;
				if ( this.Image != null ) f |= AppearancePropFlags.Image;
				if ( this.ImageBackground != null ) f |= AppearancePropFlags.ImageBackground;
				if ( this.ImageBackgroundStyle != ImageBackgroundStyle.Default ) f |= AppearancePropFlags.ImageBackgroundStyle;
				if ( this.ImageBackgroundOrigin != ImageBackgroundOrigin.Container ) f |= AppearancePropFlags.ImageBackgroundOrigin;
				if ( this.ImageHAlign != HAlign.Default ) f |= AppearancePropFlags.ImageHAlign;
				if ( this.ImageVAlign != VAlign.Default ) f |= AppearancePropFlags.ImageVAlign;
				if ( this.TextHAlign != HAlign.Default ) f |= AppearancePropFlags.TextHAlign;
				if ( this.TextVAlign != VAlign.Default ) f |= AppearancePropFlags.TextVAlign;
				if ( this.TextTrimming != TextTrimming.Default ) f |= AppearancePropFlags.TextTrimming;
				if ( this.AlphaLevel != 0 ) f |= AppearancePropFlags.AlphaLevel;
				if ( this.ThemedElementAlpha != Alpha.Default ) f |= AppearancePropFlags.ThemedElementAlpha;
				return f;
			}
		}

		// True when every one of the given properties holds a value.
		public bool HasPropertyBeenSet( AppearancePropFlags props )
		{
			props &= ~AppearancePropFlags.DisabledAppearance;
			return props != AppearancePropFlags.None && ( this.SetFlags & props ) == props;
		}

		// Copies into target each requested property that source has set, and removes it from the
		// request, so a later merge cannot overwrite it.
		public static void MergeAppearance( ref AppearanceData target, AppearanceData source, ref AppearancePropFlags requestedProps )
		{
			AppearancePropFlags take = requestedProps & source.SetFlags;
			if ( take == AppearancePropFlags.None )
				return;
			if ( ( take & AppearancePropFlags.BackColor ) != 0 ) target.BackColor = source.BackColor;
			if ( ( take & AppearancePropFlags.BackColor2 ) != 0 ) target.BackColor2 = source.BackColor2;
			if ( ( take & AppearancePropFlags.BackColorDisabled ) != 0 ) target.BackColorDisabled = source.BackColorDisabled;
			if ( ( take & AppearancePropFlags.BackGradientStyle ) != 0 ) target.BackGradientStyle = source.BackGradientStyle;
			if ( ( take & AppearancePropFlags.BackHatchStyle ) != 0 ) target.BackHatchStyle = source.BackHatchStyle;
			if ( ( take & AppearancePropFlags.BorderColor ) != 0 ) target.BorderColor = source.BorderColor;
			if ( ( take & AppearancePropFlags.BorderColor3DBase ) != 0 ) target.BorderColor3DBase = source.BorderColor3DBase;
			if ( ( take & AppearancePropFlags.Cursor ) != 0 ) target.Cursor = source.Cursor;
			if ( ( take & AppearancePropFlags.ForeColor ) != 0 ) target.ForeColor = source.ForeColor;
			if ( ( take & AppearancePropFlags.ForeColorDisabled ) != 0 ) target.ForeColorDisabled = source.ForeColorDisabled;
			if ( ( take & AppearancePropFlags.Image ) != 0 ) target.Image = source.Image;
			if ( ( take & AppearancePropFlags.ImageBackground ) != 0 ) target.ImageBackground = source.ImageBackground;
			if ( ( take & AppearancePropFlags.ImageBackgroundStyle ) != 0 ) target.ImageBackgroundStyle = source.ImageBackgroundStyle;
			if ( ( take & AppearancePropFlags.ImageBackgroundOrigin ) != 0 ) target.ImageBackgroundOrigin = source.ImageBackgroundOrigin;
			if ( ( take & AppearancePropFlags.ImageHAlign ) != 0 ) target.ImageHAlign = source.ImageHAlign;
			if ( ( take & AppearancePropFlags.ImageVAlign ) != 0 ) target.ImageVAlign = source.ImageVAlign;
			if ( ( take & AppearancePropFlags.TextHAlign ) != 0 ) target.TextHAlign = source.TextHAlign;
			if ( ( take & AppearancePropFlags.TextVAlign ) != 0 ) target.TextVAlign = source.TextVAlign;
			if ( ( take & AppearancePropFlags.TextTrimming ) != 0 ) target.TextTrimming = source.TextTrimming;
			if ( ( take & AppearancePropFlags.AlphaLevel ) != 0 ) target.AlphaLevel = source.AlphaLevel;
			if ( ( take & AppearancePropFlags.ThemedElementAlpha ) != 0 ) target.ThemedElementAlpha = source.ThemedElementAlpha;
			if ( ( take & AppearancePropFlags.FontData ) != 0 )
			{
				// The target gets its own font data, so the source's is never changed through it.
				FontData font = target.fontData != null ? target.fontData.Clone() : new FontData();
				font.CopyFrom( source.fontData, take );
				target.fontData = font;
			}
			requestedProps &= ~take;
		}

		public Color GetBackColor( bool enabled )
		{
			return !enabled && !this.BackColorDisabled.IsEmpty ? this.BackColorDisabled : this.BackColor;
		}

		public Color GetBackColor2( bool enabled )
		{
			return this.BackColor2;
		}

		public Color GetForeColor( bool enabled )
		{
			if ( enabled )
				return this.ForeColor;
			return this.ForeColorDisabled.IsEmpty ? SystemColors.GrayText : this.ForeColorDisabled;
		}

		// The image itself, or the one the image list holds under the stored index or key.
		public Image GetImage( ImageList imageList )
		{
			if ( this.Image is Image )
				return (Image)this.Image;
			if ( imageList == null )
				return null;
			if ( this.Image is int )
			{
				int index = (int)this.Image;
				return index >= 0 && index < imageList.Images.Count ? imageList.Images[index] : null;
			}
			if ( this.Image is string )
				return imageList.Images[(string)this.Image];
			return null;
		}

		// A font from the base font and the font data; null when no font data is set.
		public Font CreateFont( Font baseFont )
		{
			if ( !this.HasFontData )
				return null;
			return this.fontData.GetFont( baseFont );
		}

		public bool IsSameFont( Font baseFont, ref AppearanceData other )
		{
			string n1, n2; float s1, s2; FontStyle st1, st2;
			( this.fontData ?? new FontData() ).Resolve( baseFont, out n1, out s1, out st1 );
			( other.fontData ?? new FontData() ).Resolve( baseFont, out n2, out s2, out st2 );
			return n1 == n2 && s1 == s2 && st1 == st2;
		}

		public static ContentAlignment ContentAlignmentFromHVAlign( HAlign hAlign, VAlign vAlign )
		{
			int column = hAlign == HAlign.Center ? 1 : hAlign == HAlign.Right ? 2 : 0;
			int row = vAlign == VAlign.Middle ? 1 : vAlign == VAlign.Bottom ? 2 : 0;
			return (ContentAlignment)( 1 << ( row * 4 + column ) );
		}

		public static HatchStyle ConvertToHatchStyle( BackHatchStyle style )
		{
			switch ( style )
			{
				case BackHatchStyle.Horizontal: return HatchStyle.Horizontal;
				case BackHatchStyle.Vertical: return HatchStyle.Vertical;
				case BackHatchStyle.Cross: return HatchStyle.Cross;
				case BackHatchStyle.ForwardDiagonal: return HatchStyle.ForwardDiagonal;
				case BackHatchStyle.BackwardDiagonal: return HatchStyle.BackwardDiagonal;
				default: return HatchStyle.DiagonalCross;
			}
		}
	}

	// An appearance object; every change is reported with its AppearancePropIds value.
	[TypeConverter( typeof( ExpandableObjectConverter ) )]
	public abstract partial class AppearanceBase : KeyedSubObjectBase
	{
		private AppearanceData data;

		protected AppearanceBase()
		{
		}

		protected AppearanceBase( string key ) : base( key )
		{
		}

		[Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public AppearanceData Data { get { return this.data; } }

		private void Set<T>( ref T field, T value, AppearancePropIds id )
		{
			if ( object.Equals( field, value ) )
				return;
			field = value;
			this.NotifyPropChange( id );
		}

		public Color BackColor { get { return this.data.BackColor; } set { this.Set( ref this.data.BackColor, value, AppearancePropIds.BackColor ); } }
		public Color BackColor2 { get { return this.data.BackColor2; } set { this.Set( ref this.data.BackColor2, value, AppearancePropIds.BackColor2 ); } }
		public Color BackColorDisabled { get { return this.data.BackColorDisabled; } set { this.Set( ref this.data.BackColorDisabled, value, AppearancePropIds.BackColorDisabled ); } }
		public GradientStyle BackGradientStyle { get { return this.data.BackGradientStyle; } set { this.Set( ref this.data.BackGradientStyle, value, AppearancePropIds.BackGradientStyle ); } }
		public BackHatchStyle BackHatchStyle { get { return this.data.BackHatchStyle; } set { this.Set( ref this.data.BackHatchStyle, value, AppearancePropIds.BackHatchStyle ); } }
		public Color BorderColor { get { return this.data.BorderColor; } set { this.Set( ref this.data.BorderColor, value, AppearancePropIds.BorderColor ); } }
		public Color BorderColor3DBase { get { return this.data.BorderColor3DBase; } set { this.Set( ref this.data.BorderColor3DBase, value, AppearancePropIds.BorderColor3DBase ); } }
		public Cursor Cursor { get { return this.data.Cursor; } set { this.Set( ref this.data.Cursor, value, AppearancePropIds.Cursor ); } }
		public Color ForeColor { get { return this.data.ForeColor; } set { this.Set( ref this.data.ForeColor, value, AppearancePropIds.ForeColor ); } }
		public Color ForeColorDisabled { get { return this.data.ForeColorDisabled; } set { this.Set( ref this.data.ForeColorDisabled, value, AppearancePropIds.ForeColorDisabled ); } }
		public object Image { get { return this.data.Image; } set { this.Set( ref this.data.Image, value, AppearancePropIds.Image ); } }
		public Image ImageBackground { get { return this.data.ImageBackground; } set { this.Set( ref this.data.ImageBackground, value, AppearancePropIds.ImageBackground ); } }
		public ImageBackgroundStyle ImageBackgroundStyle { get { return this.data.ImageBackgroundStyle; } set { this.Set( ref this.data.ImageBackgroundStyle, value, AppearancePropIds.ImageBackgroundStyle ); } }
		public ImageBackgroundOrigin ImageBackgroundOrigin { get { return this.data.ImageBackgroundOrigin; } set { this.Set( ref this.data.ImageBackgroundOrigin, value, AppearancePropIds.ImageBackgroundOrigin ); } }
		public HAlign ImageHAlign { get { return this.data.ImageHAlign; } set { this.Set( ref this.data.ImageHAlign, value, AppearancePropIds.ImageHAlign ); } }
		public VAlign ImageVAlign { get { return this.data.ImageVAlign; } set { this.Set( ref this.data.ImageVAlign, value, AppearancePropIds.ImageVAlign ); } }
		public HAlign TextHAlign { get { return this.data.TextHAlign; } set { this.Set( ref this.data.TextHAlign, value, AppearancePropIds.TextHAlign ); } }
		public VAlign TextVAlign { get { return this.data.TextVAlign; } set { this.Set( ref this.data.TextVAlign, value, AppearancePropIds.TextVAlign ); } }
		public TextTrimming TextTrimming { get { return this.data.TextTrimming; } set { this.Set( ref this.data.TextTrimming, value, AppearancePropIds.TextTrimming ); } }
		public short AlphaLevel { get { return this.data.AlphaLevel; } set { this.Set( ref this.data.AlphaLevel, value, AppearancePropIds.AlphaLevel ); } }
		public Alpha ThemedElementAlpha { get { return this.data.ThemedElementAlpha; } set { this.Set( ref this.data.ThemedElementAlpha, value, AppearancePropIds.ThemedElementAlpha ); } }

		[DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public FontData FontData
		{
			get
			{
				if ( !this.fontHooked )
				{
					this.data.FontData.SubObjectPropChanged += this.SubObjectPropChangeHandler;
					this.fontHooked = true;
				}
				return this.data.FontData;
			}
		}

		private bool fontHooked;

		// A change inside the font data is reported as a FontData change, with the font's own
		// change as its trigger.
		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( AppearancePropIds.FontData, propChange );
		}

		public override bool ShouldSerialize()
		{
			return this.data.SetFlags != AppearancePropFlags.None || base.ShouldSerialize();
		}

		public virtual void Reset()
		{
			if ( this.fontHooked )
			{
				this.data.FontData.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.fontHooked = false;
			}
			this.data = new AppearanceData();
			this.NotifyPropChange( AppearancePropIds.FontData );
		}
	}

	public partial class Appearance : AppearanceBase
	{
		public Appearance()
		{
		}

		public Appearance( string key ) : base( key )
		{
		}
	}
}
