/*
 * Implements a Windows Forms progress bar control. Its minimum, maximum, label text, style,
 * segment width and percent settings live in a lazily created ProgressBarEditor, while the current
 * value, step, orientation, border style, percent format and format provider are fields on the
 * control. Property setters validate, store, invalidate the control's UI element and call
 * NotifyPropChange; appearance holders and the shared AppearancesCollection report nested changes
 * through one handler that maps the source back to a property id. Painting reads the control
 * through IProgressBarInfo and IProgressBarInfoEx, whose static helpers build the label text and
 * merge percent-based, control-level and system-colour appearance defaults.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Reflection;
using System.Security.Permissions;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Infragistics.Shared;
using Infragistics.Win;

using System.Runtime.CompilerServices;

#pragma warning disable 1591

namespace Infragistics.Win.UltraWinProgressBar
{
	/// <summary>
	/// UltraProgressBar Component
	/// </summary>
	[ToolboxBitmapAttribute(typeof(UltraProgressBar)),
	 LicenseProvider(typeof(Infragistics.Shared.UltraLicenseProvider)),
	 Designer(typeof(UltraProgressBarDesigner), typeof(IDesigner)),
	 DefaultProperty("Value"),
	 DefaultEvent("ValueChanged"),
     ControlName("UltraProgressBar")
	]
	public class UltraProgressBar : UltraControlBase, IUltraLicensedComponent, IProvidesEmbeddableEditor, IProgressBarInfoEx, IProgressBarInfo
	{
		#region Private Members

        // Defaults for properties
		private Infragistics.Shared.UltraLicense			license = null;
        /// <summary>
        /// Root UI element, created on first read of ControlUIElement and disposed and cleared in
        /// Dispose.
        /// </summary>
        private ProgressBarControlUIElement progressBarControl = null;
        /// <summary>
        /// Stored as set; Default is only turned into a concrete style when BorderStyleResolved is
        /// read.
        /// </summary>
        private UIElementBorderStyle        borderStyle = UIElementBorderStyle.Default;
        private Orientation                 orientation = Orientation.Horizontal;
        /// <summary>
        /// Raw current value. It can sit outside Minimum..Maximum until the Value getter clamps it,
        /// because the Value setter only range-checks once the control is created.
        /// </summary>
        private int                         val = 0;
		/// <summary>
		/// Created on first use of Appearance, subscribed to SubObjectPropChangeHandler and pointed
		/// at cachedAppearances on every access.
		/// </summary>
		private AppearanceHolder			appearanceHolder = null;
		/// <summary>
		/// Same lifecycle as appearanceHolder, but feeds the fill section through
		/// ResolveFillAppearance.
		/// </summary>
		private AppearanceHolder			fillAppearanceHolder = null;
		/// <summary>
		/// One collection shared by both appearance holders and by the editor's PercentSettings, so
		/// appearances named from any of them resolve against the same set.
		/// </summary>
		private AppearancesCollection		cachedAppearances = null;
        /// <summary>
        /// Cached delegate so that every subscription and the unsubscriptions in Dispose use the
        /// same handler instance.
        /// </summary>
        private SubObjectPropChangeEventHandler	subPropChanged = null;
        /// <summary>
        /// Amount added to the raw value by PerformStep; a negative step moves the bar down, still
        /// clamped to the range.
        /// </summary>
        private int stepSize = 10;
        private string percentFormat = DEFAULT_PERCENT_FORMAT;
        /// <summary>
        /// Null means each ToString(IFormatProvider) call in FormatText falls back to the current
        /// culture.
        /// </summary>
        private IFormatProvider formatProvider = null;

		// Default Property Values
		private const UIElementBorderStyle	DEFAULT_BORDER_STYLE = UIElementBorderStyle.Inset;
		/// <summary>
		/// These constants feed the DefaultValue attributes below, so the designer only serializes
		/// values that differ from them.
		/// </summary>
		internal const bool					DefaultTextVisible = true;
        private const Orientation           DEFAULT_ORIENTATION = Orientation.Horizontal;
        internal const int                  DefaultMinimum = 0;
        internal const int                  DefaultMaximum = 100;
        private const int                   DEFAULT_VALUE = 0;
        private const int                   DEFAULT_STEP = 10;
        /// <summary>
        /// Internal defaults are also visible to the editor and owner classes in this assembly.
        /// </summary>
        internal const ProgressBarStyle     DefaultStyle = ProgressBarStyle.Continuous;
        
		// Label substitution tokens
		public const string DEFAULT_PERCENT_FORMAT = "P0";
        /// <summary>
        /// Label tokens replaced by FormatText. Each token is enclosed in brackets, so no token is
        /// a substring of another, and the order of replacement does not make one token consume
        /// part of another.
        /// </summary>
        public const string LABEL_PERCENT_COMPLETED = "[Percent]";
        public const string LABEL_PERCENT_REMAINING = "[RemainingPercent]";
		/// <summary>
		/// Replaced by the completed fraction formatted with PercentFormat, for example 0.25 with
		/// P0 giving 25 % (spacing depends on culture).
		/// </summary>
		public const string LABEL_FORMATTED = "[Formatted]";
        public const string LABEL_FORMATTED_REMAINING = "[RemainingFormatted]";
		/// <summary>
		/// Replaced by Maximum minus Value, as an integer formatted with FormatInfo.
		/// </summary>
		public const string LABEL_AMOUNT_REMAINING = "[Remaining]";
		public const string LABEL_AMOUNT_COMPLETED = "[Completed]";
		public const string LABEL_MINIMUM = "[Minimum]";
		public const string LABEL_MAXIMUM = "[Maximum]";
		public const string LABEL_VALUE = "[Value]";
		/// <summary>
		/// Replaced by Maximum minus Minimum; with Minimum 20 and Maximum 120 it shows 100.
		/// </summary>
		public const string LABEL_RANGE = "[Range]";

        /// <summary>
        /// Default value for the <see cref="SegmentWidth"/> property.
        /// </summary>
        public const int DefaultSegmentWidth = -1;
		#endregion Private Members

		#region Constructors and Destructor

		 /// <summary>
		 /// UltraProgressBar constructor
		 /// </summary>
		public UltraProgressBar()
		{
			// Validate the license, throws exception if validation is unsuccessful
            this.license = System.ComponentModel.LicenseManager.Validate(typeof(UltraProgressBar), this) as Infragistics.Shared.UltraLicense;

			// Set the appropriate ControlStyles bits
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			// Painting is done entirely in WM_PAINT and the control is not double buffered by the
			// framework.
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.ContainerControl, false);
			this.SetStyle(ControlStyles.DoubleBuffer, false);
			// Not selectable and no tab stop, so the bar never takes focus from the controls the
			// user is working in.
			this.SetStyle(ControlStyles.Selectable, false);
			this.TabStop = false;
            
            //Turn Extended Label Support on so the user doesn't have to remember to set this property
            //for replaceable symbol label strings to work
            Text = LABEL_FORMATTED;

		}
		#endregion Constructors and Destructor

		#region Properties

		/// <summary>
		/// Design-time only entry point for the about dialog editor; it holds no data, so the
		/// getter returns null and serialization is hidden.
		/// </summary>
		[LocalizedDescription("LD_UltraProgressBar_P_About")]
		[LocalizedCategory("LC_Design")]
		// Hide the About property in the intellisense
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[ParenthesizePropertyName(true)]
		[DesignOnly(true)]
		[Editor(typeof(AboutDialogEditor), typeof(UITypeEditor))]
		public object About
		{
			// Always null; the value matters only to the attached UITypeEditor.
			get { return null;	}
		}

		/// <summary>
		/// Returns the license
		/// </summary>
		Infragistics.Shared.UltraLicense IUltraLicensedComponent.License 
		{
			// Exposes the license obtained in the constructor; it becomes null after Dispose
			// releases it.
			get { return this.license; }
		}
        /// <summary>
        /// Returns or sets the border style of the progress bar. This property
        /// affects how the border is drawn around the control. To determine the
        /// actual border style used when the control is drawn, use the 
        /// BorderStyleResolved property.
        /// </summary>
        /// <seealso cref="BorderStyleResolved"/>
        [LocalizedDescription("LD_UltraProgressBar_P_BorderStyle")]
        [DefaultValue(UIElementBorderStyle.Default)]
        [LocalizedCategory("LC_Appearance")]
        public UIElementBorderStyle BorderStyle
        {
            get
            {
                return this.borderStyle;
            }
            set
            {
                // Equal values return early so no repaint or notification is raised.
                if (this.borderStyle == value)
                    return;

                // Casts of arbitrary integers to the enum are rejected here before anything is
                // stored.
                if (!System.Enum.IsDefined(
                    typeof(UIElementBorderStyle), value))
                    throw new System.ComponentModel.InvalidEnumArgumentException(
                        "value",
                        (int)value,
                        typeof(UIElementBorderStyle));

            
                this.borderStyle = value;

                // dirty our child elements and their positions/sizes will be recalculated
                // next time we paint
                //
                this.ControlUIElement.DirtyChildElements();

                this.NotifyPropChange(ProgressBarPropertyIds.BorderStyle);
            }
        }

        /// <summary>
        /// Returns the border style that will be used when the control is 
        /// drawn
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public UIElementBorderStyle BorderStyleResolved
        {
            get
            {
                // Default resolves at read time: None when themes are enabled on the control,
                // supported by the system and applied to the application, otherwise Inset.
                if (this.borderStyle == UIElementBorderStyle.Default)
                {
                    if (this.SupportThemes && XPThemes.ThemesSupported && XPThemes.AppControlsThemeThemed)
                        return UIElementBorderStyle.None;
                    else
                        return UIElementBorderStyle.Inset;
                }
                else
                    return this.borderStyle;
            }                
        }

		/// <summary>
		/// Returns or sets a value that determines if progress label is visible on the control
		/// </summary>
		[LocalizedDescription("LD_UltraProgressBar_P_TextVisible")]
		[DefaultValue(DefaultTextVisible)]
		[LocalizedCategory("LC_Appearance")]
		public bool TextVisible 
		{
			get
			{ 
                // The visibility flag is kept on the editor, which the FormatText path reads
                // through IProgressBarInfo.ShowLabel.
                return this.ProgressEditor.LabelVisible;
			}
			set 
			{
				// Comparing against the current getter skips repaint and notification when nothing
				// changes.
				if (this.TextVisible != value)
				{
                    this.ProgressEditor.LabelVisible = value;
					this.ControlUIElement.Invalidate();
					this.NotifyPropChange(ProgressBarPropertyIds.TextVisible);
				}
			}
		}

        /// <summary>
        /// Determines if the control is oriented horizontally or vertically
        /// </summary>
        [DefaultValue(Orientation.Horizontal)]
        [LocalizedDescription("LD_UltraProgressBar_P_Orientation")]
        [LocalizedCategory("LC_Appearance")]
        public Orientation Orientation
        {
            get
            {
                return this.orientation;
            }
            set
            {
                if (value == this.orientation)
                    return;

                // Only Horizontal and Vertical pass; any other cast value throws
                // InvalidEnumArgumentException.
                if (Enum.IsDefined(typeof(System.Windows.Forms.Orientation), value) == false)
                {
                    throw new InvalidEnumArgumentException("value", (int)value, typeof(System.Windows.Forms.Orientation));
                }

                this.orientation = value;
                // Orientation changes the fill direction, so the whole element is invalidated
                // rather than just dirtying children.
                this.ControlUIElement.Invalidate();

                this.NotifyPropChange(ProgressBarPropertyIds.Orientation);                
            }
        }

        /// <summary>
		/// Determines the minumum possible value of the control. The Value property cannot go lower than this value
		/// </summary>
		[DefaultValue(DefaultMinimum)]
		[RefreshProperties(RefreshProperties.Repaint)]
		[LocalizedDescription("LD_UltraProgressBar_P_Minimum")]
		[LocalizedCategory("LC_Behavior")]
		public int Minimum 
		{
			get
			{ 
                // Minimum is stored in the editor, not in a field on the control.
                return this.ProgressEditor.Minimum;
			}

			set 
			{
                // Setting the current minimum again returns before any validation, so equal values
                // never throw.
                if (value == this.Minimum)
                    return;

                // Minimum may equal Maximum but never exceed it; that equal case gives a zero
                // range, which FormatText and the resolvers treat as 0 percent.
                if (value > this.Maximum)
                    throw new ArgumentOutOfRangeException(
                        StringResources.GetString("LE_ArgumentOutOfRangeException_102"),
                        StringResources.GetString("LE_ArgumentOutOfRangeException_103"));

                // Pulls the raw value up to the new floor, for example Minimum 10 with a value of
                // 5 leaves the value at 10; this adjustment does not go through the Value setter,
                // so ValueChanged is not raised.
                if (this.val < value)
                    this.val = value;

                this.ProgressEditor.Minimum = value;

                this.ControlUIElement.Invalidate();
                NotifyPropChange(ProgressBarPropertyIds.Minimum);
			}
		}

		/// <summary>
		/// Determines the maximum possible value of the control. The Value property cannot go higher than this value
		/// </summary>
		[DefaultValue(DefaultMaximum)]
		[LocalizedDescription("LD_UltraProgressBar_P_Maximum")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[LocalizedCategory("LC_Behavior")]
		public int Maximum 
		{
			get 
            {
                // Read from the editor, like Minimum.
                return this.ProgressEditor.Maximum;
            }
			set
			{
                if (value == this.Maximum)
                    return;

                // Maximum may equal Minimum but must not be lower.
                if (value < this.Minimum)
                    throw new ArgumentOutOfRangeException(
                        StringResources.GetString("LE_ArgumentOutOfRangeException_173"),
                        StringResources.GetString("LE_ArgumentOutOfRangeException_173"));


                // Pulls the raw value down to the new ceiling, for example Maximum 50 with a value
                // of 80 gives 50, again without raising ValueChanged.
                if (this.val > value)
                    this.val = value;

                this.ProgressEditor.Maximum = value;
                this.ControlUIElement.Invalidate();
                NotifyPropChange(ProgressBarPropertyIds.Maximum);
              
			}
		}

		/// <summary>
		/// Determines the current value of the control
		/// </summary>
		[LocalizedDescription("LD_UltraProgressBar_P_Value")]
		[DefaultValue(DEFAULT_VALUE)]
		[LocalizedCategory("LC_Behavior")]
		[Editor(typeof(ProgressBarValueTypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [Bindable(true)]
		public int Value
		{
			get
			{ 
                // Clamps the stored value into the current range and writes it back, so a value
                // set before the control existed reads as in range; with Maximum 100 and a stored
                // 150 this returns 100.
                if (this.val > this.Maximum)
                    this.val = this.Maximum;
                else if (this.val < this.Minimum)
                    this.val = this.Minimum;

				return this.val; 
			}

			set 
			{
                // Compares against the raw field, not the clamped getter.
                if (this.val == value)
                    return;

                // Range checking only happens once the window handle exists, which lets designer
                // deserialization set Value before Minimum and Maximum arrive; earlier
                // out-of-range values are clamped when read.
                if ( this.Created )
                {
                    if ( value > this.Maximum || value < this.Minimum )
						throw new ArgumentOutOfRangeException( StringResources.GetString("LE_ArgumentOutOfRangeException_106"), StringResources.GetString("LE_ArgumentOutOfRangeException_107") );
                }

                // The field is written before invalidation and notification so that painting and
                // listeners already see the new value.
                this.val = value;
                this.ControlUIElement.Invalidate();

                this.NotifyPropChange(ProgressBarPropertyIds.Value);

                // Raised after the property change notification, only when the value actually
                // changed.
                this.OnValueChanged(EventArgs.Empty);
			}
		}



		/// <summary>
		/// Returns or sets the base appearance settings for the progress bar
		/// </summary>
		[LocalizedDescription("LD_UltraProgressBar_P_Appearance")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), LocalizedCategory("LC_Appearance")]
		public Infragistics.Win.AppearanceBase Appearance
		{
			get
			{
                // The holder is created lazily on first read so an unused appearance costs
                // nothing, and the change handler is attached at that point.
                if ( this.appearanceHolder == null)
				{
					this.appearanceHolder = new AppearanceHolder();
					// hook up the AppearanceHolder to the Collection in case it already contains appearances from multiple roles
					this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler; 
				}

                // put the collection back in the appearance holder in case it was set to null to turn off inheritance
                // 
                this.appearanceHolder.Collection = this.cachedAppearances;
				// Reading this property therefore always yields an appearance object and creates
				// the holder as a side effect.
				return this.appearanceHolder.Appearance;
			}
			set
			{
                // Assigns when there is no holder yet, when the holder has no appearance, or when
                // a different appearance is given; reassigning the same instance does nothing.
                if (this.appearanceHolder == null || !this.appearanceHolder.HasAppearance || value != this.appearanceHolder.Appearance)
				{
                    if (this.appearanceHolder == null)
					{
						this.appearanceHolder = new AppearanceHolder();
						// hook up the AppearanceHolder to the Collection in case it already contains appearances from multiple roles
						this.appearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler; 
					}
                    // put the collection back in the appearance holder in case it was set to null to turn off inheritance
                    // 
                    this.appearanceHolder.Collection = this.cachedAppearances;
                    // The collection is set before the appearance so the holder can resolve it
                    // against the shared collection.
                    this.appearanceHolder.Appearance = value;

                    this.ControlUIElement.Invalidate();
					this.NotifyPropChange(ProgressBarPropertyIds.Appearance);
				}
			}
		}

		/// <summary>
		/// Determines whether the Appearance has been set
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool HasAppearance
		{
			// Checks the field first so asking does not create a holder the way the Appearance
			// getter would.
			get { return this.appearanceHolder != null && this.appearanceHolder.HasAppearance; }
		}


		/// <summary>
		/// Resets the Appearance of the object. Appearance will ignore all property settings.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetAppearance()
		{
			if (this.HasAppearance)
			{
				
				// Clears the holder's appearance; the holder object and its change subscription
				// stay in place.
				this.appearanceHolder.Reset();

				this.ControlUIElement.Invalidate();
				this.NotifyPropChange(ProgressBarPropertyIds.Appearance);
			}
		}
		
		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeAppearance()
		{
			// Serialized only when a holder exists, has an appearance and that appearance reports
			// something worth writing.
			return this.HasAppearance && this.appearanceHolder.ShouldSerialize();
		}

        /// <summary>
        /// Returns or sets the base appearance settings for the fill section which indicates the amount complete
        /// </summary>
        [LocalizedDescription("LD_UltraProgressBar_P_FillAppearance")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content), LocalizedCategory("LC_Appearance")]
        public Infragistics.Win.AppearanceBase FillAppearance
        {
            get
            {
                // Same lazy creation and subscription as the base appearance, using its own
                // holder.
                if ( this.fillAppearanceHolder == null)
                {
                    this.fillAppearanceHolder = new AppearanceHolder();
                    // hook up the AppearanceHolder to the Collection in case it already contains appearances from multiple roles
                    this.fillAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler; 
                }

                // put the collection back in the appearance holder in case it was set to null to turn off inheritance
                // 
                this.fillAppearanceHolder.Collection = this.cachedAppearances;
                return this.fillAppearanceHolder.Appearance;
            }
            set
            {
                // Same assignment rule as Appearance: missing holder, no appearance, or a
                // different instance.
                if (this.fillAppearanceHolder == null || !this.fillAppearanceHolder.HasAppearance || value != this.fillAppearanceHolder.Appearance)
                {
                    if (this.fillAppearanceHolder == null)
                    {
                        this.fillAppearanceHolder = new AppearanceHolder();
                        // hook up the AppearanceHolder to the Collection in case it already contains appearances from multiple roles
                        this.fillAppearanceHolder.SubObjectPropChanged += this.SubObjectPropChangeHandler; 
                    }
                    // put the collection back in the appearance holder in case it was set to null to turn off inheritance
                    // 
                    this.fillAppearanceHolder.Collection = this.cachedAppearances;
                    this.fillAppearanceHolder.Appearance = value;

                    this.ControlUIElement.Invalidate();
                    this.NotifyPropChange(ProgressBarPropertyIds.FillAppearance);
                }
            }
        }

        /// <summary>
        /// Determines whether the FillAppearance has been set
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public bool HasFillAppearance
        {
            // Reads the field directly, so calling it never creates the fill holder.
            get { return this.fillAppearanceHolder != null && this.fillAppearanceHolder.HasAppearance; }
        }


        /// <summary>
        /// Resets the FillAppearance of the object. Appearance will ignore all property settings.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetFillAppearance()
        {
            if (this.HasFillAppearance)
            {
				
                // Resets the fill holder only when it has an appearance; otherwise there is
                // nothing to clear and no notification is sent.
                this.fillAppearanceHolder.Reset();

                this.ControlUIElement.Invalidate();
                this.NotifyPropChange(ProgressBarPropertyIds.FillAppearance);
            }
        }
		
        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeFillAppearance()
        {
            // Keeps FillAppearance out of designer code unless it has been set and has content to
            // write.
            return this.HasFillAppearance && this.fillAppearanceHolder.ShouldSerialize();
        }

		/// <summary>
		/// Lazily created shared collection; the editor's percent settings are pointed at the same
		/// instance when the editor is first built.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraProgressBar_P_Appearances")]
		public AppearancesCollection Appearances
		{
			get
			{
                // The collection is created with a null argument and hooked to the common change
                // handler so edits in it repaint the control.
                if ( null == this.cachedAppearances )
				{
					this.cachedAppearances = new AppearancesCollection( null );
					((SubObjectBase)this.cachedAppearances).SubObjectPropChanged += this.SubObjectPropChangeHandler;
				}

				return this.cachedAppearances;
			}
		}
        
		[EditorBrowsable(EditorBrowsableState.Never)]
		protected bool ShouldSerializeAppearances()
		{
			// Empty or never-created collections are not written to designer code.
			return null != this.cachedAppearances && this.cachedAppearances.Count > 0;
		}

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public virtual void ResetAppearances()
		{
			if ( null != this.cachedAppearances )
			{
				// Clearing keeps the same collection instance, so holders and percent settings
				// referencing it stay attached.
				this.cachedAppearances.Clear();
				this.ControlUIElement.Invalidate();
				this.NotifyPropChange(ProgressBarPropertyIds.Appearances);
			}
		}
		#endregion Appearances


		#region UIElement
		/// <summary>Returns the UI Element (<see cref="Infragistics.Win.UIElement"/>) associated with the progress bar.</summary>
		/// <remarks>
		///	<p class="body">The 'UIElement' property returns the top level UI Element that
		///	this progress bar has created and is displaying as part of its user interface representation. This element, provided by the progress bar, serves as
		///	a container for all other elements that the progress bar includes as part of its user interface. This property is used to get a reference to the UI Element object which
		///	determines the progress bar appearance and acts as a container for other UI Elements that make up the progress bar's overall display.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraProgressBar_P_UIElement")]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ProgressBarControlUIElement UIElement 
		{
			// Cast is safe within this class because ControlUIElement only ever creates
			// ProgressBarControlUIElement.
			get { return (ProgressBarControlUIElement)this.ControlUIElement; }
		}
		#endregion UIElement


		#region SubObjectPropChanged
		
		/// <summary>
		/// Used for notifications when appearances or subobject properties change.
		/// </summary>
		private SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				// Built once and reused, so the instance removed in Dispose matches the one added
				// to each holder.
				if (null == this.subPropChanged)
					this.subPropChanged = new SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );

				return this.subPropChanged;
			}
		}

        /// <summary>
        /// Gets or sets the format string to be applied to the percent value in the text that can be displayed over
        /// the progress bar. When a number is larger than one hundred it will be capped at 100%
        /// </summary>
        [DefaultValue(DEFAULT_PERCENT_FORMAT)]
        [LocalizedDescription("LD_UltraProgressBar_P_PercentFormat")]
        [LocalizedCategory("LC_Appearance")]
        public string PercentFormat
        {
            get
            {
                return this.percentFormat;
            }
            set
            {
                // Null is stored as an empty string; FormatText treats an empty format as P0.
                if (value == null)
                    value = "";

                if (this.percentFormat == value)
                    return;

                this.percentFormat = value;

                // Only the label uses this format, so no repaint is needed while the label is
                // hidden.
                if (this.TextVisible)
                    base.Invalidate();

                this.NotifyPropChange(ProgressBarPropertyIds.PercentFormat);
            }
        } // PercentFormat

		/// <summary>
		/// Returns/sets the text that appears as the progress label when set
		/// </summary>
		[LocalizedDescription("LD_UltraProgressBar_P_Text")]
		[LocalizedCategory("LC_Appearance")]
		public override string Text
		{
			// The label is kept in the editor rather than in the base Control text; the
			// constructor sets it to the formatted-percent token.
			get{ return this.ProgressEditor.Label; }
			set
			{
                // Equal text returns early, so no repaint or notification for an unchanged label.
                if (this.Text == value)
                    return;

				this.ProgressEditor.Label = value;

                this.ControlUIElement.Invalidate();
                this.NotifyPropChange(ProgressBarPropertyIds.Text);
			}
		}
				
		/// <summary>
		/// Returns/sets the base amount that the value will change by when PerformStep is called
		/// </summary>
		[LocalizedDescription("LD_UltraProgressBar_P_Step")]
		[DefaultValue(DEFAULT_STEP)]
		[LocalizedCategory("LC_Behavior")]
		public int Step 
		{
			// Step only affects later PerformStep calls, so changing it neither repaints nor
			// notifies.
			get { return this.stepSize; }
			set { this.stepSize = value; }
		}
						
        /// <summary>
        /// Determines whether the progress bar is segmented or continuous
        /// </summary>
        [LocalizedDescription("LD_UltraProgressBar_P_Style")]
        [LocalizedCategory("LC_Appearance")]
        [DefaultValue(DefaultStyle)]
        public ProgressBarStyle Style
        {
            // The style lives on the editor, which the painting path reads through
            // IProgressBarInfo.Style.
            get { return this.ProgressEditor.Style; }
            set
            {
                if (value == this.Style)
                    return;

                // Unknown numeric values of ProgressBarStyle are rejected before they reach the
                // editor.
                if (Enum.IsDefined(typeof(ProgressBarStyle), value) == false)
                {
                    throw new InvalidEnumArgumentException("value", (int)value, typeof(ProgressBarStyle));
                }

                this.ProgressEditor.Style = value;
                this.Invalidate();
                
                this.NotifyPropChange(ProgressBarPropertyIds.Style);
            }
        }
		#endregion SubObjectPropChanged

		/// <summary>
		/// Exposes the protected DesignMode flag to other types in this assembly.
		/// </summary>
		internal bool IsDesignMode { get { return this.DesignMode; } }

        /// <summary>
        /// Returns/sets an object that implements the IFormatProvider interface, which will be used to convert the
        /// Minimum, Maximum, and Value numbers to text if the Label is set to use one of the following Label Substitution Tokens: [Formatted], [FormattedRemaining],
        /// [Remaining], [Completed], [Minimum], [Maximum], [Value], or [Range]
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IFormatProvider FormatInfo
        {
            get
            {
                return this.formatProvider;
            }
            set
            {
                // Reference comparison; assigning the same provider object again does nothing.
                if (this.formatProvider == value)
                    return;

                this.formatProvider = value;

                // Every numeric token in the label depends on this provider, so the control is
                // repainted.
                this.ControlUIElement.Invalidate();

                this.NotifyPropChange(ProgressBarPropertyIds.FormatInfo);
            }
        }                

		/// <summary>
		/// Returns/sets the width of other segments of the progress bar when the Style is set to Segmented
		/// </summary>
		[DefaultValue(DefaultSegmentWidth)]
		[LocalizedDescription("LD_UltraProgressBar_P_SegmentWidth")]
		[LocalizedCategory("LC_Appearance")]
		public int SegmentWidth
		{
			// Stored in the editor; the default of -1 is defined in DefaultSegmentWidth.
			get { return this.ProgressEditor.SegmentWidth; }
			set
			{
				if (this.SegmentWidth == value)
					return;

				// Applied whatever the Style; the width only shows when the bar is drawn
				// segmented.
				this.ProgressEditor.SegmentWidth = value;
                this.ControlUIElement.Invalidate();
                this.NotifyPropChange(ProgressBarPropertyIds.SegmentWidth);
			}
		}


        /// <summary>
        /// This collection of PercentSettings is used to apply different appearances based on the value the progress bar is at.
        /// Note: this collection will not be used for the Fill Appearance; you can add multiple appearances and specify different fills for each appearances, but the FillAppearance will always override the appearance added here.
        /// </summary>
        [Category("Appearance")]
        [Description("A collection of value based appearances")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public PercentSettingsCollection PercentSettings
        {
            get
            {
                // Reading this creates the editor, and with it the shared Appearances collection.
                return this.ProgressEditor.PercentSettings;
            }
        }
        
		/// <summary>
        /// A helper method for determining whether the <see cref="PercentSettings"/> property should be serialized
        /// </summary>
        /// <returns>True if the PercentSettings property should be serialized, False otherwise</returns>
        protected bool ShouldSerializePercentSettings()
        {
            // Checks the editor field first so the serializer's query does not create the editor
            // just to find an empty collection.
            return this.progressEditor != null && this.PercentSettings.Count > 0;
        }

        /// <summary>
        /// Resets the PercentSettings collection, and removes any settings
        /// </summary>
        public void ResetPercentSettings()
        {
            // Clears only when the editor exists and the collection has items.
            if (this.ShouldSerializePercentSettings())
                this.PercentSettings.Clear();
        }

		#region OnSubObjectPropChanged

		private void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			// Any nested change repaints first, whatever its source.
			this.ControlUIElement.Invalidate();
			
			// Sources are matched in order (base appearance, fill appearance, shared collection,
			// percent settings) and the first match decides which property id is reported.
			if ( this.HasAppearance && propChange.Source == this.appearanceHolder.RootAppearance )
			{
				// Notify the control's listeners that the 'Appearance' property has changed
				this.NotifyPropChange( ProgressBarPropertyIds.Appearance, propChange );
				return;
			}
			else if ( this.HasFillAppearance && propChange.Source == this.fillAppearanceHolder.RootAppearance )
			{
				// Notify the control's listeners that the 'FillAppearance' property has changed
				this.NotifyPropChange( ProgressBarPropertyIds.FillAppearance, propChange );
				return;
			}
			else if ( null != this.cachedAppearances && propChange.Source == this.cachedAppearances ) 
			{
				// Notify the control's listeners that the 'Appearances' property has changed
				this.NotifyPropChange( ProgressBarPropertyIds.Appearances, propChange );
				return;
			}
            else if (this.progressEditor != null && this.progressEditor.PercentSettings == propChange.Source )
            {
                this.NotifyPropChange(ProgressBarPropertyIds.PercentSettings, propChange);
                return;
            }           
		}
		#endregion OnSubObjectPropChanged

		#region Methods

        /// <summary>
        /// Increments the progress bar as if the step button was clicked on it.
        /// </summary>
        public void PerformStep()
        {
            // Starts from the raw field, adds the step and clamps to the range before going
            // through the Value setter; with a value of 95, Step 10 and Maximum 100 the result is
            // 100, and a later step leaves it at 100 so no event fires.
            this.Value = Math.Max(Math.Min(this.val + this.stepSize, this.Maximum), this.Minimum);
        }
        /// <summary>
        /// Increases the value by the specified amount
        /// </summary>
        /// <param name="amount">Specifies the amount to increase the value by</param>
        public void IncrementValue(int amount)
        {
            // Same clamping as PerformStep with a caller-supplied amount; from 5 with amount -20
            // and Minimum 0 the value becomes 0.
            this.Value = Math.Max(Math.Min(this.val + amount, this.Maximum), this.Minimum);
        }
        /// <summary>
        /// Returns a text string representing the percentage complete based on the Maximum, Minimum, and Value properties. Also performs 
        /// replacement of IFormatProvider based token strings described on the IProgressBarInfo.Label property description
        /// </summary>
        /// <param name="ctrl">An object implementing IProgressBarInfo whose Minimum, Maximum, Value, and LabelImplementation.FormatProvider will be 
        /// used to construct the text return string</param>
        /// <param name="label">A string that will be used instead of the control's Label setting for generating the text string</param>
        /// <returns></returns>
        public static string FormatText(IProgressBarInfo ctrl, string label)
        {            
            // A null source or a hidden label both give an empty string, so callers can draw the
            // result without further checks.
            if (ctrl == null)
                return "";

            if (ctrl.ShowLabel == false)
                return "";

            // A non-null label argument replaces the source's own Label; an empty string is used
            // as given.
            string result = label == null ? ctrl.Label : label;

            // Setup needed decimals types to avoid type conversions during calculations
            decimal range = ctrl.Maximum - ctrl.Minimum;
            // With Minimum 0, Maximum 200 and Value 50, range is 200, valueDiff is 50, percent is
            // 0.25 and percentRemaining is 0.75.
            decimal valueDiff = ctrl.Value - ctrl.Minimum;
            // A zero range (Minimum equal to Maximum) yields 0 percent instead of dividing by
            // zero, so the remaining fraction becomes 1.
            decimal percent = (range == 0) ? 0 : (valueDiff) / range;
            decimal percentRemaining = 1 - percent;

            StringBuilder bld = new StringBuilder(result);

            // Do regular replacements of tokens
            bld.Replace(UltraProgressBar.LABEL_AMOUNT_COMPLETED, (ctrl.Value - (ctrl.Minimum)).ToString(ctrl.FormatInfo));
            bld.Replace(UltraProgressBar.LABEL_AMOUNT_REMAINING, (ctrl.Maximum - (ctrl.Value)).ToString(ctrl.FormatInfo));
            
            // A null or empty PercentFormat falls back to P0, which multiplies the fraction by 100
            // and shows no decimals.
            string percentFormat = (ctrl.PercentFormat == null || ctrl.PercentFormat.Length == 0) ? DEFAULT_PERCENT_FORMAT : ctrl.PercentFormat;
            try
            {
                // An invalid custom format throws FormatException from ToString; the catch retries
                // with P0 so the label is still produced.
                bld.Replace(UltraProgressBar.LABEL_FORMATTED, percent.ToString(percentFormat, ctrl.FormatInfo));
            }
            catch (FormatException)
            {
                bld.Replace(UltraProgressBar.LABEL_FORMATTED, percent.ToString(UltraProgressBar.DEFAULT_PERCENT_FORMAT, ctrl.FormatInfo));                
            }

            try
            {
                // Same fallback for the remaining fraction, which would show 75 % in the example.
                bld.Replace(UltraProgressBar.LABEL_FORMATTED_REMAINING, percentRemaining.ToString(percentFormat, ctrl.FormatInfo));
            }
            catch (FormatException)
            {
                bld.Replace(UltraProgressBar.LABEL_FORMATTED_REMAINING, percentRemaining.ToString(UltraProgressBar.DEFAULT_PERCENT_FORMAT, ctrl.FormatInfo));
            }
            bld.Replace(UltraProgressBar.LABEL_RANGE, (ctrl.Maximum - (ctrl.Minimum)).ToString(ctrl.FormatInfo));
            bld.Replace(UltraProgressBar.LABEL_VALUE, (ctrl.Value).ToString(ctrl.FormatInfo));
            bld.Replace(UltraProgressBar.LABEL_MINIMUM, (ctrl.Minimum).ToString(ctrl.FormatInfo));
            bld.Replace(UltraProgressBar.LABEL_MAXIMUM, (ctrl.Maximum).ToString(ctrl.FormatInfo));
            // The plain percent tokens truncate rather than round: 0.256 gives 25 for [Percent],
            // while 0.744 gives 74 for [RemainingPercent], so the pair may not add up to 100.
            int percentCompleted = (int)(100 * percent);
            bld.Replace(UltraProgressBar.LABEL_PERCENT_COMPLETED, (percentCompleted).ToString(ctrl.FormatInfo));
            int percentRemainingNum = (int)(100 * percentRemaining);
            bld.Replace(UltraProgressBar.LABEL_PERCENT_REMAINING, (percentRemainingNum).ToString(ctrl.FormatInfo));
            
            result = bld.ToString();

            return result;            
        }
        /// <summary>
        /// This method is used by the control UIElement to resolve fill appearance, however, the fill appearance should not
        /// be resolved this way. This method calls the regular ResolveAppearance, and merges any fill appearances that have been bey set
        /// directly through the FillAppearance property or one of the PercentSetting's FillAppearances.
        /// </summary>        
        /// <param name="progressInfo">Must implement the IProgressBarInfo interface. An object to query progress settings from</param>
        /// <param name="appearance">An AppearanceData struct to resolve appearance details into</param>        
        /// <param name="requestedProps">A bitwise flag to indicate which properties are desired to be resolved</param>
        public static void ResolveFillAppearance(IProgressBarInfo progressInfo, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // A null source throws here, unlike FormatText, which returns an empty string.
            if (progressInfo == null)
                throw new ArgumentNullException(StringResources.GetString("LE_ArgumentNullException_108"));

            // Save these off and exclude this from fill appearance so it doesn't get resolved twice because  
            // those properties aren't on fill appearances.
            // 
            AppearancePropFlags fontProps = AppearancePropFlags.FontName | AppearancePropFlags.TextHAlign
                | AppearancePropFlags.TextVAlign | AppearancePropFlags.FontBold | AppearancePropFlags.FontItalic
                | AppearancePropFlags.FontUnderline | AppearancePropFlags.FontStrikeout | AppearancePropFlags.FontSize
                | AppearancePropFlags.TextTrimming;

			// Clearing these bits from the caller's flags means the fill merges below never touch
			// font or alignment values.
			requestedProps &= ~fontProps;
            // The base resolver receives only the local font flags, so it fills in fonts and text
            // alignment (including its centre and middle defaults) without setting base colours
            // into the fill.
            progressInfo.ResolveAppearance(ref appearance, ref fontProps);
            
            if (progressInfo is IProgressBarInfoEx)
            {
                PercentSettingsCollection percentSettings = ((IProgressBarInfoEx)progressInfo).PercentSettings;
                if (percentSettings != null)
                {                    
                    // Setup needed decimals types to avoid type conversions during calculations
                    decimal range = progressInfo.Maximum - progressInfo.Minimum;
                    // Percent is the completed share on a 0 to 100 scale; Minimum 0, Maximum 50
                    // and Value 20 give 40, with a zero range giving 0.
                    decimal percent = (range == 0) ? 0 : (progressInfo.Value - progressInfo.Minimum) / range;
                    percent *= 100;

                    // Grab a PercentSetting if it exists, and determine if it has a fillAppearance set
                    PercentSetting percentSetting = percentSettings[percent];
                    if (percentSetting != null && percentSetting.HasFillAppearance)
                    {
                        // The percent setting's fill is merged before the control's own
                        // FillAppearance.
                        AppearanceData.MergeAppearance(ref appearance, percentSetting.FillAppearance.Data, ref requestedProps);
                    }
                }
            }
            // A FillAppearance setting overrides any of those properties set on PercentSetting FillAppearances
            if (progressInfo.FillAppearance != null)
            {
                AppearanceData.MergeAppearance(ref appearance, progressInfo.FillAppearance.Data, ref requestedProps);
            }

            // After all merges, a requested but still unset back colour defaults to the system
            // highlight colour and its bit is cleared so later resolvers leave it alone.
            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor)
				&& (0 != (AppearancePropFlags.BackColor & requestedProps)))
			{
				appearance.BackColor = SystemColors.Highlight;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			// The fill text colour defaults to the highlight text colour, pairing with the
			// highlight back colour above.
			if (!appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor) 
				&& (0 != (AppearancePropFlags.ForeColor & requestedProps)))
			{
				appearance.ForeColor = SystemColors.HighlightText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}            
        }
        /// <summary>
        /// This method is used by the control UIElement to resolve it's appearance. It does not resolve fill appearance.
        /// </summary>                
        /// <param name="progressInfo">Must implement the IProgressBarInfo interface. An object to query progress settings from</param>
        /// <param name="appearance">An AppearanceData struct to resolve appearance details into</param>        
        /// <param name="requestedProps">A bitwise flag to indicate which properties are desired to be resolved</param>
        public static void ResolveAppearance(IProgressBarInfo progressInfo, ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            if (progressInfo == null)
                throw new ArgumentNullException(StringResources.GetString("LE_ArgumentNullException_108"));

            // Percent-based appearances apply only to sources that also implement
            // IProgressBarInfoEx; plain IProgressBarInfo sources skip straight to their
            // Appearance.
            if (progressInfo is IProgressBarInfoEx)
            {                
                PercentSettingsCollection percentSettings = ((IProgressBarInfoEx)progressInfo).PercentSettings;
                if (percentSettings != null)
                {
                    // Setup needed decimals types to avoid type conversions during calculations
                    decimal range = progressInfo.Maximum - progressInfo.Minimum;
                    // Same 0 to 100 percentage as in ResolveFillAppearance, with a zero range
                    // counting as 0.
                    decimal percent = (range == 0) ? 0 : (progressInfo.Value - progressInfo.Minimum) / range;
                    percent *= 100;

                    // Grab a PercentSetting if it exists, and determine if it has an appearance set
                    PercentSetting percentSetting = percentSettings[percent];
                    if (percentSetting != null && percentSetting.HasAppearance)
                    {
                        // The percent setting's appearance is merged before the control's
                        // Appearance.
                        AppearanceData.MergeAppearance(ref appearance, percentSetting.Appearance.Data, ref requestedProps);
                    }
                }
            }

            if (progressInfo.Appearance != null)
                AppearanceData.MergeAppearance(ref appearance, progressInfo.Appearance.Data, ref requestedProps);

            // Each block below fills one requested and still unset property with a system default
            // and clears its bit, so the resolved data always carries a value for every requested
            // property it covers.
            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor)
                && (0 != (AppearancePropFlags.BackColor & requestedProps)))
            {
                appearance.BackColor = SystemColors.Control;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }

            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor)
                && (0 != (AppearancePropFlags.ForeColor & requestedProps)))
            {
                appearance.ForeColor = SystemColors.ControlText;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }

            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor3DBase)
                && (0 != (AppearancePropFlags.BorderColor3DBase & requestedProps)))
            {
                appearance.BorderColor3DBase = SystemColors.Control;
                requestedProps &= ~AppearancePropFlags.BorderColor3DBase;
            }

            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor)
                && (0 != (AppearancePropFlags.BorderColor & requestedProps)))
            {
                appearance.BorderColor = SystemColors.WindowFrame;
                requestedProps &= ~AppearancePropFlags.BorderColor;
            }

            // Text defaults to centred both ways with no trimming, which places the label in the
            // middle of the bar.
            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.TextHAlign)
                && (0 != (AppearancePropFlags.TextHAlign & requestedProps)))
            {
                appearance.TextHAlign = HAlign.Center;
                requestedProps &= ~AppearancePropFlags.TextHAlign;
            }

            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.TextVAlign)
                && (0 != (AppearancePropFlags.TextVAlign & requestedProps)))
            {
                appearance.TextVAlign = VAlign.Middle;
                requestedProps &= ~AppearancePropFlags.TextVAlign;
            }

            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.TextTrimming)
                && (0 != (AppearancePropFlags.TextTrimming & requestedProps)))
            {
                appearance.TextTrimming = TextTrimming.None;
                requestedProps &= ~AppearancePropFlags.TextTrimming;
            }
        }
        /// <summary>
        /// Member that we can override to modify ResolveFillAppearance, but still have the default behavior
        /// Simply calls the static implementation of this method
        /// </summary>
        /// <param name="appearance"></param>
        /// <param name="requestedProps"></param>
        public virtual void ResolveFillAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // The explicit IProgressBarInfo implementations below call the static method directly,
            // so an override here is reached only by callers using this virtual member.
            UltraProgressBar.ResolveFillAppearance(this, ref appearance, ref requestedProps);
        } // ResolveFillAppearance

        /// <summary>
        /// Member that we can override to modify ResolveAppearance, but still have the default behavior
        /// Simply calls the static implementation of this method
        /// </summary>
        /// <param name="appearance"></param>
        /// <param name="requestedProps"></param>
        public virtual void ResolveAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // Same arrangement as the fill resolver: the interface path bypasses this virtual
            // member.
            UltraProgressBar.ResolveAppearance(this, ref appearance, ref requestedProps);
        }
		#endregion Methods

		#region Events

		// Events
		/// <summary>
		/// Occurs when the Value property is set
		/// </summary>
		[LocalizedDescription("LD_UltraProgressBar_E_ValueChanged")]
		public event System.EventHandler ValueChanged;

		/// <summary>
		/// Raises the ValueChanged event
		/// </summary>
		/// <param name="e">EventArgs instance</param>
		protected virtual void OnValueChanged( System.EventArgs e )
		{
    		// No subscribers means no call; the Value setter has already notified property
    		// listeners by this point.
    		if (this.ValueChanged == null)
				return;

			try 
			{
				this.ValueChanged( this, e );
			}
			catch (Exception)
			{
				throw;
			}
		}
		#endregion Events

        #region BackColor
        /// <summary>
        /// BackColor only identifies the color of the background around the progress area or above the label when visible.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override System.Drawing.Color BackColor
        {
            // Hidden from the designer and editor browsing; drawn colours come from Appearance and
            // the resolvers, so this only forwards to the base control.
            get
            {
                return base.BackColor;
            }
            set
            {
                base.BackColor = value;
            }
        }
        #endregion BackColor

        #region BackgroundImage
        /// <summary>
        /// Gets or sets background image
        /// </summary>
        /// <returns></returns>
        /// <value>Image</value>
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override Image BackgroundImage
        {
            // Hidden like BackColor and simply forwards to the base control.
            get
            {
                return base.BackgroundImage;
            }
            set
            {
                base.BackgroundImage = value;
            }
        }
        #endregion BackgroundImage

        #region Font
        /// <summary>
        /// Hidden from browsing; label fonts come from the resolved Appearance through the font
        /// flags in ResolveFillAppearance.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override System.Drawing.Font Font
        {
            get
            {
                return base.Font;
            }
            set
            {
                base.Font = value;
            }
        }
        #endregion Font

        #region ForeColor
        /// <summary>
        /// Hidden and forwarded; the label colour is resolved from Appearance or falls back to
        /// system colours.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override System.Drawing.Color ForeColor
        {
            get
            {
                return base.ForeColor;
            }
            set
            {
                base.ForeColor = value;
            }
        }
        #endregion ForeColor

        /// <summary>
        /// Cursor property
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override System.Windows.Forms.Cursor Cursor
        {
            // Hidden from the designer and forwarded unchanged to the base control.
            get
            {
                return base.Cursor;
            }
            set
            {
                base.Cursor = value;
            }
        }

        /// <summary>
        /// The default value of false matches the constructor, which turns TabStop off.
        /// </summary>
        [DefaultValue(false)]
        public bool TabStop
        {
            get { return base.TabStop; }
            set { base.TabStop = value; }
        }

        // Override the DefaultImeMode so it does not default to IME anymore.
        // This is a known dotnet issue where that property will never return
        // ImeMode.NoControl.
        //
        protected override ImeMode DefaultImeMode
        {
            // Input method editing is disabled by default since the control takes no text input.
            get { return ImeMode.Disable; }
        }


		#region Dispose

		/// <summary>
		/// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
		/// </summary>
        protected override void Dispose( bool disposing ) 
		{
			// Managed members are released only on an explicit dispose; the base class is always
			// called afterwards.
			if ( disposing )
			{
				// dispose of the ui element
				if ( null != this.progressBarControl )
				{
					// Dispose the root UI element and drop the reference.
					this.progressBarControl.Dispose();
					this.progressBarControl = null;
				}

				// release the appearance holder
				if ( null != this.appearanceHolder )
				{
					// The same cached handler instance added in the Appearance getter is removed
					// before the holder is reset and dropped.
					this.appearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
					this.appearanceHolder.Reset();
					this.appearanceHolder = null;					
				}

                // release the fill appearance holder
                if ( null != this.fillAppearanceHolder )
                {
                    // The fill holder is unhooked and reset in the same way.
                    this.fillAppearanceHolder.SubObjectPropChanged -= this.SubObjectPropChangeHandler;
                    this.fillAppearanceHolder.Reset();
                    this.fillAppearanceHolder = null;					
                }

				// Release the license instance so we have the chance to check out the license again, 
				// perhaps at a later time
				//
				if ( null != this.license )
				{
                    ((License)this.license).Dispose();
					// The license obtained in the constructor is disposed and cleared, so the
					// License accessor returns null afterwards.
					this.license = null;
				}

				
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Returns an instance of ControlUIElementBase to be used by this control.
		/// </summary>
		/// <returns></returns>
		protected override ControlUIElementBase ControlUIElement
		{
			get
			{
                // Created on first access with this control as its owner; every setter that
                // invalidates goes through here.
                if (null == this.progressBarControl)
                    this.progressBarControl = new ProgressBarControlUIElement(this);

                return progressBarControl;
			}
		}
		#endregion Dispose


        /// <summary>
        /// Notifies the control when a property changes on an associated object.
        /// </summary>
        /// <param name="e">Event arguments for the property change event.</param>
        protected override void OnPropertyChanged(Infragistics.Win.PropertyChangedEventArgs e)
        {
            // Border style resolution depends on SupportThemes, so a change to it dirties the
            // child elements and their layout is recalculated.
            if (e.ChangeInfo.PropId is UltraControlPropIds && UltraControlPropIds.SupportThemes == (UltraControlPropIds)e.ChangeInfo.PropId)
            {
                this.ControlUIElement.DirtyChildElements();
            }

            base.OnPropertyChanged(e);
        }

        #region Private Implementations
        #region IProgressBarInfo
        /// <summary>
        /// The interface members below expose the control's state to the static formatting and
        /// resolving helpers and to the UI elements.
        /// </summary>
        AppearanceBase IProgressBarInfo.Appearance
        {
            get
            {
                return this.Appearance;
            }
        }
        AppearanceBase IProgressBarInfo.FillAppearance
        {
            get
            {
                return this.FillAppearance;
            }
        }
        int IProgressBarInfo.Minimum
        {
            get
            {
                return this.Minimum;                
            }
        }
        int IProgressBarInfo.Maximum
        {
            get
            {
                return this.Maximum;                
            }
        }
        /// <summary>
        /// Goes through the clamping getter, so consumers always see a value within range.
        /// </summary>
        int IProgressBarInfo.Value
        {
            get
            {
                return this.Value;                
            }
        }
        string IProgressBarInfo.Label
        {
            get
            {
                return this.Text;
            }
        }

        bool IProgressBarInfo.ShowLabel
        {
            get
            {
                return this.TextVisible;
            }
        }
        Orientation IProgressBarInfo.Orientation
        {
            get
            {
                return this.Orientation;               
            }
        }

        UIElementBorderStyle IProgressBarInfo.BorderStyle
        {
            get
            {
                // Hands out the resolved style, so consumers never see Default.
                return this.BorderStyleResolved;
            }
        }
        string IProgressBarInfo.PercentFormat
        {
            get
            {
                // Returns the raw field, which may be empty; FormatText substitutes P0 in that
                // case.
                return this.percentFormat;
            }
        }
        ProgressBarStyle IProgressBarInfo.Style
        {
            get
            {
                return this.Style;
            }
        }
        /// <summary>
        /// Calls the static resolver directly rather than the virtual instance member.
        /// </summary>
        void IProgressBarInfo.ResolveAppearance(ref AppearanceData a, ref AppearancePropFlags b)
        {
            UltraProgressBar.ResolveAppearance(this, ref a, ref b);            
        }
        void IProgressBarInfo.ResolveFillAppearance(ref AppearanceData a, ref AppearancePropFlags b)
        {
            UltraProgressBar.ResolveFillAppearance(this, ref a, ref b);
        }
        IFormatProvider IProgressBarInfo.FormatInfo
        {
            get
            {
                // May be null, in which case numbers are formatted with the current culture.
                return this.formatProvider;
            }
        }
		int IProgressBarInfo.SegmentWidth
		{
			get 
			{
				return this.SegmentWidth;
			}
		}
		#endregion IProgressBarInfo
        #region IProgressBarInfoEx
        /// <summary>
        /// Implementing this extended interface is what lets the static resolvers apply
        /// percent-based appearances for this control.
        /// </summary>
        PercentSettingsCollection IProgressBarInfoEx.PercentSettings
        {
            get
            {
                return this.PercentSettings;
            }
        }
        #endregion IProgressBarInfoEx

		#region Editor Fields

		internal ProgressBarEmbeddableOwner ProgressBarOwner
		{
			get
			{
				// The owner wraps this control for the editors and is built once on first use.
				if ( this.editorOwner == null )
					this.editorOwner = new ProgressBarEmbeddableOwner( this );

				return this.editorOwner;
			}
		}
		
		// The progress bar style and other settings that the appearences are 
		// being modified on
		// 
		internal ProgressBarEditor ProgressEditor
		{
			get
			{
				if ( this.progressEditor == null )
				{
					// The editor holds Minimum, Maximum, Label, LabelVisible, Style, SegmentWidth
					// and PercentSettings, so the first read of any of these properties creates
					// it.
					this.progressEditor = new ProgressBarEditor( this.ProgressBarOwner );

					// Changes in percent settings reach OnSubObjectPropChanged, which repaints and
					// reports PercentSettings.
					this.progressEditor.PercentSettings.SubObjectPropChanged += this.SubObjectPropChangeHandler;

					// The reference to this property was being cached but there was no 
					// real reason to cache it. We can instead assign the same instance
					// right now.
					//
					this.progressEditor.PercentSettings.Appearances = this.Appearances;
				}

				return this.progressEditor;
			}
		}

		// Copy of the progress bar editor that the painter can use to draw the progress bar
		// 
		internal ProgressBarEditor ProgressEditorCopy
		{
			get
			{
				if ( this.progressEditorCopy == null )
				{
					// Built once on first access: cloned from the live editor when one exists,
					// otherwise a fresh editor on the same owner, and then reused.
					if (this.progressEditor != null)
						this.progressEditorCopy = this.progressEditor.CloneWithOwner(this.ProgressBarOwner);
					else
						this.progressEditorCopy = new ProgressBarEditor( this.ProgressBarOwner );
				}
				

				return this.progressEditorCopy;
			}
		}

		EmbeddableEditorBase IProvidesEmbeddableEditor.Editor
		{
			// The embeddable editor interface hands out the copy, not the live editor that holds
			// the control's settings.
			get { return this.ProgressEditorCopy; }
		}
		#endregion Editor Fields

		/// <summary>
		/// Live editor, created by ProgressEditor; several property getters check this field so
		/// they do not create it.
		/// </summary>
		private ProgressBarEditor	progressEditor	= null;
		/// <summary>
		/// Copy for painting, created by ProgressEditorCopy.
		/// </summary>
		private ProgressBarEditor	progressEditorCopy	= null;
		/// <summary>
		/// Shared owner passed to both the live editor and its copy.
		/// </summary>
		private ProgressBarEmbeddableOwner editorOwner = null;

		#endregion Private Implementations
	}
}
#pragma warning restore 1591
