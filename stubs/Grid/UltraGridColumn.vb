' Stands in for the grid's column (UltraGridColumn): bound to a list property or unbound, with its
' header, width, format, style, editor, activation and appearance settings.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports Infragistics.Win.UltraWinMaskedEdit

Public Class UltraGridColumn
    Inherits KeyedSubObjectBase

    Private _band As UltraGridBand
    Private _descriptor As PropertyDescriptor
    Private _dataType As Type = GetType(String)
    Private _header As ColumnHeader
    Private _group As UltraGridGroup
    Private _hidden As Boolean
    Private _width As Integer
    Private _extent As Integer
    Private _format As String
    Private _formatInfo As IFormatProvider
    Private _nullable As Nullable = Nullable.Automatic
    Private _nullText As String
    Private _style As ColumnStyle = ColumnStyle.Default
    Private _buttonDisplayStyle As ButtonDisplayStyle = ButtonDisplayStyle.OnMouseEnter
    Private _cellActivation As Activation = Activation.AllowEdit
    Private _cellAppearanceHolder As AppearanceHolder
    Private _sortIndicator As SortIndicator = SortIndicator.None
    Private _valueList As IValueList
    Private _editor As EmbeddableEditorBase
    Private _editorOwner As ColumnEditorOwner
    Private _case As [Case] = [Case].Unchanged
    Private _fieldLen As Integer = -1
    Private _minValue As Object
    Private _maxValue As Object
    Private _maskInput As String
    Private _maskDataMode As MaskMode = MaskMode.Raw
    Private _maskDisplayMode As MaskMode = MaskMode.Raw
    Private _maskClipMode As MaskMode = MaskMode.Raw
    Private _padChar As Char = " "c
    Private _promptChar As Char = "_"c
    Private _tabStop As Boolean = True
    Private _autoEdit As Boolean = True
    Private _cellMultiLine As DefaultableBoolean = DefaultableBoolean.Default
    Private _vertScrollBar As Boolean
    Private _cellChildElementsCacheVersion As Integer

    Friend Sub New(ByVal band As UltraGridBand, ByVal key As String)
        MyBase.New(key)
        Me._band = band
        ' Created now so that headers of equal position keep the columns' order.
        Me._header = New ColumnHeader(Me)
    End Sub

#Region "Identity and data"
    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return Me._band
        End Get
    End Property

    Friend ReadOnly Property Layout() As UltraGridLayout
        Get
            Return Me._band.Layout
        End Get
    End Property

    Public ReadOnly Property Index() As Integer
        Get
            Return Me._band.Columns.IndexOf(Me)
        End Get
    End Property

    Public ReadOnly Property IsBound() As Boolean
        Get
            Return Me._descriptor IsNot Nothing
        End Get
    End Property

    Friend ReadOnly Property PropertyDescriptor() As PropertyDescriptor
        Get
            Return Me._descriptor
        End Get
    End Property

    Friend Sub SetPropertyDescriptor(ByVal descriptor As PropertyDescriptor)
        Me._descriptor = descriptor
        Me._dataType = If(descriptor Is Nothing, Me._dataType, descriptor.PropertyType)
        Me._editor = Nothing
    End Sub

    Public Property DataType() As Type
        Get
            Return Me._dataType
        End Get
        Set(ByVal value As Type)
            If Me.IsBound Then Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_102"))
            Me._dataType = value
            Me._editor = Nothing
            Me.NotifyPropChange(PropertyIds.DataType)
        End Set
    End Property

    ' The underlying type of a nullable value type.
    Private ReadOnly Property BaseDataType() As Type
        Get
            Dim t As Type = System.Nullable.GetUnderlyingType(Me._dataType)
            Return If(t, Me._dataType)
        End Get
    End Property

    Public ReadOnly Property IsNullable() As Boolean
        Get
            Return Not Me.IsBound OrElse Not Me._dataType.IsValueType OrElse System.Nullable.GetUnderlyingType(Me._dataType) IsNot Nothing OrElse TypeOf Me._band.List Is System.Data.DataView
        End Get
    End Property

    Public Property Nullable() As Nullable
        Get
            Return Me._nullable
        End Get
        Set(ByVal value As Nullable)
            Me._nullable = value
        End Set
    End Property

    Public Property NullText() As String
        Get
            Return Me._nullText
        End Get
        Set(ByVal value As String)
            Me._nullText = value
            Me.NotifyPropChange(PropertyIds.Format)
        End Set
    End Property

    Friend ReadOnly Property NullTextResolved() As String
        Get
            Return If(Me._nullText, String.Empty)
        End Get
    End Property

    ' The value converted to the column's data type; the value itself when it does not convert.
    Friend Function ConvertToDataType(ByVal value As Object) As Object
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return value
        Dim target As Type = Me.BaseDataType
        If target.IsInstanceOfType(value) Then Return value
        Try
            If TypeOf value Is String AndAlso CStr(value).Length = 0 AndAlso target IsNot GetType(String) Then Return DBNull.Value
            Return System.Convert.ChangeType(value, target, CultureInfo.CurrentCulture)
        Catch ex As Exception
            Return value
        End Try
    End Function
