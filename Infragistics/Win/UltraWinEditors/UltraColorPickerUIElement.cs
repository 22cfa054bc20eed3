/*
 * Provides the root element that lays out an UltraColorPicker. Each time child elements are
 * positioned, it clears its children and sizes the single embedded color element to the area
 * inside the border. It also re-enters the picker's edit mode, because resizing the element drops
 * it. It shares the picker's editor and owner info. On mouse down, it puts the editor into edit
 * mode and tells the owner before hot-tracking continues.
 */
using System.Drawing.Design;
using System.Runtime.Remoting;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics.CodeAnalysis;

using Infragistics.Win;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// UIElement for an UltraColorPicker.
	/// </summary>
	public class UltraColorPickerUIElement : ControlUIElementBase
	{
		#region Constructor

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="control">Control associated with the element</param>
		public UltraColorPickerUIElement( UltraColorPicker control ) : base(control, control)
		{
		}

		#endregion //Constructor

        #region Data Members

        /// <summary>
        /// Created once from the picker's editor on first access and then reused across every
        /// layout pass.
        /// </summary>
        private EmbeddableColorPickerUIElement embeddableColorPickerElement = null;

        #endregion Data Members

		#region BorderStyle Property
		/// <summary>
		/// Returns the border style to use when drawing the backgrounnd of this element
		/// </summary>
		public override UIElementBorderStyle BorderStyle 
		{
			get
			{
				// The border comes from the control, so Default is drawn as Inset.
				return this.ColorPickerControl.BorderStyleResolved;
			}
		}

		#endregion //BorderStyle Property

        #region Misc

		/// <summary>
		/// This method allows derived elements to modify or position the child elements before they
		/// are dirtied. This gives derived elements the opportunity to reuse an
		/// existing child element instead of creating a new one each time the child 
		/// elements are dirtied
		/// </summary>
		protected override void PositionChildElements() 
		{
            // Clearing first means the same embedded element is re-added each pass rather than
            // stacked.
            this.ChildElements.Clear();

            this.EmbeddableColorPickerElement.Rect = this.RectInsideBorders;
			
			// Since setting the Rect above resets the edit mode, re-enter edit mode
			if ( false == this.ColorPickerControl.ColorPickerEditor.IsInEditMode )
				this.ColorPickerControl.ColorPickerEditor.EnterEditMode(this.EmbeddableColorPickerElement);

			// False leaves the embedded element's own children in place and does not force them to
			// be regenerated.
			this.EmbeddableColorPickerElement.DirtyChildElements(false);

			// Add the text element to our child element collection
			this.ChildElements.Add( this.EmbeddableColorPickerElement );

        }

        internal EmbeddableColorPickerUIElement EmbeddableColorPickerElement
        {
            get
            {
                // GetEmbeddableElement is called with this element as parent and the picker's
                // owner info. The result is cast, and an unexpected element type would throw here.
                if ( null == this.embeddableColorPickerElement )
                    this.embeddableColorPickerElement = (EmbeddableColorPickerUIElement)this.ColorPickerControl.ColorPickerEditor.GetEmbeddableElement(this, this.ColorPickerControl.OwnerInfo, this.ColorPickerControl, true, true, false, null);

                return this.embeddableColorPickerElement;
            }
        }

		private UltraColorPicker ColorPickerControl
		{
			get
			{
				// Null when the element belongs to some other control. Every member that
				// dereferences it assumes an UltraColorPicker.
				return this.Control is UltraColorPicker ? (UltraColorPicker)this.Control : null;
			}
		}

        #endregion //Misc

        #region OnPreMouseDown

        /// <summary>
        /// Called when a mouse down notification occurs.
        /// </summary>
        /// <param name="msgInfo">A MouseMessageInfo structure containing information regarding the mouse down notification.</param>
        /// <returns>A boolean value indicating whether or not to prevent hotrack processing from occuring. If false is returned, hotrack processing will occur.</returns>
        protected override bool OnPreMouseDown( ref MouseMessageInfo msgInfo )
        {
            // for the UltraColorPicker, give the editor a chance to
            // respond to mouse button presses.
            EmbeddableColorPickerUIElement editorElement = this.GetDescendant(typeof(EmbeddableColorPickerUIElement)) as EmbeddableColorPickerUIElement;
            // Entering edit mode is skipped if it is already active. The owner is notified only
            // when this call actually enters it.
            if( editorElement != null && editorElement.Editor.IsInEditMode == false )
            {
                editorElement.Editor.EnterEditMode( editorElement );
                // notify the owner that it's editor's edit mode has been set
                editorElement.Owner.OnEnterEditor(editorElement.Editor);
            }
			// Always false, so hot-tracking runs after the edit mode handling above.
			return false;
        }

        #endregion OnPreMouseDown
    }
}
