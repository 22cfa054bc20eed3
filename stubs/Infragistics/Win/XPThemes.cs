// Stands in for the suite's theme queries, answered from the Windows Forms visual style state.
using System;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

namespace Infragistics.Win
{
	public static partial class XPThemes
	{
		public static bool ThemesSupported { get { return VisualStyleInformation.IsSupportedByOS; } }

		public static bool IsThemeActive { get { return VisualStyleInformation.IsEnabledByUser; } }

		public static bool AppControlsThemeThemed { get { return Application.RenderWithVisualStyles; } }

		public static bool NonClientAreaThemed
		{
			get { return ( Application.VisualStyleState & VisualStyleState.NonClientAreaEnabled ) != 0 && IsThemeActive; }
		}
	}
}