#End Region

#Region "Header, width and position"
    Public ReadOnly Property Header() As ColumnHeader
        Get
            If Me._header Is Nothing Then Me._header = New ColumnHeader(Me)
            Return Me._header
        End Get
    End Property

    Public ReadOnly Property Group() As UltraGridGroup
        Get
            Return Me._group
        End Get
    End Property

    Friend Sub SetGroup(ByVal group As UltraGridGroup)
        Me._group = group
    End Sub

    Public Property Hidden() As Boolean
        Get
            Return Me._hidden
        End Get
        Set(ByVal value As Boolean)
            If Me._hidden = value Then Return
            Me._hidden = value
            Me.NotifyPropChange(PropertyIds.Hidden)
            If Me.Layout IsNot Nothing Then Me.Layout.DirtyMetrics()
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return If(Me._width > 0, Me._width, Me._band.DefaultColWidthResolved)
        End Get
        Set(ByVal value As Integer)
            Me.SetWidthHelper(value, False, False, False, False, False)
        End Set
    End Property

    ' Sets the width (at least one pixel) and lays the band out again.
    Friend Sub SetWidthHelper(ByVal width As Integer, ByVal userAction As Boolean, ByVal adjustGroup As Boolean, ByVal adjustSynchronized As Boolean, ByVal invalidate As Boolean, ByVal fireEvents As Boolean)
        width = Math.Max(1, width)
        If width = Me._width Then Return
        Me._width = width
        Me.NotifyPropChange(PropertyIds.Width)
        If Me.Layout IsNot Nothing Then Me.Layout.DirtyMetrics()
    End Sub

    ' The width the column is laid out with (the width, or its share when columns fit the grid).
    Friend Property Extent() As Integer
        Get
            If Me.Layout IsNot Nothing Then Me.Layout.VerifyMetrics()
            Return If(Me._extent > 0, Me._extent, Me.Width)
        End Get
        Set(ByVal value As Integer)
            Me._extent = Math.Max(1, value)
        End Set
    End Property

    Friend Function CalcEffectiveWidth() As Integer
        Return Me.Extent
    End Function

    ' Fits the width to the widest text of the header and the cells.
    Public Sub PerformAutoResize()
        Dim font As Font = Me.Layout.Grid.Font
        Dim width As Integer = TextRenderer.MeasureText(If(Me.Header.Caption, String.Empty), font).Width
        For Each row As UltraGridRow In Me._band.Layout.Rows
            If Not row.HiddenResolved Then width = Math.Max(width, TextRenderer.MeasureText(Me.GetText(row), font).Width)
        Next
        Me.Width = width + 8
    End Sub

    Friend ReadOnly Property Level() As Integer
        Get
            Return 0
        End Get
    End Property

    Friend ReadOnly Property RelativeOrigin() As Integer
        Get
            If Me._group Is Nothing Then Return 0
            Dim x As Integer = 0
            For Each column As UltraGridColumn In Me._group.Columns
                If column Is Me Then Exit For
                If Not column.Hidden Then x += column.Extent
            Next
            Return x
        End Get
    End Property

    Friend ReadOnly Property FirstItem() As Boolean
        Get
            Return Me.Header.FirstItem
        End Get
    End Property

    Friend ReadOnly Property FirstItemInLevel() As Boolean
        Get
            Return If(Me._group Is Nothing, Me.Header.FirstItem, Me.RelativeOrigin = 0)
        End Get
    End Property

    Friend ReadOnly Property LastItem() As Boolean
        Get
            Return Me._band.GetAdjacentVisibleColumn(Me, 1) Is Nothing
        End Get
    End Property

    Friend ReadOnly Property LastItemInLevel() As Boolean
        Get
            If Me._group Is Nothing Then Return Me.LastItem
            Dim cols As GroupColumnsCollection = Me._group.Columns
            For i As Integer = cols.IndexOf(Me) + 1 To cols.Count - 1
                If Not cols(i).Hidden Then Return False
            Next
            Return True
        End Get
    End Property

    Friend ReadOnly Property CardCellHeight() As Integer
        Get
            Return Me._band.RowHeightResolved
        End Get
    End Property

    Friend Function IsVisibleInRow(ByVal row As UltraGridRow) As Boolean
        Return Not Me._hidden
    End Function

    ' The rectangle of the column's header inside its group.
    Friend Sub GetHeaderRegion(ByRef rect As Rectangle, ByRef headerRegion As Rectangle)
        rect = New Rectangle(0, 0, Me.Extent, Me._band.ColHeaderHeight)
        headerRegion = rect
    End Sub

    ' Cells of the first column leave room for the row selector drawn by the row element.
    Friend Sub AdjustCellRectForFixedHeaders(ByRef rect As Rectangle)
        If rect.Width < 0 Then rect.Width = 0
    End Sub

    ' Makes room for the row spacing above and below the cells.
    Friend Sub AdjustCellRect(ByRef rect As Rectangle, ByVal row As UltraGridRow)
        rect.Y += row.RowSpacingBeforeResolved
        rect.Height -= row.RowSpacingBeforeResolved + row.RowSpacingAfterResolved
    End Sub

    ' Hit testing covers the whole cell; a cell never extends past the row.
    Friend Sub CellClipRectHitTestExtent(ByRef rect As Rectangle)
        If rect.Height < 0 Then rect.Height = 0
    End Sub
