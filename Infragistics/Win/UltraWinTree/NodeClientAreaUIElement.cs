/*
 * Lays out the tree's client area on each positioning pass. Node rows are stacked top to bottom in
 * depth-first order, starting above the area by the vertical scroll offset and shifted left by the
 * horizontal scroll position. Each visible node's bounds are updated, the node is recorded in the
 * tree's visibleNodes list, and rows near the view get a reused or new TreeNodeUIElement. Vertical
 * connector segments are then added for root siblings and, recursively, for the children of
 * expanded nodes. If the number of visible nodes changed, the scroll bar is marked dirty. Each
 * sibling set that has option-button nodes is made to have one of them checked.
 */
using System;
using System.Drawing;

using Infragistics.Win;

namespace Infragistics.Win.UltraWinTree
{
    #region NodeClientAreaUIElement

    /// <summary>
    /// UIElement used for the client area holding the tree nodes
    /// </summary>
    public class NodeClientAreaUIElement : UIElement
    {
        #region Constructor

        /// <summary>
        /// NodeClientAreaUIElement constructor
        /// </summary>
        /// <param name="parent"></param>
        public NodeClientAreaUIElement(UIElement parent)
            : base(parent)
        {
        }

        #endregion Constructor

        #region Base Overrides

        /// <summary>
        /// Position the child element
        /// </summary>
        protected override void PositionChildElements()
        {
            // The previous children are kept so that node and connector elements can be pulled out
            // and reused. Elements not reused are dropped with the old collection.
            UIElementsCollection oldElements = this.ChildElements;
            this.childElementsCollection = null;

            // retrieve client area coords
            Rectangle area = this.RectInsideBorders;

            UltraTree tree = ((UltraTreeUIElement)this.Parent).TreeControl;

            int verticalScrollOriginOffset = tree.VScrollOriginOffSet;

            // Rows start above the area by the scroll offset. For example, with an area top of 2
            // and an offset of 40, the first root row begins at -38.
            int top = area.Top - verticalScrollOriginOffset;
            int horzaontalOffset = tree.GetScrollPosition(ScrollBarType.horizontal);

            int left = area.Left - horzaontalOffset;

            TreeNodeUIElement treeNodeUIElement;

            // The count before rebuilding is kept so it can be compared after layout.
            int nodesViewableCount = tree.visibleNodes.Count;

            // visibleNodes is rebuilt in display order: each visible node comes before its
            // expanded descendants.
            tree.visibleNodes.Clear();

            for (int i = 0; i < tree.Nodes.Count; i++)
            {
                if (tree.Nodes[i].Visible)
                {
                    tree.Nodes[i].UpdateBounds(left, top);

                    tree.visibleNodes.Add(tree.Nodes[i]);

                    // Only rows whose top is at least 0 and below the control's height get an
                    // element. Other rows still advance top and are still recorded in
                    // visibleNodes.
                    if (top >= 0 && top < tree.Height)
                    {
                        treeNodeUIElement = (TreeNodeUIElement)UIElement.ExtractExistingElement(oldElements, typeof(TreeNodeUIElement), true);

                        if (treeNodeUIElement == null)
                            treeNodeUIElement = new TreeNodeUIElement(this);

                        treeNodeUIElement.SetTreeNode(tree.Nodes[i]);
                        // Child elements are marked dirty so the node's contents are laid out
                        // again for its new node and position.
                        treeNodeUIElement.DirtyChildElements(false);

                        Rectangle tempRect = treeNodeUIElement.Node.Bounds;

                        // In full row mode the row starts at the area's left edge, or further left
                        // if the node starts further left, and runs to the area width minus that
                        // left edge. For example, with an area left of 2, a width of 200 and a
                        // node left of 40, the row becomes x 2 and width 198.
                        if (tree.FullRowSelect)
                        {
                            int newLeft = Math.Min(area.Left, tempRect.Left);
                            int newWidth = area.Width - newLeft;
                            tempRect = new Rectangle(newLeft, tempRect.Top, newWidth, tempRect.Height);
                        }
                        treeNodeUIElement.Rect = tempRect;
                        this.ChildElements.Add(treeNodeUIElement);
                    }
                    // top moves past this row before its children are placed, so the children
                    // appear directly beneath it.
                    top += tree.Nodes[i].Bounds.Height;

                    this.PositionChildNodes(oldElements, tree.Nodes[i], left, ref top);
                }
            }

            // Root connector lines are drawn only when there is more than one root and both line
            // options are on.
            if (tree.Nodes.Count > 1 && tree.ShowRootLines && tree.ShowLines)
            {
                int viewableIndexStart = -1;
                int index;

                // Finds the first root whose top is inside the area. If none is,
                // viewableIndexStart stays -1 and the scan starts from root 0.
                for (index = 0; index < tree.Nodes.Count; index++)
                {
                    if (tree.Nodes[index].Bounds.Top >= this.RectInsideBorders.Top)
                    {
                        viewableIndexStart = index;
                        break;
                    }
                }

                int numNodes = tree.Nodes.Count;

                int i = 0;

                if (viewableIndexStart >= 0)
                {
                    i = viewableIndexStart;
                }

                UltraTreeNode parentNode;
                UltraTreeNode adjNode;
                int last;

                Rectangle nodeRect = Rectangle.Empty;

                int topLine;
                int bottomLine;

                // Each pass draws one vertical segment from root i down to the next root that is
                // in view.
                do
                {
                    parentNode = tree.Nodes[i];

                    // Skips hidden roots. It stops at the last index, so it cannot run past the
                    // list.
                    while (!parentNode.Visible && i < numNodes - 1)
                        parentNode = tree.Nodes[(++i)];

                    {
                        // The segment's lower end is the next sibling, clamped to the last index.
                        // For example, with 3 roots and i at 2, last becomes 3 and is clamped to
                        // 2, so the segment starts and ends on the same node.
                        last = i + 1;

                        if (last == numNodes)
                            last = numNodes - 1;

                        adjNode = tree.Nodes[last];

                        while (!adjNode.IsInView && last < numNodes - 1)
                            adjNode = tree.Nodes[(++last)];

                        // With an indicator, the line starts below the glyph. For example, a top
                        // of 100, an item height of 20 and an indicator size of 8 give 100 + 10 +
                        // 4 = 114. A first root without an indicator starts at its row middle.
                        topLine = parentNode.Bounds.Top;

                        if (parentNode.HasExpansionIndicator)
                        {
                            topLine += parentNode.ItemHeightResolved / 2;
                            topLine += UltraTreeNode.ExpansionIndicatorSize / 2;
                        }
                        else if (parentNode.Index == 0)
                            topLine += parentNode.ItemHeightResolved / 2;

                        // The line ends at the middle of the lower row, or at the top edge of that
                        // row's indicator if it has one.
                        bottomLine = adjNode.Bounds.Bottom;
                        bottomLine -= adjNode.ItemHeightResolved / 2;

                        if (adjNode.HasExpansionIndicator)
                            bottomLine -= UltraTreeNode.ExpansionIndicatorSize / 2;

                        nodeRect = parentNode.Bounds;
                        nodeRect.Width = tree.Indent;
                        nodeRect.Y = topLine;
                        // The height is the gap between the two ends. The node's bounds already
                        // hold the horizontal scroll position.
                        nodeRect.Height = bottomLine - topLine;

                        NodeConnectorUIElement e = (NodeConnectorUIElement)UIElement.ExtractExistingElement(oldElements, typeof(NodeConnectorUIElement), true);

                        if (e == null)
                            e = new NodeConnectorUIElement(this);

                        e.Rect = nodeRect;

                        this.ChildElements.Add(e);
                        i++;
                    }

                } while (tree.Nodes[last].IsInView && i < numNodes);

                // When the first root in view follows an expanded root with children, a segment is
                // added from the area's top down to the middle of that root's row, so the line
                // coming from above stays continuous.
                if (viewableIndexStart > 0 && tree.Nodes[viewableIndexStart - 1].Nodes.Count > 0 && tree.Nodes[viewableIndexStart - 1].Expanded)
                {
                    UltraTreeNode node = tree.Nodes[viewableIndexStart];

                    // This value is a height measured from the area's top. For example, with an
                    // area top of 2 and node bounds at top 50 and height 20, it is 70 - 10 - 2 =
                    // 58.
                    bottomLine = node.Bounds.Bottom - node.Bounds.Height / 2 - this.RectInsideBorders.Top;

                    if (node.HasExpansionIndicator)
                        bottomLine -= UltraTreeNode.ExpansionIndicatorSize / 2;

                    nodeRect = new Rectangle(node.Bounds.Left, this.RectInsideBorders.Top, tree.Indent, bottomLine);

                    NodeConnectorUIElement e = (NodeConnectorUIElement)UIElement.ExtractExistingElement(oldElements, typeof(NodeConnectorUIElement), true);

                    if (e == null)
                        e = new NodeConnectorUIElement(this);

                    e.Rect = nodeRect;

                    this.ChildElements.Add(e);
                }
            }

            // Child connectors are added for every expanded root. Hidden roots are filtered out
            // inside the recursive call.
            for (int i = 0; i < tree.Nodes.Count; i++)
            {
                if (tree.ShowLines && tree.Nodes[i].Expanded)
                    this.PositionChildNodeConnectors(oldElements, tree.Nodes[i]);
            }

            // A change in the number of visible nodes changes the scroll range, so the scroll bar
            // is marked dirty.
            if (nodesViewableCount != tree.visibleNodes.Count )
            {
                tree.ScrollbarControl.Dirty(true);
            }

            // Runs after layout, over the roots and every expanded subtree.
            EnsureOptionButtonChecked(tree.Nodes);
        }

