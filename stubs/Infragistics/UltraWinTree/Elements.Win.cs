// Stands in for the suite's check box and option button elements, the silent text box owner
// contract and the draw filter contract (used by the tree's check boxes, label editor and rows).
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
	[Flags]
	public enum DrawPhase
	{
		None = 0,
		AfterDrawElement = 2
	}

	// Asked which phases of an element it wants, then called to draw them.
	public interface IUIElementDrawFilter
	{
		DrawPhase GetPhasesToFilter( ref UIElementDrawParams drawParams );
		bool DrawElement( DrawPhase drawPhase, ref UIElementDrawParams drawParams );
	}

	public interface ISilentTextBoxOwner
	{
		void OnKeyDown( KeyEventArgs e );
		void OnKeyPress( KeyPressEventArgs e );
		void OnKeyUp( KeyEventArgs e );
		bool ShouldProcessDialogKey( Keys key );
	}

	// A check box glyph placed by CheckAlign; a click flips it between checked and unchecked.
	public class CheckBoxUIElement : UIElement
	{
		private CheckState checkState;
		private ContentAlignment checkAlign = ContentAlignment.MiddleLeft;

		public CheckBoxUIElement( UIElement parent ) : base( parent )
		{
		}

		public CheckState CheckState
		{
			get { return this.checkState; }
			set
			{
				if ( value == this.checkState )
					return;
				this.checkState = value;
				this.Invalidate();
			}
		}

		public ContentAlignment CheckAlign
		{
			get { return this.checkAlign; }
			set { this.checkAlign = value; }
		}

		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.None; } }

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			return e.Button == MouseButtons.Left && this.Enabled;
		}

		protected override void OnClick()
		{
			this.CheckState = this.checkState == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked;
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			const int size = 13;
			Rectangle rect = this.RectInsideBorders;
			int x = rect.Left, y = rect.Top;
			if ( ( this.checkAlign & ( ContentAlignment.TopCenter | ContentAlignment.MiddleCenter | ContentAlignment.BottomCenter ) ) != 0 )
				x += ( rect.Width - size ) / 2;
			else if ( ( this.checkAlign & ( ContentAlignment.TopRight | ContentAlignment.MiddleRight | ContentAlignment.BottomRight ) ) != 0 )
				x = rect.Right - size;
			if ( ( this.checkAlign & ( ContentAlignment.MiddleLeft | ContentAlignment.MiddleCenter | ContentAlignment.MiddleRight ) ) != 0 )
				y += ( rect.Height - size ) / 2;
			else if ( ( this.checkAlign & ( ContentAlignment.BottomLeft | ContentAlignment.BottomCenter | ContentAlignment.BottomRight ) ) != 0 )
				y = rect.Bottom - size;

			Rectangle glyph = new Rectangle( x, y, size, size );
			ButtonState state = this.Enabled ? ButtonState.Flat : ButtonState.Flat | ButtonState.Inactive;
			if ( this.checkState == CheckState.Indeterminate )
				ControlPaint.DrawMixedCheckBox( drawParams.Graphics, glyph, state | ButtonState.Checked );
			else
				ControlPaint.DrawCheckBox( drawParams.Graphics, glyph, this.checkState == CheckState.Checked ? state | ButtonState.Checked : state );
		}
	}

	// Named by the tree's design-time hit test only.
	public class OptionButtonUIElement : UIElement
	{
		public OptionButtonUIElement( UIElement parent ) : base( parent )
		{
		}
	}
}
