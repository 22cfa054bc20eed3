// Stands in for the masked edit control's editor owner, root element, spin buttons and key
// mappings: the owner answers the mask editor from the control's settings, the root element keeps
// the editor in edit mode on its element and shows that element while the control has the focus.
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinMaskedEdit
{
	public class MaskedEditOwner : EmbeddableEditorOwnerBase
	{
		private UltraMaskedEdit control;

		public MaskedEditOwner( UltraMaskedEdit control )
		{
			this.control = control;
		}

		public override object GetValue( object ownerContext ) { return this.control.Value; }

		public override EmbeddableEditorBase GetEditor( object ownerContext ) { return this.control.MaskEditor; }

		public override bool DesignMode { get { return this.control.DesignMode; } }

		public override Control GetControl( object ownerContext ) { return this.control; }

		public override Type GetDataType( object ownerContext ) { return this.control.GetDataType(); }

		public override bool GetMaskInfo( object ownerContext, out string mask, out MaskMode dataMode, out MaskMode displayMode, out MaskMode clipMode )
		{
			mask = this.control.ResolvedInputMask;
			dataMode = this.control.DataMode;
			displayMode = this.control.DisplayMode;
			clipMode = this.control.ClipMode;
			return true;
		}

		public override bool GetPromptChar( object ownerContext, out char promptChar )
		{
			promptChar = this.control.PromptChar;
			return true;
		}

		public override bool GetPadChar( object ownerContext, out char padChar )
		{
			padChar = this.control.PadChar;
			return true;
		}

		public override bool GetNullText( object ownerContext, out string nullText )
		{
			nullText = this.control.NullText;
			return nullText != null;
		}

		public override bool GetPadding( object ownerContext, out Size padding )
		{
			padding = new Size( this.control.Padding, this.control.Padding );
			return true;
		}

		public override bool GetBorderStyle( object ownerContext, out UIElementBorderStyle borderStyle )
		{
			borderStyle = this.control.BorderStyleResolved;
			return true;
		}

		public override object GetMinValue( object ownerContext ) { return this.control.MinValue; }

		public override object GetMaxValue( object ownerContext ) { return this.control.MaxValue; }

		public override bool IsNullable( object ownerContext ) { return this.control.Nullable; }

		public override bool IsReadOnly( object ownerContext ) { return this.control.ReadOnly; }

		// The literal and prompt areas take their own appearances first, then the control's.
		public override bool ResolveAppearance( object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea )
		{
			if ( customArea == EditorWithMask.MaskLiteralsArea && this.control.HasMaskLiteralsAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.control.MaskLiteralsAppearance.Data, ref requestedProps );
			else if ( customArea == EditorWithMask.PromptCharArea && this.control.HasPromptCharacterAppearance )
				AppearanceData.MergeAppearance( ref appearance, this.control.PromptCharacterAppearance.Data, ref requestedProps );
			this.control.ResolveAppearance( ref appearance, ref requestedProps );
			return true;
		}
	}

	public class MaskedEditControlUIElement : ControlUIElementBase
	{
		private EmbeddableUIElementBase editElement;
		private TextUIElement textElement;
		private SpinButtonUIElement upButton, downButton;

		public MaskedEditControlUIElement( UltraMaskedEdit control ) : base( control, control )
		{
		}

		private UltraMaskedEdit MaskedEdit { get { return (UltraMaskedEdit)this.Control; } }

		public override UIElementBorderStyle BorderStyle { get { return this.MaskedEdit.BorderStyleResolved; } }

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.MaskedEdit.ResolveAppearance( ref appearance, ref requestedProps );
		}

		// The editor stays in edit mode on its element; the element is shown while the control has
		// the focus, the display text (or null text) otherwise.
		protected override void PositionChildElements()
		{
			UltraMaskedEdit control = this.MaskedEdit;
			EditorWithMask editor = control.MaskEditor;
			Rectangle rect = this.RectInsideBorders;
			this.ChildElements.Clear();
			if ( editor.SpinButtonDisplayStyle != SpinButtonDisplayStyle.None )
			{
				if ( this.upButton == null )
				{
					this.upButton = new SpinButtonUIElement( this, 1 );
					this.downButton = new SpinButtonUIElement( this, -1 );
				}
				int width = SystemInformation.VerticalScrollBarWidth;
				int x = editor.SpinButtonDisplayStyle == SpinButtonDisplayStyle.OnLeft ? rect.X : rect.Right - width;
				this.upButton.Rect = new Rectangle( x, rect.Y, width, rect.Height / 2 );
				this.downButton.Rect = new Rectangle( x, rect.Y + rect.Height / 2, width, rect.Height - rect.Height / 2 );
				this.ChildElements.Add( this.upButton );
				this.ChildElements.Add( this.downButton );
				rect.Width -= width;
				if ( x == rect.X )
					rect.X += width;
			}
			// An element made for other mask settings is replaced: its edit state holds the old mask.
			EditorWithMaskEmbeddableUIElement old = this.editElement as EditorWithMaskEmbeddableUIElement;
			if ( old != null && !this.IsFor( old.EditInfo.MaskInfo ) )
			{
				old.Dispose();
				this.editElement = null;
			}
			this.editElement = editor.GetEmbeddableElement( this, control.EditorOwnerInfo, control, true, true, false, false, this.editElement );
			this.editElement.Rect = rect;
			if ( editor.ElementBeingEdited != this.editElement )
				editor.EnterEditMode( this.editElement );
			if ( control.Focused )
			{
				this.ChildElements.Add( this.editElement );
				return;
			}
			if ( this.textElement == null )
				this.textElement = new TextUIElement( this, string.Empty );
			string nullText = control.NullText;
			this.textElement.Text = nullText != null && editor.GetText( MaskMode.Raw ).Length == 0 ? nullText : editor.GetText( control.DisplayMode );
			this.textElement.TextVAlign = VAlign.Middle;
			this.textElement.Rect = new Rectangle( rect.X + control.Padding, rect.Y, Math.Max( 0, rect.Width - control.Padding ), rect.Height );
			this.ChildElements.Add( this.textElement );
		}

		private bool IsFor( MaskInfo maskInfo )
		{
			UltraMaskedEdit control = this.MaskedEdit;
			return maskInfo.InputMask == control.ResolvedInputMask && maskInfo.DataType == control.GetDataType()
				&& maskInfo.DataMode == control.DataMode && maskInfo.ClipMode == control.ClipMode;
		}

		protected override KeyActionMappingsBase KeyActionMappings { get { return this.MaskedEdit.KeyActionMappings; } }

		protected override long CurrentState { get { return (long)this.MaskedEdit.CurrentState; } }

		protected override bool PerformKeyAction( Enum actionCode, bool shiftKeyDown, bool ctlKeyDown )
		{
			return this.MaskedEdit.PerformAction( (MaskedEditAction)actionCode, shiftKeyDown, ctlKeyDown );
		}
	}

	// Half of the spin buttons: a click steps the value up or down by one.
	public class SpinButtonUIElement : ButtonUIElementBase
	{
		private int delta;

		public SpinButtonUIElement( MaskedEditControlUIElement parent, int delta ) : base( parent )
		{
			this.delta = delta;
		}

		protected override void OnElementClick()
		{
			base.OnElementClick();
			( (UltraMaskedEdit)this.Control ).MaskEditor.Spin( this.delta );
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			Rectangle rect = this.RectInsideBorders;
			int width = Math.Max( 3, Math.Min( rect.Width - 4, rect.Height * 2 - 2 ) ) | 1;
			int x = rect.X + ( rect.Width - width ) / 2, y = rect.Y + ( rect.Height - width / 2 ) / 2;
			Point[] arrow = this.delta > 0
				? new Point[] { new Point( x, y + width / 2 ), new Point( x + width, y + width / 2 ), new Point( x + width / 2, y ) }
				: new Point[] { new Point( x, y ), new Point( x + width, y ), new Point( x + width / 2, y + width / 2 ) };
			drawParams.Graphics.FillPolygon( SystemBrushes.ControlText, arrow );
		}
	}

	// Ctrl+C, Ctrl+X and Ctrl+V (and Ctrl+Insert, Shift+Delete, Shift+Insert) for the clipboard.
	public class KeyActionMappings : KeyActionMappingsBase
	{
		public KeyActionMappings() : base( 6 )
		{
		}

		/// <summary>
		/// Only the six clipboard keys are mapped in this stub, while the suite's masked edit
		/// mappings also move the caret and the selection with keys such as the arrows, Home and
		/// End.
		/// </summary>
		public override void LoadDefaultMappings()
		{
			this.Add( new KeyActionMapping( Keys.C, MaskedEditAction.Copy, SpecialKeys.Ctrl ) );
			this.Add( new KeyActionMapping( Keys.Insert, MaskedEditAction.Copy, SpecialKeys.Ctrl ) );
			this.Add( new KeyActionMapping( Keys.X, MaskedEditAction.Cut, SpecialKeys.Ctrl ) );
			this.Add( new KeyActionMapping( Keys.Delete, MaskedEditAction.Cut, SpecialKeys.Shift ) );
			this.Add( new KeyActionMapping( Keys.V, MaskedEditAction.Paste, SpecialKeys.Ctrl ) );
			this.Add( new KeyActionMapping( Keys.Insert, MaskedEditAction.Paste, SpecialKeys.Shift ) );
		}
	}

	public class KeyActionMapping : KeyActionMappingBase
	{
		public KeyActionMapping( Keys keyCode, MaskedEditAction actionCode, SpecialKeys specialKeysRequired )
			: base( keyCode, actionCode, (long)MaskedEditState.UnInitialized, 0, SpecialKeys.All & ~specialKeysRequired, specialKeysRequired )
		{
		}
	}
}
