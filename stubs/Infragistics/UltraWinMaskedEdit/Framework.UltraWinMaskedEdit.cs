// Members of the framework's masked editor that only the masked edit control calls: its events for
// refused characters and operations, text, selection and clipboard work, insert mode, spin buttons,
// selection colours, key mappings and the check of a mask against a data type.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinMaskedEdit;

namespace Infragistics.Win
{
	public partial class EditorWithMask
	{
		public delegate void InvalidCharEventHandler( object sender, InvalidCharEventArgs e );

		public delegate void InvalidOperationEventHandler( object sender, InvalidOperationEventArgs e );

		public event InvalidCharEventHandler InvalidChar;

		public event InvalidOperationEventHandler InvalidOperation;

		private SpinButtonDisplayStyle spinButtonDisplayStyle = SpinButtonDisplayStyle.None;
		private Color selectedTextBackColor = SystemColors.Highlight;
		private Color selectedTextForeColor = SystemColors.HighlightText;
		private KeyActionMappings keyActionMappings;
		private bool insertMode = true;
		private string pendingText;

		private MaskedEditElementInfo EditInfoInEditMode
		{
			get
			{
				MaskedEditElementInfo info = this.EditInfo;
				if ( info == null )
					throw new InvalidOperationException( StringResources.GetString( "LE_InvalidOperationException_NotInEditMode" ) );
				return info;
			}
		}

		public SpinButtonDisplayStyle SpinButtonDisplayStyle
		{
			get { return this.spinButtonDisplayStyle; }
			set { this.spinButtonDisplayStyle = value; }
		}

		public Color SelectedTextBackColor
		{
			get { return this.selectedTextBackColor; }
			set { this.selectedTextBackColor = value; }
		}

		public Color SelectedTextForeColor
		{
			get { return this.selectedTextForeColor; }
			set { this.selectedTextForeColor = value; }
		}

		public KeyActionMappings KeyActionMappings
		{
			get
			{
				if ( this.keyActionMappings == null )
					this.keyActionMappings = new KeyActionMappings();
				return this.keyActionMappings;
			}
		}

		public SectionsCollection Sections
		{
			get { return this.EditInfo != null ? this.EditInfo.Sections : null; }
		}

		// Every display character of the sections, in order.
		public DisplayCharsCollection DisplayChars
		{
			get
			{
				DisplayCharsCollection chars = new DisplayCharsCollection();
				SectionsCollection sections = this.Sections;
				for ( int i = 0; sections != null && i < sections.Count; i++ )
				{
					for ( int j = 0; j < sections[i].DisplayChars.Count; j++ )
						chars.Add( sections[i].DisplayChars[j] );
				}
				return chars;
			}
		}

		public MaskedEditState CurrentState
		{
			get { return this.EditInfo != null ? this.EditInfo.CurrentState : MaskedEditState.UnInitialized; }
		}

		// Loads the text into the mask as far as it fits; this is not a user edit. Before an edit
		// element holds the mask, the text waits for the next one to enter edit mode.
		public void SetText( string text )
		{
			MaskedEditElementInfo info = this.EditInfo;
			this.pendingText = null;
			if ( info == null || info.Sections == null )
			{
				this.pendingText = text;
				return;
			}
			EditorWithMask.MatchInput( info.Sections, text, info.PromptChar, info.PadChar );
			info.CaretPosition = 0;
			info.InvalidateText();
		}

		public bool InsertMode
		{
			get { return this.EditInfo != null ? this.EditInfo.InsertMode : this.insertMode; }
			set
			{
				this.insertMode = value;
				if ( this.EditInfo != null )
					this.EditInfo.InsertMode = value;
			}
		}

		public void ToggleInsertMode()
		{
			this.InsertMode = !this.InsertMode;
		}

		public override int SelectionStart
		{
			get { return this.EditInfoInEditMode.SelectionStart; }
			set { this.EditInfoInEditMode.SelectionStart = value; }
		}

		public override int SelectionLength
		{
			get { return this.EditInfoInEditMode.SelectionLength; }
			set { this.EditInfoInEditMode.SelectionLength = value; }
		}

		public override string SelectedText
		{
			get { return this.EditInfoInEditMode.SelectedText; }
			set { this.Edit( delegate( MaskedEditElementInfo info ) { info.SelectedText = value; } ); }
		}

		public void SelectAll()
		{
			MaskedEditElementInfo info = this.EditInfoInEditMode;
			info.MoveCaret( 0, false );
			info.MoveCaret( info.GetLastInElement(), true );
		}

		// Deletes the selection, or the character at the caret when nothing is selected.
		public bool Delete()
		{
			return this.Edit( delegate( MaskedEditElementInfo info )
			{
				if ( !info.IsAnyTextSelected )
					info.MoveCaret( info.CaretPosition + 1, true );
				info.DeleteOnOffsets();
			} );
		}

