// Stands in for the suite's mask engine parts that the 010 sections build on: the display
// characters (one per mask position), their collections, the number section and the parser that
// turns an input mask into sections.
using System;
using System.Collections;
using System.Globalization;
using System.Text;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinMaskedEdit
{
	// Raw: the entered characters only; IncludeLiterals adds the literals; IncludePromptChars shows
	// empty positions as the prompt character; IncludeBoth does both.
	public enum MaskMode { Raw, IncludeLiterals, IncludePromptChars, IncludeBoth }

	public enum Orientation { LeftToRight, RightToLeft }

	public enum FilterType { None, UpperCase, LowerCase }

	[Flags]
	public enum MaskedEditState
	{
		UnInitialized = 0x0001, Character = 0x0002, AfterLastCharacter = 0x0004, Selected = 0x0008,
		FirstSection = 0x0010, LastSection = 0x0020, FirstEditSection = 0x0040, LastEditSection = 0x0080,
		FirstCharacter = 0x0100, LastCharacter = 0x0200, FirstCharacterInSection = 0x0400, LastCharacterInSection = 0x0800,
	}

	public enum PropertyIds { Appearance, Appearances, AutoSize, BorderStyle, ClipMode, DataMode, DisplayChars, DisplayMode, DisplayStyle, EditAs, InputMask, InsertMode, MaskLiteralsAppearance, Nullable, PadChar, Padding, PromptChar, PromptCharacterAppearance, Sections, SelectedText, SelectionLength, SelectionStart, SpinButtonDisplayStyle, SpinButtonStyle }

	// One mask position; an empty position holds the character 0.
	public abstract partial class DisplayCharBase : SubObjectBase
	{
		private char ch;
		private bool required;
		private FilterType filterType;
		private SectionBase section;

		protected DisplayCharBase( bool required )
		{
			this.required = required;
		}

		public abstract bool IsEditable { get; }

		public bool Required { get { return this.required; } }

		public SectionBase Section { get { return this.section; } }

		internal void SetSection( SectionBase section )
		{
			this.section = section;
		}

		public FilterType FilterType
		{
			get { return this.filterType; }
			set { this.filterType = value; }
		}

		public virtual char Char
		{
			get { return this.ch; }
			set
			{
				if ( value != (char)0 && this.filterType == FilterType.UpperCase )
					value = char.ToUpper( value );
				else if ( value != (char)0 && this.filterType == FilterType.LowerCase )
					value = char.ToLower( value );
				if ( value == this.ch )
					return;
				this.ch = value;
				this.NotifyPropChange( PropertyIds.DisplayChars );
			}
		}

		public bool IsEmpty { get { return this.ch == (char)0; } }

		// Whether the position accepts the character.
		public abstract bool ValidateValue( char c );

		// Whether a comma is drawn after this position.
		public virtual bool DrawComma { get { return false; } }

		// The character this position contributes to a text in the mode; 0 contributes nothing.
		public virtual char GetValue( MaskMode maskMode )
		{
			return this.GetValue( maskMode, EditorWithMask.DefaultPromptChar, EditorWithMask.DefaultPadChar );
		}

		public virtual char GetValue( MaskMode maskMode, char promptChar, char padChar )
		{
			if ( !this.IsEditable )
				return maskMode == MaskMode.IncludeLiterals || maskMode == MaskMode.IncludeBoth ? this.ch : (char)0;
			if ( !this.IsEmpty )
				return this.ch;
			if ( maskMode == MaskMode.IncludePromptChars || maskMode == MaskMode.IncludeBoth )
				return promptChar;
			return maskMode == MaskMode.IncludeLiterals ? padChar : (char)0;
		}

		internal char __GetValueToMeasureForAutoSizeChar()
		{
			return this.IsEmpty ? ' ' : this.ch;
		}

		public DisplayCharBase PrevDisplayChar
		{
			get
			{
				int index = this.section.DisplayChars.IndexOf( this );
				if ( index > 0 )
					return this.section.DisplayChars[index - 1];
				for ( SectionBase s = this.section.PrevSection; s != null; s = s.PrevSection )
				{
					if ( s.DisplayChars.Count > 0 )
						return s.DisplayChars[s.DisplayChars.Count - 1];
				}
				return null;
			}
		}

		public DisplayCharBase NextDisplayChar
		{
			get
			{
				int index = this.section.DisplayChars.IndexOf( this );
				if ( index < this.section.DisplayChars.Count - 1 )
					return this.section.DisplayChars[index + 1];
				for ( SectionBase s = this.section.NextSection; s != null; s = s.NextSection )
				{
					if ( s.DisplayChars.Count > 0 )
						return s.DisplayChars[0];
				}
				return null;
			}
		}

		internal DisplayCharBase Clone()
		{
			DisplayCharBase clone = (DisplayCharBase)this.MemberwiseClone();
			clone.ResetListeners();
			return clone;
		}
	}

	public partial class LiteralChar : DisplayCharBase
	{
		public LiteralChar( char literal ) : base( false )
		{
			this.Char = literal;
		}

		public override bool IsEditable { get { return false; } }

		public override char Char
		{
			get { return base.Char; }
			set { if ( this.IsEmpty ) base.Char = value; }
		}

		public override bool ValidateValue( char c )
		{
			return c == this.Char;
		}
	}

	public enum CharKind { Digit, Letter, AlphaNumeric, Any }

	public partial class EditChar : DisplayCharBase
	{
		private CharKind kind;

		public EditChar( CharKind kind, bool required ) : base( required )
		{
			this.kind = kind;
		}

		public CharKind Kind { get { return this.kind; } }

		public override bool IsEditable { get { return true; } }

		public override bool ValidateValue( char c )
		{
			switch ( this.kind )
			{
				case CharKind.Digit: return char.IsDigit( c );
				case CharKind.Letter: return char.IsLetter( c );
				case CharKind.AlphaNumeric: return char.IsLetterOrDigit( c );
				default: return !char.IsControl( c );
			}
		}
	}

	// A digit of a number section after which the group separator is drawn once a digit precedes it.
	public partial class GroupSeparatorChar : EditChar
	{
		public GroupSeparatorChar() : base( CharKind.Digit, false )
		{
		}

		public override bool DrawComma { get { return this.ShouldBeDisplayedHelper( MaskMode.IncludeLiterals ); } }

		internal bool ShouldBeDisplayedHelper( MaskMode maskMode )
		{
			if ( maskMode == MaskMode.Raw || maskMode == MaskMode.IncludePromptChars )
				return false;
			DisplayCharsCollection chars = this.Section.DisplayChars;
			for ( int i = chars.IndexOf( this ); i >= 0; i-- )
			{
				if ( !chars[i].IsEmpty )
					return true;
			}
			return false;
		}
	}

	public partial class DisplayCharsCollection : SubObjectsCollectionBase
	{
		public DisplayCharBase this[int index] { get { return (DisplayCharBase)this.List[index]; } }

		public int Add( DisplayCharBase displayChar )
		{
			displayChar.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			return this.InternalAdd( displayChar );
		}

		protected override object[] CreateArray()
		{
			return new DisplayCharBase[this.Count];
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( PropertyIds.DisplayChars, propChange );
		}

		// A copy whose characters belong to the given section.
		internal DisplayCharsCollection Clone( SectionBase section )
		{
			DisplayCharsCollection clone = new DisplayCharsCollection();
			for ( int i = 0; i < this.Count; i++ )
			{
				DisplayCharBase dc = this[i].Clone();
				dc.SetSection( section );
				clone.Add( dc );
			}
			return clone;
		}
	}

	public partial class SectionsCollection : SubObjectsCollectionBase
	{
		private CultureInfo cultureInfo;
		private EditorWithMask maskedEdit;
		private MaskInfo maskInfo;
		private string mask;

		// The input mask the sections were parsed from.
		internal string Mask
		{
			get { return this.mask; }
			set { this.mask = value; }
		}

		public SectionBase this[int index] { get { return (SectionBase)this.List[index]; } }

		public CultureInfo CultureInfo
		{
			get { return this.maskInfo != null ? this.maskInfo.CultureInfo : ( this.cultureInfo != null ? this.cultureInfo : CultureInfo.CurrentCulture ); }
		}

		internal EditorWithMask MaskedEdit { get { return this.maskedEdit; } }

		internal MaskInfo MaskInfo { get { return this.maskInfo; } }

		public int Add( SectionBase section )
		{
			section.SetSections( this );
			section.SubObjectPropChanged += this.SubObjectPropChangeHandler;
			return this.InternalAdd( section );
		}

		internal void Initialize( EditorWithMask maskedEdit, MaskInfo maskInfo )
		{
			this.maskedEdit = maskedEdit;
			this.maskInfo = maskInfo;
		}

		public void ApplyCultureInfo( CultureInfo cultureInfo )
		{
			this.cultureInfo = cultureInfo;
		}

		// A copy of the parsed sections for another editor state.
		internal SectionsCollection CloneSection( MaskInfo maskInfo )
		{
			SectionsCollection clone = new SectionsCollection();
			clone.cultureInfo = this.cultureInfo;
			clone.mask = this.mask;
			clone.Initialize( maskInfo != null ? maskInfo.MaskEditor : this.maskedEdit, maskInfo );
			for ( int i = 0; i < this.Count; i++ )
			{
				SectionBase section = this[i].Clone( clone );
				section.SubObjectPropChanged += clone.SubObjectPropChangeHandler;
				clone.InternalAdd( section );
			}
			return clone;
		}

		protected override object[] CreateArray()
		{
			return new SectionBase[this.Count];
		}

		protected override void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			this.NotifyPropChange( PropertyIds.Sections, propChange );
		}
	}

	// A run of digits that fills from the right, like a calculator display.
	public partial class NumberSection : EditSectionBase
	{
		private decimal maxValue;

		public NumberSection( int digits ) : base()
		{
			this.maxValue = (decimal)Math.Pow( 10, digits ) - 1;
		}

		public decimal MaxValue
		{
			get { return this.maxValue; }
			set { this.maxValue = value; }
		}

		public override Orientation Orientation { get { return Orientation.RightToLeft; } }

		// The digits entered, empty positions skipped.
		internal string Digits
		{
			get
			{
				StringBuilder sb = new StringBuilder();
				for ( int i = 0; i < this.DisplayChars.Count; i++ )
				{
					if ( this.DisplayChars[i].IsEditable && !this.DisplayChars[i].IsEmpty )
						sb.Append( this.DisplayChars[i].Char );
				}
				return sb.ToString();
			}
		}

		internal int EditableCount
		{
			get
			{
				int count = 0;
				for ( int i = 0; i < this.DisplayChars.Count; i++ )
				{
					if ( this.DisplayChars[i].IsEditable )
						count++;
				}
				return count;
			}
		}

		public override bool ValidateString( ref string str )
		{
			if ( str == null )
				return false;
			string digits = str.Replace( this.CommaChar.ToString(), "" ).Trim();
			if ( digits.Length == 0 )
			{
				str = digits;
				return true;
			}
			if ( digits.Length > this.EditableCount )
				return false;
			for ( int i = 0; i < digits.Length; i++ )
			{
				if ( !char.IsDigit( digits[i] ) )
					return false;
			}
			if ( decimal.Parse( digits, CultureInfo.InvariantCulture ) > this.maxValue )
				return false;
			str = digits;
			return true;
		}

		// The digits are placed right-aligned; positions to their left are emptied.
		internal override void SetContent( string str )
		{
			int editable = this.EditableCount;
			int j = str.Length - editable;
			for ( int i = 0; i < this.DisplayChars.Count; i++ )
			{
				DisplayCharBase dc = this.DisplayChars[i];
				if ( !dc.IsEditable )
					continue;
				dc.Char = j >= 0 && j < str.Length ? str[j] : (char)0;
				j++;
			}
		}

		public override bool ValidateSection( bool contentModificationsAllowed )
		{
			string digits = this.Digits;
			if ( digits.Length == 0 )
			{
				for ( int i = 0; i < this.DisplayChars.Count; i++ )
				{
					if ( this.DisplayChars[i].Required )
						return false;
				}
				return true;
			}
			decimal value = decimal.Parse( digits, CultureInfo.InvariantCulture );
			return value <= this.maxValue;
		}

		// Appends a digit at the right, shifting the others left; false when the section is full.
		internal bool PushDigit( char digit )
		{
			string digits = this.Digits + digit;
			if ( !this.ValidateString( ref digits ) )
				return false;
			this.SetContent( digits );
			return true;
		}

		internal override SectionBase Clone( SectionsCollection newSections )
		{
			NumberSection section = new NumberSection( 0 );
			section.maxValue = this.maxValue;
			this.CopyTo( section );
			section.SetSections( newSections );
			return section;
		}
	}

	// Turns an input mask into sections. # required digit, 9 optional digit, n a number-section
	// digit (a comma inside a run of n marks a group separator), L required letter, ? optional
	// letter, A required and a optional letter or digit, & required and C optional character,
	// d m y h s date and time digits, > and < upper and lower case, \ makes the next one literal.
	public static partial class MaskParser
	{
		public static void ParseMask( string mask, out SectionsCollection sections, CultureInfo cultureInfo )
		{
			ParseMaskIntoSections( mask, out sections, cultureInfo );
		}

		public static void ParseMaskIntoSections( string mask, out SectionsCollection sections, CultureInfo cultureInfo )
		{
			sections = null;
			if ( mask == null || mask.Length == 0 )
				return;
			if ( cultureInfo == null )
				cultureInfo = CultureInfo.CurrentCulture;
			sections = new SectionsCollection();
			sections.ApplyCultureInfo( cultureInfo );
			sections.Mask = mask;
			SectionBase current = null;
			FilterType filter = FilterType.None;
			for ( int i = 0; i < mask.Length; i++ )
			{
				char c = mask[i];
				if ( c == '>' || c == '<' )
				{
					filter = c == '>' ? FilterType.UpperCase : FilterType.LowerCase;
					continue;
				}
				if ( c == 'n' )
				{
					int start = i;
					while ( i < mask.Length && ( mask[i] == 'n' || ( mask[i] == ',' && i + 1 < mask.Length && mask[i + 1] == 'n' ) ) )
						i++;
					string run = mask.Substring( start, i - start );
					i--;
					int digits = run.Replace( ",", "" ).Length;
					NumberSection number = new NumberSection( digits );
					sections.Add( number );
					for ( int k = 0; k < run.Length; k++ )
					{
						if ( run[k] == ',' )
							continue;
						bool separator = k + 1 < run.Length && run[k + 1] == ',';
						AddChar( number, separator ? new GroupSeparatorChar() : new EditChar( CharKind.Digit, false ), filter );
					}
					current = null;
					continue;
				}
				DisplayCharBase dc = null;
				switch ( c )
				{
					case '#': dc = new EditChar( CharKind.Digit, true ); break;
					case '9': dc = new EditChar( CharKind.Digit, false ); break;
					case 'L': dc = new EditChar( CharKind.Letter, true ); break;
					case '?': dc = new EditChar( CharKind.Letter, false ); break;
					case 'A': dc = new EditChar( CharKind.AlphaNumeric, true ); break;
					case 'a': dc = new EditChar( CharKind.AlphaNumeric, false ); break;
					case '&': dc = new EditChar( CharKind.Any, true ); break;
					case 'C': dc = new EditChar( CharKind.Any, false ); break;
					// In this stub, d, m, y, h and s each become a plain required digit in an
					// ordinary edit section, with no check on the value. The suite's parser builds
					// dedicated day, month, year, hour, minute and second sections from these
					// characters instead.
					case 'd': case 'm': case 'y': case 'h': case 's':
						dc = new EditChar( CharKind.Digit, true ); break;
				}
				if ( dc != null )
				{
					if ( !( current is DisplayCharsEditSection ) )
						sections.Add( current = new DisplayCharsEditSection() );
					AddChar( current, dc, filter );
					continue;
				}
				if ( c == '\\' && i + 1 < mask.Length )
					c = mask[++i];
				else
				{
					char cultureChar = EditorWithMask.GetCultureSpecificChar( c, cultureInfo );
					if ( cultureChar != (char)0 )
						c = cultureChar;
				}
				// In this stub, a '.' after a run of n falls through to here and becomes a literal
				// character. The suite's parser reads it as the start of a fraction section for
				// the digits that follow.
				if ( !( current is LiteralSection ) )
					sections.Add( current = new LiteralSection() );
				AddChar( current, new LiteralChar( c ), FilterType.None );
			}
		}

		private static void AddChar( SectionBase section, DisplayCharBase dc, FilterType filter )
		{
			dc.FilterType = filter;
			dc.SetSection( section );
			section.DisplayChars.Add( dc );
		}
	}
}
