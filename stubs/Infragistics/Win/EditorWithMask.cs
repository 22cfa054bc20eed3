// Stands in for the suite's masked editor: it renders and edits an owner's value through an input
// mask (parsed into sections of display characters), converting between the value and the text.
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinMaskedEdit;

namespace Infragistics.Win
{
	public partial class EditorWithMask : EmbeddableEditorBase
	{
		public const char DefaultPromptChar = '_';
		public const char DefaultPadChar = ' ';
		public const int DefaultPaddingWidth = 0;
		public const int InsertionPointWidth = 2;
		public const MaskMode DefaultDisplayMode = MaskMode.IncludeLiterals;
		public const MaskMode DefaultDataMode = MaskMode.Raw;
		public const MaskMode DefaultClipMode = MaskMode.Raw;

		// Names of the owner appearance areas for the parts of the masked text.
		public const string MaskLiteralsArea = "MaskLiterals";
		public const string PromptCharArea = "PromptChar";

		private Hashtable parsedMaskCache = new Hashtable();
		private bool displayNullTextWhenNotFocused;

		public EditorWithMask() : base()
		{
		}

		public EditorWithMask( EmbeddableEditorOwnerBase defaultOwner ) : base( defaultOwner )
		{
		}

		#region Static text and value conversion

		// The culture's symbol for a mask placeholder ('.', ',', '+', '-', '/', ':'); 0 for others.
		public static char GetCultureSpecificChar( char c, CultureInfo cultureInfo )
		{
			if ( cultureInfo == null )
				cultureInfo = CultureInfo.CurrentCulture;
			string symbol = null;
			switch ( c )
			{
				case '.': symbol = cultureInfo.NumberFormat.NumberDecimalSeparator; break;
				case ',': symbol = cultureInfo.NumberFormat.NumberGroupSeparator; break;
				case '+': symbol = cultureInfo.NumberFormat.PositiveSign; break;
				case '-': symbol = cultureInfo.NumberFormat.NegativeSign; break;
				case '/': symbol = cultureInfo.DateTimeFormat.DateSeparator; break;
				case ':': symbol = cultureInfo.DateTimeFormat.TimeSeparator; break;
			}
			return symbol != null && symbol.Length > 0 ? symbol[0] : (char)0;
		}

		public static char GetChar( char c, CultureInfo cultureInfo )
		{
			return GetCultureSpecificChar( c, cultureInfo );
		}

		public static bool SupportsDataType( Type type )
		{
			if ( type == null )
				return false;
			type = Nullable.GetUnderlyingType( type ) ?? type;
			return type == typeof( string ) || type == typeof( DateTime ) || IsNumeric( type );
		}

		private static bool IsNumeric( Type type )
		{
			switch ( Type.GetTypeCode( type ) )
			{
				case TypeCode.Byte: case TypeCode.SByte: case TypeCode.Int16: case TypeCode.UInt16:
				case TypeCode.Int32: case TypeCode.UInt32: case TypeCode.Int64: case TypeCode.UInt64:
				case TypeCode.Single: case TypeCode.Double: case TypeCode.Decimal:
					return true;
			}
			return false;
		}

		public static SectionBase FindSection( SectionsCollection sections, Type sectionType )
		{
			if ( sections == null )
				return null;
			for ( int i = 0; i < sections.Count; i++ )
			{
				if ( sectionType.IsInstanceOfType( sections[i] ) )
					return sections[i];
			}
			return null;
		}

		// The display character at the offset, counting through all sections.
		public static DisplayCharBase GetDisplayChar( SectionsCollection sections, int offset )
		{
			if ( sections == null || offset < 0 )
				return null;
			for ( int i = 0; i < sections.Count; i++ )
			{
				DisplayCharsCollection chars = sections[i].DisplayChars;
				if ( offset < chars.Count )
					return chars[offset];
				offset -= chars.Count;
			}
			return null;
		}

		public static int GetLastOffset( SectionsCollection sections )
		{
			int count = 0;
			if ( sections != null )
			{
				for ( int i = 0; i < sections.Count; i++ )
					count += sections[i].DisplayChars.Count;
			}
			return count;
		}

		internal static int GetOffset( SectionsCollection sections, DisplayCharBase dc )
		{
			int offset = 0;
			for ( int i = 0; i < sections.Count; i++ )
			{
				int index = sections[i].DisplayChars.IndexOf( dc );
				if ( index >= 0 )
					return offset + index;
				offset += sections[i].DisplayChars.Count;
			}
			return -1;
		}

