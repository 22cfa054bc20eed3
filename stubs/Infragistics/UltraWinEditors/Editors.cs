// Stands in for what the editors assembly's colour picker, calculator drop-down and check control
// element lean on: the editors' control base, the colour picker's owner, the check editor control
// with its editor and element, and the design-time classes their attributes name.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinEditors
{
	public abstract class UltraControlBase : Infragistics.Win.UltraControlBase
	{
		// Moves the focus to the next (or previous) control in the form's tab order.
		protected void SetFocusToNextControl( bool forward )
		{
			Control container = this.FindForm();
			if ( container == null )
				container = this.Parent;
			if ( container != null )
				container.SelectNextControl( this, forward, true, true, true );
		}
	}

	// An owner that answers its editor from one control with a button appearance and a main one.
	public abstract class ButtonControlOwnerInfo : EmbeddableEditorOwnerBase
	{
		private Control control;

		protected ButtonControlOwnerInfo( Control control )
		{
			this.control = control;
		}

		public override Control GetControl( object ownerContext ) { return this.control; }

		protected abstract void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool button );

		// The button area takes the button appearance, every other area the control's.
		public override bool ResolveAppearance( object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea )
		{
			this.ResolveAppearance( ref appearance, ref requestedProps, area == EmbeddableEditorArea.Button );
			return true;
		}
	}

	// The colour picker's answers to its editor: the control's colour and appearances.
	public class ColorPickerControlOwnerInfo : ButtonControlOwnerInfo
	{
		private UltraColorPicker control;

		public ColorPickerControlOwnerInfo( UltraColorPicker control ) : base( control )
		{
			this.control = control;
		}

		public override object GetValue( object ownerContext ) { return this.control.Color; }

		public override EmbeddableEditorBase GetEditor( object ownerContext ) { return this.control.ColorPickerEditor; }

		public override bool DesignMode { get { return this.control.IsDesignMode; } }

		protected override void ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool button )
		{
			if ( button )
				this.control.ResolveButtonAppearance( ref appearance, ref requestedProps );
			else
				this.control.ResolveAppearance( ref appearance, ref requestedProps );
		}
	}

	// A check box with the control's text; a click or the space bar toggles it.
	public class UltraCheckEditor : UltraControlBase
	{
		private CheckEditor checkEditor;
		private CheckEditorOwner ownerInfo;
		private UltraCheckControlUIElement element;
		private CheckState checkState = CheckState.Unchecked;

		internal CheckEditor CheckEditor
		{
			get
			{
				if ( this.checkEditor == null )
				{
					this.checkEditor = new CheckEditor();
					this.checkEditor.ValueChanged += new EventHandler( this.OnEditorValueChanged );
				}
				return this.checkEditor;
			}
		}

		internal EmbeddableEditorOwnerBase OwnerInfo
		{
			get
			{
				if ( this.ownerInfo == null )
					this.ownerInfo = new CheckEditorOwner( this );
				return this.ownerInfo;
			}
		}

		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
				if ( this.element == null )
					this.element = new UltraCheckControlUIElement( this );
				return this.element;
			}
		}

		private void OnEditorValueChanged( object sender, EventArgs e )
		{
			this.checkState = this.CheckEditor.CheckState;
			this.Invalidate();
		}

		// A new check element is drawn at once.
		internal void OnCheckUIElementChanged( EmbeddableUIElementBase element )
		{
			this.Invalidate();
		}

		private void Toggle()
		{
			this.ControlUIElement.VerifyChildElements();
			if ( this.CheckEditor.IsInEditMode )
				this.CheckEditor.CheckState = this.checkState == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked;
		}

		protected override void OnClick( EventArgs e )
		{
			this.Focus();
			this.Toggle();
			base.OnClick( e );
		}

		protected override bool IsInputKey( Keys keyData )
		{
			return keyData == Keys.Space || base.IsInputKey( keyData );
		}

		protected override void OnKeyDown( KeyEventArgs e )
		{
			base.OnKeyDown( e );
			if ( !e.Handled && e.KeyData == Keys.Space )
				this.Toggle();
		}

		protected override void OnGotFocus( EventArgs e )
		{
			base.OnGotFocus( e );
			this.Invalidate();
		}

		protected override void OnLostFocus( EventArgs e )
		{
			base.OnLostFocus( e );
			this.Invalidate();
		}

		private class CheckEditorOwner : EmbeddableEditorOwnerBase
		{
			private UltraCheckEditor control;

			public CheckEditorOwner( UltraCheckEditor control )
			{
				this.control = control;
			}

			public override object GetValue( object ownerContext ) { return this.control.checkState; }

			public override EmbeddableEditorBase GetEditor( object ownerContext ) { return this.control.CheckEditor; }

			public override bool DesignMode { get { return this.control.DesignMode; } }

			public override Control GetControl( object ownerContext ) { return this.control; }

			public override bool ShouldDrawFocus( object ownerContext ) { return this.control.Focused; }
		}
	}
}

namespace Infragistics.Win
{
	// Edits a check state: true/false or Checked/Unchecked/Indeterminate.
	public partial class CheckEditor : EmbeddableEditorBase
	{
		private CheckState checkState;