#End Region

#Region "Sorting"
    Public Property SortIndicator() As SortIndicator
        Get
            Return Me._sortIndicator
        End Get
        Set(ByVal value As SortIndicator)
            Me.SetSortIndicator(value, False)
        End Set
    End Property

    ' Sets the sort order; the column joins (or, with None, leaves) the band's sorted columns.
    Friend Sub SetSortIndicator(ByVal value As SortIndicator, ByVal clearOthers As Boolean)
        Dim sorted As SortedColumnsCollection = Me._band.SortedColumns
        If clearOthers Then
            For Each column As UltraGridColumn In sorted.ToArray()
                If column IsNot Me Then
                    column._sortIndicator = SortIndicator.None
                    sorted.Remove(column)
                End If
            Next
        End If
        Me._sortIndicator = value
        If value = SortIndicator.Ascending OrElse value = SortIndicator.Descending Then
            If Not sorted.Contains(Me) Then sorted.Add(Me)
        Else
            sorted.Remove(Me)
        End If
        Me.NotifyPropChange(PropertyIds.SortIndicator)
        Me._band.OnSortChanged()
    End Sub

    Public Property SortComparer() As IComparer
        Get
            Return Me._sortComparer
        End Get
        Set(ByVal value As IComparer)
            Me._sortComparer = value
        End Set
    End Property
    Private _sortComparer As IComparer

    Public Property GroupByEvaluator() As IGroupByEvaluator
        Get
            Return Me._groupByEvaluator
        End Get
        Set(ByVal value As IGroupByEvaluator)
            Me._groupByEvaluator = value
        End Set
    End Property
    Private _groupByEvaluator As IGroupByEvaluator

    Friend ReadOnly Property IsGroupByColumn() As Boolean
        Get
            Return Me._isGroupByColumn
        End Get
    End Property
    Private _isGroupByColumn As Boolean
