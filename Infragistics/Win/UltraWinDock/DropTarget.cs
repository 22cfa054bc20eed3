/*
 * Describes one candidate drop: whether it is valid, the change type, the target group and pane,
 * point, index, child style and docked location. The docked state is derived from the location.
 */
using System.Drawing;

namespace Infragistics.Win.UltraWinDock 
{
	#region DropTarget
	
	internal struct DropTarget
	{
		#region Fields

		private DockedLocation dockedLocation;

		public bool isValid;
		public DockChangeType changeType;
        public DockableGroupPane groupPane;
        public DockablePaneBase pane;

        public System.Drawing.Point point;
        public int index;
        
        public ChildPaneStyle childStyle;
		#endregion Fields

		#region Non-Public Properties
		public DockedState DockState
		{
			get
			{
				// Any location other than Floating counts as Docked.
				return this.dockedLocation != DockedLocation.Floating ?
					DockedState.Docked : DockedState.Floating;
			}
		}

		public DockedLocation DockLocation
		{
			get
			{
				return this.dockedLocation;
			}
			set
			{
				this.dockedLocation = value;
			}
		}
		#endregion
	}
	#endregion // DropTarget
}
