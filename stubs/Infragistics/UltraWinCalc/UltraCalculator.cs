// Stands in for the calculator the calculator drop-down hosts: a display over a grid of buttons
// that works an immediate-execution calculation on decimals, with one memory.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	// Keys of the custom buttons shown in their own row while ShowCustomButtons is on.
	public class CalculatorButtonCollection : List<string>
	{
	}

	[ToolboxItem( false )]
	public class UltraCalculator : Control
	{
		private static readonly string[] memoryKeys = { "MC", "MR", "MS", "M+" };
		private static readonly string[] keys = { "7", "8", "9", "/", "Back", "4", "5", "6", "*", "CE", "1", "2", "3", "-", "C", "0", "+/-", ".", "+", "=" };
		private const string DefaultMemoryDisplayText = "M";

		private UltraCalculatorDropDown owner;
		private AppearanceHolder[] holders = new AppearanceHolder[4];
		private CalculatorButtonCollection buttons = new CalculatorButtonCollection();
		private List<KeyValuePair<string, Rectangle>> buttonRects = new List<KeyValuePair<string, Rectangle>>();
		private string hotKey;

		private decimal displayValue;
		private string entry;
		private decimal accumulator;
		private string pendingOp;
		private decimal memory;
		private bool error;

		private bool autoDetectDecimalSymbol = true;
		private bool autoDetectGroupSymbol = true;
		private string decimalSymbol = ".";
		private string groupSymbol = ",";
		private bool digitGrouping;
		private int groupSize = 3;
		private string memoryDisplayText = DefaultMemoryDisplayText;
		private bool showCustomButtons;
		private bool showMemoryButtons = true;

		public UltraCalculator( UltraCalculatorDropDown owner )
		{
			this.owner = owner;
			this.SetStyle( ControlStyles.Selectable, false );
			this.SetStyle( ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true );
			this.Size = new Size( 200, 180 );
		}

		#region Appearances

		private AppearanceHolder Holder( int i )
		{
			if ( this.holders[i] == null )
			{
				this.holders[i] = new AppearanceHolder();
				this.holders[i].SubObjectPropChanged += delegate( PropChangeInfo p ) { this.Invalidate(); };
			}
			return this.holders[i];
		}

		private bool Has( int i ) { return this.holders[i] != null && this.holders[i].HasAppearance; }

		public AppearanceBase Appearance { get { return this.Holder( 0 ).Appearance; } set { this.Holder( 0 ).Appearance = value; this.Invalidate(); } }
		public AppearanceBase ButtonAppearance { get { return this.Holder( 1 ).Appearance; } set { this.Holder( 1 ).Appearance = value; this.Invalidate(); } }
		public AppearanceBase ButtonHotTrackingAppearance { get { return this.Holder( 2 ).Appearance; } set { this.Holder( 2 ).Appearance = value; this.Invalidate(); } }
		public AppearanceBase EditAppearance { get { return this.Holder( 3 ).Appearance; } set { this.Holder( 3 ).Appearance = value; this.Invalidate(); } }

		public bool HasAppearance { get { return this.Has( 0 ); } }
		public bool HasButtonAppearance { get { return this.Has( 1 ); } }
		public bool HasButtonHotTrackingAppearance { get { return this.Has( 2 ); } }
		public bool HasEditAppearance { get { return this.Has( 3 ); } }

		public bool ShouldSerializeAppearance() { return this.Has( 0 ) && this.holders[0].ShouldSerialize(); }
		public bool ShouldSerializeButtonAppearance() { return this.Has( 1 ) && this.holders[1].ShouldSerialize(); }
		public bool ShouldSerializeButtonHotTrackingAppearance() { return this.Has( 2 ) && this.holders[2].ShouldSerialize(); }
		public bool ShouldSerializeEditAppearance() { return this.Has( 3 ) && this.holders[3].ShouldSerialize(); }

		public void ResetAppearance() { this.Holder( 0 ).Reset(); this.Invalidate(); }
		public void ResetButtonAppearance() { this.Holder( 1 ).Reset(); this.Invalidate(); }
		public void ResetButtonHotTrackingAppearance() { this.Holder( 2 ).Reset(); this.Invalidate(); }
		public void ResetEditAppearance() { this.Holder( 3 ).Reset(); this.Invalidate(); }

		#endregion Appearances

		#region Settings

		public bool AutoDetectDecimalSymbol { get { return this.autoDetectDecimalSymbol; } set { this.autoDetectDecimalSymbol = value; this.Invalidate(); } }
		public bool ShouldSerializeAutoDetectDecimalSymbol() { return !this.autoDetectDecimalSymbol; }
		public void ResetAutoDetectDecimalSymbol() { this.AutoDetectDecimalSymbol = true; }

		// The culture's symbol while auto-detection is on, the assigned one otherwise.
		public string DecimalSymbol
		{
			get { return this.autoDetectDecimalSymbol ? CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator : this.decimalSymbol; }
			set { this.decimalSymbol = value; this.Invalidate(); }
		}
		public bool ShouldSerializeDecimalSymbol() { return this.decimalSymbol != "."; }
		public void ResetDecimalSymbol() { this.DecimalSymbol = "."; }

		public bool AutoDetectGroupSymbol { get { return this.autoDetectGroupSymbol; } set { this.autoDetectGroupSymbol = value; this.Invalidate(); } }
		public bool ShouldSerializeAutoDetectGroupSymbol() { return !this.autoDetectGroupSymbol; }
		public void ResetAutoDetectGroupSymbol() { this.AutoDetectGroupSymbol = true; }

		public string GroupSymbol
		{
			get { return this.autoDetectGroupSymbol ? CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator : this.groupSymbol; }
			set { this.groupSymbol = value; this.Invalidate(); }
		}
		public bool ShouldSerializeGroupSymbol() { return this.groupSymbol != ","; }
		public void ResetGroupSymbol() { this.GroupSymbol = ","; }

		public bool DigitGrouping { get { return this.digitGrouping; } set { this.digitGrouping = value; this.Invalidate(); } }
		public bool ShouldSerializeDigitGrouping() { return this.digitGrouping; }
		public void ResetDigitGrouping() { this.DigitGrouping = false; }

		public int GroupSize { get { return this.groupSize; } set { this.groupSize = value; this.Invalidate(); } }
		public bool ShouldSerializeGroupSize() { return this.groupSize != 3; }
		public void ResetGroupSize() { this.GroupSize = 3; }

		public string MemoryDisplayText { get { return this.memoryDisplayText; } set { this.memoryDisplayText = value; this.Invalidate(); } }
		public bool ShouldSerializeMemoryDisplayText() { return this.memoryDisplayText != DefaultMemoryDisplayText; }
		public void ResetMemoryDisplayText() { this.MemoryDisplayText = DefaultMemoryDisplayText; }

		public bool ShowCustomButtons { get { return this.showCustomButtons; } set { this.showCustomButtons = value; this.LayoutButtons(); } }
		public bool ShouldSerializeShowCustomButtons() { return this.showCustomButtons; }
		public void ResetShowCustomButtons() { this.ShowCustomButtons = false; }

		public bool ShowMemoryButtons { get { return this.showMemoryButtons; } set { this.showMemoryButtons = value; this.LayoutButtons(); } }
		public bool ShouldSerializeShowMemoryButtons() { return !this.showMemoryButtons; }
		public void ResetShowMemoryButtons() { this.ShowMemoryButtons = true; }

		public CalculatorButtonCollection Buttons { get { return this.buttons; } }

		#endregion Settings

		#region Calculation

		public decimal DisplayValue { get { return this.displayValue; } }

		public bool HasCalculationErrorOccured { get { return this.error; } }

		public void Clear()
		{
			this.accumulator = 0;
			this.pendingOp = null;
			this.error = false;
			this.ClearEntry();
		}

		public void ClearEntry()
		{
			this.entry = null;
			this.displayValue = 0;
			this.Invalidate();
		}

		public void BackSpace()
		{
			if ( this.entry == null )
				return;
			this.entry = this.entry.Length > 1 ? this.entry.Substring( 0, this.entry.Length - 1 ) : null;
			this.displayValue = this.entry == null || this.entry == "-" ? 0 : decimal.Parse( this.entry, CultureInfo.InvariantCulture );
			this.Invalidate();
		}

		public void MemoryAdd() { this.MemoryAdd( this.displayValue ); }
		public void MemoryAdd( decimal number ) { this.memory += number; this.Invalidate(); }
		public void MemoryStore() { this.MemoryStore( this.displayValue ); }
		public void MemoryStore( decimal number ) { this.memory = number; this.Invalidate(); }
		public void MemoryClear() { this.memory = 0; this.Invalidate(); }

		public void MemoryRecall()
		{
			this.displayValue = this.memory;
			this.entry = null;
			this.Invalidate();
		}

		// Works one button: a digit, ".", an operator, "=", "+/-", "C", "CE", "Back" or a memory key.
		public void PushButton( string key )
		{
			OnBeforeButtonClickedEventArgs e = new OnBeforeButtonClickedEventArgs( key );
			if ( this.owner != null )
				this.owner.OnBeforeButtonClicked( this, e );
			if ( e.Cancel )
				return;

			if ( key.Length == 1 && ( char.IsDigit( key[0] ) || key == "." || key == this.DecimalSymbol ) )
				this.Type( char.IsDigit( key[0] ) ? key[0] : '.' );
			else if ( key == "+" || key == "-" || key == "*" || key == "/" )
				this.Operator( key );
			else if ( key == "=" )
			{
				this.Calculate();
				this.pendingOp = null;
				if ( this.owner != null )
					this.owner.OnAfterCalculationComplete( this, EventArgs.Empty );
			}
			else if ( key == "+/-" )
				this.Immediate( key );
			else
				this.Action( key );
			this.Invalidate();
		}

		private void Type( char c )
		{
			if ( this.error )
				this.Clear();
			string text = this.entry == null ? "" : this.entry;
			if ( c == '.' && text.IndexOf( '.' ) >= 0 )
				return;
			text = ( text == "" || text == "0" ) && c != '.' ? c.ToString() : text + c;
			this.entry = text == "." ? "0." : text;
			this.displayValue = decimal.Parse( this.entry, CultureInfo.InvariantCulture );
		}

		private void Operator( string op )
		{
			OnCalculatePendingEventArgs e = new OnCalculatePendingEventArgs( op );
			if ( this.owner != null )
				this.owner.OnBeforeCalculatePending( this, e );
			if ( e.Cancel )
				return;
			if ( this.entry != null || this.pendingOp == null )
				this.Calculate();
			this.pendingOp = op;
			if ( this.owner != null )
				this.owner.OnAfterCalculatePending( this, EventArgs.Empty );
		}

		// Applies the pending operator to the accumulator and the shown number.
		private void Calculate()
		{
			if ( this.error )
				return;
			decimal result = this.displayValue;
			try
			{
				switch ( this.pendingOp )
				{
					case "+": result = this.accumulator + this.displayValue; break;
					case "-": result = this.accumulator - this.displayValue; break;
					case "*": result = this.accumulator * this.displayValue; break;
					case "/": result = this.accumulator / this.displayValue; break;
				}
			}
			catch ( ArithmeticException )
			{
				this.error = true;
				result = 0;
				if ( this.owner != null )
					this.owner.OnDefaultCalculationFail( this, new OnDefaultCalculationFailEventArgs( this.pendingOp ) );
			}
			this.accumulator = this.displayValue = result;
			this.entry = null;
		}

		private void Immediate( string key )
		{
			OnCalculateImmediateEventArgs e = new OnCalculateImmediateEventArgs( key );
			if ( this.owner != null )
				this.owner.OnBeforeCalculateImmediate( this, e );
			if ( e.Cancel )
				return;
			this.displayValue = -this.displayValue;
			if ( this.entry != null )
				this.entry = this.entry.StartsWith( "-" ) ? this.entry.Substring( 1 ) : "-" + this.entry;
			if ( this.owner != null )
				this.owner.OnAfterCalculateImmediate( this, EventArgs.Empty );
		}

		private void Action( string key )
		{
			OnCalculateImmediateEventArgs e = new OnCalculateImmediateEventArgs( key );
			if ( this.owner != null )
				this.owner.OnBeforeActionButtonPressed( this, e );
			if ( e.Cancel )
				return;
			switch ( key )
			{
				case "C": this.Clear(); break;
				case "CE": this.ClearEntry(); break;
				case "Back": this.BackSpace(); break;
				case "MC": this.MemoryClear(); break;
				case "MR": this.MemoryRecall(); break;
				case "MS": this.MemoryStore(); break;
				case "M+": this.MemoryAdd(); break;
			}
			if ( this.owner != null )
				this.owner.OnAfterActionButtonPressed( this, EventArgs.Empty );
		}

		// The button a key stands for, or null.
		private static string ButtonFromKey( Keys keyData )
		{
			Keys code = keyData & Keys.KeyCode;
			bool shift = ( keyData & Keys.Shift ) != 0;
			if ( ( keyData & ( Keys.Control | Keys.Alt ) ) != 0 )
				return null;
			if ( code >= Keys.NumPad0 && code <= Keys.NumPad9 )
				return ( (int)( code - Keys.NumPad0 ) ).ToString();
			if ( shift && code == Keys.D8 )
				return "*";
			if ( code >= Keys.D0 && code <= Keys.D9 && !shift )
				return ( (int)( code - Keys.D0 ) ).ToString();
			switch ( code )
			{
				case Keys.Decimal: case Keys.OemPeriod: case Keys.Oemcomma: return ".";
				case Keys.Add: return "+";
				case Keys.Oemplus: return shift ? "+" : "=";
				case Keys.Subtract: case Keys.OemMinus: return "-";
				case Keys.Multiply: return "*";
				case Keys.Divide: case Keys.OemQuestion: return "/";
				case Keys.Enter: return "=";
				case Keys.Back: return "Back";
				case Keys.Delete: return "CE";
				case Keys.Escape: return "C";
			}
			return null;
		}

		public bool IsKeyMappedToAction( Keys keyData )
		{
			return ButtonFromKey( keyData ) != null;
		}

		// Works the button the key stands for.
		public void ResetDisplayValue( Keys keyData )
		{
			string key = ButtonFromKey( keyData );
			if ( key != null )
				this.PushButton( key );
		}

		internal string DisplayText
		{
			get
			{
				if ( this.error )
					return "E";
				string text = this.entry != null ? this.entry : this.displayValue.ToString( CultureInfo.InvariantCulture );
				string sign = text.StartsWith( "-" ) ? "-" : "";
				text = text.TrimStart( '-' );
				int dot = text.IndexOf( '.' );
				string whole = dot < 0 ? text : text.Substring( 0, dot );
				if ( this.digitGrouping && this.groupSize > 0 )
				{
					for ( int i = whole.Length - this.groupSize; i > 0; i -= this.groupSize )
						whole = whole.Insert( i, this.GroupSymbol );
				}
				return sign + whole + ( dot < 0 ? "" : this.DecimalSymbol + text.Substring( dot + 1 ) );
			}
		}

		#endregion Calculation

		#region Layout, painting and mouse

		private int DisplayHeight { get { return this.Font.Height + 8; } }

		private void LayoutButtons()
		{
			this.buttonRects.Clear();
			List<string[]> rows = new List<string[]>();
			if ( this.showCustomButtons && this.buttons.Count > 0 )
				rows.Add( this.buttons.ToArray() );
			for ( int r = 0; r < 4; r++ )
			{
				List<string> row = new List<string>();
				if ( this.showMemoryButtons )
					row.Add( memoryKeys[r] );
				for ( int c = 0; c < 5; c++ )
					row.Add( keys[r * 5 + c] );
				rows.Add( row.ToArray() );
			}
			int top = this.DisplayHeight + 4;
			int height = Math.Max( 1, ( this.ClientSize.Height - top - 2 ) / rows.Count );
			foreach ( string[] row in rows )
			{
				int width = Math.Max( 1, ( this.ClientSize.Width - 4 ) / row.Length );
				for ( int c = 0; c < row.Length; c++ )
					this.buttonRects.Add( new KeyValuePair<string, Rectangle>( row[c], new Rectangle( 2 + c * width, top, width - 2, height - 2 ) ) );
				top += height;
			}
			this.Invalidate();
		}

		protected override void OnLayout( LayoutEventArgs e )
		{
			base.OnLayout( e );
			this.LayoutButtons();
		}

		private AppearanceData Resolve( int i, Color back, Color fore )
		{
			AppearanceData data = new AppearanceData();
			AppearancePropFlags flags = AppearancePropFlags.BackColor | AppearancePropFlags.ForeColor;
			if ( this.Has( i ) )
				AppearanceData.MergeAppearance( ref data, this.holders[i].Appearance.Data, ref flags );
			if ( !data.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				data.BackColor = back;
			if ( !data.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
				data.ForeColor = fore;
			return data;
		}

		protected override void OnPaint( PaintEventArgs e )
		{
			Graphics g = e.Graphics;
			AppearanceData back = this.Resolve( 0, SystemColors.Control, SystemColors.ControlText );
			g.Clear( back.BackColor );

			Rectangle display = new Rectangle( 2, 2, this.ClientSize.Width - 5, this.DisplayHeight );
			AppearanceData edit = this.Resolve( 3, SystemColors.Window, SystemColors.WindowText );
			using ( Brush b = new SolidBrush( edit.BackColor ) )
				g.FillRectangle( b, display );
			g.DrawRectangle( SystemPens.ControlDark, display );
			TextRenderer.DrawText( g, this.DisplayText, this.Font, Rectangle.Inflate( display, -3, 0 ), edit.ForeColor, TextFormatFlags.Right | TextFormatFlags.VerticalCenter );
			if ( this.memory != 0 )
				TextRenderer.DrawText( g, this.memoryDisplayText, this.Font, Rectangle.Inflate( display, -3, 0 ), edit.ForeColor, TextFormatFlags.Left | TextFormatFlags.VerticalCenter );

			AppearanceData button = this.Resolve( 1, SystemColors.Control, SystemColors.ControlText );
			AppearanceData hot = this.Resolve( 2, SystemColors.ControlLight, SystemColors.ControlText );
			foreach ( KeyValuePair<string, Rectangle> pair in this.buttonRects )
			{
				AppearanceData app = pair.Key == this.hotKey ? hot : button;
				using ( Brush b = new SolidBrush( app.BackColor ) )
					g.FillRectangle( b, pair.Value );
				ControlPaint.DrawBorder3D( g, pair.Value, Border3DStyle.Raised );
				TextRenderer.DrawText( g, pair.Key == "." ? this.DecimalSymbol : pair.Key, this.Font, pair.Value, app.ForeColor, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter );
			}
		}

		private string KeyAt( Point pt )
		{
			foreach ( KeyValuePair<string, Rectangle> pair in this.buttonRects )
			{
				if ( pair.Value.Contains( pt ) )
					return pair.Key;
			}
			return null;
		}

		protected override void OnMouseMove( MouseEventArgs e )
		{
			base.OnMouseMove( e );
			string key = this.KeyAt( e.Location );
			if ( key != this.hotKey )
			{
				this.hotKey = key;
				this.Invalidate();
			}
		}

		protected override void OnMouseLeave( EventArgs e )
		{
			base.OnMouseLeave( e );
			this.hotKey = null;
			this.Invalidate();
		}

		protected override void OnMouseUp( MouseEventArgs e )
		{
			base.OnMouseUp( e );
			string key = e.Button == MouseButtons.Left ? this.KeyAt( e.Location ) : null;
			if ( key != null )
				this.PushButton( key );
		}

		#endregion Layout, painting and mouse
	}
}
