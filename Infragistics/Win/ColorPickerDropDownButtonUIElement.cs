/*
 * Provides the drop-down button of the color picker cell element. A mouse-down on the button is
 * first reported through the parent EmbeddableColorPickerUIElement and then handled by the base
 * button. The button's appearance is resolved from the parent's Button area, and the system
 * control color is the fallback back color. Both members find the parent by casting parentElement.
 */
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;

namespace Infragistics.Win
{
	/// <summary>
	/// Represents the drop down button on an EmbeddableColorPickerUIElement
	/// </summary>
	public class ColorPickerDropDownButtonUIElement : DropDownButtonUIElement
	{
		/// <summary>
		/// Initializes a new instance of a <see cref="ColorPickerDropDownButtonUIElement"/>
		/// </summary>
		/// <param name="parent">The parent of this control</param>
		public ColorPickerDropDownButtonUIElement( UIElement parent ) : base( parent )
		{
		}

		/// <summary>
		/// Overrides the OnMousedown method so that we can raise events from the parent.
		/// </summary>
		/// <param name="e">The mouse event args</param>
		/// <param name="adjustableArea">The adjustable area</param>
		/// <param name="captureMouseForElement">The element to mouse capture for</param>
		/// <returns>True to bypass default behavior</returns>
		protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			
			// The parent is reached through the cast property, so this button only reports through
			// a parent of that element type.
			EmbeddableColorPickerUIElement button = this.EmbeddableColorPickerUIElement;
			// The mouse-down is raised from the parent before base processing, so owner listeners
			// see the press on the button before any capture or drop-down logic runs.
			button.RaiseMouseDownEvent( this, e, true );
			return base.OnMouseDown(e, adjustableArea, ref captureMouseForElement);
		}

		/// <summary>
		/// Initializes the Appearance based on the given requestedProps
		/// </summary>
		/// <param name="appearance">The Appearance object that should be updated</param>
		/// <param name="requestedProps">The property flags that identify which properties should be resolved</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref Infragistics.Win.AppearancePropFlags requestedProps)
		{
			this.EmbeddableColorPickerUIElement.ResolveEditAppearance( EmbeddableEditorArea.Button, ref appearance, ref requestedProps );
			
			// The control color is applied only when the caller asked for BackColor and the
			// parent's Button-area resolution left it unset, so an explicit button appearance
			// always wins.
			if ( ( requestedProps & AppearancePropFlags.BackColor ) > 0 &&
				!appearance.HasPropertyBeenSet( Infragistics.Win.AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = System.Drawing.SystemColors.Control;
				// Removing the flag marks BackColor as resolved, so later resolution stages do not
				// replace the fallback.
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
		}
		#region Private Members

		private EmbeddableColorPickerUIElement EmbeddableColorPickerUIElement
		{
			get
			{
				return this.parentElement as EmbeddableColorPickerUIElement;
			}
		}
		#endregion Private Members
	}
}
