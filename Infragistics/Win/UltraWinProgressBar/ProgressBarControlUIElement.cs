/*
 * Root element for the UltraProgressBar client area, which draws through the same element the
 * embeddable editor uses in other hosts. It lazily creates one ProgressBarEmbeddableUIElement
 * bound to the control's owner and editor. Each layout pass stretches that element over the area
 * inside the borders.
 */
using System.Drawing;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinProgressBar
{
    /// <summary>
    /// A UIElement derived class which represents the entire UltraProgressBar client area.
    /// </summary>
    public class ProgressBarControlUIElement : ControlUIElementBase
    {
		#region Members

		private ProgressBarEmbeddableUIElement progressBarElement = null;

		#endregion Members 

		#region Constructor
		/// <summary>
		/// Constructor for <see cref="ProgressBarControlUIElement"/>
		/// </summary>
		/// <param name="progress">The owning progress bar.</param>
		public ProgressBarControlUIElement( UltraProgressBar progress) :
			base(progress, (IUltraControl)progress)
        {
		}

		#endregion //Constructor

		#region Properties

		 #region UltraProgressBar

		/// <summary>
		/// Returns the Control associated with this UI Element. 
		/// </summary>
		[ Browsable( false ) ]
		public UltraProgressBar UltraProgressBar
		{
			get { return (UltraProgressBar)this.Control; } 
		} 
	
		#endregion // UltraProgressBar
 
		#region ProgressBarElement
		/// <summary>
		/// Returns the ProgressBarEmbeddableUIElement.
		/// </summary>
		private ProgressBarEmbeddableUIElement ProgressBarElement
		{
			get
			{
				if ( this.progressBarElement == null )
				{
					// Null owner context, no edit elements or reserved space, outer borders drawn,
					// not a tooltip; created once and reused on later layouts.
					this.progressBarElement = new ProgressBarEmbeddableUIElement(this, this.UltraProgressBar.ProgressBarOwner, this.UltraProgressBar.ProgressEditor, null, false, false, true, false);

				}
				return this.progressBarElement;
			}
		}
		#endregion //ProgressBarElement

		#endregion // Properties 
 
		#region Methods

		/// <summary>
		/// Positions the childelements
		/// </summary>
		protected override void PositionChildElements()
		{
			Rectangle rect = this.RectInsideBorders;
		
			// Clearing first keeps the cached element from being added twice across layout passes.
			this.ChildElements.Clear();

			UIElement element = this.ProgressBarElement;
			element.Rect = rect;

			this.ChildElements.Add( element );

		}
		#endregion Methods

    }
}
