''' <summary>
''' Reads and writes named values in sections of an INI file through the Windows Unicode
''' profile-string calls. Settings.ini in the application folder is used when no file is given.
''' </summary>
Module modINI
    Public msIniFileName As String = My.Application.Info.DirectoryPath & "\Settings.ini"

    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ' The file is msIniFileName unless one is given.
    Public Sub WriteIni(ByVal Section As String, ByVal ParamName As String, ByVal ParamVal As String, Optional ByVal iniFileName As String = "")
        If iniFileName = "" Then iniFileName = msIniFileName
        WritePrivateProfileString(Section, ParamName, ParamVal, iniFileName)

    End Sub

    Public Function ReadIni(ByVal Section As String, ByVal ParamName As String, ByVal ParamDefault As String, Optional ByVal IniFileName As String = "") As String
        Dim sParam As String
        Dim ret As Long
        If IniFileName = "" Then IniFileName = msIniFileName

        ' The call fills a 1024-space buffer and returns how many characters it copied. Longer
        ' values come back cut short.
        sParam = Space$(1024)
        ret = GetPrivateProfileString(Section, ParamName, ParamDefault, sParam, Len(sParam), IniFileName)
        ' Only the copied characters are kept, so a stored "abc" returns 3 and gives "abc". A
        ' missing key returns ParamDefault in the same way.
        ReadIni = Left$(sParam, ret)
    End Function
End Module
