/*
 * Handles raw Enter and Escape key messages itself and sends everything else to the normal text
 * box path. A key down is first offered as a dialog key. If the dialog key handles it, the
 * character message that follows for the same key is swallowed through suppressedChar. Otherwise
 * the key goes through key preview and then the owner-forwarding handlers inherited from
 * RestrictedTreeLabelEditor.
 */
using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// Label editor that handles the Enter and Escape key messages itself.
	/// </summary>
	internal class UnmanagedTreeLabelEditor : RestrictedTreeLabelEditor
	{
		/// <summary>
		/// Standard Win32 virtual-key codes and keyboard message ids. Escape and Return also equal
		/// the character codes that WM_CHAR carries for those keys.
		/// </summary>
		private const int VK_ESCAPE = 27;
		private const int VK_RETURN = 13;
		private const int WM_KEYDOWN = 256;
		private const int WM_KEYUP = 257;
		private const int WM_CHAR = 258;

		/// <summary>
		/// Holds the character of the last key that was handled as a dialog key, so that the
		/// WM_CHAR following it is dropped. Every key down and key up clears it.
		/// </summary>
		private char suppressedChar = '\0';

		internal UnmanagedTreeLabelEditor( UltraTree control ) : base( control )
		{
		}

		protected override bool ProcessKeyMessage( ref Message m )
		{
			bool handled = false;

			switch ( m.Msg )
			{
				case WM_KEYDOWN:
				{
					this.suppressedChar = '\0';

					Keys key;
					// Only Enter and Escape are handled here. Any other key falls through to
					// normal processing.
					if ( !this.TryGetKey( m.WParam, out key ) )
						return base.ProcessKeyMessage( ref m );

					// When the owner allows it and the dialog key handler takes the key, its
					// character is remembered. For example, Enter stores character 13, and the
					// WM_CHAR with wParam 13 that follows is swallowed.
					if ( this.ShouldProcessDialogKey( key ) && this.ProcessDialogKey( key ) )
					{
						// the matching character message must not be processed again
						this.suppressedChar = (char)m.WParam.ToInt32();
						return true;
					}

					// Key preview lets the parent chain see the message first. The editor's own
					// handler runs only if nothing handled it.
					handled = this.ProcessKeyPreview( ref m );
					if ( !handled )
						this.OnKeyDown( this.CreateKeyEventArgs( key ) );

					// Returning true in every branch stops the base text box from also processing
					// Enter or Escape.
					return true;
				}
				case WM_CHAR:
				{
					char ch;
					if ( !this.TryGetChar( m.WParam, out ch ) )
						return base.ProcessKeyMessage( ref m );

					// This is the character from a key that was already handled as a dialog key.
					// It is consumed once and the marker is reset.
					if ( this.suppressedChar == ch )
					{
						this.suppressedChar = '\0';
						return true;
					}

					this.suppressedChar = '\0';

					handled = this.ProcessKeyPreview( ref m );
					if ( !handled )
						this.OnKeyPress( new KeyPressEventArgs( ch ) );

					return true;
				}
				case WM_KEYUP:
				{
					this.suppressedChar = '\0';

					Keys key;
					if ( !this.TryGetKey( m.WParam, out key ) )
						return base.ProcessKeyMessage( ref m );

					handled = this.ProcessKeyPreview( ref m );
					if ( !handled )
						this.OnKeyUp( this.CreateKeyEventArgs( key ) );

					return true;
				}
			}

			return base.ProcessKeyMessage( ref m );
		}

		/// <summary>
		/// Maps wParam to Enter or Escape only. Any other value yields Keys.None and false.
		/// </summary>
		private bool TryGetKey( IntPtr wParam, out Keys key )
		{
			if ( wParam == new IntPtr( VK_ESCAPE ) )
			{
				key = Keys.Escape;
				return this.IsEditorKey( key );
			}

			if ( wParam == new IntPtr( VK_RETURN ) )
			{
				key = Keys.Enter;
				return this.IsEditorKey( key );
			}

			key = Keys.None;
			return false;
		}

		/// <summary>
		/// Character codes 27 and 13 match the virtual-key codes, so the same wParam is checked
		/// through TryGetKey and then cast straight to the character.
		/// </summary>
		private bool TryGetChar( IntPtr wParam, out char ch )
		{
			if ( wParam == new IntPtr( VK_ESCAPE ) || wParam == new IntPtr( VK_RETURN ) )
			{
				Keys key;
				if ( !this.TryGetKey( wParam, out key ) )
				{
					ch = '\0';
					return false;
				}

				ch = (char)wParam.ToInt32();
				return true;
			}

			ch = '\0';
			return false;
		}

		private bool IsNavigationKey( Keys key )
		{
			if ( key == Keys.Tab || key == Keys.None || key == Keys.Right || key == Keys.Left )
				return true;

			return false;
		}

		/// <summary>
		/// Without an owner, every key except Tab, None, Right and Left is offered as a dialog key.
		/// With an owner, the tree decides.
		/// </summary>
		private bool ShouldProcessDialogKey( Keys key )
		{
			if ( this.owner == null )
				return !this.IsNavigationKey( key );

			return this.owner.ShouldProcessDialogKey( key );
		}

		/// <summary>
		/// Adds the modifier keys currently held. For example, Enter pressed with Shift gives
		/// Keys.Enter | Keys.Shift.
		/// </summary>
		private KeyEventArgs CreateKeyEventArgs( Keys key )
		{
			key |= ModifierKeys & Keys.Control;
			key |= ModifierKeys & Keys.Shift;
			key |= ModifierKeys & Keys.Alt;

			return new KeyEventArgs( key );
		}
	}
}
