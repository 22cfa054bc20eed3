/*
 * Tests an UltraTree on a shown form that holds one root, three groups and two types under Soups.
 * ClickTree exposes the protected mouse handlers, so a click can be sent at a point worked out
 * from a node's Bounds. The constructor gives the form the X input focus through Xlib before
 * focusing the tree, so SendKeys in the label-edit test reaches it. Each test gets its own form
 * and tree and disposes them afterwards.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using Xunit;

namespace Infragistics.Tests
{
	// A tree that takes mouse clicks through its own handlers.
	internal class ClickTree : UltraTree
	{
		/// <summary>
		/// Down, then up, at the same point, as a pair; no window message is involved.
		/// </summary>
		internal void Click( Point point )
		{
			this.OnMouseDown( new MouseEventArgs( MouseButtons.Left, 1, point.X, point.Y, 0 ) );
			this.OnMouseUp( new MouseEventArgs( MouseButtons.Left, 1, point.X, point.Y, 0 ) );
		}
	}

	// Run alone: the tests move the X input focus and type keys.
	[CollectionDefinition( "Tree", DisableParallelization = true )]
	public class TreeCollection
	{
	}

	/// <summary>
	/// Joined to the Tree collection, whose definition turns off parallel runs for it.
	/// </summary>
	[Collection( "Tree" )]
	public class TreeTests : IDisposable
	{
		/// <summary>
		/// Xlib entry points, used only to give the form the input focus; they need libX11 and an X
		/// display.
		/// </summary>
		[DllImport( "libX11" )] private static extern IntPtr XOpenDisplay( IntPtr name );
		[DllImport( "libX11" )] private static extern int XSetInputFocus( IntPtr display, IntPtr window, int revertTo, IntPtr time );
		[DllImport( "libX11" )] private static extern int XCloseDisplay( IntPtr display );

		private readonly Form form = new Form();
		private readonly ClickTree tree = new ClickTree();

		// The program's recipe-type tree: root, groups, types keyed group & type, built sorted.
		public TreeTests()
		{
			this.form.ClientSize = new Size( 300, 400 );
			this.tree.Dock = DockStyle.Fill;
			this.form.Controls.Add( this.tree );

			// Sorting is on only while the starting nodes are added, so they are placed in
			// ascending order. Turning it off afterwards leaves that order in place, and later
			// nodes go to the end.
			this.tree.Override.Sort = SortType.Ascending;
			this.tree.Nodes.Add( "All Recipes" );
			foreach ( string group in new string[] { "Soups", "Desserts", "Breads" } )
				this.tree.Nodes[0].Nodes.Add( group );
			foreach ( string type in new string[] { "Hot", "Cold" } )
				this.tree.Nodes[0].Nodes["Soups"].Nodes.Add( "Soups" + type, type );
			this.tree.Override.Sort = SortType.None;
			// The root is expanded so the groups are shown and have bounds to click.
			this.tree.Nodes[0].Expanded = true;

			this.form.Show();
			// Xvfb has no window manager: give the form the input focus as one would.
			IntPtr display = XOpenDisplay( IntPtr.Zero );
			// Follows Show, because the form's window must exist before it can be given the focus.
			XSetInputFocus( display, this.form.Handle, 2, IntPtr.Zero );
			XCloseDisplay( display );
			Application.DoEvents();
			// The tree is focused only after the form has the X focus, so typed keys reach it.
			this.tree.Focus();
		}

		public void Dispose()
		{
			this.form.Dispose();
		}

		private static Point TextPoint( UltraTreeNode node )
		{
			// A point 6 pixels in from the right edge of the node's bounds, half-way down, on the
			// text. For bounds (40,20,60,18) that is (94,29).
			return new Point( node.Bounds.Right - 6, node.Bounds.Top + node.Bounds.Height / 2 );
		}

		[Fact]
		public void AddedNodesTakeTheSortOrderAndKeepItOnceSortIsOff()
		{
			this.tree.Nodes[0].Nodes.Add( "Appetizers" );

			// Appetizers sorts first alphabetically but comes last, because sorting was off when
			// it was added; the groups keep their sorted order.
			Assert.Equal( new[] { "Breads", "Desserts", "Soups", "Appetizers" }, Texts( this.tree.Nodes[0].Nodes ) );
			Assert.Equal( new[] { "Cold", "Hot" }, Texts( this.tree.Nodes[0].Nodes["Soups"].Nodes ) );
			UltraTreeNode cold = this.tree.GetNodeByKey( "SoupsCold" );
			// Level counts from 0 at the root: All Recipes is 0, Soups is 1 and SoupsCold is 2.
			Assert.Equal( 2, cold.Level );
			Assert.Same( this.tree.Nodes[0], cold.RootNode );
		}

		private static string[] Texts( TreeNodesCollection nodes )
		{
			List<string> texts = new List<string>();
			foreach ( UltraTreeNode node in nodes )
				texts.Add( node.Text );
			return texts.ToArray();
		}

		[Fact]
		public void ClickingANodeActivatesItAndRaisesAfterSelect()
		{
			UltraTreeNode desserts = this.tree.GetNodeByKey( "Desserts" );
			SelectedNodesCollection selected = null;
			// NewSelections is captured to check that the click reports the clicked node as
			// selected.
			this.tree.AfterSelect += delegate( object sender, SelectEventArgs e ) { selected = e.NewSelections; };

			this.tree.Click( TextPoint( desserts ) );

			Assert.Same( desserts, this.tree.ActiveNode );
			Assert.Same( desserts, selected[0] );
			Assert.True( desserts.Selected );
		}

		[Fact]
		public void LabelEditCommittedWithEnterRaisesAfterLabelEditWithTheNewText()
		{
			UltraTreeNode soups = this.tree.GetNodeByKey( "Soups" );
			string edited = null;
			this.tree.AfterLabelEdit += delegate( object sender, NodeEventArgs e ) { edited = e.TreeNode.Text; };

			// BeginEdit opens the label editor. SendKeys types into the focused window, which
			// relies on the X focus set in the constructor, and Enter commits the edit.
			soups.BeginEdit();
			Assert.True( soups.IsEditing );
			SendKeys.SendWait( "Stews" );
			SendKeys.SendWait( "{ENTER}" );

			Assert.False( soups.IsEditing );
			Assert.Equal( "Stews", edited );
			Assert.Equal( "Stews", soups.Text );
		}

		[Fact]
		public void ClickingACheckBoxRaisesAfterCheckAndChecksTheNode()
		{
			// Checkbox style puts a check box before each node's text.
			this.tree.Override.NodeStyle = NodeStyle.CheckBox;
			UltraTreeNode breads = this.tree.GetNodeByKey( "Breads" );
			UltraTreeNode checkedNode = null;
			this.tree.AfterCheck += delegate( object sender, NodeEventArgs e ) { checkedNode = e.TreeNode; };

			Rectangle bounds = breads.Bounds;
			// The point Indent + 6 pixels right of the node's left edge is taken to be inside the
			// check box, so the click toggles the check instead of only selecting.
			this.tree.Click( new Point( bounds.Left + this.tree.Indent + 6, bounds.Top + bounds.Height / 2 ) );

			Assert.Same( breads, checkedNode );
			Assert.Equal( CheckState.Checked, breads.CheckedState );
		}

		[Fact]
		public void CollapsingTheParentOfTheActiveNodeRaisesAfterCollapse()
		{
			UltraTreeNode soups = this.tree.GetNodeByKey( "Soups" );
			soups.Expanded = true;
			// The active node lies inside Soups, so collapsing Soups hides it.
			this.tree.ActiveNode = this.tree.GetNodeByKey( "SoupsHot" );
			UltraTreeNode collapsed = null;
			this.tree.AfterCollapse += delegate( object sender, NodeEventArgs e ) { collapsed = e.TreeNode; };

			Rectangle bounds = soups.Bounds;
			// Half the indent in from the left of the bounds of Soups is taken to be its expansion
			// indicator, so the click collapses the node instead of selecting it.
			this.tree.Click( new Point( bounds.Left + this.tree.Indent / 2, bounds.Top + bounds.Height / 2 ) );

			Assert.Same( soups, collapsed );
			Assert.False( soups.Expanded );
		}

		[Fact]
		public void RootLinesStayBesideTheirRootsWhenScrolledSideways()
		{
			this.tree.ShowLines = true;
			this.tree.ShowRootLines = true;
			// A 120-character root is wider than the 300-pixel form, giving room to scroll
			// sideways.
			this.tree.Nodes.Add( "Wide", new string( 'W', 120 ) );
			this.tree.Refresh();
			this.tree.Refresh();   // the bar is decided from the layout in place
			// Scrolled 40 pixels; the root's bounds move left by the same amount, as the first
			// assertion checks.
			this.tree.ScrollbarControl.HScrollPosition = 40;
			this.tree.Refresh();

			var lines = new List<Rectangle>();
			var elements = new List<Infragistics.Win.UIElement> { this.tree.UIElement };
			// Breadth-first walk of the element tree. The list grows while the loop runs, so every
			// descendant is visited, and the rectangles of connector elements are collected.
			for ( int i = 0; i < elements.Count; i++ )
			{
				elements.AddRange( elements[i].ChildElements.Cast<Infragistics.Win.UIElement>() );
				if ( elements[i] is NodeConnectorUIElement )
					lines.Add( elements[i].Rect );
			}
			Rectangle root = this.tree.Nodes[0].Bounds;
			Assert.Equal( 40, this.tree.UIElement.RectInsideBorders.Left - root.Left );
			// A connector at the root's scrolled left edge, above its bottom, shows that the root
			// lines moved with the scroll.
			Assert.Contains( lines, r => r.Left == root.Left && r.Top < root.Bottom );
		}

		[Fact]
		public void GetNodeFromPointReturnsTheNodeDrawnThere()
		{
			UltraTreeNode desserts = this.tree.GetNodeByKey( "Desserts" );
			UltraTreeNode last = this.tree.GetNodeByKey( "Soups" );

			Assert.Same( desserts, this.tree.GetNodeFromPoint( TextPoint( desserts ) ) );
			// With the groups sorted and Soups collapsed, Soups is the last shown node, so 20
			// pixels below it is empty space with no node.
			Assert.Null( this.tree.GetNodeFromPoint( new Point( 100, last.Bounds.Bottom + 20 ) ) );
		}
	}
}
