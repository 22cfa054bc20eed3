' Stands in for the grid's enumerations, event ids and delegates (the grid core is not in the repository).

Public Enum PropertyIds
    Activation
    AddButtonCaption
    AlphaBlendEnabled
    Appearance
    AutoEdit
    AutoPreviewEnabled
    AutoPreviewField
    AutoPreviewHidden
    AutoPreviewMaxLines
    AutoSize
    Band
    BandLabelAppearance
    BandLabelBorderStyle
    BorderStyle
    Caption
    CaptionAppearance
    CardView
    Cell
    CellActivation
    CellAppearance
    Cells
    ColHeaderLines
    ColHeadersVisible
    ColScrollRegions
    Column
    ColumnFilter
    ColumnFilters
    Columns
    DataChanged
    DataType
    Delete
    Description
    DropDownStyle
    Expandable
    Expanded
    Format
    GroupByBox
    GroupByBoxStyle
    GroupHeaderLines
    GroupHeadersVisible
    Groups
    Header
    HeaderVisible
    Height
    Hidden
    Indentation
    LevelCount
    LogicalOperator
    Override
    Padding
    PromptAppearance
    Remove
    RowConnectorColor
    RowConnectorStyle
    RowScrollRegions
    RowSpacingAfter
    RowSpacingBefore
    Rows
    Scrollbar
    Scrollbars
    Selected
    ShowBandLabels
    SizingMode
    SortIndicator
    Style
    SummaryFooterCaption
    TabStop
    VisiblePosition
    Width
End Enum

' After events are 2-23 and before events 24-52 (GridEventManager's index tables).
Public Enum GridEventIds
    InitializeLayout = 0
    InitializeRow = 1
    AfterCellUpdate = 2
    AfterRowActivate = 3
    AfterSortChange = 4
    AfterCellCancelUpdate = 5
    AfterColRegionSize = 6
    AfterRowRegionSize = 7
    AfterRowRegionScroll = 8
    AfterGroupPosChanged = 9
    AfterRowsDeleted = 10
    AfterCellActivate = 11
    BeforeCellUpdate = 24
    BeforeRowsDeleted = 25
    BeforeCellDeactivate = 26
    BeforeRowRegionSplit = 27
    BeforeCellCancelUpdate = 28
    BeforeAutoSizeEdit = 29
    BeforeRowRegionScroll = 30
    BeforeGroupPosChanged = 31
    BeforeSortChange = 32
    ClickCellButton = 53
    CellDataError = 54
    CellChange = 55
    [Error] = 56
    InitializeGroupByRow = 57
End Enum

Public Enum ComboEventIds
    MouseEnterElement
    MouseLeaveElement
    InitializeLayout
    AfterDropDown
    AfterCloseUp
    BeforeDropDown
    InitializeRow
    RowSelected
    ValueChanged
End Enum

Public Enum DropDownEventIds
    InitializeLayout
    InitializeRow
    RowSelected
End Enum

<Flags()> Public Enum EventGroups
    AllEvents = 0
    BeforeEvents = 1
    AfterEvents = 2
End Enum

Public Enum UltraGridAction
    NextRow
    PrevRow
    FirstRowInGrid
    LastRowInGrid
    PageDownRow
    PageUpRow
    NextCell
    PrevCell
    AboveCell
    BelowCell
    FirstCellInRow
    LastCellInRow
    EnterEditMode
    ExitEditMode
    ToggleEditMode
    DeleteRows
    ActivateCell
    UndoCell
End Enum

<Flags()> Public Enum UltraGridState As Long
    InEdit = 1
    Cell = 2
    Row = 4
    FirstRow = 8
    LastRow = 16
    FirstCell = 32
    LastCell = 64
    HasEdit = 128
End Enum

Public Enum UltraComboAction
    ToggleDropdown
    Dropdown
    CloseDropdown
    FirstRow
    LastRow
    NextRow
    PrevRow
    PageDown
    PageUp
End Enum

Public Enum UltraComboStyle
    DropDown
    DropDownList
End Enum

<Flags()> Public Enum UltraComboState As Long
    HasActiveRow = 1
    IsDroppedDown = 2
    Editable = 4
End Enum

<Flags()> Public Enum ColumnSearchFlags
    [Next] = 1
    Previous = 2
    Above = 4
    Below = 8
    Top = 16
    Bottom = 32
    First = 64
    Last = 128
End Enum

Public Enum ColumnStyle
    [Default]
    Edit
    EditButton
    CheckBox
    TriStateCheckBox
    DropDown
    DropDownList
    DropDownValidate
    Button
End Enum

Public Enum RowScrollAction
    LineUp
    LineDown
    PageUp
    PageDown
    Top
    Bottom
End Enum

Public Enum Scrollbars
    [Default]
    None
    Vertical
    Horizontal
    Both
    Automatic
End Enum

Public Enum Scrollbar
    [Default]
    Show
    ShowIfNeeded
    Hide
End Enum

Public Enum ShowBandLabels
    [Default]
    None
    IntermediateBandsOnly
    All
    AllWithGroupByColumnsOnly
End Enum

' Ordered from the least to the most restrictive (cells combine activations with Math.Max).
Public Enum Activation
    AllowEdit
    NoEdit
    ActivateOnly
    Disabled
End Enum

Public Enum SelectChangeCategory
    Row
    Cell
    Column
    Group
    Band
End Enum

Public Enum ButtonDisplayStyle
    OnMouseEnter
    Always
    OnRowActivate
    OnCellActivate
End Enum

Public Enum ErrorType
    Generic
    Data
    Mask
End Enum

