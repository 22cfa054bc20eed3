/*
 * Tracks the caret, pivot and selection of one masked field and derives its edit state, selected
 * text, value and caret rectangle from the sections held by its MaskInfo. The caret and pivot are
 * plain offsets into the display characters. Selection start and length are computed from them,
 * and their setters move both offsets and clamp them to the range 0 to GetLastInElement(). Every
 * caret change calls back into the MaskInfo's editor to reinitialize the caret and invalidates the
 * embeddable element so the new state is drawn. Reads such as CurrentState, CaretRect and
 * SelectedText map offsets to display characters through GetDisplayChar and GetCurrentDisplayChar.
 */
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinMaskedEdit
{
    #region MaskedEditElementInfo Class

    internal partial class MaskedEditElementInfo : SubObjectBase
    {
        #region Constructor

        /// <summary>
        /// Delegates all setup to Initialize, which receives the mask info and the embeddable
        /// element this object reports on.
        /// </summary>
        internal MaskedEditElementInfo(MaskInfo maskInfo, EditorWithMaskEmbeddableUIElement maskEditEmbeddableElement)
        {
            this.Initialize(maskInfo, maskEditEmbeddableElement);
        }

        #endregion Constructor

        #region MaskInfo

        internal MaskInfo MaskInfo
        {
            get
            {
                return this.maskInfo;
            }
        }

        #endregion MaskInfo
        #region DesignMode

        /// <summary>
        /// Design mode comes from the mask info, which in turn reads it from the owner.
        /// </summary>
        internal bool DesignMode
        {
            get
            {
                return this.MaskInfo.DesignMode;
            }
        }

        #endregion DesignMode
        #region MaskEditEmbeddableElement

        internal EditorWithMaskEmbeddableUIElement MaskEditEmbeddableElement
        {
            get
            {
                return this.maskEditEmbeddableElement;
            }
        }

        #endregion MaskEditEmbeddableElement
        #region MaskEditElement

        /// <summary>
        /// Searches the embeddable element's descendants for the MaskedEditUIElement on every call;
        /// null when no embeddable element is set or none is found.
        /// </summary>
        internal MaskedEditUIElement MaskEditElement
        {
            get
            {
                UIElement mainElement = this.MaskEditEmbeddableElement;
                if (mainElement != null)
                    return (MaskedEditUIElement)mainElement.GetDescendant(typeof(MaskedEditUIElement));

                return null;
            }
        }

        #endregion MaskEditElement

        #region OnDispose

        protected override void OnDispose()
        {
            base.OnDispose();
        }

        #endregion OnDispose
        #region Nullable

        /// <summary>
        /// Asks the owner, with its context, whether the field accepts a null value; the Value
        /// getter uses this to turn an empty entry into DBNull.
        /// </summary>
        internal bool Nullable
        {
            get
            {
                return this.MaskInfo.Owner.IsNullable(this.MaskInfo.OwnerContext);
            }
        }

        #endregion Nullable
        #region Value

        /// <summary>
        /// Reading converts the sections to the mask info's data type; writing hands the value to
        /// SetValue.
        /// </summary>
        internal object Value
        {
            get
            {
                try
                {
                    string errMessage = null;
                    // A failed string conversion is turned into an exception so that the catch
                    // below handles it the same way as a failed GetValue.
                    if (!this.GetValueAsString(out errMessage))
                        throw new Exception(errMessage);

                    return EditorWithMask.GetValue(this.Sections, this.MaskInfo.DataType, this.MaskInfo);
                }
                catch (Exception)
                {
                    // A failure is not reported when the owner allows null and the raw text is
                    // null, empty or exactly "."; the value is then DBNull.
                    if (this.Nullable)
                    {
                        string textInLiteralMode = this.GetText(MaskMode.Raw);
                        if (textInLiteralMode == null || textInLiteralMode.Length == 0 || ".".Equals(textInLiteralMode))
                            return DBNull.Value;
                    }
                    // Any other failure rethrows the original exception, keeping its stack trace.
                    throw;
                }
            }
            set
            {
                this.SetValue(value);
            }
        }

        #endregion Value

        #region PromptChar

        [LocalizedDescription("LD_EditInfo_P_PromptChar")]
        internal char PromptChar
        {
            get { return this.MaskInfo.PromptChar; }
        }
        #endregion PromptChar
        #region PadChar

        [LocalizedDescription("LD_EditInfo_P_PadChar")]
        internal char PadChar
        {
            get { return this.MaskInfo.PadChar; }
        }

        #endregion PadChar
        #region Sections

        /// <summary>
        /// Shared with the mask info, so the first read may parse the mask and build the sections.
        /// </summary>
        internal SectionsCollection Sections
        {
            get
            {
                return this.MaskInfo.Sections;
            }
        }

        #endregion Sections
        #region ReadOnly

        internal bool ReadOnly
        {
            get
            {
                // Read-only state is asked from the owner on every access, not cached here.
                bool isReadOnly = this.MaskInfo.Owner.IsReadOnly(this.MaskInfo.OwnerContext);
                return isReadOnly;
            }
        }

        #endregion ReadOnly
        #region State

        /// <summary>
        /// Combines flags describing where the caret stands; returns UnInitialized alone until
        /// IsInitialized holds.
        /// </summary>
        internal MaskedEditState CurrentState
        {
            get
            {
                if (!this.IsInitialized)
                    return MaskedEditState.UnInitialized;

                // Starts from no flags, and each test below adds one independently, so several
                // position flags can be set together: a caret on the only character of a
                // one-section mask gets Character, FirstCharacter, LastCharacter, FirstSection and
                // LastSection at once. Exactly one of Character and AfterLastCharacter is always
                // set.
                MaskedEditState state = 0;

                // character / aft last char
                if (this.GetCurrentDisplayChar() != null)
                    state |= MaskedEditState.Character;
                else
                    state |= MaskedEditState.AfterLastCharacter;

                // selection
                if (this.SelectionLength > 0)
                    state |= MaskedEditState.Selected;

                // section
                if (this.FirstSection != null && this.CurrentSection == this.FirstSection)
                    state |= MaskedEditState.FirstSection;
                if (this.LastSection != null && this.CurrentSection == this.LastSection)
                    state |= MaskedEditState.LastSection;

                // First edit section
                if (this.FirstEditSection != null && this.CurrentSection == this.FirstEditSection)
                    state |= MaskedEditState.FirstEditSection;
                else
                    if (this.FirstEditSection != null && this.FirstEditSection is NumberSection && this.FirstEditSection.LastDisplayChar.NextDisplayChar == this.GetCurrentDisplayChar())
                        state |= MaskedEditState.FirstEditSection;

                // Last edit section
                if (this.LastEditSection != null && this.CurrentSection == this.LastEditSection)
                    state |= MaskedEditState.LastEditSection;

                // First Character
                if (this.FirstSection != null && this.GetCurrentDisplayChar() == this.FirstSection.FirstDisplayChar)
                    state |= MaskedEditState.FirstCharacter;

                // Last Character
                if (this.LastSection != null && this.GetCurrentDisplayChar() == this.LastSection.LastDisplayChar)
                    state |= MaskedEditState.LastCharacter;

                // First Char in Section
                if (this.CurrentSection != null && this.CurrentSection.FirstDisplayChar == this.GetCurrentDisplayChar())
                    state |= MaskedEditState.FirstCharacterInSection;

                // Last Char in Section
                if (this.CurrentSection != null && this.CurrentSection.LastDisplayChar == this.GetCurrentDisplayChar())
                    state |= MaskedEditState.LastCharacterInSection;

                // check if the above heuristic has succeeded - meaning that 
                // we have the firstSection flag set.
                // if not then extend the search to even the first char of the section
                if ((state & MaskedEditState.FirstSection) == 0)
                {
                    // When FirstSection was not set, the character before the caret is checked: if
                    // its section has no previous section and IsLast reports true for it,
                    // FirstSection is still set.
                    DisplayCharBase dispChar = this.GetCurrentDisplayChar();
                    if (dispChar != null && dispChar.PrevDisplayChar != null)
                    {
                        SectionBase sec = dispChar.PrevDisplayChar.Section;
                        if (sec != null && sec.PrevSection == null && this.IsLast(sec))
                            state |= MaskedEditState.FirstSection;
                    }
                }

                return state;
            }
        }

        #endregion State
        #region IsCaretAfterLastChar

        /// <summary>
        /// Same test as IsAfterLastCharacter: true once the caret has reached GetLastInElement(),
        /// the one-past-the-end offset.
        /// </summary>
        internal bool IsCaretAfterLastChar
        {
            get
            {
                return (this.CaretPosition >= this.GetLastInElement());
            }
        }

        #endregion IsCaretAfterLastChar
        #region IsAnyTextSelected

        internal bool IsAnyTextSelected
        {
            get
            {
                // A selection exists whenever caret and pivot differ, whichever of the two is
                // larger.
                return (this.CaretPosition != this.PivotPosition);
            }
        }

        #endregion IsAnyTextSelected
        #region IsAfterLastCharacter

        internal bool IsAfterLastCharacter
        {
            get
            {
                return (this.CaretPosition >= this.GetLastInElement());
            }
        }

        #endregion IsAfterLastCharacter
        #region IsAtFirstChar

        internal bool IsAtFirstChar
        {
            get
            {
                return CaretPosition == 0;
            }
        }

        #endregion IsAtFirstChar
        #region FirstEditSection

        /// <summary>
        /// Returns the first section when it is editable, otherwise the next editable section after
        /// it; null when there are no sections.
        /// </summary>
        internal EditSectionBase FirstEditSection
        {
            get
            {
                SectionBase section = this.FirstSection;
                if (section == null)
                    return null;

                if (section is EditSectionBase)
                    return (EditSectionBase)section;

                return section.NextEditSection;
            }
        }

        #endregion FirstEditSection
        #region LastEditSection

        /// <summary>
        /// Mirror of FirstEditSection: the last section if editable, else the nearest editable
        /// section before it.
        /// </summary>
        internal EditSectionBase LastEditSection
        {
            get
            {
                SectionBase section = this.LastSection;
                if (section == null)
                    return null;

                if (section is EditSectionBase)
                    return (EditSectionBase)section;

                return section.PrevEditSection;
            }
        }

        #endregion LastEditSection
        #region FirstSection

        internal SectionBase FirstSection
        {
            get
            {
                if (this.Sections == null || this.Sections.Count <= 0)
                    return null;
                return this.Sections[0];

            }
        }

        #endregion FirstSection
        #region LastSection

        internal SectionBase LastSection
        {
            get
            {
                if (this.Sections == null || this.Sections.Count <= 0)
                    return null;
                return this.Sections[this.Sections.Count - 1];

            }
        }

        #endregion LastSection
        #region CurrentSection

        /// <summary>
        /// Section of the character under the caret; null when the caret is past the last
        /// character.
        /// </summary>
        internal SectionBase CurrentSection
        {
            get
            {
                DisplayCharBase dispChar = this.GetCurrentDisplayChar();
                if (dispChar == null)
                    return null;
                return dispChar.Section;

            }
        }

        #endregion CurrentSection
        #region InsertMode

        internal bool InsertMode
        {
            get
            {
                return this.insertMode;
            }
            set
            {
                if (value != this.InsertMode)
                {
                    this.insertMode = value;
                    // Switching to overwrite mode with the caret past the end pulls it back onto
                    // the last character, so there is a character under the caret to overwrite.
                    if (!this.insertMode && this.IsAfterLastCharacter)
                        this.CaretPosition = this.GetLastInElement() - 1;

                    // The caret is reinitialized because its shape depends on the mode: CaretRect
                    // narrows it to the insertion width in insert mode.
                    if (this.MaskInfo != null && this.MaskInfo.MaskEditor != null)
                        this.MaskInfo.MaskEditor.InitializeCaret(true);

                    // invalidate caret

                    this.InvalidateCaret();

                    this.NotifyPropChange(PropertyIds.InsertMode);
                }
            }
        }
        #endregion InsertMode
        #region IsInitialized

        /// <summary>
        /// True only with an embeddable element, at least one section and a positive
        /// GetLastInElement(); the position and selection setters do nothing until then.
        /// </summary>
        internal bool IsInitialized
        {
            get
            {
                return this.maskEditEmbeddableElement != null &&
                        this.Sections != null && this.Sections.Count > 0 &&
                        this.GetLastInElement() > 0;
            }
        }

        #endregion IsInitialized
        #region CaretPosition

        internal int CaretPosition
        {
            get
            {
                return this.caretPosition;
            }
            set
            {
                // Setting while uninitialized or to the current value is ignored entirely,
                // including the selection and redraw side effects.
                if (this.IsInitialized && value != this.caretPosition)
                {
                    int newCaretPos = value;
                    // ensure caret is within the masked display string - between 0 and one past the end
                    if (newCaretPos < 0)
                        newCaretPos = 0;

                    int lastInDisplString = this.GetLastInElement() - 1;

                    // Clamps to GetLastInElement(): when that returns 10, a value of 15 is stored
                    // as 10 and -3 as 0.
                    if (newCaretPos > lastInDisplString)
                        newCaretPos = lastInDisplString + 1;

                    this.caretPosition = newCaretPos;

                    // Lets the selection logic react to the new caret offset before the caret is
                    // reinitialized and redrawn.
                    this.MakeSelectionWhenCaretMoves(this.caretPosition);
                    this.MaskInfo.MaskEditor.InitializeCaret(true);
                    this.MaskEditEmbeddableElement.Invalidate();
                }
            }
        }

        #endregion CaretPosition
        #region PivotPosition

        internal int PivotPosition
        {
            get
            {
                return pivotPosition;
            }
            set
            {
                // Same clamping as CaretPosition, but only the element is invalidated; the caret
                // is not reinitialized and no selection logic runs.
                if (this.IsInitialized && value != this.pivotPosition && this.IsInitialized)
                {
                    int newPivotPos = value;
                    // ensure pivot is within the masked display string - between 0 and one past the end
                    if (newPivotPos < 0)
                        newPivotPos = 0;

                    int lastInDisplString = this.GetLastInElement() - 1;

                    if (newPivotPos > lastInDisplString)
                        newPivotPos = lastInDisplString + 1;

                    this.pivotPosition = newPivotPos;
                    this.MaskEditEmbeddableElement.Invalidate();
                }
            }
        }

        #endregion PivotPosition
        #region SelectionStart

        /// <summary>
        /// Returns the smaller of caret and pivot, so it does not matter which end of the selection
        /// the caret is on.
        /// </summary>
        internal int SelectionStart
        {
            get
            {
                DisplayCharBase spotChar = this.GetDisplayChar(this.CaretPosition);
                DisplayCharBase pivotChar = this.GetDisplayChar(this.PivotPosition);
                if (spotChar != null && pivotChar != null)
                {
                    int spotDispCharIndex = this.CaretPosition;
                    int pivotDispCharIndex = this.PivotPosition;
                    return Math.Min(spotDispCharIndex, pivotDispCharIndex);
                }
                return Math.Min(this.PivotPosition, this.CaretPosition);
            }
            set
            {
                if (this.IsInitialized && value != this.SelectionStart)
                {
                    int newValue = value;
                    int selectionOffsetMax = this.GetLastInElement();

                    if (newValue < 0)
                        newValue = 0;

                    if (newValue > selectionOffsetMax)
                        newValue = selectionOffsetMax;

                    // The current length is read before the pivot moves, because SelectionLength
                    // is derived from both offsets. Example: start 3 and length 2 with a new start
                    // of 5 gives pivot 5 and caret 7, leaving the caret at the right end.
                    int selectionLength = this.SelectionLength;
                    this.PivotPosition = newValue;
                    // CaretPosition clamps again, so a selection that would run past the end is
                    // shortened.
                    this.CaretPosition = this.PivotPosition + selectionLength;

                    this.NotifyPropChange(PropertyIds.SelectionStart);
                }
            }
        }

        #endregion SelectionStart
        #region SelectionLength

        /// <summary>
        /// Distance between caret and pivot, always zero or more.
        /// </summary>
        internal int SelectionLength
        {
            get
            {
                DisplayCharBase spotChar = this.GetDisplayChar(this.CaretPosition);
                DisplayCharBase pivotChar = this.GetDisplayChar(this.PivotPosition);
                if (spotChar != null && pivotChar != null)
                {
                    int spotDispCharIndex = this.CaretPosition;
                    int pivotDispCharIndex = this.PivotPosition;
                    return Math.Abs(pivotDispCharIndex - spotDispCharIndex);
                }
                return Math.Abs(this.PivotPosition - this.CaretPosition);
            }
            set
            {
                if (this.IsInitialized && value != this.SelectionLength)
                {
                    int newValue = value;

                    if (newValue < 0)
                        newValue = 0;

                    // The length is capped so the selection ends at GetLastInElement(): with 10
                    // positions and a start of 7, asking for 5 yields 3.
                    int selectionOffsetMax = this.GetLastInElement();
                    if (this.SelectionStart + newValue > selectionOffsetMax)
                        newValue = selectionOffsetMax - this.SelectionStart;

                    // The selection is rebuilt from its lower end with the caret placed after the
                    // pivot, whichever side the caret was on before.
                    int selStart = Math.Min(this.CaretPosition, this.PivotPosition);
                    this.PivotPosition = selStart;
                    this.CaretPosition = selStart + newValue;
                    if (this.MaskEditEmbeddableElement != null)
                        this.InvalidateCaret();
                    this.NotifyPropChange(PropertyIds.SelectionLength);
                }
            }
        }

        #endregion SelectionLength
        #region SelectedText

        internal string SelectedText
        {
            get
            {
                if (!this.IsInitialized)
                    return String.Empty;

                int selStart = this.SelectionStart;
                int selEnd = selStart + this.SelectionLength;
                if (selStart == selEnd)
                    return String.Empty;
                StringBuilder buf = new StringBuilder(1 + this.SelectionLength);
                // Walks each offset in the selection and takes the character as the clip mode
                // renders it; characters that give '\0' under that mode are left out.
                for (int i = selStart; i < selEnd; ++i)
                {
                    DisplayCharBase dispChar = this.GetDisplayChar(i);
                    char ch = '\0';
                    if (dispChar != null)
                        ch = dispChar.GetValue(this.MaskInfo.ClipMode);

                    if (ch != '\0')
                    {
                        buf.Append(ch);
                        // If this is a displayed group separator char, then we have to 
                        // append a comma char to the string as well.
                        //
                        if (dispChar is GroupSeparatorChar
                            && ((GroupSeparatorChar)dispChar).ShouldBeDisplayedHelper(this.MaskInfo.ClipMode))
                        {
                            buf.Append(dispChar.Section.CommaChar);
                        }
                    }
                }
                return buf.ToString();
            }
            set
            {
                if (value == null)
                    value = String.Empty;

                // Replaces the selection: selected characters are deleted first, then the new text
                // is typed in at the caret one character at a time.
                if (this.IsAnyTextSelected)
                    this.DeleteOnOffsets();

                for (int i = 0; i < value.Length; ++i)
                {
                    // The field is cleared before each insert; if _InsertChar leaves it set, a
                    // character was rejected and the rest of the text is dropped.
                    this.ignoredDisplayChar = null;
                    this._InsertChar(value[i]);

                    if (this.ignoredDisplayChar != null)
                        break;
                }
                this.InvalidateText();

                // After inserting, if IsLast reports true for the caret's section and that section
                // is editable, the whole section is selected.
                if (IsLast(CurrentSection))
                {
                    EditSectionBase section = this.CurrentSection as EditSectionBase;
                    if (section != null)
                        this.MakeSelection(section);
                }
                this.NotifyPropChange(PropertyIds.SelectedText);
            }
        }

        #endregion SelectedText
        #region CaretRect

        internal Rectangle CaretRect
        {
            get
            {
                MaskedEditUIElement maskEditUIElement = this.MaskEditElement;
                if (maskEditUIElement == null)
                    return Rectangle.Empty;

                if (!this.IsInitialized)
                {
                    // this is a temporary reduction of the element's rect by 1 px so 
                    // that we don't mask the focus rectange
                    Rectangle rect = maskEditUIElement.RectInsideBorders;
                    rect.Inflate(-1, -1);
                    rect.Width = 1;
                    return rect;
                }

                Rectangle returnValue = Rectangle.Empty;

                DisplayCharBase currentChar = this.GetCurrentDisplayChar();
                if (currentChar != null)
                {
                    Rectangle r = this.GetDisplayCharBounds(currentChar);

                    returnValue = r;
                    // Over a character, the caret covers that character's bounds in overwrite mode
                    // and is narrowed to the insertion-point width in insert mode or while text is
                    // selected.
                    if (this.InsertMode || this.IsAnyTextSelected)
                        returnValue.Width = EditorWithMask.InsertionPointWidth;
                }
                else
                {
                    // Past the end, the caret is drawn as a thin bar at the right edge of the UI
                    // element showing the last display character; it stays empty if that element
                    // cannot be found.
                    if (this.LastSection != null)
                        currentChar = this.LastSection.LastDisplayChar;

                    if (currentChar != null)
                    {
                        if (this.MaskEditEmbeddableElement != null)
                        {
                            DisplayCharUIElement dce =
                                (DisplayCharUIElement)this.MaskEditEmbeddableElement.GetDescendant(typeof(DisplayCharUIElement), currentChar);
                            if (dce != null)
                            {
                                returnValue.X = dce.Rect.Right;
                                returnValue.Y = dce.Rect.Top;
                                returnValue.Height = dce.Rect.Height;
                                returnValue.Width = EditorWithMask.InsertionPointWidth;
                            }
                        }

                    }
                }

                // Clipping to the children's clip rectangle keeps the caret inside the visible
                // area; a caret lying fully outside becomes an empty rectangle.
                if (maskEditUIElement != null)
                    returnValue = Rectangle.Intersect(returnValue,
                        maskEditUIElement.InternalClipRectChildren);

                return returnValue;
            }
        }
        #endregion CaretRect
        #region OnSubObjectPropChanged

        /// <summary>
        /// Any change raised by a sub-object redraws the caret.
        /// </summary>
        protected override void OnSubObjectPropChanged(PropChangeInfo info)
        {
            if (this.MaskEditEmbeddableElement != null)
                this.InvalidateCaret();
        }

        #endregion OnSubObjectPropChanged

        #region Private Data
        private MaskInfo maskInfo = null;
        private EditorWithMaskEmbeddableUIElement maskEditEmbeddableElement = null;
        #endregion Private Data

        #region Internal Data
        internal int uiElementIndex = 0;


        #endregion Internal Data
        #region Private Data


        /// <summary>
        /// Starts in overwrite mode.
        /// </summary>
        private bool insertMode = false;

        private Rectangle selectionRectangle = Rectangle.Empty;
        private Bitmap selectionImage = null;
        private Bitmap selectionImagePredecessor = null;
        private Bitmap selectionImageSuccessor = null;

        /// <summary>
        /// Caret and pivot are the two ends of the selection as display-character offsets; equal
        /// values mean no selection.
        /// </summary>
        private int caretPosition = 0;
        private int pivotPosition = 0;


        private char errorChar = '\0';
        /// <summary>
        /// Set by _InsertChar when a character is rejected; the SelectedText setter resets and
        /// tests it around each insert.
        /// </summary>
        private DisplayCharBase ignoredDisplayChar = null;

        #endregion Private Data
    }

    #endregion MaskedEditElementInfo Class
}
