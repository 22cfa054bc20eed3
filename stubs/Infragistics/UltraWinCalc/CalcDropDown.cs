// Stands in for the calculator drop-down pieces its files use and do not hold: the missing half of
// UltraCalculatorDropDown (constructor and drop-down hooks), its root and editor elements, its
// editor owner, the window the calculator drops down in, and its enums, delegates and arguments.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	public enum CaclulatorDropDownStyle { ResetToZero, KeepCurrentValue }

	public enum PropertyID { Appearance }

	public delegate void BeforeButtonClickedEventHandler( object sender, OnBeforeButtonClickedEventArgs e );

	public delegate void BeforeCalculatePendingEventHandler( object sender, OnCalculatePendingEventArgs e );

	public delegate void BeforeCalculateImmediateEventHandler( object sender, OnCalculateImmediateEventArgs e );

	public delegate void BeforeDefaultCalculationFailEventHandler( object sender, OnDefaultCalculationFailEventArgs e );

	// Names the calculator button concerned; setting Cancel skips it.
	public class CalculatorButtonEventArgs : CancelEventArgs
	{
		private string key;

		public CalculatorButtonEventArgs( string key )
		{
			this.key = key;
		}

		public string Key { get { return this.key; } }
	}

	public class OnBeforeButtonClickedEventArgs : CalculatorButtonEventArgs
	{
		public OnBeforeButtonClickedEventArgs( string key ) : base( key ) { }
	}

	public class OnCalculatePendingEventArgs : CalculatorButtonEventArgs
	{
		public OnCalculatePendingEventArgs( string key ) : base( key ) { }
	}

	public class OnCalculateImmediateEventArgs : CalculatorButtonEventArgs
	{
		public OnCalculateImmediateEventArgs( string key ) : base( key ) { }
	}

	public class OnDefaultCalculationFailEventArgs : CalculatorButtonEventArgs
	{
		public OnDefaultCalculationFailEventArgs( string key ) : base( key ) { }
	}

	internal static class SR
	{
		public static string GetString( string name, params object[] args )
		{
			return ResourceLookup.GetString( "Infragistics.Win.UltraWinEditors.UltraWinCalc.strings", name, args );
		}
	}

	[AttributeUsage( AttributeTargets.Class )]
	public sealed class AccessibleDescriptionAttribute : Attribute
	{
		private string description;

		public AccessibleDescriptionAttribute( string description )
		{
			this.description = description;
		}
	}

	public class UltraCalculatorDropDownDesigner : ControlDesigner
	{
	}

	public partial class UltraCalculatorDropDown
	{
		public UltraCalculatorDropDown() : base()
		{
			this.license = LicenseManager.Validate( typeof( UltraCalculatorDropDown ), this ) as UltraLicense;
			this.defaultDropDownSize = new Size( 200, 210 );
			this.dropDownSize = this.defaultDropDownSize;
			this.caclulatorDropDownStyle = DEFAULT_CALCULATOR_DROP_DOWN_STYLE;
			this.CalcDropDownEditor.KeyDown += new KeyEventHandler( this.OnEditorKeyDown );
			this.CalcDropDownEditor.KeyPress += new KeyPressEventHandler( this.calcDropDownEditor_KeyPress );
			this.CalcDropDownEditor.KeyUp += new KeyEventHandler( this.calcDropDownEditor_KeyUp );
			this.InitializeComponent();
		}

		// True when a BeforeDropDown handler cancels the drop-down.
		internal bool OnDropDown()
		{
			return this.RaiseBeforeDropDown();
		}

		internal void OnCloseUp()
		{
			this.RaiseAfterCloseUp();
		}

		// A calculator set to start from zero is cleared; then the drop-down is reported.
		internal void PushButtonsForDropDown()
		{
			if ( this.caclulatorDropDownStyle == CaclulatorDropDownStyle.ResetToZero )
				this.CalcDropDownHost.UltraCalculator.PushButton( "C" );
			this.RaiseAfterDropDown();
		}
	}

	// The window the calculator drops down in: the calculator over OK and Cancel buttons.
	[ToolboxItem( false )]
	public class CalcDropDownHost : Panel
	{
		private UltraCalculator calculator;

		public CalcDropDownHost( UltraCalculatorDropDown control )
		{
			this.BorderStyle = BorderStyle.FixedSingle;
			this.calculator = new UltraCalculator( control );
			this.calculator.Dock = DockStyle.Fill;
			Panel buttons = new Panel();
			buttons.Dock = DockStyle.Bottom;
			buttons.Height = 28;
			Button ok = new HostButton( "OK", new Point( 4, 2 ) );
			ok.Click += new EventHandler( control.CalcDropDownEditor.HandleCalcControlOkClicked );
			Button cancel = new HostButton( "Cancel", new Point( 84, 2 ) );
			cancel.Click += new EventHandler( control.CalcDropDownEditor.HandleCalcControlCancelClicked );
			buttons.Controls.Add( ok );
			buttons.Controls.Add( cancel );
			this.Controls.Add( this.calculator );
			this.Controls.Add( buttons );
		}

		public UltraCalculator UltraCalculator { get { return this.calculator; } }

		// Buttons that leave the focus in the editor's text box.
		private class HostButton : Button
		{
			public HostButton( string text, Point location )
			{
				this.SetStyle( ControlStyles.Selectable, false );
				this.Text = text;
				this.Location = location;
				this.Size = new Size( 76, 23 );
			}
		}
	}

	// The drop-down's answers to its editor: the control's text as the value, its appearances.
	public class UltraCalculatorDropDownOwnerInfo : ButtonControlOwnerInfo
	{
		private UltraCalculatorDropDown control;

		public UltraCalculatorDropDownOwnerInfo( UltraCalculatorDropDown control ) : base( control )
		{
			this.control = control;
		}

		public override object GetValue( object ownerContext ) { return this.control.Text; }

		public override EmbeddableEditorBase GetEditor( object ownerContext ) { return this.control.CalcDropDownEditor; }

		public override bool DesignMode { get { return this.control.IsDesignMode; } }

		public override Type GetDataType( object ownerContext ) { return typeof( decimal ); }

		protected override void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool button )
		{
			if ( button )
				this.control.ResolveButtonAppearance( ref appearance, ref requestedProps );
			else
				this.control.ResolveAppearance( ref appearance, ref requestedProps );
		}
	}

	// The drop-down's root element: the editor's element inside the control's border.
	public class UltraCalculatorDropDownUIElement : ControlUIElementBase
	{
		public UltraCalculatorDropDownUIElement( UltraCalculatorDropDown control ) : base( control, control )
		{
		}

		private UltraCalculatorDropDown DropDown { get { return (UltraCalculatorDropDown)this.Control; } }

		public override UIElementBorderStyle BorderStyle { get { return this.DropDown.BorderStyleResolved; } }

		protected override void PositionChildElements()
		{
			EmbeddableUIElementBase previous = (EmbeddableUIElementBase)ExtractExistingElement( this.childElementsCollection, typeof( EmbeddableCalcDropDownUIElement ), true );
			this.ChildElements.Clear();
			UltraCalculatorDropDown control = this.DropDown;
			EmbeddableUIElementBase element = control.CalcDropDownEditor.GetEmbeddableElement( this, control.OwnerInfo, control, true, true, false, false, previous );
			element.Rect = this.RectInsideBorders;
			this.ChildElements.Add( element );
		}
	}

	// The number and the drop-down button. While edited, the editor's text box covers the number.
	public class EmbeddableCalcDropDownUIElement : EmbeddableUIElementBase
	{
		private DropDownButtonUIElement button;
		private TextUIElement text;
		private EventHandler closeUpHandler;

		public EmbeddableCalcDropDownUIElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, CalcDropDownEditor editor, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip )
			: base( parentElement, owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip )
		{
		}

		private CalcDropDownEditor CalcEditor { get { return (CalcDropDownEditor)this.Editor; } }

		private bool IsBeingEdited { get { return this.Editor.IsInEditMode && this.Editor.ElementBeingEdited == this; } }

		protected override void PositionChildElements()
		{
			this.ChildElements.Clear();
			Rectangle textRect = this.RectInsideBorders;
			if ( this.IncludeEditElements )
			{
				if ( this.button == null )
				{
					this.button = new DropDownButtonUIElement( this );
					this.button.ElementClick += delegate( object sender, UIElementEventArgs e ) { this.ToggleDropDown(); };
				}
				Rectangle buttonRect = textRect;
				buttonRect.Width = SystemInformation.VerticalScrollBarWidth;
				buttonRect.X = textRect.Right - buttonRect.Width;
				this.button.Rect = buttonRect;
				this.ChildElements.Add( this.button );
				textRect.Width -= buttonRect.Width;
			}
			if ( this.IsBeingEdited && !this.Owner.DesignMode )
			{
				EmbeddableTextBox textBox = this.CalcEditor.TextBox;
				AppearanceData appData = new AppearanceData();
				AppearancePropFlags flags = AppearancePropFlags.BackColor | AppearancePropFlags.ForeColor | AppearancePropFlags.TextHAlign | AppearancePropFlags.FontData;
				this.Owner.ResolveAppearance( this.OwnerContext, ref appData, ref flags, EmbeddableEditorArea.Text, this.IsHotTracking );
				textBox.ApplyAppearance( appData );
				// The box stays parked off-screen while the calculator is down.
				if ( !DropDownManager.IsDroppedDown( this.Control ) )
				{
					textRect.Inflate( -2, 0 );
					textBox.Bounds = new Rectangle( textRect.X, textRect.Y + ( textRect.Height - textBox.Height ) / 2, textRect.Width, textBox.Height );
					textBox.Visible = true;
					if ( !textBox.Focused && this.Control.Focused )
						textBox.Focus();
				}
			}
			else
			{
				if ( this.text == null )
					this.text = new TextUIElement( this, string.Empty );
				this.text.Text = this.GetDisplayValue_DoNotUse( false ).ToString();
				this.text.Rect = textRect;
				this.ChildElements.Add( this.text );
			}
		}

		// The number shown: the editor's while this element is edited, else the owner's value.
		internal decimal GetDisplayValue_DoNotUse( bool ignoreEditValue )
		{
			if ( !ignoreEditValue && this.IsBeingEdited )
				return this.CalcEditor.DecimalValue;
			object value = this.Owner.GetValue( this.OwnerContext );
			decimal number;
			if ( value is string )
				return decimal.TryParse( (string)value, out number ) ? number : 0;
			try
			{
				return value == null || value is DBNull ? 0 : Convert.ToDecimal( value );
			}
			catch ( Exception )
			{
				return 0;
			}
		}

		internal void ToggleDropDown()
		{
			CalcDropDownEditor editor = this.CalcEditor;
			if ( editor.IsDroppedDown )
			{
				editor.CloseUp();
				return;
			}
			if ( !this.IsBeingEdited )
				editor.EnterEditMode( this );
			editor.DropDown();
		}

		// Shows the cleared calculator below the element.
		internal void PrepareDropDown()
		{
			CalcDropDownHost host = this.CalcEditor.UltraCalculatorDropDown.CalcDropDownHost;
			host.UltraCalculator.Clear();
			if ( this.closeUpHandler == null )
				this.closeUpHandler = new EventHandler( this.OnDropDownClosed );
			Rectangle exclude = this.Control.RectangleToScreen( this.RectInsideBorders );
			DropDownManager.DropDown( this.Control, host, this.CalcEditor.TextBox, this.closeUpHandler, exclude, host.Size,
				new Point( exclude.Left, exclude.Bottom ), false, true, true, false, DropDownPosition.BelowExclusionRect );
		}

		// The drop-down manager closed the window (a click elsewhere, or CloseUpEditor_DoNotUse).
		private void OnDropDownClosed( object sender, EventArgs e )
		{
			this.CalcEditor.CloseUp();
			this.DirtyChildElements();
		}

		// Closes the window and shows the editor's number in the text box.
		internal void CloseUpEditor_DoNotUse()
		{
			if ( DropDownManager.IsDroppedDown( this.Control ) )
				DropDownManager.CloseDropDown( this.Control );
			if ( this.IsBeingEdited )
				this.CalcEditor.TextBox.Text = this.CalcEditor.DisplayValue.ToString();
			this.DirtyChildElements();
		}
	}
}
