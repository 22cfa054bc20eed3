/*
 * Builds two toolbars managers and a status bar on a form and records the key of every clicked
 * tool in clicks. One manager is docked in the form and carries the main menu; the other is docked
 * in the panel and carries a toolbar. A tool is clicked by finding the UI element that draws it
 * under a root element, then calling the protected OnMouseDown and OnMouseUp at that element's
 * centre. xUnit builds a new instance for each test, so each test starts with a new form and an
 * empty clicks list, and Dispose tears them down.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinToolbars;
using Xunit;

namespace Infragistics.Tests
{
	// A form with a main menu bar (File: Open, Exit), a toolbar in a panel (New, Delete) and a status
	// bar, built the way designer code builds them; clicks go in through the controls' mouse handlers.
	[CollectionDefinition( "ToolbarStatusBar", DisableParallelization = true )]
	public class ToolbarStatusBarCollection
	{
	}

	/// <summary>
	/// Joined to the ToolbarStatusBar collection, whose definition turns off parallel runs for it.
	/// </summary>
	[Collection( "ToolbarStatusBar" )]
	public class ToolbarStatusBarTests : IDisposable
	{
		private readonly Form form = new Form { Size = new Size( 500, 300 ) };
		private readonly Panel panel = new Panel { Dock = DockStyle.Fill };
		private readonly TextBox box = new TextBox { Dock = DockStyle.Bottom };
		private readonly UltraToolbarsManager menu = new UltraToolbarsManager();
		private readonly UltraToolbarsManager tools = new UltraToolbarsManager();
		private readonly UltraStatusBar statusBar = new UltraStatusBar();
		/// <summary>
		/// Keys from both managers' ToolClick events, in order; each test compares this list with
		/// the keys it expects.
		/// </summary>
		private readonly List<string> clicks = new List<string>();

		public ToolbarStatusBarTests()
		{
			this.panel.Controls.Add( this.box );
			this.form.Controls.AddRange( new Control[] { this.panel, this.statusBar } );
			// The menu manager docks in the form and the tools manager in the panel, so each
			// manager gets its own dock areas, which TopArea finds by container.
			this.menu.DockWithinContainer = this.form;
			PopupMenuTool file = new PopupMenuTool( "File" );
			file.SharedProps.Caption = "&File";
			file.Tools.AddRange( new ToolBase[] { new ButtonTool( "Open" ), new ButtonTool( "Exit" ) } );
			// A tool is declared in the manager's Tools and placed on a toolbar or menu by another
			// instance with the same key. The tests rely on the two sharing SharedProps, as when
			// disabling the manager's Delete disables the toolbar's.
			this.menu.Tools.AddRange( new ToolBase[] { file, new ButtonTool( "Open" ), new ButtonTool( "Exit" ) } );
			UltraToolbar menuBar = new UltraToolbar( "MainMenu" ) { IsMainMenuBar = true };
			menuBar.Tools.AddRange( new ToolBase[] { new PopupMenuTool( "File" ) } );
			this.menu.Toolbars.AddRange( new UltraToolbar[] { menuBar } );
			this.tools.DockWithinContainer = this.panel;
			this.tools.Tools.AddRange( new ToolBase[] { new ButtonTool( "New" ), new ButtonTool( "Delete" ) } );
			// The shortcut is set on the manager's Delete; AShortcutKeyRaisesToolClickForItsTool
			// expects it to click Delete.
			this.tools.Tools["Delete"].SharedProps.Shortcut = Shortcut.CtrlF7;
			UltraToolbar toolbar = new UltraToolbar( "Recipe" );
			toolbar.Tools.AddRange( new ToolBase[] { new ButtonTool( "New" ), new ButtonTool( "Delete" ) } );
			this.tools.Toolbars.AddRange( new UltraToolbar[] { toolbar } );
			this.menu.ToolClick += ( s, e ) => this.clicks.Add( e.Tool.Key );
			this.tools.ToolClick += ( s, e ) => this.clicks.Add( e.Tool.Key );
			// The form is shown and the queue pumped so dock areas and their element trees are
			// laid out before a test reads their rectangles.
			this.form.Show();
			Application.DoEvents();
		}

		public void Dispose()
		{
			// The managers are disposed before the form they dock in.
			this.menu.Dispose();
			this.tools.Dispose();
			this.form.Dispose();
		}

		/// <summary>
		/// Calls a protected Control mouse handler by name with a left-button event at point,
		/// bypassing the message queue.
		/// </summary>
		private static void Mouse( Control control, string method, Point point )
		{
			typeof( Control ).GetMethod( method, BindingFlags.NonPublic | BindingFlags.Instance )
				.Invoke( control, new object[] { new MouseEventArgs( MouseButtons.Left, 1, point.X, point.Y, 0 ) } );
		}

		// Clicks the element of the type showing the tool on the control.
		private static void Click( Control control, Type elementType, ToolBase tool )
		{
			// ControlUIElement is non-public on UltraControlBase, so it is read through
			// reflection. GetDescendant then finds the element of elementType tied to tool.
			UIElement root = (UIElement)typeof( UltraControlBase ).GetProperty( "ControlUIElement", BindingFlags.NonPublic | BindingFlags.Instance ).GetValue( control );
			Rectangle rect = root.GetDescendant( elementType, tool ).Rect;
			// Centre by integer halves: a 23x22 rectangle at (40,2) gives (51,13).
			Point center = new Point( rect.X + rect.Width / 2, rect.Y + rect.Height / 2 );
			Mouse( control, "OnMouseDown", center );
			Mouse( control, "OnMouseUp", center );
			// Pumps the queue so anything opened by the click, such as a popup menu, exists before
			// the caller looks for it.
			Application.DoEvents();
		}

		private UltraToolbarsDockArea TopArea( Control container )
		{
			// Single throws unless the container holds exactly one top dock area.
			return container.Controls.OfType<UltraToolbarsDockArea>().Single( a => a.DockedPosition == DockedPosition.Top );
		}

		[Fact]
		public void ClickingAButtonRaisesToolClickWithItsKeyUnlessDisabled()
		{
			ToolsCollection onToolbar = this.tools.Toolbars["Recipe"].Tools;
			// Clicked through the toolbar's own instance of the tool, since that is the instance
			// its element is tied to.
			Click( this.TopArea( this.panel ), typeof( ToolUIElement ), onToolbar["New"] );
			// Disabling the manager-level Delete must leave the second click without a ToolClick,
			// so only New is recorded.
			this.tools.Tools["Delete"].SharedProps.Enabled = false;
			Click( this.TopArea( this.panel ), typeof( ToolUIElement ), onToolbar["Delete"] );
			Assert.Equal( new[] { "New" }, this.clicks );
		}

		[Fact]
		public void ChoosingAnItemOfAPopupMenuRaisesToolClickWithItsKey()
		{
			Click( this.TopArea( this.form ), typeof( ToolUIElement ), this.menu.Toolbars["MainMenu"].Tools["File"] );
			// The popup is searched for across all open forms; Single expects exactly one to be
			// open.
			PopupControlBase popup = Application.OpenForms.Cast<Form>().SelectMany( f => f.Controls.OfType<PopupControlBase>() ).Single();
			Click( popup, typeof( PopupMenuItemUIElement ), ( (PopupMenuTool)this.menu.Tools["File"] ).Tools["Exit"] );
			Assert.Equal( new[] { "Exit" }, this.clicks );
			// Choosing an item closes the popup, so afterwards no open form holds one.
			Assert.Empty( Application.OpenForms.Cast<Form>().SelectMany( f => f.Controls.OfType<PopupControlBase>() ) );
		}

		[Fact]
		public void AShortcutKeyRaisesToolClickForItsTool()
		{
			// Ctrl+F7 typed into the text box, as the message loop hands it to the message filters.
			foreach ( int[] key in new[] { new[] { 0x100, 0x11 }, new[] { 0x100, 0x76 }, new[] { 0x101, 0x76 }, new[] { 0x101, 0x11 } } )
			{
				// Messages addressed to the text box go only through the filters, never to the box
				// itself. They are sent in the order typed: both downs, then both ups.
				Message m = Message.Create( this.box.Handle, key[0], (IntPtr)key[1], IntPtr.Zero );
				Application.FilterMessage( ref m );
			}
			// Exactly one Delete is recorded, not one per message.
			Assert.Equal( new[] { "Delete" }, this.clicks );
		}

		[Fact]
		public void StatusPanelsShowTheirTextAndWhatTheirStyleFormats()
		{
			// Spring sizing lets the text panel take the remaining width, so it ends up wider than
			// the progress panel.
			UltraStatusPanel text = new UltraStatusPanel { Key = "TextPanel", SizingMode = PanelSizingMode.Spring };
			UltraStatusPanel progress = new UltraStatusPanel { Style = PanelStyle.Progress };
			// Tokens are filled from ProgressBarInfo: Value 40 with the maximum of 100 gives "40
			// of 100".
			progress.ProgressBarInfo.Label = "[Value] of [Maximum]";
			this.statusBar.Panels.AddRange( new[] { text, progress } );
			this.statusBar.Panels["TextPanel"].Text = "3 of 10 Recipes";
			progress.ProgressBarInfo.Value = 40;
			// Pumps the queue so the panels are laid out before their element rectangles are
			// compared.
			Application.DoEvents();
			Assert.Equal( "3 of 10 Recipes", text.DisplayText );
			Assert.Equal( "40 of 100", progress.DisplayText );
			Assert.True( text.UIElement.Rect.Width > progress.UIElement.Rect.Width );
		}
	}
}
