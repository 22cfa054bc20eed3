using System;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Layout;
using System.Security.Permissions;
using Infragistics.Shared;
#if _EXPORTER
using AppStyling = Infragistics.Win.AppStyling.Runtime;
#else
using AppStyling = Infragistics.Shared.AppStyling;
#endif


namespace Infragistics.Win.UltraWinProgressBar
{
	/// <summary>
	/// An embeddable editor that renders numeric values as a progress bar.
	/// </summary>
	public class ProgressBarEditor : EmbeddableEditorBase, ICloneable
	{
		#region Fields
			
		private object value = null;
		private int minimum = 0;
		private int maximum = 100;
		private string label = string.Empty;
		private ProgressBarStyle style = ProgressBarStyle.Continuous;
		private bool showLabel = true;

		private AppearanceBase fillAppearance = null;
		private int segmentWidth = -1;
		private PercentSettingsCollection percentSettings = null;
		#endregion Fields
		
		#region Constructor
        /// <summary>
        /// Creates a new instance of the <see cref="ProgressBarEditor"/> class.
        /// </summary>
        public ProgressBarEditor() : base()
		{
		}

		/// <summary>
		/// Creates a new instance of the <see cref="ProgressBarEditor"/> class.
		/// </summary>
		public ProgressBarEditor( EmbeddableEditorOwnerBase defaultOwner ) : base( defaultOwner )
		{
		}

		#endregion Constructor

		#region Methods

			#region CanEditType

		/// <summary>
		/// Returns whether the editor can edit the specified type
		/// </summary>
		/// <param name="type">The type to check against</param>
		/// <returns>True if the editor can edit the type, false it can't</returns>
		public override bool CanEditType( Type type )
		{
			return false;
		}

		#endregion CanEditType 

			#region CanFocus

		/// <summary>
		/// Returns whether the editor can be focused by a direct call to the <see cref="Focus"/> method. 
		/// </summary>
		public override bool CanFocus 
		{ 
			get 
			{
				return false;
			}
		}

		#endregion CanFocus 

			#region CanRenderType
		
		/// <summary>
		/// Returns whether the editor can render the specified type
		/// </summary>
		/// <param name="type">The type to check against</param>
		/// <returns>True if the editor can render the type, false it can't</returns>
		public override bool CanRenderType( Type type )
		{
			if ( null == type || ( false == type.IsValueType && type != typeof(string)))
				return false;

			if ( type == typeof(int) ||
				type == typeof(uint) ||
				type == typeof(long) ||
				type == typeof(ulong) ||
				type == typeof(double) ||
				type == typeof(float) ||
				type == typeof(short) ||
				type == typeof(ushort) ||
				type == typeof(decimal) ||
				type == typeof(byte) ||
				type == typeof(sbyte) )
				return true;
			return false;
		}

		#endregion CanRenderType 
		
			#region CurrentEditText

		/// <summary>
		/// The currently in-edit string
		/// </summary>
		public override string CurrentEditText { get { return null; } }
		#endregion CurrentEditText 
 
			#region Focus

		/// <summary>
		/// Activates the editor in edit mode by giving it the input focus.
		/// </summary>
		/// <returns>True if the activation operation succeeded, false otherwise</returns>
		public override bool Focus()
		{
			return false;
		}

		#endregion Focus 
			
			#region Focused

		/// <summary>
		/// Returns true or false whether the editor currently has focus or not
		/// </summary>
		public override bool Focused { get { return false; } }
		#endregion Focused 

			#region GetEmbeddableElement

		/// <summary>
		/// Returns the element that needs to be put in the tree
		/// </summary>
		/// <param name="parentElement">The parent element.</param>
		/// <param name="owner">The owner providing the data.</param>
		/// <param name="ownerContext">Owner specific context.</param>
		/// <param name="includeEditElements">Whether to include edit elements.</param>
		/// <param name="reserveSpaceForEditElements">Whether to reserve space for edit elements.</param>
		/// <param name="drawOuterBorders">Whether to draw outer borders.</param>
		/// <param name="isToolTip">Whether the element is a tooltip.</param>
		/// <param name="previousElement">The element previously used, which is reused if possible.</param>
		/// <returns>The progress bar element.</returns>
		public override EmbeddableUIElementBase GetEmbeddableElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip, EmbeddableUIElementBase previousElement )
		{
			ProgressBarEmbeddableUIElement progUIElem = null;

			if ( previousElement is ProgressBarEmbeddableUIElement )
				progUIElem = (ProgressBarEmbeddableUIElement)previousElement;

			if ( null == progUIElem )
				progUIElem = new ProgressBarEmbeddableUIElement(parentElement, owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );
			else
				progUIElem.Initialize(owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip );

			return progUIElem;
		}
		#endregion GetEmbeddableElement 
		
