// Stands in for the status bar control: it holds the UltraStatusPanels (found by index or key),
// binds each through InitControl, lays them out by their sizing mode, paints each panel's
// DisplayText (clock panels are refreshed every second) and raises the panel events.
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinProgressBar;

namespace Infragistics.Win.UltraWinStatusBar
{
	public partial class UltraStatusPanel
	{
		public UltraStatusPanel()
		{
			this.text = DEFAULT_TEXT;
			this.width = DEFAULT_WIDTH;
			this.minWidth = DEFAULT_MIN_WIDTH;
			this.sizingMode = DEFAULT_SIZING_MODE;
			this.toolTipText = string.Empty;
			this.enabled = true;
			this.visible = true;
		}
	}

	// The panels of a status bar, in display order.
	public class UltraStatusPanelsCollection : KeyedSubObjectsCollectionBase, IList
	{
		private UltraStatusBar statusBar;

		internal UltraStatusPanelsCollection( UltraStatusBar statusBar )
		{
			this.statusBar = statusBar;
		}

		public UltraStatusPanel this[int index] { get { return (UltraStatusPanel)this.GetItem( index ); } }

		public UltraStatusPanel this[string key] { get { return (UltraStatusPanel)this.GetItem( key ); } }

		public int Add( UltraStatusPanel panel )
		{
			int index = this.InternalAdd( panel );
			panel.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			panel.InitControl( this.statusBar );
			this.NotifyPropChange( StatusBarPropertyIds.Panels );
			return index;
		}

		public void AddRange( UltraStatusPanel[] panels )
		{
			foreach ( UltraStatusPanel panel in panels )
				this.Add( panel );
		}

		public void Remove( UltraStatusPanel panel )
		{
			panel.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
			panel.DetachControl();
			this.InternalRemove( panel );
			this.NotifyPropChange( StatusBarPropertyIds.Panels );
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( StatusBarPropertyIds.Panels, propChange );
		}

		bool IList.IsFixedSize { get { return false; } }

		bool IList.IsReadOnly { get { return false; } }

		// Setting an item moves the panel to that index.
		object IList.this[int index]
		{
			get { return this[index]; }
			set
			{
				this.List.Remove( value );
				this.List.Insert( Math.Min( index, this.Count ), value );
				this.NotifyPropChange( StatusBarPropertyIds.Index );
			}
		}

		int IList.Add( object value ) { return this.Add( (UltraStatusPanel)value ); }
		void IList.Clear() { foreach ( UltraStatusPanel panel in this.All ) this.Remove( panel ); }
		bool IList.Contains( object value ) { return this.Contains( value ); }
		int IList.IndexOf( object value ) { return this.IndexOf( value ); }
		void IList.Insert( int index, object value ) { this.Add( (UltraStatusPanel)value ); ( (IList)this )[index] = value; }
		void IList.Remove( object value ) { this.Remove( (UltraStatusPanel)value ); }
		void IList.RemoveAt( int index ) { this.Remove( this[index] ); }
	}

	[ToolboxItem( true )]
	public class UltraStatusBar : UltraControlBase, IImageListProvider
	{
		private UltraStatusPanelsCollection panels;
		private AppearancesCollection appearances;
		private UltraStatusBarUIElement element;
		private System.Windows.Forms.ToolTip toolTip;
		private Timer clockTimer;
		private KeyStateChangedEventHandler keyStateHandler;

		public event PanelEventHandler ButtonClick;
		public event CancelablePanelEventHandler BeforeDisplayCharacterPositionDialog;
		public event PanelEventHandler AfterDisplayCharacterPositionDialog;

		public UltraStatusBar()
		{
			this.panels = new UltraStatusPanelsCollection( this );
			this.panels.SubObjectPropChanged += this.OnPanelsChanged;
			this.Dock = DockStyle.Bottom;
			this.Height = 23;
			this.ScaledImageSize = new Size( 16, 16 );
		}

