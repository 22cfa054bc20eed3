/*
 * Supplies the supporting pieces of a status bar: a single keyboard-state monitor that hooks a
 * shared timer tick and raises a static key-change event, a margins object that can grow or shrink
 * rectangles, a marquee animator, a button element for MDI child forms, and a few native window
 * calls. The marquee owns a Windows Forms timer that runs only while the marquee is active. Each
 * tick moves an offset, extends the typed text or toggles visibility, then dirties the panel's
 * element so the panel redraws using GetMarqueeBounds, CurrentText and IsItemVisible. The MDI
 * button mirrors one form's title and icon, activates that form when checked, and shows the full
 * title in a tooltip when it is cut off.
 */
using System;
using Infragistics.Shared;
using Infragistics.Win;
using System.Reflection;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;

namespace Infragistics.Win.UltraWinStatusBar
{
	#region KeyStateMonitor class

	internal partial class KeyStateMonitor : DisposableObject
	{

		/// <summary>
		/// Holds the single monitor; because the constructor is private, only code of this class
		/// can create it.
		/// </summary>
		private static KeyStateMonitor instance = null;
		/// <summary>
		/// Size of both key-state buffers, one byte per virtual-key code, matching the 256-entry
		/// array GetKeyboardState fills.
		/// </summary>
		private const int KeyCount = 256;
		private const int PollInterval = 28;
		/// <summary>
		/// Two 256-byte snapshots, current and previous, allocated once in the constructor and
		/// reused afterwards.
		/// </summary>
		private byte[] currentKeyStates = null;
		private byte[] previousKeyStates = null;
        /// <summary>
        /// Stays null until TimeElapsedHandler is first read, so a null field means the monitor was
        /// never hooked to the timer or has already been unhooked.
        /// </summary>
        private System.EventHandler timeElapsedHandler = null;

		// Constructor Is set to private so that this 
		// class remains singleton.
		private KeyStateMonitor()
		{
			// initialize byte arrays to null state
			this.currentKeyStates = new byte[256];
			this.currentKeyStates.Initialize();
			this.previousKeyStates = new byte[256];
			this.previousKeyStates.Initialize();

            // The assertion lets UpdateStates and the timer hookup reach native code without every
            // caller holding unmanaged-code permission. Any exception is swallowed, so a failure
            // leaves the monitor constructed; if the failure comes before the hookup, the monitor
            // is never subscribed to the timer.
            try
            {
                SecurityPermission sp = new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
                sp.Assert();

                // Get the initial states.
                this.UpdateStates();

                // Hook into the Timer ticker...
                TimerManager.TimeElapsed += this.TimeElapsedHandler;

                // Remove assertion
                CodeAccessPermission.RevertAssert();
            }
            catch ( Exception )
            {
                // eat any security exceptions.
            }
		}

		// The finalizer disposes of the object.
		~KeyStateMonitor()
		{
			// Sends finalization through the same Dispose path that an explicit call uses.
			this.Dispose();
		}


		/// <summary>
		/// Suppressing finalization first keeps the finalizer from running Dispose a second time.
		/// The handler is then removed from the static TimerManager.TimeElapsed event, which would
		/// otherwise keep referencing this instance and keep calling its tick handler.
		/// </summary>
		protected override void OnDispose()
		{
			// In case someone calls Dispose manually, explicitly suppress our
			// finalize to prevent us from getting finalized when reclaimed by
			// the GC.
			GC.SuppressFinalize(this);

			// Disconnect from Timer ticker
            if (this.timeElapsedHandler != null)
            {
                TimerManager.TimeElapsed -= this.timeElapsedHandler;
                this.timeElapsedHandler = null;
            }

			base.Dispose();
		}

		// This static variable holds the registered handlers.
		// It is defined as static since all the events are raised
		// from the same class.
		private static KeyStateChangedEventHandler keyStateChange = null;

		/// <summary>
		/// Notifies when a key has been released or depressed.
		/// </summary>
		internal static event KeyStateChangedEventHandler KeyStateChanged
		{
			// Adding and removing go through AddKeyStateChangedHandler and
			// RemoveKeyStateChangedHandler; because the event is static, subscribers attach to the
			// class rather than to a monitor instance.
			add
			{
				AddKeyStateChangedHandler(value);
			}
			remove
			{
				RemoveKeyStateChangedHandler(value);
			}
		}

        /// <summary>
        /// Creates the tick delegate lazily, once; every read returns the same instance, so the -=
        /// in OnDispose matches the += in the constructor.
        /// </summary>
        private System.EventHandler TimeElapsedHandler
        {
            get
            {
                if (this.timeElapsedHandler == null)
                    this.timeElapsedHandler = new System.EventHandler(this.timeElapsed_OnTimerTick);

                return this.timeElapsedHandler;
            }
        }

	}

	#endregion KeyStateMonitor class

	#region KeyDownEventArgs class

	/// <summary>
	/// Key event arguments that add whether the key went down (true) or was released (false); the
	/// key itself travels through the base KeyEventArgs.
	/// </summary>
	internal class KeyDownEventArgs : KeyEventArgs
	{
		private bool isKeyDown;

        public KeyDownEventArgs(Keys key, bool down)
			: base(key)
		{
            this.isKeyDown = down;
		}

		public bool IsKeyDown
		{
			get
			{
                return this.isKeyDown;
			}
		}
	}

	#endregion KeyDownEventArgs class

	#region UIElementMargins Class

	/// <summary>
	/// A class that exposes Left, Right, Top, Bottom margins.
	/// </summary>
	[TypeConverter(typeof(UIElementMargins.UIElementMarginsTypeConverter))]
	public class UIElementMargins : SubObjectBase, ICloneable
	{
		#region Private Members

		// properties
		private int leftMargin = -1;
		/// <summary>
		/// Every margin defaults to -1, which is also the lowest value accepted anywhere in this
		/// class; the rectangle operators use whatever value is stored, including -1.
		/// </summary>
		private int topMargin = -1;
		private int rightMargin = -1;
		private int bottomMargin = -1;				

		#endregion Private Members

		#region Constructor

		/// <summary>
		/// Default constructor.
		/// </summary>
		public UIElementMargins()
		{
		}

		/// <summary>
		/// Initializes a new instance with the specified margins.
		/// </summary>
		/// <param name="left">The left margin.</param>
		/// <param name="top">The top margin.</param>
		/// <param name="right">The right margin.</param>
		/// <param name="bottom">The bottom margin.</param>
		public UIElementMargins( int left, int top, int right, int bottom )
		{
			// Any margin below -1 is rejected; -1 itself passes.
			if ( left < -1 || top < -1 || right < -1 || bottom < -1 )
				throw new System.ArgumentOutOfRangeException(SR.GetString("LE_V2_Exception_9"));

			this.leftMargin = left;
			this.topMargin = top;
			this.rightMargin = right;
			this.bottomMargin = bottom;
		}

		#endregion Constructor

		#region Public Properties