		public static DisplayCharBase GetOwnerlessDisplayCharByIndex( SectionsCollection sections, int index )
		{
			return GetDisplayChar( sections, index );
		}

		public static int GetOwnerlessDisplayCharCount( SectionsCollection sections )
		{
			return GetLastOffset( sections );
		}

		public static void SetOwnerlessDisplayCharsOwner( SectionsCollection sections )
		{
			for ( int i = 0; sections != null && i < sections.Count; i++ )
			{
				for ( int j = 0; j < sections[i].DisplayChars.Count; j++ )
					sections[i].DisplayChars[j].SetSection( sections[i] );
			}
		}

		// Empties every editable position.
		public static void LiteralizeAll( SectionsCollection sections )
		{
			for ( int i = 0; sections != null && i < sections.Count; i++ )
			{
				EditSectionBase section = sections[i] as EditSectionBase;
				if ( section != null )
					section.ClearAll();
			}
		}

		public static string ApplyMask( SectionsCollection sections, MaskMode maskMode, char promptChar, char padChar )
		{
			if ( sections == null )
				return null;
			char comma = GetCultureSpecificChar( ',', sections.CultureInfo );
			StringBuilder sb = new StringBuilder();
			for ( int i = 0; i < sections.Count; i++ )
			{
				DisplayCharsCollection chars = sections[i].DisplayChars;
				for ( int j = 0; j < chars.Count; j++ )
				{
					char c = chars[j].GetValue( maskMode, promptChar, padChar );
					if ( c != (char)0 )
						sb.Append( c );
					GroupSeparatorChar separator = chars[j] as GroupSeparatorChar;
					if ( separator != null && separator.ShouldBeDisplayedHelper( maskMode ) )
						sb.Append( comma );
				}
			}
			return sb.ToString();
		}

		internal static string GetText( SectionsCollection sections, MaskMode maskMode, MaskInfo maskInfo )
		{
			return ApplyMask( sections, maskMode, maskInfo != null ? maskInfo.PromptChar : DefaultPromptChar, maskInfo != null ? maskInfo.PadChar : DefaultPadChar );
		}

		// Loads the text into the sections and returns how many of its characters were taken.
		public static int MatchInput( SectionsCollection sections, string str, char promptChar, char padChar )
		{
			LiteralizeAll( sections );
			if ( sections == null || str == null )
				return 0;
			char comma = GetCultureSpecificChar( ',', sections.CultureInfo );
			int pos = 0;
			for ( int i = 0; i < sections.Count && pos < str.Length; i++ )
			{
				SectionBase section = sections[i];
				NumberSection number = section as NumberSection;
				if ( number != null )
				{
					StringBuilder digits = new StringBuilder();
					while ( pos < str.Length && digits.Length < number.EditableCount
						&& ( char.IsDigit( str[pos] ) || ( str[pos] == comma && digits.Length > 0 ) || ( ( str[pos] == padChar || str[pos] == promptChar ) && digits.Length == 0 ) ) )
					{
						if ( char.IsDigit( str[pos] ) )
							digits.Append( str[pos] );
						pos++;
					}
					string text = digits.ToString();
					if ( !number.TrySetText( text ) )
						return 0;
					continue;
				}
				DisplayCharsCollection chars = section.DisplayChars;
				for ( int j = 0; j < chars.Count && pos < str.Length; j++ )
				{
					DisplayCharBase dc = chars[j];
					char c = str[pos];
					if ( !dc.IsEditable )
					{
						if ( c == dc.Char )
							pos++;
						continue;
					}
					if ( c == promptChar || c == padChar )
					{
						pos++;
						continue;
					}
					if ( !dc.ValidateValue( c ) )
						return pos;
					dc.Char = c;
					pos++;
				}
			}
			return pos;
		}

		// The mask letters as a date/time format string (mm after an h means minutes).
		private static string DateFormatFromSections( SectionsCollection sections )
		{
			string mask = sections.Mask;
			if ( mask == null )
				return null;
			StringBuilder format = new StringBuilder();
			bool afterHour = false;
			foreach ( char c in mask )
			{
				switch ( c )
				{
					case 'h': format.Append( 'H' ); afterHour = true; break;
					case 'm': format.Append( afterHour ? 'm' : 'M' ); break;
					case 'd': case 'y': case 's': format.Append( c ); break;
					case '/': case ':': format.Append( c ); break;
					default: format.Append( '\\' ).Append( c ); break;
				}
			}
			return format.ToString();
		}