		public UltraStatusPanelsCollection Panels { get { return this.panels; } }

		public AppearancesCollection Appearances
		{
			get
			{
				if ( this.appearances == null )
					this.appearances = new AppearancesCollection( this );
				return this.appearances;
			}
		}

		public ImageList ImageList { get; set; }

		public ScaleImage ScaleImages { get; set; }

		public Size ScaledImageSize { get; set; }

		// The border of panels that set none.
		public UIElementBorderStyle BorderStylePanel { get; set; }

		public UIElementButtonStyle ButtonStyle { get; set; }

		internal UIElementButtonStyle ButtonStyleResolved
		{
			get { return this.ButtonStyle == UIElementButtonStyle.Default ? UIElementButtonStyle.Button3D : this.ButtonStyle; }
		}

		internal bool IsDesignMode { get { return this.DesignMode; } }

		public UIElement UIElement { get { return this.ControlUIElement; } }

		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				if ( this.element == null )
					this.element = new UltraStatusBarUIElement( this );
				return this.element;
			}
		}

		private void OnPanelsChanged( PropChangeInfo propChange )
		{
			this.ControlUIElement.DirtyChildElements();
			this.UpdateKeyStateHook();
		}

		internal void FireEvent( StatusBarEventIds id, EventArgs e )
		{
			switch ( id )
			{
				case StatusBarEventIds.ButtonClick:
					if ( this.ButtonClick != null )
						this.ButtonClick( this, (PanelEventArgs)e );
					break;
				case StatusBarEventIds.BeforeDisplayCharacterPositionDialog:
					if ( this.BeforeDisplayCharacterPositionDialog != null )
						this.BeforeDisplayCharacterPositionDialog( this, (CancelablePanelEventArgs)e );
					break;
				case StatusBarEventIds.AfterDisplayCharacterPositionDialog:
					if ( this.AfterDisplayCharacterPositionDialog != null )
						this.AfterDisplayCharacterPositionDialog( this, (PanelEventArgs)e );
					break;
			}
		}

		// The texts the auto status panels show.
		internal ICollection GetAutoStatusTexts()
		{
			ArrayList texts = new ArrayList();
			foreach ( UltraStatusPanel panel in this.panels )
			{
				if ( panel.Style == PanelStyle.AutoStatusText )
					texts.Add( panel.DisplayText );
			}
			return texts;
		}

		// Takes a hosted control off the bar; layout puts the controls of ControlContainer panels on it.
		internal void RemoveControl( Control control, Control parent )
		{
			if ( control != null && control.Parent == parent )
				parent.Controls.Remove( control );
		}

		internal void ResolvePanelAppearance( UltraStatusPanel panel, ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( panel.HasAppearance )
				AppearanceData.MergeAppearance( ref appearance, panel.Appearance.Data, ref requestedProps );
			if ( ( requestedProps & AppearancePropFlags.ForeColor ) != 0 )
			{
				appearance.ForeColor = this.ForeColor;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 )
			{
				appearance.BackColor = this.BackColor;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
			if ( ( requestedProps & AppearancePropFlags.TextVAlign ) != 0 )
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}
		}

		internal void DisplayMDIPanelToolTip( UltraStatusPanel panel, string text )
		{
			this.ShowPanelToolTip( text );
		}

		internal void ShowPanelToolTip( string text )
		{
			if ( this.toolTip == null )
				this.toolTip = new System.Windows.Forms.ToolTip();
			Point point = this.PointToClient( Control.MousePosition );
			if ( text != null && text.Length > 0 )
				this.toolTip.Show( text, this, point.X, point.Y - 20, this.toolTip.AutoPopDelay );
		}

		internal void HidePanelToolTip()
		{
			if ( this.toolTip != null )
				this.toolTip.Hide( this );
		}

		ImageList IImageListProvider.ImageList { get { return this.ImageList; } }

		// Clock panels show the time of each paint, so they are repainted every second.
		protected override void OnHandleCreated( EventArgs e )
		{
			base.OnHandleCreated( e );
			if ( this.DesignMode )
				return;
			Form form = this.FindForm();
			if ( form != null )
				form.MdiChildActivate += delegate { this.ControlUIElement.DirtyChildElements(); };
			this.clockTimer = new Timer();
			this.clockTimer.Interval = 1000;
			this.clockTimer.Tick += delegate
			{
				foreach ( UltraStatusPanel panel in this.panels )
				{
					if ( ( panel.Style == PanelStyle.Date || panel.Style == PanelStyle.Time ) && panel.UIElement != null )
						panel.UIElement.Invalidate();
				}
			};
			this.clockTimer.Start();
		}

		// Key state panels follow their key while the bar holds any.
		private void UpdateKeyStateHook()
		{
			bool needed = false;
			foreach ( UltraStatusPanel panel in this.panels )
				needed |= panel.Style == PanelStyle.KeyState;
			if ( needed && this.keyStateHandler == null && !this.DesignMode )
			{
				this.keyStateHandler = new KeyStateChangedEventHandler( this.OnKeyStateChanged );
				KeyStateMonitor.KeyStateChanged += this.keyStateHandler;
			}
			else if ( !needed && this.keyStateHandler != null )
			{
				KeyStateMonitor.KeyStateChanged -= this.keyStateHandler;
				this.keyStateHandler = null;
			}
		}

		private void OnKeyStateChanged( object sender, KeyDownEventArgs e )
		{
			foreach ( UltraStatusPanel panel in this.panels )
			{
				if ( panel.Style == PanelStyle.KeyState && panel.KeyStateInfo.Key == e.KeyCode )
				{
					panel.KeyStateInfo.Toggled = KeyStateMonitor.GetToggleState( e.KeyCode );
					panel.InvalidateTextSize();
					if ( panel.UIElement != null )
						panel.UIElement.Invalidate();
				}
			}
		}

		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				if ( this.clockTimer != null )
					this.clockTimer.Dispose();
				if ( this.keyStateHandler != null )
					KeyStateMonitor.KeyStateChanged -= this.keyStateHandler;
				this.keyStateHandler = null;
				if ( this.toolTip != null )
					this.toolTip.Dispose();
			}
			base.Dispose( disposing );
		}
	}

	// The root element of a status bar: one PanelUIElement per visible panel.
	public class UltraStatusBarUIElement : ControlUIElementBase
	{
		internal UltraStatusBarUIElement( UltraStatusBar statusBar ) : base( statusBar, statusBar )
		{
		}

		private UltraStatusBar StatusBar { get { return (UltraStatusBar)this.Control; } }

		private static int WidthOf( UltraStatusPanel panel )
		{
			return panel.SizingMode == PanelSizingMode.Automatic ? Math.Max( panel.AutoSizeWidth, panel.MinWidth ) : Math.Max( panel.Width, panel.MinWidth );
		}

		protected override void PositionChildElements()
		{
			UltraStatusBar statusBar = this.StatusBar;
			UIElementsCollection old = this.ChildElements;
			this.childElementsCollection = null;
			Rectangle rect = this.RectInsideBorders;
			rect.Inflate( -1, -2 );
			ArrayList visible = new ArrayList();
			int used = 0, springs = 0;
			foreach ( UltraStatusPanel panel in statusBar.Panels )
			{
				if ( !panel.Visible )
				{
					panel.SetControlVisible( false );
					continue;
				}
				visible.Add( panel );
				if ( panel.SizingMode == PanelSizingMode.Spring )
					springs++;
				else
					used += WidthOf( panel );
			}
			used += Math.Max( 0, visible.Count - 1 ) * 2;
			int spare = Math.Max( 0, rect.Width - used );
			int x = rect.X;
			foreach ( UltraStatusPanel panel in visible )
			{
				int width = panel.SizingMode == PanelSizingMode.Spring ? Math.Max( panel.MinWidth, spare / springs ) : WidthOf( panel );
				PanelUIElement element = null;
				for ( int i = 0; i < old.Count; i++ )
				{
					if ( old[i] is PanelUIElement && old[i].PrimaryContext == panel )
					{
						element = (PanelUIElement)old[i];
						old.RemoveAt( i );
						break;
					}
				}
				if ( element == null )
					element = new PanelUIElement( this, panel );
				element.Rect = new Rectangle( x, rect.Y, width, rect.Height );
				element.Enabled = panel.Enabled;
				element.DirtyChildElements( false );
				this.ChildElements.Add( element );
				if ( panel.Style == PanelStyle.ControlContainer && panel.Control != null )
				{
					if ( panel.Control.Parent != statusBar )
						statusBar.Controls.Add( panel.Control );
					panel.Control.Bounds = element.RectInsideBorders;
					panel.SetControlVisible( true );
				}
				x += width + 2;
			}
			foreach ( UIElement element in old )
				element.Dispose();
		}
	}

	// Draws one panel: its text (or marquee, or progress), and handles button clicks on it.
	public class PanelUIElement : UIElement, IUIElementImageAndTextProvider
	{
		private bool pressed;

		internal PanelUIElement( UIElement parent, UltraStatusPanel panel ) : base( parent )
		{
			this.PrimaryContext = panel;
		}

		public UltraStatusPanel Panel { get { return (UltraStatusPanel)this.PrimaryContext; } }

		private bool IsButton { get { return this.Panel.Style == PanelStyle.Button || this.Panel.Style == PanelStyle.StateButton; } }

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				if ( this.IsButton && this.Panel.BorderStyleResolved == UIElementBorderStyle.None )
					return this.pressed || this.Panel.Checked ? UIElementBorderStyle.Inset : UIElementBorderStyle.Raised;
				return this.Panel.BorderStyleResolved;
			}
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.Panel.ResolveAppearance( ref appearance, ref requestedProps );
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			UltraStatusPanel panel = this.Panel;
			Graphics g = drawParams.Graphics;
			Rectangle rect = this.RectInsideBorders;
			rect.Inflate( -panel.Padding.Width, -panel.Padding.Height );
			if ( panel.Style == PanelStyle.Progress )
				return;
			Image image = drawParams.AppearanceData.GetImage( this.Panel.UltraStatusBar.ImageList );
			if ( image != null )
			{
				g.DrawImage( image, rect.X, rect.Y + ( rect.Height - image.Height ) / 2 );
				rect.X += image.Width + 2;
				rect.Width -= image.Width + 2;
			}
			Region oldClip = g.Clip;
			g.SetClip( rect, System.Drawing.Drawing2D.CombineMode.Intersect );
			if ( panel.Style == PanelStyle.Marquee )
			{
				if ( panel.MarqueeInfo.IsItemVisible )
					this.DrawText( g, panel.DisplayText, panel.MarqueeInfo.GetMarqueeBounds( rect ), ref drawParams.AppearanceData, HAlign.Left, false );
			}
			else
				this.DrawText( g, panel.DisplayText, rect, ref drawParams.AppearanceData, drawParams.AppearanceData.TextHAlign, panel.WrapText == DefaultableBoolean.True );
			g.Clip = oldClip;
		}

		// Drawn with the format the automatic width was measured with.
		private void DrawText( Graphics g, string text, Rectangle rect, ref AppearanceData appearance, HAlign align, bool wrap )
		{
			Font font = appearance.CreateFont( this.Control.Font );
			using ( StringFormat format = new StringFormat( StringFormat.GenericTypographic ) )
			using ( Brush brush = new SolidBrush( appearance.GetForeColor( this.Enabled ) ) )
			{
				format.Alignment = align == HAlign.Center ? StringAlignment.Center : align == HAlign.Right ? StringAlignment.Far : StringAlignment.Near;
				format.LineAlignment = StringAlignment.Center;
				format.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces | ( wrap ? 0 : StringFormatFlags.NoWrap );
				format.SetTabStops( 0, new float[] { 48 } );
				g.DrawString( text, font != null ? font : this.Control.Font, brush, rect, format );
			}
			if ( font != null )
				font.Dispose();
		}

		// A Progress panel shows its bar and label through a progress bar element, an MDIList
		// panel a button for each MDI child of the form.
		protected override void PositionChildElements()
		{
			UIElementsCollection old = this.ChildElements;
			this.childElementsCollection = null;
			foreach ( UIElement element in old )
			{
				if ( element is MDIButtonUIElement )
					element.Dispose();
			}
			if ( this.Panel.Style == PanelStyle.MDIList )
			{
				Form form = this.Control.FindForm();
				Form[] children = form != null && form.IsMdiContainer ? form.MdiChildren : new Form[0];
				Rectangle area = this.RectInsideBorders;
				int width = children.Length == 0 ? 0 : Math.Min( 150, area.Width / children.Length );
				for ( int i = 0; i < children.Length; i++ )
				{
					MDIButtonUIElement button = new MDIButtonUIElement( children[i] == form.ActiveMdiChild, this, this );
					button.Form = children[i];
					button.Rect = new Rectangle( area.X + i * width, area.Y, width, area.Height );
					this.ChildElements.Add( button );
				}
				return;
			}
			if ( this.Panel.Style != PanelStyle.Progress )
				return;
			ProgressBarUIElement bar = (ProgressBarUIElement)UIElement.ExtractExistingElement( old, typeof( ProgressBarUIElement ), true );
			if ( bar == null || bar.ProgressInfo != this.Panel.ProgressBarInfo )
				bar = new ProgressBarUIElement( this, this.Panel.ProgressBarInfo );
			Rectangle rect = this.RectInsideBorders;
			rect.Inflate( -this.Panel.Padding.Width, -this.Panel.Padding.Height );
			bar.Rect = rect;
			this.ChildElements.Add( bar );
		}

		string IUIElementImageAndTextProvider.GetText( UIElement element )
		{
			MDIButtonUIElement button = element as MDIButtonUIElement;
			return button != null && button.Form != null ? button.Form.Text : this.Panel.DisplayText;
		}

		Image IUIElementImageAndTextProvider.GetImage( UIElement element )
		{
			MDIButtonUIElement button = element as MDIButtonUIElement;
			return button != null ? button.FormImage : null;
		}

		protected override void OnMouseEnter()
		{
			( (UltraStatusBar)this.Control ).ShowPanelToolTip( this.Panel.ToolTipText );
		}

		protected override void OnMouseLeave()
		{
			( (UltraStatusBar)this.Control ).HidePanelToolTip();
		}

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			if ( !this.IsButton || e.Button != MouseButtons.Left || !this.Enabled )
				return false;
			this.pressed = true;
			captureMouseForElement = this;
			this.Invalidate();
			return true;
		}

		protected override bool OnMouseUp( MouseEventArgs e )
		{
			if ( !this.pressed )
				return false;
			this.pressed = false;
			this.Invalidate();
			if ( this.Rect.Contains( e.X, e.Y ) )
			{
				if ( this.Panel.Style == PanelStyle.StateButton )
					this.Panel.Checked = !this.Panel.Checked;
				else
					this.Panel.UltraStatusBar.FireEvent( StatusBarEventIds.ButtonClick, new PanelEventArgs( this.Panel ) );
			}
			return true;
		}

		protected override void OnDoubleClick( bool adjustableArea )
		{
			this.Panel.ShowCaretPositionDialog();
		}
	}
}

namespace Infragistics.Win.UltraWinStatusBar.Design
{
	public class PanelControlConverter : ReferenceConverter
	{
		public PanelControlConverter() : base( typeof( Control ) )
		{
		}
	}
}
