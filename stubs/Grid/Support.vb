' Stands in for the grid's print state (PrintManager and its page data), its string lookups
' (SR, E), its localized attributes and its designer converter.
Imports System.ComponentModel
Imports System.Drawing

' What a page being printed shows above and below the rows.
Public Class LogicalPageLayoutInfo
    Public PageHeader As String
    Public PageFooter As String
    Public PageHeaderHeight As Integer = -1
    Public PageFooterHeight As Integer = -1
    Public PageHeaderBorderStyle As UIElementBorderStyle = UIElementBorderStyle.None
    Public PageFooterBorderStyle As UIElementBorderStyle = UIElementBorderStyle.None
End Class

Public Class CalculatedPageHeaderFooters
    Private _info As LogicalPageLayoutInfo

    Friend Sub New(ByVal info As LogicalPageLayoutInfo)
        Me._info = info
    End Sub

    Friend ReadOnly Property LogicalPageLayoutInfo() As LogicalPageLayoutInfo
        Get
            Return Me._info
        End Get
    End Property
End Class

Public Class LogicalPageInfo
    Friend LogicalPageLayoutInfo As New LogicalPageLayoutInfo()
End Class

Public Class PrintPage
    Friend PageHeaderFooterDataIndex As Integer
End Class

' The state of a print of the grid: the page being printed and its header and footer.
Public Class PrintManager
    Private _grid As UltraGrid
    Private _printLayout As UltraGridLayout
    Private _pages As New List(Of CalculatedPageHeaderFooters)
    Friend IsPrinting As Boolean
    Friend CurrentPrintingPage As New PrintPage()
    Friend CurrentPrintingLogicalPageInfo As New LogicalPageInfo()
    Friend CurrentPrintingPageNumber As Integer = 1
    Friend HeaderAppearance As New Infragistics.Win.Appearance()
    Friend FooterAppearance As New Infragistics.Win.Appearance()

    Friend Sub New(ByVal grid As UltraGrid)
        Me._grid = grid
    End Sub

    Friend ReadOnly Property PrintLayout() As UltraGridLayout
        Get
            If Me._printLayout Is Nothing Then Me._printLayout = New UltraGridLayout(Me._grid)
            Return Me._printLayout
        End Get
    End Property

    Friend Function GetCalculatedPageHFData(ByVal index As Integer) As CalculatedPageHeaderFooters
        If Me._pages.Count = 0 Then Me._pages.Add(New CalculatedPageHeaderFooters(Me.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo))
        Return Me._pages(Math.Max(0, Math.Min(index, Me._pages.Count - 1)))
    End Function

    Friend Sub InitHeaderAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        AppearanceData.MergeAppearance(appearance, Me.HeaderAppearance.Data, requestedProps)
    End Sub

    Friend Sub InitFooterAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        AppearanceData.MergeAppearance(appearance, Me.FooterAppearance.Data, requestedProps)
    End Sub
End Class

<AttributeUsage(AttributeTargets.All)> _
Friend NotInheritable Class LocalizedDescriptionAttribute
    Inherits DescriptionAttribute

    Public Sub New(ByVal key As String)
        MyBase.New(key)
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            Return Global.Infragistics.Shared.SR.GetString(Me.DescriptionValue)
        End Get
    End Property
End Class

<AttributeUsage(AttributeTargets.All)> _
Friend NotInheritable Class LocalizedCategoryAttribute
    Inherits CategoryAttribute

    Public Sub New(ByVal key As String)
        MyBase.New(key)
    End Sub

    Protected Overrides Function GetLocalizedString(ByVal value As String) As String
        Return Global.Infragistics.Shared.SR.GetString(value)
    End Function
End Class

Public Class BandsCollectionConverter
    Inherits ExpandableObjectConverter
End Class

Namespace Global.Infragistics.Shared
    ' The grid's string lookups: its resource table, or the key itself when no resource holds it.
    Friend NotInheritable Class SR
        Private Shared ReadOnly s_resources As New System.Resources.ResourceManager(Global.Infragistics.Win.UltraWinGrid.GridResourceNames.ResourceBaseName, GetType(SR).Assembly)

        Public Shared Function GetString(ByVal name As String, ByVal ParamArray args As Object()) As String
            Dim value As String = Nothing
            Try
                value = s_resources.GetString(name)
            Catch ex As System.Resources.MissingManifestResourceException
            End Try
            If value Is Nothing Then value = name
            If args IsNot Nothing AndAlso args.Length > 0 Then value = String.Format(value, args)
            Return value
        End Function
    End Class

    Friend NotInheritable Class E
        Public Shared Function cek(ByVal name As String) As String
            Return SR.GetString(name)
        End Function
    End Class
End Namespace
