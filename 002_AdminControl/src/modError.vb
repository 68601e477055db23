''' <summary>
''' Both functions build a timestamped entry, print it to the debug output and add it to a text file
''' in the common application data folder under the assembly's name. WriteToErrorLog writes a
''' labelled block with a separator for a failure; WriteToProgramLog writes one tab-separated line.
''' Neither creates that folder or raises errors: any exception, such as a missing folder or a
''' locked file, makes the function return False.
''' </summary>
Module modError
    Private msModuleName As String = "modError"

    ''' <summary>
    ''' Both paths are fixed when the module first loads, so changing the assembly name moves both
    ''' logs.
    ''' </summary>
    Public gsProgramLogFile As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName & "\ProgramLog.txt"
    Public gsErrorLogFile As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName & "\ErrorLog.txt"

    ' Put error information in Debug window and in ErrorLog.txt file
    Public Function WriteToErrorLog(ByVal sModulemName As String, ByVal sRoutine As String, ByVal sText As String, Optional ByVal ERL As Long = 0) As Boolean
        Dim bRet     As Boolean = False

        Try
            Dim sfinfo   As IO.StreamWriter
            Dim ss       As String = ""

            ' ERL is 0 when the caller passes no line number, so the entry shows "Line Number: 0".
            ss += "Date/Time: " & Format(Now, "yyyy-MM-dd HH:mm:ss") & vbCrLf
            ss += "Module Name: " & sModulemName & vbCrLf
            ss += "Routine: " & sRoutine & vbCrLf
            ss += "Line Number: " & ERL & vbCrLf
            ss += "Message: " & sText & vbCrLf
            ss += "----------------------------------------------" & vbCrLf & vbCrLf
            Debug.Print(ss)

            ' An existing log gets the new entry appended; otherwise a new file is started.
            Dim f As New IO.FileInfo(gsErrorLogFile)
            If f.Exists = True Then
                sfinfo = IO.File.AppendText(gsErrorLogFile)
            Else
                sfinfo = IO.File.CreateText(gsErrorLogFile)
            End If
            ' The extra vbCrLf, after the separator's own two, leaves blank lines between entries.
            sfinfo.Write(ss & vbCrLf)
            sfinfo.Flush()
            sfinfo.Close()
            sfinfo = Nothing

            bRet = True
        Catch ex As Exception
            ' The exception is dropped so that a logging failure never reaches the code that was
            ' reporting an error.
            bRet = False
        End Try

        WriteToErrorLog = bRet
    End Function

    ' Put additional error information in our program log
    Public Function WriteToProgramLog(ByVal sText As String) As Boolean
        Dim bRet As Boolean = False

        Try
            Dim sfinfo As IO.StreamWriter
            Dim ss As String = ""

            ' Each entry is the timestamp, a tab and then the text, followed by a blank line once
            ' it is written.
            ss += Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab
            ss += sText & vbCrLf
            Debug.Print(ss)

            Dim f As New IO.FileInfo(gsProgramLogFile)
            If f.Exists = True Then
                sfinfo = IO.File.AppendText(gsProgramLogFile)
            Else
                sfinfo = IO.File.CreateText(gsProgramLogFile)
            End If
            sfinfo.Write(ss & vbCrLf)
            sfinfo.Flush()
            sfinfo.Close()
            sfinfo = Nothing

            bRet = True
        Catch ex As Exception
            bRet = False
        End Try

        WriteToProgramLog = bRet
    End Function

End Module
