''' <summary>
''' Reads and writes string values in Windows INI files through the ANSI kernel32 profile-string
''' functions.
''' </summary>
Module Module_ini


    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer


    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer


    Public Function GetINI(ByVal Section As String, ByVal KeyName As String, ByVal lpDefault As String, ByVal FileName As String) As String


        Dim TemStr As String = ""


        ' The API fills this buffer, so it is padded to 256 characters and that length is passed
        ' as nSize, which caps how much is read.
        TemStr = LSet(TemStr, 256)


        GetPrivateProfileString(Section, KeyName, lpDefault, TemStr, Len(TemStr), FileName)


        ' Keeps only the text before the first null character, which the API writes after the
        ' value or the default.
        Return Left(TemStr, InStr(TemStr, Chr(0)) - 1)


    End Function


    Public Function WriteINI(ByVal Section As String, ByVal KeyName As String, ByVal Value As String, ByVal FileName As String) As Long


        ' Passes the API's result through: nonzero on success, zero on failure.
        Return WritePrivateProfileString(Section, KeyName, Value, FileName)


    End Function


End Module
