Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports InstallService
Imports Xunit

' InstallService's frmMain as a user works it, with the sc stand-in on PATH. Its files
' (MyService.ini, Settings.ini, InstallUtil.blank) lie beside InstallService.exe, here the tests' folder.
<Collection("Program folder")>
Public Class InstallServiceTests
    Implements IDisposable

    ''' <summary>
    ''' msFolder is the folder of the assembly that holds frmMain, which is where the form looks for
    ''' its ini files. It is shared by every test in the collection, so New clears what earlier
    ''' tests left there.
    ''' </summary>
    Private ReadOnly msFolder As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    Private ReadOnly msIni As String = Path.Combine(msFolder, "MyService.ini")
    Private ReadOnly msBlank As String = Path.Combine(msFolder, "InstallUtil.blank")
    ''' <summary>
    ''' msServices is handed to sc through SC_SERVICES_DIR. Each installed service appears there as
    ''' a lower-case folder with one file per setting, which Record reads and Dispose walks.
    ''' </summary>
    Private ReadOnly msServices As String = NewFolder()
    Private ReadOnly msLog As String
    Private ReadOnly msScript As String
    Private mForm As frmMain

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test and resets the
    ''' program folder to a known state.
    ''' </summary>
    Sub New()
        ' frmMain runs the command line's words as commands: start it without the test host's.
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).
            SetValue(InstallService.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)({}))
        Environment.SetEnvironmentVariable("SC_SERVICES_DIR", msServices)
        Dim sFolder As String = NewFolder()
        msLog = Path.Combine(sFolder, "started.log")
        ' The script logs its own process id and then uses exec to replace the shell with sleep.
        ' The logged id therefore stays the running program's id until something ends it.
        msScript = NewScript(sFolder, "prog.sh", "echo $$ >> " & msLog & vbLf & "exec sleep 600")
        ' InstallUtil.blank is restored from MyService.exe for each test, because Open shows a
        ' warning when it is absent.
        File.Copy(Path.Combine(msFolder, "MyService.exe"), msBlank, True)
        ' With both ini files gone, the form starts from its defaults; File.Delete does nothing
        ' for a missing file.
        File.Delete(msIni)
        File.Delete(Path.Combine(msFolder, "Settings.ini"))
    End Sub

    ''' <summary>
    ''' Stops every service a test left registered, so that no sleep process outlives the test. The
    ''' service records themselves are not deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If mForm IsNot Nothing Then mForm.Dispose()
        For Each sRecord As String In Directory.GetDirectories(msServices)
            Process.Start("sc", "stop " & Path.GetFileName(sRecord)).WaitForExit()
        Next
    End Sub

    ''' <summary>
    ''' Show followed by DoEvents lets the Load handler finish before the test reads controls.
    ''' Keeping the form in mForm lets Dispose close it.
    ''' </summary>
    Private Function OpenForm() As frmMain
        mForm = New frmMain
        mForm.Show()
        Application.DoEvents()
        Return mForm
    End Function

    ''' <summary>
    ''' Counts program starts as lines in the log, zero before the first start.
    ''' </summary>
    Private Function Starts() As Integer
        Return If(File.Exists(msLog), File.ReadAllLines(msLog).Length, 0)
    End Function

    ''' <summary>
    ''' Nothing means sc keeps no such item, which is how an uninstalled service reads.
    ''' </summary>
    Private Function Record(sService As String, sItem As String) As String
        Dim sFile As String = Path.Combine(msServices, sService.ToLower, sItem)
        Return If(File.Exists(sFile), File.ReadAllText(sFile), Nothing)
    End Function

    <Fact>
    Sub Open_LoadsMyServiceIni_FillsEmptyFieldsFromSettingsIni_AndWarnsWithoutInstallUtilBlank()
        ' Settings.ini only fills fields that MyService.ini leaves empty. Description comes from
        ' it, but its service name "Other" loses to Demo_Service.
        File.WriteAllText(msIni, "[Settings]" & vbCrLf & "sServiceName=Demo_Service" & vbCrLf & "ExeToLoad=" & msScript & vbCrLf & "LogOnAsUser=Yes" & vbCrLf)
        File.WriteAllText(Path.Combine(msFolder, "Settings.ini"), "[Settings]" & vbCrLf & "gsServiceControlServiceName=Other" & vbCrLf & "gsServiceControlDescription=From settings" & vbCrLf)
        File.Delete(msBlank)
        Dim frm As frmMain = OpenForm()
        Assert.Equal("Demo_Service", frm.txtName.Text)
        Assert.Equal(msScript, frm.txtEXEToLoad.Text)
        Assert.True(frm.chkLogOnAsUser.Checked)
        Assert.Equal("From settings", frm.txtDescription.Text)
        Assert.StartsWith("InstallService, v.", frm.Text)
        Assert.True(frm.lblWarning.Visible)
        Assert.Equal("Missing source File.", frm.lblStatus.Text)

        ' The status bar reads ServiceController on each tick, which Mono leaves unimplemented.
        Assert.True(frm.TimerForServices.Enabled)
        ' Raises one tick directly instead of waiting out the timer's interval.
        GetType(Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.TimerForServices, {EventArgs.Empty})
        ' "Error" is what the status label shows when reading the service state fails.
        Assert.Equal("Error", frm.lblServiceStatus.Text)
    End Sub

    <Fact>
    Sub Save_WritesTheFieldsWithThePasswordEncrypted_AndLoadReadsThemBack()
        Dim frm As frmMain = OpenForm()
        ' With no ini files and the blank file present, the status reads "All good".
        Assert.Equal("All good", frm.lblStatus.Text)
        frm.txtName.Text = "Demo_Service"
        frm.txtTitle.Text = "Demo"
        frm.txtEXEToLoad.Text = msScript
        frm.txtUserName.Text = "demo"
        frm.txtPassword.Text = "s3cret pass"
        frm.cmdSave.PerformClick()
        Dim sText As String = File.ReadAllText(msIni)
        Assert.Contains("sServiceName=Demo_Service", sText)
        ' An unchecked box is saved as "No".
        Assert.Contains("LogOnAsUser=No", sText)
        ' The password is written encrypted, so its plain text is absent from the file, yet
        ' cmdLoad gets it back below.
        Assert.DoesNotContain("s3cret", sText)

        frm.txtName.Text = ""
        frm.txtPassword.Text = ""
        frm.cmdLoad.PerformClick()
        Assert.Equal("Demo_Service", frm.txtName.Text)
        Assert.Equal("s3cret pass", frm.txtPassword.Text)

        frm.txtPassword.Text = ""
        frm.cmdSave.PerformClick()
        ' An empty password is saved as an empty value.
        Assert.Contains("Password=" & vbCrLf, File.ReadAllText(msIni))
    End Sub

    <Fact>
    Sub BrowseExe_FillsExeServiceNameAndDisplayName()
        Dim frm As frmMain = OpenForm()
        Dim sExe As String = Path.Combine(Path.GetDirectoryName(msScript), "Tool.exe")
        File.WriteAllText(sExe, "")
        ' Picks the file in the open dialog, as the user would.
        Dim oPick As New Timer With {.Interval = 500}
        AddHandler oPick.Tick, Sub()
                                   oPick.Stop()
                                   Dim oFlags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                                   Dim cboName As ComboBox = GetType(FileDialog).GetField("fileNameComboBox", oFlags).GetValue(frm.OpenFileDialog1)
                                   cboName.Text = sExe
                                   CType(GetType(FileDialog).GetField("openSaveButton", oFlags).GetValue(frm.OpenFileDialog1), Button).PerformClick()
                               End Sub
        oPick.Start()
        frm.cmdExeToLoad.PerformClick()
        Assert.Equal(sExe, frm.txtEXEToLoad.Text)
        ' The names come from the file's base name: Tool.exe gives the service name Tool_Service
        ' and the title Tool.
        Assert.Equal("Tool_Service", frm.txtName.Text)
        Assert.Equal("Tool", frm.txtTitle.Text)
    End Sub

    <Fact>
    Sub InstallStartStopUninstall_DriveSc_AndAFailureShowsInTheStatusBar()
        Dim frm As frmMain = OpenForm()
        frm.txtName.Text = "Demo_Service"
        frm.txtTitle.Text = "Demo"
        frm.txtDescription.Text = "Keeps a program running"
        frm.txtEXEToLoad.Text = msScript
        frm.chkLogOnAsUser.Checked = True
        frm.txtUserName.Text = "demo"
        frm.cmdSave.PerformClick()
        ' With log-on-as-user checked, Install writes this script to the temp folder. Deleting it
        ' first proves that this install made it.
        Dim sGrantScript As String = Path.Combine(Path.GetTempPath(), "AllowLAS.ps1")
        File.Delete(sGrantScript)

        frm.cmdInstall.PerformClick()
        Assert.True(File.Exists(sGrantScript))   ' in this user's own temp folder
        ' Install puts a service exe named after the service into msFolder and registers that path
        ' with sc. It also sets the title as the display name, the description, and the user name
        ' as the logon account.
        Assert.True(File.Exists(Path.Combine(msFolder, "Demo_Service.exe")))
        Assert.Equal(Path.Combine(msFolder, "Demo_Service.exe"), Record("Demo_Service", "binpath"))
        Assert.Equal("Demo", Record("Demo_Service", "displayname"))
        Assert.Equal("Keeps a program running", Record("Demo_Service", "description"))
        Assert.Equal("demo", Record("Demo_Service", "obj"))

        frm.cmdStart.PerformClick()
        Assert.True(WaitFor(Function() Starts() = 1))
        ' Starting the service runs msScript once; the id it logged is the sleep process.
        Dim iProgram As Integer = CInt(File.ReadAllLines(msLog)(0))
        frm.cmdStop.PerformClick()
        ' Stopping must end the program itself, not just the service.
        Assert.True(WaitFor(Function() Process.GetProcesses().All(Function(p) p.Id <> iProgram)))

        frm.cmdUnInstall.PerformClick()
        Assert.Null(Record("Demo_Service", "binpath"))
        ' The second uninstall fails because the service is already gone. sc's error text then
        ' shows in the status bar in light pink.
        frm.cmdUnInstall.PerformClick()
        Assert.StartsWith("[SC] OpenService FAILED 1060", frm.lblStatus.Text)
        Assert.Equal(Drawing.Color.LightPink, frm.lblStatus.BackColor)
        ' msFolder is shared across tests, so the made exe is removed here.
        File.Delete(Path.Combine(msFolder, "Demo_Service.exe"))
    End Sub

    <Fact>
    Sub CommandLine_InstallAndStart_RunsWithoutAClickAndCloses()
        File.WriteAllText(msIni, "[Settings]" & vbCrLf & "sServiceName=Cmd_Service" & vbCrLf & "ExeToLoad=" & msScript & vbCrLf)
        ' Runs the real program under mono with INSTALLANDSTART as its only argument. It must
        ' install, start the service and exit on its own within 60 seconds.
        Dim oInfo As New ProcessStartInfo("mono", "InstallService.exe INSTALLANDSTART") With {.UseShellExecute = False, .WorkingDirectory = msFolder}
        Using p As Process = Process.Start(oInfo)
            Assert.True(p.WaitForExit(60000))
        End Using
        Assert.NotNull(Record("Cmd_Service", "binpath"))
        Assert.True(WaitFor(Function() Starts() = 1))
        ' Deleted here, since Dispose only stops services.
        Process.Start("sc", "delete Cmd_Service").WaitForExit()
        File.Delete(Path.Combine(msFolder, "Cmd_Service.exe"))
    End Sub

    <Fact>
    Sub PasswordLabelDoubleClick_ShowsAndHidesThePassword_AndUserButtonFillsTheCurrentUser()
        Dim frm As frmMain = OpenForm()
        ' Calling OnDoubleClick raises DoubleClick without a real mouse.
        Dim oDoubleClick As MethodInfo = GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        oDoubleClick.Invoke(frm.lblPasswordLabel, {EventArgs.Empty})
        ' The first double-click clears PasswordChar so the text shows; the second sets "*" back.
        Assert.Equal(ChrW(0), frm.txtPassword.PasswordChar)
        oDoubleClick.Invoke(frm.lblPasswordLabel, {EventArgs.Empty})
        Assert.Equal("*"c, frm.txtPassword.PasswordChar)

        frm.cmdUser.PerformClick()
        ' Only the part after the backslash is checked, since the part before it depends on the
        ' machine.
        Assert.EndsWith("\" & Environment.UserName, frm.txtUserName.Text)
    End Sub
End Class
