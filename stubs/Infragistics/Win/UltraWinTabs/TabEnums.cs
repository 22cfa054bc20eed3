// Stands in for the suite's tab enumerations and the tab settings' resource-keyed attributes.
using System;
using System.ComponentModel;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTabs
{
	public enum TabLocation { Top, Bottom, Left, Right }

	public enum TabScrollButtons { Default, Automatic, Always, None }

	public enum TabStyle { Default, Flat, PropertyPage, StateButtons, VisualStudio, Office2003, ButtonStyle }

	public enum TabSizing { Default, AutoSize, Compressed, Fixed, Justified, SizeToContent, SizeToContentFill }

	[Flags]
	public enum TabState { Normal = 0, Selected = 1, Highlighted = 2, HotTracked = 4 }

	public enum ScrollArrowStyle { Default, Standard, VisualStudio }

	public enum CaptionOrientation { Default, DefaultPlus90, DefaultPlus180, DefaultPlus270, Horizontal, HorizontalPlus90, HorizontalPlus180, HorizontalPlus270 }

	public enum TabPropertyIds { Appearances, AutoSelect, AutoSelectDelay, ButtonStyle, CaptionOrientation, HotTrackTabAppearance, HotTracking, HotkeyPrefix, ImageList, ImageSize, InterTabSpacing, MaxTabWidth, Padding, ScaleImages, ScrollArrowStyle, ScrollButtons, SelectedTabAppearance, ShowButtonSeparators, ShowCloseButton, ShowToolTips, TabAppearance, TabAreaAppearance, TabButtonStyle, TabHeight, TabLocation, TabSizing, TabStyle, TabWidth, TabsPerRow }

	// A description attribute whose text is a resource key.
	[AttributeUsage( AttributeTargets.All )]
	internal sealed class SRDescriptionAttribute : DescriptionAttribute
	{
		private bool lookedUp;

		public SRDescriptionAttribute( string description ) : base( description )
		{
		}

		public override string Description
		{
			get
			{
				if ( !this.lookedUp )
				{
					this.lookedUp = true;
					this.DescriptionValue = StringResources.GetString( base.Description );
				}
				return base.Description;
			}
		}
	}

	[AttributeUsage( AttributeTargets.All )]
	internal sealed class SRCategoryAttribute : CategoryAttribute
	{
		public SRCategoryAttribute( string category ) : base( category )
		{
		}

		protected override string GetLocalizedString( string value )
		{
			return StringResources.GetString( value );
		}
	}
}
