// Stands in for the status bar's enums, event arguments, string lookup and the sub-objects a
// panel owns (key state and progress settings), written from what UltraStatusPanel calls.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinProgressBar;

namespace Infragistics.Win.UltraWinStatusBar
{
	public enum PanelStyle { Text, AutoStatusText, Button, CharacterPosition, ControlContainer, CursorPosition, Date, KeyState, MDIList, Marquee, Progress, StateButton, Time }

	public enum PanelSizingMode { Fixed, Automatic, Spring }

	public enum Direction { RightToLeft, LeftToRight, TopToBottom, BottomToTop }

	public enum MarqueeStyle { Scrolling, Sliding, Bouncing, Typing, Flashing }

	public enum KeyStateDisplayStyle { ChangeText }

	public enum StatusBarPropertyIds
	{
		Appearance, BorderStyle, Bottom, CharacterPositionFormat, Checked, Control, CursorPositionFormat, DateTimeFormat,
		Delay, Direction, Enabled, FormatInfo, Index, KeyStateInfo, Left, MarqueeStyle, MinWidth, Padding, ProgressBarInfo,
		Right, ScrollAmount, SizingMode, Style, Text, ToolTipText, Top, Visible, Width, WrapText, Panels, Key, Value
	}

	public enum StatusBarEventIds { ButtonClick, BeforeDisplayCharacterPositionDialog, AfterDisplayCharacterPositionDialog }

	internal delegate void KeyStateChangedEventHandler( object sender, KeyDownEventArgs e );

	public delegate void PanelEventHandler( object sender, PanelEventArgs e );

	public delegate void CancelablePanelEventHandler( object sender, CancelablePanelEventArgs e );

	public class PanelEventArgs : EventArgs
	{
		private UltraStatusPanel panel;

		public PanelEventArgs( UltraStatusPanel panel )
		{
			this.panel = panel;
		}

		public UltraStatusPanel Panel { get { return this.panel; } }
	}

	public class CancelablePanelEventArgs : CancelEventArgs
	{
		private UltraStatusPanel panel;

		public CancelablePanelEventArgs( UltraStatusPanel panel )
		{
			this.panel = panel;
		}

		public UltraStatusPanel Panel { get { return this.panel; } }
	}

	internal static class SR
	{
		public static string GetString( string name, params object[] args )
		{
			return ResourceLookup.GetString( "Infragistics.Win.UltraWinStatusBar.strings", name, args );
		}
	}

	// The key a KeyState panel watches and whether it is toggled on.
	[TypeConverter( typeof( ExpandableObjectConverter ) )]
	public class KeyStateInfo : SubObjectBase
	{
		private Keys key = Keys.CapsLock;
		private bool toggled;
		private KeyStateDisplayStyle displayStyle = KeyStateDisplayStyle.ChangeText;

		public Keys Key
		{
			get { return this.key; }
			set
			{
				if ( this.key == value )
					return;
				this.key = value;
				this.NotifyPropChange( StatusBarPropertyIds.Key );
			}
		}

		public KeyStateDisplayStyle DisplayStyle
		{
			get { return this.displayStyle; }
			set
			{
				if ( this.displayStyle == value )
					return;
				this.displayStyle = value;
				this.NotifyPropChange( StatusBarPropertyIds.Style );
			}
		}

		[Browsable( false )]
		public bool Toggled
		{
			get { return this.toggled; }
			set { this.toggled = value; }
		}

		// The key's name while it is on; nothing while it is off.
		public string OnTextResolved { get { return this.key.ToString(); } }

		public string OffTextResolved { get { return string.Empty; } }

		public override bool ShouldSerialize()
		{
			return this.key != Keys.CapsLock || base.ShouldSerialize();
		}

		public void Reset()
		{
			this.Key = Keys.CapsLock;
			this.DisplayStyle = KeyStateDisplayStyle.ChangeText;
		}
	}

