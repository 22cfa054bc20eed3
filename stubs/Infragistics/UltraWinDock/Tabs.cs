// Stands in for the tab framework the dock manager's tab groups are built on: a tab info holding
// its tabs, settings and selection and laying the tabs out along a strip, the tab item and its element.
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTabs
{
	public class TabItemBase
	{
		private string key, text;
		private TabInfo tabInfo;

		public TabItemBase( string key, string text )
		{
			this.key = key;
			this.text = text;
		}

		public string Key { get { return this.key; } }

		public virtual string Text { get { return this.text; } }

		public virtual string ToolTip { get { return null; } }

		public virtual bool Visible { get { return true; } }

		// A width above zero fixes the tab's width; otherwise the text decides it.
		public virtual int TabWidth { get { return TabSettings.TabWidthDefault; } }

		public TabInfo TabInfo
		{
			get { return this.tabInfo; }
			internal set { this.tabInfo = value; }
		}

		// Objects an element of this tab reports as its context besides the tab itself.
		protected virtual object[] AlternateContext { get { return new object[0]; } }

		internal object[] InternalAlternateContext { get { return this.AlternateContext; } }

		public virtual void ResolveAppearance( TabState tabState, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			TabSettings settings = this.tabInfo != null ? this.tabInfo.Settings : null;
			if ( settings == null )
				return;
			if ( ( tabState & TabState.Selected ) != 0 && settings.HasSelectedTabAppearance )
				AppearanceData.MergeAppearance( ref appearance, settings.SelectedTabAppearance.Data, ref requestedProps );
			if ( ( tabState & TabState.Highlighted ) != 0 && settings.HasHotTrackTabAppearance )
				AppearanceData.MergeAppearance( ref appearance, settings.HotTrackTabAppearance.Data, ref requestedProps );
			if ( settings.HasTabAppearance )
				AppearanceData.MergeAppearance( ref appearance, settings.TabAppearance.Data, ref requestedProps );
		}
	}

	public class TabsCollection : IEnumerable
	{
		private ArrayList list = new ArrayList();
		private TabInfo owner;

		internal TabsCollection( TabInfo owner )
		{
			this.owner = owner;
		}

		public int Count { get { return this.list.Count; } }

		public bool Contains( TabItemBase tab )
		{
			return this.list.Contains( tab );
		}

		public void Add( TabItemBase tab )
		{
			this.Insert( tab, this.list.Count );
		}

		public void Insert( TabItemBase tab, int index )
		{
			this.list.Insert( Math.Max( 0, Math.Min( index, this.list.Count ) ), tab );
			tab.TabInfo = this.owner;
			this.owner.OnTabsChanged();
		}

		public void Remove( TabItemBase tab )
		{
			if ( !this.list.Contains( tab ) )
				return;
			this.list.Remove( tab );
			if ( tab.TabInfo == this.owner )
				tab.TabInfo = null;
			if ( this.owner.SelectedTab == tab )
				this.owner.SelectedTab = null;
			this.owner.OnTabsChanged();
		}

		public IEnumerator GetEnumerator()
		{
			return this.list.GetEnumerator();
		}
	}

	public abstract class TabInfo : KeyedSubObjectBase
	{
		private TabsCollection tabs;
		private TabSettings settings;
		private TabItemBase selectedTab, hotTab;
		private Size availableSize;
		private Control associatedControl;

		protected TabInfo( string key ) : base( key )
		{
			this.tabs = new TabsCollection( this );
		}

		public TabsCollection Tabs { get { return this.tabs; } }

		public TabSettings Settings
		{
			get
			{
				if ( this.settings == null )
					this.Settings = new TabSettings();
				return this.settings;
			}
			set
			{
				if ( this.settings != null )
					this.settings.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
				this.settings = value;
				if ( value != null )
					value.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				this.NotifyPropChange( TabPropertyIds.Appearances );
			}
		}

		public TabItemBase SelectedTab
		{
			get { return this.selectedTab; }
			set
			{
				if ( value == this.selectedTab )
					return;
				this.selectedTab = value;
				this.NotifyPropChange( TabPropertyIds.SelectedTabAppearance );
			}
		}

		internal TabItemBase HotTab { get { return this.hotTab; } }

		public Size AvailableSize
		{
			get { return this.availableSize; }
			set { this.availableSize = value; }
		}

		public Control AssociatedControl
		{
			get { return this.associatedControl; }
			set { this.associatedControl = value; }
		}

		internal void OnTabsChanged()
		{
			this.NotifyPropChange( TabPropertyIds.TabSizing );
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( propChange.PropId, propChange );
		}

		#region Layout

		private Font Font
		{
			get { return this.associatedControl != null ? this.associatedControl.Font : Control.DefaultFont; }
		}

		private bool Vertical
		{
			get { return this.Settings.TabLocation == TabLocation.Left || this.Settings.TabLocation == TabLocation.Right; }
		}

		// The thickness of the tab strip: the set tab height, else a text line with padding.
		public int GetRequiredExtent()
		{
			if ( this.Settings.TabHeight > 0 )
				return this.Settings.TabHeight;
			return this.Font.Height + 2 * this.Settings.Padding.Height + 6;
		}

		private int GetTabLength( TabItemBase tab )
		{
			if ( tab.TabWidth > 0 )
				return tab.TabWidth;
			return TextRenderer.MeasureText( tab.Text ?? string.Empty, this.Font ).Width + 2 * this.Settings.Padding.Width + 8;
		}

		// The size the visible tabs need in a row along the strip.
		public Size GetRequiredSize()
		{
			int length = 0;
			foreach ( TabItemBase tab in this.tabs )
			{
				if ( tab.Visible )
					length += this.GetTabLength( tab );
			}
			return this.Vertical ? new Size( this.GetRequiredExtent(), length ) : new Size( length, this.GetRequiredExtent() );
		}

		// The rectangle of each visible tab in the strip, shrunk evenly when they do not all fit.
		internal Hashtable GetTabRects( Rectangle strip )
		{
			Hashtable rects = new Hashtable();
			bool vertical = this.Vertical;
			int available = vertical ? strip.Height : strip.Width;
			int required = vertical ? this.GetRequiredSize().Height : this.GetRequiredSize().Width;
			int position = vertical ? strip.Y : strip.X;
			foreach ( TabItemBase tab in this.tabs )
			{
				if ( !tab.Visible )
					continue;
				int length = this.GetTabLength( tab );
				if ( required > available && required > 0 )
					length = length * available / required;
				rects[tab] = vertical ? new Rectangle( strip.X, position, strip.Width, length ) : new Rectangle( position, strip.Y, length, strip.Height );
				position += length;
			}
			return rects;
		}

		#endregion

		#region Notifications from the tab elements

		public virtual void ResolveTabItemAreaAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.Settings.HasTabAreaAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.Settings.TabAreaAppearance.Data, ref requestedProps );
		}

		protected abstract void ResolveScrollButtonAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps );

		protected abstract ColorMap[] GetImageColorMapTable( TabItemBase tab, object appearanceImage );

		protected virtual void TabClick( TabItemBase tab )
		{
			this.SelectedTab = tab;
		}

		protected virtual void AutoSelectTab( TabItemBase tab )
		{
			this.SelectedTab = tab;
		}

		protected virtual void DoubleClickTab( UIElement element, TabItemBase tab )
		{
			this.SelectedTab = tab;
		}

		// True keeps the tab from being clicked; the base lets every press through.
		protected virtual bool AfterMouseDownTab( UIElement element, TabItemBase tab, MouseEventArgs e )
		{
			return e.Button != MouseButtons.Left;
		}

		protected virtual void MouseEnterTab( TabItemBase tab )
		{
			this.hotTab = tab;
		}

		protected virtual void MouseLeaveTab( TabItemBase tab )
		{
			if ( this.hotTab == tab )
				this.hotTab = null;
		}

		protected virtual void MouseHoverTab( UIElement element, TabItemBase tab, bool isAllTextRendered )
		{
			if ( this.Settings.AutoSelectResolved == DefaultableBoolean.True )
				this.AutoSelectTab( tab );
		}

		internal void OnTabClick( TabItemBase tab ) { this.TabClick( tab ); }

		internal void OnDoubleClickTab( UIElement element, TabItemBase tab ) { this.DoubleClickTab( element, tab ); }

		internal bool OnAfterMouseDownTab( UIElement element, TabItemBase tab, MouseEventArgs e ) { return this.AfterMouseDownTab( element, tab, e ); }

		internal void OnMouseEnterTab( TabItemBase tab ) { this.MouseEnterTab( tab ); }

		internal void OnMouseLeaveTab( TabItemBase tab ) { this.MouseLeaveTab( tab ); }

		internal void OnMouseHoverTab( UIElement element, TabItemBase tab, bool isAllTextRendered ) { this.MouseHoverTab( element, tab, isAllTextRendered ); }

		#endregion
	}

	// One tab of a strip: its text on a back colour, raised when selected; a click goes to its tab info.
	public class TabItemUIElement : UIElement
	{
		private TabItemBase tab;
		private bool clickCancelled;

		public TabItemUIElement( UIElement parent, TabItemBase tab ) : base( parent )
		{
			this.Tab = tab;
		}

		public TabItemBase Tab
		{
			get { return this.tab; }
			set
			{
				this.tab = value;
				this.PrimaryContext = value;
			}
		}

		private TabState State
		{
			get
			{
				TabState state = TabState.Normal;
				TabInfo info = this.tab.TabInfo;
				if ( info != null && info.SelectedTab == this.tab )
					state |= TabState.Selected;
				if ( info != null && info.HotTab == this.tab && info.Settings.HotTracking )
					state |= TabState.Highlighted;
				return state;
			}
		}

		public override object GetContext( Type type, bool checkParentElementContexts )
		{
			if ( type != null && this.tab != null )
			{
				foreach ( object context in this.tab.InternalAlternateContext )
				{
					if ( type.IsInstanceOfType( context ) )
						return context;
				}
			}
			return base.GetContext( type, checkParentElementContexts );
		}

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.Solid; } }

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			TabState state = this.State;
			this.tab.ResolveAppearance( state, ref appearance, ref requestedProps );
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
			{
				appearance.BackColor = ( state & TabState.Selected ) != 0 ? SystemColors.Window : SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
			if ( ( requestedProps & AppearancePropFlags.BorderColor ) != 0 )
			{
				appearance.BorderColor = SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Color color = drawParams.AppearanceData.ForeColor.IsEmpty ? SystemColors.ControlText : drawParams.AppearanceData.ForeColor;
			Font font = this.Control != null ? this.Control.Font : Control.DefaultFont;
			TextRenderer.DrawText( drawParams.Graphics, this.tab.Text, font, this.RectInsideBorders, color,
				TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.SingleLine );
		}

		protected override bool WantsMouseHoverNotification { get { return true; } }

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			TabInfo info = this.tab.TabInfo;
			this.clickCancelled = info == null || info.OnAfterMouseDownTab( this, this.tab, e );
			return true;
		}

		protected override void OnClick()
		{
			TabInfo info = this.tab.TabInfo;
			if ( info != null && !this.clickCancelled )
				info.OnTabClick( this.tab );
		}

		protected override void OnDoubleClick( bool adjustableArea )
		{
			if ( this.tab.TabInfo != null )
				this.tab.TabInfo.OnDoubleClickTab( this, this.tab );
		}

		protected override void OnMouseEnter()
		{
			if ( this.tab.TabInfo != null )
			{
				this.tab.TabInfo.OnMouseEnterTab( this.tab );
				this.Invalidate();
			}
		}

		protected override void OnMouseLeave()
		{
			if ( this.tab.TabInfo != null )
			{
				this.tab.TabInfo.OnMouseLeaveTab( this.tab );
				this.Invalidate();
			}
		}

		protected override void OnMouseHover()
		{
			Font font = this.Control != null ? this.Control.Font : Control.DefaultFont;
			bool allText = TextRenderer.MeasureText( this.tab.Text ?? string.Empty, font ).Width <= this.RectInsideBorders.Width;
			if ( this.tab.TabInfo != null )
				this.tab.TabInfo.OnMouseHoverTab( this, this.tab, allText );
		}
	}
}
