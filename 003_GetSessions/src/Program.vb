' Runs the system query tool with the "session" argument and, if the helper reports success,
' prints what the tool wrote to standard output; any exception is swallowed so nothing is printed.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.AccessControl
Imports System.Security.Permissions
Imports System.Security.Principal

Module Program

    <STAThread>
    Sub Main(args As String())
        Try

            Dim QueryPath As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\query.exe"

            Dim QueryOutput As String = ""

            If RunMyProcessAndReturnText(QueryPath, "session", QueryOutput) Then

                Console.Write(QueryOutput)

            End If

        Catch ex As Exception

        End Try

        Return

    End Sub

    Public Function RunMyProcessAndReturnText(ByVal sProcToRun As String, ByVal sArgument As String, ByRef sTextReturned As String, Optional ByVal TimeOutInSeconds As Long = 216000) As Boolean
        Dim bResult As Boolean = False

        Try
            ' Converts seconds to milliseconds; the default 216000 becomes 216,000,000, which fits
            ' CInt, but anything above about 2,147,483 seconds overflows and returns False.
            TimeOutInSeconds = TimeOutInSeconds * 1000
            Using p As Process = Process.Start(New ProcessStartInfo() With {
                .FileName = sProcToRun,
                .UseShellExecute = False,
                    .Arguments = sArgument,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = False,
                    .WindowStyle = ProcessWindowStyle.Normal,
                    .CreateNoWindow = False})
            ' ReadToEnd blocks until the tool closes its output, so the timeout below does not
            ' limit this read.
            sTextReturned = p.StandardOutput.ReadToEnd
            p.WaitForExit(CInt(TimeOutInSeconds))

            End Using

            ' True means only that the tool started and its output was read; the exit code is
            ' never checked.
            bResult = True
        Catch ex As Exception
            bResult = False
        End Try

        Return bResult
    End Function

End Module
