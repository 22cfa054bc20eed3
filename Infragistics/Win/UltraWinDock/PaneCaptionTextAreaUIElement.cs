/*
 * Shows a pane caption's image and text, and gives it a hover tooltip. On hover, the pane's
 * ToolTipCaption is shown if it is set; otherwise the full caption text is shown, but only when
 * fewer characters were rendered than the text holds. The constructor turns on character tracking
 * in the text child, which makes that count available. Leaving the element closes the tooltip.
 * While the pane is not parented in the dock manager, the image and text are not drawn.
 */
using Infragistics.Win;


using Infragistics.Win.UltraWinDock.AutoHide;


namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// The element that displays the text and image of a <see cref="PaneCaptionUIElement"/>.
	/// Each element has an associated <see cref="DockablePaneBase"/> that determines its visual 
	/// appearance and behavior.
	/// </summary>
	public class PaneCaptionTextAreaUIElement : ImageAndTextUIElementEx
	{
		#region Constructor

		/// <summary>
		/// Constructor used for the <see cref="PaneCaptionTextAreaUIElement"/>.
		/// </summary>
		/// <param name="parent">The parent of this element.</param>
		public PaneCaptionTextAreaUIElement( PaneCaptionUIElement parent ) : base( parent )
		{
			// Support tooltips on a pane caption
			//
			this.TextElement.TrackCharactersRendered = true;
		}

		#endregion Constructor

		#region DockManager
		private UltraDockManager DockManager
		{
			// Null when the owning control is not an UltraDockManager; every member that uses it
			// checks for that first.
			get { return this.ControlElement.UltraControl as UltraDockManager; }
		}
		#endregion DockManager

		#region WantsMouseHoverNotification

		/// <summary>
		/// Called when the element wants to be entered into the list of elements that will recieve mouse hover messages. Default is false.
		/// </summary>
		protected override bool WantsMouseHoverNotification
		{
			get
			{
				// Opts in to hover messages, which OnMouseHover needs to show the tooltip.
				return true;
			}
		}

		#endregion WantsMouseHoverNotification

		#region Pane

		private DockablePaneBase Pane
		{
			get { return this.GetContext( typeof(DockablePaneBase), true ) as DockablePaneBase; }
		}

		#endregion Pane

		#region OnMouseHover

		/// <summary>
		/// Called when the mouse hovers over an element.
		/// </summary>
		protected override void OnMouseHover()
		{
			UltraDockManager dockManager = this.DockManager;
			DockablePaneBase pane = this.Pane;
			if ( null != dockManager && null != pane )
			{
				// Setup the tooltip. Priority is for an instance Pane tooltip,
				// and if not available reside within the text element. Only
				// display the tooltip if the character rendered do not cover
				// the text length.
				//
				string tooltip = pane.ToolTipCaption;

				if ( null == tooltip || tooltip.Length == 0 )
				{
					TextUIElementBase textElem = this.TextElement;
					// Example: with no ToolTipCaption and a 17-character text of which only 10
					// fit, the tooltip becomes the full text. If all 17 fit, the tooltip stays
					// null or empty.
					if ( null != textElem.Text && 
						textElem.Text.Length > textElem.CharactersRendered )
						tooltip = textElem.Text;
				}

				// Called even when no tooltip text was found, so the dock manager receives the
				// empty value too.
				dockManager.InternalShowToolTip( this, tooltip, true );
			}
			base.OnMouseHover();
		}

		#endregion OnMouseHover

		#region OnMouseLeave

		// Keep track of mousing off of a pane caption element.
		//
		/// <summary>
		/// Called when the mouse leaves this element.
		/// </summary>
		protected override void OnMouseLeave()
		{
			UltraDockManager dockManager = this.DockManager;
			if ( null != dockManager )
				dockManager.InternalCloseToolTip();
			base.OnMouseLeave();
		}

		#endregion OnMouseLeave

		#region DrawChildElements

		/// <summary>
		/// Overridden so nothing is drawn while the pane is not parented in the dock manager.
		/// </summary>
		/// <param name="drawParams">Parameters used to draw the element.</param>
		protected override void DrawChildElements(ref UIElementDrawParams drawParams)
		{
			// Drawing is skipped only when a dock manager exists and reports the pane as not
			// parented in it; with no dock manager, the normal drawing runs.
			if ( null != this.DockManager && false == this.DockManager.IsPaneParentedInDockManager( this.Pane ) )
				return;

			// default rendering
			base.DrawChildElements( ref drawParams );
		}

		#endregion DrawChildElements
	}
}