	// The range, value and label of a Progress panel; formatted by UltraProgressBar.FormatText.
	[TypeConverter( typeof( ExpandableObjectConverter ) )]
	public class ProgressBarInfo : SubObjectBase, IProgressBarInfo
	{
		private const string DefaultLabel = UltraProgressBar.LABEL_FORMATTED;
		private int minimum;
		private int maximum = 100;
		private int value;
		private string label = DefaultLabel;
		private bool showLabel = true;
		private ProgressBarStyle style = ProgressBarStyle.Continuous;
		private IFormatProvider formatInfo;
		private string percentFormat;
		private Orientation orientation = Orientation.Horizontal;
		private UIElementBorderStyle borderStyle = UIElementBorderStyle.None;
		private int segmentWidth = -1;
		private Appearance appearance;
		private Appearance fillAppearance;

		private void Set<T>( ref T field, T newValue, StatusBarPropertyIds id )
		{
			if ( object.Equals( field, newValue ) )
				return;
			field = newValue;
			this.NotifyPropChange( id );
		}

		public int Minimum { get { return this.minimum; } set { this.Set( ref this.minimum, value, StatusBarPropertyIds.Value ); } }

		public int Maximum { get { return this.maximum; } set { this.Set( ref this.maximum, value, StatusBarPropertyIds.Value ); } }

		// Kept within Minimum..Maximum when read.
		public int Value
		{
			get { return Math.Max( this.minimum, Math.Min( this.maximum, this.value ) ); }
			set { this.Set( ref this.value, value, StatusBarPropertyIds.Value ); }
		}

		public string Label { get { return this.label; } set { this.Set( ref this.label, value, StatusBarPropertyIds.Text ); } }

		public bool ShowLabel { get { return this.showLabel; } set { this.Set( ref this.showLabel, value, StatusBarPropertyIds.Visible ); } }

		public ProgressBarStyle Style { get { return this.style; } set { this.Set( ref this.style, value, StatusBarPropertyIds.Style ); } }

		[Browsable( false )]
		public IFormatProvider FormatInfo { get { return this.formatInfo; } set { this.formatInfo = value; } }

		public string PercentFormat { get { return this.percentFormat; } set { this.Set( ref this.percentFormat, value, StatusBarPropertyIds.Text ); } }

		public Orientation Orientation { get { return this.orientation; } set { this.Set( ref this.orientation, value, StatusBarPropertyIds.Direction ); } }

		public UIElementBorderStyle BorderStyle { get { return this.borderStyle; } set { this.Set( ref this.borderStyle, value, StatusBarPropertyIds.BorderStyle ); } }

		public int SegmentWidth { get { return this.segmentWidth; } set { this.Set( ref this.segmentWidth, value, StatusBarPropertyIds.Width ); } }

		// Colours of the unfilled part and of the filled part.
		public AppearanceBase Appearance
		{
			get
			{
				if ( this.appearance == null )
					this.appearance = new Appearance();
				return this.appearance;
			}
		}

		public AppearanceBase FillAppearance
		{
			get
			{
				if ( this.fillAppearance == null )
					this.fillAppearance = new Appearance();
				return this.fillAppearance;
			}
		}

		public override bool ShouldSerialize()
		{
			return this.minimum != 0 || this.maximum != 100 || this.value != 0 || this.label != DefaultLabel
				|| !this.showLabel || this.style != ProgressBarStyle.Continuous || base.ShouldSerialize();
		}

		public void Reset()
		{
			this.Minimum = 0;
			this.Maximum = 100;
			this.Value = 0;
			this.Label = DefaultLabel;
			this.ShowLabel = true;
			this.Style = ProgressBarStyle.Continuous;
		}

		private static void Resolve( AppearanceBase appearance, Color back, Color fore, ref AppearanceData data, ref AppearancePropFlags flags )
		{
			if ( appearance != null )
				AppearanceData.MergeAppearance( ref data, appearance.Data, ref flags );
			if ( ( flags & AppearancePropFlags.BackColor ) != 0 && !back.IsEmpty )
			{
				data.BackColor = back;
				flags &= ~AppearancePropFlags.BackColor;
			}
			if ( ( flags & AppearancePropFlags.ForeColor ) != 0 )
			{
				data.ForeColor = fore;
				flags &= ~AppearancePropFlags.ForeColor;
			}
		}

		public void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			Resolve( this.appearance, Color.Empty, SystemColors.ControlText, ref appearance, ref requestedProps );
		}

		public void ResolveFillAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			Resolve( this.fillAppearance, SystemColors.Highlight, SystemColors.HighlightText, ref appearance, ref requestedProps );
		}
	}
}

