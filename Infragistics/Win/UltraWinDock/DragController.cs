/*
 * Holds the state of one pane drag. This covers the drag phase, the source and dragged panes, the
 * dragged pane's control, the drag window's style and colors, and key-based tracking. It also
 * holds the pointer position ratios, the drop calculator and the pane that was active before the
 * drag. The manager is taken from the source pane, so it is null until a source pane is set. The
 * drag window is created on first use and again whenever the old one is null or being disposed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Security.Permissions;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock 
{
	#region DragController Class
	
	internal partial class DragController
	{
		#region Constructor
		
		internal DragController()
		{			
		}
        #endregion //Constructor
        
 		#region Private Vars               
		/// <summary>
		/// Starts at None. IsDragging and IsDragPending compare this single field, so at most one
		/// of them is true at a time.
		/// </summary>
		private DragState           dragDropState = DragState.None;

		private DockablePaneBase	sourcePane = null;
		private DockablePaneBase	dragPane = null;
		private DockControlBase		dragPaneControl = null;

		/// <summary>
		/// Default drag visual is an outline with the system highlight color, at half opacity when
		/// a translucent window is used.
		/// </summary>
		private DragWindowStyle		windowStyle = DragWindowStyle.Outline;

		private Color				windowBorderColor = SystemColors.Highlight;
		private double				windowOpacity = 0.5;

		private Form				dragForm = null;

		private bool				bControlKeyDown = false;

		private bool				bKeyBasedTracking = false;

		private System.Drawing.Rectangle	keyBasedTrackingRect;
		private Location					keyBasedTrackingMode = Location.Default;

        private System.Drawing.Point        hotMousePos = System.Drawing.Point.Empty;
        private decimal                     hotMousePosWdithRatio = 0;
        /// <summary>
        /// Position ratios default to zero and are held as decimal, as are the calculator's
        /// offsets.
        /// </summary>
        private decimal                     hotMousePosHeightRatio = 0;

		private DropLocationCalculator		dropHandler = null;
				
		private DockableControlPane			activePaneBeforeDrag = null;

		#endregion //Private Vars

		#region Events

		internal event CancelEventHandler Dropping;

		internal event EventHandler Dropped;
		
		#endregion // Events

		#region Properties
				
		#region Public Properties

		internal bool IsDragging
		{
			get { return this.dragDropState == DragState.Dragging; }
		}

		internal bool IsDragPending
		{
			get { return this.dragDropState == DragState.DragPending; }
		}

		#region CanDragLayeredWindow

		private bool CanDragLayeredWindow
		{
			get
			{
				// Asserts the UnmanagedCode permission. It returns true when the assert succeeds
				// and false when it throws, for example when the calling code does not have that
				// permission.
				try
				{
					// Pass the minimal permission (full trust is not needed)
					//
					SecurityPermission permissions = new SecurityPermission (SecurityPermissionFlag.UnmanagedCode);
					permissions.Assert();
					return true;
				}
				catch
				{
					return false;
				}
			}
		}

		#endregion CanDragLayeredWindow

		#region SourcePane

		/// <summary>
		/// Returns the DockablePaneBase that the drag operation originated from.
		/// </summary>
		internal DockablePaneBase SourcePane
		{
			get { return this.sourcePane; }
		}

        #endregion //SourcePane
		
		#region DragPane

		/// <summary>
		/// Returns the DockablePaneBase whose image will be used as the image being dragged.
		/// </summary>
		internal DockablePaneBase DragPane
		{
			get { return this.dragPane;}
		}

		#endregion // DragPane

		#region DragForm

		private Form DragForm
		{
			get
			{
				// Builds the window when it is missing or being disposed. It is set borderless,
				// manually positioned and kept off the taskbar before the visual style is applied
				// and SetupDragForm runs.
				if ( null == this.dragForm || this.dragForm.Disposing )
				{
					this.dragForm = new DragWindow( );
					this.dragForm.StartPosition = FormStartPosition.Manual;
					this.dragForm.FormBorderStyle = FormBorderStyle.None;
					this.dragForm.ShowInTaskbar = false;

					this.ApplyVisualStyleToWindow( );

					((DragWindow)this.dragForm).SetupDragForm();
				}
				return this.dragForm;
			}
		} 

		#endregion

		#endregion Public Properties

		#region NonPublic Properties

		protected bool IsControlKeyDown
		{
			get { return bControlKeyDown; }
		}

		internal DockControlBase DragPaneControl
		{
			get { return this.dragPaneControl; }
		}

		private UltraDockManager Manager
		{
			get
			{
				// Derived from the source pane, so it is null before a drag has a source.
				if ( null != this.SourcePane )
					return this.SourcePane.Manager;

				return null;
			}
		}

		internal DockableControlPane PreviousActivePane
		{
			get{ return this.activePaneBeforeDrag; }
		}

		#endregion NonPublic Properties

		#endregion Properties
    }
	#endregion // DragController Class
}
