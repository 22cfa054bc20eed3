// Stands in for the scroll host contract between the tree and its ScrollbarControl, and for the
// two ScrollbarControl members the fragments call but do not hold.
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;

namespace Infragistics.Win.UltraWinScrollBar
{
	public interface ScrollHostControl
	{
		int GetScrollMaxLimit( ScrollBarType type );
		int GetScrollSmallChange( ScrollBarType type );
		int GetScrollLargeChange( ScrollBarType type );
		void InvalidateScrollArea();
		void OnScroll( ScrollBarType type, ScrollEventArgs e, ref int newValue );
		Rectangle RectInsideBorders { get; }
	}
}

namespace Infragistics.Win.UltraWinTree
{
	public partial class ScrollbarControl
	{
		// Marks both bars for recalculation; when dirty, the owner lays its scroll area out again.
		internal void Dirty( bool dirty )
		{
			this.SetVerticalDirty( dirty );
			this.SetHorizontalDirty( dirty );

			if ( dirty )
				this.ownerTree.InvalidateScrollArea();
		}

		// Recalculates the range and changes of the bars that are shown.
		internal void _setmetrics()
		{
			if ( this.HScrollVisible )
				this.UpdateHorizontalScrollBar();
			if ( this.VScrollVisible )
				this.UpdateVerticalScrollBar();
		}
	}
}
