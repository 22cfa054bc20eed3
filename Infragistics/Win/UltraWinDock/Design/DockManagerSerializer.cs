/*
 * Wraps the standard component serializer so the dock manager hears when designer code generation
 * starts and when loading from that code finishes. Both Serialize and Deserialize pass the real
 * work to the serializer registered for UltraDockManager's base type. Serialize calls
 * OnSerializationBegins first. Deserialize remembers the resulting manager and subscribes to the
 * serialization manager's SerializationComplete event, where OnDeserializationComplete is
 * forwarded and the handler removes itself. The dump routines build indented text trees of panes
 * or controls and change no state.
 */
#region Using

using System;
using System.Windows.Forms;
using System.Text;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win.Design;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;


#endregion Using 

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Serializes an UltraDockManager component for use in a form.
	/// </summary>
	public class DockManagerSerializer : CodeDomSerializer
	{
		/// <summary>
		/// Holds the object from the latest Deserialize call so the completion handler can reach it
		/// after the manager raises SerializationComplete.
		/// </summary>
		private UltraDockManager dockManager = null;

		/// <summary>
		/// Initializes a new instance of the <see cref="DockManagerSerializer"/> class.
		/// </summary>
		public DockManagerSerializer() 
		{
		}

		/// <summary>
		/// Deserializes a code object into a an instance of the object it represents.
		/// </summary>
		/// <param name="manager">The serialization manager.</param>
		/// <param name="codeObject">The CodeDOM object.</param>
		public override object Deserialize(IDesignerSerializationManager manager, object codeObject)
		{
			// The serializer is requested for the base type rather than for UltraDockManager
			// itself, so the standard component serialization does the actual reading.
			CodeDomSerializer serializer = (CodeDomSerializer)manager.GetSerializer(typeof(UltraDockManager).BaseType, typeof(CodeDomSerializer));
			object value = serializer.Deserialize(manager, codeObject);

			// The dock manager is notified once serialization has finished.
			manager.SerializationComplete += new EventHandler(this.OnDeserializationComplete);

			// If the result is not an UltraDockManager, the field becomes null and the completion
			// handler skips the notification.
			this.dockManager = value as UltraDockManager;
			return value;
		}

		/// <summary>
		/// The sender is the serialization manager that raised SerializationComplete. The handler
		/// detaches itself, so later passes by the same manager do not notify the dock manager
		/// again.
		/// </summary>
		private void OnDeserializationComplete(object sender, EventArgs e)
		{
			IDesignerSerializationManager manager = sender as IDesignerSerializationManager;
			if (this.dockManager != null)
			{
				this.dockManager.OnDeserializationComplete();
			}

			// A fresh delegate can remove the earlier subscription because delegates compare equal
			// by target and method.
			manager.SerializationComplete -= new EventHandler(this.OnDeserializationComplete);
		}

		#region DEBUG Dump routines

		/// <summary>
		/// Each dock area starts at level 1, so top-level panes get 3 spaces of indentation.
		/// </summary>
		private string PaneTreeDump(DockAreasCollection panes)
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("Dockable Pane Tree:\r\n");
			
			foreach (DockAreaPane pane in panes)
			{
				this.PaneTreeDump(pane, sb, 1);
			}

			return sb.ToString();
		}

		/// <summary>
		/// Recursion stops at any pane that is not a DockableGroupPane. For example, a group at
		/// level 1 holding two control panes gives one line indented 3 spaces, followed by two
		/// lines indented 6 spaces.
		/// </summary>
		private void PaneTreeDump(DockablePaneBase pane, StringBuilder sb, int level)
		{
			sb.Append(' ', level * 3);
			sb.Append(pane.ToString());
			sb.Append(Environment.NewLine);
			
			DockableGroupPane groupPane = pane as DockableGroupPane;
			if (groupPane == null)
			{
				return;
			}
			foreach (DockablePaneBase childPane in groupPane.Panes)
			{
				this.PaneTreeDump(childPane, sb, level + 1);
			}
		}

		private string ControlTreeDump(Control parentControl)
		{
			StringBuilder sb = new StringBuilder();

			sb.Append("Control Tree:\r\n");
			this.ControlTreeDump(parentControl, sb, 1);

			return sb.ToString();
		}

		/// <summary>
		/// Each line shows the control followed by its Dock value, and children are indented 3 more
		/// spaces per level.
		/// </summary>
		private void ControlTreeDump(Control control, StringBuilder sb, int level)
		{
			sb.Append(' ', level * 3);
			sb.Append(control.ToString());
			if (control != null)
			{
				sb.Append(" - ");
				sb.Append(control.Dock.ToString());
			}
			sb.Append(Environment.NewLine);

			foreach (Control childControl in control.Controls)
			{
				this.ControlTreeDump(childControl, sb, level + 1);
			}
		}

		#endregion DEBUG Dump routines

		/// <summary>
		/// Its only work is to remove itself from the manager once Serialize's pass completes.
		/// </summary>
		private void ReleaseEvent(object sender, EventArgs e)
		{
			IDesignerSerializationManager manager = sender as IDesignerSerializationManager;
			manager.SerializationComplete -= new EventHandler(this.ReleaseEvent);
		}

		/// <summary>
		/// Serializes an object to a CodeDom object.
		/// </summary>
		/// <param name="manager">The serialization manager.</param>
		/// <param name="value">The object to serialize.</param>
		public override object Serialize(IDesignerSerializationManager manager, object value)
		{
			CodeDomSerializer serializer = (CodeDomSerializer)manager.GetSerializer(typeof(UltraDockManager).BaseType, typeof(CodeDomSerializer));
			UltraDockManager dock = value as UltraDockManager;
			// The dock manager is told before any code is generated for it.
			if (dock != null)
				dock.OnSerializationBegins();

			manager.SerializationComplete += new EventHandler(this.ReleaseEvent);
			object codeDomValue = serializer.Serialize(manager, value);

			return codeDomValue;
		}
	}
}
