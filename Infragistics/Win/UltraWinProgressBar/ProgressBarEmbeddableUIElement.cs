/*
 * Adapts an embeddable editor and its owner to the IProgressBarInfoEx interface, which a single
 * ProgressBarUIElement child reads when it draws. Each property first asks the owner, using this
 * element's owner context. When the owner gives nothing, it falls back to the ProgressBarEditor's
 * own settings. When the editor is of another type, it ends on a fixed default: 0, 100, Continuous
 * or a visible label. Raw owner values become integers through GetInt. Appearance is never read
 * from a property; it is resolved by chaining the owner's resolution with the static resolvers on
 * UltraProgressBar.
 */
using System;
using System.Drawing;
using Infragistics.Win;
using System.Windows.Forms;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinProgressBar
{
	/// <summary>
	/// EmbeddableUIElementBase derived class which represents the element for the UltraProgressBar.
	/// </summary>
	public class ProgressBarEmbeddableUIElement : EmbeddableUIElementBase, IProgressBarInfoEx
	{
		#region Members

		/// <summary>
		/// Drawing child; it gets this element as both its parent and its info source, and is
		/// rebuilt whenever it has been disposed.
		/// </summary>
		private ProgressBarUIElement progressElement = null;
		#endregion Members 

		#region Constructor

		/// <summary>
		/// Initializes a new instance of <see cref="ProgressBarEmbeddableUIElement"/> with the specified parameters.
		/// </summary>
		/// <param name="parentElement"><see cref="UIElement"/> which serves as a parent to the element.</param>
		/// <param name="owner"><see cref="EmbeddableEditorOwnerBase"/> object which provides access to edit data.</param>
		/// <param name="editor">The editor for this element.</param>
		/// <param name="ownerContext">Owner specific context.</param>
		/// <param name="includeEditElements">Determines whether to include edit elements. Possible the element does not contain a button or it is not enabled.</param>
		/// <param name="reserveSpaceForEditElements">Determines whether to reserve space for edit elements.</param>
		/// <param name="drawOuterBorders">Determines whether to draw outer borders.</param>
		/// <param name="isToolTip">Determines whether this element is a tooltip.</param>
		public ProgressBarEmbeddableUIElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip ) :
			base( parentElement, owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip )
		{
		}
		#endregion Constructor

		#region IProgressBarInfo Members
		/// <summary>
		/// Equivalent to <see cref="ProgressBarEditor.SegmentWidth"/>.
		/// </summary>
		int IProgressBarInfo.SegmentWidth
		{ 
			get
			{
				ProgressBarEditor editor = this.Editor as ProgressBarEditor;

				if ( null != editor )
					return editor.SegmentWidth;

				// -1 matches the editor's own default segment width.
				return -1;
			} 
		}

		/// <summary>
		/// Returns the IFormatProvider for the currently bound value
		/// </summary>
		System.IFormatProvider IProgressBarInfo.FormatInfo
		{
			get
			{

				if ( this.Owner != null )
				{
					string formattedData = string.Empty;
					System.IFormatProvider formatProvider = null;

					// Only the provider is used here; the format string from the same call is what
					// PercentFormat returns.
					this.Owner.GetFormatInfo(this.OwnerContext, out formattedData, out formatProvider );

					return formatProvider;
				}

				return null;
			}
		}

		AppearanceBase IProgressBarInfo.Appearance
		{ 
			get 
			{
				// Returning null leaves the main appearance entirely to ResolveAppearance below.
				return null; 
			} 
		}

		AppearanceBase IProgressBarInfo.FillAppearance
		{ 
			get 
			{
				ProgressBarEditor editor = this.Editor as ProgressBarEditor;

				if ( null != editor )
					return editor.FillAppearance;

				return null;
			} 
		}

		/// <summary>
		/// Turns an owner value into an int without throwing. Null gives 0 and a boxed int is
		/// returned as is. An IConvertible goes through Convert.ToInt32, which rounds, so 3.7 gives
		/// 4. Anything that still fails is tried with the Int32 type converter, with 0 as the last
		/// result.
		/// </summary>
		private int GetInt( object val )
		{
			if ( null == val )
				return 0;

			if ( val is int )
				return (int)val;

			try
			{
				if ( val is IConvertible )
					return System.Convert.ToInt32(val);

				decimal dVal = (decimal)val;
				return decimal.ToInt32( dVal );
			}
			catch
			{
			}

			try
			{
				// try a typeconverter
				TypeConverter converter = TypeDescriptor.GetConverter( typeof(int) );
				return (int)converter.ConvertFrom( val );
			}
			catch
			{
				return 0;
			}
		}

		int IProgressBarInfo.Minimum
		{
			get
			{ 
				object val = null; 
				if ( this.Owner != null )
				{ 
					val = this.Owner.GetMinValue(this.OwnerContext); 
				} 
				
				// A null from the owner, or having no owner at all, falls back to the editor's
				// Minimum and then to 0.
				if ( null == val )
				{
					ProgressBarEditor editor = this.Editor as ProgressBarEditor;

					if ( null != editor )
						return editor.Minimum;

					return 0;
				}

				return this.GetInt( val ); 
			}
		}

		int IProgressBarInfo.Maximum 
		{ 
			get 
			{ 
				object val = null; 

				if (this.Owner != null)
				{ 
					val = this.Owner.GetMaxValue(this.OwnerContext); 
				} 
				
				// Same fallback as Minimum, ending at 100.
				if ( null == val )
				{
					ProgressBarEditor editor = this.Editor as ProgressBarEditor;

					if ( null != editor )
						return editor.Maximum;

					return 100;
				}

				return GetInt( val ); 

			} 
		}

		int IProgressBarInfo.Value 
		{ 
			get 
			{
				object val = null;

				// Get the value from the owner
				if (this.Owner != null)
				{
					val = this.Owner.GetValue(this.OwnerContext);
				}

				// There is no editor fallback here: with no owner, or a null value, the bar shows
				// 0.
				return this.GetInt( val );
			}
		}

		string IProgressBarInfo.Label 
		{	
			get 
			{
				ProgressBarEditor editor = this.Editor as ProgressBarEditor;

				if ( null != editor )
					return editor.Label;

				return null;
			} 
		}

		string IProgressBarInfo.PercentFormat
		{
			get
			{
				string val = string.Empty;
				if ( this.Owner != null )
				{
					System.IFormatProvider formatProvider = null;
					this.Owner.GetFormatInfo( this.OwnerContext, out val, out formatProvider );
				} 

				return val; 
			} 
		}

		bool IProgressBarInfo.ShowLabel
		{
			get
			{
				ProgressBarEditor editor = this.Editor as ProgressBarEditor;
				// With no ProgressBarEditor the label is shown.
				return ( null == editor ) || editor.LabelVisible;
			}
		}

		System.Windows.Forms.Orientation IProgressBarInfo.Orientation
		{
			get
			{
				if ( this.Owner != null )
				{
					if (this.Owner.IsVertical( this.OwnerContext ) )
						return Orientation.Vertical;
				}
				return Orientation.Horizontal;
			}
		}

		UIElementBorderStyle IProgressBarInfo.BorderStyle
		{
			get
			{
				// The owner's border style is used only when this element was asked to draw outer
				// borders; otherwise no border is drawn.
				if (this.DrawOuterBorders && this.Owner != null)
				{
					UIElementBorderStyle borderStyle;
					if ( this.Owner.GetBorderStyle( this.OwnerContext, out borderStyle ) )
						return borderStyle;
				}
				return UIElementBorderStyle.None;
			}
		}

		ProgressBarStyle IProgressBarInfo.Style
		{
			get
			{
				ProgressBarEditor editor = this.Editor as ProgressBarEditor;

				if ( null != editor )
					return editor.Style;

				return ProgressBarStyle.Continuous;
			}
		}

		void IProgressBarInfo.ResolveAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.Owner != null )
			{
				this.Owner.ResolveAppearance( this.OwnerContext, ref appearance, ref requestedProps );
			}

			// The owner is asked first; the static resolver then fills whatever properties are
			// still requested, and it runs even with no owner.
			UltraProgressBar.ResolveAppearance( this, ref appearance, ref requestedProps );
		}

		void IProgressBarInfo.ResolveFillAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.Owner != null)
			{
				// Text and font properties are resolved from the main area; the rest from the fill area.
				AppearancePropFlags textFont = requestedProps & ( Infragistics.Win.AppearancePropFlags.FontName | Infragistics.Win.AppearancePropFlags.TextHAlign | Infragistics.Win.AppearancePropFlags.TextVAlign | Infragistics.Win.AppearancePropFlags.FontBold | Infragistics.Win.AppearancePropFlags.FontItalic | Infragistics.Win.AppearancePropFlags.FontUnderline | Infragistics.Win.AppearancePropFlags.FontStrikeout | Infragistics.Win.AppearancePropFlags.FontSize | Infragistics.Win.AppearancePropFlags.TextTrimming );
				// After the call, the bits still set in textFont are the unresolved ones, so
				// textFontTmp & ~textFont gives the ones just resolved from the main area, and
				// those are removed from requestedProps. Example: requesting FontBold and
				// BackColor, when the main area supplies FontBold, only BackColor is passed on to
				// the Fill area.
				AppearancePropFlags textFontTmp = textFont;
				this.Owner.ResolveAppearance( this.OwnerContext, ref appearance, ref textFont );
				textFont = ( AppearancePropFlags )( textFontTmp & ~textFont );
				requestedProps &= ~textFont;

				// Everything still requested is resolved from the owner's Fill area.
				this.Owner.ResolveAppearance( this.OwnerContext, ref appearance, ref requestedProps, EmbeddableEditorArea.Fill );
			}

			// Runs even without an owner, so the fill still gets values for any properties left
			// unresolved.
			UltraProgressBar.ResolveFillAppearance( this, ref appearance, ref requestedProps );
		}
		#endregion IProgressBarInfo Members

		#region IProgressBarInfoEx Members

		PercentSettingsCollection IProgressBarInfoEx.PercentSettings
		{
			get
			{
				ProgressBarEditor progEditor = this.Editor as ProgressBarEditor;

				if ( null != progEditor )
					return progEditor.PercentSettings;

				return null;
			}
		}
		#endregion IProgressBarInfoEx Members



		#region ProgressElement
		/// <summary>
		/// Returns the ProgressBarUIElement.
		/// </summary>
		private ProgressBarUIElement ProgressElement
		{
			get
			{
				if ( null == this.progressElement || this.progressElement.Disposed )
					this.progressElement = new ProgressBarUIElement( this , this );

				return this.progressElement;
			}
		}
		#endregion //ProgressElement

		#region Methods

		#region PositionChildElements

		/// <summary>
		/// Invoked when we have to position the children of the logical element. If the ui element
		/// contains all of its children then this method may not be needed.
		/// </summary>
		protected override void PositionChildElements()
		{
			this.ChildElements.Clear();

			Rectangle rect = this.RectInsideBorders;

			this.ProgressElement.Rect  = rect;

			this.ChildElements.Add( this.ProgressElement );
		}

		#endregion // PositionChildElements	

		#region DrawsFocusRect

		/// <summary>
		/// Returns Whether the UIElement should draw a focus rectangle to indicate that it is the focused element.
		/// </summary>
		protected override bool DrawsFocusRect
		{
			get
			{
				// A focus rectangle is drawn only when an owner exists and reports that focus
				// should be drawn.
				return this.Owner != null && this.Owner.ShouldDrawFocus(this.OwnerContext);
			}
		}
		#endregion //DrawsFocusRect
		#endregion // Methods
	}
}