			#region GetEmbeddableElementType

		/// <summary>
		/// Returns the element type for this editor
		/// </summary>
		/// <returns>The type of the progress bar element.</returns>
		public override System.Type GetEmbeddableElementType()
		{
			return typeof(Infragistics.Win.UltraWinProgressBar.ProgressBarEmbeddableUIElement);
		}
		#endregion GetEmbeddableElementType	
		
			#region IsInputKey

		/// <summary>
		/// Returns whether a key is used for input by the embeddable editor
		/// </summary>
		/// <param name="keyData">The key to check.</param>
		/// <returns>Always false.</returns>
		public override bool IsInputKey(System.Windows.Forms.Keys keyData)
		{
			return false;
		}
		#endregion Isinputkey	

		#region IsValid

		/// <summary>
		/// Returns whether the editor is valid or not
		/// </summary>
		public override bool IsValid { get { return true; } }
		#endregion IsValid

		#region Value

		/// <summary>
		/// The value stored in the editor
		/// </summary>
		public override object Value 
		{ 
			get{ return this.value; }
			set{ this.value = value; }
		}

		#endregion Value

		#region GetSize

		/// <summary>
		/// Gets the preferred size of the editor when it is issued for display. The un-informed size is calculated using the absolute minimum size of the editor components.
		/// </summary>
		/// <returns>The preferred size of the editor</returns>
		/// <param name="owner">The current owner of the editor</param>
		/// <param name="ownerContext">The context of the owner</param>
		/// <param name="valueOnly">If true, only the size of the editor will be computed</param>
		/// <param name="full">If true, the full size of the editor will be observed, with preferred minimum size and any decoration. Otherwise, the function will return the absolute minimum size</param>
		/// <param name="borders">True if counting the inner borders of the editor</param>
		public override System.Drawing.Size GetSize( EmbeddableEditorOwnerBase owner, object ownerContext, bool valueOnly, bool full, bool borders )
		{
			return Size.Empty;
		}
		#endregion GetSize

			#region InitializeFrom

		/// <summary>
		/// Initializes an instance of the editor from another instance
		/// </summary>
		/// <param name="source">The source editor</param>
		protected override void InitializeFrom( EmbeddableEditorBase source )
		{
			base.InitializeFrom(source);
			
			ProgressBarEditor pSource = source as ProgressBarEditor;

			if ( null != pSource )
			{
				this.minimum		= pSource.minimum;
				this.maximum		= pSource.maximum;
				this.style			= pSource.style;
				this.label			= pSource.label;
				this.showLabel		= pSource.showLabel;
				this.segmentWidth	= pSource.segmentWidth;
				this.fillAppearance	= pSource.fillAppearance;
				this.percentSettings	= pSource.percentSettings;
			}
		}
			#endregion InitializeFrom 
 
		#endregion Methods

		#region Properties

			#region Minimum

		/// <summary>
		/// Gets or sets the minimum value of the progress bar.
		/// </summary>
		/// <remarks>The minimum and maximum values of the progress bar allow the .NET Framework to determine how to progress from the one  value to the next. For example, if the minimum value is 0 and the maximum value is 100, the first value of Value has the appearance of 0 and the last value has the appearance of 100. A middle value would have the appearance of 50.</remarks>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_ProgressBarEditor_P_Minimum")]
		[DefaultValue( 0 )]
		[RefreshProperties( RefreshProperties.All )]
		public int Minimum
		{
			get 
			{ 
				return this.minimum; 
			}
			set 
			{ 
				this.minimum = value; 
			}
		}
		#endregion Minimum

			#region Maximum

		/// <summary>
		/// Gets or sets the maximum value of the progress bar.
		/// </summary>
		/// <remarks>The minimum and maximum values of the progress bar allow the .NET Framework to determine how to progress from the one value to the next. For example, if the minimum value is 0 and the maximum value is 100, the first value of Value will display as 0 and the last value of Value will display as 100. The .NET Framework automatically calculates what values to display need to display based on these two properties.</remarks>
		[RefreshProperties( RefreshProperties.All )]
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_ProgressBarEditor_P_Maximum")]
		[DefaultValue( 100 )]
		public int Maximum
		{
			get 
			{ 
				return this.maximum; 
			}
			set 
			{ 
				this.maximum = value; 
			}
		}
		#endregion Maximum

