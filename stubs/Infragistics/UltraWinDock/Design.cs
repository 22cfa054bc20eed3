// Stands in for the dock manager's design-time types that no file of 003 holds: the designers,
// editors and converters its attributes name, and the two dialogs its designer opens.
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Infragistics.Shared;

namespace Infragistics.Win.Design
{
	public class UltraComponentManagerDesigner : ComponentDesigner
	{
	}
}

namespace Infragistics.Win.UltraWinDock
{
	public class WindowDockingAreaDesigner : ParentControlDesigner
	{
	}
}

namespace Infragistics.Win.UltraWinDock.Design
{
	public class PanesCollectionConverter : CollectionConverter
	{
	}

	public class DockablePanesCollectionEditor : CollectionEditor
	{
		public DockablePanesCollectionEditor( Type type ) : base( type )
		{
		}
	}

	// Saves the manager's dock areas to a file and loads them back in their place.
	public class LoadSaveDialog : Form
	{
		private UltraDockManager manager;

		public LoadSaveDialog( UltraDockManager manager )
		{
			this.manager = manager;
			this.Text = ResourceStrings.GetString( "DesignerVerbLoadSaveLayout" );
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.ClientSize = new Size( 250, 45 );
			this.AddButton( "Save", 10, this.OnSave );
			this.AddButton( "Load", 90, this.OnLoad );
			this.AddButton( "Close", 170, delegate { this.Close(); } );
		}

		private void AddButton( string text, int x, EventHandler click )
		{
			Button button = new Button();
			button.Text = ResourceStrings.GetString( text );
			button.SetBounds( x, 10, 70, 25 );
			button.Click += click;
			this.Controls.Add( button );
		}

		private void OnSave( object sender, EventArgs e )
		{
			using ( SaveFileDialog dialog = new SaveFileDialog() )
			{
				if ( dialog.ShowDialog( this ) == DialogResult.OK )
				{
					using ( Stream stream = dialog.OpenFile() )
						new BinaryFormatter().Serialize( stream, this.manager.DockAreas.All );
				}
			}
		}

		private void OnLoad( object sender, EventArgs e )
		{
			using ( OpenFileDialog dialog = new OpenFileDialog() )
			{
				if ( dialog.ShowDialog( this ) != DialogResult.OK )
					return;
				using ( Stream stream = dialog.OpenFile() )
				{
					BinaryFormatter formatter = new BinaryFormatter();
					formatter.Binder = new Serialization.Binder();
					DockAreaPane[] areas = (DockAreaPane[])formatter.Deserialize( stream );
					foreach ( DockAreaPane area in this.manager.DockAreas.All )
						this.manager.DockAreas.Remove( area );
					this.manager.DockAreas.AddRange( areas );
				}
			}
		}
	}

	// The designer's first-use help; its check box says whether it opens again next time.
	public class QuickHelpForm : Form
	{
		private CheckBox showNextTime = new CheckBox();

		public QuickHelpForm()
		{
			this.Text = ResourceStrings.GetString( "DesignerVerbQuickHelp" );
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.ClientSize = new Size( 300, 40 );
			this.showNextTime.Text = ResourceStrings.GetString( "QuickHelpShowOnNextCreate" );
			this.showNextTime.SetBounds( 10, 10, 280, 20 );
			this.Controls.Add( this.showNextTime );
		}

		public bool ShowDialogOnNextCreate
		{
			get { return this.showNextTime.Checked; }
			set { this.showNextTime.Checked = value; }
		}
	}
}

namespace Infragistics.Win.UltraWinDock.Menus.Design
{
	public class UltraContextMenuDesigner : ComponentDesigner
	{
	}

	public class UltraMenuItemCollectionEditor : CollectionEditor
	{
		public UltraMenuItemCollectionEditor( Type type ) : base( type )
		{
		}
	}
}
