// Stands in for the suite's masked editor elements: the embeddable element that holds the edit
// state, the text area, and one element per display character while the value is edited.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinMaskedEdit
{
	public partial class EditorWithMaskEmbeddableUIElement : EmbeddableUIElementBase
	{
		private MaskedEditElementInfo editInfo;
		private MaskedEditUIElement textArea;

		public EditorWithMaskEmbeddableUIElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip )
			: base( parentElement, owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip )
		{
		}

		public override void Initialize( EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip )
		{
			if ( this.editInfo != null && ( owner != this.Owner || ownerContext != this.OwnerContext ) )
				this.editInfo = null;
			base.Initialize( owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );
		}

		public EditorWithMask MaskEditor { get { return (EditorWithMask)this.Editor; } }

		internal MaskedEditElementInfo EditInfo
		{
			get
			{
				if ( this.editInfo == null )
					this.editInfo = new MaskedEditElementInfo( new MaskInfo( this.MaskEditor, this.Owner, this.OwnerContext ), this );
				return this.editInfo;
			}
		}

		internal bool IsBeingEdited
		{
			get { return this.Editor.IsInEditMode && this.Editor.ElementBeingEdited == this; }
		}

		protected override void PositionChildElements()
		{
			if ( this.textArea == null )
				this.textArea = new MaskedEditUIElement( this );
			this.textArea.Rect = this.RectInsideBorders;
			this.textArea.DirtyChildElements( false );
			this.ChildElements.Clear();
			this.ChildElements.Add( this.textArea );
		}

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			if ( base.OnMouseDown( e, adjustableArea, ref captureMouseForElement ) )
				return true;
			if ( !this.IsBeingEdited && this.Owner != null && this.Owner.EnterEditModeOnClick( this.OwnerContext ) )
				this.Editor.EnterEditMode( this );
			return false;
		}
	}

	// The text: the owner's value as display text, or one element per character while edited.
	public partial class MaskedEditUIElement : UIElement
	{
		public MaskedEditUIElement( EditorWithMaskEmbeddableUIElement parent ) : base( parent )
		{
		}

		internal EditorWithMaskEmbeddableUIElement EmbeddableElement { get { return (EditorWithMaskEmbeddableUIElement)this.Parent; } }

		protected override bool ClipChildren { get { return true; } }

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.EmbeddableElement.ResolveAppearance( ref appearance, ref requestedProps );
		}

		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
		}

		protected override void PositionChildElements()
		{
			this.ChildElements.Clear();
			EditorWithMaskEmbeddableUIElement parent = this.EmbeddableElement;
			if ( !parent.IsBeingEdited )
				return;
			MaskedEditElementInfo info = parent.EditInfo;
			SectionsCollection sections = info.Sections;
			if ( sections == null )
				return;
			Rectangle inside = this.RectInsideBorders;
			int x = inside.X + info.MaskInfo.Padding.Width;
			for ( int i = 0; i < sections.Count; i++ )
			{
				SectionBase section = sections[i];
				Rectangle[] bounds = section.GetCharBounds();
				for ( int j = 0; bounds != null && j < bounds.Length && j < section.DisplayChars.Count; j++ )
				{
					Rectangle r = bounds[j];
					DisplayCharUIElement element = new DisplayCharUIElement( this, section.DisplayChars[j] );
					element.Rect = new Rectangle( x + r.X, inside.Y, r.Width, inside.Height );
					this.ChildElements.Add( element );
				}
				if ( bounds != null && bounds.Length > 0 )
					x += bounds[bounds.Length - 1].Right;
			}
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			EditorWithMaskEmbeddableUIElement parent = this.EmbeddableElement;
			if ( parent.IsBeingEdited )
				return;
			MaskInfo info = parent.EditInfo.MaskInfo;
			info.ReloadFromOwner();
			string text = info.GetDisplayText();
			Control control = this.Control;
			Font font = drawParams.AppearanceData.CreateFont( control != null ? control.Font : Control.DefaultFont );
			Color color = drawParams.AppearanceData.GetForeColor( this.Enabled );
			using ( StringFormat format = TextUIElementBase.CreateStringFormat( drawParams.AppearanceData.TextHAlign, drawParams.AppearanceData.TextVAlign, drawParams.AppearanceData.TextTrimming, false ) )
			using ( Brush brush = new SolidBrush( color.IsEmpty ? SystemColors.WindowText : color ) )
				drawParams.Graphics.DrawString( text, font != null ? font : ( control != null ? control.Font : Control.DefaultFont ), brush, this.RectInsideBorders, format );
			if ( font != null )
				font.Dispose();
		}

		// The caret, while the control has the focus.
		protected override void OnAfterDraw( ref UIElementDrawParams drawParams )
		{
			EditorWithMaskEmbeddableUIElement parent = this.EmbeddableElement;
			if ( !parent.IsBeingEdited || this.Control == null || !this.Control.Focused )
				return;
			Rectangle caret = parent.EditInfo.CaretRect;
			if ( caret.Width > 0 && caret.Height > 0 )
				drawParams.Graphics.FillRectangle( SystemBrushes.WindowText, caret );
		}
	}

	public partial class DisplayCharUIElement : UIElement
	{
		public DisplayCharUIElement( MaskedEditUIElement parent, DisplayCharBase displayChar ) : base( parent )
		{
			this.PrimaryContext = displayChar;
		}

		public DisplayCharBase DisplayChar { get { return (DisplayCharBase)this.PrimaryContext; } }

		private MaskedEditElementInfo EditInfo { get { return ( (MaskedEditUIElement)this.Parent ).EmbeddableElement.EditInfo; } }

		private int Offset { get { return EditorWithMask.GetOffset( this.EditInfo.Sections, this.DisplayChar ); } }

		private bool IsSelected
		{
			get
			{
				MaskedEditElementInfo info = this.EditInfo;
				int offset = this.Offset;
				return offset >= info.SelectionStart && offset < info.SelectionStart + info.SelectionLength;
			}
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			MaskInfo info = this.EditInfo.MaskInfo;
			if ( this.IsSelected )
				info.MaskEditor.ResolveLiteralCharAppearance( ref appearance, ref requestedProps, info.Owner, info.OwnerContext );
			else if ( this.DisplayChar.IsEditable && this.DisplayChar.IsEmpty )
				info.MaskEditor.ResolvePromptCharAppearance( ref appearance, ref requestedProps, info.Owner, info.OwnerContext );
			else
				this.DisplayChar.Section.ApplyAppearance( ref appearance, ref requestedProps, info.Owner, info.OwnerContext, false );
		}

		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			if ( this.IsSelected )
				base.DrawBackColor( ref drawParams );
		}

		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			MaskInfo info = this.EditInfo.MaskInfo;
			char c = this.DisplayChar.GetValue( MaskMode.IncludeBoth, info.PromptChar, info.PadChar );
			if ( c == (char)0 )
				return;
			string text = c.ToString();
			if ( this.DisplayChar.DrawComma )
				text += this.DisplayChar.Section.CommaChar;
			Font baseFont = info.MaskEditor.GetFont( info.Owner, info.OwnerContext );
			Font font = drawParams.AppearanceData.CreateFont( baseFont );
			Color color = drawParams.AppearanceData.GetForeColor( this.Enabled );
			using ( StringFormat format = TextUIElementBase.CreateStringFormat( HAlign.Left, VAlign.Middle, TextTrimming.None, false ) )
			using ( Brush brush = new SolidBrush( color.IsEmpty ? SystemColors.WindowText : color ) )
			{
				format.FormatFlags |= StringFormatFlags.NoClip;
				drawParams.Graphics.DrawString( text, font != null ? font : baseFont, brush, this.Rect, format );
			}
			if ( font != null )
				font.Dispose();
		}

		protected override bool OnMouseDown( MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			if ( e.Button != MouseButtons.Left )
				return false;
			this.EditInfo.MoveCaret( this.Offset, ( Control.ModifierKeys & Keys.Shift ) != 0 );
			return false;
		}
	}
}