			#region Style

		/// <summary>
		/// Gets or sets the value that determines how the status indicator normally displays.
		/// </summary>
		/// <remarks><para class="body">Changing the Style property determines how the status indicator is displayed during regular operation. The operational state of the progress bar is not determined by the Style property.</para><para class="note"><b>Note</b>: If animation is turned off, the appearance of the continuous and blocks styles are identical.</para></remarks>
		/// <seealso cref="ProgressBarStyle"/>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_ProgressBarEditor_P_Style")]
		[DefaultValue( ProgressBarStyle.Continuous )]
		public ProgressBarStyle Style
		{
			get 
			{ 
				return this.style; 
			}
			set 
			{ 
				this.style = value; 
			}
		}
		#endregion Style

			#region Label

		/// <summary>
		/// Gets or sets the value to display in the progress indicator.
		/// </summary>
		/// <remarks>
		/// If <see cref="ProgressBarEditor.LabelVisible">LabelVisible</see> is <b>True</b>, the value of 
		/// this property will be displayed over the progress indicator. Setting this to <b>null</b> (<b>Nothing</b> in VB) 
		/// or Empty ("") causes the label to display the result of Value formatted as a percent.
		/// </remarks>
		/// <seealso cref="ProgressBarEditor.LabelVisible"/>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_ProgressBarEditor_P_Label")]
		[DefaultValue("")]
		public string Label
		{
			get 
			{ 
				return this.label; 
			}
			set 
			{ 
				this.label = value; 
			}
		}
		#endregion Label

			#region LabelVisible

		/// <summary>
		/// Gets or sets a value indicating whether a label is visible in the progress bar
		/// </summary>
		/// <remarks>Labels, which show the value of the progress bar, are displayed by default. A separate label control may not be required.</remarks>
		/// <seealso cref="ProgressBarEditor.Label"/>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_ProgressBarEditor_P_LabelVisible")]
		[DefaultValue( true )]
		public bool LabelVisible 
		{ 
			get 
			{ 
				return this.showLabel; 
			} 
			set 
			{ 
				this.showLabel = value; 
			} 
		}
		#endregion LabelVisible

			#region FillAppearance
		/// <exclude />
		public Infragistics.Win.AppearanceBase FillAppearance 
		{ 
			get 
			{
				return this.fillAppearance;
			} 
			set
			{
				this.fillAppearance = value;
			}
		}
		#endregion FillAppearance

			#region SegmentWidth

		/// <summary>
		/// Returns or sets the width of each segment when <see cref="ProgressBarEditor.Style"/> is 
		/// set to <b>Blocks</b> or <b>Solid</b>.
		/// </summary>
		/// <remarks>
		/// <p class="body">The whitespace between each block is determined by the AntiAliasing property of the control.
		/// When AntiAliasing is set to true, the space between each block is one pixel, since gradients are providing
		/// a visual separation between the blocks. When AntiAliasing is turned off, the space
		/// between each block will be calculated as roughly 10% of the segmentWidth.</p>
		/// </remarks>
		public int SegmentWidth
		{
			get
			{
				return this.segmentWidth;
			}
			set
			{
				this.segmentWidth = value;
			}
		}

		#endregion SegmentWidth

			#region PercentSettings

		/// <summary>
		/// Returns the collection of percent settings used by the editor.
		/// </summary>
		public PercentSettingsCollection PercentSettings
		{
			get
			{
				if ( this.percentSettings == null )
					this.percentSettings = new PercentSettingsCollection();

				return this.percentSettings;
			}
		}

		#endregion PercentSettings

	
		#endregion Properties

		#region IClonable Interface
		object ICloneable.Clone()
		{ 
			ProgressBarEditor clone = new ProgressBarEditor();

			clone.InitializeFrom( this );
			
			return clone; 
		}
		#endregion	

		#region CloneWithOwner
		/// <summary>
		/// Returns a clone of the object, with the Owner set to the value passed in.
		/// </summary>
		/// <param name="defaultOwner">The owner of the clone.</param>
		/// <returns>A new <see cref="ProgressBarEditor"/> initialized from this instance.</returns>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public ProgressBarEditor CloneWithOwner(EmbeddableEditorOwnerBase defaultOwner)
		{
			ProgressBarEditor clone = new ProgressBarEditor(defaultOwner);

			clone.InitializeFrom( this );

			return clone;
		}
		#endregion //CloneWithOwner	

	}
}
