Option Strict On
Option Explicit On

Module CyveBex_Function_Library
    ''' <summary>
    ''' Results come back through the four ByRef arguments rather than through the return value.
    ''' </summary>
    Public Function UserCheck(ByRef version As String, ByRef userName As String, ByRef licenseKey As String, ByRef usesLeft As String) As Object
        Dim majorVersion As String
        Dim minorVersion As String
        Dim buildVersion As String
        majorVersion = CStr(Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major)
        minorVersion = CStr(Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor)
        buildVersion = CStr(Reflection.Assembly.GetExecutingAssembly.GetName.Version.Build)
        version = majorVersion & "." & minorVersion & "." & buildVersion

        Dim subKey As String
        Dim usesLeftString As String
        subKey = "Software\Melnenix Software\Recipe CyveBex"

        userName = General_Function_Library.RegValueRead(Microsoft.Win32.RegistryHive.LocalMachine, subKey, "User Name", "")
        licenseKey = General_Function_Library.RegValueRead(Microsoft.Win32.RegistryHive.LocalMachine, subKey, "License Key", "")


        ' The remaining uses are read from the Revision value of the Version subkey beneath the
        ' product key.
        subKey = subKey & "\Version"
        usesLeftString = General_Function_Library.RegValueRead(Microsoft.Win32.RegistryHive.LocalMachine, subKey, "Revision", "")

        ' Keeps at most the first two characters, and Val reads their leading number before
        ' padding to two digits, so "7x" gives "07", "123" gives "12", and an empty string gives
        ' "00".
        usesLeft = CStr(Val(Mid(usesLeftString, 1, 2))).PadLeft(2, "0"c)

    End Function

End Module