		/// <summary>
		/// The left margin.
		/// </summary>
		[NotifyParentProperty(true)]
		[DefaultValue(-1)]
		public int Left
		{
			get
			{
				return this.leftMargin;
			}
			set
			{
				// Setting the same value returns before validation or notification, so a no-op
				// raises no change. Otherwise a value below -1 throws, and an accepted value is
				// stored and reported to the owner as a Left change.
				if (this.leftMargin == value)
					return;

				if (value < -1)
					throw new System.ArgumentOutOfRangeException(SR.GetString("LE_V2_Exception_1"), value, SR.GetString("LE_V2_Exception_2"));

				this.leftMargin = value;
				this.NotifyPropChange((Enum)StatusBarPropertyIds.Left);
			}
		}

		/// <summary>
		/// The top margin.
		/// </summary>
		[NotifyParentProperty(true)]
		[DefaultValue(-1)]
		public int Top
		{
			get
			{
				return this.topMargin;
			}
			set
			{
				// Same pattern as Left: no-op on an equal value, reject below -1, then report a
				// Top change.
				if (this.topMargin == value)
					return;

				if (value < -1)
					throw new System.ArgumentOutOfRangeException(SR.GetString("LE_V2_Exception_3"), value, SR.GetString("LE_V2_Exception_4"));

				this.topMargin = value;
				this.NotifyPropChange((Enum)StatusBarPropertyIds.Top);
			}
		}

		/// <summary>
		/// The right margin.
		/// </summary>
		[NotifyParentProperty(true)]
		[DefaultValue(-1)]
		public int Right
		{
			get
			{
				return this.rightMargin;
			}
			set
			{
				// Same pattern as Left, reporting a Right change.
				if (this.rightMargin == value)
					return;

				if (value < -1)
					throw new System.ArgumentOutOfRangeException(SR.GetString("LE_V2_Exception_5"), value, SR.GetString("LE_V2_Exception_6"));

				this.rightMargin = value;
				this.NotifyPropChange((Enum)StatusBarPropertyIds.Right);
			}
		}

		/// <summary>
		/// The bottom margin.
		/// </summary>
		[NotifyParentProperty(true)]
		[DefaultValue(-1)]
		public int Bottom
		{
			get
			{
				return this.bottomMargin;
			}
			set
			{
				// Same pattern as Left, reporting a Bottom change.
				if (this.bottomMargin == value)
					return;

				if (value < -1)
					throw new System.ArgumentOutOfRangeException(SR.GetString("LE_V2_Exception_7"), value, SR.GetString("LE_V2_Exception_8"));

				this.bottomMargin = value;
				this.NotifyPropChange((Enum)StatusBarPropertyIds.Bottom);
			}
		}

		#endregion Public Properties

		#region Public Methods

		/// <summary>
		/// Resets all margins to their default value.
		/// </summary>
		public void Reset()
		{
			// Writes the fields directly instead of going through the setters, so no
			// property-change notification is raised for the reset.
			this.leftMargin = this.rightMargin = this.topMargin = this.bottomMargin = -1;
			
		}

        /// <summary>
        /// Creates a copy of this instance.
        /// </summary>
        /// <returns>A copy of this instance.</returns>
        public object Clone()
        {
            // The copy goes through the validating constructor; every stored value is at least -1,
            // so that check never throws here.
            return new UIElementMargins( this.leftMargin, this.topMargin, this.rightMargin, this.bottomMargin );
        }

		/// <summary>
		/// Returns a string representation of this object.
		/// </summary>
		public override string ToString()
		{
            string s = "Left = {0}, Top = {1}, Right = {2}, Bottom = {3}"; 
            return string.Format(
                        s,
                        this.Left, 
                        this.Top,
                        this.Right,
                        this.Bottom);
        }

        /// <summary>
        /// Determines if two instances of UIElementMargins are equal.
        /// </summary>
        /// <param name="obj">Instance to compare against this one.</param>
        /// <returns>True if they both have equivalent specifications, false if not.</returns>
        public override bool Equals( object obj )
        {
            // Only another UIElementMargins can be equal, and the is test already fails for null.
            // The four margins are compared field by field, so two separately built instances with
            // the same values compare equal.
            if ( !( obj is UIElementMargins ) )
                return false;

            if ( obj == null )
                return false;

            UIElementMargins oCompare = (UIElementMargins)obj;

            return oCompare.leftMargin == this.leftMargin
                && oCompare.topMargin == this.topMargin
                && oCompare.rightMargin == this.rightMargin
                && oCompare.bottomMargin == this.bottomMargin;
        }

        public override int GetHashCode()
        {
            return this.leftMargin ^ ( this.topMargin << 8 ) ^ ( this.rightMargin << 16 ) ^ ( this.bottomMargin << 24 );
        }

		#endregion Public Methods

		#region Operators

		/// <summary>
		/// Lets margins appear on either side of +; the work is done by the overload that takes the
		/// Rectangle first.
		/// </summary>
		public static Rectangle operator + ( UIElementMargins margins, Rectangle rect )
		{
			return rect + margins;
		}

		/// <summary>
		/// Grows the rectangle outward: it moves left by Left and up by Top, widens by Left+Right
		/// and heightens by Top+Bottom. Example: rect (10,10,100,20) with margins 2,3,4,5 gives
		/// (8,7,106,28). With the default -1 margins it shrinks instead, to (11,11,98,18). A null
		/// margins object, tested by reference through the object cast, leaves the rectangle
		/// unchanged.
		/// </summary>
		public static Rectangle operator +( Rectangle rect, UIElementMargins margins )
		{
			if ( (object)margins == null )
				return rect;

			rect.X      -= margins.leftMargin;
			rect.Width  += ( margins.leftMargin + margins.rightMargin );

			rect.Y      -= margins.topMargin;
			rect.Height += ( margins.topMargin + margins.bottomMargin );

			return rect;
		}

		/// <summary>
		/// Lets margins appear on either side of -; the work is done by the overload that takes the
		/// Rectangle first.
		/// </summary>
		public static Rectangle operator -( UIElementMargins margins, Rectangle rect )
		{
			return rect - margins;
		}

		/// <summary>
		/// The inverse of +: moves in by Left and Top and shrinks by the margin sums. Example: rect
		/// (8,7,106,28) with margins 2,3,4,5 gives back (10,10,100,20). Null margins return the
		/// rectangle unchanged.
		/// </summary>
		public static Rectangle operator -( Rectangle rect, UIElementMargins margins )
		{
			if ( (object)margins == null )
				return rect;

			rect.X      += margins.leftMargin;
			rect.Width  -= ( margins.leftMargin + margins.rightMargin );

			rect.Y		+= margins.topMargin;
			rect.Height -= ( margins.topMargin + margins.bottomMargin );

			return rect;
		}

		#endregion Operators

        /// <summary>
        /// The class describing the type converter for the UIElementMargins object
        /// </summary>
        public sealed class UIElementMarginsTypeConverter : ExpandableObjectConverter
        {
            #region CanConvertTo

