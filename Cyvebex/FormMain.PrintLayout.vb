Imports System.IO
Imports System.Math
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars


Partial Public Class FormMain
    Inherits System.Windows.Forms.Form


#Region "Global Private Declarations"

#End Region

#Region "Global Public Declarations"

    ''' <summary>
    ''' Layout table with rows 0 to 5 and one column per print entry. Entries are columns because
    ''' ReDim Preserve can only grow the last dimension.
    ''' </summary>
    Public aPrint As Object(,)

#End Region

#Region "Print Routine"

    ''' <summary>
    ''' Builds the whole printed recipe as entries in aPrint by calling PrintString for each piece
    ''' of text or rule. It measures everything in points against a label's Graphics, and positions
    ''' each entry by its start x, right limit and vertical advance. The title is laid out first and
    ''' moved into PrintPageTitle, and the body then starts again from an empty aPrint. It requires
    ''' gridRecipe to have an active row, because every field is read through ActiveRow.Cells.
    ''' </summary>
    Private Sub PrintArrayLoad()
        'FYI: Print procedures found in RecipeDisplay portion.

        Dim sPrintfile As String
        ' Fonts for title, body text, bold labels, small text, bold nutrient headers, label
        ' footnotes and the fixed-pitch replacement.
        Dim mTitle As Font
        Dim mPrep As Font
        Dim mLabels As Font
        Dim mLine As Font
        Dim mHeader As Font
        Dim mFacts As Font
        Dim mCode As Font
        ' Despite its name, iRow holds the horizontal start position passed to PrintString, not a
        ' row number.
        Dim iRow As Double
        Dim gr As Graphics
        ' maxLeft and minRight are the left and right print edges in points. yOpen is the left
        ' edge of the nutrition panel, also a horizontal position.
        Dim maxLeft As Double
        Dim minRight As Double
        Dim yOpen As Double
        Dim lineSpace As Double
        Dim lineSpaceSmall As Double
        Dim lineBlack As Pen
        Dim boldCharsPerRow As Integer

        ' Layout is built only once, for the first page. Later pages reuse the arrays filled here.
        If currentPage = 0 Then
            gr = lblGeneralRecipeVal.CreateGraphics()
            ' Points are used so that measured widths share units with the margins converted below
            ' (72 per inch).
            gr.PageUnit = GraphicsUnit.Point
            ' Used below as a width in points, subtracted from minRight, not as a character count.
            boldCharsPerRow = 282

            'Set fonts
            mTitle = New Font("Arial", 16, FontStyle.Bold)
            mPrep = New Font("Arial", 12, FontStyle.Regular)
            mLabels = New Font("Arial", 12, FontStyle.Bold)
            mLine = New Font("Arial", 10, FontStyle.Regular)
            mHeader = New Font("Arial", 10, FontStyle.Bold)
            mFacts = New Font("Arial", 7, FontStyle.Bold)
            mCode = New Font("Courier New", 10, FontStyle.Regular)

            'Declare maxLeft/minRight in terms of document bounds in coordinate system units...
            Try
                ' Margins are in hundredths of an inch, so dividing by 100 and multiplying by 72
                ' gives points. For example, a left margin of 100 gives maxLeft 72.
                maxLeft = (mDoc.DefaultPageSettings.Margins.Left / 100) * 72
                ' With page bounds ending at 850 and a right margin of 100, minRight is (750 /
                ' 100) * 72 = 540 points.
                minRight = ((mDoc.DefaultPageSettings.Bounds.Right - mDoc.DefaultPageSettings.Margins.Right) / 100) * 72
            Catch
                ' If reading the page settings throws, fixed edges of 0 and 576 points are used
                ' instead.
                maxLeft = 0
                minRight = 576
            End Try

            ' A 0.25 point rule. Its Width is also passed as the vertical advance, so a rule takes
            ' up only its own thickness.
            lineBlack = New Pen(Color.Black, 0.25)

            'Change fonts if printing to file...
            If printTarget = "E-Mail" Then
                ' mFacts is replaced too, so every measurement below, including right alignment,
                ' is done with the same fixed-pitch font.
                mTitle = mCode
                mPrep = mCode
                mLabels = mCode
                mLine = mCode
                mHeader = mCode
                mFacts = mCode
            End If

            totalRows = 0
            ' A fresh single empty column with totalRows 0 means the first PrintString call
            ' overwrites column 0 rather than leaving a blank entry.
            aPrint = New Object(5, 0) {}

            'Clear Print Page Titles...
            ReDim PrintPageTitle(0)

            ' Any fixed padding MeasureString adds to both strings cancels out in the subtraction.
            ' The divisor is therefore the difference between the two glyph widths in the body
            ' font.
            charsPerRow = CInt((minRight - maxLeft) / (gr.MeasureString("-", mPrep).Width - gr.MeasureString(" ", mPrep).Width))
            ' The height of one body-font line, used as the normal vertical advance after each
            ' line of body text.
            lineSpace = gr.MeasureString(" ", mPrep).Height
            ' The height of one small-font line, used as the advance after rows of the nutrition
            ' panel.
            lineSpaceSmall = gr.MeasureString(" ", mLine).Height
            iRow = maxLeft

            ' The title is wrapped on its own, so its lines can be stored apart from the body.
            Call PrintString(gridRecipe.ActiveRow.Cells("Recipe").Text, mTitle, Brushes.Black, iRow, minRight, lineSpace, gr)

            'Fill Page Print Title Array... (where No. Page of No. Page)
            ReDim PrintPageTitle(aPrint.GetUpperBound(1))
            ' One title element is made per wrapped title line, taken from the text row of aPrint.
            For i As Integer = 0 To aPrint.GetUpperBound(1)
                PrintPageTitle(i) = CStr(aPrint(0, i))
            Next

            ' The body is laid out from a new table, so the title entries are not printed again as
            ' body rows.
            aPrint = New Object(5, 0) {}

            totalRows = 0

            ' Empty fields are skipped entirely, so they add neither a line nor spacing.
            If gridRecipe.ActiveRow.Cells("Comment").Text <> "" Then
                Call PrintString(gridRecipe.ActiveRow.Cells("Comment").Text, mPrep, Brushes.Black, iRow, minRight, lineSpace, gr)
            End If

            If gridRecipe.ActiveRow.Cells("Prep_Time").Text <> "" Then
                ' The label is stored with advance 0 and the value with lineSpace, so the pair
                ' shares one line and the vertical advance is recorded only once.
                Call PrintString("Preparation Time:", mLabels, Brushes.Black, iRow, minRight, 0, gr)
                ' The value starts after the label plus one "X" width, which leaves a gap of about
                ' one character between label and value.
                iRow = maxLeft + gr.MeasureString("Preparation Time:X", mLabels).Width
                Call PrintString(gridRecipe.ActiveRow.Cells("Prep_Time").Text, mPrep, Brushes.Black, iRow, minRight, lineSpace, gr)
                ' x is reset to the left edge so the next block starts at the margin.
                iRow = maxLeft
            End If

            'Cooking time should be entered... This in to support existing recipes and solves the printing NULL.
            If gridRecipe.ActiveRow.Cells("Cook_Time").Text <> "" Then
                Call PrintString("Cooking Time:", mLabels, Brushes.Black, iRow, minRight, 0, gr)
                iRow = maxLeft + gr.MeasureString("Cooking Time:X", mLabels).Width
                Call PrintString(gridRecipe.ActiveRow.Cells("Cook_Time").Text, mPrep, Brushes.Black, iRow, minRight, lineSpace, gr)
                iRow = maxLeft
            End If

            If gridRecipe.ActiveRow.Cells("Source").Text <> "" Then
                Call PrintString("Source:", mLabels, Brushes.Black, iRow, minRight, 0, gr)
                iRow = maxLeft + gr.MeasureString("Source:X", mLabels).Width
                Call PrintString(gridRecipe.ActiveRow.Cells("Source").Text, mPrep, Brushes.Black, iRow, minRight, lineSpace, gr)
                iRow = maxLeft
            End If

            ' Equal values give one sentence. Otherwise both counts are printed; for example,
            ' Servings 4 and Scaled 8 give "Original recipe makes 4 servings. Recipe scaled to 8
            ' servings." A value of exactly 1 takes the singular "serving.".
            If gridRecipe.ActiveRow.Cells("Servings").Value = gridRecipe.ActiveRow.Cells("Scaled").Value Then
                Call PrintString("Recipe makes " & CStr(gridRecipe.ActiveRow.Cells("Servings").Value) & " serving" & IIf(gridRecipe.ActiveRow.Cells("Servings").Value = 1, ".", "s."), mLabels, Brushes.Black, iRow, minRight, lineSpace, gr)
            Else
                Call PrintString("Original recipe makes " & CStr(gridRecipe.ActiveRow.Cells("Servings").Value) & " serving" & IIf(gridRecipe.ActiveRow.Cells("Servings").Value = 1, ".", "s.") & " Recipe scaled to " & CStr(gridRecipe.ActiveRow.Cells("Scaled").Value) & " serving" & IIf(gridRecipe.ActiveRow.Cells("Scaled").Value = 1, ".", "s."), mLabels, Brushes.Black, iRow, minRight, lineSpace, gr)
            End If

            ' The "<<line>>" marker is stored without wrapping, and a Pen goes in the brush slot
            ' in place of a Brush.
            Call PrintString("<<line>>", mPrep, lineBlack, iRow, minRight, lineBlack.Width, gr)

            'New routine to handle percent... print code...
            sPrintfile = IngredientToText(CInt(gridRecipe.ActiveRow.Cells("Recipe_Cod").Value), CInt(gridRecipe.ActiveRow.Cells("Servings").Value), CInt(gridRecipe.ActiveRow.Cells("Scaled").Value))
            ' The ingredient text can hold several lines. PrintString splits it on carriage
            ' returns and wraps each line to the page width.
            Call PrintString(sPrintfile, mPrep, Brushes.Black, iRow, minRight, lineSpace, gr)

            ' A second rule closes the ingredient block.
            Call PrintString("<<line>>", mPrep, lineBlack, iRow, minRight, lineBlack.Width, gr)

            If gridRecipe.ActiveRow.Cells("Preparat").Text <> "" Then
                Call PrintString("Preparation:", mLabels, Brushes.Black, iRow, minRight, lineSpace, gr)

                ' Taken from the displayed cell text, so what prints is exactly what the grid
                ' shows.
                sPrintfile = gridRecipe.ActiveRow.Cells("Preparat").Text

                'Removed all CrLfs and blanks from end of text...
                sPrintfile = sPrintfile.TrimEnd()
                ' The Len check comes first so Mid is never called on an empty string. Each pass
                ' strips trailing LF, CR and whitespace until the text ends on a printable
                ' character.
                Do While Len(sPrintfile) > 0 AndAlso Mid(sPrintfile, Len(sPrintfile)) = vbLf
                    sPrintfile = sPrintfile.TrimEnd(vbLf)
                    sPrintfile = sPrintfile.TrimEnd(vbCr)
                    sPrintfile = sPrintfile.TrimEnd()
                Loop

                ' Blank lines inside the preparation text become empty entries in PrintString,
                ' which keeps paragraph gaps.
                Call PrintString(sPrintfile, mPrep, Brushes.Black, iRow, minRight, lineSpace, gr)
            End If

            ' This rule separates the preparation block from the nutrition panel.
            Call PrintString("<<line>>", mPrep, lineBlack, iRow, minRight, lineBlack.Width, gr)

            'NUTRIENT ANALYSIS STARTS HERE....
            '---------------------------------

            Call PrintString("Nutrition Facts:", mLabels, Brushes.Black, iRow, minRight, lineSpace, gr)

            'Part headers use left column disregarded minRight boundary..
            If minRight - boldCharsPerRow < maxLeft Then
                ' When the page is narrower than the panel, the panel starts at the left margin.
                ' For example, maxLeft 72 and minRight 300 give 300 - 282 = 18, which is below 72,
                ' so yOpen is 72.
                yOpen = maxLeft
            Else
                ' The panel is 282 points wide and right-aligned. For example, minRight 540 gives
                ' yOpen 258.
                yOpen = minRight - boldCharsPerRow
            End If

            ' A 7 point rule. Half its width (3.5) is used as the advance after it, as with the 3
            ' point rule below.
            Dim boldLine As Pen = New Pen(Color.Black, 7)
            Call PrintString("<<line>>", mPrep, boldLine, yOpen, minRight, boldLine.Width / 2, gr)
            ' The advance is one line of the small footnote font, not the body line height.
            PrintString("Amount Per Serving", mFacts, Brushes.Black, yOpen, minRight, gr.MeasureString(" ", mFacts).Height, gr)
            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)

            ' Three entries share this line: label, then value after the label, then a
            ' right-aligned entry whose advance ends the line.
            Call PrintString("Calories", mHeader, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + gr.MeasureString("CaloriesX", mHeader).Width
            Call PrintString(FormatCalories(0), mLine, Brushes.Black, iRow, minRight, 0, gr)

            ' Right alignment puts the text at minRight minus its own width, measured in the same
            ' font it is printed in, so it ends exactly at the right edge.
            iRow = minRight - gr.MeasureString("Calories from Fat  " & FormatCalories(30), mLine).Width
            Call PrintString("Calories from Fat  " & FormatCalories(30), mLine, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Dim thinLine As Pen = New Pen(Color.Black, 3)
            Call PrintString("<<line>>", mPrep, thinLine, yOpen, minRight, thinLine.Width / 2, gr)

            ' The header is right-aligned over the column of daily values below it.
            iRow = minRight - gr.MeasureString("% Daily Value*", mFacts).Width
            PrintString("% Daily Value*", mFacts, Brushes.Black, iRow, minRight, gr.MeasureString(" ", mFacts).Height, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            ' Each main nutrient row has a bold label, the text from FormatNutrient next to it,
            ' and the FormatDailyValue text right-aligned. Only the last of these carries the line
            ' advance.
            Call PrintString("Total Fat", mHeader, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + gr.MeasureString("Total FatX", mHeader).Width
            Call PrintString(FormatNutrient(2), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(2), mHeader).Width
            Call PrintString(FormatDailyValue(2), mHeader, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)
            ' Sub-rows and their rules start 8 points right of yOpen, indenting them under the
            ' main row above.
            Call PrintString("<<line>>", mPrep, lineBlack, yOpen + 8, minRight, lineBlack.Width, gr)
            Call PrintString("Saturated Fat  " & FormatNutrient(25), mLine, Brushes.Black, yOpen + 8, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(25), mHeader).Width
            Call PrintString(FormatDailyValue(25), mHeader, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)
            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Cholesterol", mHeader, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + gr.MeasureString("CholesterolX", mHeader).Width
            Call PrintString(FormatNutrient(28), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(28), mHeader).Width
            Call PrintString(FormatDailyValue(28), mHeader, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)
            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Sodium", mHeader, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + gr.MeasureString("SodiumX", mHeader).Width
            Call PrintString(FormatNutrient(8), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(8), mHeader).Width
            Call PrintString(FormatDailyValue(8), mHeader, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)
            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Potassium", mHeader, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + gr.MeasureString("PotassiumX", mHeader).Width
            Call PrintString(FormatNutrient(9), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(9), mHeader).Width
            Call PrintString(FormatDailyValue(9), mHeader, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Total Carbohydrate", mHeader, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + gr.MeasureString("Total CarbohydrateX", mHeader).Width
            Call PrintString(FormatNutrient(3), mLine, Brushes.Black, iRow, minRight, 0, gr)

            iRow = minRight - gr.MeasureString(FormatDailyValue(3), mHeader).Width
            Call PrintString(FormatDailyValue(3), mHeader, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen + 8, minRight, lineBlack.Width, gr)
            Call PrintString("Dietary Fiber  " & FormatNutrient(4), mLine, Brushes.Black, yOpen + 8, minRight, 0, gr)

            iRow = minRight - gr.MeasureString(FormatDailyValue(4), mHeader).Width
            Call PrintString(FormatDailyValue(4), mHeader, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen + 8, minRight, lineBlack.Width, gr)
            Call PrintString("Sugars  " & FormatNutrient(29), mLine, Brushes.Black, yOpen + 8, minRight, 0, gr)

            iRow = minRight - gr.MeasureString(FormatDailyValue(29), mHeader).Width
            Call PrintString(FormatDailyValue(29), mHeader, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Protein", mHeader, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + gr.MeasureString("ProteinX", mHeader).Width
            Call PrintString(FormatNutrient(1), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(1), mHeader).Width
            ' Three extra points are added before the heavy rule that follows.
            Call PrintString(FormatDailyValue(1), mHeader, Brushes.Black, iRow, minRight, lineSpaceSmall + 3, gr)

            Call PrintString("<<line>>", mPrep, boldLine, yOpen, minRight, boldLine.Width / 2, gr)

            ' Two-column rows split the panel width into sixteenths. The first value ends at 7/16,
            ' the dot is centred at 8/16, the second label starts at 9/16, and the second value
            ' ends at minRight.
            Call PrintString("Vitamin A", mLine, Brushes.Black, yOpen, minRight, 0, gr)
            ' For example, yOpen 258 and minRight 540 give sixteenths of 17.625 points. The first
            ' value then ends at 381.375, the dot centres at 399 and the second label starts at
            ' 416.625.
            iRow = yOpen + ((minRight - yOpen) / 16) * 7
            iRow -= gr.MeasureString(FormatDailyValue(15), mLine).Width
            Call PrintString(FormatDailyValue(15), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 8
            ' Subtracting half the dot's width centres it on the 8/16 mark.
            iRow -= gr.MeasureString("·", mHeader).Width / 2
            Call PrintString("·", mHeader, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 9
            Call PrintString("Vitamin C", mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(24), mLine).Width
            Call PrintString(FormatDailyValue(24), mLine, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            ' Every later pair of nutrients repeats the same sixteenths layout, so a change to the
            ' columns must be made in each block.
            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Calcium", mLine, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 7
            iRow -= gr.MeasureString(FormatDailyValue(5), mLine).Width
            Call PrintString(FormatDailyValue(5), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 8
            iRow -= gr.MeasureString("·", mHeader).Width / 2
            Call PrintString("·", mHeader, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 9
            Call PrintString("Iron", mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(7), mLine).Width
            Call PrintString(FormatDailyValue(7), mLine, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Vitamin E", mLine, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 7
            iRow -= gr.MeasureString(FormatDailyValue(16), mLine).Width
            Call PrintString(FormatDailyValue(16), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 8
            iRow -= gr.MeasureString("·", mHeader).Width / 2
            Call PrintString("·", mHeader, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 9
            Call PrintString("Thiamin", mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(17), mLine).Width
            Call PrintString(FormatDailyValue(17), mLine, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Riboflavin", mLine, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 7
            iRow -= gr.MeasureString(FormatDailyValue(18), mLine).Width
            Call PrintString(FormatDailyValue(18), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 8
            iRow -= gr.MeasureString("·", mHeader).Width / 2
            Call PrintString("·", mHeader, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 9
            Call PrintString("Niacin", mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(19), mLine).Width
            Call PrintString(FormatDailyValue(19), mLine, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Vitamin B6", mLine, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 7
            iRow -= gr.MeasureString(FormatDailyValue(21), mLine).Width
            Call PrintString(FormatDailyValue(21), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 8
            iRow -= gr.MeasureString("·", mHeader).Width / 2
            Call PrintString("·", mHeader, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 9
            Call PrintString("Folate", mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(22), mLine).Width
            Call PrintString(FormatDailyValue(22), mLine, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Vitamin B12", mLine, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 7
            iRow -= gr.MeasureString(FormatDailyValue(23), mLine).Width
            Call PrintString(FormatDailyValue(23), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 8
            iRow -= gr.MeasureString("·", mHeader).Width / 2
            Call PrintString("·", mHeader, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 9
            Call PrintString("Pantothenic Acid", mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(20), mLine).Width
            Call PrintString(FormatDailyValue(20), mLine, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Phosphorus", mLine, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 7
            iRow -= gr.MeasureString(FormatDailyValue(6), mLine).Width
            Call PrintString(FormatDailyValue(6), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 8
            iRow -= gr.MeasureString("·", mHeader).Width / 2
            Call PrintString("·", mHeader, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 9
            Call PrintString("Magnesium", mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(10), mLine).Width
            Call PrintString(FormatDailyValue(10), mLine, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            Call PrintString("Zinc", mLine, Brushes.Black, yOpen, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 7
            iRow -= gr.MeasureString(FormatDailyValue(11), mLine).Width
            Call PrintString(FormatDailyValue(11), mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 8
            iRow -= gr.MeasureString("·", mHeader).Width / 2
            Call PrintString("·", mHeader, Brushes.Black, iRow, minRight, 0, gr)
            iRow = yOpen + ((minRight - yOpen) / 16) * 9
            Call PrintString("Copper", mLine, Brushes.Black, iRow, minRight, 0, gr)
            iRow = minRight - gr.MeasureString(FormatDailyValue(12), mLine).Width
            Call PrintString(FormatDailyValue(12), mLine, Brushes.Black, iRow, minRight, lineSpaceSmall, gr)

            Call PrintString("<<line>>", mPrep, lineBlack, yOpen, minRight, lineBlack.Width, gr)
            ' The footnotes are wider than the panel, so PrintString wraps them between yOpen and
            ' minRight in the small font.
            Call PrintString("*Percent Daily Values are based on a 2,000 calorie diet. Your daily values may be higher or lower depending on your calorie needs.", mFacts, Brushes.Black, yOpen, minRight, gr.MeasureString(" ", mFacts).Height, gr)
            Call PrintString("**Nutrient information is not available for all ingredients. Amount is based on available nutrient data.", mFacts, Brushes.Black, yOpen, minRight, gr.MeasureString(" ", mFacts).Height, gr)

            gr.Dispose()
            gr = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Adds text or a rule to aPrint as one or more entries, wrapping text so that no entry is
    ''' measured wider than maxxPos - xPos. All entries from one call share the font, brush, start,
    ''' limit and advance given. The result is delivered only through aPrint and totalRows; the
    ''' return value is never assigned.
    ''' </summary>
    Public Function PrintString(ByVal mLine As String, ByVal mFont As Font, ByVal mBrush As Object, ByVal xPos As Double, ByVal maxxPos As Double, ByVal lineSpace As Double, ByVal ev As System.Drawing.Graphics) As Object
        'Prepares string values for printing and passes array to printrecipe.frm.  (see vbNotecard Sub PrintString for more specific comments)...
        'Structure of aPrint:  Both PrintLine/String and LineBrush print object use arrays.
        '       (0,ix) <- PrintString (value to print on current line)
        '       (1,ix) <- PrintFont
        '       (2,ix) <- PrintBrush
        '       (3,ix) <- PrintStart
        '       (4,ix) <- PrintMax
        '       (5,ix) <- PrintSpacing

        Dim sCurPrintVal As String, nMaxLen As Double
        ' aVal indexes lines, bVal indexes words and cVal indexes characters within an oversized
        ' word.
        Dim bPrintBlank As Boolean, aVal As Integer, bVal As Integer, cVal As Integer
        Dim sVals() As String, sVal As String, sSplitVal() As String, mGraph As Graphics

        mGraph = ev
        'Initialize line and remove leading spaces...
        sCurPrintVal = ""
        ' VB Trim removes leading and trailing spaces only. Line breaks are dealt with later.
        mLine = Trim(mLine)
        ' The available width. For example, xPos 72 and maxxPos 540 give 468 points.
        nMaxLen = maxxPos - xPos

        'Set boolean is mLine = "<<line>>", set boolean is mLine contains one line...
        Dim mIsLine As Boolean = mLine = "<<line>>"
        Dim mIsFitOneLine As Boolean = mGraph.MeasureString(mLine, mFont).Width <= nMaxLen

        ' This is the fast path: the rule marker, or text both narrow enough and no taller than
        ' one line. Text with line breaks measures taller, so it takes the wrapping path even when
        ' it is narrow.
        If mIsLine Or (mIsFitOneLine And mGraph.MeasureString(mLine, mFont).Height <= mGraph.MeasureString(" ", mFont).Height) Then
            'If mIsLine or one-line, just print to array and continue...
            ReDim Preserve aPrint(5, totalRows)
            aPrint(0, totalRows) = mLine
            aPrint(1, totalRows) = mFont
            aPrint(2, totalRows) = mBrush
            aPrint(3, totalRows) = xPos
            aPrint(4, totalRows) = maxxPos
            aPrint(5, totalRows) = lineSpace
            ' Advancing totalRows here keeps it equal to the number of filled columns.
            totalRows += 1
            Exit Function
        End If

        'Creates an array splitting all the <CR> character...
        sVals = mLine.Split(vbCr)

        ' Each source line is wrapped on its own, so a line break always starts a new entry.
        For aVal = 0 To sVals.GetUpperBound(0)
            'Simply trims away excess vbLfs still lying around...
            sVals(aVal) = (sVals(aVal)).Trim(vbLf)
            ' This trims the whitespace around each line.
            sVals(aVal) = (sVals(aVal)).Trim()
            'If there are any two line breaks together, print black line...
            bPrintBlank = sVals(aVal) = ""

            'Creates an array splitting all the <Space> character by each line...
            sVal = ""
            ' Runs of spaces produce empty words. These leave sVal unchanged when appended,
            ' because of the Trim below.
            sSplitVal = sVals(aVal).Split(" ")
            For bVal = 0 To sSplitVal.GetUpperBound(0)
                'Simply trims away excess vbLfs still lying around...
                sSplitVal(bVal) = (sSplitVal(bVal)).Trim
                ' Control first goes to the width check. The hard-break block runs only for a word
                ' wider than the whole line.
                GoTo Start
Restart:
                ' Any partly built line is stored first, so the oversized word starts on a line of
                ' its own.
                If Len(Trim(sVal)) > 0 Then
                    'If character value is too long, sVal is first printed on seperate line...
                    ReDim Preserve aPrint(5, totalRows)
                    aPrint(0, totalRows) = Trim(sVal)
                    aPrint(1, totalRows) = mFont
                    aPrint(2, totalRows) = mBrush
                    aPrint(3, totalRows) = xPos
                    aPrint(4, totalRows) = maxxPos
                    aPrint(5, totalRows) = lineSpace
                    totalRows += 1
                    sVal = ""
                End If

                'This measures the maximum amount of charaters in a line and then prints those characters as
                'a seperate line....
                For cVal = 1 To Len(sSplitVal(bVal))
                    ' The first prefix wider than the limit ends the loop. The whole word was
                    ' measured wider, so this happens by cVal = Len at the latest. For example, if
                    ' 10 characters fit, cVal stops at 11.
                    If mGraph.MeasureString(Mid(sSplitVal(bVal), 1, cVal), mFont).Width > nMaxLen Then
                        Exit For
                    End If
                Next
                ReDim Preserve aPrint(5, totalRows)
                ' The stored piece is the longest prefix that fits, which is cVal - 1 characters.
                aPrint(0, totalRows) = Mid(sSplitVal(bVal), 1, cVal - 1)
                aPrint(1, totalRows) = mFont
                aPrint(2, totalRows) = mBrush
                aPrint(3, totalRows) = xPos
                aPrint(4, totalRows) = maxxPos
                aPrint(5, totalRows) = lineSpace
                totalRows += 1
                ' The rest of the word, from character cVal on, is checked again at Start. This
                ' repeats until it fits on a line.
                sSplitVal(bVal) = Mid(sSplitVal(bVal), cVal)
Start:
                If mGraph.MeasureString(sSplitVal(bVal), mFont).Width > nMaxLen Then GoTo Restart
                ' Greedy fill: a word is appended while the joined line still fits. Otherwise the
                ' current line is stored and the word begins the next one.
                If mGraph.MeasureString(Trim(sVal & " " & sSplitVal(bVal)), mFont).Width > nMaxLen Then
                    'If the maximum character value is reached, print to array and empty string...
                    ReDim Preserve aPrint(5, totalRows)
                    aPrint(0, totalRows) = Trim(sVal)
                    aPrint(1, totalRows) = mFont
                    aPrint(2, totalRows) = mBrush
                    aPrint(3, totalRows) = xPos
                    aPrint(4, totalRows) = maxxPos
                    aPrint(5, totalRows) = lineSpace
                    totalRows += 1
                    'Start new split value and continue in the loop...
                    sVal = sSplitVal(bVal)
                Else
                    'If character value has not been reached, continue on building the string value...
                    sVal = Trim(sVal & " " & sSplitVal(bVal))
                End If
            Next

            ' The final partial line is stored here. An empty source line also stores an empty
            ' entry, so "a", CR LF, CR LF, "b" keeps a blank line between a and b.
            If sVal <> "" Or bPrintBlank = True Then
                'Finally, if the last value has yet been printed, print it and start new line...
                ReDim Preserve aPrint(5, totalRows)
                aPrint(0, totalRows) = sVal
                aPrint(1, totalRows) = mFont
                aPrint(2, totalRows) = mBrush
                aPrint(3, totalRows) = xPos
                aPrint(4, totalRows) = maxxPos
                aPrint(5, totalRows) = lineSpace
                totalRows += 1
            End If
        Next

        ' Only the local reference is cleared. The Graphics object passed in still belongs to the
        ' caller.
        mGraph = Nothing
    End Function

#End Region

End Class
