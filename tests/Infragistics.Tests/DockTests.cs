/*
 * Tests the dock manager on a form built step by step the way designer-generated code builds one.
 * The tests check where a docked control ends up, how a two-pane tab group switches panes, and
 * that pane settings turned off stay off. DockForm builds and shows that form in its constructor
 * and exposes its panes, areas, windows and panels as fields. Its TabOf finds a pane's tab
 * element, and its At aims a left-button mouse event relative to an element's centre. Each test
 * creates its own DockForm in a using block, so the form and its container are disposed even when
 * an assertion fails.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTabs;
using Xunit;

namespace Infragistics.Tests
{
	// A form whose docking is set up the way the program's designer code does it: a pane docked
	// left and a tab group of two panes docked at the bottom, every Allow* setting off, no captions.
	internal sealed class DockForm : IDisposable
	{
		internal readonly Form Form = new Form();
		/// <summary>
		/// Handed to the dock manager's constructor, and disposed after the form in Dispose.
		/// </summary>
		internal readonly Container Components = new Container();
		internal readonly UltraDockManager Manager;
		internal readonly DockAreaPane Left, Bottom;
		internal readonly DockableControlPane PaneLeft, PaneA, PaneB;
		internal readonly Panel PanelLeft = new Panel(), PanelA = new Panel(), PanelB = new Panel();
		internal readonly WindowDockingArea AreaLeft = new WindowDockingArea(), AreaBottom = new WindowDockingArea();
		/// <summary>
		/// Each window parents one panel (WindowLeft holds PanelLeft, WindowA holds PanelA, WindowB
		/// holds PanelB), and the tests check those parents.
		/// </summary>
		internal readonly DockableWindow WindowLeft = new DockableWindow(), WindowA = new DockableWindow(), WindowB = new DockableWindow();

		internal DockForm()
		{
			// Each area's Guid is also passed as the fourth argument to the panes placed in that
			// area: leftId for PaneLeft, and bottomId for both PaneA and PaneB.
			Guid leftId = Guid.NewGuid(), bottomId = Guid.NewGuid();
			this.Left = new DockAreaPane( DockedLocation.DockedLeft, leftId );
			this.Bottom = new DockAreaPane( DockedLocation.DockedBottom, bottomId );
			this.PaneLeft = new DockableControlPane( Guid.NewGuid(), Guid.Empty, -1, leftId, -1 );
			this.PaneA = new DockableControlPane( Guid.NewGuid(), Guid.Empty, -1, bottomId, -1 );
			this.PaneB = new DockableControlPane( Guid.NewGuid(), Guid.Empty, -1, bottomId, -1 );
			this.Manager = new UltraDockManager( this.Components );
			UnpinnedTabArea[] unpinned = { new UnpinnedTabArea(), new UnpinnedTabArea(), new UnpinnedTabArea(), new UnpinnedTabArea() };
			AutoHideControl autoHide = new AutoHideControl();
			( (ISupportInitialize)this.Manager ).BeginInit();
			// Layout stays suspended while the manager is between BeginInit and EndInit, and it is
			// resumed only after EndInit, so the many property changes below cause no layout pass
			// until then.
			this.AreaLeft.SuspendLayout();
			this.AreaBottom.SuspendLayout();
			this.Form.SuspendLayout();
			// Defaults are set on the manager, not on each pane, so the resolved settings the
			// third test reads for PaneB come from here.
			this.Manager.DefaultGroupSettings.TabLocation = Location.Bottom;
			this.Manager.DefaultGroupSettings.TabStyle = TabStyle.Office2003;
			PaneSettings settings = this.Manager.DefaultPaneSettings;
			// Each chained assignment gives False to every property in it; ShowCaption set to
			// False below is why the third test finds no caption element on WindowB.
			settings.AllowClose = settings.AllowDockBottom = settings.AllowDockLeft = settings.AllowDockRight = settings.AllowDockTop = DefaultableBoolean.False;
			settings.AllowDragging = settings.AllowFloating = settings.AllowMaximize = settings.AllowMinimize = settings.AllowPin = DefaultableBoolean.False;
			settings.BorderStylePane = UIElementBorderStyle.Solid;
			settings.DoubleClickAction = PaneDoubleClickAction.None;
			settings.ShowCaption = DefaultableBoolean.False;
			// This makes PaneA and PaneB tabs of the bottom area; the second test expects PaneA,
			// the first one added, to be selected at the start.
			this.Bottom.ChildPaneStyle = ChildPaneStyle.TabGroup;
			this.PaneLeft.Control = this.PanelLeft;
			this.PaneLeft.Size = new Size( 180, 400 );
			this.PaneLeft.Text = "Left";
			this.PaneA.Control = this.PanelA;
			this.PaneA.Size = new Size( 500, 120 );
			this.PaneA.Text = "Daily Values";
			this.PaneB.Control = this.PanelB;
			this.PaneB.Size = new Size( 500, 120 );
			this.PaneB.Text = "Ingredients";
			this.Left.Panes.AddRange( new DockablePaneBase[] { this.PaneLeft } );
			this.Left.Size = new Size( 180, 400 );
			this.Bottom.Panes.AddRange( new DockablePaneBase[] { this.PaneA, this.PaneB } );
			this.Bottom.Size = new Size( 500, 150 );
			this.Manager.DockAreas.AddRange( new DockAreaPane[] { this.Left, this.Bottom } );
			this.Manager.HostControl = this.Form;
			// The side order matches the loop index: unpinned[0] docks Left, [1] Right, [2] Top
			// and [3] Bottom. The bound 4 is the length of both arrays.
			DockStyle[] sides = { DockStyle.Left, DockStyle.Right, DockStyle.Top, DockStyle.Bottom };
			for ( int i = 0; i < 4; i++ )
			{
				unpinned[i].Dock = sides[i];
				unpinned[i].Owner = this.Manager;
			}
			autoHide.Owner = this.Manager;
			this.AreaLeft.Controls.Add( this.WindowLeft );
			this.AreaLeft.Dock = DockStyle.Left;
			this.AreaLeft.Owner = this.Manager;
			// The first test expects the width after layout to be 180 plus the manager's
			// SplitterBarWidth, not this literal.
			this.AreaLeft.Size = new Size( 184, 400 );
			this.AreaBottom.Controls.AddRange( new Control[] { this.WindowA, this.WindowB } );
			this.AreaBottom.Dock = DockStyle.Bottom;
			this.AreaBottom.Owner = this.Manager;
			this.AreaBottom.Size = new Size( 500, 154 );
			this.WindowLeft.Controls.Add( this.PanelLeft );
			this.WindowLeft.Owner = this.Manager;
			this.WindowA.Controls.Add( this.PanelA );
			this.WindowA.Owner = this.Manager;
			this.WindowB.Controls.Add( this.PanelB );
			// WindowB starts far outside the area; the second test asserts that the unselected
			// pane's window does not intersect the area's client rectangle.
			this.WindowB.Location = new Point( -10000, 0 );
			this.WindowB.Owner = this.Manager;
			this.Form.ClientSize = new Size( 700, 500 );
			this.Form.Controls.AddRange( new Control[] { autoHide, this.AreaLeft, this.AreaBottom } );
			this.Form.Controls.AddRange( unpinned );
			( (ISupportInitialize)this.Manager ).EndInit();
			this.AreaLeft.ResumeLayout( false );
			this.AreaBottom.ResumeLayout( false );
			this.Form.ResumeLayout( false );
			// The tests read bounds and UI elements only after the form is shown and DoEvents has
			// handled its pending messages.
			this.Form.Show();
			Application.DoEvents();
		}

		// The tab of the pane in the bottom group's tab strip.
		internal TabItemUIElement TabOf( DockableControlPane pane )
		{
			UIElement root = ( (IUltraControlElement)this.AreaBottom ).MainUIElement;
			// Searches the bottom area's element tree, passing the pane as the context to match;
			// the cast expects any match to be a TabItemUIElement.
			return (TabItemUIElement)root.GetDescendant( typeof( TabItemUIElement ), pane );
		}

		internal static MouseEventArgs At( UIElement element, int dx, int dy )
		{
			Rectangle r = element.Rect;
			// Gives one left-button click with no wheel delta at the element's centre, shifted by
			// dx and dy; for a Rect of (10, 20, 40, 16), At(e, 0, -80) gives (30, -52).
			return new MouseEventArgs( MouseButtons.Left, 1, r.X + r.Width / 2 + dx, r.Y + r.Height / 2 + dy, 0 );
		}

		public void Dispose()
		{
			// The form goes first, then the container that holds the manager.
			this.Form.Dispose();
			this.Components.Dispose();
		}
	}

	// Run alone: Windows Forms under Mono keeps one UI thread.
	[CollectionDefinition( "Dock", DisableParallelization = true )]
	public class DockCollection
	{
	}

	[Collection( "Dock" )]
	public class DockTests
	{
		[Fact]
		public void PaneDockedLeftHoldsItsControlAtThePaneWidth()
		{
			using ( DockForm f = new DockForm() )
			{
				Assert.Equal( DockStyle.Left, f.AreaLeft.Dock );
				// The area is the pane's width plus the splitter bar on its inner side.
				Assert.Equal( 180 + f.Manager.SplitterBarWidth, f.AreaLeft.Width );
				Assert.Equal( 180, f.Left.Size.Width );
				Assert.Same( f.WindowLeft, f.PanelLeft.Parent );
				// Inside the area's and the window's one-pixel borders.
				Rectangle panel = f.AreaLeft.RectangleToClient( f.PanelLeft.RectangleToScreen( f.PanelLeft.ClientRectangle ) );
				// The width 176 is the pane's 180 less two border pixels on each side, and the
				// height loses the same 2 + 2; the splitter bar lies beyond x = 180, outside this
				// rectangle.
				Assert.Equal( new Rectangle( 2, 2, 176, f.AreaLeft.Height - 4 ), panel );
			}
		}

		[Fact]
		public void TabGroupShowsTheFirstPaneAndAClickedTabShowsItsPane()
		{
			using ( DockForm f = new DockForm() )
			{
				// Read once before the click and reused after it, so both sets of checks compare
				// against the same rectangle.
				Rectangle area = f.AreaBottom.ClientRectangle;
				Assert.True( area.Contains( f.WindowA.Bounds ) );
				Assert.False( area.IntersectsWith( f.WindowB.Bounds ) );
				Assert.Same( f.PaneA, f.Bottom.SelectedTabPane );

				TabItemUIElement tab = f.TabOf( f.PaneB );
				// Makes sure the group shows a tab for PaneA as well, not only for PaneB.
				Assert.NotNull( f.TabOf( f.PaneA ) );
				IMouseRouter router = f.AreaBottom;
				// The same centre point of PaneB's tab goes to J and then to L on the area's mouse
				// router; only the outcome below is asserted.
				router.J( DockForm.At( tab, 0, 0 ) );
				router.L( DockForm.At( tab, 0, 0 ) );

				// After the click, PaneB is selected, the two windows have traded places, and
				// PanelB still sits in WindowB.
				Assert.Same( f.PaneB, f.Bottom.SelectedTabPane );
				Assert.True( area.Contains( f.WindowB.Bounds ) );
				Assert.False( area.IntersectsWith( f.WindowA.Bounds ) );
				Assert.Same( f.WindowB, f.PanelB.Parent );
			}
		}

		[Fact]
		public void SettingsTheProgramTurnsOffStayOff()
		{
			using ( DockForm f = new DockForm() )
			{
				// These values come from the manager's DefaultPaneSettings set in DockForm,
				// because PaneB sets none of its own.
				PaneSettingsResolved resolved = f.PaneB.SettingsResolved;
				Assert.Equal( DefaultableBoolean.False, resolved.AllowClose );
				Assert.Equal( DefaultableBoolean.False, resolved.AllowFloating );
				Assert.Equal( DefaultableBoolean.False, resolved.AllowPin );
				Assert.Equal( DefaultableBoolean.False, resolved.AllowDragging );
				// No caption, so no close or pin button.
				Assert.Null( ( (IUltraControlElement)f.WindowB ).MainUIElement.GetDescendant( typeof( PaneCaptionUIElement ) ) );

				// Pulling a tab away starts no drag: no outline window opens, the pane stays docked.
				IMouseRouter router = f.AreaBottom;
				TabItemUIElement tab = f.TabOf( f.PaneB );
				router.J( DockForm.At( tab, 0, 0 ) );
				// K receives the point 80 pixels above the tab's centre, after J received the
				// centre itself.
				router.K( DockForm.At( tab, 0, -80 ) );
				// Checked between K and L, while the move that began with J is not yet finished.
				foreach ( Form form in Application.OpenForms )
					Assert.NotEqual( "DragWindow", form.GetType().Name );
				// L at the same raised point ends the sequence before the dock state is toggled.
				router.L( DockForm.At( tab, 0, -80 ) );

				// With AllowFloating False, the toggle must leave PaneB docked at the bottom, and
				// its area must still be a child of the form.
				f.PaneB.ToggleDockState();
				Assert.Equal( DockedState.Docked, f.PaneB.DockedState );
				Assert.Equal( DockedLocation.DockedBottom, f.Bottom.DockedLocation );
				Assert.Same( f.Form, f.AreaBottom.Parent );
			}
		}
	}
}