#End Region

#Region "Style, activation and editing"
    Public Property Style() As ColumnStyle
        Get
            Return Me._style
        End Get
        Set(ByVal value As ColumnStyle)
            Me._style = value
            Me._editor = Nothing
            Me._cellChildElementsCacheVersion += 1
            Me.NotifyPropChange(PropertyIds.Style)
        End Set
    End Property

    Friend ReadOnly Property StyleResolved() As ColumnStyle
        Get
            If Me._style <> ColumnStyle.Default Then Return Me._style
            If Me.BaseDataType Is GetType(Boolean) Then Return ColumnStyle.CheckBox
            If Me._valueList IsNot Nothing Then Return ColumnStyle.DropDown
            Return ColumnStyle.Edit
        End Get
    End Property

    Friend ReadOnly Property IsColumnStyleButton() As Boolean
        Get
            Return Me.StyleResolved = ColumnStyle.Button
        End Get
    End Property

    Friend ReadOnly Property IsColumnStyleEditButton() As Boolean
        Get
            Return Me.StyleResolved = ColumnStyle.EditButton
        End Get
    End Property

    Friend ReadOnly Property IsColumnStyleDropDown() As Boolean
        Get
            Dim s As ColumnStyle = Me.StyleResolved
            Return s = ColumnStyle.DropDown OrElse s = ColumnStyle.DropDownList OrElse s = ColumnStyle.DropDownValidate
        End Get
    End Property

    Public Property ButtonDisplayStyle() As ButtonDisplayStyle
        Get
            Return Me._buttonDisplayStyle
        End Get
        Set(ByVal value As ButtonDisplayStyle)
            Me._buttonDisplayStyle = value
            Me._cellChildElementsCacheVersion += 1
        End Set
    End Property

    ' Whether the cell's button shows in the row, as ButtonDisplayStyle says.
    Friend Function IsButtonAreaVisible(ByVal row As UltraGridRow) As Boolean
        Return Me.IsButtonAreaVisible(row, Nothing, Nothing)
    End Function

    Friend Function IsButtonAreaVisible(ByVal row As UltraGridRow, ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion) As Boolean
        Select Case Me._buttonDisplayStyle
            Case ButtonDisplayStyle.Always : Return True
            Case ButtonDisplayStyle.OnRowActivate : Return row.IsActiveRow
            Case ButtonDisplayStyle.OnCellActivate : Return row.HasCell(Me) AndAlso row.Cells(Me).IsActiveCell
            Case Else
                Dim grid As UltraGridBase = Me.Layout.Grid
                Dim element As UIElement = If(row.HasCell(Me), row.Cells(Me).GetUIElement(rsr, csr, False), Nothing)
                Return element IsNot Nothing AndAlso element.Rect.Contains(grid.PointToClient(Control.MousePosition))
        End Select
    End Function

    Friend Function IsEditButtonVisible(ByVal row As UltraGridRow) As Boolean
        Return Me.IsColumnStyleEditButton OrElse Me.IsColumnStyleDropDown
    End Function

    Friend Function IsEditButtonVisible(ByVal row As UltraGridRow, ByVal appearance As AppearanceData, ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion) As Boolean
        Return Me.IsEditButtonVisible(row) AndAlso Me.IsButtonAreaVisible(row, rsr, csr)
    End Function

    Public Property CellActivation() As Activation
        Get
            Return Me._cellActivation
        End Get
        Set(ByVal value As Activation)
            Me._cellActivation = value
            Me.NotifyPropChange(PropertyIds.CellActivation)
        End Set
    End Property

    Friend ReadOnly Property IsReadOnly() As Boolean
        Get
            Return (Me.IsBound AndAlso Me._descriptor.IsReadOnly) OrElse Me._band.IsReadOnly
        End Get
    End Property

    Friend Function CanEditCell(ByVal row As UltraGridRow) As Boolean
        Return row.GetActivationResolved(Me) = Activation.AllowEdit AndAlso Not Me.IsReadOnly AndAlso Not Me.IsColumnStyleButton
    End Function

    ' Whether the value in the row may be changed through the editor.
    Friend Function aer(ByVal row As UltraGridRow) As Boolean
        Return Me.CanEditCell(row) AndAlso (Not row.HasCell(Me) OrElse row.Cells(Me).CanBeModified)
    End Function

    Public Property TabStop() As Boolean
        Get
            Return Me._tabStop
        End Get
        Set(ByVal value As Boolean)
            Me._tabStop = value
        End Set
    End Property

    Public Property AutoEdit() As Boolean
        Get
            Return Me._autoEdit
        End Get
        Set(ByVal value As Boolean)
            Me._autoEdit = value
        End Set
    End Property

    Friend ReadOnly Property AutoSizeEdit() As Boolean
        Get
            Return Me.IsCellMultiLine
        End Get
    End Property

    Public Property CellMultiLine() As DefaultableBoolean
        Get
            Return Me._cellMultiLine
        End Get
        Set(ByVal value As DefaultableBoolean)
            Me._cellMultiLine = value
        End Set
    End Property

    Friend ReadOnly Property CellMultiLineResolved() As DefaultableBoolean
        Get
            Return If(Me._cellMultiLine = DefaultableBoolean.Default, DefaultableBoolean.False, Me._cellMultiLine)
        End Get
    End Property

    Friend ReadOnly Property IsCellMultiLine() As Boolean
        Get
            Return Me.CellMultiLineResolved = DefaultableBoolean.True
        End Get
    End Property

    Public Property VertScrollBar() As Boolean
        Get
            Return Me._vertScrollBar
        End Get
        Set(ByVal value As Boolean)
            Me._vertScrollBar = value
        End Set
    End Property

    Public Property [Case]() As [Case]
        Get
            Return Me._case
        End Get
        Set(ByVal value As [Case])
            Me._case = value
        End Set
    End Property

    Public Property FieldLen() As Integer
        Get
            If Me._fieldLen < 0 AndAlso Me.IsBound AndAlso TypeOf Me._band.List Is System.Data.DataView Then
                Dim table As System.Data.DataTable = CType(Me._band.List, System.Data.DataView).Table
                If table IsNot Nothing AndAlso table.Columns.Contains(Me.Key) Then Return table.Columns(Me.Key).MaxLength
            End If
            Return Me._fieldLen
        End Get
        Set(ByVal value As Integer)
            Me._fieldLen = value
        End Set
    End Property

    Friend Function ShouldSerializeFieldLen() As Boolean
        Return Me.FieldLen > 0
    End Function

    Public Property MinValue() As Object
        Get
            Return Me._minValue
        End Get
        Set(ByVal value As Object)
            Me._minValue = value
        End Set
    End Property

    Friend Function ShouldSerializeMinValue() As Boolean
        Return Me._minValue IsNot Nothing
    End Function

    Public Property MaxValue() As Object
        Get
            Return Me._maxValue
        End Get
        Set(ByVal value As Object)
            Me._maxValue = value
        End Set
    End Property

    Friend Function ShouldSerializeMaxValue() As Boolean
        Return Me._maxValue IsNot Nothing
    End Function

    Public Property MaskInput() As String
        Get
            Return Me._maskInput
        End Get
        Set(ByVal value As String)
            Me._maskInput = value
        End Set
    End Property

    Public Property MaskDataMode() As MaskMode
        Get
            Return Me._maskDataMode
        End Get
        Set(ByVal value As MaskMode)
            Me._maskDataMode = value
        End Set
    End Property

    Public Property MaskDisplayMode() As MaskMode
        Get
            Return Me._maskDisplayMode
        End Get
        Set(ByVal value As MaskMode)
            Me._maskDisplayMode = value
        End Set
    End Property

    Public Property MaskClipMode() As MaskMode
        Get
            Return Me._maskClipMode
        End Get
        Set(ByVal value As MaskMode)
            Me._maskClipMode = value
        End Set
    End Property

    Public Property PadChar() As Char
        Get
            Return Me._padChar
        End Get
        Set(ByVal value As Char)
            Me._padChar = value
        End Set
    End Property

    Public Property PromptChar() As Char
        Get
            Return Me._promptChar
        End Get
        Set(ByVal value As Char)
            Me._promptChar = value
        End Set
    End Property

    ' The editor that shows and edits the column's cells: a check box for Boolean columns, else text.
    Public Property Editor() As EmbeddableEditorBase
        Get
            If Me._editor Is Nothing Then
                Dim style As ColumnStyle = Me.StyleResolved
                If style = ColumnStyle.CheckBox OrElse style = ColumnStyle.TriStateCheckBox Then
                    Me._editor = New CheckEditor(Me.EditorOwnerInfo)
                Else
                    Me._editor = New EditorWithText(Me.EditorOwnerInfo)
                End If
            End If
            Return Me._editor
        End Get
        Set(ByVal value As EmbeddableEditorBase)
            Me._editor = value
            Me._cellChildElementsCacheVersion += 1
        End Set
    End Property

    Friend ReadOnly Property EditorOwnerInfo() As EmbeddableEditorOwnerBase
        Get
            If Me._editorOwner Is Nothing Then Me._editorOwner = New ColumnEditorOwner(Me)
            Return Me._editorOwner
        End Get
    End Property

    Friend Sub DetachEditor()
        Me._editor = Nothing
    End Sub

    Friend Function IsEditorTypeCompatibleHelper(ByVal editor As EmbeddableEditorBase) As Boolean
        Return editor.CanEditType(Me._dataType)
    End Function

    Friend ReadOnly Property CellChildElementsCacheVersion() As Integer
        Get
            Return Me._cellChildElementsCacheVersion
        End Get
    End Property
