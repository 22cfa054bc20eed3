/*
 * Fills the corner square where the vertical and horizontal scroll bars meet. It has no children
 * and paints its background in the system control color, so the gap between the two bars matches
 * standard scroll bar chrome.
 */
using System.Windows.Forms;
using System.Drawing;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// UIElement for the ScrollbarIntersection
	/// </summary>
	public class ScrollbarIntersectionUIElement : UIElement
	{		
		#region ScrollbarIntersectionUIElement
		
		/// <summary>
		/// Intializes and new instance of the ScrollbarIntersectionUIElement.
		/// </summary>
		/// <param name="parent">Parent element.</param>
		public ScrollbarIntersectionUIElement( UIElement parent )	 
			: base( parent )
		{
		}
		#endregion ScrollbarIntersectionUIElement
		
		#region PositionChildElements

		/// <summary>
		/// The element has no child elements
		/// </summary>
		protected override void PositionChildElements()
		{
			
		}
		#endregion PositionChildElements
		
		#region InitAppearance

		/// <summary>
		/// Overide to supply the control color as the back color
		/// </summary>
		/// <param name="appearance">Appearance data which is initialized</param>
		/// <param name="requestedProps">Requested appearanc epropeties</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// The back color is supplied only when it was requested. The BackColor bit is then
			// cleared, marking it as resolved so it is not requested from other appearance sources
			// afterwards.
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0)
			{
				appearance.BackColor = System. Drawing.SystemColors.Control;
				
				// reset the requestedprops flag
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
		}

		#endregion InitAppearance

	}
}
