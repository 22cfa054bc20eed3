/*
 * Root UI element of an UnpinnedTabArea. It takes its border style and appearance from the dock
 * manager when one is present. During layout it places one TabGroupUIElement per tab group, one
 * after another along the strip, starting where the manager's inner tab-area bounds begin. Child
 * elements from the previous layout are reused instead of recreated.
 */
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// UIElement associated with the <see cref="UnpinnedTabArea"/> control
	/// </summary>
	/// <seealso cref="UnpinnedTabArea"/>
	public class UnpinnedTabAreaUIElement : ControlUIElementBase
	{

		/// <summary>
		/// Initializes a new instance of the UnpinnedTabAreaUIElement class.
		/// </summary>
		/// <param name="control">The associated <see cref="UnpinnedTabArea"/></param>
		/// <param name="dockManager">The dock manager control instance</param>
		public UnpinnedTabAreaUIElement( UnpinnedTabArea control, UltraDockManager dockManager) : 
			base( control, dockManager )
		{
		}

		/// <summary>
		/// Returns the associated <see cref="UltraDockManager"/>.
		/// </summary>
		public UltraDockManager Manager
		{
			// Null when the element's control is not owned by an UltraDockManager. BorderStyle and
			// InitAppearance both handle that case.
			get { return this.UltraControl as UltraDockManager; }
		}

		/// <summary>
		/// Returns the <see cref="UnpinnedTabArea"/> that is associated with this <see cref="UIElement"/>.
		/// </summary>
		public UnpinnedTabArea TabArea
		{
			get { return (UnpinnedTabArea)this.Control; }
		}

		/// <summary>
		/// Determines the border style to use.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get 
			{
				UltraDockManager manager = this.Manager;
				if ( null == manager )
					return UIElementBorderStyle.None;
				return this.Manager.BorderStyleUnpinnedTabAreaResolved; 
			}
		}

		/// <summary>
		/// Initializes the appearance of the unpinned tab area.
		/// </summary>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// The manager contributes appearance values first, and the base implementation then
			// fills in what remains.
			UltraDockManager manager = this.Manager;
			if ( null != manager )
				manager.InitAppearance_UnpinnedTabArea( ref appearance, ref requestedProps );

			base.InitAppearance( ref appearance, ref requestedProps );
		}

		/// <summary>
		/// Called when we need to position our child elements
		/// </summary>
		protected override void PositionChildElements()
		{
			// The old children are kept in a local and the field is cleared, so ChildElements
			// starts empty. ExtractExistingElement then takes reusable TabGroupUIElements out of
			// the old list.
			UIElementsCollection childElements = this.ChildElements;
			this.childElementsCollection = null;

			Rectangle remainingRect = this.RectInsideBorders;
			// Right- and bottom-docked strips move their content by EdgePadding. Left- and
			// top-docked strips leave that padding on the far side.
			if ( this.TabArea.Dock == DockStyle.Right )
				remainingRect.Offset( UnpinnedTabArea.EdgePadding, 0 );
			else if ( this.TabArea.Dock == DockStyle.Bottom )
				remainingRect.Offset( 0, UnpinnedTabArea.EdgePadding );

			bool verticalTabs = this.TabArea.IsVertical;

			// Content starts level with the manager's inner bounds along the strip and gets
			// shorter by the same amount. For example, inner.Top 30 with control Top 0 moves a
			// vertical strip's groups down 30 pixels and reduces the usable height by 30.
			Rectangle inner = null != this.Manager ? this.Manager.InnerUnpinnedTabAreaBounds : this.Control.Bounds;

			Point pt;
			if ( verticalTabs )
				pt = new Point(0, inner.Top - this.Control.Top);
			else
				pt = new Point(inner.Left - this.Control.Left, 0);
			if ( !pt.IsEmpty )
			{
				remainingRect.Offset(pt);
				remainingRect.Width -= pt.X;
				remainingRect.Height -= pt.Y;
			}

			foreach (UnpinnedTabInfo tabGroup in this.TabArea.TabGroups)
			{
				// Placement stops once the remaining length is used up. Any groups left over get
				// no element.
				if (remainingRect.Width <= 0 || remainingRect.Height <= 0)
					break;

				TabGroupUIElement tgUIElem = ExtractExistingElement( childElements, typeof(TabGroupUIElement), true ) as TabGroupUIElement;
				if ( null == tgUIElem )
					tgUIElem = new TabGroupUIElement( this, tabGroup );
				else
					tgUIElem.TabInfo = tabGroup;


				// Each group is given exactly its required size, and that size is also stored as
				// its AvailableSize.
				Size tabGroupSize = tabGroup.GetRequiredSize();
				tabGroup.AvailableSize = tabGroupSize;
				tgUIElem.Rect = new Rectangle( remainingRect.Location, tabGroupSize);
				this.ChildElements.Add( tgUIElem );
				if ( verticalTabs )
				{
					// The next group starts after this one plus TabSpacing. For example, a group
					// 80 pixels tall moves the next group down 91 pixels.
					remainingRect.Y += ( tabGroupSize.Height + UnpinnedTabArea.TabSpacing );
					remainingRect.Height -= ( tabGroupSize.Height + UnpinnedTabArea.TabSpacing );
				}
				else
				{
					remainingRect.X += ( tabGroupSize.Width + UnpinnedTabArea.TabSpacing );
					remainingRect.Width -= ( tabGroupSize.Width + UnpinnedTabArea.TabSpacing );
				}
			}
		}

	}
}