#End Region

#Region "Value list"
    Public Property ValueList() As IValueList
        Get
            Return Me._valueList
        End Get
        Set(ByVal value As IValueList)
            Me._valueList = value
            Me._editor = Nothing
        End Set
    End Property

    ' The text of the value list item whose text matches; Nothing when none does.
    Friend Function FindValueListText(ByVal text As String) As String
        If Me._valueList Is Nothing OrElse text Is Nothing Then Return Nothing
        For i As Integer = 0 To Me._valueList.ItemCount - 1
            Dim itemText As String = Me._valueList.GetText(i)
            If String.Compare(itemText, text, True, CultureInfo.CurrentCulture) = 0 Then Return itemText
        Next
        Return Nothing
    End Function

    Friend Function GetValueListText(ByRef index As Integer, ByVal value As Object) As String
        If Me._valueList Is Nothing Then Return Nothing
        Return Me._valueList.GetText(value, index)
    End Function

    ' Appearance of the drop-down list's items and of the list itself.
    Friend Sub acg(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Me.ResolveCellAppearance(appearance, requestedProps)
    End Sub

    Friend Sub ace(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Me.ResolveCellAppearance(appearance, requestedProps)
    End Sub
#End Region

#Region "Text and format"
    Public Property Format() As String
        Get
            Return Me._format
        End Get
        Set(ByVal value As String)
            Me._format = value
            Me._cellChildElementsCacheVersion += 1
            If Me.Layout IsNot Nothing Then Me.Layout.ColFormatInfoChanged(Me)
        End Set
    End Property

    Public Property FormatInfo() As IFormatProvider
        Get
            Return Me._formatInfo
        End Get
        Set(ByVal value As IFormatProvider)
            Me._formatInfo = value
            If Me.Layout IsNot Nothing Then Me.Layout.ColFormatInfoChanged(Me)
        End Set
    End Property

    ' The cell's value in the row as the cell shows it (formatted, or the value list's text).
    Friend Function GetText(ByVal row As UltraGridRow) As String
        Dim value As Object = If(Me.IsBound, row.GetCellValue(Me), If(row.HasCell(Me), row.Cells(Me).Value, Nothing))
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return Me.NullTextResolved
        If Me._valueList IsNot Nothing Then
            Dim index As Integer = -1
            Dim text As String = Me._valueList.GetText(value, index)
            If text IsNot Nothing Then Return text
        End If
        If Me._format IsNot Nothing AndAlso TypeOf value Is IFormattable Then Return CType(value, IFormattable).ToString(Me._format, If(Me._formatInfo, CultureInfo.CurrentCulture))
        Return System.Convert.ToString(value, If(Me._formatInfo, CultureInfo.CurrentCulture))
    End Function

    Friend Function GetCellText(ByVal row As UltraGridRow) As String
        If row.HasCell(Me) Then Return row.Cells(Me).Text
        Return Me.GetText(row)
    End Function

    ' The text with or without the mask's literals.
    Friend Function GetText(ByVal text As String, ByVal maskMode As MaskMode) As String
        If text Is Nothing OrElse Me._maskInput Is Nothing OrElse maskMode <> MaskMode.Raw Then Return text
        Dim raw As New System.Text.StringBuilder()
        For i As Integer = 0 To Math.Min(text.Length, Me._maskInput.Length) - 1
            If "#9&CAa?Lnc".IndexOf(Me._maskInput(i)) >= 0 AndAlso text(i) <> Me._promptChar Then raw.Append(text(i))
        Next
        Return raw.ToString()
    End Function
#End Region

#Region "Appearance"
    Public Property CellAppearance() As AppearanceBase
        Get
            Return Me.CellAppearanceHolder.Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.CellAppearanceHolder.Appearance = value
        End Set
    End Property

    Private ReadOnly Property CellAppearanceHolder() As AppearanceHolder
        Get
            If Me._cellAppearanceHolder Is Nothing Then
                Me._cellAppearanceHolder = New AppearanceHolder()
                If Me.Layout IsNot Nothing Then Me._cellAppearanceHolder.Collection = Me.Layout.Appearances
                AddHandler Me._cellAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If
            Return Me._cellAppearanceHolder
        End Get
    End Property

    Friend ReadOnly Property HasCellAppearance() As Boolean
        Get
            Return Me._cellAppearanceHolder IsNot Nothing AndAlso Me._cellAppearanceHolder.HasAppearance
        End Get
    End Property

    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        Me._cellChildElementsCacheVersion += 1
        Me.NotifyPropChange(PropertyIds.CellAppearance, propChange)
        If Me.Layout IsNot Nothing Then Me.Layout.DirtyGridElement(True)
    End Sub

    ' The column's cell appearance over the band's and layout's cell appearances.
    Friend Sub ResolveCellAppearance(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Dim request As New AppearanceRequest(GetType(UltraGridCell), requestedProps)
        If Me.HasCellAppearance Then AppearanceData.MergeAppearance(appData, Me._cellAppearanceHolder.Appearance.Data, request.UnresolvedProps)
        Me._band.ResolveCellAppearance(appData, request)
        Me.Layout.ResolveDefaultAppearance(appData, request, SystemColors.Control, SystemColors.ControlDark, SystemColors.WindowText, False)
        requestedProps = request.UnresolvedProps
    End Sub

    Friend Sub CopyFrom(ByVal source As UltraGridColumn)
        Me._hidden = source._hidden
        Me._width = source._width
        Me._format = source._format
        Me._nullable = source._nullable
        Me._style = source._style
        Me._cellActivation = source._cellActivation
        Me.Header.CopyFrom(source.Header)
    End Sub
#End Region
End Class
