/*
 * Supplies an UltraProgressBar's own settings to the embeddable progress bar element, so the
 * control draws through the same editor path used when a bar sits inside another control. It holds
 * one control reference and ignores every owner context. On each call it reads Minimum, Maximum,
 * Value, format, border style, orientation and focus directly from the control. Appearance
 * requests for the main and fill areas go to the static resolvers on UltraProgressBar.
 */
using System;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinProgressBar
{
	/// <summary>
	/// Embeddable editor owner that supplies the data of an UltraProgressBar.
	/// </summary>
    public class ProgressBarEmbeddableOwner : EmbeddableEditorOwnerBase
    {
        private UltraProgressBar	progressBar = null;

        /// <summary>
        /// Create the ProgressBar Owner
        /// </summary>
        /// <param name="progressBar">The owning progress bar</param>
        public ProgressBarEmbeddableOwner(UltraProgressBar progressBar)
        {
            // Rejecting null here means every later member can read the control without a check.
            if (progressBar == null)
                throw new System.ArgumentNullException(StringResources.GetString("LE_ArgumentNullException_146"));

            this.progressBar = progressBar;
        }

        /// <summary>
        /// Get the maximum value of the progress bar
        /// </summary>
        public override object GetMaxValue(object ownerContext)
        {
            // Never null, so the element always uses this instead of falling back to the editor's
            // Maximum.
            return this.progressBar.Maximum;
        }

        /// <summary>
        /// Get the minimum value of the progress bar
        /// </summary>
        public override object GetMinValue(object ownerContext)
        {
            // Also never null, so the editor's Minimum is not used for the control itself.
            return this.progressBar.Minimum;
        }

        /// <summary>
        /// True if we are in designmode
        /// </summary>
        public override bool DesignMode
        {
            get{ return this.progressBar.IsDesignMode; }
        }

        /// <summary>
        /// Get the owning control of the progress bar
        /// </summary>
        public override Control GetControl(object ownerContext)
        {
            return this.progressBar;
        }

        /// <summary>
        /// Always returns int
        /// </summary>
        public override System.Type GetDataType(object ownerContext)
        {
            // Int matches the integer the element derives from GetValue.
            return typeof(int);
        }

        /// <summary>
        /// Passes back the PercentFormat and the FormatInfo
        /// </summary>
        /// <param name="ownerContext">A context parameter specific to the userinterface element being asked</param>
        /// <param name="format">The format string</param>
        /// <param name="provider">The format info provider</param>
        public override void GetFormatInfo(object ownerContext, out string format, out System.IFormatProvider provider)
        {
            // The element reads the format string for PercentFormat and the provider for
            // FormatInfo.
            format = this.progressBar.PercentFormat;
            provider = this.progressBar.FormatInfo;
        }

        /// <summary>
        /// Gets the Value
        /// </summary>
        public override object GetValue(object ownerContext)
        {
            return this.progressBar.Value;
        }

        /// <summary>
        /// Gets if it is enabled
        /// </summary>
        public override bool IsEnabled(object ownerContext)
        {
            return this.progressBar.Enabled;
        }

        /// <summary>
        /// will return False - the value in the progress bar can not be null
        /// </summary>
        public override bool IsNullable(object ownerContext)
        {
            // The control's value is never reported as nullable.
            return false;
        }

        /// <summary>
        /// Resolve the Appearance Objects
        /// </summary>
        public override bool ResolveAppearance(object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, EmbeddableEditorArea area, bool hotTracking, string customArea)
        {
            // hotTracking and customArea are not used; only the Main and Fill areas are resolved,
            // and any other area returns false.
            if (area == EmbeddableEditorArea.Main)
            {
                UltraProgressBar.ResolveAppearance(this.progressBar, ref appearance, ref requestedProps);
                return true;
            }
            else if (area == EmbeddableEditorArea.Fill)
            {
                UltraProgressBar.ResolveFillAppearance(this.progressBar, ref appearance, ref requestedProps);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Whether to draw the Focus
        /// </summary>
        public override bool ShouldDrawFocus(object ownerContext)
        {
            return this.progressBar.Focused;
        }

		/// <summary>
		/// Returns true.
		/// </summary>
		/// <param name="ownerContext">A context parameter specific to the userinterface element being asked.</param>
		/// <param name="borderStyle">Receives the resolved border style of the progress bar.</param>
		/// <returns>Always true.</returns>
		public override bool GetBorderStyle(object ownerContext, out UIElementBorderStyle borderStyle)
		{
			// Returning true means the element always takes the control's resolved border style
			// whenever it draws outer borders.
			borderStyle = this.progressBar.BorderStyleResolved;
			return true;
		}

		/// <summary>
		/// Determines if the progress bar is vertical
		/// </summary>
		/// <returns>True if the progress bar is vertical.</returns>
		public override bool IsVertical(object ownerContext)
		{
			// Drives the element's Orientation: true gives Vertical, and anything else gives
			// Horizontal.
			return this.progressBar.Orientation == Orientation.Vertical;
		}

		/// <summary>
		/// Retrieves an embeddable editor from this control
		/// </summary>
		/// <returns>The progress bar's editor.</returns>
		public override EmbeddableEditorBase GetEditor(object ownerContext)
		{
			// Hands back the control's own ProgressEditor instance, whose settings the element
			// falls back on.
			return this.progressBar.ProgressEditor;
		}
	}
}
