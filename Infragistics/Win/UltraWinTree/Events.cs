/*
 * Event data objects that carry values from the tree control to its event handlers. Each
 * constructor stores its arguments unchanged. The classes built on CancelEventArgs give handlers a
 * Cancel flag to veto the pending action. Handlers may also change DisplayPromptMsg and
 * LabelEditText; every other value is read-only.
 */
using System;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// Event argument that is sent with the <see cref="UltraTree.BeforeNodesDeleted"/> event.
	/// </summary>
	public class BeforeNodesDeletedEventArgs : System.ComponentModel.CancelEventArgs
	{
		/// <summary>
		/// Holds the array reference as passed, so a handler that changes its elements changes the
		/// raiser's array too.
		/// </summary>
		private UltraTreeNode[] nodes;
		/// <summary>
		/// Unlike the nodes, this flag has a setter, so a handler can switch the prompt on or off
		/// for this deletion.
		/// </summary>
		private bool displayPromptMsg;
		/// <summary>
		/// Constructor for creating an object to contain event arguments for the BeforeNodesDeleted event.
		/// </summary>
		/// <param name="nodes">UltraTreeNode array that is to be deleted.</param>
		/// <param name="displayPromptMsg">Specifies whether a message box should be displayed prior to deletion.</param>
		public BeforeNodesDeletedEventArgs( UltraTreeNode[] nodes, bool displayPromptMsg )
		{
			this.nodes = nodes;
			this.displayPromptMsg = displayPromptMsg;
		}

		/// <summary>
		/// UltraTreeNode array of nodes to be deleted.
		/// </summary>
		public UltraTreeNode[] Nodes { get { return this.nodes; } }

		/// <summary>
		/// Specifies whether a message box should be displayed prior to deletion.
		/// </summary>
		public bool DisplayPromptMsg { get { return this.displayPromptMsg; } set { this.displayPromptMsg = value; } }
	}

	/// <summary>
	/// The UltraTreeNode.Scrolled event argument object.
	/// </summary>
	public class NodeEventArgs : EventArgs
	{
		/// <summary>
		/// Set only by the constructor and never checked, so it is null if null was passed.
		/// </summary>
		private UltraTreeNode treeNode;

		/// <summary>
		/// The constructor.
		/// </summary>
		public NodeEventArgs( UltraTreeNode treeNode )
		{
			this.treeNode = treeNode;
		}

		/// <summary>
		/// The node that is relating to the event. For instance, if this were event argument of the UltraTreeNode.Scrolled event then this would be the node that was scrolled into view.
		/// </summary>
		public UltraTreeNode TreeNode
		{
			get
			{
				return this.treeNode;
			}
		}
	}

	/// <summary>
	/// The argument for the UltraTree.BeforeSelect event.
	/// </summary>
	public class BeforeSelectEventArgs : System.ComponentModel.CancelEventArgs
	{
		/// <summary>
		/// Holds the collection reference as given; a handler rejects this selection by setting
		/// Cancel, not by editing the collection.
		/// </summary>
		private SelectedNodesCollection newSelections;

		/// <summary>
		/// Constructor.
		/// </summary>
		public BeforeSelectEventArgs( SelectedNodesCollection newSelections )
		{
			this.newSelections = newSelections;
		}

		/// <summary>
		/// The new selections that are about to take place.
		/// </summary>
		public SelectedNodesCollection NewSelections
		{
			get
			{
				return this.newSelections;
			}
		}
	}

	/// <summary>
	/// The UltraTree.ValidateLabelEdit event argument object.
	/// </summary>
	public class ValidateLabelEditEventArgs : System.ComponentModel.CancelEventArgs
	{
		/// <summary>
		/// Construtor.
		/// </summary>
		public ValidateLabelEditEventArgs( string labelEditText )
		{
			// The text is stored without checks, so null or empty text is kept as it is.
			this.label = labelEditText;
		}

		/// <summary>
		/// Current text in the edit box.
		/// </summary>
		public string LabelEditText 
		{
			get { return this.label; }
			// The setter lets a handler replace the edited text as well as cancel it.
			set{ this.label = value; }
		}


		private string label;
	}

	/// <summary>
	/// UltraTree.Select event arguments.
	/// </summary>
	public class SelectEventArgs : System.EventArgs
	{
		/// <summary>
		/// This class derives from EventArgs, not CancelEventArgs, so the selection it reports
		/// cannot be cancelled.
		/// </summary>
		private SelectedNodesCollection newSelections;

		/// <summary>
		/// Constructor.
		/// </summary>
		public SelectEventArgs( SelectedNodesCollection newSelections )
		{
			this.newSelections = newSelections;
		}

		/// <summary>
		/// The new selections that were made.
		/// </summary>
		public SelectedNodesCollection NewSelections
		{
			get
			{
				return this.newSelections;
			}
		}
	}
}
