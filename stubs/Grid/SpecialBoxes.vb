' Stands in for the grid's special boxes (SpecialBoxBase, AddNewBox), the row summary values and
' the row filter conditions that no file holds.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.Serialization

Public MustInherit Class SpecialBoxBase
    Inherits SubObjectBase

    Private _layout As UltraGridLayout
    Private _prompt As String
    Private _hidden As Boolean
    Private _borderStyle As UIElementBorderStyle = UIElementBorderStyle.Default
    Private _appearanceHolder As AppearanceHolder

    Protected Sub New(ByVal layout As UltraGridLayout)
        Me._layout = layout
        Me._hidden = Me.DefaultHidden
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        For Each entry As SerializationEntry In info
            Select Case entry.Name
                Case "Prompt" : Me._prompt = CStr(entry.Value)
                Case "Hidden" : Me._hidden = CBool(entry.Value)
                Case "BorderStyle" : Me._borderStyle = CType(entry.Value, UIElementBorderStyle)
                Case "Tag" : Me.DeserializeTag(entry)
            End Select
        Next
    End Sub

    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Return Me._layout
        End Get
    End Property

    Friend MustOverride ReadOnly Property DefaultPrompt() As String
    Friend MustOverride ReadOnly Property DefaultHidden() As Boolean

    Public Property Prompt() As String
        Get
            Return If(Me._prompt, Me.DefaultPrompt)
        End Get
        Set(ByVal value As String)
            Me._prompt = value
            Me.NotifyPropChange(PropertyIds.Caption)
        End Set
    End Property

    Public Property Hidden() As Boolean
        Get
            Return Me._hidden
        End Get
        Set(ByVal value As Boolean)
            If value = Me._hidden Then Return
            Me._hidden = value
            Me.NotifyPropChange(PropertyIds.Hidden)
            If Me._layout IsNot Nothing Then Me._layout.DirtyGridElement(True)
        End Set
    End Property

    Public Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me._borderStyle
        End Get
        Set(ByVal value As UIElementBorderStyle)
            Me._borderStyle = value
            Me.NotifyPropChange(PropertyIds.BorderStyle)
        End Set
    End Property

    Public Property Appearance() As AppearanceBase
        Get
            Return Me.AppearanceHolder.Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.AppearanceHolder.Appearance = value
        End Set
    End Property

    Private ReadOnly Property AppearanceHolder() As AppearanceHolder
        Get
            If Me._appearanceHolder Is Nothing Then
                Me._appearanceHolder = New AppearanceHolder()
                AddHandler Me._appearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                Me.UpdateAppearanceCollection()
            End If
            Return Me._appearanceHolder
        End Get
    End Property

    ' The size the prompt text takes in the box's font.
    Friend ReadOnly Property PromptSize() As Size
        Get
            Dim text As String = Me.Prompt
            If text Is Nothing OrElse text.Length = 0 Then Return Size.Empty
            Dim appData As New AppearanceData()
            Me.ResolveAppearance(appData, AppearancePropFlags.FontData)
            Return Me._layout.GetResolvedPreferredSize(appData, text)
        End Get
    End Property

    ' Handles a change of the box's own appearance; False when the change came from elsewhere.
    Friend Function SpecialBoxBasePropChanged(ByVal propChange As PropChangeInfo) As Boolean
        If Me._appearanceHolder Is Nothing OrElse propChange.Source IsNot Me._appearanceHolder Then Return False
        Me.NotifyPropChange(PropertyIds.Appearance, propChange)
        If Me._layout IsNot Nothing Then Me._layout.DirtyGridElement(True)
        Return True
    End Function

    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        Me.SpecialBoxBasePropChanged(propChange)
    End Sub

    Friend Overridable Sub ResolveSpecialBoxAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags)
        Me.ResolveAppearance(appData, requestedProps)
    End Sub

    ' The box's appearance over the grid's colours.
    Public Sub ResolveAppearance(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        If Me._appearanceHolder IsNot Nothing AndAlso Me._appearanceHolder.HasAppearance Then AppearanceData.MergeAppearance(appData, Me._appearanceHolder.Appearance.Data, requestedProps)
        Dim request As New AppearanceRequest(GetType(SpecialBoxBase), requestedProps)
        Me._layout.ResolveColors(appData, request, SystemColors.ControlDark, SystemColors.ControlDarkDark, SystemColors.ControlText)
        requestedProps = request.UnresolvedProps
    End Sub

    Friend Overridable Sub UpdateAppearanceCollection()
        If Me._appearanceHolder IsNot Nothing AndAlso Me._layout IsNot Nothing Then Me._appearanceHolder.Collection = Me._layout.Appearances
    End Sub

    Friend Overridable Sub CopyFrom(ByVal source As SpecialBoxBase, ByVal categories As PropertyCategories)
        If (categories And PropertyCategories.General) = 0 Then Return
        Me._prompt = source._prompt
        Me._hidden = source._hidden
        Me._borderStyle = source._borderStyle
    End Sub

    Public Overrides Function ShouldSerialize() As Boolean
        Return Me._prompt IsNot Nothing OrElse Me._hidden <> Me.DefaultHidden OrElse Me._borderStyle <> UIElementBorderStyle.Default OrElse MyBase.ShouldSerialize()
    End Function

    Public Overridable Sub Reset()
        Me._prompt = Nothing
        Me._borderStyle = UIElementBorderStyle.Default
        If Me._appearanceHolder IsNot Nothing Then Me._appearanceHolder.Reset()
    End Sub

    Friend Sub SerializeProperties(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        If Me._prompt IsNot Nothing Then info.AddValue("Prompt", Me._prompt)
        If Me._hidden <> Me.DefaultHidden Then info.AddValue("Hidden", Me._hidden)
        If Me._borderStyle <> UIElementBorderStyle.Default Then info.AddValue("BorderStyle", Me._borderStyle)
        Me.SerializeTag(info)
    End Sub
End Class

' The box below the rows with a button per band that adds a row to it.
Public Class AddNewBox
    Inherits SpecialBoxBase

    Friend Const MINOFFSET_NEWBUTTON_X As Integer = 6
    Friend Const MINOFFSET_NEWBUTTON_Y As Integer = 4
    Friend Const MINOFFSET_NEWBUTTONINDENT_X As Integer = 10
    Friend Const MINOFFSET_NEWBUTTONCHILD_Y As Integer = 4
    Friend Const MINOFFSET_NEWCOMPACT_X As Integer = 4
    Friend Const MINOFFSET_NEWCOMPACT_Y As Integer = 2
    Friend Const MINOFFSET_CONNECTOR_Y As Integer = 3

    Private _style As AddNewBoxStyle = AddNewBoxStyle.Default
    Private _buttonStyle As UIElementButtonStyle = UIElementButtonStyle.Default
    Private _buttonAppearanceHolder As AppearanceHolder

    Friend Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub

    Friend Overrides ReadOnly Property DefaultPrompt() As String
        Get
            Return Infragistics.Shared.SR.GetString("AddNewBoxDefaultPrompt")
        End Get
    End Property

    Friend Overrides ReadOnly Property DefaultHidden() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Property Style() As AddNewBoxStyle
        Get
            Return If(Me._style = AddNewBoxStyle.Default, AddNewBoxStyle.Standard, Me._style)
        End Get
        Set(ByVal value As AddNewBoxStyle)
            Me._style = value
            Me.NotifyPropChange(PropertyIds.Style)
        End Set
    End Property

    Public Property ButtonStyle() As UIElementButtonStyle
        Get
            Return Me._buttonStyle
        End Get
        Set(ByVal value As UIElementButtonStyle)
            Me._buttonStyle = value
            Me.NotifyPropChange(PropertyIds.Style)
        End Set
    End Property

    Friend ReadOnly Property ButtonStyleResolved() As UIElementButtonStyle
        Get
            Return If(Me._buttonStyle = UIElementButtonStyle.Default, UIElementButtonStyle.Button3D, Me._buttonStyle)
        End Get
    End Property

    Friend ReadOnly Property ButtonHeight() As Integer
        Get
            Return Me.Layout.Grid.Font.Height + 4
        End Get
    End Property

    ' The width the text takes on a button.
    Friend Function GetTextBestSize(ByVal text As String) As Integer
        Dim appData As New AppearanceData()
        Me.ResolveButtonAppearance(appData, AppearancePropFlags.FontData)
        Return Me.Layout.GetResolvedPreferredSize(appData, text).Width + 8
    End Function

    Public ReadOnly Property ButtonAppearance() As AppearanceBase
        Get
            If Me._buttonAppearanceHolder Is Nothing Then
                Me._buttonAppearanceHolder = New AppearanceHolder()
                AddHandler Me._buttonAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If
            Return Me._buttonAppearanceHolder.Appearance
        End Get
    End Property

    Friend Sub ResolveButtonAppearance(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        If Me._buttonAppearanceHolder IsNot Nothing AndAlso Me._buttonAppearanceHolder.HasAppearance Then AppearanceData.MergeAppearance(appData, Me._buttonAppearanceHolder.Appearance.Data, requestedProps)
        Dim request As New AppearanceRequest(GetType(AddNewBox), requestedProps)
        Me.Layout.ResolveColors(appData, request, SystemColors.Control, SystemColors.ControlDark, SystemColors.ControlText)
        requestedProps = request.UnresolvedProps
    End Sub
End Class

' How a summary is worked out over the rows of a column.
Public Class SummarySettings
    Inherits KeyedSubObjectBase

    Private _sourceColumn As UltraGridColumn
    Private _displayInGroupBy As Boolean = True

    Friend Sub New(ByVal key As String, ByVal sourceColumn As UltraGridColumn)
        MyBase.New(key)
        Me._sourceColumn = sourceColumn
    End Sub

    Public ReadOnly Property SourceColumn() As UltraGridColumn
        Get
            Return Me._sourceColumn
        End Get
    End Property

    Public Property DisplayInGroupBy() As Boolean
        Get
            Return Me._displayInGroupBy
        End Get
        Set(ByVal value As Boolean)
            Me._displayInGroupBy = value
        End Set
    End Property
End Class

' A summary (the sum of the column) over a rows collection.
Public Class SummaryValue
    Inherits SubObjectBase

    Private _settings As SummarySettings
    Private _rows As RowsCollection

    Friend Sub New(ByVal settings As SummarySettings, ByVal rows As RowsCollection)
        Me._settings = settings
        Me._rows = rows
    End Sub

    Public ReadOnly Property SummarySettings() As SummarySettings
        Get
            Return Me._settings
        End Get
    End Property

    Public ReadOnly Property Value() As Decimal
        Get
            Dim sum As Decimal = 0
            For Each row As UltraGridRow In Me._rows
                Dim v As Object = row.GetCellValue(Me._settings.SourceColumn)
                If v IsNot Nothing AndAlso Not TypeOf v Is DBNull AndAlso IsNumeric(v) Then sum += Convert.ToDecimal(v)
            Next
            Return sum
        End Get
    End Property

    Public ReadOnly Property SummaryText() As String
        Get
            Return Me.Value.ToString(Me._settings.SourceColumn.Format)
        End Get
    End Property
End Class

Public Class SummaryValuesCollection
    Inherits SubObjectsCollectionBase

    Default Public ReadOnly Property Item(ByVal index As Integer) As SummaryValue
        Get
            Return CType(Me.List(index), SummaryValue)
        End Get
    End Property
End Class

Public Enum FilterComparisionOperator
    Equals
    NotEquals
    LessThan
    LessThanOrEqualTo
    GreaterThan
    GreaterThanOrEqualTo
    [Like]
End Enum

' One condition of a row filter: the column's value compared with a value.
<Serializable()> _
Public Class FilterCondition
    Inherits SubObjectBase

    Private _column As UltraGridColumn
    Private _operator As FilterComparisionOperator
    Private _compareValue As Object

    Public Sub New(ByVal column As UltraGridColumn, ByVal comparisionOperator As FilterComparisionOperator, ByVal compareValue As Object)
        Me._column = column
        Me._operator = comparisionOperator
        Me._compareValue = compareValue
    End Sub

    Friend Function Clone() As FilterCondition
        Return New FilterCondition(Me._column, Me._operator, Me._compareValue)
    End Function

    Public Function IsRowMatched(ByVal row As UltraGridRow) As Boolean
        Dim value As Object = row.GetCellValue(Me._column)
        If Me._operator = FilterComparisionOperator.Like Then Return Convert.ToString(value) Like Convert.ToString(Me._compareValue)
        Dim result As Integer = RowsCollection.CompareValues(value, Me._compareValue)
        Select Case Me._operator
            Case FilterComparisionOperator.Equals : Return result = 0
            Case FilterComparisionOperator.NotEquals : Return result <> 0
            Case FilterComparisionOperator.LessThan : Return result < 0
            Case FilterComparisionOperator.LessThanOrEqualTo : Return result <= 0
            Case FilterComparisionOperator.GreaterThan : Return result > 0
            Case Else : Return result >= 0
        End Select
    End Function
End Class

<Serializable()> _
Public Class FilterConditionsCollection
    Inherits SubObjectsCollectionBase

    Private _owner As ColumnFilter

    Friend Sub New(ByVal owner As ColumnFilter)
        Me._owner = owner
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As FilterCondition
        Get
            Return CType(Me.List(index), FilterCondition)
        End Get
    End Property

    Public Function Add(ByVal condition As FilterCondition) As Integer
        Dim index As Integer = Me.InternalAdd(condition)
        Me.NotifyPropChange(PropertyIds.ColumnFilter)
        Return index
    End Function

    Public Sub Clear()
        Me.InternalClear()
        Me.NotifyPropChange(PropertyIds.ColumnFilter)
    End Sub

    Friend Sub InitFromClone(ByVal source As FilterConditionsCollection)
        Me.InternalClear()
        For Each condition As FilterCondition In source
            Me.InternalAdd(condition.Clone())
        Next
    End Sub
End Class
