' Stands in for the grid's override (UltraGridOverride): the settings a layout or band sets for its
' rows, cells and headers; unset values fall back to the layout's override, then to the defaults.
Imports System.ComponentModel

<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class UltraGridOverride
    Inherits SubObjectBase

    Private _allowAddNew As AllowAddNew
    Private _allowColMoving As AllowColMoving
    Private _allowColSizing As AllowColSizing
    Private _allowColSwapping As AllowColSwapping
    Private _allowDelete As DefaultableBoolean
    Private _allowGroupBy As DefaultableBoolean
    Private _allowGroupMoving As AllowGroupMoving
    Private _allowGroupSwapping As AllowGroupSwapping
    Private _allowRowFiltering As DefaultableBoolean
    Private _allowRowSummaries As AllowRowSummaries
    Private _allowUpdate As DefaultableBoolean
    Private _borderStyleCell As UIElementBorderStyle
    Private _borderStyleRow As UIElementBorderStyle
    Private _borderStyleHeader As UIElementBorderStyle
    Private _cellClickAction As CellClickAction
    Private _headerClickAction As HeaderClickAction
    Private _rowSelectors As DefaultableBoolean
    Private _selectTypeCell As SelectType
    Private _selectTypeCol As SelectType
    Private _selectTypeRow As SelectType
    Private _tipStyleCell As TipStyle
    Private _defaultColWidth As Integer
    Private _defaultRowHeight As Integer
    Private _cellSpacing As Integer = -1
    Private _rowSpacing As Integer = -1
    Private _rowAppearance As AppearanceHolder
    Private _cellAppearance As AppearanceHolder
    Private _headerAppearance As AppearanceHolder
    Private _selectedRowAppearance As AppearanceHolder
    Private _groupByRowAppearance As AppearanceHolder

    Private Sub SetValue(Of T)(ByRef field As T, ByVal value As T)
        If Object.Equals(field, value) Then Return
        field = value
        Me.NotifyPropChange(PropertyIds.Override)
    End Sub

