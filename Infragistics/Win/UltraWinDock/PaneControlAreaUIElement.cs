/*
 * Lays out the body of a pane. It first subtracts the resolved padding from the inside rectangle.
 * A control pane then gets its hosted control moved under this element's control and sized to the
 * area. A group pane gets child elements built according to its ChildPaneStyle: split panes
 * separated by splitter bars, a tab strip above the selected pane, or a sliding row or column of
 * panes. Children from the previous layout are captured first and reused by type through
 * ExtractExistingElement. Visible panes that get no space, or are not the selected tab, have their
 * controls hidden.
 */
using System;

using Infragistics.Win;
using System.Windows.Forms;

using Infragistics.Win.UltraWinTabs;


using Infragistics.Win.UltraWinDock.AutoHide;


namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// The element that corresponds to the area of a <see cref="Pane"/> that houses its content or a child Pane
	/// and allows for resizing between sibling Panes.
	/// </summary>
	public class PaneControlAreaUIElement : UIElement
	{
		#region Constructor
		/// <summary>
		/// Constructor used for the <see cref="Pane"/>.
		/// </summary>
		/// <param name="parent">The parent of this element.</param>
		public PaneControlAreaUIElement( UIElement parent ) : base( parent )
		{
		}

		#endregion Constructor

		#region Pane

		private DockablePaneBase Pane
		{
			// Looked up from the element context on every access, so it can be null; callers check
			// for that.
			get { return base.GetContext( typeof(DockablePaneBase), true) as DockablePaneBase; }
		}
	
		#endregion Pane

		#region BorderStyle

		/// <summary>
		/// Specifies the border style of the associated UI element. Not applicable to all element types.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				DockablePaneBase pane = this.Pane;

				if ( null != pane )
					return pane.SettingsResolved.BorderStylePane;

				// Without a pane, the control area has no border.
				return UIElementBorderStyle.None;
			}
		}

		#endregion BorderStyle

		#region InitAppearance

		/// <summary>
		/// This method allows to to initialize appearance properties. appearance is passed by reference. 
		/// requestedProps provides a list of the properties which need to be resolved.
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param>
		/// <remarks>
		/// <p class="body">
		/// The control's DrawFilter is not called for the element deriving from UIElement ( i.e. for elements other than BorderElement, TextUIElement etc. ) 
		/// </p>
		/// <seealso cref="UIElement.DrawFilter"/>
		/// </remarks>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			DockablePaneBase pane = this.Pane;

			// The pane's active state is passed along, so the active pane can resolve a different
			// background than inactive panes.
			if ( null != pane )
			{
				// If this pane has focus, then then the focus 
				// appearance should be used, otherwise use the control appearance

				// Resolve the control appearance for the control area instead of the control.
				// 
				pane.SettingsResolved.ResolvePaneControlAreaAppearance( ref appearance, ref requestedProps,  pane.IsActive );
			}

			base.InitAppearance( ref appearance, ref requestedProps );
		}

		#endregion InitAppearance

		#region PositionChildElements

		/// <summary>
		/// Primarily used internally to position the children of this Element.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// Note: It is not recommended to call this method directly unless it is unavoidable since
		/// it may not be optimized to only reposition the children if necessary.  
		/// </p>
		/// </remarks>
		protected override void PositionChildElements()
		{
			// The old children are captured before the collection is reset, so the layout helpers
			// can reuse tab strips, placeholders, pane elements and splitters.
			UIElementsCollection elements = this.ChildElements;

			// UIElementsCollection should be instantiated only when there are child elements.
			this.childElementsCollection = null;

			DockablePaneBase pane = this.Pane;

			if ( null == pane || null == pane.Manager )
				return;

			// Example: inside rect (0,0,200,100) with padding left 2, right 3, top 4 and bottom 5
			// becomes (2,4,195,91).
			System.Drawing.Rectangle workRect = this.RectInsideBorders;

			// Get the padding
			//
			PaneSettingsResolved settingsResolved = pane.SettingsResolved;
			int left				= settingsResolved.PaddingLeft;
			int right				= settingsResolved.PaddingRight;
			int bottom				= settingsResolved.PaddingBottom;
			int top					= settingsResolved.PaddingTop;

			// Apply it to the border
			workRect.Width			-= left + right;
			workRect.Height			-= top + bottom;
			workRect.X				+= left;
			workRect.Y				+= top;

			// Create the UI elements for this pane.
			//
			if ( pane is DockableGroupPane )
				this.PositionGroupPane( workRect, (DockableGroupPane)pane, elements );
			else if ( pane is DockableControlPane )
				this.PositionControlPane( workRect, (DockableControlPane)pane );
		}

		private void PositionControlPane( System.Drawing.Rectangle workRect, DockableControlPane controlPane )
		{
			// A pane with no control gets no layout. Otherwise, the control is moved under this
			// element's control through the manager whenever it is not contained there or is not a
			// direct child, and only then is it sized.
			if ( null == controlPane.Control )
				return;

			// If this control is not in our control collection, we need to
			// put it here.
			//
			if ( ( false == this.Control.Contains( controlPane.Control ) ) ||
					( this.Control != controlPane.Control.Parent ) )
				controlPane.Manager.ReparentControl( controlPane.Control, this.Control );

			// Bounds are set only on a control whose handle exists and that is created and not
			// disposing or disposed. An exception from setting Bounds is swallowed, so the rest of
			// the layout still runs.
			if ( controlPane.Control.IsHandleCreated && 
					false == controlPane.Control.IsDisposed &&
					false == controlPane.Control.Disposing &&
					controlPane.Control.Created )
			{
				try
				{
					controlPane.Control.Bounds = workRect;
				}
				catch (Exception)
				{
				}
			}
		}

		private void PositionGroupPane( System.Drawing.Rectangle workRect, 
			DockableGroupPane groupPane, 
			UIElementsCollection elements )
		{
			// Any ChildPaneStyle other than the four handled below produces no children.
			switch( groupPane.ChildPaneStyle )
			{
				default:
					break;

				case ChildPaneStyle.HorizontalSplit:
					this.PositionStackedPanes( workRect, groupPane, false, elements );
					break;

				case ChildPaneStyle.VerticalSplit:
					this.PositionStackedPanes( workRect, groupPane, true, elements );
					break;

				case ChildPaneStyle.TabGroup:
					this.PositionTabPane( workRect, groupPane, elements );
					break;

				case ChildPaneStyle.SlidingGroup:
					this.PositionSlidingGroup( workRect, groupPane, elements );
					break;
			}
		}

		/// <summary>
		/// Anything other than Left, Top or Right maps to TabLocation.Bottom.
		/// </summary>
		private TabLocation GetTabLocation( Location panelocation )
		{
			switch( panelocation )
			{
				case Location.Left:
					return TabLocation.Left;

				case Location.Top:
					return TabLocation.Top;

				case Location.Right:
					return TabLocation.Right;

				default:
					return TabLocation.Bottom;
			}
		}

		private void PositionTabPane( System.Drawing.Rectangle workRect, 
			DockableGroupPane groupPane, 
			UIElementsCollection elements )
		{
			// Position the tabs
			if ( groupPane.Panes.GetVisibleCount() > 1 )
			{
				// A tab strip is built only when more than one pane is visible; with a single
				// visible pane, the selected pane gets the whole work area.
				TabGroupUIElement tabElement = UIElement.ExtractExistingElement( elements, typeof( TabGroupUIElement ), true ) as TabGroupUIElement;

				// A reused tab element gets the group's current TabInfo, because it may have been
				// built for another group.
				if( null == tabElement )
					tabElement = new TabGroupUIElement( this, groupPane.TabInfo );
				else
					tabElement.TabInfo = groupPane.TabInfo;

				Location location		= groupPane.GroupSettingsResolved.TabLocation;
				bool vertical			= groupPane.GroupSettingsResolved.IsVerticalTab;
				
				// Evaluate the size of the tabs.
				//
				groupPane.TabInfo.AvailableSize = workRect.Size;
				// The tab info is given the current work size before it is asked for its required
				// extent, which is the thickness of the tab strip.
				int size				= groupPane.TabInfo.GetRequiredExtent( );
				// The strip's thickness is limited to the work area. Example: horizontal tabs at
				// the bottom, needing 24 pixels, in (0,0,200,100) give a tab rect of (0,76,200,24)
				// and leave (0,0,200,76).
				System.Drawing.Size workSize	= ( vertical ) 
					? new System.Drawing.Size( Math.Min( size, workRect.Width ), workRect.Height )
					: new System.Drawing.Size( workRect.Width, Math.Min( size, workRect.Height ) );
					
				// Position them
				switch ( location )
				{
					case Location.Left:
						tabElement.Rect  = new System.Drawing.Rectangle( workRect.X, workRect.Y, workSize.Width, workSize.Height );
						workRect.Width	-= ( workSize.Width );
						workRect.X		+= ( workSize.Width );
						break;

					case Location.Top:
						tabElement.Rect  = new System.Drawing.Rectangle( workRect.X, workRect.Y, workSize.Width, workSize.Height );
						workRect.Height	-= ( workSize.Height );
						workRect.Y		+= ( workSize.Height );
						break;

					case Location.Right:
						tabElement.Rect  = new System.Drawing.Rectangle( workRect.Right - workSize.Width, workRect.Y, workSize.Width, workSize.Height );
						workRect.Width	-= ( workSize.Width );
						break;

					case Location.Bottom:
						tabElement.Rect  = new System.Drawing.Rectangle( workRect.X, workRect.Bottom - workSize.Height, workSize.Width, workSize.Height );
						workRect.Height	-= ( workSize.Height );
						break;
				}

				this.ChildElements.Add( tabElement );
			}

			// Position the selected pane
			DockablePaneBase selectedPane = null;
			// The selected pane is placed only if the tabs left some space; otherwise selectedPane
			// stays null and the loop below hides every visible pane.
			if ( workRect.Width > 0 && workRect.Height > 0 )
			{
				selectedPane = groupPane.SelectedTabPane;

				// A control pane is shown through a reused or new placeholder element; any other
				// selected pane always gets a newly created PaneUIElement.
				if( selectedPane is DockableControlPane )
				{
					DockableWindowPlaceholderUIElement dockablePlaceholder = UIElement.ExtractExistingElement( elements, typeof( DockableWindowPlaceholderUIElement ), true ) as DockableWindowPlaceholderUIElement;

					if ( null == dockablePlaceholder )
						dockablePlaceholder = new DockableWindowPlaceholderUIElement( (DockableControlPane)selectedPane, this );
					else
						dockablePlaceholder.DockableWindow = ( DockableControlPane )selectedPane;

					dockablePlaceholder.Rect = workRect;
					this.ChildElements.Add( dockablePlaceholder );
				}
				else
				{
					PaneUIElement childElement = new PaneUIElement( this );

					childElement.Pane		= selectedPane;
					childElement.Rect		= workRect;
					this.ChildElements.Add( childElement );
				}
			}

			// Ensure the other controls are not visible
			//
			DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();
			// Each visible pane other than the selected one hides its controls, so only the
			// selected tab's content stays on screen.
			while ( enumerator.MoveNext()	)
			{
				DockablePaneBase pane = enumerator.Current;
				if ( pane.IsVisible && pane != selectedPane )
					pane.HideControls();
			}
		}

		private void PositionSlidingGroup( 
			System.Drawing.Rectangle workRect, 
			DockableGroupPane groupPane, 
			UIElementsCollection elements )
		{
			// Vertical orientation puts panes side by side: each one is full height, takes its
			// DisplaySize width, and moves X on. Horizontal orientation stacks them: each one is
			// full width, takes its DisplaySize height, and moves Y on.
			bool vertical = groupPane.GroupSettingsResolved.SlidingGroupOrientation == DefaultableOrientation.Vertical;

			DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();
			while ( enumerator.MoveNext()	)
			{
				DockablePaneBase pane = enumerator.Current;
				if ( false == pane.IsVisible )
					continue;

				// position until the space runs out
				if ( workRect.Width <= 0 || workRect.Height <= 0 )
				{
					pane.HideControls();
					continue;
				}

				// Example: vertical orientation with work area (0,0,300,100) and a DisplaySize of
				// (120,50) gives a pane rect of (0,0,120,100); the next pane starts at X 120.
				System.Drawing.Rectangle paneRect = new System.Drawing.Rectangle( workRect.Location, pane.DisplaySize );

				// Don't have fixed panes take up excess space.
				// 
				if ( paneRect.Width > workRect.Width || !vertical )
					paneRect.Width = workRect.Width;

				if ( paneRect.Height > workRect.Height || vertical )
					paneRect.Height = workRect.Height;

				// Group panes get a reused or new PaneUIElement and control panes get a
				// placeholder; a pane of any other type is skipped and does not move the position
				// on.
				if ( pane is DockableGroupPane )
				{
					PaneUIElement childElement = UIElement.ExtractExistingElement( elements, typeof( PaneUIElement ), true) as PaneUIElement;

					if( null == childElement )
						childElement = new PaneUIElement( this );

					childElement.Pane		= pane;
					childElement.Rect		= paneRect;
					this.ChildElements.Add( childElement );
				}
				else if ( pane is DockableControlPane )
				{
					DockableWindowPlaceholderUIElement dockablePlaceholder = UIElement.ExtractExistingElement( elements, typeof( DockableWindowPlaceholderUIElement ), true ) as DockableWindowPlaceholderUIElement;

					if ( null == dockablePlaceholder )
						dockablePlaceholder = new DockableWindowPlaceholderUIElement( (DockableControlPane)pane, this );
					else
						dockablePlaceholder.DockableWindow = ( DockableControlPane )pane;

					dockablePlaceholder.Rect = paneRect;
					this.ChildElements.Add( dockablePlaceholder );
				}
				else
					continue;

				if ( vertical )
				{
					workRect.X += paneRect.Width;
					workRect.Width -= paneRect.Width;
				}
				else
				{
					workRect.Y += paneRect.Height;
					workRect.Height -= paneRect.Height;
				}
			}
		}
	
		
		private void PositionStackedPanes( 
			System.Drawing.Rectangle workRect, 
			DockableGroupPane groupPane, 
			bool vertical, 
			UIElementsCollection elements )
		{
			// Nothing is laid out while this element's control has no child controls.
			if ( this.Control.Controls.Count == 0 )
				return;

			// Counts down as panes are placed. The pane that brings it to zero is the last visible
			// one, and it takes all the remaining space instead of its DisplaySize.
			int remainingPanes = groupPane.Panes.GetVisibleCount();
			// Holds the previously placed pane; when it is set, a splitter is placed between it
			// and the current pane before the current pane is positioned.
			DockablePaneBase visbib = null;

			DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator();
			while ( enumerator.MoveNext()	)
			{
				DockablePaneBase pane = enumerator.Current;
				if ( false == pane.IsVisible )
					continue;

				// position until the space runs out
				if ( workRect.Height <= 0 || workRect.Width <= 0 )
				{
					// Once the space is used up, every later visible pane has its controls hidden
					// instead of being placed.
					pane.HideControls();
					continue;
				}

				remainingPanes--;

				// Position a splitter or the first pane
				if ( null != visbib )
					this.PositionSplitter( ref workRect, visbib, pane, vertical, elements );

				// When we run out of space, make sure the other panes
				// remain hidden.
				if ( workRect.Height <= 0 || workRect.Width <= 0 )
				{
					// The splitter just placed may have used up the last of the space, so the pane
					// is hidden rather than given an empty rectangle.
					pane.HideControls();
					continue;
				}

				System.Drawing.Rectangle paneRect = new System.Drawing.Rectangle( workRect.Location, System.Drawing.Size.Empty );
				System.Drawing.Size displaySize = pane.DisplaySize;

				if ( vertical )
				{
					paneRect.Height = workRect.Height;

					// Example: vertical split with work area (0,0,300,100), two panes with
					// DisplaySize widths of 120 and 200, and a splitter width of 4. The first pane
					// gets (0,0,120,100). The splitter takes (120,0,4,100). The second pane is the
					// last one, so it gets the remaining (124,0,176,100).
					if ( remainingPanes == 0 || displaySize.Width > workRect.Width )
						paneRect.Width = workRect.Width;
					else
						paneRect.Width = displaySize.Width;
				}
				else
				{
					paneRect.Width = workRect.Width;

					// For horizontal splits the same rule applies to heights: a pane gets its
					// DisplaySize height, unless it is the last pane or would not fit.
					if ( remainingPanes == 0 || displaySize.Height > workRect.Height )
						paneRect.Height = workRect.Height;
					else
						paneRect.Height = displaySize.Height;
				}

				if ( pane is DockableControlPane )
				{
					DockableWindowPlaceholderUIElement dockablePlaceholder = UIElement.ExtractExistingElement( elements, typeof( DockableWindowPlaceholderUIElement ), true ) as DockableWindowPlaceholderUIElement;

					if ( null == dockablePlaceholder )
						dockablePlaceholder = new DockableWindowPlaceholderUIElement( (DockableControlPane)pane, this );
					else
						dockablePlaceholder.DockableWindow = ( DockableControlPane )pane;

					dockablePlaceholder.Rect = paneRect;
					this.ChildElements.Add( dockablePlaceholder );
				}
				else
				{
					PaneUIElement childElement = UIElement.ExtractExistingElement( elements, typeof( PaneUIElement ), true) as PaneUIElement;

					if ( null == childElement )
						childElement = new PaneUIElement( this );

					childElement.Pane		= ( DockablePaneBase )pane;
					childElement.Rect		= paneRect;
					this.ChildElements.Add( childElement );
				}

				// The work rectangle moves past the placed pane and shrinks by the same amount, so
				// the next splitter and pane start right after it.
				if ( vertical )
				{
					workRect.X		+= paneRect.Width;
					workRect.Width	-= paneRect.Width;
				}
				else
				{
					workRect.Y		+= paneRect.Height;
					workRect.Height	-= paneRect.Height;
				}
				visbib = pane;
			}
		}
	
		private void PositionSplitter( 
			ref System.Drawing.Rectangle workRect, 
			DockablePaneBase leading, 
			DockablePaneBase trailing, 
			bool vertical, 
			UIElementsCollection elements )
		{
			// Support sizing of splitterbar
			//
			PaneSplitterUIElement splitterElement = UIElement.ExtractExistingElement( elements, typeof( PaneSplitterUIElement ), true ) as PaneSplitterUIElement;

			// An existing splitter is reused only if it has the same orientation, and then it is
			// pointed at the new pair of panes; otherwise a new splitter is built for that pair.
			if ( null == splitterElement || splitterElement.IsVerticalSplitterBar != vertical )
				splitterElement = new PaneSplitterUIElement( this, vertical, leading, trailing );
			else
				splitterElement.ChangePanes( leading, trailing );

			// The bar's thickness is the manager's SplitterBarWidth, measured across the split,
			// and it spans the full work extent in the other direction.
			int width		= ( vertical ) ? leading.Manager.SplitterBarWidth : workRect.Width;
			int height		= ( vertical ) ? workRect.Height : leading.Manager.SplitterBarWidth;

			System.Drawing.Rectangle splitterRect = new System.Drawing.Rectangle( workRect.X, workRect.Y, width, height );

			// The work rectangle moves past the bar and shrinks by its thickness, so the trailing
			// pane starts right after the splitter.
			if ( vertical )
			{
				workRect.X		+= splitterRect.Width;
				workRect.Width	-= splitterRect.Width;
			}
			else
			{
				workRect.Y		+= splitterRect.Height;
				workRect.Height	-= splitterRect.Height;
			}
			
			splitterElement.Rect  = splitterRect;
			this.ChildElements.Add( splitterElement );
		}	
	
		#endregion PositionChildElements
	}
}
