Imports System.Data.OleDb

Imports ADODB
Imports JRO
Imports System.Net.Mail
Imports System.Drawing.Printing

Imports RaltaNex.Net.Mail

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

#Region " Action for Toolbar Click "
    ''' <summary>
    ''' Dispatches on the tool's Key string, which must match the toolbar's key exactly; a key with
    ''' no Case does nothing.
    ''' </summary>
    Private Sub utmMainMenu_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles utmMainMenu.ToolClick
        Select Case e.Tool.Key
            Case "Import"
                Dim fd As New FormImport
                fd.ShowDialog(Me)
                ' ShowDialog returns before Dispose, so the dialog's result and properties such as
                ' RecipeFormat and FileName can still be read here.
                If fd.DialogResult = Windows.Forms.DialogResult.OK Then
                    ' Only the exact text "MM7 Normal" selects the MM importer; any other format
                    ' value goes to ImportNB together with the dialog's XMLImport setting.
                    If fd.RecipeFormat = "MM7 Normal" Then
                        ImportMM(fd.FileName)
                    Else
                        ImportNB(fd.XMLImport, fd.FileName)
                    End If
                End If
                fd.Dispose()
            Case "Export"
                Dim fd As New FormExport()
                fd.ShowDialog(Me)
                If fd.DialogResult = Windows.Forms.DialogResult.OK Then
                    If fd.RecipeFormat = "MM7 Normal" Then
                        ExportMM(fd.RecipeSet, fd.FileName)
                    Else
                        ExportNB(fd.RecipeSet, fd.FileName)
                    End If
                End If
                fd.Dispose()
            Case "Recalc"
                If MessageBox.Show("This process could take a long time, depending on the number of recipes in the database. Proceed with the calculation?", _
                          "Recalculate Nutrient Content for All Recipes", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    ' Temp1 has no declared type and serves as the loop counter. For example, with
                    ' three rows the status panel shows "1 name", "2 name" and "3 name" in turn
                    ' before each recipe is recalculated.
                    For Temp1 = 0 To dvRecipe.Count - 1
                        UltraStatusBar1.Panels("TextPanel").Text = (Temp1 + 1 & " ") + dvRecipe(Temp1)("Recipe")
                        ' Lets the status bar repaint between recipes; it also processes any other
                        ' pending window messages during the loop.
                        Application.DoEvents()
                        ' The wait cursor is set again on every pass because message processing in
                        ' DoEvents can put the default cursor back.
                        Cursor.Current = Cursors.WaitCursor
                        Call NutrientCalc(dvRecipe(Temp1)("Recipe_Cod"))
                    Next Temp1
                    ' The database is written once, after every recipe has been recalculated. The
                    ' grid is then reloaded so that it shows the new values.
                    Call DatabaseUpdate()
                    Call gridRecipeLoad()
                    Call StatusBarInit()
                    Cursor.Current = Cursors.Default
                End If
            Case "Backup"
                ' The backup dialog opens only after compaction succeeds. On failure an error box
                ' is shown and End stops the whole application at once.
                If Not DatabaseCompact("CyveBex.mdb", "TempDB.mdb") Then
                    System.Windows.Forms.MessageBox.Show("Backup Recipe CyveBex Database." & _
                                                         vbCrLf & "Database error could not be fixed.", _
                                                         "Recipe CyveBex", _
                                                         System.Windows.Forms.MessageBoxButtons.OK, _
                                                         System.Windows.Forms.MessageBoxIcon.Error)
                    End
                End If
                Dim fd As New FormBackup
                fd.ShowDialog(Me)
                fd.Dispose()
            Case "Restore"
                Dim fd As New FormRestore
                fd.ShowDialog(Me)
                fd.Dispose()
            Case "Page Setup"
                Dim mPermit As New System.Windows.Forms.PageSetupDialog()
                ' Ties the dialog to mDoc so the chosen settings are written into that print
                ' document.
                mPermit.Document = mDoc
                mPermit.ShowDialog()
            Case "Print Preview"
                Call RecipePrintPreview()
            Case "Print"
                Call RecipePrint()
            Case "E-Mail"
                Call RecipeFormMailShow()
            Case "Exit"
                Me.Close()
            Case "NewNode"
                Call TreeRecipeTypeNewNode()
            Case "EditNode"
                ' Starts in-place editing of the tree's active node.
                Me.TreeRecipeType.ActiveNode.BeginEdit()
            Case "MoveNode"
                Call TreeRecipeTypeMoveNode()
            Case "DeleteNode"
                Call TreeRecipeTypeDeleteNode()
            Case "NewRecipe"
                Call RecipeFormEditShow("New")
            Case "CopyRecipe"
                Call RecipeFormEditShow("Copy")
            Case "EditRecipe2"
                Call RecipeFormEditShow("Edit")
            Case "DeleteRecipe"
                Call RecipeDelete()
            Case "Options"
                Dim fd As New FormOptions
                fd.ShowDialog(Me)
                fd.Dispose()
            Case "SearchWhat"
                Call RecipeFormSearchShow()
            Case "SearchNext"
                ' Searching resumes at the visible position after the active row; for example,
                ' with the active row at visible index 4 the search starts at 5.
                If Me.gridRecipe.ActiveRow Is Nothing Then
                    Call SearchRecipe(0)
                Else
                    Call SearchRecipe(Me.gridRecipe.ActiveRow.VisibleIndex + 1)
                End If
            Case "Units"
                Call RecipeFormUnitShow()
            Case "NutritionDetails"
                ' Reuses the button's own Click handler, so the menu item and the button behave
                ' the same.
                Me.btnNFDetails.PerformClick()
            Case "HelpContents"
                Try
                    ' Opens the compiled help file through hh.exe. The file name has no path, so
                    ' it is looked up relative to the working directory, and any failure to start
                    ' is ignored.
                    System.Diagnostics.Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm")
                Catch
                End Try
            Case "Recipe CyveBex on the Web"
                Try
                    ' Process.Start with a web address opens it in the default browser; any
                    ' failure is ignored by the empty Catch.
                    System.Diagnostics.Process.Start("http://www.recipe-home.example")
                Catch
                End Try
            Case "Technical Support on the Web"
                Try
                    System.Diagnostics.Process.Start("http://www.recipe-home.example/support")
                Catch
                End Try
            Case "Registration and Ordering"
                Dim fd As New FormRegister
                fd.ShowDialog(Me)
                fd.Dispose()
            Case "License Agreement"
                Try
                    ' Opens one topic inside the same compiled help file, named after the ::
                    ' separator.
                    System.Diagnostics.Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm::/ordering/license_agreement.htm")

                Catch
                End Try
            Case "HelpAbout"
                Dim fd As New FormAbout
                fd.ShowDialog(Me)
                fd.Dispose()
        End Select
    End Sub

#End Region


End Class
