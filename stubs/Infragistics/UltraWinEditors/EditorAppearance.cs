// Shared by the stand-ins of the program's plain editors: maps their appearances and border
// styles onto the Windows Forms control each one is built on.
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors
{
	internal static class EditorAppearance
	{
		// A holder that calls back whenever its appearance changes.
		internal static AppearanceHolder CreateHolder( MethodInvoker changed )
		{
			AppearanceHolder holder = new AppearanceHolder();
			holder.SubObjectPropChanged += delegate( PropChangeInfo p ) { changed(); };
			return holder;
		}

		// The colours and font the appearance sets, the control's defaults for the rest.
		internal static void Apply( Control control, AppearanceHolder holder, Color defaultBackColor )
		{
			AppearanceData data = holder != null && holder.HasAppearance ? holder.Appearance.Data : new AppearanceData();
			control.BackColor = data.HasPropertyBeenSet( AppearancePropFlags.BackColor ) ? data.BackColor : defaultBackColor;
			control.ForeColor = data.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) ? data.ForeColor : Color.Empty;
			control.Font = data.CreateFont( control.Parent != null ? control.Parent.Font : Control.DefaultFont );
		}

		internal static BorderStyle ToBorderStyle( UIElementBorderStyle style )
		{
			switch ( style )
			{
				case UIElementBorderStyle.None: return BorderStyle.None;
				case UIElementBorderStyle.Solid:
				case UIElementBorderStyle.Dotted:
				case UIElementBorderStyle.Dashed:
				case UIElementBorderStyle.Thick: return BorderStyle.FixedSingle;
				default: return BorderStyle.Fixed3D;
			}
		}
	}
}
