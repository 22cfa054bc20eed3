/*
 * A control that hosts one docked DockAreaPane. Its size along the docked axis is the pane's size
 * plus the manager's splitter bar width, and DisplayRectangle reserves that splitter strip on the
 * inner edge. Size moves in both directions: the pane pushes sizes in through
 * IDockAreaHost.PaneSizeChanged and PaneSizeHasBeenChanged, while user resizes flow back through
 * OnResize, which writes the control size minus the splitter into Pane.Size. A suspend flag keeps
 * the first path from triggering the second. Assigning DockAreaPane rewires the property-change
 * subscription and sets Dock, the initial size, visibility and enabled state from the manager.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.ComponentModel.Design;
using Infragistics.Win;
using Infragistics.Shared;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinDock.Design;
using Infragistics.Win.UltraWinTabs;
using System.Runtime.InteropServices;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Class that represents a docking area that contains a docked window.
	/// </summary>
	[ToolboxItem(false)]
	[Designer( typeof( WindowDockingAreaDesigner ), typeof(IDesigner) )]
	public class WindowDockingArea : DockControlBase, IDockingArea, IDockAreaHost
	{
		private WindowDockingAreaUIElement	controlUIElement = null; 
		private DockAreaPane				dockAreaPane = null;

		// cached InternalIdString of the dock area pane
		private string dockAreaPaneInternalIdString = null;

		/// <summary>
		/// True only while PaneSizeHasBeenChanged is setting Width, Height or ClientSize.
		/// </summary>
		private Boolean						suspendDockAreaPaneSizeChange = false;


		/// <summary>
		/// Initializes a new instance of the WindowDockingArea class.
		/// </summary>
		public WindowDockingArea() : base( )
		{
			this.SetStyle( ControlStyles.FixedHeight, true);
			this.SetStyle( ControlStyles.FixedWidth, true);
			this.SetStyle( ControlStyles.Selectable, false );
			this.UpdateStyles();
		}

		/// <summary>
		/// Gets the rectangle that identifies the docking window's display area; in client coordinates.
		/// </summary>		
		public override System.Drawing.Rectangle DisplayRectangle
		{
			get 
			{ 
				// The splitter strip is cut from the side facing the form's interior. For example,
				// a right-docked area 200 wide with a 4-pixel splitter gets X 4 and Width 196.
				Rectangle retValue = base.DisplayRectangle;
				DockAreaPane dap = this.DockAreaPane;
				if ( null != dap && null != dap.Manager )
				{
					int splitterWidth = dap.Manager.SplitterBarWidth;
					switch ( this.Dock )
					{
						case DockStyle.Left:
							retValue.Width -= splitterWidth;
							break;
						case DockStyle.Right:
							retValue.X += splitterWidth;
							retValue.Width -= splitterWidth;
							break;
						case DockStyle.Top:
							retValue.Height -= splitterWidth;
							break;
						case DockStyle.Bottom:
							retValue.Y += splitterWidth;
							retValue.Height -= splitterWidth;
							break;
					}
				}
				return retValue;
			}
		}

		#region Properties

		/// <summary>
		/// Gets the DockableWindow for which this object represents.
		/// </summary>
		[LocalizedDescription("LC_Data")]
		[LocalizedCategory("LD_WindowDockingArea_P_Pane")]
		public DockAreaPane Pane
		{
			get { return this.DockAreaPane; }
		}

		internal string DockAreaPaneId
		{
			get { return this.dockAreaPaneInternalIdString; }
			set { this.dockAreaPaneInternalIdString = value; }
		}

		internal DockAreaPane DockAreaPane
		{
			get	{ return this.dockAreaPane; }
			set
			{
				// Reassigning the same pane returns early, so no subscription is added twice.
				if ( value == this.dockAreaPane )
					return;

				// The old pane is unhooked before replacement, so only the current pane's changes
				// reach OnSubObjectPropChanged.
				if (null != this.dockAreaPane)
					((SubObjectBase)this.dockAreaPane).SubObjectPropChanged -= this.SubObjectPropChangeHandler;

				this.dockAreaPane = value;
				
				if (this.dockAreaPane == null)
					this.dockAreaPaneInternalIdString = null;
				else
					this.dockAreaPaneInternalIdString = this.dockAreaPane.InternalIdString;

				if (null != this.Pane)
				{
					((SubObjectBase)this.Pane).SubObjectPropChanged += this.SubObjectPropChangeHandler;

					if ( null != this.Parent )
					{
						Size dockAreaSize = this.Pane.Size;
						// Outside initialization, a new docked size is capped at 75% of the
						// manager's inner dock area. For example, an inner width of 800 caps a
						// 700-wide left pane at 600. During initialization the stored size is used
						// unchanged.
						if ( !value.Manager.InitializingComponent && !value.Manager.IsInitializing )
						{
							switch ( value.DockedLocation )
							{
								// Don't adjust the dimension if the pane is floating
								case DockedLocation.Floating:
									break;

								case DockedLocation.DockedLeft:
								case DockedLocation.DockedRight:
								{
									Rectangle availBounds = value.Manager.InnerDockAreaBounds;
									if ( ! availBounds.IsEmpty )
										dockAreaSize.Width = (int)Math.Min( dockAreaSize.Width, availBounds.Width * 0.750 );
									break;
								}
								case DockedLocation.DockedBottom:
								case DockedLocation.DockedTop:
								{
									Rectangle availBounds = value.Manager.InnerDockAreaBounds;
									if ( ! availBounds.IsEmpty )
										dockAreaSize.Height = (int)Math.Min( dockAreaSize.Height, availBounds.Height * 0.750 );
									break;
								}
							}
						}
						// Dock must be set before PaneSizeHasBeenChanged, because that method
						// decides which dimension to set from Dock.
						Dock = DockAreaPane.DockedLocationToDockStyle(this.Pane.DockedLocation);
						this.PaneSizeHasBeenChanged( dockAreaSize );
						this.Pane.Size = this.AdjustSizeForPaneSizeChange( this.Size );
					}
					else
					{
						// Without a parent, only the dock style is updated and the size is left
						// alone.
						Dock = DockAreaPane.DockedLocationToDockStyle(this.Pane.DockedLocation);
					}
				}

				if (this.controlUIElement != null)
				{
					// An existing element is rebound to the new pane. An element created later
					// gets the pane through the ControlUIElement getter.
					controlUIElement.SetDockAreaPane( this.dockAreaPane );
				}

				this.Visible = this.DockManager.IsDockedWindowVisible(this);
				this.Enabled = this.DockManager.Enabled;

			}
		}

		/// <summary>
		/// Gets the associated UI element that displays this control.
		/// </summary>
		protected override ControlUIElementBase ControlUIElement
		{
			get 
			{
				// Returns null when there is no manager, while the manager is unhooking, or while
				// this control is disposing, so callers must handle null.
				if ( null == this.DockManager || this.DockManager.IsUnhooking || this.Disposing )
					return null;

				if (this.controlUIElement == null && this.Owner!=null)
				{
					this.controlUIElement = new WindowDockingAreaUIElement(this, this.Owner as UltraDockManager );
					this.controlUIElement.SetDockAreaPane( this.dockAreaPane );
				}
				return this.controlUIElement;
			}
		}

		private UltraDockManager DockManager
		{
			get { return this.Owner as UltraDockManager; }
		}

		#endregion Properties

		#region Methods

		/// <summary>
		/// Adds the splitter width along the docked axis, the reverse of
		/// AdjustSizeForPaneSizeChange. Fill, None and a missing manager leave the size unchanged.
		/// </summary>
		private Size ApplyFloatingSize( Size paneSize )
		{
			UltraDockManager manager = this.DockManager;
			if ( null == manager )
				return paneSize;

			switch ( this.Dock )
			{
				case DockStyle.Left:
				case DockStyle.Right:
					paneSize.Width = paneSize.Width + this.Pane.Manager.SplitterBarWidth;
					break;
				case DockStyle.Top:
				case DockStyle.Bottom:
					paneSize.Height = paneSize.Height + this.Pane.Manager.SplitterBarWidth;
					break;
			}

			return paneSize;
		}

		/// <summary>
		/// Removes the splitter width along the docked axis. For example, a left-docked width of
		/// 204 with a 4-pixel splitter gives a pane width of 200.
		/// </summary>
		private Size AdjustSizeForPaneSizeChange( Size paneSize )
		{
			UltraDockManager manager = this.DockManager;
			if ( null == manager )
				return paneSize;

			switch ( this.Dock )
			{
				case DockStyle.Left:
				case DockStyle.Right:
					paneSize.Width = paneSize.Width - manager.SplitterBarWidth;
					break;
				case DockStyle.Top:
				case DockStyle.Bottom:
					paneSize.Height = paneSize.Height - manager.SplitterBarWidth;
					break;
			}

			return paneSize;
		}

		private void PaneSizeHasBeenChanged( Size paneSize )
		{
			if (this.Pane == null)
				return;

			UltraDockManager mgr = this.DockManager;
            if (mgr == null || mgr.IsDisposing)
                return;

			// Setting suspendDockAreaPaneSizeChange causes us to ignore certain changes that would have occured 
			// when the size is set.  In particular it causes OnResize to be ignored.
			//
			this.suspendDockAreaPaneSizeChange = true;

			// Left and Right change only Width, and Top and Bottom change only Height. None sets
			// ClientSize to the pane size with no splitter added, and Fill changes nothing.
			switch ( this.Dock )
			{
				case DockStyle.Left:
				case DockStyle.Right:
					this.Width = paneSize.Width + ( null == this.Pane ? 
						mgr.SplitterBarWidth : this.Pane.Manager.SplitterBarWidth );
					break;
				case DockStyle.Top:
				case DockStyle.Bottom:
					this.Height = paneSize.Height + ( null == this.Pane ? 
						mgr.SplitterBarWidth : this.Pane.Manager.SplitterBarWidth );
					break;
				case DockStyle.None:
					this.ClientSize = paneSize;
					break;
			}
			this.suspendDockAreaPaneSizeChange = false;			
		}

		/// <summary>
		/// Skipped when there is no pane, while the manager is unhooking, or before the pane is
		/// initialized.
		/// </summary>
		private void UpdateDockManagerProperties( )
		{
			if ( null == this.Pane )
				return;
            
			UltraDockManager manager = this.DockManager;
            if (manager != null && manager.IsUnhooking)
                return;

			if ( ! this.DockAreaPane.IsInitialized )
				return;

			Size s = this.Size;

			// Reset the pane size to the control size minus the splitter.
			s = this.AdjustSizeForPaneSizeChange(s);
			this.Pane.Size = s;
		}

		#endregion Methods

		#region EventHandling Methods

		/// <summary>
		/// OnResize event handler.  Called when the control is resized.
		/// </summary>
		protected override void OnResize( System.EventArgs e )
		{
			// While the flag is set, a resize caused by applying the pane's size is not written
			// back into Pane.Size.
			if ( ! this.suspendDockAreaPaneSizeChange)
			{
				this.UpdateDockManagerProperties();
			}

			base.OnResize(e);
		}

		/// <summary>
		/// Called when a property of an object that is a subobject of the main flags object was changed.
		/// </summary>
		/// <param name="propChange">Class used to communicate information regarding the property change</param>
		protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
		{
			// Any change to the hosted pane re-evaluates visibility with the manager and copies
			// the manager's Enabled state.
			this.Visible = this.DockManager.IsDockedWindowVisible(this);
			this.Enabled = this.DockManager.Enabled;
		}

		/// <summary>
		/// OnPaint event handler.  Called when the control needs to be painted.
		/// </summary>
		/// <param name="pe">PaintEventArgs</param>
		protected override void OnPaint( System.Windows.Forms.PaintEventArgs pe )
		{
			// Layout is suspended while the base paints. ResumeLayout then performs any layout
			// requested during painting.
			this.SuspendLayout( );
			base.OnPaint( pe );
			this.ResumeLayout( );
		}
		#endregion EventHandling Methods

		#region IDockingArea interface implementation

		int IDockingArea.PriorityLevel
		{
			get
			{
				// Areas earlier in the manager's DockAreas get higher priority. For example, index
				// 2 yields PRIORITY_LEVEL_DOCKED_WINDOW - 2.
				int retVal = DockingAreaManager.PRIORITY_LEVEL_DOCKED_WINDOW;

				if (this.dockAreaPane != null)
				{
                    UltraDockManager mgr = this.DockManager;
					if ( null != mgr )
						retVal -= mgr.DockAreas.IndexOf(this.dockAreaPane);
				}
				return retVal;
			}
		}

		#endregion IDockingArea interface implementation

		#region IDockAreaHost interface implementation

		/// <summary>
		/// Size changes pushed by the pane go through the same path as the initial sizing, with the
		/// suspend flag set.
		/// </summary>
		void IDockAreaHost.PaneSizeChanged( Size sz )
		{
			this.PaneSizeHasBeenChanged( sz );
		}

		DockAreaPane IDockAreaHost.DockAreaPane
		{
			get { return this.DockAreaPane; }
		}

		Control IDockAreaHost.Host
		{
			get { return this; }
		}

		UltraDockManager IDockAreaHost.Manager
		{
			get { return this.Owner as UltraDockManager; }
		}

		#endregion IDockAreaHost interface implementation

    }
}
