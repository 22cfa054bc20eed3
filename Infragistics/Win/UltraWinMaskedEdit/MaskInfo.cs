/*
 * Holds the per-owner settings of a masked editor, such as mask, data type, display, data and clip
 * modes, format and culture, and builds the sections collection that represents the parsed mask.
 * Sections are created lazily. The first read of Sections resolves the mask, falling back to the
 * editor's default for the data type. It then clones a parse from the editor's ParsedMaskCache or
 * parses and caches a new one, and subscribes to its change events. The same sections feed text
 * retrieval in GetDisplayText and ReloadFromOwner and the character measurement cache. That cache
 * groups adjacent sections sharing a font, measures them with GDI+ in batches and serves
 * per-section bounds through GetCharBounds.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinMaskedEdit
{
    internal class MaskInfo : SubObjectBase
    {
        #region Constructor

        /// <summary>
        /// Both editor and owner are required, the modes read from the owner must be defined
        /// MaskMode values, and the data type must be non-null and supported by the editor;
        /// otherwise construction throws.
        /// </summary>
        internal MaskInfo(EditorWithMask maskEditor, EmbeddableEditorOwnerBase owner, object ownerContext)
        {
            if (maskEditor == null)
                throw new ArgumentNullException(StringResources.GetString("LE_ArgumentNullException_65"), StringResources.GetString("LE_ArgumentNullException_66"));
            if (owner == null)
                throw new ArgumentNullException(StringResources.GetString("LE_ArgumentNullException_67"), StringResources.GetString("LE_ArgumentNullException_68"));

            this.maskEditor = maskEditor;
            this.owner = owner;
            this.ownerContext = ownerContext;



            // The data type is read first but only checked after the mask and modes are loaded, so
            // an owner with no data type fails with a plain Exception once the enum checks have
            // passed.
            this.dataType = this.Owner.GetDataType(this.OwnerContext);

            this.Owner.GetMaskInfo(ownerContext, out this.inputMask, out this.dataMode, out this.displayMode, out this.clipMode);

            if (!Enum.IsDefined(typeof(MaskMode), this.dataMode))
                throw new InvalidEnumArgumentException(StringResources.GetString("LE_ArgumentException_58"), (int)this.dataMode, typeof(MaskMode));

            if (!Enum.IsDefined(typeof(MaskMode), this.clipMode))
                throw new InvalidEnumArgumentException(StringResources.GetString("LE_ArgumentException_59"), (int)this.clipMode, typeof(MaskMode));

            if (!Enum.IsDefined(typeof(MaskMode), this.displayMode))
                throw new InvalidEnumArgumentException(StringResources.GetString("LE_ArgumentException_60"), (int)this.displayMode, typeof(MaskMode));


            if (this.dataType == null)
                throw new Exception(StringResources.GetString("LE_Exception_56"));

            if (!EditorWithMask.SupportsDataType(this.dataType))
                throw new Exception(StringResources.GetString("LE_Exception_57"));


            // Format and format provider are read last, after all validation has passed.
            this.Owner.GetFormatInfo(ownerContext, out this.format, out this.formatProvider);

        }
        #endregion Constructor
        #region SetOwnerState

        /// <summary>
        /// Replaces owner, context, data type, modes and format in place; the input mask, format
        /// provider and any sections already built are left as they are.
        /// </summary>
        internal void SetOwnerState(EmbeddableEditorOwnerBase value, object valueContext, MaskMode mode, MaskMode clipMode, MaskMode dataMode, Type dataType, string format)
        {
            this.owner = value;
            this.ownerContext = valueContext;
            this.dataType = dataType;
            this.displayMode = mode;
            this.clipMode = clipMode;
            this.dataMode = dataMode;
            this.format = format;
        }

        #endregion SetOwnerState
        #region ShouldShowNullText

        internal bool ShouldShowNullText()
        {
            Control control = this.Owner.GetControl(this.OwnerContext);
            // While this object is being edited, null text is shown only if the editor allows it
            // when unfocused and the owner's control exists and does not have focus.
            if (this.IsBeingEdited)
            {
                if (!this.MaskEditor.DisplayNullTextWhenNotFocused || control == null || control.Focused)
                    return false;
            }

            string nullText = null;
            bool hasNullText = this.Owner.GetNullText(this.ownerContext, out nullText);
            if (hasNullText)
            {
                // During editing the test is on the editor's raw text, so prompts and literals do
                // not count; outside editing the owner's value must be null or DBNull.
                if (this.IsBeingEdited)
                {
                    string rawText = this.MaskEditor.GetText(MaskMode.Raw);
                    if (rawText != null && rawText.Length <= 0)
                        return true;
                }
                else
                {
                    object value = this.Owner.GetValue(this.OwnerContext);
                    if (value == null || value is DBNull)
                        return true;
                }
            }

            return false;
        }

        #endregion ShouldShowNullText
        #region ReloadFromOwner

        /// <summary>
        /// Pushes the owner's current value into the sections and reports whether the text with
        /// prompts and literals changed; false when there are no sections.
        /// </summary>
        internal bool ReloadFromOwner()
        {
            if (this.Sections == null)
                return false;

            string oldText = EditorWithMask.GetText(this.Sections, MaskMode.IncludeBoth, this);

            object value = this.Owner.GetValue(this.OwnerContext);
            if (value != null)
            {
                try
                {
                    // An exception from SetValue is discarded, so the sections keep whatever
                    // SetValue left in them and the comparison below reflects that.
                    EditorWithMask.SetValue(this.Sections, this.DataType, value, this);
                }
                catch (System.Exception) { }
            }
            else
                this.ClearSections();

            string newText = EditorWithMask.GetText(this.Sections, MaskMode.IncludeBoth, this);

            if ((oldText == null && newText == null) || string.Compare(newText, oldText) == 0)
                return false;

            return true;
        }

        #endregion ReloadFromOwner

        #region MaskEditor

        internal EditorWithMask MaskEditor
        {
            get
            {
                return this.maskEditor;
            }
        }
        #endregion MaskEditor

        #region Owner

        internal EmbeddableEditorOwnerBase Owner
        {
            get
            {
                return this.owner;
            }
        }
        #endregion Owner
        #region OwnerContext

        internal object OwnerContext
        {
            get
            {
                return this.ownerContext;
            }
        }
        #endregion OwnerContext

        #region Resolve Appearances
        /// <summary>
        /// Each resolver forwards to a different editor method with this owner and context: editor
        /// to char, selection to literal char, text to prompt char and border to special literal
        /// appearance.
        /// </summary>
        internal void ResolveEditorAppearance(ref AppearanceData appearanceData, ref AppearancePropFlags flags)
        {
            this.MaskEditor.ResolveCharAppearance(ref appearanceData, ref flags, this.Owner, this.OwnerContext);
        }

        internal void ResolveSelectionAppearance(ref AppearanceData appearanceData, ref AppearancePropFlags flags)
        {
            this.MaskEditor.ResolveLiteralCharAppearance(ref appearanceData, ref flags, this.Owner, this.OwnerContext);
        }

        internal void ResolveTextAppearance(ref AppearanceData appearanceData, ref AppearancePropFlags flags)
        {
            this.MaskEditor.ResolvePromptCharAppearance(ref appearanceData, ref flags, this.Owner, this.OwnerContext);

        }

        internal void ResolveBorderAppearance(ref AppearanceData appearanceData, ref AppearancePropFlags flags)
        {
            this.MaskEditor.ResolveSpecialLiteralAppearance(ref appearanceData, ref flags, this.Owner, this.OwnerContext);
        }
        #endregion Resolve Appearances






        #region Properties Passed in

        internal string InputMask
        {
            get
            {
                return this.inputMask;
            }
        }
        internal Type DataType
        {
            get
            {
                return this.dataType;
            }
        }
        internal IFormatProvider FormatProvider
        {
            get
            {
                return this.formatProvider;
            }
        }
        internal string Format
        {
            get
            {
                return this.format;
            }
        }
        /// <summary>
        /// Uses the format provider only when it is itself a CultureInfo; any other provider, or
        /// none, falls back to the current culture.
        /// </summary>
        internal CultureInfo CultureInfo
        {
            get
            {
                CultureInfo ci = this.formatProvider as CultureInfo;
                if (ci == null)
                    ci = CultureInfo.CurrentCulture;

                return ci;
            }
        }

        internal MaskMode DataMode
        {
            get
            {
                return this.dataMode;
            }
        }

        internal MaskMode ClipMode
        {
            get
            {
                return this.clipMode;
            }
        }
        internal MaskMode DisplayMode
        {
            get
            {
                // If in design mode always display the prompt chars so that the user is clear as to 
                // where to enter the text.
                //
                if (this.DesignMode)
                    return MaskMode.IncludeBoth;

                return this.displayMode;
            }
        }

        internal bool IsBeingEditedAndFocused
        {
            get
            {
                return this.IsBeingEdited && this.Owner.GetControl(this.OwnerContext).Focused;
            }
        }
        /// <summary>
        /// True only when the element the editor is currently editing holds this very MaskInfo,
        /// compared by reference.
        /// </summary>
        internal bool IsBeingEdited
        {
            get
            {
                EditorWithMaskEmbeddableUIElement currentElement =
                    this.MaskEditor.MaskedEditElementBeingEdited;

                return currentElement != null &&
                    this == currentElement.EditInfo.MaskInfo;
            }
        }
        #region commaChar

        /// <summary>
        /// Looks up the culture's counterpart of ',' through EditorWithMask.GetChar; '\0' means no
        /// mapping, and the plain comma is used. The decimal, plus and minus properties below
        /// follow the same pattern.
        /// </summary>
        internal char CommaChar
        {
            get
            {
                char ch = this.GetCultureSymbol(',');
                if (ch == '\0')
                    ch = ',';

                return ch;
            }
        }
        #endregion commaChar
        #region decimalSeperatorChar

        internal char DecimalSeperatorChar
        {
            get
            {
                char ch = this.GetCultureSymbol('.');
                if (ch == '\0')
                    ch = '.';

                return ch;
            }
        }
        #endregion decimalSeperatorChar
        #region plusSignChar

        internal char PlusSignChar
        {
            get
            {
                char ch = this.GetCultureSymbol('+');
                if (ch == '\0')
                    ch = '+';

                return ch;
            }
        }
        #endregion plusSignChar
        #region minusSignChar

        internal char MinusSignChar
        {
            get
            {
                char ch = this.GetCultureSymbol('-');
                if (ch == '\0')
                    ch = '-';

                return ch;
            }
        }

        #endregion minusSignChar

        #region GetCultureSymbol
        internal char GetCultureSymbol(char ch)
        {
            return EditorWithMask.GetChar(ch, this.CultureInfo);
        }
        #endregion GetCultureSymbol

        #endregion Properties Passed in

        #region ClearSections

        /// <summary>
        /// Delegates to EditorWithMask.LiteralizeAll; ReloadFromOwner relies on this when the
        /// owner's value is null.
        /// </summary>
        internal void ClearSections()
        {
            EditorWithMask.LiteralizeAll(this.Sections);
        }

        #endregion ClearSections
        #region ResolvedInputMask

        /// <summary>
        /// An unset or empty input mask is replaced by the editor's default mask for the data type
        /// and culture.
        /// </summary>
        internal string ResolvedInputMask
        {
            get
            {
                string mask = this.inputMask;
                if (mask == null || mask.Length == 0)
                    mask = this.MaskEditor.GetMaskForType(this.DataType, this.CultureInfo);

                return mask;
            }
        }

        #endregion ResolvedInputMask
        #region RecalculateMaskIfNecessary

        /// <summary>
        /// Returns true when sections exist for the resolved mask and false when there is no mask
        /// to build them from.
        /// </summary>
        private bool RecalculateMaskIfNecessary()
        {
            string newMask = this.ResolvedInputMask;

            // Short-circuits when the resolved mask equals the one last parsed and sections
            // already exist, skipping the cache lookup and the range clamping below.
            if (newMask != null && newMask.Length > 0 &&
                this.prevMask != null &&
                this.sections != null &&
                newMask.Equals(this.prevMask))
            {
                return true;
            }

            // With no mask the listener is removed, but the sections field is not cleared.
            if (newMask == null || string.Empty.Equals(newMask))
            {
                if (this.sections != null)
                    this.DetachSectionsListener();

                return false;
            }

            this.RecalculateMask(newMask);
            this.prevMask = newMask;

            if (this.sections != null)
            {
                Type type = this.DataType;
                // For integral data types the number section's MaxValue is lowered to the type's
                // largest value, so for int a section whose MaxValue exceeds 2147483647 is clamped
                // to it; smaller maxima are left alone.
                if (typeof(byte) == type || typeof(sbyte) == type ||
                    typeof(short) == type || typeof(ushort) == type ||
                    typeof(int) == type || typeof(uint) == type ||
                    typeof(long) == type || typeof(ulong) == type)
                {
                    // limit the number section to the range of the integral data type
                    NumberSection numberSection = (NumberSection)EditorWithMask.FindSection(this.sections, typeof(NumberSection));
                    // Only a section whose type is exactly NumberSection and which has more than
                    // two display characters is clamped; subclasses of NumberSection are left
                    // unchanged.
                    if (numberSection != null && numberSection.GetType() == typeof(NumberSection) && numberSection.DisplayChars.Count > 2)
                    {
                        decimal maxValue = 0m;
                        if (typeof(byte) == type)
                            maxValue = byte.MaxValue;
                        else if (typeof(sbyte) == type)
                            maxValue = sbyte.MaxValue;
                        else if (typeof(short) == type)
                            maxValue = short.MaxValue;
                        else if (typeof(ushort) == type)
                            maxValue = ushort.MaxValue;
                        else if (typeof(int) == type)
                            maxValue = int.MaxValue;
                        else if (typeof(uint) == type)
                            maxValue = uint.MaxValue;
                        else if (typeof(long) == type)
                            maxValue = long.MaxValue;
                        else if (typeof(ulong) == type)
                            maxValue = ulong.MaxValue;

                        if (maxValue != 0m && numberSection.MaxValue > maxValue)
                            numberSection.MaxValue = maxValue;
                    }
                }
            }

            return true;
        }
        #endregion RecalculateMaskIfNecessary
        #region RecalculateMask

        /// <summary>
        /// Unhooks the previous sections first so the old collection no longer notifies this
        /// object, then loads the new ones.
        /// </summary>
        private void RecalculateMask(string newMask)
        {
            this.DetachSectionsListener();

            if (newMask == null || string.Empty.Equals(newMask))
                return;

            // A cache hit is cloned with this object as owner, so each MaskInfo edits its own copy
            // rather than the cached instance.
            if (this.MaskEditor.ParsedMaskCache.Contains(newMask))
                this.sections = ((SectionsCollection)this.MaskEditor.ParsedMaskCache[newMask]).CloneSection(this);
            else
            {
                MaskParser.ParseMask(newMask, out this.sections, this.CultureInfo);

                // If parsing yields nothing, sections stay null and no listener is attached.
                if (this.sections == null)
                    return;

                this.sections.Initialize(this.MaskEditor, this);

                // On a miss the freshly initialized collection itself is cached, and this object
                // works on its own clone of it.
                this.MaskEditor.ParsedMaskCache[newMask] = this.sections;
                this.sections = this.sections.CloneSection(this);
                // Past 200 entries, every key after the first 200 in enumeration order is removed;
                // any exception during that pass is swallowed.
                if (this.MaskEditor.ParsedMaskCache.Count > 200)
                {
                    try
                    {
                        int ctrTo = 200;
                        int counter = 0;

                        foreach (object key in this.MaskEditor.ParsedMaskCache.Keys)
                        {
                            if (counter < ctrTo)
                            {
                                ++counter;
                            }
                            else
                                this.MaskEditor.ParsedMaskCache.Remove(key);
                        }
                    }
                    catch (System.Exception)
                    {
                    }
                }
            }

            // Reached on both paths, so the new sections always report their sub-object changes to
            // this object.
            this.sections.SubObjectPropChanged += this.SubObjectPropChangeHandler;
        }
        #endregion RecalculateMask
        #region PromptChar

        /// <summary>
        /// The owner's prompt char is used unless it comes back as '\0', in which case the editor
        /// default applies; PadChar below works the same way.
        /// </summary>
        internal char PromptChar
        {
            get
            {
                char promptChar = '\0';
                this.Owner.GetPromptChar(this.OwnerContext, out promptChar);
                if (promptChar == '\0')
                    promptChar = EditorWithMask.DefaultPromptChar;

                return promptChar;
            }
        }
        #endregion PromptChar
        #region PadChar

        internal char PadChar
        {
            get
            {
                char padChar = '\0';
                this.Owner.GetPadChar(this.OwnerContext, out padChar);
                if (padChar == '\0')
                    padChar = EditorWithMask.DefaultPadChar;

                return padChar;
            }
        }
        #endregion PadChar

        #region Paddings

        /// <summary>
        /// When the owner reports no padding, the default padding width is used for both width and
        /// height.
        /// </summary>
        internal Size Padding
        {
            get
            {
                Size padding;
                if (!this.Owner.GetPadding(this.OwnerContext, out padding))
                    padding = new Size(EditorWithMask.DefaultPaddingWidth, EditorWithMask.DefaultPaddingWidth);
                return padding;
            }
        }
        #endregion Paddings
        #region Sections

        /// <summary>
        /// Builds sections only while the field is null; once built, they are reused on later reads
        /// even if the resolved mask has since changed.
        /// </summary>
        internal SectionsCollection Sections
        {
            get
            {
                if (this.sections == null)
                    this.RecalculateMaskIfNecessary();

                return this.sections;
            }
        }
        #endregion Sections
        #region DetachSectionsListener

        /// <summary>
        /// Only unsubscribes; the sections field keeps its value.
        /// </summary>
        internal void DetachSectionsListener()
        {
            if (this.sections != null)
                this.sections.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
        }

        #endregion DetachSectionsListener
        #region DesignMode

        internal bool DesignMode
        {
            get
            {
                return this.Owner.DesignMode;
            }
        }
        #endregion DesignMode

        #region GetDisplayCharAt
        internal DisplayCharBase GetDisplayCharAt(int offset)
        {
            return EditorWithMask.GetDisplayChar(this.Sections, offset);
        }
        #endregion GetDisplayCharAt
        #region GetDisplayCharCount

        /// <summary>
        /// The count comes from EditorWithMask.GetLastOffset over the sections, and IsInitialized
        /// below is true once it is positive.
        /// </summary>
        internal int GetDisplayCharCount()
        {
            return EditorWithMask.GetLastOffset(this.Sections);
        }

        #endregion GetDisplayCharCount
        #region IsInitialized

        internal bool IsInitialized
        {
            get
            {
                return this.GetDisplayCharCount() > 0;
            }
        }

        #endregion IsInitialized

        #region MarkMeasureDirty
        /// <summary>
        /// Forces the next GetCharBounds call to rebuild the whole measurement cache.
        /// </summary>
        internal void MarkMeasureDirty()
        {
            this.autoSizeMeasureInvalid = true;
        }
        #endregion // MarkMeasureDirty

        #region GetCharBounds

        /// <summary>
        /// Returns one rectangle per measured character of the section, taken from the shared
        /// cache, or null when the section index is out of range.
        /// </summary>
        internal Rectangle[] GetCharBounds(SectionBase section)
        {
            if (section.Index < 0 || section.Index > this.Sections.Count)
                return null;

            if (this.measurementsCache == null || this.autoSizeMeasureInvalid)
                this.InitializeMeasurementsCache();

            // The flag is cleared only here, so the cache is rebuilt at most once per
            // MarkMeasureDirty.
            this.autoSizeMeasureInvalid = false;

            int xOffset = 0;

            Rectangle[] rectangles = new Rectangle[section.MeasureCharCache.NumChars];
            int j = 0;

            for (int i = section.MeasureCharCache.StartIndex; i < section.MeasureCharCache.StartIndex + section.MeasureCharCache.NumChars; i++)
            {
                Rectangle currentRect = (Rectangle)this.measurementsCache[i];

                // Rectangles are shifted so the section's first character starts at x 0: cached
                // lefts of 40, 47 and 53 become 0, 7 and 13.
                if (i == section.MeasureCharCache.StartIndex)
                    xOffset = currentRect.Left;

                currentRect.X -= xOffset;

                rectangles[j++] = currentRect;
            }

            return rectangles;

        }
        #endregion GetCharBounds

        #region Private Members

        #region GetSectionStringAndRanges

        /// <summary>
        /// Appends the section's measurable characters to sb and adds one CharacterRange per
        /// character, positioned within sb; characters returning '\0' get no range.
        /// </summary>
        private void GetSectionStringAndRanges(SectionBase section, ArrayList countersRangesList, StringBuilder sb)
        {


            for (int i = 0; i < section.DisplayChars.Count; i++)
            {
                DisplayCharBase dChar = section.DisplayChars[i];

                char ch = dChar.__GetValueToMeasureForAutoSizeChar();

                if (ch != '\0')
                {
                    // If we encounter a space, and the char is empty then substitute in a
                    // '_' for purpose of measuring since we don't want to pass any empty
                    // strings to the measure method.
                    // 
                    if (' ' == ch && dChar.IsEmpty)
                        ch = '_';

                    int start = sb.Length;
                    sb.Append(ch);
                    // A character that draws a comma gets the comma appended after it and one
                    // range covering both, so a digit with a comma added at sb length 4 yields
                    // range (4, 2).
                    if (dChar.DrawComma)
                        sb.Append(this.CommaChar);
                    countersRangesList.Add(new CharacterRange(start, sb.Length - start));
                }
            }

        }
        #endregion GetSectionStringAndRanges

        #region GetDeviceRangesList

        /// <summary>
        /// Measures the ranges against the accumulated string with GDI+, appends one Rectangle per
        /// range to the cache list and advances topLeftXOffset for the next run.
        /// </summary>
        private void GetDeviceRangesList(ArrayList areaCountersDevRangesList, Graphics g, Font f, StringBuilder sb, ArrayList charRangesList, ref int topLeftXOffset)
        {
            StringFormat format = StringFormat.GenericDefault;
            // NoClip and MeasureTrailingSpaces make trailing spaces and edge characters report
            // their full width instead of being clipped or ignored.
            format.FormatFlags &= ~StringFormatFlags.FitBlackBox;
            format.FormatFlags |= StringFormatFlags.NoClip;
            format.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces;

            string str = sb.ToString();
            int currentindex = 0;



            while (true)
            {
                // SetMeasurableCharacterRanges accepts at most 32 ranges, so they are measured 32
                // at a time: 70 ranges take batches of 32, 32 and 6.
                int count = Math.Min(32, charRangesList.Count - currentindex);

                if (count <= 0)
                    break;

                // Get the next batch of ranges (measurable string areas)
                ArrayList charRanges = charRangesList.GetRange(currentindex, count);

                // Recast to an array of ranges
                CharacterRange[] charArray = (CharacterRange[])charRanges.ToArray(typeof(CharacterRange));

                format.SetMeasurableCharacterRanges(charArray);


                // The layout rectangle starts at the running x offset so each font run continues
                // where the previous one ended.
                Region[] regions = g.MeasureCharacterRanges(str, f, new Rectangle(topLeftXOffset, 0, 10000, 100), format);

                Rectangle lastRect = Rectangle.Empty;

                for (int i = 0; i < regions.Length; i++)
                {
                    Region region = regions[i];

                    Rectangle tempRect = Rectangle.Ceiling(region.GetBounds(g));

                    // Within a batch, each rectangle after the first is moved to start at the
                    // previous one's right edge, so the cells are contiguous with no gaps or
                    // overlaps.
                    if (i > 0)
                        tempRect.X = lastRect.Right;

                    lastRect = tempRect;

                    areaCountersDevRangesList.Add(tempRect);

                    region.Dispose();
                }

                for (int i = 0; i < regions.Length; i++)
                    regions[i].Dispose();

                currentindex += count;
            }

            // The offset for the next run becomes the right edge of the last rectangle in the
            // cache.
            if (areaCountersDevRangesList.Count - 1 >= 0)
                topLeftXOffset = ((Rectangle)measurementsCache[measurementsCache.Count - 1]).Right;
        }

        #endregion GetDeviceRangesList
        #region SectionsShareFont

        /// <summary>
        /// Gets a value indicating whether these two sections share the same font
        /// </summary>
        /// <returns><c>true</c> if the sections use the same font, otherwise returns <c>false</c></returns>
        private bool SectionsShareFont(SectionBase currentSection, SectionBase nextSection, Font currentFont)
        {
            // Resolves only the font data of each section, each into its own AppearanceData, then
            // compares them with the control font as the base.
            AppearanceData currentFontDataCopy = new AppearanceData();
            AppearanceData nextFontDataCopy = new AppearanceData();

            AppearancePropFlags resolveFlags = AppearancePropFlags.FontData;

            currentSection.ApplyAppearance(ref currentFontDataCopy, ref resolveFlags, this.Owner, this.OwnerContext, false);

            resolveFlags = AppearancePropFlags.FontData;
            nextSection.ApplyAppearance(ref nextFontDataCopy, ref resolveFlags, this.Owner, this.OwnerContext, false);

            return currentFontDataCopy.IsSameFont(currentFont, ref nextFontDataCopy);

        }
        #endregion SectionsShareFont
        #region InitializeMeasurementsCache

        /// <summary>
        /// Rebuilds the cache from scratch: consecutive sections with the same font are collected
        /// into one string and measured together, and each section records where its rectangles
        /// start in the cache and how many it has.
        /// </summary>
        private void InitializeMeasurementsCache()
        {
            if (this.measurementsCache == null)
                this.measurementsCache = new System.Collections.ArrayList();

            this.measurementsCache.Clear();

            if (this.Sections == null)
                return;


            ArrayList countersRangesList = new ArrayList();
            SectionsCollection sectionsCounters = this.Sections;

            Control c = this.Owner.GetControl(this.OwnerContext);

            // Measures on the control's own graphics when its handle exists, otherwise on a
            // reference graphics object; either one is disposed at the end.
            Graphics g = c.Created ? c.CreateGraphics() : DrawUtility.CreateReferenceGraphics(c);

            StringBuilder sb = new StringBuilder();

            int countersOffset = 0;
            int topLeftOffset = 0;

            Font controlFont = this.MaskEditor.GetFontData(this.Owner, this.OwnerContext);

            for (int i = 0; i < sectionsCounters.Count; i++)
            {
                SectionBase currentSection = sectionsCounters[i];
                SectionBase nextSection = i + 1 < sectionsCounters.Count ? sectionsCounters[i + 1] : null;

                // Example: sections with 3 and 2 measurable characters sharing a font get start 0
                // count 3 and start 3 count 2, and a following section with another font starts at
                // 5.
                currentSection.MeasureCharCache.StartIndex = countersOffset;

                int countersCount = countersRangesList.Count;

                GetSectionStringAndRanges(currentSection, countersRangesList, sb);

                currentSection.MeasureCharCache.NumChars = countersRangesList.Count - countersCount;

                countersOffset = currentSection.MeasureCharCache.StartIndex + currentSection.MeasureCharCache.NumChars;

                // A run is measured when the font changes or at the last section, using the
                // current section's resolved font, or the control font when no font is created.
                if (nextSection == null || !SectionsShareFont(currentSection, nextSection, controlFont))
                {
                    AppearancePropFlags resolveFlags = AppearancePropFlags.FontData;
                    AppearanceData fontDataCopy = new AppearanceData();
                    currentSection.ApplyAppearance(ref fontDataCopy, ref resolveFlags, this.Owner, this.OwnerContext, false);

                    Font referenceFont = controlFont;

                    Font useFont = fontDataCopy.CreateFont(controlFont);
                    if (useFont != null)
                        referenceFont = useFont;

                    // A run with no measurable characters adds no rectangles.
                    if (sb.Length != 0)
                        GetDeviceRangesList(this.measurementsCache, g, referenceFont, sb, countersRangesList, ref topLeftOffset);

                    // The builder and range list are reset so the next run's ranges start at
                    // position 0 of a new string.
                    sb.Remove(0, sb.Length);
                    countersRangesList.Clear();

                    if (useFont != null)
                        useFont.Dispose();

                    useFont = null;
                }

            }

            g.Dispose();
        }

        #endregion InitializeMeasurementsCache
        #region GetDisplayText

        /// <summary>
        /// Picks the text to show: the owner's null text when it applies, else the editor's
        /// formatted value when a format or format provider is set, else the mask text.
        /// </summary>
        internal string GetDisplayText()
        {
            if (this.ShouldShowNullText())
            {
                string s = "";
                this.Owner.GetNullText(this.ownerContext, out s);
                return s;
            }

            string retVal = null;

            // Format the value using the editor when a format or format provider is set.
            //
            if (this.MaskEditor != null)
            {
                if (this.FormatProvider != null ||
                    (this.Format != null && this.Format.Length > 0))
                {
                    object currValue = this.Owner.GetValue(this.OwnerContext);

                    retVal = this.MaskEditor.FormatText(currValue, this.Owner, this.OwnerContext);

                    // A null from FormatText falls through to the mask text.
                    if (retVal != null)
                        return retVal;
                }
            }

            // While edited and focused, prompts and literals are always shown; otherwise the
            // configured display mode decides.
            MaskMode mode = this.IsBeingEditedAndFocused ? MaskMode.IncludeBoth : this.DisplayMode;

            retVal = EditorWithMask.GetText(this.Sections, mode, this);

            if (retVal == null)
                return "";

            return retVal;
        }
        #endregion GetDisplayText

        #endregion Private Members

        #region Private Data
        private EmbeddableEditorOwnerBase owner = null;
        private object ownerContext = null;
        private EditorWithMask maskEditor = null;
        private string inputMask = null;
        private Type dataType = null;
        private MaskMode displayMode = EditorWithMask.DefaultDisplayMode;
        private MaskMode dataMode = EditorWithMask.DefaultDataMode;
        private MaskMode clipMode = EditorWithMask.DefaultClipMode;
        private string format = null;
        private IFormatProvider formatProvider = null;
        private SectionsCollection sections = null;
        private string prevMask = null;
        /// <summary>
        /// One Rectangle per measured character across all sections, indexed through each section's
        /// MeasureCharCache start and count.
        /// </summary>
        private ArrayList measurementsCache = null;
        /// <summary>
        /// Starts true so the first GetCharBounds call builds the cache.
        /// </summary>
        private bool autoSizeMeasureInvalid = true;
        #endregion Private Data

        #region Static Data
        internal static int defaultCounter = 0;
        #endregion Static Data
    }
}