		// Runs an edit on the element being edited; true, with ValueChanged, when the text changed.
		private bool Edit( Action<MaskedEditElementInfo> edit )
		{
			MaskedEditElementInfo info = this.EditInfoInEditMode;
			string before = info.GetText( MaskMode.IncludeBoth );
			edit( info );
			if ( before == info.GetText( MaskMode.IncludeBoth ) )
				return false;
			this.RaiseValueChangedEvent();
			return true;
		}

		// Copy takes the selection in the clip mode; Cut and Paste need an editable value.
		public bool PerformAction( MaskedEditAction action, bool shift, bool control )
		{
			MaskedEditElementInfo info = this.EditInfoInEditMode;
			if ( action != MaskedEditAction.Copy && info.ReadOnly )
			{
				this.OnInvalidOperation( action );
				return false;
			}
			switch ( action )
			{
				case MaskedEditAction.Copy:
				case MaskedEditAction.Cut:
					string text = info.SelectedText;
					if ( text.Length == 0 )
						return false;
					Clipboard.SetDataObject( text, true );
					if ( action == MaskedEditAction.Cut )
						this.Delete();
					return true;
				case MaskedEditAction.Paste:
					string paste = Clipboard.GetText();
					this.Edit( delegate( MaskedEditElementInfo i ) { i.SelectedText = paste; } );
					if ( info.RejectedChar == (char)0 )
						return true;
					this.OnInvalidOperation( action );
					return false;
			}
			return false;
		}

		// Raises InvalidChar when the character just typed was refused by the mask.
		internal void OnCharTyped( MaskedEditElementInfo info, char c )
		{
			if ( info.RejectedChar == (char)0 || this.InvalidChar == null )
				return;
			this.InvalidChar( this, new InvalidCharEventArgs( c, info.RejectedDisplayChar ) );
		}

		private void OnInvalidOperation( MaskedEditAction action )
		{
			if ( this.InvalidOperation != null )
				this.InvalidOperation( this, new InvalidOperationEventArgs( action ) );
		}

		// Steps a number by delta within the owner's minimum and maximum.
		internal void Spin( int delta )
		{
			MaskedEditElementInfo info = this.EditInfoInEditMode;
			if ( info.ReadOnly )
				return;
			Type type = Nullable.GetUnderlyingType( info.MaskInfo.DataType ) ?? info.MaskInfo.DataType;
			if ( !IsNumeric( type ) )
				return;
			object current = null;
			try
			{
				current = info.Value;
			}
			catch ( Exception )
			{
			}
			decimal number = ( current == null || current is DBNull ? 0 : Convert.ToDecimal( current ) ) + delta;
			object min = info.MaskInfo.Owner.GetMinValue( info.MaskInfo.OwnerContext );
			object max = info.MaskInfo.Owner.GetMaxValue( info.MaskInfo.OwnerContext );
			if ( min != null && number < Convert.ToDecimal( min ) )
				number = Convert.ToDecimal( min );
			if ( max != null && number > Convert.ToDecimal( max ) )
				number = Convert.ToDecimal( max );
			this.Edit( delegate( MaskedEditElementInfo i ) { i.Value = Convert.ChangeType( number, type, CultureInfo.InvariantCulture ); } );
		}

		public void Beep()
		{
			System.Media.SystemSounds.Beep.Play();
		}

		// Whether the mask can hold a value of the type: numbers need digit sections only (integers
		// exactly one), dates need digit sections and a day, month, year or hour position.
		public static bool IsMaskValidForDataType( Type type, string mask, CultureInfo cultureInfo )
		{
			SectionsCollection sections;
			MaskParser.ParseMask( mask, out sections, cultureInfo );
			if ( sections == null || type == null )
				return false;
			type = Nullable.GetUnderlyingType( type ) ?? type;
			if ( type == typeof( string ) )
				return true;
			int editSections = 0;
			for ( int i = 0; i < sections.Count; i++ )
			{
				DisplayCharsCollection chars = sections[i].DisplayChars;
				for ( int j = 0; j < chars.Count; j++ )
				{
					EditChar edit = chars[j] as EditChar;
					if ( chars[j].IsEditable && ( edit == null || edit.Kind != CharKind.Digit ) )
						return false;
				}
				if ( sections[i] is EditSectionBase )
					editSections++;
			}
			if ( type == typeof( DateTime ) )
				return mask.IndexOfAny( new char[] { 'd', 'm', 'y', 'h' } ) >= 0;
			if ( !IsNumeric( type ) || editSections == 0 )
				return false;
			return editSections == 1 || type == typeof( decimal ) || type == typeof( double ) || type == typeof( float );
		}
	}
}

namespace Infragistics.Win.UltraWinMaskedEdit
{
	internal partial class MaskedEditElementInfo
	{
		// The character the last insert refused, or 0.
		internal char RejectedChar { get { return this.ignoredDisplayChar != null ? this.errorChar : (char)0; } }

		internal DisplayCharBase RejectedDisplayChar { get { return this.ignoredDisplayChar; } }
	}
}