#Region "Behaviour"
    Public Property AllowAddNew() As AllowAddNew
        Get
            Return Me._allowAddNew
        End Get
        Set(ByVal value As AllowAddNew)
            Me.SetValue(Me._allowAddNew, value)
        End Set
    End Property

    Public Property AllowColMoving() As AllowColMoving
        Get
            Return Me._allowColMoving
        End Get
        Set(ByVal value As AllowColMoving)
            Me.SetValue(Me._allowColMoving, value)
        End Set
    End Property

    Public Property AllowColSizing() As AllowColSizing
        Get
            Return Me._allowColSizing
        End Get
        Set(ByVal value As AllowColSizing)
            Me.SetValue(Me._allowColSizing, value)
        End Set
    End Property

    Public Property AllowColSwapping() As AllowColSwapping
        Get
            Return Me._allowColSwapping
        End Get
        Set(ByVal value As AllowColSwapping)
            Me.SetValue(Me._allowColSwapping, value)
        End Set
    End Property

    Public Property AllowDelete() As DefaultableBoolean
        Get
            Return Me._allowDelete
        End Get
        Set(ByVal value As DefaultableBoolean)
            Me.SetValue(Me._allowDelete, value)
        End Set
    End Property

    Public Property AllowGroupBy() As DefaultableBoolean
        Get
            Return Me._allowGroupBy
        End Get
        Set(ByVal value As DefaultableBoolean)
            Me.SetValue(Me._allowGroupBy, value)
        End Set
    End Property

    Public Property AllowGroupMoving() As AllowGroupMoving
        Get
            Return Me._allowGroupMoving
        End Get
        Set(ByVal value As AllowGroupMoving)
            Me.SetValue(Me._allowGroupMoving, value)
        End Set
    End Property

    Public Property AllowGroupSwapping() As AllowGroupSwapping
        Get
            Return Me._allowGroupSwapping
        End Get
        Set(ByVal value As AllowGroupSwapping)
            Me.SetValue(Me._allowGroupSwapping, value)
        End Set
    End Property

    Public Property AllowRowFiltering() As DefaultableBoolean
        Get
            Return Me._allowRowFiltering
        End Get
        Set(ByVal value As DefaultableBoolean)
            Me.SetValue(Me._allowRowFiltering, value)
        End Set
    End Property

    Public Property AllowRowSummaries() As AllowRowSummaries
        Get
            Return Me._allowRowSummaries
        End Get
        Set(ByVal value As AllowRowSummaries)
            Me.SetValue(Me._allowRowSummaries, value)
        End Set
    End Property

    Public Property AllowUpdate() As DefaultableBoolean
        Get
            Return Me._allowUpdate
        End Get
        Set(ByVal value As DefaultableBoolean)
            Me.SetValue(Me._allowUpdate, value)
        End Set
    End Property

    Public Property CellClickAction() As CellClickAction
        Get
            Return Me._cellClickAction
        End Get
        Set(ByVal value As CellClickAction)
            Me.SetValue(Me._cellClickAction, value)
        End Set
    End Property

    Public Property HeaderClickAction() As HeaderClickAction
        Get
            Return Me._headerClickAction
        End Get
        Set(ByVal value As HeaderClickAction)
            Me.SetValue(Me._headerClickAction, value)
        End Set
    End Property

    Public Property RowSelectors() As DefaultableBoolean
        Get
            Return Me._rowSelectors
        End Get
        Set(ByVal value As DefaultableBoolean)
            Me.SetValue(Me._rowSelectors, value)
        End Set
    End Property

    Public Property SelectTypeCell() As SelectType
        Get
            Return Me._selectTypeCell
        End Get
        Set(ByVal value As SelectType)
            Me.SetValue(Me._selectTypeCell, value)
        End Set
    End Property

    Public Property SelectTypeCol() As SelectType
        Get
            Return Me._selectTypeCol
        End Get
        Set(ByVal value As SelectType)
            Me.SetValue(Me._selectTypeCol, value)
        End Set
    End Property

    Public Property SelectTypeRow() As SelectType
        Get
            Return Me._selectTypeRow
        End Get
        Set(ByVal value As SelectType)
            Me.SetValue(Me._selectTypeRow, value)
        End Set
    End Property

    Public Property TipStyleCell() As TipStyle
        Get
            Return Me._tipStyleCell
        End Get
        Set(ByVal value As TipStyle)
            Me.SetValue(Me._tipStyleCell, value)
        End Set
    End Property
#End Region

#Region "Sizes and borders"
    Public Property DefaultColWidth() As Integer
        Get
            Return Me._defaultColWidth
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(Me._defaultColWidth, value)
        End Set
    End Property

    Public Property DefaultRowHeight() As Integer
        Get
            Return Me._defaultRowHeight
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(Me._defaultRowHeight, value)
        End Set
    End Property

    Public Property CellSpacing() As Integer
        Get
            Return Me._cellSpacing
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(Me._cellSpacing, value)
        End Set
    End Property

    Public Property RowSpacing() As Integer
        Get
            Return Me._rowSpacing
        End Get
        Set(ByVal value As Integer)
            Me.SetValue(Me._rowSpacing, value)
        End Set
    End Property

    Public Property BorderStyleCell() As UIElementBorderStyle
        Get
            Return Me._borderStyleCell
        End Get
        Set(ByVal value As UIElementBorderStyle)
            Me.SetValue(Me._borderStyleCell, value)
        End Set
    End Property

    Public Property BorderStyleRow() As UIElementBorderStyle
        Get
            Return Me._borderStyleRow
        End Get
        Set(ByVal value As UIElementBorderStyle)
            Me.SetValue(Me._borderStyleRow, value)
        End Set
    End Property

    Public Property BorderStyleHeader() As UIElementBorderStyle
        Get
            Return Me._borderStyleHeader
        End Get
        Set(ByVal value As UIElementBorderStyle)
            Me.SetValue(Me._borderStyleHeader, value)
        End Set
    End Property
#End Region

