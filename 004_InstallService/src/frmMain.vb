''' <summary>
''' Lets a user or a command line install, uninstall, start and stop a Windows service whose
''' settings come from MyService.ini, with Settings.ini filling any fields left empty. On load the
''' form reads the settings into its text boxes. It checks that the template file exists, starts a
''' timer that polls the service's state, and then runs any command-line verbs in order. The install
''' handler copies the template to "&lt;service name&gt;.exe" beside the application before
''' registering it. Every action reads the current text box values, so the Load, Save and button
''' handlers share the form's fields as their only state.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' Returns True only when the label was updated and the form repainted; any failure is logged
    ''' and False is returned.
    ''' </summary>
    Public Function SetStatus(ByVal sText As String, Optional ByVal cBackColor As System.Drawing.Color = Nothing) As Boolean
        Dim bResult As Boolean = False
        Dim sModuleName As String = "SetStatus"
        Try
            lblStatus.Text = sText
            ' An omitted color arrives as Color's default value, so callers that pass only text
            ' reset the label to the normal button face color.
            If cBackColor = Nothing Then
                lblStatus.BackColor = System.Drawing.SystemColors.ButtonFace
            Else
                lblStatus.BackColor = cBackColor
            End If
            ' Invalidate followed by Refresh repaints at once, so status text is visible even
            ' while a long synchronous action runs, as in the command-line loop in Load.
            lblStatus.Invalidate()
            Me.Refresh()
            bResult = True

        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        End Try
        Return bResult
    End Function
    Dim msModuleName As String = "frmMain"
    ''' <summary>
    ''' Holds the settings read by cmdLoad_Click and written by cmdSave_Click, in the application
    ''' folder.
    ''' </summary>
    Dim sPathOfMyServiceINI As String = My.Application.Info.DirectoryPath & "\MyService.ini"
    ''' <summary>
    ''' Template copied by cmdInstall_Click to become the service executable; Load warns if it is
    ''' absent.
    ''' </summary>
    Dim msSourceFile As String = My.Application.Info.DirectoryPath & "\InstallUtil.blank"

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sModuleName As String = "frmMain_Load"
        Try
            ' Settings are loaded before the form shows so the fields are filled when the user
            ' first sees them and before any command-line verb uses txtName.
            cmdLoad_Click(Nothing, Nothing)
            Me.Show()
            Me.Text = My.Application.Info.AssemblyName & ", v." & My.Application.Info.Version.ToString
            If IO.File.Exists(msSourceFile) Then
                SetStatus("All good")
            Else
                lblWarning.Visible = True
                SetStatus("Missing source File.", Color.LightPink)
            End If
            ' Polling starts only after the fields are loaded, so the first tick already queries
            ' the configured service name.
            TimerForServices.Enabled = True
            Me.Refresh()
            ' Each argument is matched without regard to case and handled in the order given;
            ' unknown words are ignored. For example "install start" installs and then starts, the
            ' same as "installandstart".
            If My.Application.CommandLineArgs.Count > 0 Then
                Me.Refresh()
                For Each cmdArg In My.Application.CommandLineArgs
                    Select Case cmdArg.ToUpper
                        Case "INSTALL"
                            cmdInstall_Click(Nothing, Nothing)
                        Case "UNINSTALL"
                            cmdUnInstall_Click(Nothing, Nothing)
                        Case "START"
                            cmdStart_Click(Nothing, Nothing)
                        Case "STOP"
                            cmdStop_Click(Nothing, Nothing)
                        Case "INSTALLANDSTART"
                            cmdInstall_Click(Nothing, Nothing)
                            cmdStart_Click(Nothing, Nothing)
                    End Select
                    Me.Refresh()
                Next
                ' With any arguments the form closes after the last one, so command-line use runs
                ' unattended and never waits for user input.
                Me.Close()
            End If
        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        End Try
    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        Dim sModuleName As String = "cmdLoad_Click"
        Try
            If sPathOfMyServiceINI.Trim = "" Then
                sPathOfMyServiceINI = My.Application.Info.DirectoryPath & "MyService.ini"
            End If
            ' Empty defaults here let FillEmptyFieldsFromSettingsIni detect which fields
            ' MyService.ini did not supply.
            txtName.Text = ReadIni("Settings", "sServiceName", "", sPathOfMyServiceINI)
            txtTitle.Text = ReadIni("Settings", "sDisplayName", "", sPathOfMyServiceINI)
            txtDescription.Text = ReadIni("Settings", "sDescription", "", sPathOfMyServiceINI)
            txtEXEToLoad.Text = ReadIni("Settings", "ExeToLoad", "", sPathOfMyServiceINI)
            Dim sYesOrNoLogUser As String = ReadIni("Settings", "LogOnAsUser", "No", sPathOfMyServiceINI)
            ' Only the exact stored text "Yes", as written by cmdSave_Click, ticks the box; a
            ' missing key falls back to "No".
            chkLogOnAsUser.Checked = (sYesOrNoLogUser = "Yes")
            txtUserName.Text = ReadIni("Settings", "User", "", sPathOfMyServiceINI)
            ' The password is stored encrypted by cmdSave_Click and decrypted here for display.
            txtPassword.Text = DecryptString(ReadIni("Settings", "Password", "", sPathOfMyServiceINI))

            ' Values from MyService.ini take priority; Settings.ini fills name, title,
            ' description, user and password only where they are still empty. The checkbox and
            ' executable path have no fallback.
            FillEmptyFieldsFromSettingsIni()
        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        End Try

    End Sub
    Private Sub FillEmptyFieldsFromSettingsIni()
        Dim sModuleName As String = "cmdLoad_Click"
        Try
            Dim sSettingsIni As String = My.Application.Info.DirectoryPath & "\Settings.ini"
            If txtName.Text = "" Then
                txtName.Text = ReadIni("Settings", "gsServiceControlServiceName", "", sSettingsIni)
            End If
            If txtTitle.Text = "" Then
                txtTitle.Text = ReadIni("Settings", "gsServiceControlDisplayName", "", sSettingsIni)
            End If
            If txtDescription.Text = "" Then
                txtDescription.Text = ReadIni("Settings", "gsServiceControlDescription", "", sSettingsIni)
            End If
            If txtUserName.Text = "" Then
                txtUserName.Text = ReadIni("Settings", "gsServiceControlUsername", "", sSettingsIni)
            End If
            If txtPassword.Text = "" Then
                txtPassword.Text = DecryptString(ReadIni("Settings", "gsServiceControlUserPassword", "", sSettingsIni))
            End If
        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        End Try

    End Sub
    Private Sub CheckStatusOfEvbeVioServices()
        Try
            ' A fresh controller for the local machine is opened and disposed on each tick, so a
            ' renamed txtName is picked up on the next poll. A name with no installed service
            ' throws here, and the catch shows "Error".
            Using sc As New ServiceProcess.ServiceController(txtName.Text, My.Computer.Name)
            lblServiceStatus.Text = ReturnServiceStatusText(sc.Status)
            Select Case sc.Status
                Case ServiceProcess.ServiceControllerStatus.Stopped
                    lblServiceStatus.Text = "Stopped"
                    lblServiceStatus.BackColor = Color.LightPink
                Case ServiceProcess.ServiceControllerStatus.Running
                    lblServiceStatus.Text = "Running"
                    lblServiceStatus.BackColor = lblService.BackColor
                ' Keeps the text from ReturnServiceStatusText for pending or paused states.
                Case Else
                    lblServiceStatus.BackColor = Color.LightPink

            End Select
            End Using
        Catch ex As Exception
            lblServiceStatus.Text = "Error"
            lblServiceStatus.BackColor = Color.LightPink
        End Try
    End Sub

    Private Sub TimerForServices_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerForServices.Tick
        ' Each timer tick refreshes the status label from the live service state.
        CheckStatusOfEvbeVioServices()
    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        Dim sModuleName As String = "cmdStop_Click"
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The result is not used; the wait cursor covers the call and Finally restores it even
            ' if the call throws.
            If ServiceControl(txtName.Text, ServiceFunction_enum.Stop_e, Me, "", "", "", "", "") Then
            End If

        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Dim sModuleName As String = "cmdStart_Click"
        Try
            Me.Cursor = Cursors.WaitCursor
            If ServiceControl(txtName.Text, ServiceFunction_enum.Start_e, Me, "", "", "", "", "") Then
            End If

        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        Finally
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    Private Sub cmdInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstall.Click
        Dim sModuleName As String = "cmdInstall_Click"
        Try
            Dim sUserName As String = ""
            Dim sPassword As String = ""
            ' Credentials are passed only when the checkbox is ticked; otherwise empty strings go
            ' to ServiceControl.
            If chkLogOnAsUser.Checked = True Then
                sUserName = txtUserName.Text.Trim
                sPassword = txtPassword.Text.Trim
            End If
            ' The service executable takes the service name, e.g. "Report_Service" becomes
            ' "Report_Service.exe" in the application folder.
            Dim sNewService As String = My.Application.Info.DirectoryPath & "\" & txtName.Text & ".exe"
            ' An existing executable is kept rather than overwritten. If the template is missing,
            ' Copy throws and the catch logs it before ServiceControl is reached.
            If IO.File.Exists(sNewService) Then
            Else
                IO.File.Copy(msSourceFile, sNewService)
            End If
            ' The display name and description come from the text boxes at the moment of install,
            ' not from the saved ini.
            ServiceControl(txtName.Text, ServiceFunction_enum.Install_e, Me, "", sUserName, sPassword, txtTitle.Text, txtDescription.Text)
        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        End Try
    End Sub

    Private Sub cmdUnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnInstall.Click
        Dim sModuleName As String = "cmdUnInstall_Click"
        Try
            ServiceControl(txtName.Text, ServiceFunction_enum.UnInstall_e, Me, "", "", "", "", "")
        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        End Try
    End Sub
    ''' <summary>
    ''' Double-clicking the password label hands the password box to ShowHidePassword.
    ''' </summary>
    Private Sub lblPasswordLabel_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPasswordLabel.DoubleClick
        ShowHidePassword(txtPassword)
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim sModuleName As String = "cmdLoad_Click"
        Try
            'Save data in MyService.iNI file
            WriteIni("Settings", "sServiceName", txtName.Text, sPathOfMyServiceINI)
            WriteIni("Settings", "sDisplayName", txtTitle.Text, sPathOfMyServiceINI)
            WriteIni("Settings", "sDescription", txtDescription.Text, sPathOfMyServiceINI)
            WriteIni("Settings", "ExeToLoad", txtEXEToLoad.Text, sPathOfMyServiceINI)
            ' Writes "Yes" or "No" so that cmdLoad_Click can read the checkbox state back.
            WriteIni("Settings", "LogOnAsUser", If(chkLogOnAsUser.Checked, "Yes", "No"), sPathOfMyServiceINI)
            WriteIni("Settings", "User", txtUserName.Text, sPathOfMyServiceINI)
            ' Encrypted before writing so the ini never holds the typed password as entered.
            WriteIni("Settings", "Password", EncryptString(txtPassword.Text), sPathOfMyServiceINI)

        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        End Try
    End Sub

    Private Sub cmdExeToLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExeToLoad.Click
        Dim sModuleName As String = "cmdExeToLoad_Click"
        Try
            OpenFileDialog1.InitialDirectory = My.Application.Info.DirectoryPath
            If BrowseMeAFile(OpenFileDialog1, txtEXEToLoad, "*.exe", "") Then
                'Now create the service name
                Dim sProgramName As String = OpenFileDialog1.SafeFileName.Substring(0, InStrRev(OpenFileDialog1.SafeFileName, ".") - 1)
                txtName.Text = sProgramName & "_Service"
                txtTitle.Text = sProgramName
            End If
        Catch exReturn As Exception
            WriteToErrorLog(msModuleName, sModuleName, exReturn.Message, Erl)
        End Try

    End Sub

    Private Sub cmdServices_Click(sender As System.Object, e As System.EventArgs) Handles cmdServices.Click
        ' Opens the Windows Services console through mmc.exe in the system folder.
        RunMyProcess(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\mmc.exe", "services.msc", False, False, "", 0)
    End Sub

    Private Sub cmdUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUser.Click
        ' Fills in the account running this program as the logon user.
        txtUserName.Text = My.User.Name
    End Sub

End Class