		internal static void SetValue( SectionsCollection sections, Type dataType, object value, MaskInfo maskInfo )
		{
			if ( sections == null )
				return;
			if ( value == null || value is DBNull )
			{
				LiteralizeAll( sections );
				return;
			}
			CultureInfo culture = sections.CultureInfo;
			string text;
			if ( value is DateTime )
				text = ( (DateTime)value ).ToString( DateFormatFromSections( sections ), culture );
			else if ( value is IFormattable )
				text = ( (IFormattable)value ).ToString( null, culture );
			else
				text = value.ToString();
			char prompt = maskInfo != null ? maskInfo.PromptChar : DefaultPromptChar;
			char pad = maskInfo != null ? maskInfo.PadChar : DefaultPadChar;
			string old = ApplyMask( sections, MaskMode.IncludeBoth, prompt, pad );
			if ( MatchInput( sections, text, prompt, pad ) < text.Length )
			{
				// A value the mask cannot hold leaves the sections as they were.
				MatchInput( sections, old, prompt, pad );
				throw new FormatException( StringResources.GetString( "LE_FormatException_MaskValue" ) );
			}
		}

		// The value the sections hold, converted to the data type.
		internal static object GetValue( SectionsCollection sections, Type dataType, MaskInfo maskInfo )
		{
			if ( sections == null )
				return null;
			Type type = Nullable.GetUnderlyingType( dataType ) ?? dataType;
			if ( type == typeof( string ) )
				return GetText( sections, maskInfo != null ? maskInfo.DataMode : DefaultDataMode, maskInfo );
			CultureInfo culture = sections.CultureInfo;
			string text = ApplyMask( sections, MaskMode.IncludeLiterals, DefaultPromptChar, DefaultPadChar ).Replace( DefaultPadChar.ToString(), "" );
			if ( type == typeof( DateTime ) )
				return DateTime.ParseExact( text, DateFormatFromSections( sections ), culture );
			decimal number = decimal.Parse( text, NumberStyles.Number, culture );
			return Convert.ChangeType( number, type, culture );
		}

		#endregion

		#region Masks for data types

		public Hashtable ParsedMaskCache { get { return this.parsedMaskCache; } }

		public string GetMaskForType( Type type, CultureInfo cultureInfo )
		{
			type = type == null ? null : Nullable.GetUnderlyingType( type ) ?? type;
			if ( type == null || type == typeof( string ) )
				return null;
			if ( type == typeof( DateTime ) )
				return this.CalcDefaultDateMask( cultureInfo );
			switch ( Type.GetTypeCode( type ) )
			{
				case TypeCode.Single: case TypeCode.Double: case TypeCode.Decimal:
					return "nnnnnnnnn.nn";
				default:
					object max = type.GetField( "MaxValue" ).GetValue( null );
					return new string( 'n', max.ToString().Length );
			}
		}

		// A mask for the culture's short date pattern with two-digit day and month.
		public string CalcDefaultDateMask( CultureInfo cultureInfo )
		{
			if ( cultureInfo == null )
				cultureInfo = CultureInfo.CurrentCulture;
			StringBuilder mask = new StringBuilder();
			char last = (char)0;
			foreach ( char c in cultureInfo.DateTimeFormat.ShortDatePattern )
			{
				char l = char.ToLower( c );
				if ( l == 'd' || l == 'm' || l == 'y' )
				{
					if ( l != last )
						mask.Append( l == 'y' ? "yyyy" : new string( l, 2 ) );
					last = l;
				}
				else if ( !char.IsLetter( c ) && c != '\'' )
				{
					mask.Append( c );
					last = (char)0;
				}
			}
			return mask.ToString();
		}

		public string CalcDefaultTimeMask( CultureInfo cultureInfo )
		{
			// This stub ignores the culture and always gives hh:mm, unlike the suite, which builds
			// the time mask from the culture's time pattern.
			return "hh:mm";
		}

		#endregion

		#region Appearance and font

		public bool DisplayNullTextWhenNotFocused
		{
			get { return this.displayNullTextWhenNotFocused; }
			set { this.displayNullTextWhenNotFocused = value; }
		}

		public Font GetFontData( EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			Control control = owner != null ? owner.GetControl( ownerContext ) : null;
			return control != null ? control.Font : Control.DefaultFont;
		}

		public Font GetFont( EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			return this.GetFontData( owner, ownerContext );
		}

		public void GetAppearanceData( ref AppearanceData appData, ref AppearancePropFlags requestFlags, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			if ( owner != null )
				owner.ResolveAppearance( ownerContext, ref appData, ref requestFlags );
		}

