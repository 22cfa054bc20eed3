/*
 * Design-time behavior for the unpinned tab strip: only tab items respond to the mouse, and no
 * control can be parented to the strip.
 */
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Designer for the <see cref="UnpinnedTabArea"/> control.
	/// </summary>
	public class UnpinnedTabAreaControlDesigner : DockableControlDesignerBase
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="UnpinnedTabAreaControlDesigner"/> class.
		/// </summary>
		public UnpinnedTabAreaControlDesigner()
		{
		}

		/// <summary>
		/// Returns true if the element lies within a tab item.
		/// </summary>
		/// <param name="element">The element at the point.</param>
		/// <param name="pt">The point being tested.</param>
		protected override bool IsPointActive( UIElement element, Point pt )
		{
			// A point counts as active when the element under it is a TabItemUIElement or lies
			// inside one. Every other point in the strip is inactive.
			return null != element.GetAncestor( typeof( TabItemUIElement ) );
		}

		/// <summary>
		/// Returns false since no controls may be parented to the unpinned tab area.
		/// </summary>
		/// <param name="control">The control to parent.</param>
		public override bool CanParent( Control control )
		{
			// Returns false for every control, so the designer never parents a control to the
			// strip.
			return false;
		}
	}
}
