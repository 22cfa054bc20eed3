/*
 * Holds the inputs and results of a drop calculation for one dragged pane. These are the pane, its
 * manager, the pointer offsets, the current DropTarget, a display rectangle and a tab location.
 * The constructor reads the manager from the pane it is given. IsValidDropLocation only reports
 * the current target's isValid flag.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock 
{
	#region DropLocationCalculator
	internal class DropLocationCalculator
	{
		#region Private Variables

		private DockablePaneBase					dragPane = null;

		private	decimal								offsetX = 0;
		private	decimal								offsetY = 0;

		private UltraDockManager					manager = null;
		
		/// <summary>
		/// A struct, so it is held by value; its isValid starts false, so a new calculator reports
		/// no valid drop.
		/// </summary>
		private DropTarget dragOp = new DropTarget();
		private Rectangle displayRect = Rectangle.Empty;

		private Location							tabLocation = Location.Default;
		private bool								bTabLocationChanged = false;

		/// <summary>
		/// Static, so this one flag is shared by every calculator instance.
		/// </summary>
		private static bool							bAlreadyVerified = false;
		#endregion Private Variables

		#region Public Properties

		internal bool IsValidDropLocation
		{
			get { return this.dragOp.isValid; }
		}

		#endregion Public Properties
		
		#region Non-Public Properties
		
		internal DockablePaneBase DragPane
		{
			get{return this.dragPane;}
		}

		private bool IsControlKeyDown
		{
			get
			{
				// Reads the live keyboard state on each get, not a value captured when the drag
				// began.
				return (0 != (Control.ModifierKeys & Keys.Control));
			}
		}
		
		private UltraDockManager DockManager
		{
			get
			{
				return this.manager;
			}
		}
		
		private int CurrentDockAreaIndex
		{
			get
			{
				// The index of the dragged pane's dock area in the manager's DockAreas, or 0 when
				// there is no manager or no drag pane.
				return (null == this.DockManager || null == this.DragPane) ? 0 : this.DockManager.DockAreas.IndexOf (this.DragPane.DockAreaPane);
			}
		}

		private bool IsFloating
		{
			get
			{
				return this.DragPane.DockedState == DockedState.Floating;
			}
		}

		internal Rectangle DisplayRect
		{
			get
			{
				return this.displayRect;
			}
		}

		internal Location TabLocation
		{
			get
			{
				return this.tabLocation;
			}
		}

		#endregion Non-Public Properties

		#region Constructor
		internal DropLocationCalculator(DockablePaneBase dragPane, decimal offsetX, decimal offsetY)
		{
			this.dragPane = dragPane;
			this.manager = dragPane.Manager;
			this.offsetX = offsetX;
			this.offsetY = offsetY;
		}
		#endregion Constructor
	}
	#endregion // DropLocationCalculator
}