        /// <summary>
        /// Position the treeNodes
        /// </summary>
        /// <param name="oldElements"></param>
        /// <param name="parentNode"></param>
        /// <param name="left"></param>
        /// <param name="top"></param>
        protected void PositionChildNodes(UIElementsCollection oldElements, UltraTreeNode parentNode, int left, ref int top)
        {
            // Children are placed only when the parent has children and is expanded. top is passed
            // by reference, so the caller continues below the last placed descendant.
            if (parentNode.Nodes.Count > 0 && parentNode.Expanded)
            {
                UltraTree tree = ((UltraTreeUIElement)this.Parent).TreeControl;

                Rectangle area = this.RectInsideBorders;

                // Children move right by one Indent. Children of root nodes are not indented when
                // ShouldIndentRootLevel is false.
                if (!parentNode.IsRootLevelNode || tree.ShouldIndentRootLevel)
                    left += tree.Indent;

                TreeNodeUIElement nodeUIElement;

                for (int i = 0; i < parentNode.Nodes.Count; i++)
                {
                    if (parentNode.Nodes[i].Visible)
                    {
                        parentNode.Nodes[i].UpdateBounds(left, top);
                        tree.visibleNodes.Add(parentNode.Nodes[i]);

                        // Uses the same visibility window as the root rows.
                        if (top >= 0 && top < tree.Height)
                        {
                            nodeUIElement = (TreeNodeUIElement)UIElement.ExtractExistingElement(oldElements, typeof(TreeNodeUIElement), true);

                            if (nodeUIElement == null)
                                nodeUIElement = new TreeNodeUIElement(this);

                            nodeUIElement.SetTreeNode(parentNode.Nodes[i]);
                            nodeUIElement.DirtyChildElements(false);

                            Rectangle tempRect = nodeUIElement.Node.Bounds;
                            // Stretches the row the same way as for root rows, but this check uses
                            // IsInFullRowSelectMode.
                            if (tree.IsInFullRowSelectMode)
                            {
                                int newLeft = Math.Min(area.Left, tempRect.Left);
                                int newWidth = area.Width - newLeft;
                                tempRect = new Rectangle(newLeft, tempRect.Top, newWidth, tempRect.Height);
                            }

                            nodeUIElement.Rect = tempRect;

                            this.ChildElements.Add(nodeUIElement);
                        }

                        top += parentNode.Nodes[i].Bounds.Height;

                        // Depth-first recursion places a child's own expanded descendants before
                        // its next sibling.
                        this.PositionChildNodes(oldElements, parentNode.Nodes[i], left, ref top);
                    }
                }
            }
        }

