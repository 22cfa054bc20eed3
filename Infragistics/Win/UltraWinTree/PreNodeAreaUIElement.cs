/*
 * Draws the area in front of a tree node: it hosts the node's expansion indicator and paints the
 * horizontal connector line that leads to the node. The node is resolved from the element's
 * context, and all color and style settings come from that node's owning control. InitAppearance
 * places the control's connector color in the appearance data, and DrawForeground later reads it
 * back from drawParams to paint the line. The background and border are suppressed, so only the
 * connector and the indicator ever show. In full-row select mode, the element reports the node as
 * its selectable item, so a click here selects the node.
 */
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
    /// UI Element which fronts the node 
    /// </summary>
	public class PreNodeAreaUIElement : UIElement
	{
		/// <summary>
		/// Intializes and new instance of the PreNodeAreaUIElement
		/// </summary>
		/// <param name="parent">Parent geemnt</param>
        public PreNodeAreaUIElement(UIElement parent)
			: base(parent)
		{
		}

		/// <summary>
		/// Overide to get the appearance from Control's NodeConnectorColor
		/// </summary>
		/// <param name="appearance">Appearance data which is initialized</param>
		/// <param name="requestedProps">Requested appearanc epropeties</param>
        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
            // if any value is requested for this element, return the border color for the control
            appearance.BorderColor = this.Node.Control.NodeConnectorColor;
        }

		/// <summary>
		/// Returns the node behind this element
		/// </summary>
		public UltraTreeNode Node
		{
			get
			{
				// The node is found by looking up the element's context rather than a stored
				// field, so the element always reflects whichever node it is currently attached
				// to.
				return (UltraTreeNode)this.GetContext(typeof(UltraTreeNode));
			}
		}

		/// <summary>
		/// Overridden from Infragistics.Shared.ISelectableItem, returns the Node if the control is in full row select mode
		/// </summary>
		public override Infragistics.Shared.ISelectableItem SelectableItem
		{
			get
			{
                UltraTree tree = this.Control as UltraTree;

                // Returning null outside full-row select mode means a click on this area does not
                // select anything.
                return tree.IsInFullRowSelectMode
                    ? this.Node
                    : null;
            }
		}

		#region Position/Calc Child Elemenets

		/// <summary>
		/// places the expansion indicator in the middle of the pre node area
		/// </summary>
		protected override void PositionChildElements()
		{
            // return if we dont have expansion indicator
			if ( !this.Node.HasExpansionIndicator )
			{
                // clear the child elements
				if ( this.childElementsCollection != null && this.childElementsCollection.Count > 0 )
					this.childElementsCollection.Clear();
			
				// Returning after clearing means a node without an indicator never keeps a
				// leftover indicator element from an earlier layout.
				return;
			}

			// An existing indicator is reused when possible, so repeated layout passes do not
			// create a new element each time.
			ExpansionIndicatorUIElement youCameFromAnExpansionIndicator = null;

			if ( this.childElementsCollection != null && this.childElementsCollection.Count > 0 )
			{
				// The indicator is taken from the previous child list by its type, so any other
				// child types in that list are ignored here.
				youCameFromAnExpansionIndicator = 
					(ExpansionIndicatorUIElement)UIElement.ExtractExistingElement( childElementsCollection, typeof(ExpansionIndicatorUIElement), false );
			}
					
			// A new indicator is created and added only on the first layout pass, or after the
			// indicator was cleared when the node had none.
			if ( youCameFromAnExpansionIndicator == null )
			{
				youCameFromAnExpansionIndicator = new ExpansionIndicatorUIElement( this );
				this.ChildElements.Add( youCameFromAnExpansionIndicator );
			}

			// position the element

			Rectangle r = this.rectValue;

			// The indicator is centered horizontally and pushed down one pixel from vertical
			// center. For example, with a rect at 0,0 sized 20x18 and an indicator size of 9, x =
			// 0 + 10 - 4 = 6 and y = 0 + 1 + 9/2 = 5.
			youCameFromAnExpansionIndicator.Rect = new Rectangle( r.Left + r.Width / 2 - UltraTreeNode.ExpansionIndicatorSize / 2, 
				r.Top + 1 + ( r.Height - UltraTreeNode.ExpansionIndicatorSize ) / 2,
				UltraTreeNode.ExpansionIndicatorSize,
				UltraTreeNode.ExpansionIndicatorSize);
		}
		#endregion

		#region Draw Methods

		/// <summary>
		/// The background does not get drawn
		/// </summary>
		/// <param name="drawParams">UIElementDrawParams to do the drawing with</param>
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
		}

		/// <summary>
		/// The background does not get drawn
		/// </summary>
		/// <param name="drawParams">UIElementDrawParams to do the drawing with</param>
		protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
		{
		}


		/// <summary>
		/// Called to draw any foreground elements or effects
		/// </summary>
		/// <param name="drawParams">UIElementDrawParams to do the drawing with</param>
		protected override void DrawForeground(ref UIElementDrawParams drawParams)
		{
            // do nothing if we are not supposed to paint the lines
            if ( !this.Node.Control.ShowLines )
                return;

			// skip if element isnt in invalid area
            if (!drawParams.InvalidRect.IntersectsWith(this.rectValue))
				return;

			Rectangle rectClient = this.rectValue;

			// The "+1" rounds the midpoint down toward the bottom. For example, Top 0 and Bottom
			// 18 give 19/2 = 9.
			int midHeight = ( rectClient.Top + rectClient.Bottom + 1 ) / 2;

			UltraTreeNode Node = this.Node;

			// The line starts at the horizontal center. When an indicator is present, it starts
			// half an indicator further right, at the indicator's right edge, so the line does not
			// run through the box.
			int midWidth = rectClient.Left + rectClient.Width / 2;

			if ( this.Node.HasExpansionIndicator )
				midWidth += UltraTreeNode.ExpansionIndicatorSize / 2;

			rectClient.X = midWidth;

            // The width runs from the line's start to the element's right edge inclusive, so the
            // connector reaches the node beside it.
            rectClient.Width = 1 + this.Rect.Right - rectClient.Left;
			rectClient.Y = midHeight;
			// A one-pixel-high rect drawn with only the top border side yields a single horizontal
			// line.
			rectClient.Height = 1;
			
			// paint the top edge only
			System.Windows.Forms.Border3DSide borderSides = Border3DSide.Top;
			UIElementBorderStyle newBorderStyle = ( this.Node.Control.NodeConnectorBorderStyle );

			// The soft border styles use a two-pixel line. InsetSoft adds the bottom edge one
			// pixel below the center, while RaisedSoft shifts up one pixel first, so its pair sits
			// over and on the center row.
			switch (newBorderStyle)
			{
				case UIElementBorderStyle.InsetSoft:
					rectClient.Height += 1;
					borderSides |= Border3DSide.Bottom;

					break;

				case UIElementBorderStyle.RaisedSoft:
					rectClient.Y -= 1;
					rectClient.Height += 1;
					borderSides |= Border3DSide.Bottom;

					break;
			}

			// The color is the NodeConnectorColor that InitAppearance placed into the appearance
			// data.
			drawParams.DrawBorders( this.Node.Control.NodeConnectorBorderStyle, 
									borderSides,
									drawParams.AppearanceData.BorderColor,
									rectClient,
									drawParams.InvalidRect
									);

        }
		#endregion

		#region Border Styles and Border Sides
		/// <summary>
		/// Returns no border style
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				// With no border style and no border sides, the element draws no outline, and the
				// connector is the only line this element paints.
				return UIElementBorderStyle.None;
			}
            
		}


		/// <summary>
		/// Returns no border sides
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{
				return 0;
			}
		}
		#endregion

	}


}