			/// <summary>Determines if the type descriptor can convert to the specified type.
			/// </summary>
			/// <param name="context">An ITypeDescriptorContext that provides a format context that can be used to extract additional information about the environment from which this converter is being invoked. This parameter or properties of this parameter may be null.</param>
			/// <param name="destinationType">A Type that represents the type to convert the value to.</param>
			/// <returns>True if this converter can perform the conversion. </returns>                        
            public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
            {
                // Reporting InstanceDescriptor as a target lets the designer serializer ask
                // ConvertTo for a constructor call to emit in generated code.
                if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
                {
                    return true;
                }
                return base.CanConvertTo(context, destinationType);
            }

            #endregion //CanConvertTo	

			#region ConvertTo

			/// <summary>Converts the given value to the specified type.
			/// </summary>
			/// <param name="context">An ITypeDescriptorContext that provides a format context that can be used to extract additional information about the environment from which this converter is being invoked. This parameter or properties of this parameter may be null.</param>
			/// <param name="culture">The System.Globalization.CultureInfo to use as the current culture.</param>
			/// <param name="value">The Object to convert to a value</param>
			/// <param name="destinationType">The Type to convert the value to. </param>
			/// <returns>The converted value</returns>
			/// <exception cref="System.ArgumentNullException">The destinationType parameter is a null reference (Nothing in Visual Basic). </exception>                        
            public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
            {
                if (destinationType == null)
                {
                    throw new ArgumentNullException(SR.GetString("LE_V2_Exception_10"));
                }

                // Try to convert to an InstanceDescriptor if possible
                if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor)
                    && value is UIElementMargins)
                {
                    // The four-int constructor declared above is public, so the first lookup finds
                    // it and the descriptor records the current four margins. The true argument
                    // marks that constructor call as a complete description, so no further
                    // property assignments are generated.
                    UIElementMargins pad = (UIElementMargins)value;

					// First try to find a public constructor taking 4 args. If not found, then
					// try to find a public constructor taking 1 UIElementMargins argument.
					//
					System.Reflection.ConstructorInfo ctor = typeof(UIElementMargins).GetConstructor(
						new System.Type[] { typeof(int), typeof(int), typeof(int), typeof(int) } );
					if ( null != ctor )
						return new System.ComponentModel.Design.Serialization.InstanceDescriptor(
							ctor, new object[] { pad.leftMargin, pad.topMargin, pad.rightMargin, pad.bottomMargin }, true );

					ctor = typeof(UIElementMargins).GetConstructor( new System.Type[] { typeof(UIElementMargins) } );
					if ( ctor != null )
						return new System.ComponentModel.Design.Serialization.InstanceDescriptor(
							ctor, new object[] { pad }, true);
                }
                // Any other value or destination type falls back to ExpandableObjectConverter,
                // which also supplies the expandable sub-properties in a property grid.
                return base.ConvertTo (context, culture, value, destinationType);
            }
			#endregion //ConvertTo
		}
	}

	#endregion UIElementMargins Class

	#region MarqueeInfo Class

	/// <summary>
	/// A class that encapsulates the various properties that define a marquee.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public partial class MarqueeInfo : SubObjectBase
	{
		#region Private Variables

		private MarqueeStyle marqueeStyle = Infragistics.Win.UltraWinStatusBar.MarqueeStyle.Scrolling;
		private Direction marqueeDirection = Direction.RightToLeft;
		private bool isActive = false;
		private int scrollAmount = 1;
		private int delay = 100;
        /// <summary>
        /// Created by the first StartTimer call, then disposed and set to null by StopTimer, so a
        /// non-null timer means the animation has been started and not yet stopped.
        /// </summary>
        private System.Windows.Forms.Timer timer = null;
		private UltraStatusPanel parentPanel = null;
		/// <summary>
		/// For Typing, the prefix of the panel text shown so far; it grows by one character per
		/// tick.
		/// </summary>
		private string currentText = null;
		/// <summary>
		/// Panel text captured in Start; CurrentText compares against it to notice that the panel
		/// text has changed.
		/// </summary>
		private string lastPanelText = null;
		/// <summary>
		/// Accumulated displacement of the text from the element's inner rectangle for the moving
		/// styles; each tick adds or subtracts MarqueeScrollAmount on one axis.
		/// </summary>
		private Point offset = Point.Empty;
		/// <summary>
		/// Flashing toggles this every tick; IsItemVisible reports it only for that style.
		/// </summary>
		private bool isVisible = true;
        private const MarqueeStyle DefaultMarqueeStyle = Infragistics.Win.UltraWinStatusBar.MarqueeStyle.Scrolling;
		private const Direction DefaultDirection = Direction.RightToLeft;
		private const bool DefaultIsActive = false;
		private const int DefaultScrollAmount = 1;
		private const int MinimumDelay = 1;
		private const int DefaultDelay = 100;
        private System.EventHandler tickEventHandler = null;
        /// <summary>
        /// The direction actually travelled for Bouncing; it flips at each edge, while
        /// MarqueeDirection keeps the user's setting.
        /// </summary>
        private Direction scrollDirection = Direction.RightToLeft;

		#endregion Private Variables

		// ------------------------------------------------------------------------
		#region Constructor

		/// <summary>
		/// Initializes a new <see cref="MarqueeInfo"/> instance.
		/// </summary>
		/// <param name="parentPanel">StatusPanel that owns this object.</param>
		public MarqueeInfo( UltraStatusPanel parentPanel )
		{
			// A marquee always belongs to a panel, and many members dereference parentPanel on the
			// assumption that it is set.
			if ( parentPanel == null )
				throw new ArgumentNullException(SR.GetString("LE_V2_Exception_11"));

			this.parentPanel = parentPanel;
		}

		#endregion Constructor
		// ------------------------------------------------------------------------

		#region Public Properties

		/// <summary>
		/// <p class="body">Sets and retrieves the type of marquee.</p>
		/// <p class="note"><b>Note:</b> The default setting is <b>Scrolling</b>.</p>
		/// <seealso cref="MarqueeStyle"/>
		/// <seealso cref="UltraStatusPanel.MarqueeSettings"/>
		/// <seealso cref="UltraStatusPanel.Style"/>
		/// </summary>
		[DefaultValue( Infragistics.Win.UltraWinStatusBar.MarqueeStyle.Scrolling )]
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_MarqueeInfo_P_MarqueeStyle")]
		public MarqueeStyle MarqueeStyle
		{
			get
			{
				return this.marqueeStyle;
			}
			set
			{
				// An unchanged value returns at once and an undefined enum value throws. Restart
				// acts only while the marquee is active, so the new style's per-style state is set
				// up before the change is announced.
				if ( this.marqueeStyle == value )
					return;

				if ( !Enum.IsDefined( typeof( MarqueeStyle ), value ) )
					throw new InvalidEnumArgumentException( "value",
						(int)value, typeof( MarqueeStyle ) );

				this.marqueeStyle = value;
               this.Restart();

				this.NotifyPropChange( StatusBarPropertyIds.MarqueeStyle );
			}
		}

		/// <summary>
		/// <p class="body">Sets and retrieves the scroll direction for this marquee.</p>
		/// <p class="note"><b>Note:</b> By default the setting is <b>RightToLeft</b>.</p>
		/// <seealso cref="Direction"/>
		/// </summary>
		/// <remarks>
		/// <p class="body">When the <see cref="MarqueeStyle"/> is set to <b>Scrolling</b> or <b>Sliding</b>, you can specify <b>Up</b>, <b>Down</b>, <b>Left</b> or <b>Right</b> as the scrolling direction.  When the <b>MarqueStyle</b> is set to <b>Bouncing</b> you can specify only <b>Up</b> or <b>Right</b> as the scrolling direction.  </p>
		/// </remarks>
		[DefaultValue( Infragistics.Win.UltraWinStatusBar.Direction.RightToLeft )]
		[LocalizedDescription("LD_MarqueeInfo_P_MarqueeDirection")]
		[LocalizedCategory("LC_Appearance")]
		public Direction MarqueeDirection
		{
			get
			{
				return this.marqueeDirection;
			}
			set
			{
				// While running, Restart goes through Start again, so the moving styles begin from
				// a reset scroll state in the new direction.
				if ( this.marqueeDirection == value )
					return;

				if ( !Enum.IsDefined( typeof( Direction ), value ) )
					throw new InvalidEnumArgumentException( "value",
						(int)value, typeof( Direction ) );

				this.marqueeDirection = value;
				this.Restart();

				this.NotifyPropChange( StatusBarPropertyIds.Direction );
			}
		}

		/// <summary>
		/// <p class="body">Sets and retrieves whether this marquee is animating.</p>
		/// <seealso cref="UltraStatusPanel.MarqueeSettings"/>
		/// </summary>
		[DefaultValue(false)]
		[LocalizedDescription("LD_MarqueeInfo_P_IsActive")]
		[LocalizedCategory("LC_Behavior")]
		public bool IsActive
		{
			get
			{
				return this.IsValidObject && this.isActive;
			}
			set
			{
				// The two checks together return whenever the value is unchanged. For true,
				// isActive is set, Restart stops and starts, and Start runs once more; Start calls
				// Stop first, so only one running timer results. For false, Restart does nothing
				// because the getter now reports false, and Stop disposes the timer. Start returns
				// early when the panel is not a marquee panel or has no status bar.
				if ( this.isActive == value && value == true )
					return;

				if ( this.isActive == false && value == false )
					return;

				this.isActive = value;
				this.Restart();

				if ( value )
					this.Start();
				else
					this.Stop();
			}
		}

        
		/// <summary>
		/// <p class="body">Sets and retrieves the distance (in pixels) to advance each time a marquee advances.</p>
		/// </summary>
		[LocalizedDescription("LD_MarqueeInfo_P_MarqueeScrollAmount")]
		[LocalizedCategory("LC_Behavior")]
		[DefaultValue( 1 )]
		public int MarqueeScrollAmount
		{
			get
			{
				return this.scrollAmount;
			}
			set
			{
				if ( this.scrollAmount == value )
					return;

				// A zero or negative step is rejected. DetermineNextPosiiton uses the value
				// unchanged, so a larger value moves the text faster at the same delay.
				if ( value < 1 )
				{
					throw new ArgumentOutOfRangeException();
				}

				this.scrollAmount = value;
				this.NotifyPropChange( StatusBarPropertyIds.ScrollAmount );
			}
		}

		/// <summary>
		/// <p class="body">Sets and retrieves the delay (in milliseconds) between animation. </p>
		/// <para class="note"><b>Note:</b> The default setting is 100.</para>
		/// </summary>
		[LocalizedDescription("LD_MarqueeInfo_P_Delay")]
		[DefaultValue( 100 )]
		[LocalizedCategory("LC_Behavior")]
		public int Delay
		{
			get
			{
				return this.delay;
			}
			set
			{
				if ( this.delay == value )
					return;

				// Values below MinimumDelay are clamped instead of rejected: setting 0 or -50
				// stores 1, and if the delay is already 1 the call does nothing and raises no
				// notification. A running timer picks up the new interval at once.
				if ( value < 1 )
				{
					if ( this.delay == 1 )
						return;

					this.delay = 1;
				}
				else
				{
					this.delay = value;
				}

				if ( this.timer != null )
                    this.timer.Interval = this.delay;

				this.NotifyPropChange( StatusBarPropertyIds.Delay );
			}
		}

		/// <summary>
		/// <p class="body">Retrieves the portion of the text that is currently being displayed by the marquee.</p>
		/// <p class="note"><b>Note: </b> This property is not available at design-time.</p>
		/// </summary>
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public string CurrentText
		{
			get
			{
				// For every style other than Typing, and for Typing while stopped, the whole panel
				// text is shown.
				if ( !this.IsValidObject )
					return string.Empty;

				MarqueeStyle ms = this.MarqueeStyle;

				// Typing shows only the prefix built up by AnimateMarquee. When the panel text no
				// longer matches the remembered text, this getter empties currentText and remembers
				// the new text, so typing begins again from nothing.
				if ( ms == Infragistics.Win.UltraWinStatusBar.MarqueeStyle.Typing )
				{
					if ( !this.IsActive )
						return this.parentPanel.Text;

					// only change the current text if the string has been changed
					if ( this.lastPanelText != this.parentPanel.Text )
					{
						this.currentText = string.Empty;
						this.lastPanelText = this.parentPanel.Text;
					}

					return this.currentText;
				}
				else
					return this.parentPanel.Text;
			}
		}

		/// <summary>
		/// Retrieves the direction of the current scroll action. This value
		/// can be different from <see cref="MarqueeDirection"/> for the
		/// Bouncing <see cref="MarqueeStyle"/>.
		/// </summary>
		private Direction CurrentScrollDirection
		{
			get
			{
				// Bouncing follows the internal scrollDirection, which flips at the edges; every
				// other style moves in MarqueeDirection.
				if ( this.MarqueeStyle == MarqueeStyle.Bouncing )
					return this.scrollDirection;

				return this.MarqueeDirection;
			}
		}

		/// <summary>
		/// Retrieves whether we have a valid StatusPanel object and
		/// the current <see cref="UltraStatusPanel.Style"/> is
		/// appropriate for the marquee.
		/// </summary>
		private bool IsValidObject
		{
			get
			{
				// The marquee operates only while both objects are alive and the panel's style is
				// Marquee; IsActive, CurrentText, Start and every tick check this.
				return this.parentPanel != null
					&& !this.parentPanel.Disposed
					&& !this.Disposed
					&& this.parentPanel.Style == PanelStyle.Marquee;
			}
		}

		/// <summary>
		/// Returns true if the marquee style is not Flashing or the
		/// panel visibility flag is set to true while in Flashing style.
		/// </summary>
		internal bool IsItemVisible
		{
			get
			{
				// Drawing code can ask this for any style; only Flashing can report hidden.
				if ( this.MarqueeStyle != MarqueeStyle.Flashing )
					return true;

				return this.isVisible;
			}
		}

		private System.EventHandler TickEventHandler
		{
			get
			{
				// Cached so that the -= in StopTimer removes exactly the delegate StartTimer
				// added.
				if ( this.tickEventHandler == null )
                    this.tickEventHandler = new System.EventHandler( this.OnTimerTick );

				return this.tickEventHandler;
			}
		}

		#endregion Public Properties
		// ------------------------------------------------------------------------

		#region Private Methods

		private void OnTimerTick( object sender, System.EventArgs e )
		{
			// A tick that finds the marquee inactive, for example because the panel is no longer a
			// marquee panel, shuts the timer down instead of animating.
			if ( !this.IsActive )
			{
				this.Stop();
				return;
			}

			this.AnimateMarquee();
		}

		private void StartTimer()
		{
			// The timer is created lazily through Utilities.CreateTimer and wired to OnTimerTick
			// only once.
			if ( this.timer == null )
			{
                this.timer = Utilities.CreateTimer();
				this.timer.Tick += this.TickEventHandler;
			}

			// The interval is refreshed on every start in case Delay changed while no timer
			// existed.
			if ( this.timer.Interval != this.Delay )
				this.timer.Interval = this.Delay;

			if ( !this.timer.Enabled )
				this.timer.Start();
		}

		private void StopTimer()
		{
			// The timer is disposed, not just stopped, so each Start builds a fresh one; the
			// handler is removed first so the disposed timer keeps no reference to this object.
			if ( this.timer == null )
				return;

			this.timer.Stop();
			this.timer.Tick -= this.TickEventHandler;
			this.timer.Dispose();

			this.timer = null;
		}

		#endregion Private Methods
		// ------------------------------------------------------------------------

		#region Public Methods

		/// <summary>
		/// Call this method to start the Marquee animation.
		/// </summary>
		public void Start()
		{
			// Nothing starts unless the panel is a marquee panel inside a status bar.
			if ( !this.IsValidObject )
				return;

			if ( this.parentPanel.UltraStatusBar == null )
				return;

			// first call Stop to stop the current animation if any.
			// Stop is safe meaning you can call Stop even if the timer
			// is not active.
			//
			this.Stop();

			// now that we have a status bar this marquee belongs to
			// (the panel belongs to it and this object belongs to the
			// panel), set the state to Start.
			//
			this.isActive = true;

			// remember the current text of the panel
			//
			this.lastPanelText = this.parentPanel.Text;

			// initialize some variables depending on the marquee style
			//
			switch ( this.MarqueeStyle )
			{
				// The moving styles start from ResetScrollState, and Typing starts with no
				// characters shown, so the first tick shows one.
				case MarqueeStyle.Scrolling:
				case MarqueeStyle.Sliding:
				case MarqueeStyle.Bouncing:
					this.ResetScrollState();
					break;

				case MarqueeStyle.Typing:
					this.currentText = string.Empty;
					break;

				case MarqueeStyle.Flashing:
					// set the visible flag to true so we can
					// make it false in the very first tick
					//
					this.isVisible = true;
					break;
			}

			// The first tick arrives after Delay milliseconds; nothing animates at the moment
			// Start is called.
			this.StartTimer();
		}

		/// <summary>
		/// Call this method to stop the Marquee animation.
		/// </summary>
		public void Stop()
		{
			// Stop can be called repeatedly: StopTimer returns when no timer exists, and the flag
			// is simply cleared.
			this.StopTimer();
			this.isActive = false;
		}



		/// <summary>
		/// Returns where the marquee content should be drawn inside rect. Inactive, Typing and
		/// Flashing marquees draw at rect itself; the moving styles are shifted by the offset and
		/// sized by the measured content along the direction of travel. Example: rect (0,0,100,20),
		/// offset (-30,0) and content width 150 moving horizontally give (-30,0,150,20).
		/// </summary>
		internal Rectangle GetMarqueeBounds( Rectangle rect )
		{
			if ( !this.IsActive )
				return rect;

			switch ( this.MarqueeStyle )
			{
				case MarqueeStyle.Scrolling:
				case MarqueeStyle.Sliding:
				case MarqueeStyle.Bouncing:
					break;

				case MarqueeStyle.Typing:
				case MarqueeStyle.Flashing:
					return rect;
			}

			Rectangle _r = Rectangle.Empty;
			Size _textSize = this.parentPanel.ImageAndTextSize;

			// Horizontal travel uses the measured width and the full height of rect; vertical
			// travel uses the full width and the measured height.
			if ( this.CurrentScrollDirection == Direction.RightToLeft
				|| this.CurrentScrollDirection == Direction.LeftToRight )
			{
				_r = new Rectangle( rect.X + this.offset.X,
					rect.Y + this.offset.Y,
					// we know how wide the text with images is
					// so we will use it
					_textSize.Width,
					// we will cheat just a tad. we know the height
					// of the text, images will be resized to fit when
					// drawn.
					rect.Height );
			}
			else
			{
				_r = new Rectangle( rect.X + this.offset.X,
					rect.Y + this.offset.Y,
					// we will cheat just a tad. we know the height
					// of the text, images will be resized to fit when
					// drawn.
					rect.Width,
					// we know how high the text with images is
					// so we will use it
					_textSize.Height );
			}

			return _r;
		}

		/// <summary>
		/// Stop clears the flag and disposes the timer; Start then rebuilds the per-style state and
		/// a new timer. Nothing happens when the marquee is inactive, so property setters can call
		/// this at any time.
		/// </summary>
		internal void Restart()
		{
			if ( !this.IsActive )
				return;

			this.Stop();
			this.Start();
		}

		/// <summary>
		/// Stopping first disposes the timer and removes its tick handler before the base dispose
		/// runs.
		/// </summary>
		protected override void OnDispose()
		{
			this.Stop();
			base.OnDispose();
		}

		/// <summary>
		/// Advances one step for the moving styles, then applies that style's edge rule: Scrolling
		/// starts over once the text is fully out of view, Sliding stops at the edge, and Bouncing
		/// reverses. Flashing and Typing return at once, and a panel without a UI element is not
		/// moved.
		/// </summary>
		private void DetermineNextPosiiton()
		{
			if ( !this.IsValidObject )
				return;

			// only needed for style != Flashing, Typing
			if ( this.MarqueeStyle == MarqueeStyle.Flashing 
				|| this.MarqueeStyle == MarqueeStyle.Typing )
				return;

			UIElement _relativeElement = this.parentPanel.UIElement;
			Direction _dir = this.CurrentScrollDirection;

			if ( _relativeElement == null )
				return;

			// The offset moves by MarqueeScrollAmount: negative X for right-to-left, positive Y
			// for top-to-bottom, and so on. Example: a step of 3 from offset (0,0) moving
			// right-to-left gives (-3,0).
			switch ( _dir )
			{
				case Direction.RightToLeft:
					this.offset.Offset( -this.scrollAmount, 0 );
					break;
				case Direction.LeftToRight:
					this.offset.Offset( this.scrollAmount, 0 );
					break;
				case Direction.TopToBottom:
					this.offset.Offset( 0, this.scrollAmount );
					break;
				case Direction.BottomToTop:
					this.offset.Offset( 0, -this.scrollAmount );
					break;
			}

			// Bounds are measured after the move, so the edge checks below see the new position.
			Rectangle _rectEl = _relativeElement.RectInsideBorders;
			Rectangle _rectText = this.GetMarqueeBounds( _rectEl );

			switch ( this.MarqueeStyle )
			{
				case MarqueeStyle.Scrolling:
					{
						// by default we make ourselves 1 px bigger so if it 
						// is off one pixel, it will reset (wasn't happening
						// in really small controls)
						//
						Rectangle _rectEl_15px = _rectEl;
						// Example: an element spanning X 0 to 100 is inflated to -1 to 101. A
						// 50-pixel-wide text scrolling left stops intersecting once its right edge
						// reaches -1, which happens at offset -51, and the scroll state is then
						// reset.
						_rectEl_15px.Inflate( 1, 1 );

						if ( !_rectEl_15px.IntersectsWith( _rectText ) )
						{
							// start over
							this.ResetScrollState();
							return;
						}
					}
					break;

				case MarqueeStyle.Sliding:
					// Sliding calls Stop, which clears isActive, once the leading edge lines up.
					// Example for right-to-left in an element spanning 0 to 100: a 40-pixel text
					// stops when its left edge reaches 0 or less. A 150-pixel text stops when its
					// right edge reaches 100 or less, that is, at offset -50 or lower.
					if ( _dir == Direction.RightToLeft )
					{
						// if the text is wider than the element, check if the
						// right side of the text has hit the right side of the
						// element
						//
						if ( _rectText.Width > _rectEl.Width
							&& _rectText.Right <= _rectEl.Right )
						{
							this.Stop();
							return;
						}

						// if the text is narrower than the element, check if
						// its left side has hit the element's left side
						//
						if ( _rectText.Width <= _rectEl.Width
							&& _rectText.Left <= _rectEl.Left )
						{
							this.Stop();
							return;
						}
					}
					else if ( _dir == Direction.LeftToRight )
					{
						// if the text is wider than the element, check if the
						// left side of the text has hit the left side of the
						// element
						//
						if ( _rectText.Width > _rectEl.Width
							&& _rectText.Left >= _rectEl.Left )
						{
							this.Stop();
							return;
						}

						// if the text is narrower than the element, check if
						// its right side has hit the element's right side
						//
						if ( _rectText.Width <= _rectEl.Width
							&& _rectText.Right >= _rectEl.Right )
						{
							this.Stop();
							return;
						}
					}
					else if ( _dir == Direction.TopToBottom )
					{
						// if the text is wider than the element, check if the
						// top side of the text has hit the top side of the
						// element
						//
						if ( _rectText.Height > _rectEl.Height
							&& _rectText.Top >= _rectEl.Top )
						{
							this.Stop();
							return;
						}

						// if the text is narrower than the element, check if
						// its bottom side has hit the element's bottom side
						//
						if ( _rectText.Height <= _rectEl.Height
							&& _rectText.Bottom >= _rectEl.Bottom )
						{
							this.Stop();
							return;
						}
					}
					else if ( _dir == Direction.BottomToTop )
					{
						// if the text is wider than the element, check if the
						// bottom side of the text has hit the bottom side of the
						// element
						//
						if ( _rectText.Height > _rectEl.Height
							&& _rectText.Bottom <= _rectEl.Bottom )
						{
							this.Stop();
							return;
						}

						// if the text is narrower than the element, check if
						// its top side has hit the element's top side
						//
						if ( _rectText.Height <= _rectEl.Height
							&& _rectText.Top <= _rectEl.Top )
						{
							this.Stop();
							return;
						}
					}

					break;

				case MarqueeStyle.Bouncing:
					// Bouncing uses the same edge tests as Sliding but flips scrollDirection
					// instead of stopping and keeps the offset, so the next tick moves back the
					// other way. Example: a 40-pixel text moving left in a 0-to-100 element turns
					// right when its left edge reaches 0, and turns left again when its right edge
					// reaches 100.
					if ( _dir == Direction.RightToLeft )
					{
						// if the text is wider than the element, check if the
						// right side of the text has hit the right side of the
						// element
						//
						if ( _rectText.Width > _rectEl.Width
							&& _rectText.Right <= _rectEl.Right )
						{
							this.scrollDirection = Direction.LeftToRight;
							return;
						}

						// if the text is narrower than the element, check if
						// its left side has hit the element's left side
						//
						if ( _rectText.Width <= _rectEl.Width
							&& _rectText.Left <= _rectEl.Left )
						{
							this.scrollDirection = Direction.LeftToRight;
							return;
						}
					}
					else if ( _dir == Direction.LeftToRight )
					{
						// if the text is wider than the element, check if the
						// left side of the text has hit the left side of the
						// element
						//
						if ( _rectText.Width > _rectEl.Width
							&& _rectText.Left >= _rectEl.Left )
						{
							this.scrollDirection = Direction.RightToLeft;
							return;
						}

						// if the text is narrower than the element, check if
						// its right side has hit the element's right side
						//
						if ( _rectText.Width <= _rectEl.Width
							&& _rectText.Right >= _rectEl.Right )
						{
							this.scrollDirection = Direction.RightToLeft;
							return;
						}
					}
					else if ( _dir == Direction.TopToBottom )
					{
						// if the text is wider than the element, check if the
						// top side of the text has hit the top side of the
						// element
						//
						if ( _rectText.Height > _rectEl.Height
							&& _rectText.Top >= _rectEl.Top )
						{
							this.scrollDirection = Direction.BottomToTop;
							return;
						}

						// if the text is narrower than the element, check if
						// its bottom side has hit the element's bottom side
						//
						if ( _rectText.Height <= _rectEl.Height
							&& _rectText.Bottom >= _rectEl.Bottom )
						{
							this.scrollDirection = Direction.BottomToTop;
							return;
						}
					}
					else if ( _dir == Direction.BottomToTop )
					{
						// if the text is wider than the element, check if the
						// bottom side of the text has hit the bottom side of the
						// element
						//
						if ( _rectText.Height > _rectEl.Height
							&& _rectText.Bottom <= _rectEl.Bottom )
						{
							this.scrollDirection = Direction.TopToBottom;
							return;
						}

						// if the text is narrower than the element, check if
						// its top side has hit the element's top side
						//
						if ( _rectText.Height <= _rectEl.Height
							&& _rectText.Top <= _rectEl.Top )
						{
							this.scrollDirection = Direction.TopToBottom;
							return;
						}
					}

					break;
			}
		}

		/// <summary>
		/// Advances the marquee animation by one step. This is called
		/// by the internal timer based on the delay value.
		/// </summary>
		private void AnimateMarquee()
		{
			// One timer tick: update the state for the current style, then dirty the panel's child
			// elements so the next paint reads the new offset, text or visibility.
			if ( !this.IsValidObject )
				return;

			switch ( this.MarqueeStyle )
			{
				case MarqueeStyle.Scrolling:
				case MarqueeStyle.Sliding:
				case MarqueeStyle.Bouncing:
					this.DetermineNextPosiiton();
					break;

				case MarqueeStyle.Typing:
                {
					if ( this.parentPanel.Text == null
						|| this.parentPanel.Text.Length == 0 )
					{
						this.currentText = string.Empty;
					}
					else
					{
						// Typing adds one character per tick, then shows nothing for one tick
						// before starting over. Example with the panel text "Ready": 1, 2, 3, 4
						// and 5 characters, then 0, then 1 again. Reading CurrentText here can
						// itself empty currentText if the panel text has changed.
						int _currLen = this.CurrentText == null ? 0 : this.CurrentText.Length;
						int _textLen = this.parentPanel.Text.Length;
						int _charCount = _currLen >= _textLen ? 0 : _currLen + 1;

						this.currentText = this.parentPanel.Text.Substring( 0, _charCount );
					}					
					break;
                }
				case MarqueeStyle.Flashing:
					// Flashing flips visibility on every tick, so one full on-off cycle takes two
					// delays: 200 ms at the default of 100.
					this.isVisible = !this.isVisible;
					break;
			}

			UIElement _relativeElement = this.parentPanel.UIElement;

			if ( _relativeElement != null )
			{
				// since we changed parts of the panel, we need to
				// redraw the panel
				//
				_relativeElement.DirtyChildElements();
			}
		}

		#endregion Public Methods
		// ------------------------------------------------------------------------

		#region Helper Methods

		/// <summary>
		/// Reset all the properties to their defaults
		/// </summary>
		[EditorBrowsable( EditorBrowsableState.Advanced )]
		public void Reset()
		{
			// IsActive is reset first so the marquee is already stopped when the later setters
			// call Restart, which then does nothing; each property that changes still raises its
			// own notification.
			this.IsActive = DefaultIsActive;
			this.MarqueeStyle = DefaultMarqueeStyle;
			this.Delay = DefaultDelay;
			this.MarqueeDirection = DefaultDirection;
			this.MarqueeScrollAmount = DefaultScrollAmount;
		}

		/// <summary>
		/// Returns a string representation of this object.
		/// </summary>
		public override string ToString()
		{
			return string.Format( "MarqueeInfo [{0}], Direction = {1}", 
				this.MarqueeStyle, 
				this.MarqueeDirection );
		}

		#endregion Helper Methods
	}

	#endregion MarqueeInfo Class

	#region MDIButtonUIElement Class

	/// <summary>
	/// An UIElement implementation of a button on which an Mdi Form's icon and text are displayed.
	/// </summary>
	public class MDIButtonUIElement : DependentImageAndTextButtonUIElement
	{
		#region Private Variables
		/// <summary>
		/// The represented form, its icon as an image, and the stream that image was decoded from.
		/// GDI+ needs the source stream of Image.FromStream to stay open for the image's lifetime,
		/// which is why iconStream is kept alongside formImage.
		/// </summary>
		private Form form = null;
		private Image formImage = null;
        private System.EventHandler textChangedHandler = null;
        private System.IO.Stream iconStream = null;
		#endregion Private Variables

		#region Constructor
		public MDIButtonUIElement(bool isActive, IUIElementImageAndTextProvider provider, UIElement parent)
			: base(provider, parent, UIElementButtonType.MDIButton)
		{
            // The initial checked state tells whether this form is the active MDI child when the
            // button is built.
            this.InitializeCheckState( isActive  );
		}
		#endregion Constructor

		#region Private Functions
        private System.EventHandler TextChangedHandler
        {
            get
            {
                // One delegate instance is reused for both adding and removing the TextChanged
                // subscription.
                if (this.textChangedHandler == null)
                    this.textChangedHandler = new System.EventHandler(this.form_TextChanged);

                return this.textChangedHandler;
            }
        }

		#endregion Private Functions

        #region Form
        /// <summary>
        /// Retrieves or sets the <see cref="System.Windows.Forms.Form"/> this mdi button UI element represents.
        /// </summary>
        public Form Form
        {
            get
            {
                return this.form;
            }
            set
            {
                // The same form means nothing to do. Otherwise the old form's TextChanged
                // subscription is dropped before the new one is added, so only the current form's
                // title changes repaint the button; then the icon is read again and the form
                // becomes the element's primary context.
                if (this.form == value)
                    return;

                if (this.form != null)
                    this.form.TextChanged -= this.TextChangedHandler;

                this.form = value;

                if (this.form != null)
                    this.form.TextChanged += this.TextChangedHandler;

                this.RefreshIcon();
                this.PrimaryContext = value;

                // only dirty if this is not inside of bounds calc manager
                if (!this.IsDrawing)
                    this.Invalidate();
            }
        }

        #endregion Form

        #region FormImage

        /// <summary>
        /// Retrieves the image of the icon retrieved from the form this element is based off of. (read-only).
        /// </summary>
        public Image FormImage
        {
            get
            {
                return this.formImage;
            }
        }

        private Infragistics.Win.UltraWinStatusBar.UltraStatusBar UltraStatusBar
		{
			// Null when the element is hosted by something other than an UltraStatusBar.
			get { return this.Control as Infragistics.Win.UltraWinStatusBar.UltraStatusBar; }
		}

		#endregion FormImage

		/// <summary>
		/// Returns the resolved button style of the owning status bar.
		/// </summary>
        public override UIElementButtonStyle ButtonStyle
        {
            get
            {
                // Falls back to the base style when the element is not inside an UltraStatusBar.
                Infragistics.Win.UltraWinStatusBar.UltraStatusBar statusBar = this.UltraStatusBar;

                if (null == statusBar)
                {
                    return base.ButtonStyle;
                }
                else
                {
                    return statusBar.ButtonStyleResolved;
                }
            }
        }

        /// <summary>
		/// Refreshes the icon by reading it from the form
		/// </summary>
        public void RefreshIcon()
        {
            // The old image is disposed before its stream is closed, since the image may still
            // read from that stream.
            if (this.formImage != null)
			{
				this.formImage.Dispose();
				this.formImage = null;

                if ( iconStream != null )
                {
                    iconStream.Close();
                    iconStream = null;
                }
			}

			Form form = this.form;

			if (form != null && form.Icon != null)
			{
                // Saving the icon into memory and rewinding to position 0 lets Image.FromStream
                // decode it from the start; without the rewind, reading would begin at the end of
                // the data. A form with a null Icon leaves FormImage null.
                iconStream = new System.IO.MemoryStream();
				form.Icon.Save(iconStream);
																iconStream.Position= 0;

																this.formImage = Image.FromStream(iconStream);
            }
        }

        #region OnCheckStateChange
        /// <summary>
        /// Called when MDIChild was activated.
        /// </summary>
        protected override void OnCheckStateChange()
        {
            try
            {
                // Checking the button either confirms the current state or activates the form. If
                // the form is already the active MDI child, the button is marked checked;
                // otherwise the form is activated. Any exception is ignored, and the base handler
                // still runs.
                if (this.form != null && this.form.MdiParent != null)
                {
                    // if we were just selected, mark us as checked,
                    // otherwise activate the form.
                    //
                    if (this.form == this.form.MdiParent.ActiveMdiChild)
                    {
                        this.InitializeCheckState( true );
                    }
                    else
                    {
                        this.form.Activate();
                    }
                }
            }
            catch
            {
                // ignore exceptions
            }

            base.OnCheckStateChange();
        }
        #endregion OnCheckStateChange

        #region CanClickButton
        /// <summary>
        /// Returns false if the button is already checked, so the active mdi child cannot be clicked again.
        /// </summary>
        protected override bool CanClickButton
        {
            get
            {
                // Prevent the mdi child from firing the click event when it's already active.
                if ( this.IsChecked )
                    return false;

                return base.CanClickButton;
            }
        }
        #endregion CanClickButton

        #region OnDispose
        /// <summary>
        /// Called when object is about to be disposed of
        /// </summary>
        protected override void OnDispose()
        {
            // Unhooking TextChanged stops the form from holding a reference to this element and
            // from invalidating it after disposal; the decoded icon image is disposed as well.
            if (this.form != null)
                this.form.TextChanged -= this.TextChangedHandler;

            if (this.form != null)
				this.form = null;

			if (this.formImage != null)
			{
				this.formImage.Dispose();
				this.formImage = null;
			}

			base.OnDispose();
		}
		#endregion OnDispose       

        #region form_TextChanged
        private void form_TextChanged(object sender, System.EventArgs e)
        {
            // A title change only invalidates the element; the invalidation is skipped while the
            // element is drawing.
            if (!this.IsDrawing)
                this.Invalidate();
        }
        #endregion form_TextChanged

        #region Base Class Overrides

        #region WantsMouseHoverNotification
        // Ensure that the mouse hover logic is enabled for the Mdi button.
        protected override bool WantsMouseHoverNotification
        {
            get
            {
                return true;
            }
        }
        #endregion WantsMouseHoverNotification
        #region OnMouseHover
        // Display a MdiButton specific tooltip.
        protected override void OnMouseHover()
        {
            // CharactersRendered below the text length means the title was clipped, and only then
            // is the full title shown for the panel found up the context chain. Example: a
            // 15-character title with 9 characters rendered shows the tooltip, while a fully drawn
            // title shows none.
            base.OnMouseHover();

            // If the text element is truncated ...
            if (this.ImageAndTextElement != null)
            {
                TextUIElementBase textElement = this.ImageAndTextElement.TextElement;
                if (textElement != null &&
                    textElement.Text != null &&
                    textElement.CharactersRendered < textElement.Text.Length)
                {
                    Infragistics.Win.UltraWinStatusBar.UltraStatusPanel panel =
                                        this.GetContext(typeof(Infragistics.Win.UltraWinStatusBar.UltraStatusPanel), true) as Infragistics.Win.UltraWinStatusBar.UltraStatusPanel;

                    this.UltraStatusBar.DisplayMDIPanelToolTip(panel, ((TextUIElementBase)this.ImageAndTextElement.TextElement).Text);
                }
            }
        }
        #endregion OnMouseHover
        #region OnMouseLeave
        // Hide the MdiButton tooltip
        protected override void OnMouseLeave()
        {
            // Hides the panel tooltip whether or not a hover showed one.
            this.UltraStatusBar.HidePanelToolTip();

            base.OnMouseLeave();
        }
        #endregion OnMouseLeave        
        #endregion Base Class Overrides
    }
	#endregion MDIButtonUIElement Class

    /// <summary>
    /// SuppressUnmanagedCodeSecurity skips the stack walk for unmanaged-code permission on each
    /// call into these imports; GetControlStatus asserts that permission itself.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [ComVisible(false)]
    internal class NativeMethods
    {
        #region CONSTANTS

        private const int EM_LINEINDEX = 0xbb;
        private const int WM_NCRBUTTONDOWN = 0xa4;
        private const int WM_NCLBUTTONDOWN = 0xa1;
        private const int HTBOTTOMRIGHT = 0x11;
        private const int WM_NCMOUSEMOVE = 0xa0;

        #endregion //CONSTANTS               
        #region Imports

        /// <summary>
        /// The two SendMessage imports differ in lParam type and return type: GetLineIndex uses
        /// this IntPtr-returning one, and the size-grip message uses the int one.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessage", CharSet = System.Runtime.InteropServices.CharSet.Auto)]
        private static extern IntPtr SendMessage(IntPtr hWnd, int wMsg, int wParam, int lParam);

        /// <summary>
        /// Fills the caller's 256-byte array with the state of every virtual key; SizeConst matches
        /// KeyCount.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetKeyboardState")]
        internal static extern int GetKeyboardState([In][Out][MarshalAs(UnmanagedType.LPArray, ArraySubType = UnmanagedType.I1, SizeParamIndex = 0, SizeConst = 256)] byte[] keyState);

        [DllImport("user32.dll", EntryPoint = "GetKeyState")]
        internal static extern short GetKeyState(int vkey);

        [DllImport("user32", EntryPoint = "SendMessage")]
        private static extern int SendMessage(IntPtr hWnd, int wMsg, int wParam, IntPtr lParam);

        #endregion Imports

        /// <summary>
        /// Returns the character index of the first character of the given line, as reported by
        /// EM_LINEINDEX; a null text box gives -1.
        /// </summary>
        internal static int GetLineIndex( int lineNumber, RichTextBox textBox )
        {
            if ( null == textBox )
                return -1;

            return SendMessage( textBox.Handle, EM_LINEINDEX, lineNumber, 0 ).ToInt32();
        }

        /// <summary>
        /// Asserts unmanaged-code permission for this call frame only, then sends the size-grip
        /// message to the control's window. Any failure, including a null control or a refused
        /// assertion, returns -1.
        /// </summary>
        internal static int GetControlStatus( Control control )
        {
            try
            {
                SecurityPermission sp = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );
                sp.Assert();

                return SendSizeGripMessage( control.Handle );
            }
            catch
            {
                return -1;
            }
        }

        private static int SendSizeGripMessage( IntPtr hwnd )
        {
            // WM_NCLBUTTONDOWN with HTBOTTOMRIGHT reports a left-button press on the bottom-right
            // sizing border, which starts the window's resize drag; the int result of SendMessage
            // is passed back unchanged.
            return SendMessage( hwnd, WM_NCLBUTTONDOWN, HTBOTTOMRIGHT, IntPtr.Zero );
        }
    }
}
