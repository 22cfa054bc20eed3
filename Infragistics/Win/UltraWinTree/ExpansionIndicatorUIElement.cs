/*
 * The expand and collapse glyph for a tree node. Its node comes from the element's context. It
 * resolves colors from the node's appearance first, then the control's appearance, then system
 * defaults, and it toggles the node only when the node is enabled.
 */
using System.Drawing;
using System.Resources;
using System.Drawing.Design;

using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// Expansion indicator UI Element for the UltraWinTree control.
	/// </summary>
	public class ExpansionIndicatorUIElement : Infragistics.Win.ExpansionIndicatorUIElement
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="parent">UIElement</param>
		public ExpansionIndicatorUIElement( UIElement parent )
			: base( parent )
		{
		}

		/// <summary>
		/// Initializes the appearance associated with the specified element.
		/// </summary>
		/// <param name="appearance">The resolved appearance</param>
		/// <param name="requestedProps">Determines which properties the caller is requesting</param>
		protected override void InitAppearance(ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps)
		{
			// The background is always transparent, so the row behind the glyph shows through.
			appearance.BackColor = Color.Transparent;

			// Only the fore colors are taken from the node and control appearances. The flags are
			// passed by reference through both merges.
			AppearancePropFlags backupFlags = AppearancePropFlags.ForeColor |
				AppearancePropFlags.ForeColorDisabled;

			// The node's appearance is applied before the control's, so the control's appearance
			// is merged in after the node's.
			this.Node.ApplyNodeAppearance( ref appearance, ref backupFlags );

			// merge own appearance...
			//
			if( this.Node.Control.HasAppearance )
			{
				AppearanceData.MergeAppearance(ref appearance, this.Node.Control.Appearance.Data, ref backupFlags);
			}

			// Fallback colors are used when neither appearance set the property.
			if ( ! appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
				appearance.ForeColor = SystemColors.ControlText;

			if ( ! appearance.HasPropertyBeenSet(AppearancePropFlags.ForeColorDisabled))
				appearance.ForeColorDisabled = SystemColors.ControlDark;

			// Inset and Raised connector styles always use ControlDark for the border. Other
			// styles use the control's NodeConnectorColor, so the glyph's border matches the
			// connector lines.
			switch ( this.Node.Control.NodeConnectorStyle )
			{
				case NodeConnectorStyle.Inset:
				case NodeConnectorStyle.Raised:
					appearance.BorderColor = SystemColors.ControlDark;
					break;
				default:
					appearance.BorderColor = this.Node.Control.NodeConnectorColor;
					break;
			}
		}

		/// <summary>
		/// Returns the associated node.
		/// </summary>
		public UltraTreeNode Node
		{
			get
			{
				// Looks up the node in the element's context chain. It is null if no node was set.
				return (UltraTreeNode)this.GetContext(typeof(UltraTreeNode));
			}
		}

		/// <summary>
		/// Toggles between collapsed and expanded states.
		/// </summary>
		protected override void Toggle()
		{
			// A disabled node ignores clicks on its indicator.
			if ( this.Node.EnabledResolved )
				this.Node.Toggle();
		}

		/// <summary>
		/// Returns true if the associated node is expanded.
		/// </summary>
		override public bool IsOpen
		{
			get
			{
				// Reports the node's current expanded state.
				return this.Node.Expanded;
			}
		}
	}
}
