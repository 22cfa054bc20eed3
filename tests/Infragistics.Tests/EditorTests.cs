/*
 * Drives the editor controls through the same path as real input. Show adds a control to a form,
 * shows it and pumps the message queue so the window and layout exist. Send hands one window
 * message straight to the control's protected WndProc, and Type turns each character into a
 * key-down, char and key-up triple. Each test then checks the value, text or events the control
 * reports. The drop-down tests open the drop-down with F4 and close it by a typed Enter or by a
 * click passed to the message filters.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinEditors.UltraWinCalc;
using Infragistics.Win.UltraWinMaskedEdit;
using Xunit;

namespace Infragistics.Tests
{
	// Each control sits on a shown form; keys reach it as window messages, as typed keys do.
	public class EditorTests
	{
		/// <summary>
		/// Window message codes for key down, key up and character, passed as the msg argument of
		/// Send.
		/// </summary>
		private const int WM_KEYDOWN = 0x100, WM_KEYUP = 0x101, WM_CHAR = 0x102;

		/// <summary>
		/// Generic, so a caller can construct, show and keep the control in one expression. Focus
		/// is called once the form is shown, so the control is visible when it takes focus. The two
		/// DoEvents calls let handle creation, focus and the forced repaint be processed before the
		/// first key arrives.
		/// </summary>
		private static T Show<T>( Form form, T control ) where T : Control
		{
			form.Controls.Add( control );
			form.Show();
			control.Focus();
			Application.DoEvents();
			control.Refresh();
			Application.DoEvents();
			return control;
		}

		private static void Send( Control control, int msg, int wParam )
		{
			// Reading control.Handle creates the window if it does not exist yet, so the message
			// carries a real handle. lParam stays zero, so no repeat count or scan code goes with
			// the key.
			object[] args = { Message.Create( control.Handle, msg, (IntPtr)wParam, IntPtr.Zero ) };
			// WndProc is protected on Control, so it is called through reflection. The message
			// skips the queue and is handled before Send returns.
			typeof( Control ).GetMethod( "WndProc", BindingFlags.NonPublic | BindingFlags.Instance ).Invoke( control, args );
		}

		private static void Type( Control control, string text )
		{
			foreach ( char c in text )
			{
				// Maps a character to its virtual key. Digits map by offset from D0, so '3' gives
				// Keys.D0 + 3, which is Keys.D3. '+' and '*' map to the keypad keys and carriage
				// return maps to Enter. Any other character maps to the key code of its upper-case
				// letter, so 'x' gives Keys.X.
				Keys key = char.IsDigit( c ) ? Keys.D0 + ( c - '0' ) : c == '+' ? Keys.Add : c == '*' ? Keys.Multiply : c == '\r' ? Keys.Enter : (Keys)char.ToUpper( c );
				// Each character goes as key-down, character, key-up, the order a real keystroke
				// produces. Handling that acts on KeyDown and handling that acts on KeyPress both
				// see the key.
				Send( control, WM_KEYDOWN, (int)key );
				Send( control, WM_CHAR, c );
				Send( control, WM_KEYUP, (int)key );
			}
			// Pumps the queue once the whole string is sent, so anything the control queued while
			// handling the keys runs before the caller asserts.
			Application.DoEvents();
		}

		[Fact]
		public void MaskedEditTakesTypedDigitsAsItsValueAndRefusesALetter()
		{
			using ( Form form = new Form() )
			{
				UltraMaskedEdit edit = new UltraMaskedEdit();
				edit.EditAs = EditAsType.Integer;
				// Three digit positions holding an integer. The typed 'x' is not a digit, so the
				// test expects one InvalidChar and the value to stay 12.
				edit.InputMask = "nnn";
				Show( form, edit );
				int refused = 0;
				// Attached after Show, so only characters typed by the test are counted.
				edit.InvalidChar += delegate { refused++; };

				Type( edit, "12" );
				Type( edit, "x" );

				Assert.Equal( 12, edit.Value );
				Assert.Equal( 1, refused );
			}
		}

		[Fact]
		public void MaskedEditShowsATextSetBeforeItIsShownAndTakesTypingAfterIt()
		{
			using ( Form form = new Form() )
			{
				UltraMaskedEdit edit = new UltraMaskedEdit();
				edit.EditAs = EditAsType.Integer;
				edit.InputMask = "nnn";
				// Text is set before the control has a window; the assertion right after Show
				// checks that it survives handle creation.
				edit.Text = "42";
				Show( form, edit );
				Assert.Equal( 42, edit.Value );

				// The expected 427 means the 7 lands after the two preset digits instead of
				// replacing them.
				Type( edit, "7" );
				Assert.Equal( 427, edit.Value );
			}
		}

		[Fact]
		public void TextEditorRaisesKeyPressAndKeepsTheTypedText()
		{
			using ( Form form = new Form() )
			{
				UltraTextEditor editor = Show( form, new UltraTextEditor() );
				string pressed = "";
				// Collects each KeyPress character. With one WM_CHAR per character, typing "ab"
				// should give exactly "ab".
				editor.KeyPress += delegate( object sender, KeyPressEventArgs e ) { pressed += e.KeyChar; };

				Type( editor, "ab" );

				Assert.Equal( "ab", pressed );
				Assert.Equal( "ab", editor.Text );
			}
		}

		[Fact]
		public void ComboEditorGivesTheDataValueOfTheItemChosenByItsText()
		{
			using ( Form form = new Form() )
			{
				UltraComboEditor combo = new UltraComboEditor();
				combo.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList;
				// Two ways of adding an item: data value and display text given separately, or
				// wrapped in a ValueListItem. The test expects both to map text to value the same
				// way.
				combo.Items.Add( "R", "Recipes" );
				combo.Items.Add( new ValueListItem( "C", "Comments" ) );
				Show( form, combo );

				// Setting Text picks the item by its display text, and Value then reports that
				// item's data value. Setting Value below works the other way round.
				combo.Text = "Comments";
				Assert.Equal( "C", combo.Value );

				combo.Value = "R";
				Assert.Equal( "Recipes", combo.Text );
			}
		}

		[Fact]
		public void OptionSetValueChecksItsOptionAndRaisesValueChanged()
		{
			using ( Form form = new Form() )
			{
				UltraOptionSet options = new UltraOptionSet();
				// Each item is data value, then display text. The test expects one radio button
				// per item in Controls, in the order the items were added.
				options.ValueList.ValueListItems.Add( "MM7 Normal", "Meal-Master" );
				options.ValueList.ValueListItems.Add( "NB1 XML", "XML" );
				Show( form, options );
				int changes = 0;
				options.ValueChanged += delegate { changes++; };

				options.Value = "NB1 XML";
				// The second item's button is Controls[1]. Setting Value from code must check it
				// and raise ValueChanged exactly once.
				Assert.True( ( (RadioButton)options.Controls[1] ).Checked );
				Assert.Equal( 1, changes );

				( (RadioButton)options.Controls[0] ).PerformClick();
				// A click on the first button is the user's path: it must update Value and count
				// as a second change.
				Assert.Equal( "MM7 Normal", options.Value );
				Assert.Equal( 2, changes );
			}
		}

		[Fact]
		public void ColorPickerTakesTheColourClickedInItsDropDown()
		{
			using ( Form form = new Form() )
			{
				// Room on the form for the drop-down, which the test then finds as a child control
				// of the form.
				form.Size = new Size( 400, 400 );
				UltraColorPicker picker = Show( form, new UltraColorPicker() );
				Color reported = Color.Empty;
				picker.ColorChanged += delegate { reported = picker.Color; };

				// F4 goes to the embedded text box inside the picker, which is the control that
				// opens the drop-down.
				Send( picker.Controls.OfType<EmbeddableTextBox>().Single(), WM_KEYDOWN, (int)Keys.F4 );
				TabbedColorPicker dropDown = form.Controls.OfType<TabbedColorPicker>().Single();
				// Walks from the drop-down's first child to its pages and then to each page's
				// children. It takes the first swatch whose Tag equals Color.Blue, so a swatch is
				// identified by the colour it holds.
				Control swatch = dropDown.Controls[0].Controls.Cast<Control>().SelectMany( page => page.Controls.Cast<Control>() ).First( s => Color.Blue.Equals( s.Tag ) );
				// Only a mouse-up at (2,2) inside the swatch is sent, with no mouse-down, so the
				// selection is expected on the release alone.
				typeof( Control ).GetMethod( "OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance ).Invoke( swatch, new object[] { new MouseEventArgs( MouseButtons.Left, 1, 2, 2, 0 ) } );

				Assert.Equal( Color.Blue, picker.Color );
				// The handler reads picker.Color, so ColorChanged must fire after the new colour
				// is stored.
				Assert.Equal( Color.Blue, reported );
			}
		}

		[Fact]
		public void CalculatorDropDownWorksTheEnteredExpressionFromLeftToRight()
		{
			using ( Form form = new Form() )
			{
				form.Size = new Size( 400, 400 );
				UltraCalculatorDropDown calculator = new UltraCalculatorDropDown();
				// With this set, the Enter at the end of the typed expression closes the
				// drop-down; the later IsDroppedDown check relies on that.
				calculator.AutoCloseUpOnEquals = true;
				Show( form, calculator );
				EmbeddableTextBox box = calculator.Controls.OfType<EmbeddableTextBox>().Single();

				Send( box, WM_KEYDOWN, (int)Keys.F4 );
				Assert.True( calculator.IsDroppedDown );
				// Evaluated left to right without operator precedence: 2+3 is 5, then 5*4 is 20,
				// where precedence would give 14.
				Type( box, "2+3*4\r" );

				Assert.False( calculator.IsDroppedDown );
				Assert.Equal( "20", calculator.Text );

				// A click on the form outside the drop-down closes it.
				Send( box, WM_KEYDOWN, (int)Keys.F4 );
				Assert.True( calculator.IsDroppedDown );
				Message click = Message.Create( form.Handle, 0x201, IntPtr.Zero, IntPtr.Zero );
				// FilterMessage only runs the message through the application's message filters,
				// never the form's window procedure. The drop-down's close-up is therefore
				// expected to come from a filter it installed.
				Application.FilterMessage( ref click );
				Assert.False( calculator.IsDroppedDown );
			}
		}
	}
}