		public void GetMaskSubstituteAppearanceData( ref AppearanceData appData, ref AppearancePropFlags requestFlags, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			if ( owner != null )
				owner.ResolveAppearance( ownerContext, ref appData, ref requestFlags, EmbeddableEditorArea.Text, false, MaskLiteralsArea );
		}

		public void ResolveCharAppearance( ref AppearanceData appData, ref AppearancePropFlags flags, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			this.GetAppearanceData( ref appData, ref flags, owner, ownerContext );
		}

		// Selected characters: the selection colours.
		public void ResolveLiteralCharAppearance( ref AppearanceData appData, ref AppearancePropFlags flags, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			if ( ( flags & AppearancePropFlags.BackColor ) != 0 )
			{
				appData.BackColor = this.SelectedTextBackColor;
				flags &= ~AppearancePropFlags.BackColor;
			}
			if ( ( flags & AppearancePropFlags.ForeColor ) != 0 )
			{
				appData.ForeColor = this.SelectedTextForeColor;
				flags &= ~AppearancePropFlags.ForeColor;
			}
			this.GetAppearanceData( ref appData, ref flags, owner, ownerContext );
		}

		public void ResolvePromptCharAppearance( ref AppearanceData appData, ref AppearancePropFlags flags, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			if ( owner != null )
				owner.ResolveAppearance( ownerContext, ref appData, ref flags, EmbeddableEditorArea.Text, false, PromptCharArea );
			this.GetAppearanceData( ref appData, ref flags, owner, ownerContext );
		}

		public void ResolveSpecialLiteralAppearance( ref AppearanceData appData, ref AppearancePropFlags flags, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			this.GetMaskSubstituteAppearanceData( ref appData, ref flags, owner, ownerContext );
			this.GetAppearanceData( ref appData, ref flags, owner, ownerContext );
		}

		// The value in the owner's format; null when the owner gives no format or the value is empty.
		public string FormatText( object value, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			if ( value == null || value is DBNull || owner == null )
				return null;
			string format;
			IFormatProvider provider;
			owner.GetFormatInfo( ownerContext, out format, out provider );
			IFormattable formattable = value as IFormattable;
			if ( formattable != null && ( format != null && format.Length > 0 || provider != null ) )
				return formattable.ToString( format != null && format.Length > 0 ? format : null, provider );
			return null;
		}

		#endregion

		#region Editing

		public EditorWithMaskEmbeddableUIElement MaskedEditElementBeingEdited
		{
			get { return this.ElementBeingEdited as EditorWithMaskEmbeddableUIElement; }
		}

		private MaskedEditElementInfo EditInfo
		{
			get
			{
				EditorWithMaskEmbeddableUIElement element = this.MaskedEditElementBeingEdited;
				return element != null ? element.EditInfo : null;
			}
		}

		public string GetText( MaskMode maskMode )
		{
			MaskedEditElementInfo info = this.EditInfo;
			return info != null && info.GetText( maskMode ) != null ? info.GetText( maskMode ) : string.Empty;
		}

		// Repaints the element being edited, which draws the caret where the edit state puts it.
		public void InitializeCaret( bool visible )
		{
			EditorWithMaskEmbeddableUIElement element = this.MaskedEditElementBeingEdited;
			if ( element != null && !element.Disposed )
				element.Invalidate();
		}

		public override bool CanEditType( Type type )
		{
			return SupportsDataType( type );
		}

		public override bool CanRenderType( Type type )
		{
			return SupportsDataType( type );
		}

		public override bool CanFocus { get { return true; } }

		public override string CurrentEditText { get { return this.GetText( MaskMode.IncludeLiterals ); } }

		public override bool Focus()
		{
			EmbeddableUIElementBase element = this.ElementBeingEdited;
			return element != null && element.Control != null && element.Control.Focus();
		}

		public override bool Focused
		{
			get
			{
				EmbeddableUIElementBase element = this.ElementBeingEdited;
				return element != null && element.Control != null && element.Control.Focused;
			}
		}

		public override Type GetEmbeddableElementType()
		{
			return typeof( EditorWithMaskEmbeddableUIElement );
		}

		public override EmbeddableUIElementBase GetEmbeddableElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip, EmbeddableUIElementBase previousElement )
		{
			EditorWithMaskEmbeddableUIElement element = previousElement as EditorWithMaskEmbeddableUIElement;
			if ( element != null && element.Parent == parentElement )
			{
				element.Initialize( owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );
				return element;
			}
			return new EditorWithMaskEmbeddableUIElement( parentElement, owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );
		}