namespace Infragistics.Win.UltraWinStatusBar
{
	// The other half of the key state monitor: it reads the keyboard state through the Windows
	// calls of NativeMethods on every tick of the shared timer and reports the keys that changed.
	internal partial class KeyStateMonitor
	{
		private static void AddKeyStateChangedHandler( KeyStateChangedEventHandler handler )
		{
			keyStateChange += handler;
			if ( instance == null )
				instance = new KeyStateMonitor();
		}

		private static void RemoveKeyStateChangedHandler( KeyStateChangedEventHandler handler )
		{
			keyStateChange -= handler;
			if ( keyStateChange == null && instance != null )
			{
				instance.Dispose();
				instance = null;
			}
		}

		private void UpdateStates()
		{
			NativeMethods.GetKeyboardState( this.currentKeyStates );
		}

		private void timeElapsed_OnTimerTick( object sender, EventArgs e )
		{
			byte[] swap = this.previousKeyStates;
			this.previousKeyStates = this.currentKeyStates;
			this.currentKeyStates = swap;
			this.UpdateStates();
			KeyStateChangedEventHandler handler = keyStateChange;
			if ( handler == null )
				return;
			for ( int i = 0; i < KeyCount; i++ )
			{
				if ( this.currentKeyStates[i] != this.previousKeyStates[i] )
					handler( this, new KeyDownEventArgs( (Keys)i, ( this.currentKeyStates[i] & 0x80 ) != 0 ) );
			}
		}

		// Whether a toggle key (Caps Lock, Num Lock, Insert, Scroll Lock) is on.
		internal static bool GetToggleState( Keys key )
		{
			return ( NativeMethods.GetKeyState( (int)key ) & 1 ) != 0;
		}
	}

	// Lets the user move the caret of a CharacterPosition panel's text box to a line.
	internal class CaretPositionDialog : Form
	{
		private NumericUpDown line = new NumericUpDown();
		private RichTextBox box;

		public CaretPositionDialog()
		{
			Button ok = new Button();
			Button cancel = new Button();
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MinimizeBox = this.MaximizeBox = false;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.ClientSize = new Size( 220, 70 );
			this.line.SetBounds( 10, 10, 200, 20 );
			this.line.Minimum = 1;
			ok.Text = "OK";
			ok.DialogResult = DialogResult.OK;
			ok.SetBounds( 54, 40, 75, 23 );
			cancel.Text = "Cancel";
			cancel.DialogResult = DialogResult.Cancel;
			cancel.SetBounds( 135, 40, 75, 23 );
			this.Controls.AddRange( new Control[] { this.line, ok, cancel } );
			this.AcceptButton = ok;
			this.CancelButton = cancel;
		}

		public void InitializeDialog( RichTextBox box )
		{
			this.box = box;
			this.line.Maximum = Math.Max( 1, UltraStatusPanel.CountLines( box ) );
			this.line.Value = Math.Min( this.line.Maximum, box.GetLineFromCharIndex( box.SelectionStart ) + 1 );
		}

		protected override void OnClosed( EventArgs e )
		{
			if ( this.DialogResult == DialogResult.OK && this.box != null )
			{
				int index = this.box.GetFirstCharIndexFromLine( (int)this.line.Value - 1 );
				if ( index >= 0 )
					this.box.Select( index, 0 );
			}
			base.OnClosed( e );
		}
	}
}

namespace Infragistics.Win.UltraWinStatusBar
{
	public partial class MarqueeInfo
	{
		// Puts a moving marquee back at its start: Scrolling and Sliding enter from the side the
		// text travels from, Bouncing starts in place.
		private void ResetScrollState()
		{
			this.offset = Point.Empty;
			this.scrollDirection = this.marqueeDirection;
			UIElement element = this.parentPanel.UIElement;
			if ( element == null || this.marqueeStyle == MarqueeStyle.Bouncing )
				return;
			Rectangle rect = element.RectInsideBorders;
			Size size = this.parentPanel.ImageAndTextSize;
			switch ( this.marqueeDirection )
			{
				case Direction.RightToLeft: this.offset.X = rect.Width; break;
				case Direction.LeftToRight: this.offset.X = -size.Width; break;
				case Direction.TopToBottom: this.offset.Y = -size.Height; break;
				case Direction.BottomToTop: this.offset.Y = rect.Height; break;
			}
		}
	}
}
