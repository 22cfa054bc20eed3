/*
 * A text box for editing node labels that hands every key event to its owning tree instead of
 * raising its own. Enter and Escape are marked as input keys so that they reach those handlers.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// Text box used to edit node labels. Its key events are passed on to the owning tree.
	/// </summary>
	internal partial class RestrictedTreeLabelEditor : TextBox
	{
		/// <summary>
		/// Set to the tree that created the editor. When it is set, the text box's own key handling
		/// is skipped.
		/// </summary>
		protected ISilentTextBoxOwner owner = null;

		internal RestrictedTreeLabelEditor( UltraTree control )
		{
			this.owner = control;
			// Starts with zero size. Showing and placing the editor is left to other code.
			this.Bounds = new Rectangle( 0, 0, 0, 0 );
		}

		/// <summary>
		/// In Windows Forms an input key goes to the control's key handlers instead of being
		/// handled as a dialog key by the form, so Enter and Escape reach the owner here.
		/// </summary>
		protected override bool IsInputKey( Keys keyData )
		{
			if ( this.IsEditorKey( keyData ) )
				return true;

			return base.IsInputKey( keyData );
		}

		/// <summary>
		/// Returns true for the keys that commit or cancel the edit.
		/// </summary>
		protected bool IsEditorKey( Keys key )
		{
			if ( key == Keys.Enter || key == Keys.Escape )
				return true;

			return false;
		}

		protected override void OnKeyDown( KeyEventArgs e )
		{
			// Returning early means the base handler never runs, so the text box raises no KeyDown
			// event of its own while an owner is attached.
			if ( this.owner != null )
			{
				this.owner.OnKeyDown( e );
				return;
			}

			base.OnKeyDown( e );
		}

		protected override void OnKeyPress( KeyPressEventArgs e )
		{
			if ( this.owner != null )
			{
				this.owner.OnKeyPress( e );
				return;
			}

			base.OnKeyPress( e );
		}

		protected override void OnKeyUp( KeyEventArgs e )
		{
			if ( this.owner != null )
			{
				this.owner.OnKeyUp( e );
				return;
			}

			base.OnKeyUp( e );
		}
	}
}
