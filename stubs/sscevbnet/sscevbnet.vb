' Stand-in for sscevbnet, the spell-check engine's VB wrapper around a Windows DLL: words are checked
' against the word lists the ini file names ("WordList=<file>" lines), and a small dialog lets the
' user correct the text.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions

Module sscevbnet

    ' Result bits of SSCEVB_CheckString.
    Private Const MisspelledWordResult As Integer = 1
    Private Const EndOfTextResult As Integer = 64
    Private Const CancelledResult As Integer = -17
    Private Const NoWordListResult As Integer = -1

    Private ReadOnly wordPattern As New Regex("\p{L}+(?:'\p{L}+)*")

    Private iniFile As String = "ssce.ini"

    Private licenseKey As Integer

    Private words As HashSet(Of String)

    Public Sub SSCEVB_SetIniFile(ByVal fileName As String)
        iniFile = fileName
        words = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the key for the session; this engine has no licensed features to unlock with it.
    ''' </summary>
    Public Sub SSCEVB_SetKey(ByVal key As Integer)
        licenseKey = key
    End Sub

    ''' <summary>
    ''' Opens the session on first use, loading the word lists; negative when there are none.
    ''' </summary>
    Public Function SSCEVB_GetSid() As Integer
        If words Is Nothing Then words = LoadWordLists()
        If words Is Nothing Then Return NoWordListResult
        Return 0
    End Function

    ''' <summary>
    ''' Looks for the first word from startPos on that no word list holds: returns 1 with the word
    ''' and its position, or 64 when the text holds none.
    ''' </summary>
    Public Function SSCEVB_CheckString(ByVal sid As Integer, ByVal text As String, ByRef startPos As Integer, ByRef problemWord As String, ByRef otherWord As String) As Integer
        If sid < 0 Then Return sid
        otherWord = ""
        Dim word As Match = FirstUnknownWord(text, startPos)
        If word Is Nothing Then
            problemWord = ""
            Return EndOfTextResult
        End If
        startPos = word.Index
        problemWord = word.Value
        Return MisspelledWordResult
    End Function

    ''' <summary>
    ''' Shows the first textLength characters of the buffer in a dialog naming the unknown words.
    ''' OK puts the corrected text in the buffer and returns its length; Cancel returns -17.
    ''' </summary>
    Public Function SSCEVB_CheckBlockDlg(ByVal hwnd As IntPtr, ByRef text As String, ByVal textLength As Integer, ByVal bufferLength As Integer, ByVal options As Integer) As Integer
        If SSCEVB_GetSid() < 0 Then Return NoWordListResult
        Dim block As String = text.Substring(0, textLength)
        Dim unknown As New List(Of String)
        Dim word As Match = FirstUnknownWord(block, 0)
        Dim first As Match = word
        While word IsNot Nothing
            If Not unknown.Contains(word.Value) Then unknown.Add(word.Value)
            word = FirstUnknownWord(block, word.Index + word.Length)
        End While

        Using dialog As New Form(), note As New Label(), box As New TextBox(), ok As New Button(), cancel As New Button()
            dialog.Text = "Spelling"
            dialog.FormBorderStyle = FormBorderStyle.FixedDialog
            dialog.MinimizeBox = False
            dialog.MaximizeBox = False
            dialog.ShowInTaskbar = False
            dialog.StartPosition = FormStartPosition.CenterParent
            dialog.ClientSize = New Size(440, 250)
            note.SetBounds(10, 10, 420, 40)
            note.Text = "Not in the word list: " & String.Join(", ", unknown.ToArray())
            box.SetBounds(10, 55, 420, 150)
            box.Multiline = True
            box.AcceptsReturn = True
            box.ScrollBars = ScrollBars.Vertical
            box.MaxLength = bufferLength
            box.Text = block
            ok.SetBounds(274, 215, 75, 25)
            ok.Text = "OK"
            ok.DialogResult = DialogResult.OK
            cancel.SetBounds(355, 215, 75, 25)
            cancel.Text = "Cancel"
            cancel.DialogResult = DialogResult.Cancel
            dialog.CancelButton = cancel
            dialog.Controls.AddRange(New Control() {note, box, ok, cancel})
            If first IsNot Nothing Then box.Select(first.Index, first.Length)
            If dialog.ShowDialog(Control.FromHandle(hwnd)) <> DialogResult.OK Then Return CancelledResult
            text = box.Text
            Return box.TextLength
        End Using
    End Function

    Private Function FirstUnknownWord(ByVal text As String, ByVal startPos As Integer) As Match
        Dim word As Match = wordPattern.Match(text, startPos)
        While word.Success
            If Not words.Contains(word.Value) Then Return word
            word = word.NextMatch()
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' The words of every list the ini file names, one word a line; a relative name is taken from
    ''' the ini file's folder. Nothing when the ini file or all its lists are missing.
    ''' </summary>
    Private Function LoadWordLists() As HashSet(Of String)
        If Not File.Exists(iniFile) Then Return Nothing
        Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(iniFile))
        Dim found As HashSet(Of String) = Nothing
        For Each line As String In File.ReadAllLines(iniFile)
            Dim setting() As String = line.Split(New Char() {"="c}, 2)
            If setting.Length = 2 AndAlso String.Equals(setting(0).Trim(), "WordList", StringComparison.OrdinalIgnoreCase) Then
                Dim list As String = Path.Combine(folder, setting(1).Trim())
                If File.Exists(list) Then
                    If found Is Nothing Then found = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                    For Each entry As String In File.ReadAllLines(list)
                        If entry.Trim() <> "" Then found.Add(entry.Trim())
                    Next
                End If
            End If
        Next
        Return found
    End Function

End Module
