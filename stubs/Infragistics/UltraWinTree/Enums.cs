// Stands in for the tree's enumerations (property ids, actions, states, event ids and settings).
using System;

namespace Infragistics.Win.UltraWinTree
{
	public enum PropertyIds
	{
		ActiveNode, ActiveNodeAppearance, AllowAutoDragExpand, AllowAutoDragScrolling, AllowDelete, AllowKeyboardSearch,
		Appearance, Appearances, AutoDragExpandDelay, BorderStyle, BorderStyleNode, CheckedState, DataKey,
		DrawImageBackground, Enabled, ExpandedNodeAppearance, FullRowSelect, HideSelection, HotTracking,
		HotTrackingNodeAppearance, ImageList, ImagePadding, ImageSize, Indent, IsExpanded, ItemHeight, LabelEdit,
		LeftImages, LeftImagesAlignment, LeftImagesSize, NodeAppearance, NodeConnectorColor, NodeConnectorStyle,
		NodeDoubleClickAction, NodeLevelOverrides, NodeStyle, Nodes, Override, PathSeparator, ReserveCheckBoxSpace,
		ReserveImageSpace, RightImages, RightImagesAlignment, RightImagesSize, ScrollBarLook, Scrollable, SelectType,
		SelectedNodeAppearance, ShowExpansionIndicator, ShowLines, ShowRootLines, Sort, SortComparer, Text,
		TipStyleNode, TopNode, Visible
	}

	public enum UltraTreeAction
	{
		NextNode, PrevNode, ParentNode, FirstNode, LastNode, PageUp, PageDown, ExpandNode, CollapseNode, ExpandAllNode,
		EnterEditMode, ExitEditMode, ExitEditModeAndSave, ToggleSelection, ClearAllSelectedNodes, SelectActiveNode,
		ToggleCheckbox, CheckOptionButton, DeleteNodes, PrevNodeNoSelect, NextNodeNoSelect, FirstNodeNoSelect,
		LastNodeNoSelect, PageUpNoSelect, PageDownNoSelect
	}

	// State bits of the active node (see UltraTree.CurrentState); the key mappings use the short names.
	[Flags]
	public enum UltraTreeState
	{
		NodeEditing = 1,
		NodeExpanded = 2,
		NodeHasParent = 4,
		NodeOnFirst = 8,
		NodeExpandable = 16,
		NodeCollapsible = 32,
		NodeHasChildren = 64,
		NodeOption = 128,
		NodeIsOptionButton = 256,
		Selectable = 512,
		InEdit = NodeEditing,
		NodeChild = NodeHasParent,
		IsCheckbox = NodeOption,
		IsOptionButton = NodeIsOptionButton
	}

	public enum TreeEventIds
	{
		AfterActivate, AfterCheck, AfterCollapse, AfterDelete, AfterExpand, AfterLabelEdit, AfterSelect,
		BeforeActivate, BeforeCheck, BeforeCollapse, BeforeDelete, BeforeExpand, BeforeLabelEdit, BeforeSelect,
		MouseEnterElement, MouseLeaveElement, Scroll, SelectionDragStart, ValidateLabelEdit, DoubleClick, KeyPress
	}

	public enum EventGroups { AllEvents, BeforeEvents, AfterEvents }

	public enum SelectType { Default, None, Single, Extended, SingleAutoDrag, ExtendedAutoDrag }

	public enum NodePosition { First, Last, Next, Previous }

	public enum ShowExpansionIndicator { Default, Always, Never, CheckOnDisplay, CheckOnExpand }

	public enum NodeStyle { Default, Standard, CheckBox, CheckBoxTriState, OptionButton }

	public enum SortType { Default, None, Ascending, Descending }

	public enum AllowAutoDragExpand { Default, Never, ExpandOnDragHover, ExpandOnDragHoverWhenExpansionIndicatorVisible }

	public enum Scrollbar { ShowIfNeeded, Show, Hide }

	public enum NodeDoubleClickAction { Default, ToggleExpansion }

	public enum ExpandAllType { OnlyNodesWithChildren, Always }

	public enum TipStyleNode { Default, Show, Hide }

	// Shares its values with UIElementBorderStyle (UltraTree.NodeConnectorBorderStyle casts it).
	public enum NodeConnectorStyle
	{
		Default = UIElementBorderStyle.Default,
		Solid = UIElementBorderStyle.Solid,
		Inset = UIElementBorderStyle.Inset,
		Raised = UIElementBorderStyle.Raised
	}
}
