// Stands in for the suite's tabbed colour picker that the colour picker editor drops down: three
// tabs (custom, web and system colours) of swatches; a click picks a colour.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
	public enum ColorPickerEditorPropertyIds { Appearance, BorderStyle, Color, DefaultColor, CustomColors }

	[Serializable]
	public partial struct CustomColor
	{
		public Color Color;

		public CustomColor( Color color )
		{
			this.Color = color;
		}
	}

	public partial class TabbedColorPicker : UserControl
	{
		private const int Swatch = 16;
		private TabControl tabs = new TabControl();
		private CustomColor[] customColors = new CustomColor[0];
		private Color color;

		public event MouseEventHandler MouseUpOnColor;

		public TabbedColorPicker()
		{
			this.tabs.Dock = DockStyle.Fill;
			this.Controls.Add( this.tabs );
			this.Size = new Size( 8 * Swatch + 16, 8 * Swatch + 40 );
			this.Fill();
		}

		public Color Color
		{
			get { return this.color; }
			set { this.color = value; }
		}

		public CustomColor[] CustomColors
		{
			get { return this.customColors; }
			set
			{
				this.customColors = value != null ? value : new CustomColor[0];
				this.Fill();
			}
		}

		private void Fill()
		{
			this.tabs.TabPages.Clear();
			ArrayList custom = new ArrayList(), web = new ArrayList(), system = new ArrayList();
			foreach ( CustomColor c in this.customColors )
				custom.Add( c.Color );
			foreach ( KnownColor known in Enum.GetValues( typeof( KnownColor ) ) )
			{
				Color c = Color.FromKnownColor( known );
				if ( c.IsSystemColor )
					system.Add( c );
				else if ( c.A == 255 )
					web.Add( c );
			}
			this.AddPage( "Custom", custom );
			this.AddPage( "Web", web );
			this.AddPage( "System", system );
		}

		private void AddPage( string name, ArrayList colors )
		{
			TabPage page = new TabPage( name );
			page.AutoScroll = true;
			for ( int i = 0; i < colors.Count; i++ )
			{
				Panel swatch = new Panel();
				swatch.BackColor = (Color)colors[i];
				swatch.Tag = colors[i];
				swatch.BorderStyle = BorderStyle.FixedSingle;
				swatch.Bounds = new Rectangle( 2 + ( i % 8 ) * Swatch, 2 + ( i / 8 ) * Swatch, Swatch - 2, Swatch - 2 );
				swatch.MouseUp += new MouseEventHandler( this.SwatchMouseUp );
				page.Controls.Add( swatch );
			}
			this.tabs.TabPages.Add( page );
		}

		private void SwatchMouseUp( object sender, MouseEventArgs e )
		{
			this.color = (Color)( (Control)sender ).Tag;
			MouseEventHandler handler = this.MouseUpOnColor;
			if ( handler != null )
				handler( this, e );
		}
	}
}
