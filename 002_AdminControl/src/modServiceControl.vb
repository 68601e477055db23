Module modServiceControl
    Private msModuleName As String = "modServiceControl"

    Public Enum ServiceFunction_enum
        Install_e
        UnInstall_e
        Start_e
        Stop_e
    End Enum

    ''' <summary>
    ''' Installs, uninstalls, starts or stops a Windows service through Windows' sc, telling each
    ''' step and any failure through the form's SetStatus. Install registers sServicePath, or when
    ''' that is "" the service's exe beside this program (&lt;name&gt;.exe), with the display name and
    ''' description, and runs it under sUserName when one is given, after granting that account
    ''' "Log on as a service". Returns True when sc succeeded.
    ''' </summary>
    Public Function ServiceControl(ByVal sServiceName As String, ByVal eFunction As ServiceFunction_enum, ByVal oForm As Form,
                                   ByVal sServicePath As String, ByVal sUserName As String, ByVal sPassword As String,
                                   ByVal sDisplayName As String, ByVal sDescription As String) As Boolean
        Dim bResult As Boolean = False
        Dim oStatusForm As Object = oForm    ' both programs' main forms have SetStatus
        Try
            Dim sName As String = QuoteArgument(sServiceName)
            Dim sArgs As String = ""
            Select Case eFunction
                Case ServiceFunction_enum.Install_e
                    If sServicePath = "" Then sServicePath = My.Application.Info.DirectoryPath & "\" & sServiceName & ".exe"
                    sArgs = "create " & sName & " binPath= " & QuoteArgument(sServicePath)
                    If sDisplayName <> "" Then sArgs &= " DisplayName= " & QuoteArgument(sDisplayName)
                    If sUserName <> "" Then
                        oStatusForm.SetStatus("Granting " & sUserName & " the right to log on as a service")
                        PowerShellSetExecutionPolicy()
                        AllowLogOnAsServiceText(sUserName)
                        sArgs &= " obj= " & QuoteArgument(sUserName) & " password= " & QuoteArgument(sPassword)
                    End If
                Case ServiceFunction_enum.UnInstall_e
                    sArgs = "delete " & sName
                Case ServiceFunction_enum.Start_e
                    sArgs = "start " & sName
                Case ServiceFunction_enum.Stop_e
                    sArgs = "stop " & sName
            End Select

            oStatusForm.SetStatus("sc " & sArgs.Split(" "c)(0) & " " & sServiceName)
            bResult = RunSc(sArgs, oStatusForm)
            If bResult And eFunction = ServiceFunction_enum.Install_e And sDescription <> "" Then
                bResult = RunSc("description " & sName & " " & QuoteArgument(sDescription), oStatusForm)
            End If
            If bResult Then oStatusForm.SetStatus("sc " & sArgs.Split(" "c)(0) & " " & sServiceName & ": done")
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ServiceControl", ex.Message, Erl)
            oStatusForm.SetStatus(ex.Message, System.Drawing.Color.LightPink)
        End Try
        Return bResult
    End Function

    ' Runs sc with the arguments; on failure shows what sc said. True when sc succeeded.
    Private Function RunSc(ByVal sArgs As String, ByVal oStatusForm As Object) As Boolean
        Dim oInfo As New ProcessStartInfo("sc", sArgs)
        oInfo.UseShellExecute = False
        oInfo.RedirectStandardOutput = True
        oInfo.CreateNoWindow = True
        Using p As Process = Process.Start(oInfo)
            Dim sOutput As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode = 0 Then Return True
            oStatusForm.SetStatus(Replace(Replace(sOutput.Trim, vbCr, ""), vbLf, " "), System.Drawing.Color.LightPink)
        End Using
        Return False
    End Function
End Module
