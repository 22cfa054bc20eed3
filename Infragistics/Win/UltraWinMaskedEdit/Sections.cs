/*
 * Represents a parsed input mask as an ordered collection of sections, and each section owns a
 * collection of display characters. ParsedMask parses a mask string into sections. It applies the
 * mask to a value in two steps: it matches the input into the sections' characters, then rebuilds
 * masked text from them. SectionBase finds its neighbours through its position in the shared
 * collection, and gets culture characters, appearance and measured size from the owning collection
 * and editor. EditSectionBase adds editing: it validates and then shifts characters forwards or
 * backwards, inserts, deletes and clears, and skips literal positions throughout. LiteralSection
 * and DisplayCharsEditSection are the concrete literal and editable sections.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Globalization;
using System.Text;
using Infragistics.Shared;
using Infragistics.Win;
using System.Diagnostics.CodeAnalysis;


namespace Infragistics.Win.UltraWinMaskedEdit
{
    /// <summary>
    /// A class that can be used as the value for the <see cref="EditorWithMask.ParsedMask"/> property.
    /// </summary>
    /// <remarks>
    /// <para class="body">When the <see cref="Infragistics.Win.UltraWinMaskedEdit.EditorWithMask"/> class parses the value of the 
    /// <see cref="EditorWithMask.Mask"/>, it creates a <b>ParsedMask</b> object which internally 
    /// contains a collection of control parts which know how to interpret the parsed parts of the mask.</para>
    /// </remarks>
    public class ParsedMask
    {
        /// <summary>
        /// Set either from a supplied collection or by the parser; every other member of this class
        /// reads through it.
        /// </summary>
        SectionsCollection sections = null;
        /// <summary>
        /// Stays null when the object is built from an existing collection, so Mask returns null in
        /// that case.
        /// </summary>
        String mask = null;

        /// <summary>
        /// Constructor.
        /// </summary>
        internal ParsedMask(SectionsCollection sections)
        {
            // Wraps an already parsed collection without parsing, and records no mask string.
            this.sections = sections;
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        public ParsedMask(String mask)
        {
            this.mask = mask;
            // Parses with a null culture and applies no culture afterwards, unlike the overload
            // below.
            MaskParser.ParseMaskIntoSections(this.mask, out this.sections, null);
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        public ParsedMask(String mask, CultureInfo cultureInfo)
        {
            this.mask = mask;
            // The parser receives the culture, and the resulting collection is then given the same
            // culture, so both parsing and the parsed sections see it.
            MaskParser.ParseMaskIntoSections(this.mask, out this.sections, cultureInfo);

            // Guards against the parser leaving the collection null, in which case no culture is
            // applied.
            if (this.sections != null)
                this.sections.ApplyCultureInfo(cultureInfo);
        }

        /// <summary>
        /// The mask used to generate this ParsedMask object.
        /// </summary>
        public String Mask
        {
            get
            {
                return this.mask;
            }
        }

        /// <summary>
        /// The collection of Enum sections created from the Mask.
        /// </summary>
        internal SectionsCollection Sections
        {
            get
            {
                return this.sections;
            }
        }

        /// <summary>
        /// These private helpers pass straight through to static EditorWithMask helpers, which work
        /// on this object's sections rather than on an editor instance.
        /// </summary>
        private DisplayCharBase GetOwnerlessDisplayCharByIndex(int index)
        {
            return EditorWithMask.GetOwnerlessDisplayCharByIndex(Sections, index);
        }

        private int GetOwnerlessDisplayCharCount()
        {
            return EditorWithMask.GetOwnerlessDisplayCharCount(Sections);
        }

        private void SetOwnerlessDisplayCharsOwner()
        {
            EditorWithMask.SetOwnerlessDisplayCharsOwner(Sections);
        }

        /// <summary>
        /// Loads str into the sections' display characters and reports how many input characters
        /// were consumed, so the sections hold the new value afterwards.
        /// </summary>
        internal void MatchInput(String str, char promptChar, char padChar, out int numberOfCharsMatched)
        {
            numberOfCharsMatched = EditorWithMask.MatchInput(Sections, str, promptChar, padChar);
        }

        /// <summary>
        /// Builds text only from the current contents of the sections and never sees an input
        /// string, so it reflects whatever the last MatchInput left there.
        /// </summary>
        internal string GetMaskedText(MaskMode maskMode, char promptChar, char padChar)
        {
            return EditorWithMask.ApplyMask(Sections, maskMode, promptChar, padChar);
        }

        /// <summary>
        /// Applies the current mask to a string value using the specified maskMode, promptChar, and padChar.
        /// </summary>
        /// <param name="str">The value to apply the mask to.</param>
        /// <param name="maskMode">A value from the <see cref="MaskMode"/> enumeration that determines whether literals will get interpreted from the value and whether characters will be padded when appropriate.</param>
        /// <param name="promptChar">The character to use to as a placeholder for empty characters.</param>
        /// <param name="padChar">The character that will be used when padding the value.</param>
        /// <returns>A value masked with the current mask, a maskMode, a prompt char, and a pad char.</returns>
        public string ApplyMask(String str,
            MaskMode maskMode,
            char promptChar,
            char padChar)
        {
            // The matched-character count is computed and then discarded.
            int NumberOfCharsMatched;
            return this.ApplyMask(str, maskMode, promptChar, padChar, out NumberOfCharsMatched);
        }

        /// <summary>
        /// Applies the current mask to a string value using the specified maskMode, promptChar, and padChar.
        /// </summary>
        /// <param name="str">The value to apply the mask to.</param>
        /// <param name="maskMode">A value from the <see cref="MaskMode"/> enumeration that determines whether literals will get interpreted from the value and whether characters will be padded when appropriate.</param>
        /// <param name="promptChar">The character to use to as a placeholder for empty characters.</param>
        /// <param name="padChar">The character that will be used when padding the value.</param>
        /// <param name="numberOfCharsMatched">The number of characters that were used to successfully modify the mask.</param>
        /// <returns>A value masked with the current mask, a maskMode, a prompt char, and a pad char.</returns>
        public string ApplyMask(String str,
            MaskMode maskMode,
            char promptChar,
            char padChar,
            out int numberOfCharsMatched)
        {
            #region Unmasking the string
            // Must run before GetMaskedText. That call reads only the sections, so the input
            // reaches the result only through the characters stored here. The parsed mask
            // therefore keeps the last applied value afterwards.
            this.MatchInput(str, promptChar, padChar, out numberOfCharsMatched);
            #endregion //Unmasking the string

            #region Masking the string
            String MaskedString = this.GetMaskedText(maskMode, promptChar, padChar);
            #endregion //Masking the string

            return MaskedString;
        }
    }
 
    #region CharMeasureCache

    /// <summary>
    /// Holds where a section's characters start in the measurement cache (StartIndex) and how
    /// many there are (NumChars). A new cache starts at -1 and 0, and CopyTo drops the target's
    /// cache so the next measurement starts fresh.
    /// </summary>
    internal class CharMeasureCache
    {
        internal int StartIndex = -1;
        internal int NumChars = 0;

        internal CharMeasureCache()
        {
            this.StartIndex = -1;
            this.NumChars = 0;
        }
    }
    #endregion CharMeasureCache

    /// <summary>
    /// An abstract class from which all Enum parts are derived. Allows a mask to be 
    /// compartimentalized into a series of editing parts, each of which knows how 
    /// to validate its own data, set its own data, and set its default edit character.
    /// </summary>
    /// <remarks>
    /// <para class="body">Using the <see cref="EditorWithMask.Mask"/> property of a <see cref="EditorWithMask.ParsedMask"/> object, 
    /// objects which are derived from the <b>SectionBase</b> class are constructed to contain the individual constraints of
    /// each logical section of the mask.</para>
    /// <para class="body">Each object derived from the <b>SectionBase</b> class contains a collection of <see cref="DisplayCharBase"/> objects.
    /// Please see the documentation for those classes for more detail on their use.</para>
    /// </remarks>
    public abstract class SectionBase : Infragistics.Shared.SubObjectBase
    {
        /// <summary>
        /// Validates a string against the constraints of the <see cref="SectionBase"/> object.
        /// </summary>
        /// <param name="str">The string to validate. If the value was changed from the original value (such as case insensitive enum values with different case) it will be modified.</param>
        /// <returns>True if the string is valid according to the section constraints, false otherwise.</returns>
        /// <seealso cref="EditorWithMask.ParsedMask"/>
        public abstract bool ValidateString(ref String str);

        // Abstract clone method for creating a copy of this section
        internal abstract SectionBase Clone(SectionsCollection newSections);

        // Members
        //
        SectionsCollection sections = null;
        /// <summary>
        /// Created lazily by DisplayChars, which also hooks its change notifications on creation.
        /// </summary>
        private DisplayCharsCollection displayChars = null;
        /// <summary>
        /// Created on first use, either by the setter or by the getter once an editor is present;
        /// null means neither has happened.
        /// </summary>
        private AppearanceHolder appearanceHolder = null;
        /// <summary>
        /// Cached position in Sections. Index checks it before every use, and -1 forces a lookup.
        /// </summary>
        private int index = -1;
        /// <summary>
        /// Created lazily by MeasureCharCache; CopyTo sets the target's cache back to null.
        /// </summary>
        private CharMeasureCache measureCharCache = null;

        
		/// <summary>
        /// Constructor.
        /// </summary>
        internal SectionBase()
        {
        }

        /// <summary>
        /// Must be called before any member that goes through Sections, such as Index, the
        /// neighbour properties, MaskedEdit, MaskInfo and the culture characters. A null collection
        /// is rejected with an exception.
        /// </summary>
        internal void SetSections(SectionsCollection sections)
        {
            if (sections == null)
                throw new System.ArgumentNullException(StringResources.GetString("LE_ArgumentNullException_69"));
            this.sections = sections;
        }

        /// <summary>
        /// Value defining the constraints of the individual parsed section.
        /// </summary>
        public SectionsCollection Sections
        {
            get
            {
                return this.sections;
            }
        }

        /// <summary>
        /// Pushes the same filter to every display character of the section; LiteralSection
        /// overrides this to do nothing.
        /// </summary>
        internal virtual void SetFilterType(FilterType value)
        {
            for (int index = 0; index < this.DisplayChars.Count; index++)
            {
                this.DisplayChars[index].FilterType = value;
            }
        }

        /// <summary>
        /// A collection of values defining each logical character of each section.
        /// </summary>
        public DisplayCharsCollection DisplayChars
        {
            get
            {
                // Subscribing on creation lets a change to any display character reach
                // OnSubObjectPropChanged, which reports it as a DisplayChars change.
                if (this.displayChars == null)
                {
                    this.displayChars = new DisplayCharsCollection();
                    this.displayChars.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                }

                return this.displayChars;
            }
        }




        /// <summary>
        /// Index of the current SectionBase object in the collection of Sections.
        /// </summary>
        internal int Index
        {
            get
            {
                SectionsCollection sections = this.Sections;
                int sectionCount = sections.Count;
                
				// The cached index is used only while it is in range and still points at this
				// section, so inserting or removing other sections triggers a fresh IndexOf.
				// Example: the cache holds 2 and a section is inserted before this one.
				// sections[2] is no longer this section, so the search runs and caches 3.
				if (this.index >= 0 && 
					this.index < sectionCount &&
					this == sections[this.index])
                    return this.index;

                this.index = sections.IndexOf(this);

                return this.index;
            }
        }

        /// <summary>
        /// The section that precedes this section or null if this is the first section.
        /// </summary>
        public virtual SectionBase PrevSection
        {
            get
            {
                // Any index of 0 or less yields null, so the first section has no predecessor.
                if (this.Index <= 0)
                    return null;
                return this.Sections[this.Index - 1];
            }
        }

        /// <summary>
        /// The nearest <see cref="LiteralSection"/> object prior to the current section or null if there is none.
        /// </summary>
        public virtual LiteralSection PrevLiteralSection
        {
            get
            {
                SectionBase prevSection = this.PrevSection;
                if (prevSection == null)
                    return null;

                if (prevSection is LiteralSection)
                    return prevSection as LiteralSection;
                // Walks backwards one section per recursive call, skipping edit sections, until it
                // finds a literal section or reaches the start.
                return prevSection.PrevLiteralSection;
            }
        }

        /// <summary>
        /// The next section or null if this is the last section.
        /// </summary>
        public virtual SectionBase NextSection
        {
            get
            {
                int sectionIndex = this.Index;
                
				// Returns null for the last section.
				if (1 + sectionIndex < this.Sections.Count)
                    return this.Sections[1 + sectionIndex];
                return null;
            }
        }

        /// <summary>
        /// The prior editable section or null if this is the first editable section.
        /// </summary>
        public virtual EditSectionBase PrevEditSection
        {
            get
            {
                SectionBase prevSection = this.PrevSection;
                
				if (prevSection == null)
                    return null;

                if (prevSection is EditSectionBase)
                    return prevSection as EditSectionBase;

                // Recurses past literal sections until it finds an editable one or reaches the
                // first section.
                return prevSection.PrevEditSection;
            }
        }

        internal DisplayCharBase FirstDisplayChar
        {
            get
            {
                // A section with no display characters yields null rather than throwing.
                if (this.DisplayChars.Count <= 0)
                    return null;

                return this.DisplayChars[0];
            }
        }

        internal DisplayCharBase LastDisplayChar
        {
            get
            {
                if (this.DisplayChars.Count <= 0)
                    return null;

                return this.DisplayChars[this.DisplayChars.Count - 1];
            }
        }

        /// <summary>
        /// The next editable section or null if this is the last editable section.
        /// </summary>
        public virtual EditSectionBase NextEditSection
        {
            get
            {
                SectionBase nextSection = this.NextSection;
                if (nextSection == null)
                    return null;

                if (nextSection is EditSectionBase)
                    return nextSection as EditSectionBase;

                // Skips literal sections by recursion until it finds an editable one or reaches
                // the end.
                return nextSection.NextEditSection;
            }
        }

        /// <summary>
        /// The nearest <see cref="LiteralSection"/> object after the current section or null if there is none.
        /// </summary>
        public virtual LiteralSection NextLiteralSection
        {
            get
            {
                SectionBase nextSection = this.NextSection;
                
				if (nextSection == null)
                    return null;

                if (nextSection is LiteralSection)
                    return nextSection as LiteralSection;

                // Skips editable sections by recursion until it finds a literal one or reaches the
                // end.
                return nextSection.NextLiteralSection;
            }
        }

        internal EditorWithMask MaskedEdit
        {
            get
            {
                // MaskedEdit and MaskInfo both come from the owning collection, so they require
                // SetSections to have been called.
                return this.Sections.MaskedEdit;
            }
        }

        internal MaskInfo MaskInfo
        {
            get
            {
                return this.Sections.MaskInfo;
            }
        }

        internal char DecimalSeperatorChar
        {
            get
            {
                // A MaskInfo's character wins. Otherwise the character is looked up for the
                // collection's culture, and a zero result falls back to '.'. The plus, minus and
                // comma properties follow the same three steps with their own fallback character.
                if (this.MaskInfo != null)
                    return this.MaskInfo.DecimalSeperatorChar;

                char decSep = EditorWithMask.GetCultureSpecificChar('.', this.Sections.CultureInfo);

                if (decSep == (char)0)
                    decSep = '.';

                return decSep;
            }
        }

        internal char PlusSignChar
        {
            get
            {
                if (this.MaskInfo != null)
                    return this.MaskInfo.PlusSignChar;

                char plusSign = EditorWithMask.GetCultureSpecificChar('+', this.Sections.CultureInfo);

                if (plusSign == (char)0)
                    plusSign = '+';

                return plusSign;
            }
        }

        internal char MinusSignChar
        {
            get
            {
                if (this.MaskInfo != null)
                    return this.MaskInfo.MinusSignChar;

                char minusSign = EditorWithMask.GetCultureSpecificChar('-', this.Sections.CultureInfo);

                if (minusSign == (char)0)
                    minusSign = '-';

                return minusSign;
            }
        }

        internal bool IsBlank()
        {
            // Only a space counts as blank, so an empty (zero) character makes the section
            // non-blank. A section with no display characters is blank.
            for (int counter = 0; counter < this.DisplayChars.Count; counter += 1)
            {
                if (' ' != this.DisplayChars[counter].Char)
                    return false;
            }

            return true;
        }

        internal char CommaChar
        {
            get
            {
                if (this.MaskInfo != null)
                    return this.MaskInfo.CommaChar;

                char comma = EditorWithMask.GetCultureSpecificChar(',', this.Sections.CultureInfo);
                
				if (comma == (char)0)
                    comma = ',';

                return comma;
            }
        }

        /// <summary>
        /// Returns the current value based upon the DisplayChars.
        /// </summary>
        public string GetText()
        {
            // Literals are included, and a section with no display characters yields an empty
            // string instead of null.
            string ret = this.BuildText(Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals);

            if (ret == null)
                return "";

            return ret;
        }

        internal virtual string BuildText(MaskMode maskMode)
        {
            // Returns null when there are no display characters; GetText turns that into an empty
            // string.
            if (this.DisplayChars == null || this.DisplayChars.Count <= 0)
            {
                return null;
            }

            int numberOfChars = this.DisplayChars.Count;

            StringBuilder strBuilder = new StringBuilder(numberOfChars + 1);
            for(int charIndex = 0; charIndex < numberOfChars; charIndex++)
            {
                DisplayCharBase dc = this.DisplayChars[charIndex];
                if (dc != null)
                {
                    // Each display character decides what it contributes for the mask mode. A zero
                    // result adds nothing, so the text can be shorter than the character count.
                    // Example: three characters, one of which returns zero, give a two-character
                    // string.
                    char c = dc.GetValue(maskMode);

                    if (c != (char)0)
                        strBuilder.Append(c);
                }
            }

            return strBuilder.ToString();
        }


        /// <summary>
        /// Returns or sets the <see cref="Appearance"/> that determines the appearance of the section.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public AppearanceBase Appearance
        {
            get
            {
                // Without an editor the getter creates no holder and returns null; the holder
                // appears only once the section belongs to an editor.
                if (this.appearanceHolder == null)
                {
                    if (this.MaskedEdit == null)
                        return null;

                    this.appearanceHolder = new AppearanceHolder();
                    this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                }

                return this.appearanceHolder.Appearance;
            }
            set
            {
                // Assigns and notifies only when there is no holder, the holder has no appearance,
                // or the value differs from the current one. Assigning the same appearance again
                // does nothing.
                if (this.appearanceHolder == null ||
                    !this.appearanceHolder.HasAppearance ||
                    value != this.appearanceHolder.Appearance)
                {
                    if (this.appearanceHolder == null)
                    {
                        this.appearanceHolder = new AppearanceHolder();
                        this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler;
                    }

                    this.appearanceHolder.Appearance = value;
                    this.NotifyPropChange(PropertyIds.Appearance);
                }
            }
        }
	
        /// <summary>
        /// Indicates whether the <see cref="Appearance"/> property contains a non-empty appearance.
        /// </summary>
        /// <value>
        /// True if the <see cref="Appearance"/> property contains a non-empty appearance, otherwise false.
        /// </value>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool HasAppearance
        {
            get
            {
                return this.appearanceHolder != null && this.appearanceHolder.HasAppearance;
            }
        }
        
        /// <summary>
        /// ShouldSerializeAppearance and ResetAppearance follow the Windows Forms designer naming
        /// pattern for the Appearance property. Reset notifies only when there was an appearance to
        /// clear.
        /// </summary>
        private bool ShouldSerializeAppearance()
        {
            return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
        }

        private void ResetAppearance()
        {
            if (this.HasAppearance)
            {
                this.appearanceHolder.Reset();
                this.NotifyPropChange(PropertyIds.Appearance);
            }
        }

        /// <summary>
        /// Called when a sub-object has been modified and is notifying its listeners.
        /// </summary>
        protected override void OnSubObjectPropChanged(PropChangeInfo info)
        {
            // Display character changes are forwarded under the DisplayChars id, and changes from
            // the holder's root appearance under the Appearance id. Any other source is not
            // forwarded.
            if (info.Source == this.DisplayChars)
                this.NotifyPropChange(PropertyIds.DisplayChars, info);
            else if (this.HasAppearance && info.Source == this.appearanceHolder.RootAppearance)
            {
                this.NotifyPropChange(PropertyIds.Appearance, info);
            }
        }

        /// <summary>
        /// Called when the object is disposed.
        /// </summary>
        protected override void OnDispose()
        {
            // Clean up the appearance
            //
            if (this.appearanceHolder != null)
            {
                // Unhooking before Reset stops the section from handling notifications from the
                // holder it is releasing.
                this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;	
                this.appearanceHolder.Reset();
                this.appearanceHolder = null;
            }

            base.OnDispose();
        }

        internal CharMeasureCache MeasureCharCache
        {
            get
            {
                // Created on first access and kept until CopyTo drops it on a target.
                if (this.measureCharCache == null)
                    this.measureCharCache = new CharMeasureCache();
                return this.measureCharCache;
            }
        }

        internal Rectangle[] GetCharBounds()
        {
            // Requires a MaskInfo, which supplies the bounds of each character in this section.
            return this.MaskInfo.GetCharBounds(this);
        }

        internal Size MeasureSize()
        {
            // Width runs from the left edge of the first character to the right edge of the last,
            // so gaps between characters are included. Example: a first box at Left 10 and a last
            // box ending at Right 46 give a width of 36. No bounds give Size.Empty.
            Rectangle[] charPositions = this.GetCharBounds();

            if (charPositions == null || charPositions.Length <= 0)
                return Size.Empty;

            int width  = charPositions[charPositions.Length - 1].Right - charPositions[0].Left;
            int height = charPositions[0].Height;
            int i = 0;
            // Height starts as the tallest character box.
            for(i = 1; i < charPositions.Length; i++)
            {
                if (height < charPositions[i].Height)
                    height = charPositions[i].Height;
            }

            MaskInfo info = this.MaskInfo;
            AppearanceData appData = new AppearanceData();
            AppearancePropFlags appFlags;
            appFlags = AppearancePropFlags.FontData;
            // Only font data is requested, through the same layered merge that ApplyAppearance
            // performs for drawing.
            this.ApplyAppearance(ref appData, ref appFlags, info.Owner, info.OwnerContext, false);
            Font font = this.MaskedEdit.GetFont(info.Owner, info.OwnerContext);

            // CreateFont builds a font from the merged font data on top of the editor font. When
            // it returns one, that font is measured and then disposed, while the editor's own font
            // is never disposed here.
            Font tmpFont = appData.CreateFont(font);

            if (tmpFont != null)
                font = tmpFont;

            // Height is raised to at least the font's line height, so a section with short
            // character boxes still measures a full line. Example: a tallest box of 12 and a font
            // height of 15 give 15.
            if (font != null && height < font.Height)
                height = font.Height;

            if (tmpFont != null)
                tmpFont.Dispose();

            return new Size(width, height);
        }

        internal void MergeEditorAppearance(ref AppearanceData appData, 
            ref AppearancePropFlags requestFlags,
            EditorWithMaskEmbeddableUIElement element,
            bool getMaskDefault)
        {
            // Runs the same merge as ApplyAppearance, using the element's owner and context.
            this.ApplyAppearance(ref appData, ref requestFlags, element.Owner, element.OwnerContext, getMaskDefault);
        }

        internal void ApplyAppearance(ref AppearanceData appData, 
            ref AppearancePropFlags requestFlags,
            EmbeddableEditorOwnerBase owner, 
            object context,
            bool getMaskDefault)
        {
            // First try getting the appearance data from the specific section
            //
            if (this.HasAppearance)
            {
                // Layers are merged in order: the section's own appearance first, then the mask
                // substitute appearance for literal sections or when getMaskDefault is set, then
                // the editor appearance.
                AppearanceData.MergeAppearance(ref appData, this.Appearance.Data, ref requestFlags);

                // If no other flags to set, we are done
                //
                if (requestFlags == AppearancePropFlags.None)
                    return;
            }

            if (this is LiteralSection ||
                getMaskDefault)
				this.MaskedEdit.GetMaskSubstituteAppearanceData(ref appData, ref requestFlags, owner, context);

            // The disabled-appearance request is removed before the editor's general appearance is
            // merged. Because requestFlags is passed by ref, the caller also sees that flag
            // cleared.
            requestFlags = requestFlags & ~AppearancePropFlags.DisabledAppearance;

            this.MaskedEdit.GetAppearanceData(ref appData, ref requestFlags, owner, context);
        }

        /// <summary>
        /// Makes a copy of the Section itself.
        /// </summary>
        /// <param name="other">The section to copy.</param>
        internal virtual void CopyTo(SectionBase other)
        {
            // Copying requires both sections to have the same concrete type; otherwise an
            // ArgumentException is thrown.
            if (this.GetType() != other.GetType())
                throw new System.ArgumentException(StringResources.GetString("LE_ArgumentException_145"), StringResources.GetString("LE_ArgumentException_145"));

            // The target's old measurements are dropped so its next measurement starts with a
            // fresh cache.
            other.measureCharCache = null;

            // Assigned through the setter, so the target gets the setter's change check and
            // notification.
            other.Appearance = this.Appearance;

            // Display characters are cloned for the target only when it has none, so existing
            // characters on the target are kept.
            if (other.displayChars == null)
                other.displayChars = this.displayChars.Clone(other);
        }
    }

    /// <summary>
    /// Section for a logical block of literal text.
    /// </summary>
    public sealed class LiteralSection : SectionBase
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        public LiteralSection() : base()
        {
        }

        /// <summary>
        /// Literal characters keep whatever filter they were given; the filter is never pushed into
        /// a literal section.
        /// </summary>
        internal override void SetFilterType(FilterType value)
        {
        }

        /// <summary>
        /// Validates the literal string and returns true if the string matched the mask.
        /// </summary>
        /// <param name="str">The string to validate.</param>
        /// <returns>True if the literal string matched the mask.</returns>
        public override bool ValidateString(ref String str)
        {
            // The string must have exactly one character per display character, and each display
            // character must accept its character; a null string fails.
            if (str == null || this.DisplayChars.Count != str.Length)
                return false;

            for (int index = 0; index < this.DisplayChars.Count; index++)
            {
                DisplayCharBase dc = this.DisplayChars[index];
                
				if (!dc.ValidateValue(str[index]))
                    return false;
            }

            return true;
        }

        // Abstract clone method for creating a copy of this section
        internal override SectionBase Clone(SectionsCollection newSections)
        {
            LiteralSection section = new LiteralSection();
            // The copy is filled first and then attached to the new collection, so its neighbour
            // and editor lookups resolve against that collection.
            this.CopyTo(section);

            // Tell the section about its new collection
            // so that it's pipe-through methods know what
            // it is
            //
            section.SetSections(newSections);

            return section;
        }

    }

    /// <summary>
    /// An abstract class from which all Editable <see cref="SectionBase"/> edit parts are derived. 
    /// Provides the methods by which the Windows Forms controls can access the data contained in the element.
    /// </summary>
    /// <seealso cref="DisplayCharsEditSection"/>
    public abstract class EditSectionBase : SectionBase
    {
        /// <summary>
        /// Sets the value from a string which has already been successfully validated. 
        /// Used internally by the TrySetText(String str) method, this method is the mechanism 
        /// by which classes derived from this section class set their internal values.
        /// </summary>
        /// <param name="str">The preformatted, prevalidated string to use as the new value.</param>
        internal abstract void SetContent(String str);

        /// <summary>
        /// Validates the content of a logical part of a mask to verify it fits in the constraints of the mask.
        /// </summary>
        /// <param name="contentModificationsAllowed">Indicates whether any modifications can be made to characters in the section.</param>
        /// <returns>True if the string matches the mask, false otherwise.</returns>
        public abstract bool ValidateSection(bool contentModificationsAllowed);

        /// <summary>
        /// Retrieves the method by which the control parts are aggregated by the main edit control.
        /// </summary>
        /// <value>
        /// Returns <b>Orientation.LeftToRight</b> if the object contains a logical block of text,
        /// <b>Orientation.RightToLeft</b> if it contains a block of digit strings.
        /// </value>
        public abstract Orientation Orientation
        {
            get;
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        internal EditSectionBase()
        {
        }

        /// <summary>
        /// ValidateString may rewrite str through ref, and SetContent receives the rewritten value.
        /// When validation fails, nothing is changed.
        /// </summary>
        internal bool TrySetText(String str)
        {
            if (this.ValidateString(ref str))
            {
                this.SetContent(str);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns the DisplayChar at the specified index or null if the index is invalid.
        /// </summary>
        /// <param name="index">The index of the DisplayChar.</param>
        /// <returns>The DisplayChar at the specified index or null if the index is invalid.</returns>
        protected DisplayCharBase SafeDisplayCharAt(int index)
        {
            // Returns null out of range, and the move code relies on that null to mean a position
            // beyond either end of the section.
            if (index >= 0 && index < this.DisplayChars.Count)
                return this.DisplayChars[index];
            return null;
        }

        /// <summary>
        /// Validates a move operation.
        /// </summary>
        /// <returns>True if the move was allowed, false otherwise.</returns>
        private bool ValidateMove(int srcPos, int numberOfCharsToMove, bool forwards)
        {
            // Dry run of MoveChars with the same traversal. It only reads characters, so a delete
            // or insert can be rejected before anything changes.
            int dcCount = this.DisplayChars.Count;

            // srcPos must be a valid index and srcPos plus the count must not pass the end; a
            // count of zero is allowed.
            if (srcPos < 0 || srcPos >= dcCount)
                return false;

            if (numberOfCharsToMove < 0)
                return false;

            if (srcPos + numberOfCharsToMove > dcCount)
                return false;

            bool retVal = true;

            // Forwards fills each editable position from the position numberOfCharsToMove later,
            // as a delete does.
            if (forwards)
            {
                for (int index = srcPos; index < this.DisplayChars.Count; index++)
                {
                    DisplayCharBase dest = this.SafeDisplayCharAt(index);
                    DisplayCharBase src  = this.SafeDisplayCharAt(index + numberOfCharsToMove);

                    // Continue if the destination is literal
                    //
                    if (dest != null && dest.IsEditable == false)
                        continue;

                    // If the source is literal, move down the chain until
                    // a non-literal or null is found
                    //
                    if (src != null && src.IsEditable == false)
                    {
                        // A literal source is skipped by looking one position further each time
                        // until an editable character or the end is found. Example: with a count
                        // of 1 at index 2 and a literal at 3, index 4 is tried next.
                        int counter = numberOfCharsToMove + 1;
                        while(src != null && src.IsEditable == false)
                        {
                            src = this.SafeDisplayCharAt(index + counter);
                            counter += 1;
                        }
                    }

                    // If the ValueEditCharacter of the source is available, try setting the value
                    //
                    char chrToTest = (char)0;

                    if (src != null)
                        chrToTest = src.Char;

                    // An empty source always passes because it only clears the destination. Only a
                    // non-empty character that the destination rejects fails the move.
                    if (dest == null || (chrToTest != (char)0 && dest.ValidateValue(chrToTest) == false))
                    {
                        if (chrToTest != (char)0)
                        {
                            retVal = false;
                            break;
                        }
                    }
                }
            }
            else
            {
                // Backwards walks from the end down to srcPos and fills each editable position
                // from the position numberOfCharsToMove earlier, as an insert does. A position
                // whose source would fall before srcPos gets no source and counts as emptied.
                for (int index = this.DisplayChars.Count - 1; index >= srcPos; index -= 1)
                {
                    DisplayCharBase dest = this.SafeDisplayCharAt(index);
                    DisplayCharBase src = null;

                    if (index - numberOfCharsToMove >= srcPos)
                        src = this.SafeDisplayCharAt(index - numberOfCharsToMove);

                    // Continue if the destination is literal
                    //
                    if (dest != null && dest.IsEditable == false)
                        continue;

                    // If the source is literal, move down the chain until
                    // a non-literal or null is found
                    //
                    if (src != null && src.IsEditable == false)
                    {
                        // Skips literals toward the start of the section until SafeDisplayCharAt
                        // returns an editable character or null.
                        int counter = numberOfCharsToMove + 1;
                        while(src != null && src.IsEditable == false)
                        {
                            src = this.SafeDisplayCharAt(index - counter);
                            counter += 1;
                        }
                    }

                    // If the ValueEditCharacter of the source is available, try setting the value
                    //
                    char chrToTest = (char)0;

                    if (src != null)
                        chrToTest = src.Char;

                    if (dest == null || (chrToTest != (char)0 && dest.ValidateValue(chrToTest) == false))
                    {
                        if (chrToTest != (char)0)
                        {
                            retVal = false;
                            break;
                        }

                    }
                }
            }

            return retVal;
        }

        
		/// <summary>
		/// Performs the shift that ValidateMove approved, with the same traversal. Each destination
		/// receives its source character, or zero when there is no source.
		/// </summary>
		private bool MoveChars(int srcPos, int numberOfCharsToMove, bool forwards)
        {
            if (this.ValidateMove(srcPos, numberOfCharsToMove, forwards) == false)
                return false;

            int displayCharCount = this.DisplayChars.Count;

            if (srcPos < 0 || srcPos >= displayCharCount)
                return false;

            if (numberOfCharsToMove < 0)
                return false;

            if (srcPos + numberOfCharsToMove > displayCharCount)
                return false;

            bool retVal = true;
            
			if (forwards)
            {
                // Ascending order reads each source before it is overwritten, because sources lie
                // after their destinations. Example: deleting one at 0 in A,B,C gives B,C,empty,
                // since the last position has no source.
                for (int index = srcPos; index < this.DisplayChars.Count; index++)
                {
                    DisplayCharBase dest = this.SafeDisplayCharAt(index);
                    DisplayCharBase src = this.SafeDisplayCharAt(index + numberOfCharsToMove);

                    // Continue if the destination is literal
                    //
                    if (dest != null && dest.IsEditable == false)
                        continue;

                    // If the source is literal, move down the chain until
                    // a non-literal or null is found
                    //
                    if (src != null && src.IsEditable == false)
                    {
                        int counter = numberOfCharsToMove + 1;
                        
						while(src != null && src.IsEditable == false)
                        {
                            src = this.SafeDisplayCharAt(index + counter);
                            counter += 1;
                        }
                    }

                    // If the ValueEditCharacter of the source is available, try setting the value
                    //
                    char chrToTest = (char)0;

                    if (src != null)
                        chrToTest = src.Char;

                    // A rejection is recorded in the result, but the loop continues, so later
                    // positions still shift.
                    if (dest != null && (chrToTest == (char)0 || dest.ValidateValue(chrToTest)))
                        dest.Char = chrToTest;
                    else
                        retVal = false;
                }
            }
            else
            {
                // Descending order for the same reason in reverse, because sources lie before
                // their destinations. Example: shifting one from index 1 in A,B,C,empty gives
                // A,empty,B,C.
                for (int index = this.DisplayChars.Count - 1; index >= srcPos; index -= 1)
                {
                    DisplayCharBase dest = this.SafeDisplayCharAt(index);
                    DisplayCharBase src = null;

                    if (index - numberOfCharsToMove >= srcPos)
						src = this.SafeDisplayCharAt(index - numberOfCharsToMove);

                    // Continue if the destination is literal
                    //
                    if (dest != null && dest.IsEditable == false)
                        continue;

                    // If the source is literal, move down the chain until
                    // a non-literal or null is found
                    //
                    if (src != null && src.IsEditable == false)
                    {
                        int counter = numberOfCharsToMove + 1;
                        while (src != null && src.IsEditable == false)
                        {
                            src = this.SafeDisplayCharAt(index - counter);
                            counter += 1;
                        }
                    }

                    // If the ValueEditCharacter of the source is available, try setting the value
                    //
                    char chrToTest = (char)0;
                    
					if (src != null)
                        chrToTest = src.Char;

                    // As in the forward pass, a failure only sets the result and the remaining
                    // positions are still written.
                    if (dest != null && (chrToTest == (char)0 || dest.ValidateValue(chrToTest)))
                        dest.Char = chrToTest;
                    else
                        retVal = false;
                }
            }

            return retVal;
        }

        internal bool IsNumericText(String val)
        {
            // An empty string is not numeric. One leading plus or minus sign, taken from the
            // culture properties, is allowed, followed by digits only. Example: "-12" passes and
            // "1.5" fails. A lone sign passes because the digit loop then has nothing to check.
            if (val.Length == 0)
                return false;

            int counter = 0;
            if (this.PlusSignChar == val[counter] || this.MinusSignChar == val[counter])
                counter++;

            while (counter < val.Length)
            {
                if (!Char.IsDigit(val, counter))
                    return false;
                counter++;
            }
            return true;
        }

        internal virtual bool IsComplete()
        {
            // Complete when no editable position is empty; literal positions never count against
            // completeness.
            for (int index = 0; index < this.DisplayChars.Count; index++)
            {
                DisplayCharBase dc = this.DisplayChars[index];
                
				if (dc.IsEditable && dc.IsEmpty)
                    return false;
            }

            return true;
        }

        /// <summary>
        /// CanClearChars and ForwardMove only validate a backwards and a forwards shift.
        /// MoveForward and CanShiftCharsRight perform the shift through MoveChars and return its
        /// result.
        /// </summary>
        internal virtual bool CanClearChars(int srcPos, int numberOfCharsToMove)
        {
            return this.ValidateMove(srcPos, numberOfCharsToMove, false);
        }

        internal virtual bool ForwardMove(int srcPos, int numberOfCharsToMove)
        {
            return this.ValidateMove(srcPos, numberOfCharsToMove, true);
        }

        internal virtual bool MoveForward(int srcPos, int numberOfCharsToMove)
        {
            return this.MoveChars(srcPos, numberOfCharsToMove, true);
        }

        internal virtual bool CanShiftCharsRight(int srcPos, int numberOfCharsToMove)
        {
            return this.MoveChars(srcPos, numberOfCharsToMove, false);
        }

        internal virtual bool ClearChar(int displayCharIndex)
        {
            if (displayCharIndex < 0 || displayCharIndex >= this.DisplayChars.Count)
                return false;

            // Writing zero empties the position. No editability check is made here, unlike
            // ClearChars.
            this.DisplayChars[displayCharIndex].Char = (char)0;

            return true;
        }

        internal virtual bool DeleteCharRange(int displayCharIndex, int numberOfCharsToRemove)
        {
            if (displayCharIndex < 0 || displayCharIndex >= this.DisplayChars.Count)
                return false;

            // Validating first means the delete either shifts the whole range or changes nothing.
            // Example: deleting 2 at index 1 in A,B,C,D,E pulls D and E into positions 1 and 2 and
            // empties 3 and 4.
            if (this.ForwardMove(displayCharIndex, numberOfCharsToRemove))
            {
                this.MoveForward(displayCharIndex, numberOfCharsToRemove);

                return true;
            }
            return false;
        }

        internal virtual bool DeleteChar(int displayCharIndex)
        {
            if (displayCharIndex < 0 || displayCharIndex >= this.DisplayChars.Count)
                return false;

            // Same as DeleteCharRange with a count of one.
            if (this.ForwardMove(displayCharIndex, 1))
            {
                this.MoveForward(displayCharIndex, 1);

                return true;
            }
            return false;
        }

        internal virtual bool SetCharAt(int displayCharIndex, char chr)
        {
            // Rejects out-of-range indices, literal positions and characters the position refuses,
            // and leaves the character unchanged in each case.
            if (displayCharIndex < 0 || displayCharIndex >= this.DisplayChars.Count)
                return false;

            DisplayCharBase dc = this.DisplayChars[displayCharIndex];
            
			if (dc == null)
                return false;

            if (dc.IsEditable == false)
                return false;

            
			if (dc.ValidateValue(chr) == false)
                return false;

            dc.Char = chr;

            return true;
        }

        internal virtual bool CanInsertCharAt(int displayCharIndex, char chr)
        {
            if (displayCharIndex < 0 || displayCharIndex >= this.DisplayChars.Count)
                return false;

            DisplayCharBase dc = this.DisplayChars[displayCharIndex];
            
			if (dc == null)
                return false;

            if (dc.IsEditable == false)
                return false;

            if (dc.ValidateValue(chr) == false)
                return false;

            // The last position must be empty, because a shift right would otherwise push its
            // character out of the section.
            if (!this.LastDisplayChar.IsEmpty)
                return false;

            // The backwards shift by one from this index must also be accepted by every position
            // it affects.
            if (!this.CanClearChars(displayCharIndex, 1))
                return false;

            return true;
        }

        internal virtual bool InsertCharAt(int displayCharIndex, char chr)
        {
            if (this.CanInsertCharAt(displayCharIndex, chr))
            {
                // Shift the following chars to the right to make room
                // for the new char.
                //
                this.MoveChars(displayCharIndex, 1, false);

                // After the shift the target position had no source and is empty, so the new
                // character goes there. Example: inserting X at 1 in A,B,empty gives A,X,B.
                DisplayCharBase dc = this.SafeDisplayCharAt(displayCharIndex);
                dc.Char = chr;

                return true;
            }
            return false;
        }

        internal virtual void ClearChars(int src, int dst)
        {
            // Bounds may be given in either order and the range is inclusive. Indices past the end
            // are ignored, and literal positions are left untouched.
            if (src > dst)
            {
                int temp = src;
                src = dst;
                dst = temp;
            }

            for(int i = src; i <= dst; i++)
            {
                if (i < this.DisplayChars.Count)
                {
                    DisplayCharBase dc = this.DisplayChars[i];
                    if (dc.IsEditable)
                        dc.Char =(char)0;
                }
            }
        }

        internal void ClearAll()
        {
            // Clears every editable position from the first to the last display character.
            this.ClearChars(0, this.DisplayChars.Count - 1);
        }

        /// <summary>
        /// Gets the editable DisplayChar with the lowest index that contains a non-zero character.
        /// </summary>
        internal virtual DisplayCharBase FirstFilledChar
        {
            get
            {
                // Scans from the start and skips literals; returns null when every editable
                // position is empty.
                for (int index = 0; index < this.DisplayChars.Count; index++)
                {
                    DisplayCharBase dc = this.DisplayChars[index];

                    if (dc.IsEditable && dc.Char != (char)0)
                        return dc;
                }
                return null;
            }
        }

        /// <summary>
        /// Gets the editable DisplayChar with the highest index that contains a non-zero character.
        /// </summary>
        internal virtual DisplayCharBase LastFilledChar
        {
            get
            {
                // Scans from the end and skips literals; returns null when every editable position
                // is empty.
                for (int index = this.DisplayChars.Count - 1; index >= 0; index--)
                {
                    DisplayCharBase dc = this.DisplayChars[index];

                    if (dc.IsEditable && dc.Char != (char)0)
                        return dc;
                }

                return null;
            }
        }

        /// <summary>
        /// Validates the section.
        /// </summary>
        public bool ValidateSection()
        {
            // Allows content modifications during validation.
            return this.ValidateSection(true);
        }

        internal virtual bool SupportsSpinning
        {
            get
            {
                // The base section reports no spinning support in any direction.
                return false;
            }
        }

        internal virtual bool CanSpin(bool up)
        {
            return false;
        }

        internal virtual bool CanSpinDirection(bool up, bool dateTimeEdit)
        {
            return false;
        }
    }

    /// <summary>
    /// Section class for composition of a number of individual display chars part of an editable unit.
    /// </summary>
    public class DisplayCharsEditSection : EditSectionBase
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        public DisplayCharsEditSection() : base () 
        {
        }

        /// <summary>
        /// Indicates the orientation of the Enum.
        /// </summary>
        public override Orientation Orientation
        {
            // Always left to right for this section type.
            get{return Orientation.LeftToRight;}
        }

        internal override void SetContent(String str)
        {
            // j walks the input string while i walks the display characters, so input characters
            // fill editable positions in order and each literal position consumes one input
            // character without changing. Example: editable, literal, editable with "a-b" puts a
            // and b on either side of the literal. A shorter string empties the remaining editable
            // positions, and extra characters are ignored.
            int j = 0;
            
			for (int i = 0; i < this.DisplayChars.Count; i++)
            {
                DisplayCharBase dc = this.DisplayChars[i];
                
				if (dc.IsEditable)
                {
                    char chr = (char)0;
                    
					if (j < str.Length)
                        chr = str[j++];

                    dc.Char = chr;
                }
                else if (j < str.Length)
                    j++;
            }
        }

        /// <summary>
        /// Validates the editable string against the constraints of the object.
        /// </summary>
        /// <param name="str">The value to validate.</param>
        /// <returns>True if the value fits within the constraints of the section, false otherwise.</returns>
        public override bool ValidateString(ref String str)
        {
            // Like the literal section, this requires one input character per display character,
            // literals included, and each position must accept its character.
            if (str == null || this.DisplayChars.Count != str.Length)
                return false;

            for (int index = 0; index < this.DisplayChars.Count; index++)
            {
                DisplayCharBase dc = this.DisplayChars[index];

                if (!dc.ValidateValue(str[index]))
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Validates the content of a logical part of a mask to verify it fits in the constraints of the mask.
        /// </summary>
        /// <param name="contentModificationsAllowed">Indicates whether any modifications can be made to the characters to make them valid.</param>
        public override bool ValidateSection(bool contentModificationsAllowed)
        {
            // The scan stops at the first character whose Section is not this section. A filled
            // position must accept its own character, and an empty one fails only when it is
            // Required.
            for (int index = 0; index < this.DisplayChars.Count && this == this.DisplayChars[index].Section; index++)
            {
                DisplayCharBase dc = this.DisplayChars[index];

                if (dc == null)
                    continue;

                // If there's a value, validate it
                //
                if (dc.Char != (char)0)
                {
                    if (dc.ValidateValue(dc.Char) == false)
                    {
                        return false;
                    }
                }
                else if (dc.Required)
                    return false;
            } 

            return true;
        }

        // Abstract clone method for creating a copy of this section
        internal override SectionBase Clone(SectionsCollection newSections)
        {
            // Uses the same copy-then-attach order as LiteralSection.Clone.
            DisplayCharsEditSection section = new DisplayCharsEditSection();
            this.CopyTo(section);

            // Tell the section about its new collection
            // so that it's pipe-through methods know what
            // it is
            //
            section.SetSections(newSections);
            
            return section;
        }
    }
}
