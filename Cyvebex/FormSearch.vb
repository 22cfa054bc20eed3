Option Strict On
Imports System.Drawing
Imports System.Drawing.Text
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Frmsearch 
''' </summary>
Public Class FormSearch

    ''' <summary>
    ''' Builds every control, including the fixed item lists of both combo boxes, so those lists
    ''' already exist when the Load handler sets their values from the saved row.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    '***************************************************************
    'Frmsearch_Load.                                              
    '***************************************************************
    'Purpose: Readjust the size of the form, display the type of  
    'recipe where the search will take place.
    'Default values are set for the Search, Look In, and Match
    'options.
    '***************************************************************
    Private Sub FormSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Call FormSize Procedure
        Call FormSize()

        'Complete the title and default search values
        With MainForms.FormMain
            'Title
            Me.Text = "Search in " & .TreeRecipeType.ActiveNode.Text
            'Default values
            UTESearchTxt.Text = CStr(.dsParameter.Param_Search.Rows(0)("LastSearch"))
            ' Only the first row of Param_Search is ever read or written here, so the table must
            ' hold at least one row; the Search click writes these same three columns back.
            UCELookInTxt.Value = .dsParameter.Param_Search.Rows(0)("LookVal")
            UCEMatchTxt.Value = .dsParameter.Param_Search.Rows(0)("MatchVal")
        End With
    End Sub

    '***************************************************************
    'FormSize.                                                
    '***************************************************************
    'Purpose: Resize Height and Width of this Form based on the 
    'resolution and this will also center the screen.
    '***************************************************************
    Private Sub FormSize()
        'Form Dimension
        Me.Width = CInt(Me.Width * MainForms.FormMain.FormScaleWidth)
        ' The factors come from the main form. With a factor of 1.25, a width of 401 becomes
        ' 501.25, which CInt rounds to 501. Centring comes after resizing, so the form is centred
        ' at its final size.
        Me.Height = CInt(Me.Height * MainForms.FormMain.FormScaleHeight)

        'Centre the Form in the screen
        Me.CenterToScreen()
    End Sub

    '***************************************************************
    'UTESearchTxt_KeyPress.                   
    '***************************************************************
    'Purpose: User can select the search option by pressing enter
    'after typing the search information.
    '***************************************************************
    Private Sub UTESearchTxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTESearchTxt.KeyPress
        'Check if the enter key was pressed
        If e.KeyChar = Chr(13) Then
            ' Enter (character 13) takes the same save-and-close path as the Search button, so the
            ' dialog closes with OK after the key press.
            btnSearch_Click(sender, e)
        End If
    End Sub

    '***************************************************************
    'btnHelp_Click.                          
    '***************************************************************
    'Purpose: Open help file on search for recipes topic.  
    '***************************************************************
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Any failure to start the help viewer is caught and ignored, so the dialog simply stays
        ' open.
        Try
            ' Opens the search topic inside the program's compiled help file with the Windows help
            ' viewer.
            Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm::/how_to/search_for_recipes.htm")
        Catch
        End Try
    End Sub

    '***************************************************************
    '  btnSearch_Click.                         
    '***************************************************************
    'Purpose: Obtain the search value and the match value.       
    '***************************************************************
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        'For this lengthy process, Turn the cursor to a  wait/busy status
        Cursor.Current = Windows.Forms.Cursors.WaitCursor

        ' The values are written into the in-memory row before the save is tried, so the row holds
        ' them even if the save fails.
        With MainForms.FormMain
            .dsParameter.Param_Search.Rows(0)("LastSearch") = UTESearchTxt.Text
            .dsParameter.Param_Search.Rows(0)("LookVal") = UCELookInTxt.Value
            .dsParameter.Param_Search.Rows(0)("MatchVal") = UCEMatchTxt.Value

            'Update Table
            Try
                ' Sends the changed row through the data adapter to the settings database. If this
                ' throws, AcceptChanges below is skipped.
                .daParam_Search.Update(.dsParameter, "Param_Search")
                ' Marks the row as unchanged, so a later Update has nothing pending from this
                ' search.
                .dsParameter.Param_Search.AcceptChanges()
            Catch
                'Attempt to fix a bloated database.
                If DatabaseCompact("CyveBex.mdb", "TempDB.mdb") Then
                    ' Both branches end at End, which stops the whole program at once. After a
                    ' failed save, the dialog never returns to its caller and never reports a
                    ' result.
                    MessageBox.Show("Updating Search Parameters." & ControlChars.CrLf & _
                                     "Database error. A repair was attempted. Please re-run the software.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("Updating Search Parameters." & ControlChars.CrLf & _
                          "Database error could not be fixed.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                End
            End Try
        End With
        'Set a value, return control to the calling procedure. 
        Me.DialogResult = DialogResult.OK
        ' DialogResult is set before Close, so the code that opened the dialog sees OK and can run
        ' the search with the saved values.
        Me.Close()
    End Sub

    '***************************************************************
    '  btnCancel_Click.                         
    '***************************************************************
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'Set a value, return control to the calling procedure. 
        Me.DialogResult = DialogResult.Cancel
        ' Cancel leaves the saved row untouched, so the last search keeps its earlier values.
        Me.Close()
    End Sub

End Class
