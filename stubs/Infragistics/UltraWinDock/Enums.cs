// Stands in for the dock manager's enums, interfaces and event delegates that no file of 003 holds.
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinDock
{
	public enum DockedLocation { DockedLeft, DockedRight, DockedTop, DockedBottom, Floating }

	public enum DockedState { Docked, Floating }

	public enum ChildPaneStyle { HorizontalSplit, VerticalSplit, TabGroup, SlidingGroup }

	public enum Location { Default, Left, Right, Top, Bottom }

	public enum PaneButton { Close, Pin, Maximize, Minimize }

	public enum PaneDoubleClickAction { Default, None, ToggleDockedState }

	public enum CaptionStyle { Default, Windows, VSNet, VC6 }

	public enum CaptionButtonAlignment { Near, Far }

	public enum AutoHideState { Hidden, Showing, Shown, StayClosing, Closing, Reopening }

	public enum ResizeArea { None, North, NorthEast, East, SouthEast, South, SouthWest, West, NorthWest }

	public enum DragDropAction { DragEnter, DragOver, DragLeave, DragDrop }

	public enum DockChangeType { Docked, Floated, Moved }

	internal enum DragState { None, DragPending, Dragging }

	public enum DragWindowStyle { Outline }

	public enum DockManagerEventGroups { AllEvents, BeforeEvents, AfterEvents }

	// DockEventManager groups the after events as 2, 3, 4, 14, 16 and the before events as 5, 6, 7, 12, 13, 15.
	public enum DockManagerEventIds
	{
		InitializePane, PaneActivate, AfterDockChange, AfterToggleDockState, AfterPaneButtonClick,
		BeforeDockChange, BeforeToggleDockState, BeforePaneButtonClick, PaneDeactivate, PaneDisplayed,
		PaneHidden, ControlPaneAdded, BeforeSplitterDrag, BeforeShowFlyout, AfterSplitterDrag,
		BeforeHideFlyout, AfterHideFlyout
	}

	public enum PropertyIds
	{
		Appearance, ActiveCaptionAppearance, ActivePaneAppearance, ActiveTabAppearance, CaptionAppearance,
		HotTrackingCaptionAppearance, HotTrackingTabAppearance, PaneAppearance, TabAppearance,
		ActiveSlidingGroupAppearance, HotTrackingSlidingGroupAppearance, SlidingGroupAppearance,
		AllowClose, AllowDockBottom, AllowDockLeft, AllowDockRight, AllowDockTop, AllowDragging, AllowFloating,
		AllowMaximize, AllowMinimize, AllowPin, AllowResize, ShowCaption, BorderStyleCaption, BorderStylePane,
		PaddingBottom, PaddingLeft, PaddingRight, PaddingTop, TabWidth, DoubleClickAction,
		Closed, Control, Pinned, DockableControlPane, ControlPaneAdded, ControlPaneClear, ControlPaneInsert, ControlPaneRemoved,
		Text, Size, Panes, SelectedTab, ChildPaneStyle, DockedLocation, DockAreas
	}

	public interface IMouseRouter
	{
		void I( MouseEventArgs e );
		void J( MouseEventArgs e );
		void K( MouseEventArgs e );
		void L( MouseEventArgs e );
		void OnAppCommandMouseDown( MouseEventArgs e );
		void OnAppCommandMouseMove( MouseEventArgs e );
		void OnAppCommandMouseUp( MouseEventArgs e );
		void OnAppCommandDoubleClick( MouseEventArgs e );
	}

	public interface IKeyRelay
	{
		void M( KeyEventArgs e );
		void N( KeyEventArgs e );
	}

	public interface IDockingArea
	{
		int PriorityLevel { get; }
	}

	public interface IDockAreaHost
	{
		void PaneSizeChanged( Size size );
		DockAreaPane DockAreaPane { get; }
		Control Host { get; }
		UltraDockManager Manager { get; }
	}

	public delegate void PaneEventHandler( object sender, PaneEventArgs e );
	public delegate void CancelablePaneEventHandler( object sender, CancelablePaneEventArgs e );
	public delegate void PanesEventHandler( object sender, PanesEventArgs e );
	public delegate void CancelablePanesEventHandler( object sender, CancelablePanesEventArgs e );
	public delegate void ControlPaneEventHandler( object sender, ControlPaneEventArgs e );
	public delegate void CancelableControlPaneEventHandler( object sender, CancelableControlPaneEventArgs e );
}

namespace Infragistics.Win.UltraWinDock.Design
{
	public enum DockedSide { Left, Right, Top, Bottom }

	public enum TransactionKind { Unknown, VerbDockControls, VerbUndockControls, RepositionPane, BeforeToggleDockableControlDockState, ClearAll, SplitterBarReposition }
}
