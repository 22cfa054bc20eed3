/*
 * Lays out the check editor control's single child element each time positioning runs. An existing
 * check element is pulled from the previous children so the editor can reuse it. The editor is put
 * into edit mode on that element, and the element is sized to the area inside the borders. The
 * control is told about the element only when a new one had to be made.
 */
#region Using directives

using Infragistics.Shared;
using System.Windows.Forms;
using System.Drawing.Design;
using Infragistics.Win;
using System.Drawing.Printing;
using System.Security.Permissions;

#endregion // Using directives

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// The user interface element used by the <see cref="UltraCheckEditor"/> control.
	/// </summary>
	/// <remarks>
	/// <p class="body">The UltraCheckControlUIElement is the user interface element created by the <see cref="UltraCheckEditor"/> control when it is drawn.  It draws the appearance of its associated editor and communicates mouse events to its formatting and data elements.</p>
	/// <seealso cref="UltraCheckEditor"/>
	/// </remarks>
	public class UltraCheckControlUIElement : ControlUIElementBase
	{

		/// <summary>
		/// Initializes a new instance of the <b>CheckControlUIElement</b> class.
		/// </summary>
		/// <param name="checkControl">The <b>UltraCheckEditor</b> associated with the element.</param>
		public UltraCheckControlUIElement(
			UltraCheckEditor checkControl) : 
			base(checkControl,	checkControl)
		{																   
		}

		
		
		/// <summary>
		/// Positions the child elements of the CheckControlUIElement.
		/// </summary>
		protected override void PositionChildElements()
        { 
			// The old children are kept so an existing element can be extracted. The collection is
			// then cleared, so ChildElements starts empty.
			UIElementsCollection oldChildList = this.childElementsCollection;

			if (childElementsCollection != null)
			{
				this.childElementsCollection = null;
			}

			EmbeddableCheckUIElement checkElement = (EmbeddableCheckUIElement)UIElement.ExtractExistingElement (oldChildList, typeof(EmbeddableCheckUIElement), true);			
			
			// When no previous check element existed, the element returned below is new and the
			// control must be told about it.
			bool addChild = (checkElement == null);

			// Passing the extracted element lets the editor re-initialize it instead of building a
			// new one.
			EmbeddableUIElementBase embeddableEditorUIElement = this.CheckControl.CheckEditor.GetEmbeddableElement( this,
																													(Infragistics.Win.EmbeddableEditorOwnerBase) this.CheckControl.OwnerInfo, 
																													(object) this.CheckControl,
																													true, true, false, 
																													checkElement);
			
			// Edit mode is entered only once; later layouts reuse the element already being
			// edited.
			if (!this.CheckControl.CheckEditor.IsInEditMode)
				this.CheckControl.CheckEditor.EnterEditMode(embeddableEditorUIElement);
			
			embeddableEditorUIElement.Rect = this.RectInsideBorders;
			
			this.ChildElements.Add( embeddableEditorUIElement );

			// Notifying only for new elements avoids repeat notifications on every layout.
			if (addChild)
			{
				this.CheckControl.OnCheckUIElementChanged( embeddableEditorUIElement );
			}
				
		}


		/// <summary>
		/// Returns null if the element's control is not an UltraCheckEditor.
		/// </summary>
		private UltraCheckEditor CheckControl
		{
			get{return this.Control as UltraCheckEditor;}
		}

	}
}
