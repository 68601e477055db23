Module moProgram
    Private msModuleName As String = "moProgram"
    Private moRandom As New Random

    ' Seconds between the service's ticks; Service1 sets Timer1 from it.
    Public iTimerinterval As Integer = 10

    ' The service reads and writes MyService.ini beside its exe, the file that InstallService writes.
    Sub New()
        msIniFileName = My.Application.Info.DirectoryPath & "\MyService.ini"
    End Sub

    ' "Yes" restarts the program when it has exited; reread from the INI on every use.
    Public ReadOnly Property sAutoRestartService As String
        Get
            Return ReadIni("Settings", "AutoRestartService", "Yes")
        End Get
    End Property

    ' A whole number from iMin up to iMax, iMax left out.
    Public Function GetRandomNumber(ByVal iMin As Integer, ByVal iMax As Integer) As Integer
        Return moRandom.Next(iMin, iMax)
    End Function

    Public Sub Wait(ByVal iSeconds As Integer)
        Threading.Thread.Sleep(iSeconds * 1000)
    End Sub

    Function MakeZeroIfNull(ByVal oValue As Object, Optional ByVal ValueIfNull As Object = "") As Double
        MakeZeroIfNull = 0

        Try
            If oValue Is Nothing Then Exit Function
            oValue = oValue.ToString.Replace(",", "").Replace(" ", "")

            If IsNumeric(oValue) Then
                MakeZeroIfNull = oValue
            Else
                If ValueIfNull <> "" Then
                    MakeZeroIfNull = ValueIfNull
                End If
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "MakeZeroIfNull", ex.Message, Erl())
        End Try
    End Function
End Module
