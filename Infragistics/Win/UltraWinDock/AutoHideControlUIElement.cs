/*
 * Lays out the auto-hide control's element tree, which is a single splitter bar on the edge facing
 * away from the tab area. Each layout pass takes the old children and reuses the old splitter when
 * its orientation still matches. It places the splitter from the tab area's Dock and the manager's
 * splitter width. Nothing is added when no pane is shown, no manager exists or the splitter width
 * is 0.
 */
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// UIElement that is associated with the AutoHideControl class
	/// </summary>
	public class AutoHideControlUIElement : ControlUIElementBase
    {		
        #region Constructor
		/// <summary>
		/// Initializes a new instance of the <see cref="AutoHideControlUIElement"/> class.
		/// </summary>
		/// <param name="control">The associated AutoHideControl.</param>
		/// <param name="manager">The owning dock manager.</param>
		public AutoHideControlUIElement( AutoHideControl control, UltraDockManager manager )
			: base( control, manager )
		{            
		}

		#endregion //Constructor

        #region Private/Internal Properties
		
        /// <summary>
        /// Returns the manager associated with the control
        /// </summary>
        public UltraDockManager Manager
        {
            get { return this.UltraControl as UltraDockManager; }
        }

		internal AutoHideControl AutoHideControl
		{
			get
			{
				return this.Control as AutoHideControl;
			}
		}

        #endregion // Private/Internal vars

        #region Base Class Overrides

        #region PositionChildElements
		/// <summary>
		/// Called to position the child elements within this element.
		/// </summary>
		protected override void PositionChildElements() 
		{
			// The old children are kept for reuse, and the collection is nulled so ChildElements
			// starts empty for this pass.
			UIElementsCollection deletedElements = this.ChildElements;
			this.childElementsCollection = null;
            DockableControlPane pane = this.AutoHideControl.FlyoutPane;

			// just in case
			//
			if (pane != null && this.Manager != null)
			{
				// main size bounds			
				Rectangle rect = this.RectInsideBorders;
				this.PositionMainElement(ref rect, pane, deletedElements);				
			}
		}

		#endregion // PositionChildElements
		
		#region PositionMainElement
		private void PositionMainElement( ref Rectangle rect, DockableControlPane pane, UIElementsCollection deletedElements)
		{			
			// The splitter thickness comes from the pane's own manager.
			int splitterBarWidth = pane.Manager.SplitterBarWidth;

			// A width of 0 leaves the element with no children at all.
			if (splitterBarWidth == 0)
				return;

			// get the splitter bar
			//
			bool isVertical = this.AutoHideControl.IsVertical;
			

			// A reused splitter is kept only when its orientation matches the current edge;
			// otherwise a new one is made.
			AutoHideSplitterUIElement splitter = Infragistics.Win.UIElement.ExtractExistingElement(
				deletedElements, typeof( AutoHideSplitterUIElement ), true ) as AutoHideSplitterUIElement;
			
			// may be no splitter bar yet so initialize
			//
			if ( null == splitter || splitter.IsVerticalSplitterBar != isVertical )
				splitter = new AutoHideSplitterUIElement( this, isVertical );

			Point location;
			Size size			= new Size( splitterBarWidth, splitterBarWidth );

			// Example for Left with rect (0,0,200,400) and width 4: the splitter gets
			// (196,0,4,400) and rect shrinks to (0,0,196,400). This matches the strip
			// DisplayRectangle cuts off.
			switch (this.AutoHideControl.TabArea.Dock)
			{
				case DockStyle.Bottom:
					location = rect.Location;

					size.Width = rect.Width;
					rect.Height -= splitterBarWidth;
					rect.Y += splitterBarWidth;
					
					break;
				case DockStyle.Left:
					location = new Point( ( rect.Right - splitterBarWidth ), rect.Y );
					size.Height = rect.Height;
					rect.Width -= splitterBarWidth;
					break;
				case DockStyle.Right:
					location = rect.Location;
					size.Height = rect.Height;
					rect.Width -= splitterBarWidth;
					rect.X += splitterBarWidth;
					break;

				case DockStyle.Top :
				default:
					location = new Point( rect.Location.X, ( rect.Bottom - splitterBarWidth ) );
					size.Width = rect.Width;
					rect.Height -= splitterBarWidth;
					break;
			}

			// The splitter is the only child added on each pass.
			splitter.Rect = new Rectangle( location, size );
			this.ChildElements.Add( splitter );
		}
		#endregion // PositionMainElement

        #endregion // Base Class Overrides
     }
}
