// The part of the 010 masked edit state that the fragment lacks: setup, offsets, text and value
// conversion, and the editing operations (insert a character, delete the selection, select).
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinMaskedEdit
{
	internal partial class MaskedEditElementInfo
	{
		private void Initialize( MaskInfo maskInfo, EditorWithMaskEmbeddableUIElement maskEditEmbeddableElement )
		{
			this.maskInfo = maskInfo;
			this.maskEditEmbeddableElement = maskEditEmbeddableElement;
			this.caretPosition = 0;
			this.pivotPosition = 0;
		}

		internal DisplayCharBase GetDisplayChar( int offset )
		{
			return this.MaskInfo.GetDisplayCharAt( offset );
		}

		internal DisplayCharBase GetCurrentDisplayChar()
		{
			return this.GetDisplayChar( this.CaretPosition );
		}

		internal int GetLastInElement()
		{
			return this.MaskInfo.GetDisplayCharCount();
		}

		private int OffsetOf( DisplayCharBase dc )
		{
			return dc == null ? -1 : EditorWithMask.GetOffset( this.Sections, dc );
		}

		internal Rectangle GetDisplayCharBounds( DisplayCharBase dc )
		{
			if ( this.MaskEditEmbeddableElement == null )
				return Rectangle.Empty;
			UIElement element = this.MaskEditEmbeddableElement.GetDescendant( typeof( DisplayCharUIElement ), dc );
			return element != null ? element.Rect : Rectangle.Empty;
		}

		internal string GetText( MaskMode maskMode )
		{
			return EditorWithMask.GetText( this.Sections, maskMode, this.MaskInfo );
		}

		// False, with the message, when a section does not hold a complete, valid value.
		internal bool GetValueAsString( out string errMessage )
		{
			errMessage = null;
			SectionsCollection sections = this.Sections;
			for ( int i = 0; sections != null && i < sections.Count; i++ )
			{
				EditSectionBase section = sections[i] as EditSectionBase;
				if ( section != null && !section.ValidateSection( false ) )
				{
					errMessage = StringResources.GetString( "LE_Exception_InvalidMaskInput" );
					return false;
				}
			}
			return true;
		}

		internal void SetValue( object value )
		{
			EditorWithMask.SetValue( this.Sections, this.MaskInfo.DataType, value, this.MaskInfo );
			this.caretPosition = this.pivotPosition = 0;
			this.InvalidateText();
		}

		internal void InvalidateCaret()
		{
			if ( this.MaskEditEmbeddableElement != null && !this.MaskEditEmbeddableElement.Disposed )
				this.MaskEditEmbeddableElement.Invalidate();
		}

		internal void InvalidateText()
		{
			if ( this.MaskEditEmbeddableElement == null || this.MaskEditEmbeddableElement.Disposed )
				return;
			this.MaskEditEmbeddableElement.DirtyChildElements();
			// Not shown (the control is unfocused): the parent shows the text, so it is laid out anew.
			UIElement parent = this.MaskEditEmbeddableElement.Parent;
			if ( parent != null && !parent.ChildElements.Contains( this.MaskEditEmbeddableElement ) )
				parent.DirtyChildElements();
		}

		// Whether the caret stands right after the section's last character.
		internal bool IsLast( SectionBase section )
		{
			return section != null && section.LastDisplayChar != null && this.CaretPosition > 0
				&& this.GetDisplayChar( this.CaretPosition - 1 ) == section.LastDisplayChar;
		}

		internal void MakeSelection( EditSectionBase section )
		{
			int first = this.OffsetOf( section.FirstDisplayChar );
			int last = this.OffsetOf( section.LastDisplayChar );
			if ( first < 0 || last < 0 )
				return;
			this.pivotPosition = first;
			this.caretPosition = last + 1;
			this.MakeSelectionWhenCaretMoves( this.caretPosition );
			this.InvalidateCaret();
		}

		// Keeps the selection rectangle in step with the caret and pivot.
		internal void MakeSelectionWhenCaretMoves( int caret )
		{
			Rectangle rect = Rectangle.Empty;
			int start = Math.Min( caret, this.pivotPosition ), end = Math.Max( caret, this.pivotPosition );
			for ( int i = start; i < end; i++ )
			{
				Rectangle r = this.GetDisplayCharBounds( this.GetDisplayChar( i ) );
				if ( !r.IsEmpty )
					rect = rect.IsEmpty ? r : Rectangle.Union( rect, r );
			}
			this.selectionRectangle = rect;
		}

		// Moves the caret; without extend the selection collapses onto it.
		internal void MoveCaret( int position, bool extend )
		{
			position = Math.Max( 0, Math.Min( position, this.GetLastInElement() ) );
			this.caretPosition = position;
			if ( !extend )
				this.pivotPosition = position;
			this.MakeSelectionWhenCaretMoves( position );
			this.MaskInfo.MaskEditor.InitializeCaret( true );
			this.InvalidateCaret();
		}

		// Empties the selected positions; a number section closes up its remaining digits.
		internal void DeleteOnOffsets()
		{
			int start = this.SelectionStart, end = start + this.SelectionLength;
			if ( end <= start || this.ReadOnly )
				return;
			SectionsCollection sections = this.Sections;
			for ( int i = 0; i < sections.Count; i++ )
			{
				EditSectionBase section = sections[i] as EditSectionBase;
				if ( section == null )
					continue;
				int first = this.OffsetOf( section.FirstDisplayChar );
				int from = Math.Max( start, first ) - first, to = Math.Min( end, first + section.DisplayChars.Count ) - first;
				if ( to <= from )
					continue;
				NumberSection number = section as NumberSection;
				if ( number != null )
				{
					System.Text.StringBuilder kept = new System.Text.StringBuilder();
					for ( int j = 0; j < number.DisplayChars.Count; j++ )
					{
						DisplayCharBase dc = number.DisplayChars[j];
						if ( ( j < from || j >= to ) && dc.IsEditable && !dc.IsEmpty )
							kept.Append( dc.Char );
					}
					number.SetContent( kept.ToString() );
				}
				else if ( !section.DeleteCharRange( from, to - from ) )
					section.ClearChars( from, to - 1 );
			}
			this.caretPosition = this.pivotPosition = start;
			this.InvalidateText();
		}

		// Puts the character at the caret; a rejected character is remembered in ignoredDisplayChar.
		internal void _InsertChar( char c )
		{
			DisplayCharBase previous = this.GetDisplayChar( this.CaretPosition - 1 );
			DisplayCharBase dc = this.GetCurrentDisplayChar();
			NumberSection number = previous != null ? previous.Section as NumberSection : null;
			if ( number != null && char.IsDigit( c ) && ( dc == null || dc.Section != number ) )
			{
				this.Push( number, c );
				return;
			}
			while ( dc != null && !dc.IsEditable )
			{
				this.caretPosition++;
				if ( dc.Char == c )
				{
					this.pivotPosition = this.caretPosition;
					return;
				}
				dc = this.GetCurrentDisplayChar();
			}
			if ( dc == null )
			{
				this.ignoredDisplayChar = previous;
				this.errorChar = c;
				return;
			}
			number = dc.Section as NumberSection;
			if ( number != null )
			{
				this.Push( number, c );
				return;
			}
			EditSectionBase section = (EditSectionBase)dc.Section;
			int index = section.DisplayChars.IndexOf( dc );
			if ( this.InsertMode ? section.InsertCharAt( index, c ) : section.SetCharAt( index, c ) )
				this.caretPosition = this.pivotPosition = this.caretPosition + 1;
			else
			{
				this.ignoredDisplayChar = dc;
				this.errorChar = c;
			}
		}

		private void Push( NumberSection number, char c )
		{
			if ( number.PushDigit( c ) )
				this.caretPosition = this.pivotPosition = this.OffsetOf( number.LastDisplayChar ) + 1;
			else
			{
				this.ignoredDisplayChar = number.LastDisplayChar;
				this.errorChar = c;
			}
		}
	}
}
