/*
 * Manages the tree's two scroll bars. It creates their ScrollBarInfo objects on first access,
 * tracks whether each is shown and whether its metrics need recalculating, and computes their
 * rectangles inside the owner's RectInsideBorders. Scroll events from either bar go to the owner's
 * OnScroll, which may change the position by ref before it is written back. Showing or hiding one
 * bar changes the space left for the other, so the visibility setters recalculate the other bar.
 * The visibility and position setters do nothing until the matching bar object exists, so
 * VerticalScroll or HorizontalScroll must have been read first.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// ScrollbarControl class
	/// </summary>
	public partial class ScrollbarControl
	{
		#region Member Variables

		/// <summary>
		/// The horizontal bar is a plain ScrollBarInfo whose Scroll event is wired to
		/// OnHorizontalScroll. The vertical bar instead routes scrolling through
		/// TreeScrollBarInfo.OnScroll.
		/// </summary>
		private ScrollBarInfo		horizontalScroll	= null;
		private TreeScrollBarInfo	verticalScroll		= null;
		private ScrollHostControl	ownerTree			= null;
		/// <summary>
		/// Both dirty flags start true, so the first rectangle request for a shown bar recalculates
		/// its range and changes.
		/// </summary>
		private bool				invalidHScroll		= true;
		private bool				invalidVScroll		= true;

		/// <summary>
		/// This is the authoritative vertical position. The VScrollPosition getter copies it back
		/// into the bar, so it wins over a value set on the bar directly.
		/// </summary>
		private int					lastScrollPosition	= 0;
		private int					recentHscrollPos	= 0;
		/// <summary>
		/// These shown flags change only through the visibility setters, and only once the matching
		/// bar object exists.
		/// </summary>
		private bool				showVScroll			= false;
		private bool				showHScroll			= false;

		#endregion Member Variables

		#region Constructor

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="control">The control that owns the ScrollbarControl</param>
		internal ScrollbarControl( ScrollHostControl control )
		{
			// The owner is required, because every layout and scroll calculation reads from it.
			if (control == null)
				throw new ArgumentNullException();

			this.ownerTree = control;
		}

		#endregion Constructor

		#region ApplyVerticalScroll

		/// <summary>
		/// Sets the visible value of the vertical scroll bar in the internal logic.
		/// </summary>
		/// <param name="value">Specifies whether to display or hide the scroll bar.</param>
		internal void ApplyVerticalScroll( bool value )
		{
			if ( this.ownerTree == null )
				return;

			// The dirty flag is cleared even when the visibility does not change, because the
			// caller is applying a freshly calculated state.
			this.SetVerticalDirty( false );	//resets the valid flag

			// No work is done when the requested visibility matches the current flag.
			if ( value == this.showVScroll )
				return;
			
			if( value == true )
			{
				// The setter only takes effect once the vertical bar object exists, so
				// UpdateVerticalScrollBar first sets the range through VerticalScroll, which
				// creates the object if needed.
				this.UpdateVerticalScrollBar();
				if ( ! this.VScrollVisible )
					this.VScrollVisible = true;
			}
			else
			{
				if ( this.verticalScroll != null )
				{
					// The position is reset to 0 while the bar still counts as shown, because the
					// position setter ignores writes to a hidden bar.
					this.VScrollPosition = 0;
					this.VScrollVisible = false;
				}
			}
			
			// A visible horizontal bar loses or gains the vertical bar's width, so its large
			// change is recalculated.
			if( this.HScrollVisible == true )
				//if the hscroll bar is already showing, then we need to recalc the place to show it
				this.UpdateHorizontalScrollBar();

			// The owner repaints the scroll area to reflect the new layout.
			this.ownerTree.InvalidateScrollArea();
		}

		#endregion ApplyVerticalScroll

		#region ApplyHorizontalScroll

		/// <summary>
		/// Sets the Visible value of the horizontal scroll bar.
		/// </summary>
		/// <param name="value">Specifies whether to display or hide the scroll bar.</param>
		internal void ApplyHorizontalScroll( bool value )
		{
			if ( this.ownerTree == null )
				return;

			this.SetHorizontalDirty( false ); //resets the valid flag
			
			if( value == this.showHScroll )
				return;

			if ( value == true )
			{
				// The range and changes are set before the bar is shown, so it never appears with
				// stale metrics.
				this.UpdateHorizontalScrollBar();
				this.HScrollVisible = true;
			}
			else
			{
				if ( this.horizontalScroll != null )
				{
					// As with the vertical bar, the position is zeroed before hiding, while writes
					// are still accepted.
					this.HScrollPosition = 0;
					this.HScrollVisible = false;
				}
			}

			// A visible vertical bar gets shorter or taller with the horizontal bar, so it is
			// updated too.
			if ( this.VScrollVisible )
				//if the vscroll is already visible, we need to recalc the area to show it in.
				this.UpdateVerticalScrollBar();

			this.ownerTree.InvalidateScrollArea();
		}

		#endregion ApplyHorizontalScroll

		#region VerticalScroll

		/// <summary>
		/// Property: Vertical ScrollBar Info
		/// </summary>
		internal ScrollBarInfo VerticalScroll
		{
			get
			{
				// The bar is created on first access and takes the tree's ScrollBarLook. Later
				// changes to ScrollBarLook are not copied here.
				if ( this.verticalScroll == null && this.ownerTree != null )
				{
					this.verticalScroll = new TreeScrollBarInfo( (UltraTree)this.ownerTree, Orientation.Vertical, ((UltraTree)ownerTree).Appearances );
					this.verticalScroll.ScrollBarLook = ((UltraTree)ownerTree).ScrollBarLook;
					
				}
				return this.verticalScroll;
			}
		}

		/// <summary>
		/// Handles the vertical Scroll event the verical scroll bar
		/// </summary>
		/// <param name="e">Event related information</param>
		internal void OnVerticalScroll( ScrollEventArgs e )
		{
			// The owner receives the current position by ref and may replace it. For example, with
			// a current position of 40, the owner may return 60, which is then stored through the
			// setter and its bounds checks.
			if ( this.verticalScroll != null && this.ownerTree != null)
			{
				int newScrollPosition = this.VScrollPosition;
				this.ownerTree.OnScroll( ScrollBarType.vertical, e, ref newScrollPosition );
				this.VScrollPosition = newScrollPosition;
			}
		}
		
		#endregion VerticalScroll

		#region HorizontalScroll

		/// <summary>
		/// Property: Horizontal ScrollBarInfo.
		/// </summary>
		internal ScrollBarInfo HorizontalScroll
		{
			get
			{
				// The horizontal bar is created only once, so its Scroll handler is subscribed
				// only once.
				if ( this.horizontalScroll != null )
					return this.horizontalScroll;

				if (this.ownerTree != null )
				{
					this.horizontalScroll = 
						new Infragistics.Win.UltraWinScrollBar.ScrollBarInfo( (UltraTree)this.ownerTree, Orientation.Horizontal, ((UltraTree)ownerTree).Appearances );
					this.horizontalScroll.ScrollBarLook = ((UltraTree)ownerTree).ScrollBarLook;
					this.horizontalScroll.Scroll += new ScrollEventHandler( this.OnHorizontalScroll );
				}
				return this.horizontalScroll;
			}
		}

		/// <summary>
		/// Handles the horizontal Scroll event the horizontal scroll bar
		/// </summary>
		/// <param name="sender">Control that raised the event</param>
		/// <param name="e">Event related information</param>
		internal void OnHorizontalScroll(object sender, ScrollEventArgs e)
		{
			// This works the same way as OnVerticalScroll: the owner decides the new position, and
			// the setter applies it if the bar is shown.
			if ( this.horizontalScroll != null && this.ownerTree != null)
			{
				int newScrollPosition = this.HScrollPosition;
				this.ownerTree.OnScroll( ScrollBarType.horizontal, e, ref newScrollPosition );
				this.HScrollPosition = newScrollPosition;
			}
		}

		#endregion HorizontalScroll

		#region UpdateVerticalScrollBar

		/// <summary>
		/// Updates the range and changes of the vertical scroll bar 
		/// </summary>
		internal void UpdateVerticalScrollBar()
		{
			System.Drawing.Rectangle Rect = this.ownerTree.RectInsideBorders;

			// The range comes from the owner. Reading VerticalScroll also creates the bar if it
			// does not exist yet.
			this.VerticalScroll.Maximum = this.ownerTree.GetScrollMaxLimit( ScrollBarType.vertical );

			// The remembered position is clamped to the new maximum. For example, if Maximum drops
			// to 30 while the last position is 45, it becomes 30, and the next VScrollPosition
			// read writes 30 into the bar.
			if ( this.lastScrollPosition > this.VerticalScroll.Maximum )
				this.lastScrollPosition = this.VerticalScroll.Maximum;

			int sc = this.ownerTree.GetScrollSmallChange( ScrollBarType.vertical );
			int lc = this.ownerTree.GetScrollLargeChange( ScrollBarType.vertical );
			// Negative values from the owner become 0.
			this.VerticalScroll.SmallChange = sc >= 0 ? sc : 0;
			this.VerticalScroll.LargeChange = lc >= 0 ? lc : 0;
		}

		#endregion UpdateVerticalScrollBar

		#region UpdateHorizontalScrollBar

		/// <summary>
		/// Updates the range and changes of the horizontal scroll bar 
		/// </summary>
		internal void UpdateHorizontalScrollBar()
		{
			System.Drawing.Rectangle Rect = this.ownerTree.RectInsideBorders;

			// The range maximum is the owner's horizontal limit plus 5.
			this.HorizontalScroll.Maximum = this.ownerTree.GetScrollMaxLimit( ScrollBarType.horizontal ) + 5;
			
			//no height or width is updated yet, so we have to check the vscrollbar avaialbility
			int actualWidth = (this.verticalScroll != null && this.showVScroll) ?
				Rect.Width - SystemInformation.VerticalScrollBarWidth : Rect.Width;

			// The large change is 90% of the usable width, rounded, and never negative. For
			// example, a width of 300 with a 17-pixel vertical bar gives 283 * 0.9 = 254.7, which
			// rounds to 255.
			this.HorizontalScroll.LargeChange = Math.Max( Convert.ToInt32( actualWidth * 0.9 ), 0);
			this.HorizontalScroll.SmallChange = this.ownerTree.GetScrollSmallChange( ScrollBarType.horizontal );
		}

		#endregion UpdateHorizontalScrollBar

		#region SetVerticalDirty

		/// <summary>
		/// Sets whether the vertical ScrollBar needs to be recalculated
		/// </summary>
		/// <param name="invalidate">True to recalc the ScrollBar Position and Sizes.</param>
		internal void SetVerticalDirty( bool invalidate )
		{
			// The flag is read by VScrollRect, which recalculates the bar lazily on its next
			// request.
			this.invalidVScroll = invalidate;
		}

		#endregion SetVerticalDirty

		#region SetHorizontalDirty

		/// <summary>
		/// Sets whether the horizontal ScrollBar needs to be recalculated
		/// </summary>
		/// <param name="invalidate">True to recalc the ScrollBar Position and Sizes</param>
		internal void SetHorizontalDirty( bool invalidate )
		{
			// The flag is read by HScrollRect, which recalculates the bar lazily on its next
			// request.
			this.invalidHScroll = invalidate;
		}

		#endregion SetHorizontalDirty

		#region VScrollVisible

		/// <summary>
		/// Property : Get/Set Visibilty of the VScrollBar
		/// </summary>
		internal bool VScrollVisible
		{
			get
			{
				// The bar counts as visible only when it exists and is flagged as shown.
				return ( this.verticalScroll != null && this.showVScroll );
			}
			set
			{
				// The setter is ignored before the bar exists or when nothing changes. Toggling
				// the vertical bar changes the horizontal bar's usable width, so a shown
				// horizontal bar is recalculated.
				if ( this.verticalScroll != null && value != this.showVScroll )
				{
					this.showVScroll = value;
					if ( this.showHScroll)
						this.UpdateHorizontalScrollBar();
				}
			}
		}

		#endregion VScrollVisible

		#region HScrollVisible

		/// <summary>
		/// Property : Get/Set Visibilty of the HScrollBar
		/// </summary>
		internal bool HScrollVisible
		{
			get
			{
				// The bar counts as visible only when it exists and is flagged as shown.
				return ( this.horizontalScroll != null && this.showHScroll );
			}
			set
			{
				// The setter is ignored before the bar exists or when nothing changes. A shown
				// vertical bar is updated, because its height depends on this bar.
				if ( this.horizontalScroll != null && value != this.showHScroll )
				{
					this.showHScroll = value;
					if ( this.showVScroll )
						this.UpdateVerticalScrollBar();
				}
			}
		}

		#endregion HScrollVisible

		#region HScrollPosition

		/// <summary>
		/// Property : Get/Set the Position of the HScrollBar
		/// </summary>
		internal int HScrollPosition
		{
			get
			{
				// The position reads 0 until the horizontal bar is created.
				return this.horizontalScroll != null ? this.horizontalScroll.Value : 0;
			}
			set
			{
				// Position writes are ignored while the bar is hidden or not yet created. Each
				// accepted write repaints the scroll area.
				if ( this.horizontalScroll != null && this.showHScroll )
				{
					this.recentHscrollPos = value;
					this.horizontalScroll.Value = value;
					this.ownerTree.InvalidateScrollArea();
				}
			}
		}

		#endregion HScrollPosition

		#region VScrollPosition

		/// <summary>
		/// Property : Get/Set the Position of the VScrollBar
		/// </summary>
		internal int VScrollPosition
		{
			get
			{
				if ( this.verticalScroll != null )
				{
					// The getter pushes lastScrollPosition back into the bar before returning, so
					// the bar's Value always ends up equal to the tracked position.
					if ( this.lastScrollPosition != this.verticalScroll.Value )
						this.verticalScroll.Value = this.lastScrollPosition;

					return this.verticalScroll.Value;
				}
				return 0;
			}
			set
			{
				// A write is accepted only while the bar is shown, when the value is strictly
				// below Maximum, and when it differs from the last position. For example, with
				// Maximum 100, a value of 100 is ignored, while -5 passes the check and is clamped
				// to 0.
				if ( this.verticalScroll != null && this.showVScroll && value < this.verticalScroll.Maximum &&
					this.lastScrollPosition != value )
				{
					// below statement will do the validation of the scroll boundaries
					//
					if ( value < 0 )
						value = 0;
				
					this.lastScrollPosition = value;
					this.verticalScroll.Value = value;
					this.ownerTree.InvalidateScrollArea();
				}
			}
		}
	
		#endregion VScrollPosition

		#region VScrollRect

		/// <summary>
		/// Property : Returns the Rect for the VerticalScrollbar
		/// </summary>
		internal System.Drawing.Rectangle VScrollRect
		{
			get
			{
				// A hidden bar has an empty rectangle, which the caller can use to skip drawing
				// it.
				if ( !this.showVScroll )
					return new Rectangle( 0, 0, 0, 0 );
			
				// The recalculation runs here only when the bar was marked dirty since the last
				// request.
				if ( this.invalidVScroll )
				{
					this.SetVerticalDirty( false );
					this.UpdateVerticalScrollBar();	//update calls are supposed to recalc the sizes/positions
				}

				System.Drawing.Rectangle rect = this.ownerTree.RectInsideBorders;
				// The bar hugs the right edge of the area inside the borders. It is shortened by
				// the horizontal bar's height when that bar is shown, leaving the bottom-right
				// corner for the intersection element.
				return new Rectangle( rect.Right - SystemInformation.VerticalScrollBarWidth, rect.Top, 
					SystemInformation.VerticalScrollBarWidth, this.showHScroll ? rect.Height - SystemInformation.HorizontalScrollBarHeight : rect.Height );
			}
		}
	
		#endregion VScrollRect

		#region HScrollRect

		/// <summary>
		/// Property : Returns the Rect for the HorizontalScrollbar
		/// </summary>
		internal System.Drawing.Rectangle HScrollRect
		{
			get
			{
				// A hidden bar has an empty rectangle.
				if ( !this.showHScroll )
					return new Rectangle( 0, 0, 0, 0 );
			
				// The bar is recalculated only when it was marked dirty.
				if ( this.invalidHScroll )
				{
					this.UpdateHorizontalScrollBar();	//UpdateHorizontalScrollBar calcs the size and position
					this.SetHorizontalDirty( false );
				}

				System.Drawing.Rectangle rect = this.ownerTree.RectInsideBorders;
				// The bar hugs the bottom edge and stops short of the vertical bar when that bar
				// is shown, matching the corner that VScrollRect leaves free.
				return new Rectangle( rect.Left, rect.Bottom - SystemInformation.HorizontalScrollBarHeight, 
					this.showVScroll ? rect.Width - SystemInformation.VerticalScrollBarWidth : rect.Width, 
					SystemInformation.HorizontalScrollBarHeight );
			}
		}

		#endregion HScrollRect

		#region ScrollVerticalPage

		/// <summary>
		/// Scrolls the vertical scroll bar by a page
		/// </summary>
		/// <param name="type"></param>
		internal void ScrollVerticalPage( ScrollEventType type )
		{
			// The target is the current value plus or minus one large change. For example, Value
			// 40 with LargeChange 25 gives 65 on LargeIncrement. Any other event type leaves the
			// target at 0. The vertical bar must already exist, because its Value is read
			// directly.
			int iPos = 0;

			if ( type == ScrollEventType.LargeDecrement )
				iPos = this.verticalScroll.Value - this.verticalScroll.LargeChange;
			else if ( type == ScrollEventType.LargeIncrement )
				iPos = this.verticalScroll.Value + this.verticalScroll.LargeChange;

			ScrollEventArgs e = new ScrollEventArgs( type, iPos );
			// Paging goes through the same owner callback as user scrolling, so the owner still
			// decides the final position.
			this.OnVerticalScroll( e );
		}

		#endregion ScrollVerticalPage

		#region Properties

		/// <summary>
		/// Property: large change of the vertical scroll bar
		/// </summary>
		internal int LargeVerticalChange
		{
			get
			{
				// The vertical bar must already exist, because its LargeChange is read directly.
				return this.verticalScroll.LargeChange;
			}
		}
		
		#endregion Properties

		#region ShowIntersectionElement
		internal bool ShowIntersectionElement
		{
			get
			{
				// The corner square appears only when both bars exist and both are shown.
				if ( this.horizontalScroll == null || this.verticalScroll == null )
					return false;

				return this.showHScroll && this.showVScroll;
			}
		}
		#endregion ShowIntersectionElement

		#region IntersectionElementRect
		internal System.Drawing.Rectangle IntersectionElementRect
		{
			get
			{
				if (  this.ShowIntersectionElement )
				{
					System.Drawing.Rectangle rect = this.ownerTree.RectInsideBorders;
					// The square sits in the bottom-right corner of the area inside the borders,
					// exactly where VScrollRect and HScrollRect stop short of each other.
					System.Drawing.Rectangle rectIntersect = new Rectangle( rect.Right - SystemInformation.VerticalScrollBarWidth, 
						rect.Bottom - SystemInformation.HorizontalScrollBarHeight, 
						SystemInformation.VerticalScrollBarWidth, 
						SystemInformation.HorizontalScrollBarHeight );
			
					return rectIntersect;
				}
                return new Rectangle(0, 0, 0, 0);
			}
		}
		#endregion IntersectionElementRect

	} // ScrollBarControl
}
