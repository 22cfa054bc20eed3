/*
 * The horizontal scroll bar element for the tree. Until AttachTree is called, its UltraTree
 * property returns null.
 */
namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// The UIElement for the horizontal UltraWinTree scrollbar
	/// </summary>
	public class HorizontalScrollbarUIElement : Infragistics.Win.UltraWinScrollBar.ScrollBarUIElement
	{
		private UltraTree ultraTree = null;

		internal HorizontalScrollbarUIElement( Infragistics.Win.UIElement parent, Infragistics.Win.UltraWinScrollBar.ScrollBarInfo scrollInfo ) : base(parent, scrollInfo)
		{
		}

		internal void AttachTree( UltraTree tree )
		{
			// Setting PrimaryContext as well makes context lookups from this element and its
			// children resolve to the tree.
			this.ultraTree = tree;
			this.PrimaryContext = tree;
		}

		/// <summary>
		/// Returns the owning UltraTree
		/// </summary>
		public UltraTree UltraTree
		{
			get
			{
				return this.ultraTree;
			}
		}
	}
}