		public override Size GetSize( EmbeddableEditorOwnerBase owner, object ownerContext, bool valueOnly, bool full, bool includeBorders )
		{
			MaskInfo info = new MaskInfo( this, owner, ownerContext );
			info.ReloadFromOwner();
			Control control = owner.GetControl( ownerContext );
			using ( Graphics g = DrawUtility.CreateReferenceGraphics( control ) )
			{
				Size size = Size.Ceiling( g.MeasureString( info.GetDisplayText() + " ", this.GetFont( owner, ownerContext ) ) );
				if ( includeBorders )
				{
					UIElementBorderStyle style;
					if ( owner.GetBorderStyle( ownerContext, out style ) )
					{
						UIElementBorderWidths widths = DrawUtility.CalculateBorderWidths( style );
						size.Width += widths.Left + widths.Right;
						size.Height += widths.Top + widths.Bottom;
					}
				}
				return size;
			}
		}

		public override bool IsInputKey( Keys keyData )
		{
			switch ( keyData & Keys.KeyCode )
			{
				case Keys.Left: case Keys.Right: case Keys.Home: case Keys.End: case Keys.Delete: case Keys.Back:
					return this.IsInEditMode;
			}
			return false;
		}

		public override bool IsValid
		{
			get
			{
				MaskedEditElementInfo info = this.EditInfo;
				string message;
				return info == null || info.GetValueAsString( out message );
			}
		}

		public override object Value
		{
			get
			{
				MaskedEditElementInfo info = this.EditInfo;
				if ( info == null )
					throw new InvalidOperationException( StringResources.GetString( "LE_InvalidOperationException_NotInEditMode" ) );
				return info.Value;
			}
			set
			{
				MaskedEditElementInfo info = this.EditInfo;
				this.pendingText = null;
				if ( info == null )
					throw new InvalidOperationException( StringResources.GetString( "LE_InvalidOperationException_NotInEditMode" ) );
				info.Value = value;
			}
		}

		protected override bool WantsOwnerKeyEvents { get { return true; } }

		protected override void OnAfterEnterEditMode()
		{
			MaskedEditElementInfo info = this.EditInfo;
			if ( info != null )
			{
				info.MaskInfo.ReloadFromOwner();
				info.CaretPosition = 0;
				if ( this.pendingText != null )
					this.SetText( this.pendingText );
			}
			base.OnAfterEnterEditMode();
		}

		// Moves the caret, extending the selection with Shift, and deletes with Delete/Back.
		protected override void OnOwnerKeyDown( object sender, KeyEventArgs e )
		{
			base.OnOwnerKeyDown( sender, e );
			MaskedEditElementInfo info = this.EditInfo;
			if ( e.Handled || info == null || !info.IsInitialized )
				return;
			string before = info.GetText( MaskMode.IncludeBoth );
			switch ( e.KeyCode )
			{
				case Keys.Left: info.MoveCaret( info.CaretPosition - 1, e.Shift ); break;
				case Keys.Right: info.MoveCaret( info.CaretPosition + 1, e.Shift ); break;
				case Keys.Home: info.MoveCaret( 0, e.Shift ); break;
				case Keys.End: info.MoveCaret( info.GetLastInElement(), e.Shift ); break;
				case Keys.Delete:
					if ( !info.IsAnyTextSelected )
						info.MoveCaret( info.CaretPosition + 1, true );
					info.DeleteOnOffsets();
					break;
				case Keys.Back:
					if ( !info.IsAnyTextSelected )
						info.MoveCaret( info.CaretPosition - 1, true );
					info.DeleteOnOffsets();
					break;
				default:
					return;
			}
			e.Handled = true;
			if ( before != info.GetText( MaskMode.IncludeBoth ) )
				this.RaiseValueChangedEvent();
		}

		protected override void OnOwnerKeyPress( object sender, KeyPressEventArgs e )
		{
			base.OnOwnerKeyPress( sender, e );
			MaskedEditElementInfo info = this.EditInfo;
			if ( e.Handled || info == null || char.IsControl( e.KeyChar ) || info.ReadOnly )
				return;
			e.Handled = true;
			string before = info.GetText( MaskMode.IncludeBoth );
			info.SelectedText = e.KeyChar.ToString();
			this.OnCharTyped( info, e.KeyChar );
			if ( before != info.GetText( MaskMode.IncludeBoth ) )
				this.RaiseValueChangedEvent();
		}

		#endregion
	}
}
