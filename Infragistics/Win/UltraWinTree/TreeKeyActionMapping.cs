/*
 * Maps keys to tree actions and holds the tree's default set of these mappings. Each
 * TreeKeyActionMapping pairs a key with an UltraTreeAction, a set of tree states that must all be
 * present, a set of states that must all be absent, and the modifier keys that are required or
 * disallowed. The states are stored as long values in the shared base class and cast back to
 * UltraTreeState on read. TreeKeyActionMappings supplies the default table, typed indexing and
 * enumeration, and IsActionAllowed. Every collection access first calls VerifyMappingsAreLoaded.
 */
using System;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTree
{
	/// <summary>
	/// Key action mapping class for UltraTree
	/// </summary>
	public class TreeKeyActionMapping : KeyActionMappingBase
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="keyCode">Key for which this mapping is written</param>
		/// <param name="actionCode">Action to perform when this key is pressed</param>
		/// <param name="stateDisallowed">State disallowed</param>
		/// <param name="stateRequired">State required</param>
		/// <param name="specialKeysDisallowed">Special keys disallowed</param>
		/// <param name="specialKeysRequired">Special keys required</param>
		public TreeKeyActionMapping( Keys keyCode, UltraTreeAction actionCode, UltraTreeState stateDisallowed, UltraTreeState stateRequired, SpecialKeys specialKeysDisallowed, SpecialKeys specialKeysRequired ) 
			: base( keyCode, actionCode, (long)stateDisallowed, (long)stateRequired, specialKeysDisallowed, specialKeysRequired )
		{             
		}

		/// <summary>
		/// Action associated with the mapping.
		/// </summary>
		public UltraTreeAction ActionCode
		{
			get 
			{ 
				// The base class stores the action untyped, so it is cast back to the tree's
				// action enum here.
				return (UltraTreeAction)base.ActionCode; 
			}
            set
            {
                // Only values that are named members of UltraTreeAction are accepted. Any other
                // numeric value throws an ArgumentException with a localized message.
                if (!Enum.IsDefined(typeof(UltraTreeAction), value))
                    throw new ArgumentException(Infragistics.Shared.ResourceStringManager.GetString("LE_ArgumentException_13"));

                base.ActionCode = value;
            }
		}
		
		/// <summary>
		/// State disallowed
		/// </summary>
		public UltraTreeState StateDisallowed
		{
			// The state flags are kept as long values in the base class, and the casts convert in
			// each direction.
			get { return (UltraTreeState)base.StateDisallowed; }
			set { base.StateDisallowed = (long)value; }
		}

		/// <summary>
		/// State Required
		/// </summary>
		public UltraTreeState StateRequired
		{
			// The required states must all be present in the current state for the mapping to
			// apply, as tested in IsActionAllowed.
			get { return (UltraTreeState)base.StateRequired; }
			set { base.StateRequired = (long)value; }
		}
	}

	/// <summary>
	/// Collection of TreeKeyActionMappings
	/// </summary>
	public class TreeKeyActionMappings : KeyActionMappingsBase
	{
		/// <summary>
		/// Constructor
		/// </summary>
		public TreeKeyActionMappings() : base( 75 )
		{
		}

        #region LoadDefaultMappings

        /// <summary>
		/// Loads the default key action mappings for this collection.
		/// </summary>
		public override void LoadDefaultMappings()
		{
			// Each entry lists key, action, disallowed states, required states, disallowed
			// modifiers and required modifiers. For example, the first Right entry moves to the
			// next node only when the node has children and is not marked NodeExpandable, and only
			// with neither Alt nor Ctrl held. F2 appears twice with opposite InEdit conditions, so
			// exactly one of those entries matches at a time. The Multiply entry disallows all
			// modifiers, so it matches only the bare key.
			TreeKeyActionMapping[] defaultMappings = new TreeKeyActionMapping[] 
				{    
					// right moves into an expanded node
					// 
					new TreeKeyActionMapping( Keys.Right, UltraTreeAction.NextNode, UltraTreeState.NodeExpandable, UltraTreeState.NodeHasChildren, SpecialKeys.AltCtrl, 0 ),

					// left moves to the parent of a collapsed node
					// 
					new TreeKeyActionMapping( Keys.Left, UltraTreeAction.ParentNode, UltraTreeState.NodeExpanded, UltraTreeState.NodeChild, SpecialKeys.AltCtrl, 0 ),

					// arrow keys move to prev node
                    //
					new TreeKeyActionMapping( Keys.Up, UltraTreeAction.PrevNode, UltraTreeState.InEdit, (UltraTreeState)0, SpecialKeys.AltCtrl, 0 ),
					
					// arrow keys move to next node
                    //
					new TreeKeyActionMapping( Keys.Down, UltraTreeAction.NextNode, UltraTreeState.InEdit, 0, SpecialKeys.AltCtrl, 0 ),

					// home key moves us to the first node
                    //
					new TreeKeyActionMapping( Keys.Home, UltraTreeAction.FirstNode, UltraTreeState.InEdit, 0, SpecialKeys.AltCtrl, 0 ),

					// end key moves us to the last node
                    //
					new TreeKeyActionMapping( Keys.End, UltraTreeAction.LastNode, UltraTreeState.InEdit, 0, SpecialKeys.AltCtrl, 0 ),

					// right arrow key expands a node
                    // 
					new TreeKeyActionMapping( Keys.Right, UltraTreeAction.ExpandNode, UltraTreeState.InEdit, UltraTreeState.NodeExpandable, SpecialKeys.Alt, 0 ),

					// left arrow key closes a node
                    // 
					new TreeKeyActionMapping( Keys.Left, UltraTreeAction.CollapseNode, UltraTreeState.InEdit, UltraTreeState.NodeExpanded, SpecialKeys.Alt, 0 ),

					// page up changes the active node
					new TreeKeyActionMapping( Keys.PageUp, UltraTreeAction.PageUp, UltraTreeState.InEdit, 0, SpecialKeys.AltCtrl, 0 ),

					// page down changes the active node 
					new TreeKeyActionMapping( Keys.PageDown, UltraTreeAction.PageDown, UltraTreeState.InEdit, 0, SpecialKeys.AltCtrl, 0 ),

					// exit edit mode
					new TreeKeyActionMapping( Keys.Escape, UltraTreeAction.ExitEditMode, 0, UltraTreeState.InEdit, SpecialKeys.Alt, 0 ),

					// exit edit mode and save
					new TreeKeyActionMapping( Keys.Enter, UltraTreeAction.ExitEditModeAndSave, 0, UltraTreeState.InEdit, SpecialKeys.Alt, 0 ),

					// f2 begins editing a node
                    // 
					new TreeKeyActionMapping( Keys.F2, UltraTreeAction.EnterEditMode, UltraTreeState.InEdit, 0, SpecialKeys.Alt, 0 ),

					// f2 exits editing and saves the changes if we are editing
					new TreeKeyActionMapping( Keys.F2, UltraTreeAction.ExitEditModeAndSave, 0, UltraTreeState.InEdit, SpecialKeys.Alt, 0 ),

					// expand all nodes hierarchically with the '*' key
					new TreeKeyActionMapping( Keys.Multiply, UltraTreeAction.ExpandAllNode, UltraTreeState.InEdit, 0, SpecialKeys.All, 0 ),

					// plus key expands a node
					new TreeKeyActionMapping( Keys.Add, UltraTreeAction.ExpandNode, UltraTreeState.InEdit, UltraTreeState.NodeExpandable, SpecialKeys.Alt, 0 ),

					// minus key closes a node
					new TreeKeyActionMapping( Keys.Subtract, UltraTreeAction.CollapseNode, UltraTreeState.InEdit, UltraTreeState.NodeExpanded, SpecialKeys.Alt, 0 ),

					// backspace key sets us to the parent node if we have one
					new TreeKeyActionMapping( Keys.Back, UltraTreeAction.ParentNode, UltraTreeState.InEdit, UltraTreeState.NodeChild, SpecialKeys.AltCtrl, 0 ),

					// ctrl+space toggles the selection of the node
                    // 
					new TreeKeyActionMapping( Keys.Space, UltraTreeAction.ToggleSelection, UltraTreeState.InEdit, 0, SpecialKeys.Alt, SpecialKeys.Ctrl ),

					// space key clears all selected nodes
                    // 
					new TreeKeyActionMapping( Keys.Space, UltraTreeAction.ClearAllSelectedNodes, UltraTreeState.InEdit, 0, SpecialKeys.AltCtrl, 0 ),

					// space key selects the node
					new TreeKeyActionMapping( Keys.Space, UltraTreeAction.SelectActiveNode, UltraTreeState.InEdit, 0, SpecialKeys.AltCtrl, 0 ),

					// space key toggles the checkbox state of the node if the node is a checkbox
                    // 
					new TreeKeyActionMapping( Keys.Space, UltraTreeAction.ToggleCheckbox, UltraTreeState.InEdit, UltraTreeState.IsCheckbox, SpecialKeys.AltCtrl, 0 ),

					// space key checks the option button of the node if the node is a radio buttong
                    // 
					new TreeKeyActionMapping( Keys.Space, UltraTreeAction.CheckOptionButton, UltraTreeState.InEdit, UltraTreeState.IsOptionButton, SpecialKeys.AltCtrl, 0 ),

					// delete key deletes the nodes
					new TreeKeyActionMapping( Keys.Delete, UltraTreeAction.DeleteNodes, UltraTreeState.InEdit, 0, SpecialKeys.AltCtrl, 0 ),

					// ctrl+right expands a node
                    // 
					new TreeKeyActionMapping( Keys.Right, UltraTreeAction.ExpandNode, UltraTreeState.InEdit, UltraTreeState.NodeExpandable, SpecialKeys.Alt, SpecialKeys.Ctrl ),

					// ctrl+left closes a node
					new TreeKeyActionMapping( Keys.Left, UltraTreeAction.CollapseNode, UltraTreeState.InEdit, UltraTreeState.NodeExpanded, SpecialKeys.Alt, SpecialKeys.Ctrl ),

					// ctrl+up changes the active node, but does not change the selected node
					new TreeKeyActionMapping( Keys.Up, UltraTreeAction.PrevNodeNoSelect, UltraTreeState.InEdit, 0, SpecialKeys.Alt, SpecialKeys.Ctrl ),

					// ctrl+down changes the active node, but does not change the selected node
					new TreeKeyActionMapping( Keys.Down, UltraTreeAction.NextNodeNoSelect, UltraTreeState.InEdit, 0, SpecialKeys.Alt, SpecialKeys.Ctrl ),

					// ctrl+home changes the active node, but does not change the selected node
					new TreeKeyActionMapping( Keys.Home, UltraTreeAction.FirstNodeNoSelect, UltraTreeState.InEdit, 0, SpecialKeys.Alt, SpecialKeys.Ctrl ),

					// ctrl+end changes the active node, but does not change the selected node
                    new TreeKeyActionMapping( Keys.End, UltraTreeAction.LastNodeNoSelect, UltraTreeState.InEdit, 0, SpecialKeys.Alt, SpecialKeys.Ctrl ),

					// page up change the active node, but do not change the selected node
					new TreeKeyActionMapping( Keys.PageUp, UltraTreeAction.PageUpNoSelect, UltraTreeState.InEdit, 0, SpecialKeys.Alt, SpecialKeys.Ctrl ),

					// page down change the active node, but do not change the selected node
                    new TreeKeyActionMapping( Keys.PageDown, UltraTreeAction.PageDownNoSelect, UltraTreeState.InEdit, 0, SpecialKeys.Alt, SpecialKeys.Ctrl )
				};

			// The entries are added in the order listed, so several entries for one key, such as
			// Space, keep this relative order in the collection.
			foreach (TreeKeyActionMapping mapping in defaultMappings)
			{
				this.Add( mapping );
			}
		}

        #endregion //LoadDefaultMappings

        #region Indexer

        /// <summary>
		/// Indexer
		/// </summary>
		public TreeKeyActionMapping this[ int index ]
		{
			get
			{
				// The mappings are verified as loaded before indexing, as every other access in
				// this class does.
				this.VerifyMappingsAreLoaded();
				return (TreeKeyActionMapping)this.GetItem( index );
			}
			set 
			{ 
				this.VerifyMappingsAreLoaded();
				// The mapping at the index is replaced in the underlying list.
				this.List[ index ] = value;
			}
		}
		#endregion //Indexer

		#region GetEnumerator

		/// <summary>
		/// GetEnumerator
		/// </summary>
		public new TreeKeyActionMappingEnumerator GetEnumerator( ) // avoid conflict with CollectionBase.GetEnumerator
		{
			this.VerifyMappingsAreLoaded();
			return new TreeKeyActionMappingEnumerator( this );
		}
		#endregion // GetEnumerator

		#region Typed TreeKeyActionMappingEnumerator
		/// <summary>
		///Type-specific enumeration class, used by TreeKeyActionMappings.GetEnumerator.
		/// </summary>
		public class TreeKeyActionMappingEnumerator : Infragistics.Shared.DisposableObjectEnumeratorBase
		{
            #region Constructor

            /// <summary>
			/// Initializes a new TreeKeyActionMappingEnumerator.
			/// </summary>
			/// <param name="mappings">The KeyActionMappings collection that will be enumerated.</param>
			public TreeKeyActionMappingEnumerator( TreeKeyActionMappings mappings ) : 
                base ( mappings )
			{
			}

			/// <summary>
			/// Gets the current element in the collection.
			/// </summary>
			public new TreeKeyActionMapping Current
			{
				// This is a typed view of the base enumerator's current item.
				get { return (TreeKeyActionMapping)base.Current; }
			}
            #endregion //Constructor
        }
		#endregion // Typed TreeKeyActionMappingEnumerator

        #region IsActionAllowed
        /// <summary>
		/// Determines whether the specified action is allowed in the specified state.
		/// </summary>
		public bool IsActionAllowed( UltraTreeAction actionCode, UltraTreeState currentState )
		{
			this.VerifyMappingsAreLoaded();
			// An action is allowed when any mapping for it has all of its required states present
			// and none of its disallowed states present. Modifier keys are not considered here.
			// For example, ExpandNode in the state NodeExpandable matches the Right entry, whose
			// requirement is NodeExpandable and whose exclusion is InEdit. Adding InEdit to the
			// state makes every ExpandNode entry fail.
			for (int i = 0; i < this.Count; i++)
				if (this[i].ActionCode == actionCode && (currentState & this[i].StateRequired) == this[i].StateRequired && (currentState & this[i].StateDisallowed) == (UltraTreeState)0)
					return true;

			// When no mapping matches, including when the collection is empty, the action is not
			// allowed.
			return false;
        }
        #endregion //IsActionAllowed
    }
}
