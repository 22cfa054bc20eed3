/*
 * Vertical scroll bar info for the tree. Instead of handling scrolling itself, it hands every
 * scroll event to the tree's ScrollbarControl, which lets the tree decide the resulting position.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// ScrollBarInfo of the tree's vertical scroll bar.
	/// </summary>
	internal class TreeScrollBarInfo : Infragistics.Win.UltraWinScrollBar.ScrollBarInfo 
	{
		#region Constructor

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="owningControl"><see cref="Control"/> that owns the ScrollBarInfo instance</param>
		/// <param name="orientation"><see cref="Orientation"/> of the scroll bar</param>
		/// <param name="appearances">Collection of <see cref="AppearanceBase">AppearanceBase</see> instances assigned to a <see cref="Control"/> that owns the ScrollBarInfo instance.</param>
		public TreeScrollBarInfo(Control owningControl, Orientation orientation, AppearancesCollection appearances) : 
			base(owningControl, orientation, appearances)
		{
		}

		#endregion // Constructor
		#region OnScroll

		/// <summary>
		/// Forwards the scroll to the scrollbar control of the owning tree.
		/// </summary>
		/// <param name="e">A <see cref="ScrollEventArgs"/> that contains the event data.</param>
		protected override void OnScroll( ScrollEventArgs e)
		{
			// Any exception thrown while the tree handles the scroll is caught and dropped here,
			// so it does not propagate out of the scroll bar's event processing.
			try 
			{
				// The owning control is cast to UltraTree to reach its ScrollbarControl. Nothing
				// is forwarded while no owner is set.
				if ( this.OwningControl != null )
					((UltraTree)this.OwningControl).ScrollbarControl.OnVerticalScroll( e );
			}
			catch ( Exception )
			{
			}
		}

		#endregion OnScroll
	}
}
