Partial Public Class FormImport

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Holds the chosen group option. btnImport_Click writes it only when a file is confirmed, and
    ''' writes it even when the Meal-Master format is chosen.
    ''' </summary>
    Public XMLImport As String
    Public Property ImportXML() As String
        Get
            Return XMLImport
        End Get
        Set(ByVal Value As String)
            XMLImport = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the chosen format value, "MM7 Normal" or "NB1 XML". It is written together with the
    ''' other two fields.
    ''' </summary>
    Public RecipeFormat As String
    Public Property ImportFormat() As String
        Get
            Return RecipeFormat
        End Get
        Set(ByVal Value As String)
            RecipeFormat = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the full path from the file dialog. It stays unset if the user cancels.
    ''' </summary>
    Public FileName As String
    Public Property ImportFile() As String
        Get
            Return FileName
        End Get
        Set(ByVal Value As String)
            FileName = Value
        End Set
    End Property

    Private Sub FormImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormSize()

        ' The designer items are rebuilt here so each value gets a descriptive display text. The
        ' values must match the strings compared in the handlers below.
        uosFormat.ValueList.ValueListItems.Clear()
        uosFormat.ValueList.ValueListItems.Add("MM7 Normal", "Meal-Master 7.0 & 8.0 Single Column format")
        uosFormat.ValueList.ValueListItems.Add("NB1 XML", "Recipe CyveBex 1.0 XML format")
        uosFormat.Value = "MM7 Normal"

        uosXML.ValueList.ValueListItems.Clear()
        uosXML.ValueList.ValueListItems.Add("Imported Recipe Group", "Import recipes into a new 'Imported Recipes' Group")
        uosXML.ValueList.ValueListItems.Add("Original Groups", "Import recipes using the file's Recipe Groups and Types")
        uosXML.Value = "Imported Recipe Group"

        ' These are hidden because the default format is Meal-Master. uosFormat_ValueChanged shows
        ' them again.
        lblImport2.Hide()
        uosXML.Hide()
    End Sub
    Private Sub FormSize()
        'Resize the form for the custom font, if it has been changed. 
        Me.Width = Me.Width * MainForms.FormMain.FormScaleWidth
        ' Scaling comes before centering so the form is centered at its new size. For example, a
        ' width of 400 with a factor of 1.25 becomes 500.
        Me.Height = Me.Height * MainForms.FormMain.FormScaleHeight
        Me.CenterToScreen()
    End Sub

    Private Sub uosFormat_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uosFormat.ValueChanged
        ' Any value other than "MM7 Normal" is treated as XML, so the group options are shown.
        If uosFormat.Value = "MM7 Normal" Then
            lblImport2.Hide()
            uosXML.Hide()
        Else
            lblImport2.Show()
            uosXML.Show()
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Any failure to start the help viewer is swallowed so the dialog keeps working.
            System.Diagnostics.Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm::/how_to/import_recipes_from_the_web.htm")
        Catch
        End Try
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        ' Meal-Master files have no fixed extension, so all files are offered.
        If uosFormat.Value = "MM7 Normal" Then
            OpenFileDialog1.DefaultExt = ""
            OpenFileDialog1.Filter = "All files (*.*)|*.*"
            OpenFileDialog1.Title = "Import in Meal-Master format: select a file"
        Else
            OpenFileDialog1.DefaultExt = "xml"
            OpenFileDialog1.Filter = "XML files (*.xml)|*.xml"
            OpenFileDialog1.Title = "Import in Recipe CyveBex format: select a file"
        End If
        ' If the file dialog is cancelled, nothing is stored and this form stays open.
        If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            XMLImport = uosXML.Value
            RecipeFormat = uosFormat.Value
            FileName = OpenFileDialog1.FileName
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The three result fields keep their previous values.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