        /// <summary>
        /// Position the treeNodeConnectors
        /// </summary>
        /// <param name="oldElements"></param>
        /// <param name="parentNode"></param>
        protected void PositionChildNodeConnectors(UIElementsCollection oldElements, UltraTreeNode parentNode)
        {
            // For a hidden node, no connectors are added for it or for any of its descendants.
            if (!parentNode.Visible)
                return;

            if (parentNode.Nodes.Count > 0 && parentNode.Expanded)
            {
                // Unlike the root pass, this starts at 0 when no child has its top inside the
                // area.
                int viewableIndexStart = 0;
                int index;

                for (index = 0; index < parentNode.Nodes.Count; index++)
                {
                    if (parentNode.Nodes[index].Bounds.Top >= this.RectInsideBorders.Top)
                    {
                        viewableIndexStart = index;
                        break;
                    }
                }

                UltraTree tree = ((UltraTreeUIElement)this.Parent).TreeControl;

                int numNodes = parentNode.Nodes.Count;

                int i = viewableIndexStart;
                int last;
                // true only on the first pass, so the short stub above an indicator is added at
                // most once for each parent.
                bool root = true;

                Rectangle nodeRect = Rectangle.Empty;

                do
                {
                    UltraTreeNode treeNode = parentNode.Nodes[i];

                    while (!treeNode.Visible && i < numNodes - 1)
                        treeNode = parentNode.Nodes[(++i)];

                    last = i + 1;
                    if (last == numNodes)
                        last = numNodes - 1;

                    UltraTreeNode adjNode = parentNode.Nodes[last];
                    while (!adjNode.IsInView && last < numNodes - 1)
                        adjNode = parentNode.Nodes[(++last)];

                    // Starts one pixel below the child's row top.
                    int topLine = treeNode.Bounds.Top + 1;

                    if (treeNode.HasExpansionIndicator)
                    {
                        if (root)
                        {
                            nodeRect = treeNode.Bounds;
                            nodeRect.Width = tree.Indent;
                            nodeRect.Y = nodeRect.Y;
                            // The stub runs from the top of the child row to just above its
                            // indicator. For example, an item height of 20 and an indicator size
                            // of 8 give 10 - 4 - 1 = 5 pixels.
                            nodeRect.Height = treeNode.ItemHeightResolved / 2 - UltraTreeNode.ExpansionIndicatorSize / 2 - 1;
                            NodeConnectorUIElement e = (NodeConnectorUIElement)UIElement.ExtractExistingElement(oldElements, typeof(NodeConnectorUIElement), true);

                            if (e == null)
                                e = new NodeConnectorUIElement(this);

                            e.Rect = nodeRect;

                            this.ChildElements.Add(e);
                        }
                        topLine += treeNode.ItemHeightResolved / 2;
                        topLine += UltraTreeNode.ExpansionIndicatorSize / 2;
                    }

                    // Same lower end rule as for root lines: the middle of the lower sibling's
                    // row, or the top of its indicator.
                    int bottomLine = adjNode.Bounds.Bottom;
                    bottomLine -= adjNode.ItemHeightResolved / 2;

                    if (adjNode.HasExpansionIndicator)
                        bottomLine -= UltraTreeNode.ExpansionIndicatorSize / 2;

                    nodeRect = treeNode.Bounds;
                    nodeRect.Width = tree.Indent;
                    nodeRect.Y = topLine;
                    nodeRect.Height = bottomLine - topLine;

                    NodeConnectorUIElement elem = (NodeConnectorUIElement)UIElement.ExtractExistingElement(oldElements, typeof(NodeConnectorUIElement), true);

                    if (elem == null)
                        elem = new NodeConnectorUIElement(this);

                    elem.Rect = nodeRect;

                    this.ChildElements.Add(elem);
                    i++;
                    root = false;

                } while (parentNode.Nodes[last].IsInView && i < numNodes);

                // When the parent row itself is scrolled out of view and a later child is the
                // first in view, a segment is added from the area's top so the line stays
                // continuous.
                if (!parentNode.IsInView && viewableIndexStart > 0)
                {
                    UltraTreeNode node = parentNode.Nodes[viewableIndexStart];

                    int bottomLine = node.Bounds.Bottom - node.Bounds.Height / 2 - this.RectInsideBorders.Top;

                    if (node.HasExpansionIndicator)
                        bottomLine -= UltraTreeNode.ExpansionIndicatorSize / 2;

                    Rectangle newRect = new Rectangle(node.Bounds.Left, this.RectInsideBorders.Top, tree.Indent, bottomLine);

                    NodeConnectorUIElement e = (NodeConnectorUIElement)UIElement.ExtractExistingElement(oldElements, typeof(NodeConnectorUIElement), true);

                    if (e == null)
                        e = new NodeConnectorUIElement(this);

                    e.Rect = newRect;

                    this.ChildElements.Add(e);
                }
            }

            // Recurses into each expanded child. The Visible check at the start of the call skips
            // hidden ones.
            for (int i = 0; i < parentNode.Nodes.Count; i++)
            {
                if (parentNode.Nodes[i].Expanded)
                    this.PositionChildNodeConnectors(oldElements, parentNode.Nodes[i]);
            }
        }