#Region "Appearances"
    Private Function Holder(ByRef holderField As AppearanceHolder) As AppearanceHolder
        If holderField Is Nothing Then
            holderField = New AppearanceHolder()
            AddHandler holderField.SubObjectPropChanged, Me.SubObjectPropChangeHandler
        End If
        Return holderField
    End Function

    Private Shared Function HasHolder(ByVal holderField As AppearanceHolder) As Boolean
        Return holderField IsNot Nothing AndAlso holderField.HasAppearance
    End Function

    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        Me.NotifyPropChange(PropertyIds.Appearance, propChange)
    End Sub

    Public Property RowAppearance() As AppearanceBase
        Get
            Return Me.Holder(Me._rowAppearance).Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.Holder(Me._rowAppearance).Appearance = value
            Me.NotifyPropChange(PropertyIds.Appearance)
        End Set
    End Property

    Public Property CellAppearance() As AppearanceBase
        Get
            Return Me.Holder(Me._cellAppearance).Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.Holder(Me._cellAppearance).Appearance = value
            Me.NotifyPropChange(PropertyIds.Appearance)
        End Set
    End Property

    Public Property HeaderAppearance() As AppearanceBase
        Get
            Return Me.Holder(Me._headerAppearance).Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.Holder(Me._headerAppearance).Appearance = value
            Me.NotifyPropChange(PropertyIds.Appearance)
        End Set
    End Property

    Public Property SelectedRowAppearance() As AppearanceBase
        Get
            Return Me.Holder(Me._selectedRowAppearance).Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.Holder(Me._selectedRowAppearance).Appearance = value
            Me.NotifyPropChange(PropertyIds.Appearance)
        End Set
    End Property

    Public Property GroupByRowAppearance() As AppearanceBase
        Get
            Return Me.Holder(Me._groupByRowAppearance).Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.Holder(Me._groupByRowAppearance).Appearance = value
            Me.NotifyPropChange(PropertyIds.Appearance)
        End Set
    End Property

    Friend ReadOnly Property HasSelectedRowAppearance() As Boolean
        Get
            Return HasHolder(Me._selectedRowAppearance)
        End Get
    End Property

    Friend ReadOnly Property HasGroupByRowAppearance() As Boolean
        Get
            Return HasHolder(Me._groupByRowAppearance)
        End Get
    End Property

    ' The row appearance (the selected row appearance when the request asks for it).
    Friend Sub ResolveRowAppearance(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        Dim holder As AppearanceHolder = If(request.ResolveSelectedRowAppearance, Me._selectedRowAppearance, Me._rowAppearance)
        If HasHolder(holder) Then AppearanceData.MergeAppearance(appData, holder.Appearance.Data, request.UnresolvedProps)
    End Sub

    Friend Sub ResolveCellAppearance(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        If HasHolder(Me._cellAppearance) Then AppearanceData.MergeAppearance(appData, Me._cellAppearance.Appearance.Data, request.UnresolvedProps)
    End Sub

    Friend Sub ResolveHeaderAppearance(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        If HasHolder(Me._headerAppearance) Then AppearanceData.MergeAppearance(appData, Me._headerAppearance.Appearance.Data, request.UnresolvedProps)
    End Sub

    ' Points the appearance holders at the layout's appearances collection.
    Friend Sub InitProxyOverrides()
        For Each holder As AppearanceHolder In New AppearanceHolder() {Me._rowAppearance, Me._cellAppearance, Me._headerAppearance, Me._selectedRowAppearance, Me._groupByRowAppearance}
            If holder IsNot Nothing AndAlso holder.Collection Is Nothing Then Me.NotifyPropChange(PropertyIds.Appearance)
        Next
    End Sub

    Friend Sub CopyFrom(ByVal source As UltraGridOverride)
        Me._allowAddNew = source._allowAddNew
        Me._allowDelete = source._allowDelete
        Me._allowUpdate = source._allowUpdate
        Me._cellClickAction = source._cellClickAction
        Me._headerClickAction = source._headerClickAction
        Me._rowSelectors = source._rowSelectors
        Me._selectTypeCell = source._selectTypeCell
        Me._selectTypeCol = source._selectTypeCol
        Me._selectTypeRow = source._selectTypeRow
        Me._borderStyleCell = source._borderStyleCell
        Me._borderStyleRow = source._borderStyleRow
        Me._defaultColWidth = source._defaultColWidth
        Me.NotifyPropChange(PropertyIds.Override)
    End Sub
#End Region
End Class
