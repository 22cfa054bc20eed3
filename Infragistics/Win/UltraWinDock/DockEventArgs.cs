/*
 * Event data classes that the dock manager passes to handlers of its pane events. Each class
 * stores the constructor arguments in private fields and exposes them through read-only
 * properties, with no checks, so a null pane or array reaches the handler as given. The Cancelable
 * variants derive from CancelEventArgs, so a handler can set Cancel to tell the code that raised
 * the event not to go on. BeforeDockChangeEventArgs builds on CancelablePaneEventArgs and adds the
 * target location, change type, parent group and index of a pending move.
 */
using System;
using System.ComponentModel;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// EventArgs used by the DockablePaneBase.InitializePane event.
	/// </summary>
	public class PaneEventArgs : System.EventArgs 
	{
		/// <summary>
		/// Assigned only by the constructor, so the pane cannot change while handlers run.
		/// </summary>
		private DockablePaneBase pane = null;

		/// <summary>
		/// Constructs a <see cref="PaneEventArgs"/>.
		/// </summary>
		/// <param name="pane">The pane for the event</param>
		public PaneEventArgs(DockablePaneBase pane)
		{
			// Stored without a null check.
			this.pane = pane;		
		}
		
		/// <summary>
		/// Gets the pane associated with the event.
		/// </summary>
		public DockablePaneBase Pane
		{
			get 
			{
				return pane;
			}
		}
	}

	/// <summary>
	/// EventArgs used by the DockableControlPaneEvents event.
	/// </summary>
	public class ControlPaneEventArgs : System.EventArgs 
	{
		/// <summary>
		/// Typed as DockableControlPane rather than DockablePaneBase, so handlers get the control
		/// pane without a cast.
		/// </summary>
		private DockableControlPane pane = null;

		/// <summary>
		/// Constructs a <see cref="ControlPaneEventArgs"/>.
		/// </summary>
		/// <param name="pane">The pane for the event</param>
		public ControlPaneEventArgs(DockableControlPane pane)
		{
			this.pane = pane;		
		}
		
		/// <summary>
		/// Gets the pane associated with the event.
		/// </summary>
		public DockableControlPane Pane
		{
			get 
			{
				return pane;
			}
		}
	}

	/// <summary>
	/// EventArgs used by the PaneClosing event.
	/// </summary>
	public class CancelablePaneEventArgs : CancelEventArgs 
	{
		/// <summary>
		/// Assigned only by the constructor; BeforeDockChangeEventArgs reaches it through this
		/// constructor.
		/// </summary>
		private DockablePaneBase pane = null;

		/// <summary>
		/// Constructs a <see cref="CancelablePaneEventArgs"/>.
		/// </summary>
		/// <param name="pane">The pane for the event</param>
		public CancelablePaneEventArgs(DockablePaneBase pane)
		{
			// Cancel starts as false from CancelEventArgs, so the action goes ahead unless a
			// handler sets it.
			this.pane = pane;		
		}
		
		/// <summary>
		/// Gets the pane associated with the event.
		/// </summary>
		public DockablePaneBase Pane
		{
			get 
			{
				return pane;
			}
		}
	}

	/// <summary>
	/// EventArgs used by the UnpinnedTabClick, UnpinnedTabDoubleClick, FloatingWindowCaptionButtonClick and AutoHideTabClick events.
	/// </summary>
	public class PaneButtonEventArgs : System.EventArgs
	{
		/// <summary>
		/// Both fields are set only by the constructor and are read-only afterwards.
		/// </summary>
		private PaneButton button;
		private DockablePaneBase pane;

		/// <summary>
		/// Constructs a <see cref="PaneButtonEventArgs"/>.
		/// </summary>
		/// <param name="pane">The pane for the event</param>
		/// <param name="button">The button that was clicked.</param>
		public PaneButtonEventArgs(DockablePaneBase pane, PaneButton button)
		{
			// Pane and button are stored as given, with no check that the button belongs to the
			// pane.
			this.pane = pane;
			this.button = button;
		}

		/// <summary>
		/// Gets the button that was clicked.
		/// </summary>
		public PaneButton Button
		{
			get 
			{
				return this.button;
			}
		}

		/// <summary>
		/// Gets the pane associated with the event.
		/// </summary>
		public DockablePaneBase Pane
		{
			get 
			{
				return this.pane;
			}
		}
	}

	/// <summary>
	/// EventArgs used by the UnpinnedTabClicking, UnpinnedTabDoubleClicking, FloatingWindowCaptionButtonClicking and AutoHideTabClicking events of the UltraDockManager.
	/// </summary>
	public class CancelablePaneButtonEventArgs : CancelEventArgs
	{
		/// <summary>
		/// Same data as PaneButtonEventArgs, but on CancelEventArgs so a handler can stop the click
		/// before it is carried out.
		/// </summary>
		private PaneButton button;
		private DockablePaneBase pane;

		/// <summary>
		/// Constructs a <see cref="CancelablePaneButtonEventArgs"/>.
		/// </summary>
		/// <param name="pane">The pane for the event</param>
		/// <param name="button">The button that was clicked.</param>
		public CancelablePaneButtonEventArgs(DockablePaneBase pane, PaneButton button)
		{
			// Stored as given; Cancel starts as false.
			this.pane = pane;
			this.button = button;
		}

		/// <summary>
		/// Gets the button that was clicked.
		/// </summary>
		public PaneButton Button
		{
			get 
			{
				return this.button;
			}
		}

		/// <summary>
		/// Gets the pane associated with the event.
		/// </summary>
		public DockablePaneBase Pane
		{
			get 
			{
				return this.pane;
			}
		}
	}

	/// <summary>
	/// EventArgs used by the PanesAutoSized and PaneClosed events.
	/// </summary>
	public class PanesEventArgs : System.EventArgs 
	{
		/// <summary>
		/// Holds the array reference itself, so a later change to the caller's array shows through
		/// Panes.
		/// </summary>
		DockablePaneBase[] panes = null;
		
		/// <summary>
		/// Constructs a <see cref="PanesEventArgs"/>.
		/// </summary>
		/// <param name="panes">The panes for the event</param>
		public PanesEventArgs(DockablePaneBase[] panes)
		{
			// The array is not copied; null or empty arrays are stored as they are.
			this.panes = panes;
		}

		/// <summary>
		/// Gets the panes associated with the event.
		/// </summary>
		public DockablePaneBase[] Panes
		{
			get 
			{
				return panes;
			}
		}
	}		
		
	/// <summary>
	/// EventArgs used by the PanesAutoFitting event.
	/// </summary>
	public class CancelablePanesEventArgs : CancelEventArgs
	{
		/// <summary>
		/// Same array-reference rule as PanesEventArgs, with a Cancel flag added from
		/// CancelEventArgs.
		/// </summary>
		DockablePaneBase[] panes = null;
		
		/// <summary>
		/// Constructs a <see cref="CancelablePanesEventArgs"/>.
		/// </summary>
		/// <param name="panes">The panes for the event</param>
		public CancelablePanesEventArgs(DockablePaneBase[] panes)
		{
			// Stores the caller's array reference without copying or checking it.
			this.panes = panes;
		}

		/// <summary>
		/// Gets the panes associated with the event.
		/// </summary>
		public DockablePaneBase[] Panes
		{
			get 
			{
				return panes;
			}
		}
	}

	/// <summary>
	/// EventArgs used by the InitializePane event.
	/// </summary>
	public class InitializePaneEventArgs : EventArgs
	{
		/// <summary>
		/// Both values are fixed at construction; handlers can read them but not change them.
		/// </summary>
		private DockablePaneBase		pane;
		private bool				createdAutomatically;

		/// <summary>
		/// Constructs a <see cref="InitializePaneEventArgs"/>.
		/// </summary>
		/// <param name="pane">The pane around which control pane is docked/floated.</param>
		/// <param name="createdAutomatically">True if pane and its content have been created automatically.</param>
		public InitializePaneEventArgs(DockablePaneBase pane, bool createdAutomatically)
		{
			this.pane = pane;
			// Kept apart from the pane so handlers can tell panes the component built itself from
			// panes supplied by the caller.
			this.createdAutomatically	=	createdAutomatically;
		}

		/// <summary>
		/// Gets the pane.
		/// </summary>
		public DockablePaneBase Pane
		{
			get { return pane; }
		}

		/// <summary>
		/// Gets if the pane and its content have been created automatically.
		/// </summary>
		public bool CreatedAutomatically
		{
			get { return createdAutomatically; }

		}

	}

	/// <summary>
	/// EventArgs used by the BeforeDockChnage event.
	/// </summary>
	public class BeforeDockChangeEventArgs : CancelablePaneEventArgs
	{
		/// <summary>
		/// Describes where the pane would end up if the change is not cancelled; all four values
		/// are fixed at construction.
		/// </summary>
		DockedLocation	newLocation;
		DockChangeType	changeType;
		DockableGroupPane parent;
		/// <summary>
		/// Position in the parent's collection that the pane would take.
		/// </summary>
		int newIndex;
		
		/// <summary>
		/// Constructs a new <see cref="BeforeDockChangeEventArgs"/>.
		/// </summary>
		/// <param name="newLocation">The location in which the pane will be docked or floating</param>

		/// <param name="changeType">The type of change being made.</param>
		/// <param name="parent">The group pane of the <see cref="WindowDockingArea"/> that the pane will be moved to..</param>
		/// <param name="newIndex">The index in the collection of the parent that the pane will be moved to.</param>
		/// <param name="pane">The pane being moved.</param>
		public BeforeDockChangeEventArgs( DockedLocation newLocation, DockChangeType changeType, DockableGroupPane parent, int newIndex, DockablePaneBase pane ) : base( pane )
		{
			// The pane goes to the base class, which makes it available as Pane and adds the
			// Cancel flag.
			this.newLocation = newLocation;
			this.changeType = changeType;
			this.parent = parent;
			this.newIndex = newIndex;
		}

		/// <summary>
		/// The location in which the pane will be docked or floating.
		/// </summary>
		public DockedLocation NewDockedLocation
		{
			get { return this.newLocation;}
		}

		/// <summary>
		/// The type of change being made.
		/// </summary>
		public DockChangeType ChangeType
		{
			get { return this.changeType; }
		}

		/// <summary>
		/// The group pane of the <see cref="WindowDockingArea"/> that the pane will be moved to.
		/// </summary>
		public DockableGroupPane Parent
		{
			get { return this.parent; }
		}

		/// <summary>
		/// The index in the collection of the parent that the pane will be moved to.
		/// </summary>
		public int NewIndex
		{
			get { return this.newIndex; }
		}
	}

	/// <summary>
	/// EventArgs used by the ControlPaneClosing event.
	/// </summary>
	public class CancelableControlPaneEventArgs : CancelEventArgs
	{
		/// <summary>
		/// Assigned only by the constructor; the cancelable counterpart of ControlPaneEventArgs.
		/// </summary>
		private DockableControlPane pane = null;

		/// <summary>
		/// Constructs a <see cref="CancelableControlPaneEventArgs"/>.
		/// </summary>
		/// <param name="pane">The pane for the event</param>
		public CancelableControlPaneEventArgs(DockableControlPane pane)
		{
			// Stored without a null check; Cancel starts as false.
			this.pane = pane;		
		}
		
		/// <summary>
		/// Gets the pane associated with the event.
		/// </summary>
		public DockableControlPane Pane
		{
			get 
			{
				return pane;
			}
		}
	}
}