        /// <summary>
        /// Recurses into expanded children first, then looks at this sibling set. If it has
        /// option-button nodes and none is checked, the first one is checked by index. For example,
        /// siblings [plain, option, option] with none checked set CheckedOptionButtonIndex to 1.
        /// </summary>
        internal void EnsureOptionButtonChecked(TreeNodesCollection nodes)
        {
            if (nodes.Count > 0)
            {
                bool check = false;
                bool hadOptionButtonChecked = false;

                for (int i = 0; i < nodes.Count; i++)
                {
                    if (nodes[i].Expanded)
                    {
                        this.EnsureOptionButtonChecked(nodes[i].Nodes);
                    }

                    if (nodes[i].IsStyleOptionButton)
                    {
                        // Records that at least one option-button node exists, whether or not it
                        // is checked.
                        hadOptionButtonChecked = true;

                        if (nodes[i].OptionButtonCheckState == System.Windows.Forms.CheckState.Checked)
                            check = true;
                    }
                }

                if (hadOptionButtonChecked && !check)
                {
                    for (int i = 0; i < nodes.Count; i++)
                    {
                        if (nodes[i].IsStyleOptionButton)
                        {
                            nodes.CheckedOptionButtonIndex = i;
                            // Only the first option-button node is selected, and the method then
                            // stops.
                            return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Not Used
        /// </summary>
        /// <param name="drawParams">UIElementDrawParams</param>
        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
            // not used
        }

        /// <summary>
        /// Not Used
        /// </summary>
        /// <param name="drawParams">UIElementDrawParams</param>
        protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
        {
            // not used
        }

        /// <summary>
        /// Not Used
        /// </summary>
        /// <param name="drawParams">UIElementDrawParams</param>
        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            // not used
        }

        /// <summary>
        /// Property: determines the style of border.
        /// </summary>
        /// <value>
        /// <p class="body">Returns <b>UIElementBorderStyle.None</b>, always.</p>
        /// </value>
        /// <remarks>
        /// <p class="body">
        /// <b>BorderStyle</b> property determines the style of border that's drawn around a <see cref="UIElement"/>. The border is drawn by <see cref="UIElement.DrawBorders"/>.  
        /// This property is read-only and will always return the <b>UIElementBorderStyle.None</b> value.
        /// </p>
        /// </remarks>
        public override UIElementBorderStyle BorderStyle
        {
            get
            {
                // Always returns None, so this element draws no border.
                return UIElementBorderStyle.None;
            }
        }

        /// <summary>
        /// Property: specifies which borders to draw around this UIElement.
        /// </summary>
        /// <value>
        /// <p class="body">Returns no sides, always</p>
        /// </value>
        /// <remarks>
        /// <p class="body">
        /// <b>BorderSides</b> property specifies which borders to draw around this UIElement.and is used by <see cref="UIElement.DrawBorders"/> method.  This property 
        /// is read-only and will always return a value with no sides set.
        /// </p>
        /// </remarks>
        public override System.Windows.Forms.Border3DSide BorderSides
        {
            get
            {
                // don't draw borders
                return 0;
            }
        }

        /// <summary>
        /// Boolean property that allows children to be clipped
        /// </summary>
        protected override bool ClipChildren
        {
            get
            {
                // Children are clipped to this element, so rows and connectors that extend past
                // the area are cut off at its edges.
                return true;
            }
        }

        #endregion Base Overrides
    }

    #endregion NodeClientAreaUIElement
}
