/*
 * The check box drawn for a node. A click raises BeforeCheck with a proposed new value that
 * handlers may cancel or replace. It then applies the resulting value to both the element and the
 * node, and raises AfterCheck. Focus, back color and background image drawing are turned off.
 */
using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;

namespace Infragistics.Win.UltraWinTree
{
    /// <summary>
	/// UI Element for node check boxes.
	/// </summary>
	public class NodeCheckBoxUIElement : CheckBoxUIElement
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="parent">UIElement</param>
		internal NodeCheckBoxUIElement( UIElement parent ) : 
			base( parent )
		{
			// Align to middle
			//
			this.CheckAlign = ContentAlignment.MiddleCenter;
		}

		/// <summary>
		/// Called when the control is clicked on by the user
		/// </summary>
		protected override void OnClick()
		{
			// BeforeCheck is raised with NewValue preset to the node's proposed next state. A
			// handler can change it or cancel.
			if ( this.Control != null )
			{
				// Fire an event
				//
                BeforeCheckEventArgs e = new BeforeCheckEventArgs(this.Node);
				e.NewValue = this.Node.NewCheckValue;
				((UltraTree)this.Control).RaiseTreeEvent( TreeEventIds.BeforeCheck, e );
				// Cancelling skips the rest of the method, so AfterCheck is not raised either.
				if ( e.Cancel )
					return;
				// Whatever value the handler left is written to both the element and the node,
				// which keeps them in step.
				this.CheckState = e.NewValue;
				this.Node.SetCheckStateInternal( e.NewValue );

				// The base click handling runs only when the handler kept the proposed value.
				if ( e.NewValue == this.Node.NewCheckValue )
				{
					base.OnClick();
				}
			}

			// Fire an event
			//
			if ( this.Control != null )
			{
				// AfterCheck follows every click that was not cancelled, whatever value was
				// applied.
				NodeEventArgs e = new NodeEventArgs(this.Node);
                ((UltraTree)this.Control).RaiseTreeEvent(TreeEventIds.AfterCheck, e);
			}
		}

		/// <summary>
		/// Turns off focus rendering.
		/// </summary>
		/// <param name="drawParames">UIElementDrawParams</param>
		protected override void DrawFocus( ref UIElementDrawParams drawParames )
		{
		}

		/// <summary>
		/// Returns the NodeElement node reference
		/// </summary>
		public UltraTreeNode Node
		{
			get
			{
				// The node is found through the element's context chain.
				return (UltraTreeNode)this.GetContext(typeof(UltraTreeNode));
			}
		}

        /// <summary>
        /// Not Used
        /// </summary>
        /// <param name="drawParams">UIElementDrawParams</param>
        protected override void DrawBackColor( ref UIElementDrawParams drawParams )
        {
        }

        /// <summary>
        /// Not Used
        /// </summary>
        /// <param name="drawParams">UIElementDrawParams</param>
        protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
        {
        }

		internal void InvokeClick()
		{
			// Lets internal callers run the same before and after check sequence as a mouse click.
			this.OnClick();
		}

	}
}