Public Enum ShowExpansionIndicator
    [Default]
    Always
    Never
End Enum

Public Enum CardStyle
    MergedLabels
    StandardLabels
    VariableHeight
    Compressed
End Enum

Public Enum UpdateMode
    OnRowChangeOrLostFocus
    OnRowChange
    OnCellChange
    OnCellChangeOrLostFocus
    OnUpdate
End Enum

Public Enum Nullable
    Automatic
    Null
    EmptyString
End Enum

Public Enum [Case]
    Unchanged
    Upper
    Lower
End Enum

Public Enum DropPosition
    Left
    Right
End Enum

Public Enum DataErrorSource
    Unspecified
    CellUpdate
    RowUpdate
    RowDelete
End Enum

Public Enum SizingMode
    Free
    Fixed
End Enum

Public Enum FilterLogicalOperator
    [And]
    [Or]
End Enum

Public Enum AddNewBoxStyle
    [Default]
    Standard
    Compact
End Enum

Public Enum ViewStyleBand
    Vertical
    Horizontal
    OutlookGroupBy
End Enum

Public Enum CellClickAction
    [Default]
    Edit
    RowSelect
    CellSelect
End Enum

Public Enum ViewStyle
    MultiBand
    SingleBand
End Enum

Public Enum ScrollStyle
    Deferred
    Immediate
End Enum

Public Enum PosChanged
    Moved
    Swapped
    Sized
End Enum

Public Enum GroupByBoxStyle
    Full
    Compact
End Enum

Public Enum CursorKind
    None
    DropHere
    NoDrop
End Enum

Public Enum DragKind
    None
    Header
    GroupByButton
End Enum

Public Enum RefreshRow
    None
    FireInitializeRow
    ReloadData
    RefreshDisplay
End Enum

Public Enum AllowGroupMoving
    [Default]
    NotAllowed
    WithinBand
End Enum

Public Enum TipStyle
    [Default]
    Show
    Hide
End Enum

Public Enum RowSizingArea
    [Default]
    RowSelectorsOnly
    EntireRow
End Enum

Public Enum BandOrigin
    PreRowArea
    RowSelector
    RowCellArea
End Enum

Public Enum SortIndicator
    None
    Ascending
    Descending
    Disabled
End Enum

Public Enum SelectType
    [Default]
    None
    [Single]
    Extended
    SingleAutoDrag
    ExtendedAutoDrag
End Enum

Public Enum HeaderClickAction
    [Default]
    [Select]
    SortSingle
    SortMulti
End Enum

Public Enum AllowAddNew
    [Default]
    No
    Yes
End Enum

Public Enum AllowColMoving
    [Default]
    NotAllowed
    WithinBand
End Enum

Public Enum AllowColSizing
    [Default]
    None
    Free
    Synchronized
End Enum

Public Enum AllowColSwapping
    [Default]
    NotAllowed
    WithinBand
End Enum

Public Enum AllowGroupSwapping
    [Default]
    NotAllowed
    WithinBand
End Enum

Public Enum AllowRowSummaries
    [Default]
    [False]
    [True]
End Enum

Public Enum ChildRow
    First
    Last
End Enum

Public Delegate Sub InitializeLayoutEventHandler(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)
Public Delegate Sub InitializeRowEventHandler(ByVal sender As Object, ByVal e As InitializeRowEventArgs)
Public Delegate Sub RowSelectedEventHandler(ByVal sender As Object, ByVal e As RowSelectedEventArgs)
Public Delegate Sub CellEventHandler(ByVal sender As Object, ByVal e As CellEventArgs)
Public Delegate Sub BandEventHandler(ByVal sender As Object, ByVal e As BandEventArgs)
Public Delegate Sub BeforeCellUpdateEventHandler(ByVal sender As Object, ByVal e As BeforeCellUpdateEventArgs)
Public Delegate Sub BeforeRowsDeletedEventHandler(ByVal sender As Object, ByVal e As BeforeRowsDeletedEventArgs)
Public Delegate Sub BeforeRowRegionSplitEventHandler(ByVal sender As Object, ByVal e As BeforeRowRegionSplitEventArgs)
Public Delegate Sub RowScrollRegionEventHandler(ByVal sender As Object, ByVal e As RowScrollRegionEventArgs)
Public Delegate Sub ColScrollRegionEventHandler(ByVal sender As Object, ByVal e As ColScrollRegionEventArgs)
Public Delegate Sub CancelableCellEventHandler(ByVal sender As Object, ByVal e As CancelableCellEventArgs)
Public Delegate Sub CancelableAutoSizeEditEventHandler(ByVal sender As Object, ByVal e As CancelableAutoSizeEditEventArgs)
Public Delegate Sub CellDataErrorEventHandler(ByVal sender As Object, ByVal e As CellDataErrorEventArgs)
Public Delegate Sub ErrorEventHandler(ByVal sender As Object, ByVal e As ErrorEventArgs)
Public Delegate Sub InitializeGroupByRowEventHandler(ByVal sender As Object, ByVal e As InitializeGroupByRowEventArgs)
Public Delegate Sub BeforeSortChangeEventHandler(ByVal sender As Object, ByVal e As BeforeSortChangeEventArgs)
Public Delegate Sub BeforeRowRegionScrollEventHandler(ByVal sender As Object, ByVal e As BeforeRowRegionScrollEventArgs)
Public Delegate Sub BeforeGroupPosChangedEventHandler(ByVal sender As Object, ByVal e As BeforeGroupPosChangedEventArgs)
Public Delegate Sub AfterGroupPosChangedEventHandler(ByVal sender As Object, ByVal e As AfterGroupPosChangedEventArgs)
