' Stand-in for the Cassia library (Windows' terminal services sessions), with only the members that
' AdminControl calls. The sessions are this machine's login records as `who -u` shows them, from
' the file that $CASSIA_UTMP names or else the system's. A session's id is its login process id.

Public Class TerminalServicesManager
    ' This machine's sessions, whatever server is named
    Public Function GetRemoteServer(ByVal serverName As String) As ITerminalServer
        Return New LoginRecords()
    End Function
End Class

Public Interface ITerminalServer
    Inherits IDisposable
    Sub Open()
    Function GetSessions() As IList(Of ITerminalServicesSession)
End Interface

Public Interface ITerminalServicesSession
    ReadOnly Property UserName As String
    ReadOnly Property ClientName As String
    ReadOnly Property SessionId As Integer
    ReadOnly Property WindowStationName As String
End Interface

Friend Class LoginRecords
    Implements ITerminalServer

    Public Sub Open() Implements ITerminalServer.Open
    End Sub

    ' One session for each line of `who -u`: NAME LINE TIME IDLE PID [(HOST)]
    Public Function GetSessions() As IList(Of ITerminalServicesSession) Implements ITerminalServer.GetSessions
        Dim oInfo As New ProcessStartInfo("who", "-u " & Environment.GetEnvironmentVariable("CASSIA_UTMP"))
        oInfo.UseShellExecute = False
        oInfo.RedirectStandardOutput = True
        Dim sLines() As String
        Using p As Process = Process.Start(oInfo)
            sLines = p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            p.WaitForExit()
        End Using

        Dim oSessions As New List(Of ITerminalServicesSession)
        For Each sLine As String In sLines
            Dim sWords As New List(Of String)(sLine.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
            Dim sClient As String = ""
            If sWords.Last.StartsWith("(") Then
                sClient = sWords.Last.Trim("("c, ")"c)
                sWords.RemoveAt(sWords.Count - 1)
            End If
            oSessions.Add(New LoginSession(sWords(0), sClient, CInt(sWords.Last), sWords(1)))
        Next
        Return oSessions
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Friend Class LoginSession
    Implements ITerminalServicesSession

    Public ReadOnly Property UserName As String Implements ITerminalServicesSession.UserName
    Public ReadOnly Property ClientName As String Implements ITerminalServicesSession.ClientName
    Public ReadOnly Property SessionId As Integer Implements ITerminalServicesSession.SessionId
    Public ReadOnly Property WindowStationName As String Implements ITerminalServicesSession.WindowStationName

    Sub New(sUserName As String, sClientName As String, iSessionId As Integer, sWindowStationName As String)
        UserName = sUserName
        ClientName = sClientName
        SessionId = iSessionId
        WindowStationName = sWindowStationName
    End Sub
End Class
