// Stands in for the suite's common enumerations in Infragistics.Win.
using System;

namespace Infragistics.Win
{
	public enum DefaultableBoolean { Default, True, False }

	public enum UIElementBorderStyle { Default, None, Solid, Inset, Raised, InsetSoft, RaisedSoft, Dotted, Dashed, Etched, Thick, OfficeStyle }

	public enum UIElementButtonStyle { Default, Flat, FlatBorderless, Button, Button3D, Button3DOldStyle, ButtonSoft, ButtonSoftExtended, Popup, PopupBorderless, PopupSoft, PopupSoftBorderless, OfficeXPToolbarButton }

	[Flags]
	public enum UIElementButtonState { Inactive = 0, MouseOver = 1, MouseDown = 2, StateButtonDown = 4 }

	public enum UIElementButtonType { Button, StateButton, MDIButton }

	public enum HAlign { Default, Left, Center, Right }

	public enum VAlign { Default, Top, Middle, Bottom }

	public enum TextPlacement { Default, LeftOfImage, RightOfImage, AboveImage, BelowImage, Above }

	public enum GradientStyle { Default, None, Vertical, Horizontal, BackwardDiagonal, ForwardDiagonal, Elliptical, Rectangular, Circular, VerticalBump, HorizontalBump }

	public enum BackHatchStyle { Default, None, Horizontal, Vertical, Cross, ForwardDiagonal, BackwardDiagonal, DiagonalCross }

	public enum ScaleImage { OnlyWhenNeeded, Always, Never }

	public enum TextTrimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }

	public enum ImageBackgroundStyle { Default, Centered, Stretched, Tiled }

	public enum ImageBackgroundOrigin { Container, Client, Form, Grid, Printer, PrintLayout, PrintLayoutDataArea }

	public enum Alpha { Default, Opaque, Transparent, UseAlphaLevel }

	public enum SpinButtonDisplayStyle { None, OnLeft, OnRight }

	public enum DropDownStyle { Default, DropDown, DropDownList }

	public enum DefaultableOrientation { Default, Horizontal, Vertical }

	public enum EmbeddableEditorArea { Default, Main, Text, Button, Fill, DropDownList, DropDownListItem }

	public enum EmbeddableElementDisplayStyle { Standard, Office2000, OfficeXP, Office2003 }

	public enum DropDownPosition { BelowExclusionRect, BelowRight, LeftOfExclusionRect, RightOfExclusionRect }

	[Flags]
	public enum SpecialKeys { None = 0, Shift = 1, Ctrl = 2, Alt = 4, ShiftCtrl = 3, ShiftAlt = 5, AltCtrl = 6, All = 7 }

	[Flags]
	public enum PropertyCategories : long { None = 0, General = 1, OverrideCollection = 2, Bands = 4, FilterConditionsEx = 8, All = -1 }

	public enum ScrollBarType { vertical, horizontal }

	public enum UltraControlPropIds { SupportThemes, AlphaBlendEnabled }

	public enum AppearancePropIds { BackColor, BackColor2, BackColorDisabled, BackColorAlpha, BackGradientStyle, BackHatchStyle, BorderColor, BorderColor3DBase, BorderAlpha, Cursor, FontData, FontDataBold, FontDataItalic, FontDataName, FontDataSize, FontDataStrikeout, FontDataUnderline, ForeColor, ForeColorDisabled, Image, ImageAlpha, ImageBackground, ImageBackgroundStyle, ImageBackgroundOrigin, ImageHAlign, ImageVAlign, TextHAlign, TextVAlign, TextTrimming, AlphaLevel, ThemedElementAlpha, Padding, FormatInfo, ParentAppearance, Key }
}
