// Members of the framework's editor classes that the editors' files need and the framework lacks:
// the element overload without a tool-tip flag, the editor's key events for keys typed into its
// text box (the colour picker and calculator controls pass them on to the editor's owner), and
// leaving edit mode on disposal without the derived editors' exit steps.
using System;
using System.Windows.Forms;

namespace Infragistics.Win
{
	public abstract partial class EmbeddableEditorBase
	{
		// The element for the owner's value, not for a tool tip.
		public EmbeddableUIElementBase GetEmbeddableElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, EmbeddableUIElementBase previousElement )
		{
			return this.GetEmbeddableElement( parentElement, owner, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, false, previousElement );
		}

		// Leaves edit mode without the derived editors' exit steps, which need the parts a
		// disposing editor has already let go.
		private void DropEditMode()
		{
			this.UnhookOwnerKeys();
			this.isInEditMode = false;
			this.elementBeingEdited = null;
		}

		// A focus change inside ExitEditMode can enter edit mode again before the outer call hooks
		// the owner, so hooking starts from no hook.
		private void UnhookOwnerKeys()
		{
			if ( this.hookedOwner == null )
				return;
			this.hookedOwner.KeyDown -= new KeyEventHandler( this.OwnerKeyDown );
			this.hookedOwner.KeyUp -= new KeyEventHandler( this.OwnerKeyUp );
			this.hookedOwner.KeyPress -= new KeyPressEventHandler( this.OwnerKeyPress );
			this.hookedOwner = null;
		}

		// False when nobody listens to the editor's KeyDown.
		internal bool RaiseTextBoxKeyDown( KeyEventArgs e )
		{
			KeyEventHandler handler = this.KeyDown;
			if ( handler == null )
				return false;
			handler( this, e );
			return true;
		}

		internal void RaiseTextBoxKeyUp( KeyEventArgs e )
		{
			KeyEventHandler handler = this.KeyUp;
			if ( handler != null )
				handler( this, e );
		}

		internal void RaiseTextBoxKeyPress( KeyPressEventArgs e )
		{
			this.RaiseKeyPress( e );
		}
	}

	public partial class EmbeddableTextBox
	{
		private EmbeddableEditorBase Editor { get { return this.listener as EmbeddableEditorBase; } }

		// The editor's KeyDown listeners (its host control) hand the key to the listener themselves.
		private bool RaiseEditorKeyDown( KeyEventArgs e )
		{
			return this.Editor != null && this.Editor.RaiseTextBoxKeyDown( e );
		}

		protected override void OnKeyPress( KeyPressEventArgs e )
		{
			if ( this.Editor != null )
				this.Editor.RaiseTextBoxKeyPress( e );
			base.OnKeyPress( e );
		}

		protected override void OnKeyUp( KeyEventArgs e )
		{
			if ( this.Editor != null )
				this.Editor.RaiseTextBoxKeyUp( e );
			base.OnKeyUp( e );
		}
	}
}
