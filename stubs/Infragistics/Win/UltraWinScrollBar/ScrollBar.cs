// Stands in for the suite's scroll bars: a scroll bar model (range, value, steps, Scroll event),
// the element that paints it inside a control and turns clicks and thumb drags into scrolls, its
// appearance settings, and the interface of controls hosting scroll regions.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinScrollBar
{
	public interface IScrollBarHost
	{
		Control Control { get; }
		Rectangle RectInsideBorders { get; }
		bool IsScrollbarShown( ScrollBarType barType );
		void DirtyGridElement();
		int GetRowScrollRegionExtent( ScrollBarType type );
		int GetScrollRegionExtent( ScrollBarType type );
		int GetSmallChange( ScrollBarType type );
		void HandleScrollEvent( ScrollBarType barType, ScrollEventArgs args, ref int newValue );
	}

	// The appearance of a control's scroll bars (back colour of the track, fore colour of arrows).
	[TypeConverter( typeof( ExpandableObjectConverter ) )]
	public partial class ScrollBarLook : SubObjectBase
	{
		private AppearanceHolder appearanceHolder;
		private AppearancesCollection appearances;

		public ScrollBarLook( AppearancesCollection appearances )
		{
			this.appearances = appearances;
		}

		public void InitializeAppearances( AppearancesCollection appearances )
		{
			this.appearances = appearances;
			if ( this.appearanceHolder != null )
				this.appearanceHolder.Collection = appearances;
		}

		public AppearanceBase Appearance
		{
			get
			{
				if ( this.appearanceHolder == null )
				{
					this.appearanceHolder = new AppearanceHolder();
					this.appearanceHolder.Collection = this.appearances;
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}
				return this.appearanceHolder.Appearance;
			}
			set
			{
				AppearanceBase current = this.Appearance;
				if ( value == current )
					return;
				this.appearanceHolder.Appearance = value;
				this.NotifyPropChange( "Appearance" );
			}
		}

		public bool HasAppearance { get { return this.appearanceHolder != null && this.appearanceHolder.HasAppearance; } }

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( "Appearance", propChange );
		}

		public override bool ShouldSerialize()
		{
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}

		public void Reset()
		{
			if ( this.appearanceHolder != null )
				this.appearanceHolder.Reset();
			this.NotifyPropChange( "Appearance" );
		}
	}

	// The position of a scroll bar; the bar reaches Maximum - LargeChange + 1 by user scrolling.
	public partial class ScrollBarInfo : IDisposable
	{
		private Control owningControl;
		private Orientation orientation;
		private AppearancesCollection appearances;
		private ScrollBarLook scrollBarLook;
		private int minimum, maximum = 100, smallChange = 1, largeChange = 10, value;
		private bool autoDisable, priorityScrolling, visible = true, isThumbInDrag, disposed;

		public event ScrollEventHandler Scroll;

		internal event EventHandler Changed;

		public ScrollBarInfo( Control owningControl, Orientation orientation, AppearancesCollection appearances )
		{
			this.owningControl = owningControl;
			this.orientation = orientation;
			this.appearances = appearances;
		}

		public Control OwningControl { get { return this.owningControl; } }

		public Orientation Orientation { get { return this.orientation; } }

		public AppearancesCollection Appearances { get { return this.appearances; } }

		public ScrollBarLook ScrollBarLook
		{
			get { return this.scrollBarLook; }
			set { this.scrollBarLook = value; this.OnChanged(); }
		}

		public int Minimum
		{
			get { return this.minimum; }
			set { this.minimum = value; if ( this.maximum < value ) this.maximum = value; this.Clamp(); }
		}

		public int Maximum
		{
			get { return this.maximum; }
			set { this.maximum = value; if ( this.minimum > value ) this.minimum = value; this.Clamp(); }
		}

		public int SmallChange
		{
			get { return this.smallChange; }
			set { this.smallChange = Math.Max( 0, value ); }
		}

		public int LargeChange
		{
			get { return this.largeChange; }
			set { this.largeChange = Math.Max( 0, value ); this.OnChanged(); }
		}

		public int Value
		{
			get { return this.value; }
			set
			{
				int v = Math.Max( this.minimum, Math.Min( this.maximum, value ) );
				if ( v == this.value )
					return;
				this.value = v;
				this.OnChanged();
			}
		}

		// The largest value the arrows, track and thumb scroll to.
		public int MaximumUserValue { get { return Math.Max( this.minimum, this.maximum - Math.Max( this.largeChange, 1 ) + 1 ); } }

		// With AutoDisable the bar is disabled while the whole range fits in one page.
		public bool AutoDisable
		{
			get { return this.autoDisable; }
			set { this.autoDisable = value; this.OnChanged(); }
		}

		public bool Enabled
		{
			get { return !this.autoDisable || this.maximum - this.minimum + 1 > this.largeChange; }
		}

		public bool PriorityScrolling
		{
			get { return this.priorityScrolling; }
			set { this.priorityScrolling = value; }
		}

		public bool Visible
		{
			get { return this.visible; }
			set { if ( value != this.visible ) { this.visible = value; this.OnChanged(); } }
		}

		public void Show() { this.Visible = true; }

		public void Hide() { this.Visible = false; }

		public bool IsThumbInDrag
		{
			get { return this.isThumbInDrag; }
			internal set { this.isThumbInDrag = value; }
		}

		// Ends a thumb drag where it stands.
		public void CancelScroll()
		{
			if ( !this.isThumbInDrag )
				return;
			this.isThumbInDrag = false;
			this.PerformScroll( ScrollEventType.EndScroll, this.value );
		}

		private void Clamp()
		{
			this.value = Math.Max( this.minimum, Math.Min( this.maximum, this.value ) );
			this.OnChanged();
		}

		private void OnChanged()
		{
			EventHandler handler = this.Changed;
			if ( handler != null )
				handler( this, EventArgs.Empty );
		}

		// Raises a scroll to the new value (kept within the user range); handlers may change it.
		public void PerformScroll( ScrollEventType type, int newValue )
		{
			newValue = Math.Max( this.minimum, Math.Min( this.MaximumUserValue, newValue ) );
			ScrollEventArgs e = new ScrollEventArgs( type, this.value, newValue,
				this.orientation == Orientation.Vertical ? ScrollOrientation.VerticalScroll : ScrollOrientation.HorizontalScroll );
			this.OnScroll( e );
		}

		// Raises Scroll and takes the value the handlers leave in NewValue.
		protected virtual void OnScroll( ScrollEventArgs e )
		{
			ScrollEventHandler handler = this.Scroll;
			if ( handler != null )
				handler( this, e );
			this.Value = e.NewValue;
		}

		public bool Disposed { get { return this.disposed; } }

		public void Dispose()
		{
			this.disposed = true;
			this.Scroll = null;
			this.Changed = null;
		}
	}

	// Paints a scroll bar (two arrow buttons, the track and the thumb) and scrolls it by mouse.
	public partial class ScrollBarUIElement : UIElement
	{
		private enum Part { None, Decrement, Increment, TrackBefore, TrackAfter, Thumb }

		private ScrollBarInfo scrollInfo;
		private int dragOffset = -1;
		private Part pressed;

		public ScrollBarUIElement( UIElement parent, ScrollBarInfo scrollInfo ) : base( parent )
		{
			this.SetScrollBarInfo( scrollInfo );
		}

		public ScrollBarInfo ScrollBarInfo { get { return this.scrollInfo; } }

		protected void SetScrollBarInfo( ScrollBarInfo scrollInfo )
		{
			if ( this.scrollInfo != null )
				this.scrollInfo.Changed -= new EventHandler( this.InfoChanged );
			this.scrollInfo = scrollInfo;
			if ( scrollInfo != null )
				scrollInfo.Changed += new EventHandler( this.InfoChanged );
		}

		private void InfoChanged( object sender, EventArgs e )
		{
			if ( !this.Disposed )
				this.Invalidate();
		}

		// Shows another scroll bar model, forgetting any drag in progress.
		public void Reset( ScrollBarInfo scrollInfo )
		{
			this.SetScrollBarInfo( scrollInfo );
			this.Reset();
			this.Invalidate();
		}

		// Forgets a drag or pressed button in progress.
		public void Reset()
		{
			this.dragOffset = -1;
			this.pressed = Part.None;
			if ( this.scrollInfo != null )
				this.scrollInfo.IsThumbInDrag = false;
		}

		private bool Vertical { get { return this.scrollInfo.Orientation == Orientation.Vertical; } }

		private int Length { get { return this.Vertical ? this.Rect.Height : this.Rect.Width; } }

		private int ButtonSize { get { return Math.Min( this.Vertical ? this.Rect.Width : this.Rect.Height, this.Length / 2 ); } }

		private Rectangle PartRect( int start, int length )
		{
			Rectangle r = this.Rect;
			return this.Vertical ? new Rectangle( r.X, r.Y + start, r.Width, length ) : new Rectangle( r.X + start, r.Y, length, r.Height );
		}

		// Start and length of the thumb along the bar.
		private void GetThumb( out int start, out int length )
		{
			int track = this.Length - 2 * this.ButtonSize;
			int range = this.scrollInfo.Maximum - this.scrollInfo.Minimum + 1;
			length = range <= 0 ? track : Math.Max( 8, (int)( (long)track * Math.Max( 1, this.scrollInfo.LargeChange ) / range ) );
			length = Math.Min( length, track );
			int span = this.scrollInfo.MaximumUserValue - this.scrollInfo.Minimum;
			int offset = span <= 0 ? 0 : (int)( (long)( track - length ) * ( this.scrollInfo.Value - this.scrollInfo.Minimum ) / span );
			start = this.ButtonSize + offset;
		}

		private Part HitTest( Point point )
		{
			int pos = this.Vertical ? point.Y - this.Rect.Y : point.X - this.Rect.X;
			if ( pos < this.ButtonSize )
				return Part.Decrement;
			if ( pos >= this.Length - this.ButtonSize )
				return Part.Increment;
			int start, length;
			this.GetThumb( out start, out length );
			return pos < start ? Part.TrackBefore : pos >= start + length ? Part.TrackAfter : Part.Thumb;
		}

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			if ( e.Button != MouseButtons.Left || this.scrollInfo == null || !this.scrollInfo.Enabled )
				return e.Button == MouseButtons.Left;
			ScrollBarInfo info = this.scrollInfo;
			this.pressed = this.HitTest( e.Location );
			switch ( this.pressed )
			{
				case Part.Decrement: info.PerformScroll( ScrollEventType.SmallDecrement, info.Value - info.SmallChange ); break;
				case Part.Increment: info.PerformScroll( ScrollEventType.SmallIncrement, info.Value + info.SmallChange ); break;
				case Part.TrackBefore: info.PerformScroll( ScrollEventType.LargeDecrement, info.Value - info.LargeChange ); break;
				case Part.TrackAfter: info.PerformScroll( ScrollEventType.LargeIncrement, info.Value + info.LargeChange ); break;
				case Part.Thumb:
					int start, length;
					this.GetThumb( out start, out length );
					this.dragOffset = ( this.Vertical ? e.Y - this.Rect.Y : e.X - this.Rect.X ) - start;
					info.IsThumbInDrag = true;
					break;
			}
			captureMouseForElement = this;
			this.Invalidate();
			return true;
		}

		// The value for a thumb whose start lies at the position along the bar.
		private int ValueAt( int thumbStart )
		{
			int start, length;
			this.GetThumb( out start, out length );
			int track = this.Length - 2 * this.ButtonSize - length;
			int span = this.scrollInfo.MaximumUserValue - this.scrollInfo.Minimum;
			if ( track <= 0 )
				return this.scrollInfo.Minimum;
			return this.scrollInfo.Minimum + (int)Math.Round( (double)span * ( thumbStart - this.ButtonSize ) / track );
		}

		protected override void OnMouseMove( MouseEventArgs e )
		{
			if ( this.dragOffset < 0 || this.scrollInfo == null )
				return;
			int value = this.ValueAt( ( this.Vertical ? e.Y - this.Rect.Y : e.X - this.Rect.X ) - this.dragOffset );
			if ( value != this.scrollInfo.Value )
				this.scrollInfo.PerformScroll( ScrollEventType.ThumbTrack, value );
		}

		protected override bool OnMouseUp( MouseEventArgs e )
		{
			if ( this.scrollInfo == null || this.pressed == Part.None )
				return false;
			if ( this.dragOffset >= 0 )
			{
				this.scrollInfo.PerformScroll( ScrollEventType.ThumbPosition, this.ValueAt( ( this.Vertical ? e.Y - this.Rect.Y : e.X - this.Rect.X ) - this.dragOffset ) );
				this.scrollInfo.IsThumbInDrag = false;
			}
			this.Reset();
			this.scrollInfo.PerformScroll( ScrollEventType.EndScroll, this.scrollInfo.Value );
			this.Invalidate();
			return true;
		}

		protected override void OnCaptureAborted()
		{
			if ( this.scrollInfo != null )
				this.scrollInfo.CancelScroll();
			this.Reset();
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.scrollInfo != null && this.scrollInfo.ScrollBarLook != null && this.scrollInfo.ScrollBarLook.HasAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.scrollInfo.ScrollBarLook.Appearance.Data, ref requestedProps );
			if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				appearance.BackColor = SystemColors.ScrollBar;
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			if ( this.scrollInfo == null )
				return;
			Graphics g = drawParams.Graphics;
			int button = this.ButtonSize;
			bool enabled = this.scrollInfo.Enabled && this.Enabled;
			ButtonState state = enabled ? ButtonState.Normal : ButtonState.Inactive;
			ControlPaint.DrawScrollButton( g, this.PartRect( 0, button ), this.Vertical ? ScrollButton.Up : ScrollButton.Left,
				state | ( this.pressed == Part.Decrement ? ButtonState.Pushed : 0 ) );
			ControlPaint.DrawScrollButton( g, this.PartRect( this.Length - button, button ), this.Vertical ? ScrollButton.Down : ScrollButton.Right,
				state | ( this.pressed == Part.Increment ? ButtonState.Pushed : 0 ) );
			if ( !enabled )
				return;
			int start, length;
			this.GetThumb( out start, out length );
			if ( length > 0 )
				ControlPaint.DrawButton( g, this.PartRect( start, length ), ButtonState.Normal );
		}

		protected override void OnDispose()
		{
			this.SetScrollBarInfo( null );
			base.OnDispose();
		}
	}
}
