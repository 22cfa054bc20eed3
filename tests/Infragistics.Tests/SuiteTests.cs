/*
 * Tests the non-visual pieces directly, without showing any form. It covers the mask engine, the
 * progress bar's label formatting, fill-appearance resolution and element layout, appearance
 * merging, and event enabling. MaskOwner acts as the owner an embeddable editor asks for its
 * value, data type and mask. MaskEngineTests.Edit wires owner and editor to each other, then wraps
 * them in the element info the mask tests drive.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinProgressBar;
using Xunit;

// The controls share one display and the X input focus: run the tests one at a time.
[assembly: CollectionBehavior( DisableTestParallelization = true )]

namespace Infragistics.Tests
{
	// An owner that hands an editor an integer value under an input mask, as a masked field does.
	internal class MaskOwner : EmbeddableEditorOwnerBase
	{
		/// <summary>
		/// Returned on every GetValue call; tests change it and then call ReloadFromOwner to push
		/// it into the mask.
		/// </summary>
		internal object Value;
		/// <summary>
		/// Set after construction: the editor takes the owner in its constructor, and the owner
		/// must then return that same editor.
		/// </summary>
		internal EmbeddableEditorBase Editor;
		private readonly string mask;

		internal MaskOwner( string mask ) { this.mask = mask; }

		/// <summary>
		/// Every member ignores ownerContext, so one owner serves a single editor and a single
		/// value.
		/// </summary>
		public override object GetValue( object ownerContext ) { return this.Value; }
		public override EmbeddableEditorBase GetEditor( object ownerContext ) { return this.Editor; }
		public override bool DesignMode { get { return false; } }
		public override Type GetDataType( object ownerContext ) { return typeof( int ); }
		public override bool IsNullable( object ownerContext ) { return false; }

		/// <summary>
		/// Returns true, so the mask is used; data and clipboard modes are Raw, and the display
		/// mode includes literals.
		/// </summary>
		public override bool GetMaskInfo( object ownerContext, out string mask, out MaskMode dataMode, out MaskMode displayMode, out MaskMode clipMode )
		{
			mask = this.mask;
			dataMode = MaskMode.Raw;
			displayMode = MaskMode.IncludeLiterals;
			clipMode = MaskMode.Raw;
			return true;
		}
	}

	/// <summary>
	/// Exposes the protected enable checks of EventManagerBase. It is created with base(3), and the
	/// tests use ids 0, 1 and 2.
	/// </summary>
	internal class TestEvents : EventManagerBase
	{
		/// <summary>
		/// Ids 0 and 1 are switched on and off together. Id 2 is outside the group and serves as
		/// the control case.
		/// </summary>
		internal static readonly int[] BeforeGroup = { 0, 1 };

		internal TestEvents() : base( 3 ) { }

		/// <summary>
		/// Both conditions are needed: clearing AllEventsEnabled blocks an id even while its own
		/// flag is on, as the last assertion of SuspendedEventGroupRaisesNothing checks.
		/// </summary>
		internal bool ShouldRaise( int id ) { return this.AllEventsEnabled && this.IsEnabled( id ); }
		internal void SetGroup( int[] group, bool enabled ) { this.SetEnabled( group, enabled ); }
	}

	public class MaskEngineTests
	{
		/// <summary>
		/// Builds the chain editor, mask info, element info, and passes the owner out so a test can
		/// set its Value.
		/// </summary>
		private static MaskedEditElementInfo Edit( string mask, out MaskOwner owner )
		{
			owner = new MaskOwner( mask );
			EditorWithMask editor = new EditorWithMask( owner );
			// Closes the loop, so GetEditor returns the editor that wraps this owner.
			owner.Editor = editor;
			return new MaskedEditElementInfo( new MaskInfo( editor, owner, null ), null );
		}

		[Fact]
		public void NumberMaskTakesTypedDigitsAsTheValue()
		{
			MaskOwner owner;
			MaskedEditElementInfo edit = Edit( "nnn", out owner );
			Assert.Single( edit.Sections );
			Assert.IsType<NumberSection>( edit.Sections[0] );
			// Setting SelectedText puts text in at the selection. With "12" in "nnn", the raw text
			// is "12" and the integer value is 12.
			edit.SelectedText = "12";
			Assert.Equal( "12", edit.GetText( MaskMode.Raw ) );
			Assert.Equal( 12, edit.Value );
		}

		[Fact]
		public void NumberMaskRefusesLetters()
		{
			MaskOwner owner;
			MaskedEditElementInfo edit = Edit( "nnn", out owner );
			edit.SelectedText = "a";
			Assert.Equal( "", edit.GetText( MaskMode.Raw ) );
			int matched;
			// The same check at the parsed-mask level: ApplyMask reports through matched how many
			// input characters the mask accepted, here 0 for "a".
			new ParsedMask( "nnn", CultureInfo.InvariantCulture ).ApplyMask( "a", MaskMode.Raw, '_', ' ', out matched );
			Assert.Equal( 0, matched );
		}

		[Fact]
		public void OwnerValueIsShownRightAlignedAndTooManyDigitsAreRefused()
		{
			MaskOwner owner;
			MaskedEditElementInfo edit = Edit( "nnn", out owner );
			// Owner value 42, reloaded into a three-digit mask, displays as " 42": numbers fill
			// from the right, and the unused leading position shows as a space.
			owner.Value = 42;
			Assert.True( edit.MaskInfo.ReloadFromOwner() );
			Assert.Equal( " 42", edit.MaskInfo.GetDisplayText() );
			// 1234 needs four digits and does not fit. The display staying " 42" shows that this
			// reload leaves the earlier value in place.
			owner.Value = 1234;
			edit.MaskInfo.ReloadFromOwner();
			Assert.Equal( " 42", edit.MaskInfo.GetDisplayText() );
		}
	}

	public class ProgressBarTests
	{
		[Fact]
		public void LabelIsFormattedFromTheValue()
		{
			using ( UltraProgressBar bar = new UltraProgressBar() )
			{
				// Invariant culture, so the percent format gives "30%" whatever the machine's
				// culture is.
				bar.FormatInfo = CultureInfo.InvariantCulture;
				bar.Value = 30;
				bar.PercentFormat = "0%";
				// Bracketed tokens are replaced from the bar's state. With Value 30 and the
				// default Maximum of 100, [Remaining] is 100 - 30 = 70 and [Formatted] is 30/100
				// under "0%".
				bar.Text = "[Value] of [Maximum], [Formatted] done, [Remaining] left";
				Assert.Equal( "30 of 100, 30% done, 70 left", UltraProgressBar.FormatText( bar, null ) );
				// With TextVisible off, FormatText returns an empty string whatever Text holds.
				bar.TextVisible = false;
				Assert.Equal( "", UltraProgressBar.FormatText( bar, null ) );
			}
		}

		[Fact]
		public void PercentSettingAtOrBelowTheValueGivesTheFillColour()
		{
			using ( UltraProgressBar bar = new UltraProgressBar() )
			{
				// The chosen setting is the highest threshold at or below the value's percentage,
				// whatever order the settings were added in. So 60 picks the 50 setting (red), and
				// 10 picks the 0 setting (green).
				bar.PercentSettings.Add( 50m ).FillAppearance.BackColor = Color.Red;
				bar.PercentSettings.Add( 0m ).FillAppearance.BackColor = Color.Green;
				// ForeColor comes from the bar's own FillAppearance, because the percent settings
				// set only BackColor.
				bar.FillAppearance.ForeColor = Color.Yellow;
				bar.Value = 60;
				AppearanceData data = new AppearanceData();
				// The flags name the properties still to resolve; ResolveFillAppearance fills
				// those into data.
				AppearancePropFlags flags = AppearancePropFlags.BackColor | AppearancePropFlags.ForeColor;
				bar.ResolveFillAppearance( ref data, ref flags );
				Assert.Equal( Color.Red, data.BackColor );
				Assert.Equal( Color.Yellow, data.ForeColor );
				bar.Value = 10;
				// Fresh data and flags, so values from the first resolve cannot carry over into
				// the second.
				data = new AppearanceData();
				flags = AppearancePropFlags.BackColor;
				bar.ResolveFillAppearance( ref data, ref flags );
				Assert.Equal( Color.Green, data.BackColor );
			}
		}

		[Fact]
		public void ElementTreeIsLaidOutAndHitTestedToTheBar()
		{
			using ( UltraProgressBar bar = new UltraProgressBar() )
			{
				bar.Size = new Size( 200, 30 );
				bar.BorderStyle = UIElementBorderStyle.Solid;
				// (100,15) lies inside the 200x30 bar. The hit element is the bar element, nested
				// in the embeddable element under the control's root element.
				UIElement hit = bar.UIElement.ElementFromPoint( new Point( 100, 15 ) );
				Assert.IsType<ProgressBarUIElement>( hit );
				Assert.IsType<ProgressBarEmbeddableUIElement>( hit.Parent );
				Assert.Same( bar.UIElement, hit.Parent.Parent );
				Assert.Equal( new Rectangle( 0, 0, 200, 30 ), hit.Rect );
				// A solid border takes one pixel on each side, so 200x30 becomes 198x28 starting
				// at (1,1).
				Assert.Equal( new Rectangle( 1, 1, 198, 28 ), hit.RectInsideBorders );
				// (199,29) is the last pixel in the control and still falls in the bar's element
				// tree. (250,15) is outside the control, so no element is found there.
				Assert.Same( bar.UIElement, bar.UIElement.ElementFromPoint( new Point( 199, 29 ) ).Parent.Parent );
				Assert.Null( bar.UIElement.ElementFromPoint( new Point( 250, 15 ) ) );
			}
		}
	}

	public class FrameworkRuleTests
	{
		[Fact]
		public void MergeTakesOnlyPropertiesTheFirstAppearanceLeftUnset()
		{
			Infragistics.Win.Appearance first = new Infragistics.Win.Appearance();
			first.BackColor = Color.Red;
			Infragistics.Win.Appearance second = new Infragistics.Win.Appearance();
			second.BackColor = Color.Blue;
			second.ForeColor = Color.White;
			second.TextHAlign = HAlign.Right;
			AppearanceData data = new AppearanceData();
			AppearancePropFlags requested = AppearancePropFlags.BackColor | AppearancePropFlags.ForeColor;
			// Merge copies a property only if it is still requested and set in the source, then
			// clears it from requested. So first gives BackColor red, and second adds only
			// ForeColor white. TextHAlign was never requested, so it stays Default.
			AppearanceData.MergeAppearance( ref data, first.Data, ref requested );
			AppearanceData.MergeAppearance( ref data, second.Data, ref requested );
			Assert.Equal( Color.Red, data.BackColor );
			Assert.Equal( Color.White, data.ForeColor );
			Assert.Equal( HAlign.Default, data.TextHAlign );
			Assert.Equal( AppearancePropFlags.None, requested );
		}

		[Fact]
		public void SuspendedEventGroupRaisesNothing()
		{
			TestEvents events = new TestEvents();
			// Disabling the group turns off ids 0 and 1 only. Re-enabling it and then clearing
			// AllEventsEnabled blocks even id 2.
			events.SetGroup( TestEvents.BeforeGroup, false );
			Assert.False( events.ShouldRaise( 0 ) );
			Assert.False( events.ShouldRaise( 1 ) );
			Assert.True( events.ShouldRaise( 2 ) );
			events.SetGroup( TestEvents.BeforeGroup, true );
			events.AllEventsEnabled = false;
			Assert.False( events.ShouldRaise( 2 ) );
		}
	}
}
