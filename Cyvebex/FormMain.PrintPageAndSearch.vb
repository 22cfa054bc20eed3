Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO

Imports RaltaNex.Net.Mail
Imports RaltaNex.Net.Mime
Imports System.Char
Imports System.Net.Sockets

Imports System.Data.OleDb
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabs
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    Private Sub mDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles mDoc.PrintPage
        Dim i As Integer, y As Double, leftMargin As Double, rightMargin As Double, topMargin As Double
        Dim bottomMargin As Double, cPen As Pen, f As New Font("Arial", 10), linePrinted As Boolean
        Dim titleFont As New Font("Arial", 24, FontStyle.Bold), headFont As New Font("Arial", 16, FontStyle.Bold)

        ' setup some basic font information
        e.Graphics.PageUnit = GraphicsUnit.Point

        ' Margins and bounds are in hundredths of an inch, and /100*72 turns them into points to
        ' match PageUnit; a margin of 100 becomes 72 points.
        topMargin = mDoc.DefaultPageSettings.Margins.Top / 100 * 72
        ' The bottom edge is the page bottom minus its margin: 1100 - 100 = 1000 hundredths, which
        ' is 720 points.
        bottomMargin = (mDoc.DefaultPageSettings.Bounds.Bottom - _
                       mDoc.DefaultPageSettings.Margins.Bottom) / 100 * 72
        leftMargin = mDoc.DefaultPageSettings.Margins.Left / 100 * 72
        rightMargin = (mDoc.DefaultPageSettings.Bounds.Right - _
                       mDoc.DefaultPageSettings.Margins.Right) / 100 * 72


        ' set the line pen
        cPen = New Pen(Color.Black, 0.25)

        ' Every page is laid out in full even when nothing is drawn, so currentRow moves on
        ' exactly as if the page had been printed.
        With e.Graphics
            ' set the correct page number
            currentPage += 1
            ' If the PrintRange is set to print a range of _
            ' pages, this code will check which pages are in _
            ' range and set the linePrinted flag to false _
            ' on unneeded pages. 
            If e.PageSettings.PrinterSettings.PrintRange = Printing.PrintRange.SomePages And _
               (currentPage < e.PageSettings.PrinterSettings.FromPage Or _
                currentPage > e.PageSettings.PrinterSettings.ToPage) Then
                ' The page is outside the chosen range, so its rows are consumed without being
                ' drawn; with FromPage 3, pages 1 and 2 still use up their rows, so page 3 starts
                ' at the right place.
                linePrinted = False
            Else
                linePrinted = True
            End If

            ' Print the page number in the top right corner  
            y = topMargin
            ' The page number is right-aligned by subtracting its measured width from rightMargin.
            If linePrinted Then .DrawString("Page " & currentPage, f, Brushes.Black, rightMargin - .MeasureString("Page " & currentPage, f).Width, y)

            ' Print the Date '            
            y = topMargin
            ' The date is right-aligned one line below the page number; that line is the height of
            ' a space in 10 point Arial.
            If linePrinted Then .DrawString(Today, f, Brushes.Black, rightMargin - .MeasureString(Today, f).Width, y + .MeasureString(" ", f).Height)


            ' Print the title centred at the top of the page in 24 point bold Gray,
            ' or at the left margin if a centred title would overlap the date
            If (leftMargin + rightMargin - .MeasureString("Recipe CyveBex", titleFont).Width) / 2 + .MeasureString("Recipe CyveBex", titleFont).Width > rightMargin - .MeasureString(Today, f).Width Then
                ' The centred x is (left + right - width) / 2. With left 72, right 540 and a width
                ' of 250 that gives 181, so the title ends at 431; if that passes the left edge of
                ' the date, the title starts at leftMargin instead.
                y = topMargin
                If linePrinted Then .DrawString("Recipe CyveBex", titleFont, Brushes.Gray, leftMargin, y)
                ' y moves down by one 24 point line height, the same in both branches.
                y += .MeasureString(" ", titleFont).Height
            Else
                y = topMargin
                If linePrinted Then .DrawString("Recipe CyveBex", titleFont, Brushes.Gray, ((leftMargin + rightMargin - .MeasureString("Recipe CyveBex", titleFont).Width) / 2), y)
                y += .MeasureString(" ", titleFont).Height
            End If

            ' Print the recipe type, name, comment and, if any, attachment file name
            For i = 0 To PrintPageTitle.GetUpperBound(0)
                ' These heading lines repeat on every page, so they take space from the rows each
                ' page can hold.
                If linePrinted Then .DrawString(PrintPageTitle(i), headFont, Brushes.Black, leftMargin, y)
                y += .MeasureString(" ", headFont).Height
            Next


            ' Create a line after the title
            If linePrinted Then .DrawLine(cPen, CSng(leftMargin), CSng(y), CSng(rightMargin), CSng(y))
            ' The rows start just below the 0.25 point rule.
            y += cPen.Width

            ' This segment prints each of the lines to the current page
            Do While y + .MeasureString(" ", CType(aPrint(1, currentRow), Font)).Height <= bottomMargin
                ' The loop condition reads column 1 of the current row as a Font, so "<<line>>"
                ' rows also need a Font there; a row is placed only if a line in that font still
                ' fits above bottomMargin.
                If aPrint(0, currentRow) = "<<line>>" Then
                    ' CASE A:
                    ' aPrint(0, n) has the flag that there is a line that _
                    ' needs to printed between the sections of the recipe 
                    ' aPrint(2, n) holds the cPen that must be used to print the line
                    If linePrinted Then .DrawLine(CType(aPrint(2, currentRow), Pen), CSng(aPrint(3, currentRow)), CSng(y), CSng(aPrint(4, currentRow)), CSng(y))
                Else
                    ' CASE B: 
                    ' aPrint(0, n) holds the line of the recipe to be printed
                    ' aPrint(1, n) holds the font to be used to print the line
                    ' aPrint(2, n) holds the brush to be used to print the line
                    If linePrinted Then .DrawString(CStr(aPrint(0, currentRow)), CType(aPrint(1, currentRow), Font), CType(aPrint(2, currentRow), Brush), CSng(aPrint(3, currentRow)), y)
                End If
                ' aPrint(5, n) determines how far down the page the line moves
                y += aPrint(5, currentRow)
                ' Column 5 moves y and this line moves the row index, so each row is printed once,
                ' on exactly one page.
                currentRow += 1
                ' Leaving the loop here stops the loop condition from reading aPrint past its last
                ' row.
                If currentRow = totalRows Then
                    Exit Do
                End If
            Loop

            ' If all of the lines on the current pages have been printed _
            ' or if the last page that was wanted has been printed then stop printing
            If currentRow = totalRows Or (e.PageSettings.PrinterSettings.PrintRange = Printing.PrintRange.SomePages And currentPage = e.PageSettings.PrinterSettings.ToPage) Then
                ' Printing stops when the rows run out or when the last page of a SomePages range
                ' is reached, whichever comes first.
                e.HasMorePages = False
                ' Everytime this routine is called, we reset this flag so when we are finished (below) _
                ' we can find out exactly how many pages there were
                totalPages = currentPage
            Else
                ' If we still have things to print, continue with the next page
                e.HasMorePages = True
            End If

            ' Cancels the display of the current page if it is out of the page range selected for printing
            e.Cancel = Not linePrinted

        End With
        cPen.Dispose()
        f.Dispose()
        titleFont.Dispose()
        headFont.Dispose()
    End Sub

    'this Private function is called to search for recipes, comments, ingredients, preparations for the
    'string entered within the FindFrm form
    Private Sub SearchRecipe(ByVal gridRow As Integer)
        ' i is declared outside the loop because, after Exit For, it still holds the visible index
        ' of the matching row, which is used below.
        Dim i As Object, LookupText As String, SearchWords As Array, valText As Object

        ' This is cleared before searching because SearchMatch only ever sets it to True.
        FoundText = False

        LookupText = Trim(CStr(Me.dsParameter.Param_Search.Rows(0).Item("LastSearch")))

        ' An empty search ends quietly, with no message.
        If LookupText = "" Then Exit Sub

        ' The split is on single spaces, so repeated spaces give empty words, and SearchMatch
        ' skips those.
        SearchWords = LookupText.Split(" ")

        For Temp1 = 0 To SearchWords.GetUpperBound(0)
            SearchWords(Temp1) = Trim(CStr(SearchWords(Temp1)))
        Next

        ' LookVal chooses the fields to search; "All" tries Recipe, Comment, Ingredients and
        ' Preparat in that order for each row and stops at the first match.
        valText = dsParameter.Param_Search.Rows(0).Item("LookVal")
        ' The search starts at gridRow and walks visible rows only, so rows hidden by filtering or
        ' collapsing are never searched.
        For i = gridRow To gridRecipe.Rows.VisibleRowCount - 1
            If valText = "Recipes" Or valText = "All" Then
                SearchMatch(CInt(i), LookupText, SearchWords, "Recipe")
                If FoundText = True Then
                    Exit For
                End If
            End If
            If valText = "Comments" Or valText = "All" Then
                SearchMatch(CInt(i), LookupText, SearchWords, "Comment")
                If FoundText = True Then
                    Exit For
                End If
            End If
            If valText = "Ingredients" Or valText = "All" Then
                SearchMatch(CInt(i), LookupText, SearchWords, "Ingredients")
                If FoundText = True Then
                    Exit For
                End If
            End If
            If valText = "Preparations" Or valText = "All" Then
                SearchMatch(CInt(i), LookupText, SearchWords, "Preparat")
                If FoundText = True Then
                    Exit For
                End If
            End If
        Next i

        If FoundText Then
            gridRecipe.Focus()
            ' i is the row where the search stopped on a match; the row is activated, selected and
            ' scrolled into view.
            gridRecipe.Rows.GetRowAtVisibleIndex(CInt(i)).Activate()
            gridRecipe.ActiveRow.Selected = True
            gridRecipe.ActiveRowScrollRegion.ScrollRowIntoView(gridRecipe.ActiveRow)
        Else
            ' The message names the active tree node as the place that was searched.
            MessageBox.Show("'" & Me.dsParameter.Param_Search.Rows(0).Item("LastSearch") & "' Not Found in " & TreeRecipeType.ActiveNode.Text & ".", "Search", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Tests one visible grid row in one field against the MatchVal mode and sets FoundText on a
    ''' hit. InStr with CompareMethod.Text does a case-insensitive substring test, so "egg" also
    ''' matches "Eggplant".
    ''' </summary>
    Private Sub SearchMatch(ByVal rowNum As Integer, ByVal SearchText As String, ByVal SearchWord As Array, ByVal LookField As String)
        Dim RowSelected As System.Data.DataRowView(), SearchRest As Boolean
        Dim valMatch As Object

        ' The modes are "At Least One Word", "All Words" and "Exact Phrase"; any other value
        ' leaves FoundText unchanged.
        valMatch = Me.dsParameter.Param_Search.Rows(0).Item("MatchVal")
        If valMatch = "At Least One Word" Then

            If LookField = "Ingredients" Then
                ' FindRows looks up by the sort key, so the view is sorted on Recipe_Cod alone to
                ' find every ingredient of the row's recipe, and the two-key sort is put back
                ' afterwards.
                Me.dvIngredient.Sort = "Recipe_Cod"
                RowSelected = Me.dvIngredient.FindRows(gridRecipe.Rows.GetRowAtVisibleIndex(rowNum).Cells("Recipe_Cod").Value)
                Me.dvIngredient.Sort = "Recipe_Cod, Ingred_Cod"

                ' An upper bound of -1 means the recipe has no ingredient rows, so it cannot
                ' match.
                If RowSelected.GetUpperBound(0) <> -1 Then
                    For Temp2 = 0 To SearchWord.GetUpperBound(0)
                        If SearchWord(Temp2) <> "" Then
                            For Temp3 = 0 To RowSelected.GetUpperBound(0)
                                ' Any single word found in any single Food_Descr is enough for a
                                ' match.
                                If InStr(CStr(RowSelected(Temp3)("Food_Descr")), CStr(SearchWord(Temp2)), CompareMethod.Text) <> 0 Then
                                    FoundText = True
                                    Exit Sub
                                End If
                            Next Temp3
                        End If
                    Next Temp2
                End If
            Else
                For Temp2 = 0 To SearchWord.GetUpperBound(0)
                    If SearchWord(Temp2) <> "" Then
                        ' Other fields are tested on the grid cell's displayed Text, not on its
                        ' underlying value.
                        If InStr(gridRecipe.Rows.GetRowAtVisibleIndex(rowNum).Cells(LookField).Text, CStr(SearchWord(Temp2)), CompareMethod.Text) <> 0 Then
                            FoundText = True
                            Exit Sub
                        End If
                    End If
                Next Temp2
            End If

        ElseIf valMatch = "All Words" Then

            If LookField = "Ingredients" Then
                Me.dvIngredient.Sort = "Recipe_Cod"
                RowSelected = Me.dvIngredient.FindRows(gridRecipe.Rows.GetRowAtVisibleIndex(rowNum).Cells("Recipe_Cod").Value)
                Me.dvIngredient.Sort = "Recipe_Cod, Ingred_Cod"

                If RowSelected.GetUpperBound(0) <> -1 Then
                    For Temp2 = 0 To SearchWord.GetUpperBound(0)
                        If SearchWord(Temp2) <> "" Then
                            ' The flag is reset for each word, because each word must be found on
                            ' its own.
                            SearchRest = False
                            For Temp3 = 0 To RowSelected.GetUpperBound(0)
                                ' A word only needs to appear in one of the ingredients, not in
                                ' the same one as the other words; "salt pepper" matches "sea
                                ' salt" together with "black pepper".
                                If InStr(CStr(RowSelected(Temp3)("Food_Descr")), CStr(SearchWord(Temp2)), CompareMethod.Text) <> 0 Then
                                    SearchRest = True
                                End If
                            Next Temp3

                            ' One missing word ends the test with no match.
                            If SearchRest = False Then
                                Exit Sub
                            End If
                        End If
                    Next Temp2

                    ' This is reached only when every non-empty word was found in some ingredient.
                    FoundText = True
                End If
            Else
                For Temp2 = 0 To SearchWord.GetUpperBound(0)
                    If SearchWord(Temp2) <> "" Then
                        ' The empty Then branch lets a found word pass; only a missing word leaves
                        ' early.
                        If InStr(gridRecipe.Rows.GetRowAtVisibleIndex(rowNum).Cells(LookField).Text, CStr(SearchWord(Temp2)), CompareMethod.Text) <> 0 Then
                        Else
                            Exit Sub
                        End If
                    End If
                Next Temp2
                FoundText = True
            End If
        ElseIf valMatch = "Exact Phrase" Then
            If LookField = "Ingredients" Then
                Me.dvIngredient.Sort = "Recipe_Cod"
                'FindRows returns the values of the parameters passed into when 
                'it could find a match in the DataView dvIngredient. 
                'Then, RowSelected contains the DataRow that FindRows returns.
                RowSelected = Me.dvIngredient.FindRows(gridRecipe.Rows.GetRowAtVisibleIndex(rowNum).Cells("Recipe_Cod").Value)
                Me.dvIngredient.Sort = "Recipe_Cod, Ingred_Cod"
                If RowSelected.GetUpperBound(0) <> -1 Then
                    For Temp3 = 0 To RowSelected.GetUpperBound(0)
                        ' The whole trimmed search text, spaces included, must appear inside a
                        ' single Food_Descr.
                        If InStr(CStr(RowSelected(Temp3)("Food_Descr")), SearchText, CompareMethod.Text) <> 0 Then
                            FoundText = True
                            Exit Sub
                        End If
                    Next Temp3
                End If
            Else
                ' Inside the cell, the phrase must appear as one continuous substring.
                If InStr(gridRecipe.Rows.GetRowAtVisibleIndex(rowNum).Cells(LookField).Text, SearchText, CompareMethod.Text) <> 0 Then
                    FoundText = True
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub UTMRecipe_BeforeToolbarListDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventArgs) Handles utmRecipe.BeforeToolbarListDropdown
        ' Every list dropdown on utmRecipe's toolbars is cancelled, so these lists never open.
        e.Cancel = True
    End Sub

End Class
