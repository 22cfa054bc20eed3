/*
 * Represents one tab for a pane and reads its text, tooltip, width and appearance live from that
 * pane. Its key is the pane's InternalIdString, the value DockTabInfoBase matches on in
 * PaneFromTab and TabFromPane. Visibility and appearance are delegated to the owning
 * DockTabInfoBase when the tab belongs to one, and fall back to defaults otherwise.
 */
using System;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock 
{
	/// <summary>
	///  Represents an individual tab
	/// </summary>
	public class DockTabItem : TabItemBase
	{
		#region Private Vars

		private DockablePaneBase pane = null;
		/// <summary>
		/// Set at construction and read only through IsPrimary.
		/// </summary>
		private bool primary = true;

		#endregion Private Vars

		#region Constructor
		
		/// <summary>
		/// The key passed to the base is the pane's id, which links this tab back to its pane.
		/// </summary>
		internal DockTabItem(DockablePaneBase pane, bool primary)
            :base( pane.InternalIdString, pane.TextTab )
		{
			if ( null == pane )
                throw new ArgumentNullException( Shared.ResourceStrings.GetString("LE_V2_Exception_17") );
			
			this.pane = pane;
			this.primary = primary;
		}		

		#endregion Constructor

        #region Base Class Overrides
		
		#region Public Properties

        /// <summary>
        /// Gets whether the tab is visible
        /// </summary>
        public override bool Visible
        {
            get
            {
				// A tab not owned by a DockTabInfoBase is always visible; otherwise the tab info
				// decides, for example by unpinned or closed state.
				DockTabInfoBase tabInfo = this.TabInfo as DockTabInfoBase;
				if (null == tabInfo)
					return true;				

				return tabInfo.IsTabVisible ( this.Pane );
            }
            
        }

		/// <summary>
		/// The pane that this tab represents.
		/// </summary>
		public DockablePaneBase Pane
		{
			get { return this.pane; }
		}

		/// <summary>
		/// Overridden. Returns the text associated with the tab.
		/// </summary>
		public override string Text
		{
			get
			{
                // Reads TextTabResolved on every get rather than the TextTab given to the base
                // constructor, so later text changes show up.
                return this.Pane.TextTabResolved;
            }
		}

		/// <summary>
		/// Overridden. Returns the ToolTip text which is supplied when hovering over the pane.
		/// </summary>
		/// <remarks>
        /// <p class="body">The property will use the pane's caption ToolTip if the ToolTipTab is null.  If the ToolTipTab is not null, the pane's ToolTipTab text will be the ToolTip.</p>
		/// </remarks>
		public override string ToolTip
		{
			get 
			{ 
				// Only null falls back to the caption tooltip; an empty ToolTipTab is returned as
				// it is.
				if (this.Pane.ToolTipTab == null)
					return this.Pane.ToolTipCaption;
				else
					return this.Pane.ToolTipTab;
			}			
		}

		/// <summary>
		/// Overridden. 
		/// </summary>
		/// <param name="tabState">Tab state for which to resolve the tab's appearance.</param>
		/// <param name="appearance">Appearance of the tab that needs to be resolved.</param>
		/// <param name="requestedProps">Bit flags which request for propety resolution.</param>
		public override void ResolveAppearance(TabState tabState, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Resolution goes through the tab info, so docked and unpinned tabs resolve appearance
			// from the pane's caption settings.
			DockTabInfoBase tabInfo = this.TabInfo as DockTabInfoBase;
			if (null != tabInfo)
				tabInfo.ResolveTabAppearance( this.Pane, tabState, ref appearance, ref requestedProps );
			else
				base.ResolveAppearance (tabState, ref appearance, ref requestedProps);
		}

		/// <summary>
		/// Overridden. Returns tab's width.
		/// </summary>
		/// <remarks>
		/// <p class="body">This method is used internally.</p>
		/// <p class="body">This method is called when the manager's <see cref="Infragistics.Win.UltraWinTabs.TabManager.Sizing"/> is <see cref="Infragistics.Win.UltraWinTabs.TabSizing.SizeToContent"/> or <see cref="Infragistics.Win.UltraWinTabs.TabSizing.SizeToContentFill"/> and it needs to determine the width of the tab.</p>
		/// </remarks>
		public override int TabWidth
		{
			get{ return this.Pane.SettingsResolved.TabWidth; }
		}

		/// <summary>
		/// Overridden.
		/// </summary>
		/// <returns>An array of objects. Returns the pane as the alternate context.</returns>
		protected override object[] AlternateContext
		{
			get 
			{
				// A new one-element array holding the pane is built on each get.
				return new object[] { this.Pane };
			}		
		}

		#endregion //Public Properties

		#endregion //Base Class Overrides

		#region Internal Properties

		internal bool IsPrimary
		{
			get { return primary; }
		}

		#endregion Internal Properties
	}
}
