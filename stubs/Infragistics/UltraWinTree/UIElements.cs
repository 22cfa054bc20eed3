// Stands in for the tree's own elements: the control's root element (scroll bars and node area),
// the element of one node row, its text, and the vertical connector lines.
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinTree
{
	// Root element: the border, the node client area and the scroll bars.
	public class UltraTreeUIElement : ControlUIElementBase
	{
		private UltraTree tree;

		public UltraTreeUIElement( UltraTree tree ) : base( tree, tree )
		{
			this.tree = tree;
			this.PrimaryContext = tree;
		}

		public UltraTree TreeControl { get { return this.tree; } }

		public override UIElementBorderStyle BorderStyle
		{
			get { return this.tree.BorderStyle == UIElementBorderStyle.Default ? UIElementBorderStyle.Solid : this.tree.BorderStyle; }
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.tree.ResolveAppearance( ref appearance, ref requestedProps );
		}

		protected override void PositionChildElements()
		{
			UltraTree tree = this.tree;
			ScrollbarControl scrollbars = tree.ScrollbarControl;

			// A top node hidden under a collapsed ancestor gives way to that ancestor; with no
			// vertical scroll bar the first node is on top.
			UltraTreeNode top = tree.InternalTopNode;
			for ( UltraTreeNode node = top != null ? top.Parent : null; node != null; node = node.Parent )
			{
				if ( !node.Expanded )
					tree.InternalTopNode = node;
			}

			// Visibility is decided from the layout still in place, before it is rebuilt.
			ScrollBarInfo vertical = scrollbars.VerticalScroll;
			ScrollBarInfo horizontal = scrollbars.HorizontalScroll;
			tree.SetScrollBarVisible( ScrollBarType.vertical, tree.IsVerticalScrollShown );
			tree.SetScrollBarVisible( ScrollBarType.horizontal, tree.IsHorizontalScrollShown );
			if ( !scrollbars.VScrollVisible )
				tree.InternalTopNode = null;

			UIElementsCollection oldElements = this.childElementsCollection;
			this.childElementsCollection = null;

			NodeClientAreaUIElement clientArea = (NodeClientAreaUIElement)ExtractExistingElement( oldElements, typeof( NodeClientAreaUIElement ), true );
			if ( clientArea == null )
				clientArea = new NodeClientAreaUIElement( this );
			clientArea.Rect = tree.ViewableArea;
			clientArea.DirtyChildElements( false );
			this.ChildElements.Add( clientArea );

			// The nodes are positioned with the area, so their bounds are current after a verify.
			clientArea.VerifyChildElements();

			if ( scrollbars.VScrollVisible )
			{
				ScrollBarUIElement bar = (ScrollBarUIElement)ExtractExistingElement( oldElements, typeof( ScrollBarUIElement ), true );
				if ( bar == null )
					bar = new ScrollBarUIElement( this, vertical );
				bar.Rect = scrollbars.VScrollRect;
				this.ChildElements.Add( bar );

				// The thumb follows the top node, however the top node was set.
				scrollbars.VScrollPosition = Math.Max( 0, tree.visibleNodes.IndexOf( tree.InternalTopNode ) );
			}

			if ( scrollbars.HScrollVisible )
			{
				HorizontalScrollbarUIElement bar = (HorizontalScrollbarUIElement)ExtractExistingElement( oldElements, typeof( HorizontalScrollbarUIElement ), true );
				if ( bar == null )
				{
					bar = new HorizontalScrollbarUIElement( this, horizontal );
					bar.AttachTree( tree );
				}
				bar.Rect = scrollbars.HScrollRect;
				this.ChildElements.Add( bar );
			}

			if ( scrollbars.ShowIntersectionElement )
			{
				ScrollbarIntersectionUIElement corner = (ScrollbarIntersectionUIElement)ExtractExistingElement( oldElements, typeof( ScrollbarIntersectionUIElement ), true );
				if ( corner == null )
					corner = new ScrollbarIntersectionUIElement( this );
				corner.Rect = scrollbars.IntersectionElementRect;
				this.ChildElements.Add( corner );
			}
		}

		private long stateAtKey;

		// The mappings are fetched once per key; the state is taken then, so the actions a key
		// performs all match the state it was pressed in.
		protected override KeyActionMappingsBase KeyActionMappings
		{
			get
			{
				this.stateAtKey = this.tree.GetCurrentStateValue();
				return this.tree.GetKeyActionMappings();
			}
		}

		protected override long CurrentState { get { return this.stateAtKey; } }

		protected override bool PerformKeyAction( Enum actionCode, bool shiftKeyDown, bool ctlKeyDown )
		{
			return this.tree.PerformActionFromEnum( actionCode, shiftKeyDown, ctlKeyDown );
		}
	}

	// One node row: the area before the node (indicator and connector), the check box and the text.
	public class TreeNodeUIElement : UIElement
	{
		public TreeNodeUIElement( NodeClientAreaUIElement parent ) : base( parent )
		{
		}

		public UltraTreeNode Node { get { return (UltraTreeNode)this.PrimaryContext; } }

		internal void SetTreeNode( UltraTreeNode node )
		{
			this.PrimaryContext = node;
		}

		private UltraTree Tree { get { return this.Node.Control; } }

		public override ISelectableItem SelectableItem
		{
			get { return this.Tree.IsInFullRowSelectMode ? this.Node : null; }
		}

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.None; } }

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.Tree.IsInFullRowSelectMode )
				this.Node.ResolveAppearance( ref appearance, ref requestedProps );
		}

		// The tree's draw filter may draw over the finished row.
		protected override void OnAfterDraw( ref UIElementDrawParams drawParams )
		{
			IUIElementDrawFilter filter = this.Tree.DrawFilter;
			if ( filter != null && ( filter.GetPhasesToFilter( ref drawParams ) & DrawPhase.AfterDrawElement ) != 0 )
				filter.DrawElement( DrawPhase.AfterDrawElement, ref drawParams );
		}

		// Left to right as the node was measured: pre-node area (one indent), check box, image, text.
		protected override void PositionChildElements()
		{
			UltraTreeNode node = this.Node;
			UltraTree tree = node.Control;
			UIElementsCollection oldElements = this.childElementsCollection;
			this.childElementsCollection = null;

			Rectangle bounds = node.Bounds;
			int x = bounds.Left;

			if ( !node.IsRootLevelNode || tree.ShouldIndentRootLevel )
			{
				PreNodeAreaUIElement preNode = (PreNodeAreaUIElement)ExtractExistingElement( oldElements, typeof( PreNodeAreaUIElement ), true );
				if ( preNode == null )
					preNode = new PreNodeAreaUIElement( this );
				preNode.Rect = new Rectangle( x, bounds.Top, tree.Indent, bounds.Height );
				preNode.DirtyChildElements( false );
				this.ChildElements.Add( preNode );
				x += tree.Indent;
			}

			if ( node.IsStyleCheckBox || node.ReserveCheckBoxSpaceResolved || node.IsStyleOptionButton )
			{
				if ( node.IsStyleCheckBox )
				{
					NodeCheckBoxUIElement checkBox = (NodeCheckBoxUIElement)ExtractExistingElement( oldElements, typeof( NodeCheckBoxUIElement ), true );
					if ( checkBox == null )
						checkBox = new NodeCheckBoxUIElement( this );
					checkBox.CheckState = node.CheckedState;
					checkBox.Rect = new Rectangle( x, bounds.Top + ( bounds.Height - UltraTreeNode.CheckBoxSize ) / 2, UltraTreeNode.CheckBoxSize, UltraTreeNode.CheckBoxSize );
					this.ChildElements.Add( checkBox );
				}
				x += UltraTreeNode.CheckBoxSize + 3;
			}

			int textLeft = x + node.ImageSize.Width + 3;
			if ( node.ShouldSerializeLeftImages() )
				textLeft += ( tree.LeftImagesSize.Width + tree.ImagePadding ) * node.LeftImages.Count;

			NodeTextUIElement text = (NodeTextUIElement)ExtractExistingElement( oldElements, typeof( NodeTextUIElement ), true );
			if ( text == null )
				text = new NodeTextUIElement( this );
			text.ImageLeft = x;
			text.Rect = new Rectangle( textLeft, bounds.Top, Math.Max( node.TextWidth, 4 ), bounds.Height );
			node.TextRectangle = text.Rect;
			this.ChildElements.Add( text );
		}
	}

	// The node's image and text; a click here activates and selects the node.
	internal class NodeTextUIElement : UIElement
	{
		internal int ImageLeft;

		internal NodeTextUIElement( TreeNodeUIElement parent ) : base( parent )
		{
		}

		private UltraTreeNode Node { get { return ( (TreeNodeUIElement)this.Parent ).Node; } }

		public override ISelectableItem SelectableItem { get { return this.Node; } }

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.None; } }

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.Node.ResolveAppearance( ref appearance, ref requestedProps );
		}

		protected override bool DrawsFocusRect
		{
			get { return this.Node.IsActive && this.Node.Control.Focused; }
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			UltraTreeNode node = this.Node;
			UltraTree tree = node.Control;

			Image image = node.Image;
			if ( image != null )
			{
				Size size = node.ImageSize;
				drawParams.Graphics.DrawImage( image, new Rectangle( this.ImageLeft, this.rectValue.Top + ( this.rectValue.Height - size.Height ) / 2, size.Width, size.Height ) );
			}

			Font font = tree.Font;
			Font created = drawParams.AppearanceData.HasFontData ? drawParams.AppearanceData.CreateFont( font ) : null;
			Color color = node.EnabledResolved ? drawParams.AppearanceData.ForeColor : SystemColors.GrayText;
			using ( Brush brush = new SolidBrush( color ) )
			using ( StringFormat format = new StringFormat( StringFormatFlags.NoWrap ) )
			{
				format.Alignment = StringAlignment.Center;
				format.LineAlignment = StringAlignment.Center;
				drawParams.Graphics.DrawString( node.Text, created != null ? created : font, brush, this.rectValue, format );
			}
			if ( created != null )
				created.Dispose();
		}

		// A second click on the active node opens the label editor once the mouse is released.
		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			UltraTreeNode node = this.Node;
			if ( e.Button == MouseButtons.Left && e.Clicks == 1 && node.IsActive && !node.IsEditing && node.LabelEditResolved )
				node.OKToStartTimer = true;
			return false;
		}

		protected override void OnDoubleClick( bool adjustableArea )
		{
			UltraTreeNode node = this.Node;
			node.StopEditTimer();
			if ( node.NodeDoubleClickActionResolved == NodeDoubleClickAction.ToggleExpansion && node.HasExpansionIndicator && node.EnabledResolved )
				node.Toggle();
		}
	}

	// A vertical connector line drawn down the middle of its rectangle.
	public class NodeConnectorUIElement : UIElement
	{
		public NodeConnectorUIElement( NodeClientAreaUIElement parent ) : base( parent )
		{
		}

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.None; } }

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			appearance.BorderColor = ( (UltraTreeUIElement)this.Parent.Parent ).TreeControl.NodeConnectorColor;
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			UltraTree tree = ( (UltraTreeUIElement)this.Parent.Parent ).TreeControl;
			if ( !tree.ShowLines || this.rectValue.Height <= 0 )
				return;

			Rectangle line = new Rectangle( this.rectValue.Left + this.rectValue.Width / 2, this.rectValue.Top, 1, this.rectValue.Height );
			drawParams.DrawBorders( tree.NodeConnectorBorderStyle, Border3DSide.Left, drawParams.AppearanceData.BorderColor, line, drawParams.InvalidRect );
		}
	}
}
