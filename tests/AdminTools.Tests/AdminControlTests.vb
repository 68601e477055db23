Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports AdminControl
Imports Xunit

' AdminControl's frmMain as a user works it, at Admin level (the tests run as root),
' with the sc, net, taskkill and logoff stand-ins on PATH and the Cassia stand-in reading a login
' records file of the test's own. The lists are saved in a folder of the test's own.
<Collection("Program folder")>
Public Class AdminControlTests
    Implements IDisposable

    Private ReadOnly msFolder As String = NewFolder()
    Private ReadOnly msServices As String = NewFolder()
    ''' <summary>
    ''' The sleep processes started by the tests; Dispose kills any still running, since some tests
    ''' end theirs and others do not.
    ''' </summary>
    Private ReadOnly moSleepers As New List(Of Process)
    Private mForm As frmMain

    Sub New()
        Environment.SetEnvironmentVariable("SC_SERVICES_DIR", msServices)
        Environment.SetEnvironmentVariable("CASSIA_UTMP", Path.Combine(msFolder, "utmp"))
        ' The three list paths are pointed into the test's folder, so the Save and Load buttons
        ' and the auto refresh write and read only there.
        gsUsersListPath = Path.Combine(msFolder, "Users.xml")
        gsProcessesListPath = Path.Combine(msFolder, "Processes.xml")
        gsServicesListPath = Path.Combine(msFolder, "Services.xml")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The forms are copied into a list first, because disposing one removes it from OpenForms
        ' while the loop would still be walking that collection.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        For Each p As Process In moSleepers
            If Not p.HasExited Then p.Kill()
        Next
        For Each sRecord As String In Directory.GetDirectories(msServices)
            Process.Start("sc", "delete " & Path.GetFileName(sRecord)).WaitForExit()
        Next
    End Sub

    ' The form opened, its timers stopped so that the test ticks them.
    Private Function OpenForm() As frmMain
        mForm = New frmMain
        mForm.Show()
        ' DoEvents lets the form finish loading before its timers are turned off, so nothing that
        ' Load sets running is left enabled behind the test.
        Application.DoEvents()
        For Each oTimer As Timer In {mForm.TimerUsers, mForm.TimerProcesses, mForm.TimerServices, mForm.TimerAdminProcess, mForm.TimerAdminServices, mForm.TimerService}
            oTimer.Enabled = False
        Next
        Return mForm
    End Function

    Private Shared Sub Tick(oTimer As Timer)
        ' OnTick is protected, so it is invoked by reflection; this raises Tick at once on the
        ' test's thread instead of waiting for the interval.
        GetType(Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oTimer, {EventArgs.Empty})
    End Sub

    Private Shared Sub ClickColumn(oList As ListView, iColumn As Integer)
        ' Raising ColumnClick this way runs the form's own header click handler, just as a click
        ' on that column would.
        GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oList, {New ColumnClickEventArgs(iColumn)})
    End Sub

    ' Answers the message boxes that the click shows, in turn.
    Private Sub ClickAnswering(oItem As ToolStripItem, ParamArray eAnswers() As DialogResult)
        ' PerformClick does not return while a message box is open. The WinForms timer still ticks
        ' inside the modal loop, every 300 ms setting the next answer on each modal form, which
        ' closes it. If the click shows more boxes than there are answers, nothing closes the
        ' extra one.
        Dim oAnswers As New Queue(Of DialogResult)(eAnswers)
        Dim oAnswer As New Timer With {.Interval = 300}
        AddHandler oAnswer.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If f.Modal AndAlso oAnswers.Count > 0 Then f.DialogResult = oAnswers.Dequeue()
                                     Next
                                 End Sub
        oAnswer.Start()
        oItem.PerformClick()
        oAnswer.Stop()
        ' Every answer must have been used, so the click has to have asked at least that many
        ' questions.
        Assert.Empty(oAnswers)
    End Sub

    Private Function Sleeper() As Process
        ' Ten minutes outlives any test, so the process stays alive until the test or Dispose ends
        ' it.
        Dim p As Process = Process.Start("sleep", "600")
        moSleepers.Add(p)
        Return p
    End Function

    ' A login record of user "alice" from 10.1.2.3 on pts/7 whose login process is p
    Private Sub AddLogin(p As Process)
        ' utmpdump -r reads records as text on standard input and writes them to the file given by
        ' -o.
        Dim oInfo As New ProcessStartInfo("utmpdump", "-r -o " & Path.Combine(msFolder, "utmp")) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardError = True}
        Using oDump As Process = Process.Start(oInfo)
            oDump.StandardInput.WriteLine(String.Format("[7] [{0:00000}] [ts/7] [alice   ] [pts/7       ] [10.1.2.3            ] [10.1.2.3       ] [2026-12-16T01:00:00,000000+00:00]", p.Id))
            oDump.StandardInput.Close()
            oDump.WaitForExit()
        End Using
    End Sub

    Private Shared Function Row(oList As ListView, sText As String) As ListViewItem
        ' Any cell may match, so a row can be found by name, user or id; the first match is
        ' returned, or Nothing when no row matches.
        Return oList.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(Function(s) s.Text = sText))
    End Function

    <Fact>
    Sub Open_AtAdminLevel_AndALevelClickSwitchesViews()
        Dim frm As frmMain = OpenForm()
        Assert.Equal("Admin Level", frm.lblLevel.Text)
        Assert.True(frm.ToolStripMainForm.Visible)
        Assert.Equal({"Name", "User", "ID"}, frm.lstProcesses.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
        Assert.Equal(3, frm.TabControl1.TabCount)
        Assert.StartsWith("AdminControl, v.", frm.Text)
        ' Opening the form leaves the program's data folder under CommonApplicationData.
        Assert.True(Directory.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AdminControl")))

        ' Each click on the label toggles the level, and gbElevated follows it.
        frm.lblLevel.PerformClick()
        Assert.Equal("User Level", frm.lblLevel.Text)
        Assert.False(frm.ToolStripMainForm.Visible)
        Assert.False(gbElevated)
        frm.lblLevel.PerformClick()
        Assert.Equal("Admin Level", frm.lblLevel.Text)
        Assert.True(gbElevated)
    End Sub

    <Fact>
    Sub Users_RefreshSaveLoad_AndAutoRefreshSavesThem()
        AddLogin(Sleeper())
        Dim frm As frmMain = OpenForm()
        frm.cmdLoadList_Users.PerformClick()
        Dim oRow As ListViewItem = Row(frm.lstUsers, "alice")
        Assert.Equal({"alice", "10.1.2.3", moSleepers(0).Id.ToString, "pts/7"}, oRow.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))

        frm.cmdSaveUsers.PerformClick()
        frm.lstUsers.Items.Clear()
        frm.cmdLoadUsers.PerformClick()
        Assert.NotNull(Row(frm.lstUsers, "alice"))
        Assert.Equal("1", frm.lblListCountUsers.Text)

        ' The saved list is deleted first, so its reappearance proves that the timer tick saved
        ' it.
        File.Delete(gsUsersListPath)
        frm.cmdStartTimerUsers.PerformClick()
        Assert.True(frm.TimerUsers.Enabled)
        Tick(frm.TimerUsers)
        Assert.True(File.Exists(gsUsersListPath))
        frm.cmdStopTimerUsers.PerformClick()
        Assert.False(frm.TimerUsers.Enabled)
    End Sub

    <Fact>
    Sub Users_ShowRunningProcessesOpensItsForm()
        AddLogin(Sleeper())
        Dim frm As frmMain = OpenForm()
        frm.cmdLoadList_Users.PerformClick()
        Row(frm.lstUsers, "alice").Selected = True
        frm.ShowRunningProcessesToolStripMenuItem.PerformClick()
        Dim oProcesses As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) TypeOf f Is frmUserProcesses)
        Assert.True(oProcesses.Visible)
        Assert.Equal("Running Processes of alice", oProcesses.Text)
    End Sub

    <Fact>
    Sub Users_LogUserOffAfterTwoYes_EndsTheSession()
        Dim oSession As Process = Sleeper()
        AddLogin(oSession)
        Dim frm As frmMain = OpenForm()
        frm.cmdLoadList_Users.PerformClick()
        frm.cmdStopTimerUsers.PerformClick()   ' a refresh while the questions are open would lose the selection
        Row(frm.lstUsers, "alice").Selected = True
        ' The first question is answered Yes and the second No, so the session must survive; with
        ' two Yes answers it ends.
        ClickAnswering(frm.LogUserOffToolStripMenuItem, DialogResult.Yes, DialogResult.No)
        Assert.False(oSession.HasExited)

        ClickAnswering(frm.LogUserOffToolStripMenuItem, DialogResult.Yes, DialogResult.Yes)
        ' The session counts as ended once its login process exits within five seconds.
        Assert.True(oSession.WaitForExit(5000))
    End Sub

    <Fact>
    Sub Processes_RefreshSortSaveLoad_AutoRefreshKeepsTheSelection_AndKillSelectedEndsIt()
        Dim oSleeper As Process = Sleeper()
        Dim sId As String = oSleeper.Id.ToString
        Dim frm As frmMain = OpenForm()
        frm.TabControl1.SelectedTab = frm.ProcessesList
        frm.cmdRefreshProcesses.PerformClick()
        Assert.Equal("sleep", Row(frm.lstProcesses, sId).Text)

        ' Column 2 holds the ids. Both cells are numeric, so the sorter compares them as numbers
        ' and 999 comes before 1000. The first click sorts ascending.
        ClickColumn(frm.lstProcesses, 2)
        Dim iIds As Double() = frm.lstProcesses.Items.Cast(Of ListViewItem).Select(Function(i) CDbl(i.SubItems(2).Text)).ToArray()
        Assert.Equal(iIds.OrderBy(Function(i) i), iIds)
        ' A second click on the same column reverses the order, so the largest id comes first.
        ClickColumn(frm.lstProcesses, 2)
        Assert.Equal(iIds.Max, CDbl(frm.lstProcesses.Items(0).SubItems(2).Text))

        frm.cmdSaveProcesses.PerformClick()
        frm.lstProcesses.Items.Clear()
        frm.cmdLoadProcesses.PerformClick()
        Assert.NotNull(Row(frm.lstProcesses, sId))

        Row(frm.lstProcesses, sId).Selected = True
        ' The selection is remembered by the full text of the row, so a reloaded row with the same
        ' name, user and id is selected again. The count then shows that no other row was picked
        ' up.
        Tick(frm.TimerProcesses)
        Tick(frm.TimerProcesses)
        Assert.True(Row(frm.lstProcesses, sId).Selected)
        Assert.Equal(1, frm.lstProcesses.SelectedItems.Count)

        ClickAnswering(frm.KillSelectedProcessesToolStripMenuItem, DialogResult.Yes)
        Assert.True(oSleeper.WaitForExit(5000))
        ' KillMyProcess is also called directly on a fresh sleeper; Dispose skips it once it has
        ' exited.
        Assert.True(KillMyProcess(Sleeper().Id))
    End Sub

    <Fact>
    Sub Services_LoadSortAndAutoRefreshKeepTheSelection_AndStartStopRunNet()
        Dim sExe As String = Path.Combine(msFolder, "Demo_Service.exe")
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "MyService.exe"), sExe)
        Process.Start("sc", "create Demo_Service binPath= " & sExe).WaitForExit()
        Dim frm As frmMain = OpenForm()
        frm.TabControl1.SelectedTab = frm.ServicesList
        ' The list is built by hand, saved and cleared, so the Load button has to read it back
        ' from the file.
        frm.lstServices.Items.Add(New ListViewItem({"Demo service", "Demo_Service", "Stopped"}))
        frm.lstServices.Items.Add(New ListViewItem({"Another", "Another_Service", "Running"}))
        ListViewToXML(frm.lstServices, gsServicesListPath, "Services")
        frm.lstServices.Items.Clear()

        frm.cmdLoadServices.PerformClick()
        Assert.Equal("2", frm.lblListCountServices.Text)
        ' Sorting column 0 ascending puts "Another" before "Demo service".
        ClickColumn(frm.lstServices, 0)
        Assert.Equal("Another", frm.lstServices.Items(0).Text)

        frm.lblLevel.PerformClick()   ' User level: the timer loads the saved list
        Row(frm.lstServices, "Demo_Service").Selected = True
        For i As Integer = 1 To 3
            Tick(frm.TimerServices)
        Next
        Assert.True(Row(frm.lstServices, "Demo_Service").Selected)
        frm.lblLevel.PerformClick()

        frm.StartServiceToolStripMenuItem.PerformClick()
        ' The start is polled for, while the stop is checked at once after its click.
        Assert.True(WaitFor(Function() File.Exists(Path.Combine(msServices, "demo_service", "lock"))))
        frm.StopServiceToolStripMenuItem.PerformClick()
        Assert.False(File.Exists(Path.Combine(msServices, "demo_service", "lock")))
    End Sub

    <Fact>
    Sub AdminToolbar_InstallStartStopRemoveTheAdminControlService()
        Dim sFolder As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        ' Overwriting is allowed because the copy may be left over from an earlier run. The
        ' install click registers the exe named after the service beside the program.
        File.Copy(Path.Combine(sFolder, "MyService.exe"), Path.Combine(sFolder, "AdminControlService.exe"), True)
        Dim frm As frmMain = OpenForm()
        frm.cmdInstallService.PerformClick()
        Assert.Equal(Path.Combine(sFolder, "AdminControlService.exe"), File.ReadAllText(Path.Combine(msServices, "admincontrolservice", "binpath")))
        frm.cmdStartService.PerformClick()
        Assert.True(File.Exists(Path.Combine(msServices, "admincontrolservice", "lock")))
        frm.cmdStopService.PerformClick()
        Assert.False(File.Exists(Path.Combine(msServices, "admincontrolservice", "lock")))
        frm.cmdRemoveService.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(msServices, "admincontrolservice")))
    End Sub
End Class
