/*
 * Carries the options and results of a pane search over one dock manager. Four include flags
 * choose what the search covers; all start true, and callers clear them to narrow it. The matched
 * pane and element are exposed read-only. The match delegate wraps FindPaneProc and is created
 * only when first needed.
 */
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock 
{
	#region PaneSearch Class
	internal partial class PaneSearch
	{
		#region Private Members

		private DockablePaneBase pane = null;
		private UIElement element = null;
		/// <summary>
		/// Holds the auto-hide control; like the matched pane and element, it starts null.
		/// </summary>
		private System.Windows.Forms.Control	controlAutoHideControl = null;
		private DockablePaneBase matchedPane = null;

		private UltraDockManager manager = null;
		private UltraDockManager.PaneMatchHandler findPaneHandler = null;

		private bool includeFloatingPanes = true;
		private bool includeAutoHideControl = true;
		private bool includeControlPanes = true;
		private bool includeUnpinnedTabAreas = true;
		
		#endregion //Private Members

		#region Constructor

		internal PaneSearch( UltraDockManager manager )
		{
			this.manager = manager;
		}

		#endregion Constructor

		#region Non-Public Properties

		internal bool IncludeFloatingPanes
		{
			get { return this.includeFloatingPanes; }
			set { this.includeFloatingPanes = value; }
		}

		internal bool IncludeAutoHideControl
		{
			get { return this.includeAutoHideControl; }
			set { this.includeAutoHideControl = value; }
		}

		internal bool IncludeControlPanes
		{
			get { return this.includeControlPanes; }
			set { this.includeControlPanes = value; }
		}

		internal bool IncludeUnpinnedTabAreas
		{
			get { return this.includeUnpinnedTabAreas; }
			set { this.includeUnpinnedTabAreas = value; }
		}

		internal DockablePaneBase Pane
		{
			get{return this.pane;}
		}

		internal Infragistics.Win.UIElement Element
		{
			get{return this.element;}
		}
	
		private UltraDockManager.PaneMatchHandler FindPaneHandler
		{
			get 
			{
				// Creating the delegate once and caching it means every get returns the same
				// handler instance.
				if ( null == this.findPaneHandler )
					this.findPaneHandler = new UltraDockManager.PaneMatchHandler( this.FindPaneProc );

				return findPaneHandler;
			}	
		}
				
		#endregion Non-Public Properties
	}
	#endregion // PaneSearch Class
}
