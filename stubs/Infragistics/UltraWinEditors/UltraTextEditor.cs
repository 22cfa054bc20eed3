// Stands in for the suite's text editor control: a Windows Forms text box with the suite's
// appearance, border style and theme switch.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors
{
	[ToolboxItem( true )]
	public class UltraTextEditor : TextBox
	{
		private AppearanceHolder appearance;
		private UIElementBorderStyle borderStyle = UIElementBorderStyle.Default;
		private bool supportThemes = true;

		public UltraTextEditor()
		{
			this.appearance = EditorAppearance.CreateHolder( this.ApplyAppearance );
		}

		public AppearanceBase Appearance
		{
			get { return this.appearance.Appearance; }
			set
			{
				this.appearance.Appearance = value;
				this.ApplyAppearance();
			}
		}

		private void ApplyAppearance()
		{
			EditorAppearance.Apply( this, this.appearance, SystemColors.Window );
			AppearanceData data = this.appearance.HasAppearance ? this.appearance.Appearance.Data : new AppearanceData();
			this.TextAlign = data.TextHAlign == HAlign.Right ? HorizontalAlignment.Right : data.TextHAlign == HAlign.Center ? HorizontalAlignment.Center : HorizontalAlignment.Left;
		}

		public new UIElementBorderStyle BorderStyle
		{
			get { return this.borderStyle; }
			set
			{
				this.borderStyle = value;
				base.BorderStyle = EditorAppearance.ToBorderStyle( value );
			}
		}

		/// <summary>
		/// Only stored in this stub; the suite's control uses it to decide whether it draws with
		/// the operating system's themes.
		/// </summary>
		[DefaultValue( true )]
		public bool SupportThemes
		{
			get { return this.supportThemes; }
			set { this.supportThemes = value; }
		}
	}
}