		public CheckEditor()
		{
		}

		public CheckEditor( EmbeddableEditorOwnerBase defaultOwner ) : base( defaultOwner )
		{
		}

		public static CheckState ToCheckState( object value )
		{
			if ( value is bool )
				return (bool)value ? CheckState.Checked : CheckState.Unchecked;
			if ( value is CheckState )
				return (CheckState)value;
			return CheckState.Indeterminate;
		}

		public CheckState CheckState
		{
			get { return this.checkState; }
			set
			{
				if ( value == this.checkState )
					return;
				this.checkState = value;
				this.RaiseValueChangedEvent();
				if ( this.ElementBeingEdited != null )
					this.ElementBeingEdited.Invalidate();
			}
		}

		public override bool CanEditType( Type type ) { return type == typeof( bool ) || type == typeof( CheckState ); }

		public override bool CanRenderType( Type type ) { return this.CanEditType( type ); }

		public override bool CanFocus { get { return false; } }

		public override bool Focused { get { return false; } }

		public override bool Focus() { return false; }

		public override string CurrentEditText { get { return this.checkState.ToString(); } }

		public override Type GetEmbeddableElementType() { return typeof( EmbeddableCheckUIElement ); }

		public override EmbeddableUIElementBase GetEmbeddableElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip, EmbeddableUIElementBase previousElement )
		{
			EmbeddableCheckUIElement element = previousElement as EmbeddableCheckUIElement;
			if ( element == null || element.Parent != parentElement )
				return new EmbeddableCheckUIElement( parentElement, owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );
			element.Initialize( owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );
			return element;
		}

		public override Size GetSize( EmbeddableEditorOwnerBase owner, object ownerContext, bool valueOnly, bool full, bool includeBorders )
		{
			return new Size( EmbeddableCheckUIElement.GlyphSize + 2, EmbeddableCheckUIElement.GlyphSize + 2 );
		}

		public override bool IsInputKey( Keys keyData ) { return keyData == Keys.Space && this.IsInEditMode; }

		public override bool IsValid { get { return true; } }

		// A Boolean owner gets true or false; only a tri-state value stays a CheckState.
		public override object Value
		{
			get
			{
				if ( this.ElementBeingEdited != null && this.ElementBeingEdited.Owner.GetDataType( this.ElementBeingEdited.OwnerContext ) == typeof( bool ) )
					return this.checkState == CheckState.Indeterminate ? (object)DBNull.Value : this.checkState == CheckState.Checked;
				return this.checkState;
			}
			set { this.CheckState = ToCheckState( value ); }
		}

		protected override void OnAfterEnterEditMode()
		{
			this.checkState = ToCheckState( this.ElementBeingEdited.Owner.GetValue( this.ElementBeingEdited.OwnerContext ) );
			base.OnAfterEnterEditMode();
		}
	}

	// A check box for the owner's value (the editor's state while it is being edited); in the check
	// editor control the control's text follows the box.
	public class EmbeddableCheckUIElement : EmbeddableUIElementBase
	{
		internal const int GlyphSize = 13;

		public EmbeddableCheckUIElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip )
			: base( parentElement, owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip )
		{
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			CheckEditor editor = (CheckEditor)this.Editor;
			CheckState state = editor.IsInEditMode && editor.ElementBeingEdited == this ? editor.CheckState : CheckEditor.ToCheckState( this.Owner.GetValue( this.OwnerContext ) );
			Control caption = this.Parent is UltraWinEditors.UltraCheckControlUIElement ? this.Control : null;
			Rectangle rect = this.RectInsideBorders;
			int x = caption != null ? rect.X + 1 : rect.X + ( rect.Width - GlyphSize ) / 2;
			Rectangle glyph = new Rectangle( x, rect.Y + ( rect.Height - GlyphSize ) / 2, GlyphSize, GlyphSize );
			ButtonState buttonState = state == CheckState.Checked ? ButtonState.Checked : state == CheckState.Indeterminate ? ButtonState.Checked | ButtonState.Inactive : ButtonState.Normal;
			ControlPaint.DrawCheckBox( drawParams.Graphics, glyph, buttonState | ButtonState.Flat );
			if ( caption == null )
				return;
			Rectangle text = new Rectangle( glyph.Right + 4, rect.Y, Math.Max( 0, rect.Right - glyph.Right - 4 ), rect.Height );
			Color fore = drawParams.AppearanceData.GetForeColor( this.Enabled );
			TextRenderer.DrawText( drawParams.Graphics, caption.Text, caption.Font, text, fore.IsEmpty ? caption.ForeColor : fore, TextFormatFlags.Left | TextFormatFlags.VerticalCenter );
		}
	}
}

namespace Infragistics.Win.Design
{
	public class UltraColorPickerDesigner : ControlDesigner
	{
	}
}

namespace Infragistics.Win.AppStyling
{
	// Names the style class a control belongs to.
	[AttributeUsage( AttributeTargets.Class )]
	public sealed class StyleClassificationAttribute : Attribute
	{
		private string name;

		public StyleClassificationAttribute( string name )
		{
			this.name = name;
		}
	}
}
