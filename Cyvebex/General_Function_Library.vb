Imports JRO
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Win32

''' <summary>
''' Holds only public functions with no module-level state. Apart from the file system, the registry
''' and the global Rnd generator, calls share nothing, so they can be made in any order.
''' </summary>
Module General_Function_Library

    ''' <summary>
    ''' Returns an untyped two-element array: element 0 holds the text and element 1 holds "OK",
    ''' "Cancel" or "Error". The loop checks the text from startPos until a result either opens the
    ''' block dialog or reaches the end.
    ''' </summary>
    Public Function StringSpellCheck(ByVal aHandle As IntPtr, ByVal aString As String)
        Dim retArray(1) As String
        Dim retval As Integer
        Dim StrMod As String
        Dim blockSize As Long
        Dim startPos As Integer
        Dim strLen As Long
        Dim replaceWord As String

        ' Lets pending window messages run before the check starts.
        Application.DoEvents()

        startPos = 0
        strLen = Len(aString)

        While 1
            retval = SSCEVB_CheckString(SSCEVB_GetSid(), aString, startPos, StrMod, replaceWord)

            ' On a negative result the text comes back trimmed with "Error" and unchanged.
            If retval < 0 Then 'Error
                retArray(0) = aString.TrimEnd
                retArray(1) = "Error"
                Return retArray

            ElseIf (retval And 191) <> 0 Then
                ' Assigning the division to a Long rounds it. For example, 302 characters gives a
                ' block size of 60, which the next line raises to 100. 1000 characters gives 200.
                blockSize = strLen / 5 'fill string to the right Then set block size of block checking dialog
                If blockSize < 100 Then blockSize = 100

                ' Pads the text with spaces so the dialog has room to grow it. The original length
                ' and the padded length are both passed on.
                aString = aString & New String(" ", blockSize)

                Dim fullLen As Long
                fullLen = Len(aString)

                retval = SSCEVB_CheckBlockDlg(aHandle, aString, strLen, fullLen, -1)

                Select Case retval

                    Case Is >= 0    'OK
                        ' A non-negative result is used as the length of text to keep, which cuts
                        ' off the unused padding.
                        retArray(0) = aString.Substring(0, retval)
                        retArray(1) = "OK"

                    Case -17    'Cancel
                        retArray(0) = aString.TrimEnd
                        retArray(1) = "Cancel"

                    Case Else    'Error
                        retArray(0) = aString.TrimEnd
                        retArray(1) = "Error"

                End Select

                Return retArray

            Else
                ' The mask 191 leaves out the 64 bit, so a result of exactly 64 lands in this
                ' branch. It advances startPos and then reaches the check below, which returns.
                startPos = startPos + Len(StrMod)

            End If

            'if looped through entire string, then return
            If retval = 64 Then
                retArray(0) = aString
                retArray(1) = "OK"
                Return retArray
            End If
        End While
    End Function

    ''' <summary>
    ''' Percent-encodes every character, not only reserved ones. The text is split at CR, and each
    ''' piece has LFs trimmed from both ends. Characters above code 255 become %7E. Each piece is
    ''' followed by %0D%0A, so even empty input yields "%0D%0A". For example, "A" CR LF "b" gives
    ''' "%41%0D%0A%62%0D%0A".
    ''' </summary>
    Public Function mailtoHex(ByVal aString As String) As String
        Dim tmpString As String
        Dim i As Integer
        Dim j As Integer
        Dim size As Integer
        Dim c As Char
        Dim tmpArray() As String

        mailtoHex = ""

        tmpArray = aString.Split(Chr(13))
        For j = 0 To tmpArray.GetUpperBound(0)
            tmpArray(j) = tmpArray(j).Trim(Chr(10))

            size = Len(tmpArray(j))
            For i = 1 To size
                c = Mid(tmpArray(j), i, 1)
                If AscW(c) > 255 Then 'Not in the range of the ASCII chart
                    mailtoHex = mailtoHex & "%7E" 'The "~"
                Else 'In the range
                    tmpString = Hex(AscW(c))
                    ' Hex drops leading zeros, so codes below 16 are padded to two digits. Tab (9)
                    ' becomes "%09".
                    If Len(tmpString) = 1 Then
                        'Range is from 0h to Fh... add a zero to the 
                        '1 digit number to represent it's a hex code!
                        tmpString = "0" & tmpString
                    End If
                    mailtoHex = mailtoHex & "%" & tmpString
                End If
            Next

            mailtoHex = mailtoHex & "%0D%0A"
        Next

    End Function

    ''' <summary>
    ''' Collapses text to one line: LF is removed and CR becomes a space, so "a" CR LF "b" becomes
    ''' "a b". Outer spaces are then trimmed.
    ''' </summary>
    Public Function StringPack(ByVal aString As String) As String
        aString = aString.Replace(vbLf, "")
        aString = aString.Replace(vbCr, " ")
        aString = Trim(aString)

        Return aString
    End Function

    Public Function EscapeCharAdd(ByVal aString As String) As String
        Dim newString As String

        ' Every apostrophe is preceded by a backslash, so "O'Brien" becomes "O\'Brien".
        newString = aString.Replace("'", "\'")

        Return newString
    End Function

    Public Function DatabaseCompact( _
        ByVal DBName As String, ByVal CopyName As String) As Boolean

        '        ========================================================
        '        Function:       DatabaseCompact
        '
        '        Description:    Compacts a Microsoft Access database.
        '
        '                        This routine assumes you are using
        '                        an .Mdb (Microsoft Access Database)
        '                        file for your database.
        '
        '        Variables:      DBName:     Name of database to compact.
        '                        CopyName:   Name of "new" database.
        '
        '        Returns:        TRUE or FALSE
        '
        '        Calls:          JRO (Jet and Replication Objects).
        '        ========================================================

        Dim MySource As String

        Dim MyDest As String

        Dim JE As JetEngine

        JE = New JetEngine

        ' CompactDatabase writes a new file at the destination, so any leftover file at CopyName
        ' is removed first.
        If File.Exists(CopyName) Then

            File.Delete(CopyName)

        End If

        MySource = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                "Data Source=" & _
                DBName & _
                ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD"

        MyDest = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "Data Source=" & _
            CopyName & _
            ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD;Jet OLEDB:Engine Type=5"

        Try

            ' Any failure returns False before the original file is touched.
            JE.CompactDatabase(MySource, MyDest)

        Catch Ex As Exception

            Return False

        End Try

        ' Runs only after a successful compact. The original is deleted and the compacted copy
        ' takes its name, so CopyName no longer exists afterwards. Exceptions from Delete or Move
        ' are not caught and reach the caller.
        File.Delete(DBName)
        File.Move(CopyName, DBName)

        Return True

    End Function

    ''' <summary>
    ''' Euclid's algorithm on values converted to Decimal. It returns 0 for non-numeric input, for a
    ''' value whose Str contains a decimal point, or when either value is zero. Signs are dropped
    ''' first.
    ''' </summary>
    Public Function GCD_Of(First_Int, Second_Int) As Integer

        Dim iHold2 As Object, Lng As Integer

        GCD_Of = 0

        Dim Dbl As Object

        ' iHold2 starts at 1 so the loop below runs at least once.
        Dbl = 1D : iHold2 = Dbl

        If Not IsNumeric(First_Int) Or Not IsNumeric(Second_Int) Then Exit Function

        First_Int = CDec(First_Int)
        Second_Int = CDec(Second_Int)

        If InStr(Str(First_Int), ".") > 0 Or
                InStr(Str(Second_Int), ".") > 0 Then Exit Function


        If (First_Int < 0) Then First_Int = -First_Int

        If (Second_Int < 0) Then Second_Int = -Second_Int

        If (First_Int = 0 Or Second_Int = 0) Then Exit Function

        ' All three colon-separated statements belong to the single-line If. Dbl is the swap
        ' temporary, so the swap happens only when First_Int is smaller.
        If (First_Int < Second_Int) Then Dbl = First_Int : First_Int = Second_Int : Second_Int = Dbl

        While iHold2 <> 0

            ' The quotient is truncated by cutting its Str text at the decimal point, and the
            ' remainder is rebuilt from it. For 18 and 12: 1.5 becomes 1, the remainder is 6, then
            ' 12/6 leaves 0, and the result is 6.
            Dbl = (First_Int / Second_Int) ' accommodate for very large numbers
            Lng = InStr(Str(Dbl), ".")
            If Lng > 0 Then Dbl = CDec(Left(Str(Dbl), Lng - 1))
            iHold2 = First_Int - Dbl * Second_Int
            First_Int = Second_Int ' let First_Int = Second_Int and let Second_Int
            Second_Int = iHold2 ' equal First_Int Modulus Second_Int

        End While

        GCD_Of = CInt(First_Int) ' speed up I'm only returning integers

    End Function

    Public Function ValidEmail(ByVal strCheck As String) As Boolean

        Dim i As Integer

        Dim strCheckSet, strLastPart As String

        'RFC Rules
        'First check for no double quotes
        'Then check for no double dots

        'Custom Rules
        'Check that there is a middle portion of the email

        'Check that there are no special characters
        'Check that @ sign exists in the string, but is not at the start
        'Check that the second domain delimiter is present

        strCheckSet = "!#$%^&*()=+{}[]|\;:'/?>,< "

        ValidEmail = True
        If ValidEmail Then ValidEmail = (InStr(1, strCheck, """") <= 0)
        If ValidEmail Then ValidEmail = (InStr(1, strCheck, "..") <= 0)

        ' Loops over whichever string is shorter. Either way, the address fails if it contains any
        ' character of the set, including a space.
        If Len(strCheck) > Len(strCheckSet) Then
            For i = 1 To Len(strCheckSet)
                If (InStr(strCheck, Mid(strCheckSet, i, 1)) > 0) Then ValidEmail = False : Exit For
            Next i
        Else
            For i = 1 To Len(strCheck)
                If (InStr(strCheckSet, Mid(strCheck, i, 1)) > 0) Then ValidEmail = False : Exit For
            Next i
        End If

        If ValidEmail Then
            ' "@" must exist and must not be the first character.
            ValidEmail = ((InStr(1, strCheck, "@")) > 1)
            If ValidEmail Then ValidEmail = (Len(Left(strCheck, (InStr(1, strCheck, "@") - 1))) > 0)
        End If

        ' From here strCheck holds only the domain part after the first "@", and a second "@"
        ' fails.
        If ValidEmail Then strCheck = Right(strCheck, (Len(strCheck) - InStr(1, strCheck, "@")))

        If ValidEmail Then ValidEmail = (InStr(1, strCheck, "@") <= 0)

        strLastPart = Right(strCheck, (Len(strCheck) - InStr(1, strCheck, ".")))

        If ValidEmail Then ValidEmail = ((Len(strLastPart) > 0) And (InStr(1, strCheck, ".") < Len(strCheck)))
        If ValidEmail Then strCheck = Left(strCheck, ((Len(strCheck) - Len(strLastPart)) - 1))

        While ((InStr(1, strCheck, ".")) > 1)
            If Len(strCheck) >= InStr(1, strCheck, ".") Then
                strCheck = Left(strCheck, ((Len(strCheck)) - (InStr(1, strCheck, ".") - 1)))
            Else
                ValidEmail = False
                Exit Function
            End If
        End While

        ' An empty label before the first dot fails. For example, "a@.com" leaves strCheck empty
        ' and returns False.
        If ((strCheck = ".") Or (Len(strCheck) = 0)) Then ValidEmail = False

    End Function

    Public Function RegValueRead(ByVal Hive As Microsoft.Win32.RegistryHive, ByVal Key As String, ByVal ValueName As String, Optional ByRef ErrInfo As String = "") As String

        '        ========================================================
        '        Function:       RegValueRead
        '
        '        Description:    Reads a Windows Registry Value.
        '
        '        Variables:      Hive:     Top level category.
        '                        Key:      Subkey path below the hive.
        ' 
        '                        ValueName: Item to retrieve
        ' 
        '        Returns:        Value       The current value, or Nothing on 
        '                                    failure.                
        '        ========================================================
        Dim MyKey As RegistryKey
        Dim MyTarget As String

        ' Maps the enum to the predefined root keys. Any other value leaves MyKey Nothing, so the
        ' OpenSubKey call throws inside the Try and its message goes to ErrInfo.
        Select Case Hive
            Case RegistryHive.ClassesRoot
                MyKey = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                MyKey = Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                MyKey = Registry.CurrentUser
            Case RegistryHive.DynData
                MyKey = Registry.DynData
            Case RegistryHive.LocalMachine
                MyKey = Registry.LocalMachine
            Case RegistryHive.PerformanceData
                MyKey = Registry.PerformanceData
            Case RegistryHive.Users
                MyKey = Registry.Users
        End Select

        Dim MySubKey As RegistryKey

        Try

            ' OpenSubKey with only a name opens the key read-only. A missing subkey gives Nothing
            ' and skips the read.
            MySubKey = MyKey.OpenSubKey(Key)

            If Not (MySubKey Is Nothing) Then

                ' GetValue returns Object, which is converted to String. A missing value gives
                ' Nothing.
                MyTarget = MySubKey.GetValue(ValueName)

                MySubKey.Close()

            End If

        Catch ex1 As Exception

            ErrInfo = ex1.Message

        Finally

            ' In VB, Nothing = "" is True, so a missing key, a missing value and an empty value
            ' all report "Not found". Because ErrInfo is ByRef, a caller who passes a non-empty
            ' ErrInfo gets no "Not found".
            If ErrInfo = "" And MyTarget = "" Then ErrInfo = "Not found"

        End Try

        Return MyTarget


    End Function

    ''' <summary>
    ''' Builds a 12-digit string from the first 12 characters of the trimmed, upper-cased input.
    ''' Short input is padded with "-", so "ab" is read as "AB----------".
    ''' </summary>
    Public Function UserKeyCheck(ByVal aString As String) As String

        Dim i As Integer
        Dim id As Single
        Dim result As Integer
        Dim newKey As String

        newKey = ""

        aString = UCase(aString.Trim)
        aString = Mid(aString, 1, 12).PadRight(12, "-")

        For i = 1 To 12

            'First set random generator with a seed
            'Seed should be consistent with String passed though

            id = ((AscW(Mid(aString, i, 1)) + i * 2242) / 567)
            ' Rnd with a negative argument reseeds and returns the same value for the same
            ' argument. Each digit therefore depends only on the character and its position, and
            ' 10 times the value gives 0 to 9. The call also reseeds the global generator used by
            ' later Rnd calls.
            result = Int(10 * Rnd(-id))

            'Build the key
            newKey = newKey & result

        Next

        Return newKey

    End Function


    ''' <summary>
    ''' Accepts a 16-character key whose first 8 characters are digits. Each of characters 9 to 16
    ''' must equal the dv check digit derived from the matching digit's character code and its
    ''' position.
    ''' </summary>
    Public Function KeyCheck(ByVal aString As String) As Boolean

        Dim i As Integer
        Dim newCheck As String

        'Assume is no good
        KeyCheck = False

        aString = aString.Trim

        If Len(aString) = 16 Then

            'Check first part
            For i = 1 To 8
                If InStr("1234567890", Mid(aString, i, 1)) = 0 Then Exit Function

                ' The last digit of i is i itself for 1 to 8, so a "K" result is replaced by the
                ' position number. For i = 1 and digit "0": 48 times 2242 plus 7 is 107623. Its
                ' weighted sum is 78, 78 mod 11 is 1, which gives "K". So character 9 must be "1".
                newCheck = dv(AscW(Mid(aString, i, 1)) * 2242 + i * 7, CInt(Mid(CStr(i), Len(CStr(i)))))

                If newCheck <> Mid(aString, i + 8, 1) Then Exit Function

            Next

            'If it made it this far, it passes
            KeyCheck = True

        End If

    End Function

    Public Function dv(ByVal dvNumber As Object, Optional ByVal returnNumber As Integer = -1) As String

        '        ========================================================
        '        Function:       dv
        '
        '        Description:    Computes a Modulus 11 check digit
        '
        '        Returns:        The check digit as a String
        '
        '        To Generate:    1. Make a String (A) of the absolute value
        '                           of the number
        '                        2. Give each digit of A a multiplier,
        '                           counting 2, 3, 4, 5, 6, 7 and then
        '                           starting again at 2, all the way
        '                           through the digits (from Right to Left)
        '                           Ex:    654321
        '                           Takes: 765432
        '                        3. Multiply each digit by its multiplier
        '                           Ex:     6 5 4 3 2 1
        '                                 x 7 6 5 4 3 2
        '                                42 30 20 12 6 2
        '                        4. Subtotal the result of step 3 
        '                           (Ex total = 42+30+20+12+6+2 = 112)
        '                        5. Modulo 11 the result of Step 4
        '                           The Modulo of [a] mod [b] returns
        '                           the remainder of [a] divided by [b]
        '                           Ex:     112 mod 11 = 2
        '                        6. Subtract Step 5 from 11
        '                           Ex:     11-2 = 9
        '
        '                        Exceptions: If Step 5 = "0", then result = "0"
        '                                    If Step 5 = "1", then result = "K"
        '
        '                        If the result is "K" and returnNumber is
        '                        between 0 and 9, returnNumber is returned
        '                        instead.

        Dim i As Integer
        Dim x As Integer
        Dim dvString As String
        Dim dvResult As String
        Dim strLen As Integer
        Dim iProduct As Integer

        ' The sign is dropped, so 123 and -123 give the same check digit.
        dvString = CStr(Math.Abs(CInt(dvNumber)))

        strLen = Len(dvString) 'Get it's length

        x = 2 'Set the multiplier
        iProduct = 0

        For i = strLen To 1 Step -1 'Subtotal loop

            iProduct = iProduct + (x * Val(Mid(dvString, i, 1)))
            'Convert the string # to integer,
            'Temporarily store the subtotal

            x = x + 1

            If (x = 8) Then
                'If the multiplier is 8, then change it to "2"
                x = 2
            End If


        Next i

        iProduct = iProduct Mod 11 'Modulo 11 answer

        Select Case iProduct 'Get Dv Result

            Case Is >= 2
                ' iProduct is 2 to 10 here, so the result is a single digit from 1 to 9.
                dvResult = 11 - iProduct

            Case 0
                dvResult = "0"

            Case 1
                dvResult = "K"

        End Select

        If (dvResult = "K") And (returnNumber >= 0) And (returnNumber <= 9) Then

            dv = returnNumber

        Else

            dv = dvResult

        End If

    End Function

    ''' <summary>
    ''' Splits off the whole part and scales the remainder by LargestDenominator, rounding to a
    ''' whole numerator. Both are then reduced by their GCD.
    ''' </summary>
    Public Function NumberToFraction(ByVal DecimalNumber As Object, Optional ByVal LargestDenominator As Long = 16, Optional ByVal bShowDash As Boolean = False) As String
        'Results: Takes any non-zero decimal of 1 and returns it as a Fraction
        'Examples: .0625 = 1/16
        Dim iNumerator As Long
        Dim iDenominator As Long
        Dim sRet As String
        If IsNumeric(DecimalNumber) Then
            DecimalNumber = CDbl(DecimalNumber)

            Dim lngLeft As Long, iHold As Long, Dbl As Long, iHold2 As Long
            ' Fix truncates toward zero, so -2.5 gives -2 and a fractional magnitude of 0.5.
            lngLeft = CLng(Fix(DecimalNumber))
            iDenominator = LargestDenominator
            iNumerator = CLng(Format(iDenominator * Math.Abs(DecimalNumber - lngLeft), "0"))
            If iNumerator <> 0 Then
                iHold = LargestDenominator
                Dbl = iNumerator
                ' Euclid's loop on LargestDenominator and the numerator. For 2.375 with 16: the
                ' numerator is 6, 16 mod 6 is 4, 6 mod 4 is 2, 4 mod 2 is 0. So the GCD is 2,
                ' giving "2 3/8".
                Do
                    iHold2 = iHold Mod Dbl : iHold = Dbl : Dbl = iHold2
                Loop Until iHold2 = 0
                iNumerator = iNumerator \ iHold
                iDenominator = iDenominator \ iHold
                If lngLeft = 0 Then
                    sRet = iNumerator & "/" & iDenominator
                Else
                    sRet = CStr(lngLeft & IIf(bShowDash, "-", " ") & iNumerator & "/" & iDenominator)
                End If
            Else
                ' A non-zero value whose fraction rounds to 0 and whose whole part is 0 shows the
                ' smallest fraction instead of "0". For example, 0.01 gives "1/16".
                If lngLeft = 0 And Not DecimalNumber = 0 Then
                    sRet = "1/" & LargestDenominator
                Else
                    sRet = CStr(lngLeft)
                End If
            End If
        Else
            sRet = "N/A"
        End If
        Return (sRet)

    End Function

    ''' <summary>
    ''' Parses "w", "x/y" or "w x/y". An empty string returns 0, not -1.
    ''' </summary>
    Public Function FractionToNumber(ByVal Fraction As String) As Double

        'Input should be a non-zero string that is one of the following:
        '  whole number, or
        '  x/y (x and y are non-zero, whole numbers and x is less than y), or
        '  whole number  x/y (x and y are non-zero, whole numbers and x is less than y)

        '  return -1  for invalid inputs (ie., returning -1 should handle error)

        Dim retValue As Double
        Dim strDenominator, strNumerator, errMessage, strCheck, type As String
        Dim strArray() As String
        Dim i, j, returnValue

        Fraction = Trim(Fraction)
        If Fraction = "" Then Return (0)

        ' Splits on single spaces, so a double space makes an empty extra part, and three or more
        ' parts are rejected.
        strArray = Fraction.Split(" ")

        If strArray.GetUpperBound(0) > 1 Then Return (-1)

        ' Each part may hold only digits and at most one "/", which may not be its first or last
        ' character.
        For i = 0 To strArray.GetUpperBound(0)
            strCheck = strArray(i)
            For j = 1 To Len(strCheck)
                errMessage = Mid(strCheck, j, 1)
                returnValue = InStr("1234567890/", errMessage)
                If returnValue = 0 Then Return (-1)
                If ((errMessage = "/") And ((j = 1) Or (j = Len(strCheck)))) Then Return (-1)
            Next
            If strCheck.IndexOf("/") <> strCheck.LastIndexOf("/") Then Return (-1)
        Next

        strCheck = strArray(strArray.GetUpperBound(0))
        returnValue = InStr(strCheck, "/")

        If returnValue > 0 Then
            type = "Fraction"
            strNumerator = Mid(strCheck, 1, returnValue - 1)
            strDenominator = Mid(strCheck, returnValue + 1)
            If Val(strDenominator) = 0 Then Return (-1)
            ' Only a numerator larger than the denominator fails, so "3/3" returns 1.
            If Val(strNumerator) > Val(strDenominator) Then Return (-1)
            retValue = Val(strNumerator) / Val(strDenominator)
        Else
            type = "WholeNumber"
            retValue = Val(strCheck)
        End If

        If strArray.GetUpperBound(0) = 0 Then Return (retValue)

        strCheck = strArray(0)
        returnValue = InStr(strCheck, "/")

        ' With two parts, the first must be a whole number and the second a fraction. "2 1/2"
        ' gives 2.5, while "2 3" and "1/2 1/2" give -1.
        If returnValue > 0 Then Return (-1)
        If type = "WholeNumber" Then Return (-1)

        Return (Val(strCheck) + retValue)

    End Function

    ''' <summary>
    ''' Does no validation of its own, so input is expected to have already passed FractionToNumber.
    ''' </summary>
    Public Function NormalFraction(ByVal Fraction As String) As String
        '    This Function can be used to normalize Fractions, 
        '    reducing any valid, non-zero, Fraction string 
        '    to its lowest numerator/denominator form.
        '
        '    inputs are valid non-zero, Fractions in the following form:
        '  whole number  x/y (x and y are non-zero, whole numbers and x is less than y)
        '
        '    ie:
        '      
        '    0/2 is invalid
        '    3/3 is invalid
        '    0.25 is invalid
        '    1/-4 is invalid
        '
        '    3 1/4 is valid
        '    4 0/1 is valid and is same as 4
        '    5 1/4 32/80 would be invalid because 1/4 32/80 is invalid 
        '
        '    Examples:
        '
        '    3 equals 3
        '    3 8/6 equals 3 4/3
        '    12 equals 12
        '    12 5/10 equals 12 1/2
        '
        '    See FractionToNumber(ByVal Fraction As String) As Double above

        Dim strDenominator, strNumerator, strCheck, returnValue As String
        Dim strArray() As String
        Dim i, winner

        Fraction = Trim(Fraction)
        If Fraction = "" Then Return ("")

        strArray = Fraction.Split(" ")
        strCheck = strArray(strArray.GetUpperBound(0))
        i = InStr(strCheck, "/")

        If i > 0 Then

            strNumerator = Mid(strCheck, 1, i - 1)
            strDenominator = Mid(strCheck, i + 1)

            If Val(strNumerator) = 0 Then
                returnValue = "0"
            Else
                ' Leading zeros are stripped before the GCD reduction. "5/10" reduces by 5 to
                ' "1/2".
                strNumerator = strNumerator.TrimStart("0")
                strDenominator = strDenominator.TrimStart("0")
                winner = GCD_Of(Val(strNumerator), Val(strDenominator))
                If winner > 1 Then
                    strNumerator = Trim(Str(Val(strNumerator) \ winner))
                    strDenominator = Trim(Str(Val(strDenominator) \ winner))
                End If

                If strNumerator = strDenominator Then
                    returnValue = "1"
                Else
                    returnValue = strNumerator & "/" & strDenominator
                End If

            End If

        Else

            If Val(strCheck) = 0 Then
                returnValue = "0"
            Else
                returnValue = strCheck.TrimStart("0")
            End If

        End If

        If strArray.GetUpperBound(0) = 0 Then Return (returnValue)

        strCheck = strArray(0)
        ' A zero whole part is dropped, so "0 1/2" returns "1/2".
        If Val(strCheck) = 0 Then Return (returnValue)
        If returnValue = "0" Then Return (strCheck.TrimStart("0"))
        If returnValue = "1" Then Return (Trim(Str(Val(strCheck) + Val(returnValue))))
        Return (strCheck.TrimStart("0") & " " & returnValue)

    End Function

    ''' <summary>
    ''' Tries denominators 16, 12 and 10, converts each result back, and keeps the one closest to
    ''' the input. Ties fall to the later comparison, so equal errors favour 10, then 12. For 0.3:
    ''' 5/16 is off by 0.0125, 1/3 by about 0.033, and 3/10 exactly, so "3/10" wins.
    ''' </summary>
    Public Function BestFraction(ByVal InputNumber) As String
        '  This will return a whole number or a Fraction normalized
        '  to the most "accurate" representation of the input number
        '
        '  Note that this was designed to return a 
        '        numerator/denominator
        '  Fraction from a non-zero, decimal number.
        '
        '  It was not designed to return a 
        '         whole number  numerator/denominator 
        '  Fraction form 
        '

        Dim str1 As String = NumberToFraction(InputNumber, 16)
        ' NumberToFraction separates the whole part with a space by default, which is the form
        ' FractionToNumber accepts.
        Dim num1 As Double = FractionToNumber(str1)
        Dim str2 As String = NumberToFraction(InputNumber, 12)
        Dim num2 As Double = FractionToNumber(str2)
        Dim str3 As String = NumberToFraction(InputNumber, 10)
        Dim num3 As Double = FractionToNumber(str3)

        If (Math.Abs(num1 - InputNumber)) < (Math.Abs(num2 - InputNumber)) Then
            If Math.Abs(num1 - InputNumber) < Math.Abs(num3 - InputNumber) Then
                BestFraction = str1
            Else
                BestFraction = str3
            End If
        Else
            If (Math.Abs(num2 - InputNumber)) < (Math.Abs(num3 - InputNumber)) Then
                BestFraction = str2
            Else
                BestFraction = str3
            End If
        End If

    End Function

    ''' <summary>
    ''' Accepts one token of digits with at most one dot. Val reads it, so ".5" gives 0.5 and "1."
    ''' gives 1. An empty string returns 0.
    ''' </summary>
    Public Function DecimalToNumber(ByVal aDecimal As String) As Double
        'Input should be a string that is NOT Zero and is one of the following:
        '  x (x is a positive number), or

        '  return -1  for invalid inputs (ie., returning -1 should handle error)

        Dim errMessage, strCheck As String
        Dim strArray() As String
        Dim i, returnValue

        aDecimal = Trim(aDecimal)
        If aDecimal = "" Then Return (0)

        strArray = aDecimal.Split(" ")

        ' Any space inside the trimmed text makes a second part and fails.
        If strArray.GetUpperBound(0) > 0 Then Return (-1)

        strCheck = strArray(0)

        For i = 1 To Len(strCheck)
            errMessage = Mid(strCheck, i, 1)
            returnValue = InStr("1234567890.", errMessage)
            If returnValue = 0 Then Return (-1)
        Next

        If strCheck.IndexOf(".") <> strCheck.LastIndexOf(".") Then Return (-1)

        Return (Val(strCheck))

    End Function

End Module
