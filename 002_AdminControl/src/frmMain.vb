Imports System.IO


Public Class frmMain
    Dim msModuleName As String = "frmMain"
    Dim iUsersSeconds As Integer = 1
    Dim iProcessesSeconds As Integer = 2
    Dim iServicesSeconds As Integer = 3
    Dim miSecondsToAdminProcesses As Integer = 5
    Dim miSecondsToAdminServices As Integer = 5
    Dim msTargetForDownloadUpdateFile As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\AdminControl_Install.exe"

    ''' <summary>
    ''' Sets the status label text and background, then forces a repaint so the message shows even
    ''' while a long task holds the UI thread. Returns True only when every step succeeds; any
    ''' exception is logged and False is returned.
    ''' </summary>
    Public Function SetStatus(sText As String, Optional cBackColor As System.Drawing.Color = Nothing) As Boolean
        SetStatus = False

        Try

            lblStatus.Text = sText
            ' An omitted colour arrives as the default Color value, so that case, and an
            ' explicitly passed Color.Empty, both fall back to the standard ButtonFace background.
            If cBackColor = Nothing Then
                lblStatus.BackColor = SystemColors.ButtonFace
            Else
                lblStatus.BackColor = cBackColor
            End If

            lblStatus.Invalidate()

            ' Refresh repaints the whole form right away instead of waiting for the message loop,
            ' so status text set just before a blocking call becomes visible.
            Me.Refresh()

            SetStatus = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetStatus", ex.Message, Erl)
        End Try

    End Function

    ''' <summary>
    ''' Builds the three list views in Details mode with fixed columns. Later code reads subitems by
    ''' position against this layout: processes keep the PID at index 2, users keep the session ID
    ''' at index 2, and services keep the service name at index 1.
    ''' </summary>
    Private Sub SetLists()

        With lstProcesses
            .View = View.Details
            .Items.Clear()
            .Columns.Clear()
            .Columns.Add("Name", 200)
            .Columns.Add("User", 250)
            .Columns.Add("ID", 50)
        End With

        With lstServices
            .View = View.Details
            .Items.Clear()
            .Columns.Clear()

            .Columns.Add("Display Name", 300)
            .Columns.Add("Service Name", 300)
            .Columns.Add("State", 70)

        End With

        With lstUsers
            .View = View.Details
            .Items.Clear()
            .Columns.Clear()
            .Columns.Add("User Name", 200)
            .Columns.Add("SessionName", 200)
            .Columns.Add("ID", 100)
            .Columns.Add("State", 100)
        End With

    End Sub
    Private Sub cmdRefreshProcesses_Click(sender As Object, e As EventArgs) Handles cmdRefreshProcesses.Click
        LoadList_Process()
    End Sub
    ''' <summary>
    ''' Rebuilds the process list from every running process, looking up the owning user one PID at
    ''' a time, then updates the count label. Any exception stops the rebuild part way and is only
    ''' logged.
    ''' </summary>
    Private Sub LoadList_Process()

        Dim sl As ListViewRemember_class

        Try

            ' The helper is constructed on the list before Items.Clear, and ReselectOriginal is
            ' called only after all rows are added back, so this order has to be kept.
            sl = New ListViewRemember_class(lstProcesses)

            lstProcesses.Items.Clear()

            For Each p In Process.GetProcesses
                Dim lvl As New ListViewItem
                lvl.Text = p.ProcessName
                lvl.SubItems.Add(GetUsernameFromProcessID(p.Id))
                ' The PID goes into subitem 2, which the kill menu item reads later.
                lvl.SubItems.Add(p.Id)
                lstProcesses.Items.Add(lvl)
            Next

            sl.ReselectOriginal()
            lblListCountProcesses.Text = lstProcesses.Items.Count

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadList_Process", ex.Message, Erl)
        End Try
    End Sub
    ''' <summary>
    ''' Switches the form between admin and user mode by showing or hiding the toolbar, setting the
    ''' shared gbElevated flag and updating the level label. Each timer and menu handler checks
    ''' gbElevated to decide whether to act directly or to go through the XML files and the database
    ''' queue.
    ''' </summary>
    Private Sub SetElevatedStatus(bIamAdmin As Boolean)

        If bIamAdmin = True Then
            ToolStripMainForm.Visible = True
            gbElevated = True
            lblLevel.Text = "Admin Level"
        Else
            ToolStripMainForm.Visible = False
            gbElevated = False
            lblLevel.Text = "User Level"
        End If

    End Sub
    ''' <summary>
    ''' On load, sets the mode from the real elevation check, lays out the lists, shows the assembly
    ''' name and version in the title bar, and makes sure a per-application folder exists under the
    ''' common application data folder.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            WriteToProgramLog("Elevated: " & IAmElevated())

            If IAmElevated() = True Then
                SetElevatedStatus(True)
            Else
                SetElevatedStatus(False)
            End If

            SetLists()

            Me.Text = My.Application.Info.AssemblyName & ", v." & My.Application.Info.Version.ToString

            ' The folder is created only when it is missing; the empty Then branch means an
            ' existing folder is left alone.
            If Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName) = True Then
            Else
                Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName)
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "frmMain_Load", ex.Message, Erl)
        End Try

    End Sub
    Private Sub lstProcesses_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstProcesses.SelectedIndexChanged

    End Sub

    Private Sub lstProcesses_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lstProcesses.ColumnClick
        SortMyListViewByColumn(lstProcesses, e.Column, False)
    End Sub
    Private Sub cmdLoadList_Users_Click(sender As Object, e As EventArgs) Handles cmdLoadList_Users.Click
        GetUsersSessions()
    End Sub
    ''' <summary>
    ''' Fills the users list from the terminal-services sessions on the local machine, using the
    ''' Cassia library, with one row per session that has a user name. Columns are user name, client
    ''' name, session ID and window station name, so the logoff command can read the session ID from
    ''' subitem 2.
    ''' </summary>
    Private Function GetUsersSessions() As Boolean

        Dim bReturn As Boolean = False

        Dim tsm As New Cassia.TerminalServicesManager

        Try
            ' The users countdown is paused while the list is rebuilt, and the Finally block
            ' always turns it back on, even after an error.
            TimerUsers.Enabled = False
            lstUsers.Items.Clear()
            ' Turning sorting off stops the ListView from re-sorting on each Add, so rows stay in
            ' the order the sessions are returned until a column header is clicked.
            lstUsers.Sorting = SortOrder.None

            Using server As Cassia.ITerminalServer = tsm.GetRemoteServer(My.Computer.Name)

                server.Open()

                Dim lvl As ListViewItem

                lstUsers.SuspendLayout()

                For Each session As Cassia.ITerminalServicesSession In server.GetSessions()
                    ' Sessions with no user name are skipped and never get a row.
                    If Not String.IsNullOrEmpty(session.UserName) Then

                        lvl = lstUsers.Items.Add(session.UserName)
                        lvl.SubItems.Add(ReturnString(session.ClientName))
                        lvl.SubItems.Add(ReturnString(session.SessionId))
                        lvl.SubItems.Add(ReturnString(session.WindowStationName))

                    End If
                Next

                lstUsers.ResumeLayout()

                lblListCountUsers.Text = lstUsers.Items.Count

                server.Dispose()
                bReturn = True
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadList", ex.Message, Erl)
        Finally
            tsm = Nothing
            TimerUsers.Enabled = True
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Fills the users list by running GetSessions.exe from the application folder and parsing its
    ''' text output as fixed-width columns. Nothing is listed when the executable is missing, and
    ''' the helper's reselect step runs only when the file exists.
    ''' </summary>
    Private Function GetUsersSessions2() As Boolean

        GetUsersSessions2 = False

        Try

            Dim lCounter As Integer = 0
            Dim l As ListViewRemember_class


            l = New ListViewRemember_class(lstUsers)

            lstUsers.Items.Clear()

            Dim sResults As String = ""
            Dim sPath As String = My.Application.Info.DirectoryPath & "\GetSessions.exe"

            If File.Exists(sPath) = True Then

                ' The process is given a timeout of 216000 and its text output is returned through
                ' sResults. An empty result leaves the list cleared.
                If RunMyProcessAndReturnText(sPath, "", sResults, 216000) = True Then
                    If sResults <> "" Then
                        Dim sLines() As String
                        ' The output is split on carriage returns only. Each piece is then read at
                        ' fixed character positions, so the columns must stay aligned within each
                        ' piece.
                        sLines = sResults.Split(Chr(13))

                        If sLines.Count > 0 Then
                            For Each sLine In sLines

                                lCounter += 1
                                ' The first line holds the column headers and is skipped.
                                If lCounter = 1 Then
                                    'drop the first line
                                Else

                                    ' Pieces of two characters or fewer count as blank. Any longer
                                    ' line must be at least 56 characters, because the State slice
                                    ' reads characters 48 to 55. A shorter line makes Substring
                                    ' throw, which ends parsing in the Catch and keeps only the
                                    ' rows added so far.
                                    If sLine.Length > 2 Then
                                        Dim sUserName As String = sLine.Substring(0, 19).Trim
                                        Dim sSessionName As String = sLine.Substring(20, 22).Trim
                                        Dim slID As String = sLine.Substring(41, 6).Trim
                                        Dim sState As String = sLine.Substring(48, 8).Trim

                                        ' Rows whose user column is exactly "services", or whose
                                        ' session column is blank, are left out.
                                        If sUserName = "services" Or sSessionName = "" Then
                                            ' DoNothing
                                        Else

                                            Dim lv As New ListViewItem
                                            ' Here the session name goes into the first column and
                                            ' the user name into the second.
                                            lv.Text = sSessionName
                                            lv.SubItems.Add(sUserName)
                                            lv.SubItems.Add(slID)
                                            lv.SubItems.Add(sState)


                                            lstUsers.Items.Add(lv)

                                        End If
                                    End If

                                End If


                            Next
                        End If

                    End If

                End If

                l.ReselectOriginal()

            End If

            lblListCountUsers.Text = lstUsers.Items.Count

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetUsersSessions", ex.Message, Erl)
        End Try

    End Function
    ''' <summary>
    ''' Fills the users list with plain names from GetActiveUsers, leaving out system and SQL Server
    ''' profile names (matched case-insensitively), and then sorts by the first column. No session
    ''' ID subitem is added here.
    ''' </summary>
    Private Sub LoadListUsers()

        Dim sl As List(Of String)

        Try

            SetStatus("Refreshing Users List")

            lstUsers.Items.Clear()
            sl = GetActiveUsers()

            If sl.Count > 0 Then
                For Each u In sl
                    If u.ToLower = "systemprofile" Or u.ToLower = "administrator" Or u.ToLower = "systemprofile" Or u.ToLower.Contains("mssql") Then
                        'do nothing
                    Else
                        Dim lv As New ListViewItem
                        lv.Text = u

                        lstUsers.Items.Add(lv)
                    End If
                Next
                SortMyListViewByColumn(lstUsers, 0, False)
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadListUsers", ex.Message, Erl)
        End Try

    End Sub
    Private Sub lstUsers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstUsers.SelectedIndexChanged

    End Sub

    Private Sub lstUsers_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lstUsers.ColumnClick
        SortMyListViewByColumn(lstUsers, e.Column, False)
    End Sub
    ''' <summary>
    ''' Reloads the service list, then updates the count and reapplies colouring. Colouring has to
    ''' come after the load, because the load replaces the rows.
    ''' </summary>
    Private Sub cmdRefreshServices_Click(sender As Object, e As EventArgs) Handles cmdRefreshServices.Click
        LoadListServices(lstServices)
        lblListCountServices.Text = lstServices.Items.Count
        ColorServiceList(lstServices)
    End Sub
    Private Sub lstServices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstServices.SelectedIndexChanged

    End Sub
    Private Sub lstServices_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lstServices.ColumnClick
        SortMyListViewByColumn(lstServices, e.Column, False)
    End Sub

    Private Sub cmdSaveProcesses_Click(sender As Object, e As EventArgs) Handles cmdSaveProcesses.Click

        ' Writes the current process rows to the shared XML path. A non-elevated instance reads
        ' this same file on its timer.
        ListViewToXML(lstProcesses, gsProcessesListPath, "Processes")

    End Sub
    Private Sub cmdSaveServices_Click(sender As Object, e As EventArgs) Handles cmdSaveServices.Click

        ListViewToXML(lstServices, gsServicesListPath, "Services")

    End Sub
    Private Sub cmdSaveUsers_Click(sender As Object, e As EventArgs) Handles cmdSaveUsers.Click
        ListViewToXML(lstUsers, gsUsersListPath, "Users")
    End Sub

    Private Sub cmdLoadUsers_Click(sender As Object, e As EventArgs) Handles cmdLoadUsers.Click
        ' Replaces the users list with the rows saved in the shared XML file, the same path the
        ' elevated timer writes to.
        XMLToListView(lstUsers, gsUsersListPath, True, False)
        lblListCountUsers.Text = lstUsers.Items.Count
    End Sub
    Private Sub cmdLoadServices_Click(sender As Object, e As EventArgs) Handles cmdLoadServices.Click
        XMLToListView(lstServices, gsServicesListPath, True, True)
        lblListCountServices.Text = lstServices.Items.Count
    End Sub
    Private Sub cmdLoadProcesses_Click(sender As Object, e As EventArgs) Handles cmdLoadProcesses.Click
        XMLToListView(lstProcesses, gsProcessesListPath, True, True)
        lblListCountProcesses.Text = lstProcesses.Items.Count
    End Sub

    ''' <summary>
    ''' Counts down one step per tick. At zero, an elevated instance re-reads live sessions and
    ''' saves them to XML, while a non-elevated instance loads that XML. The countdown then restarts
    ''' at 10. Because it first starts at 1, the first refresh happens on the very first tick.
    ''' </summary>
    Private Sub TimerUsers_Tick(sender As Object, e As EventArgs) Handles TimerUsers.Tick

        Try

            iUsersSeconds -= 1
            lblUsersSeconds.Text = iUsersSeconds

            If iUsersSeconds <= 0 Then      ' Set right below These........
                ' The timer is stopped while the refresh runs and turned on again once the counter
                ' is reset, so the countdown does not advance during the work.
                TimerUsers.Enabled = False

                If gbElevated = True Then
                    GetUsersSessions()
                    SetStatus("Saving Users List")
                    ListViewToXML(lstUsers, gsUsersListPath, "Users")
                Else
                    XMLToListView(lstUsers, gsUsersListPath, True, False)
                End If

                iUsersSeconds = 10

                TimerUsers.Enabled = True
                SetStatus("Users List Done")
            End If

            lblListCountUsers.Text = lstUsers.Items.Count

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TimerUsers_Tick", ex.Message, Erl)
        End Try

    End Sub

    ''' <summary>
    ''' Works the same way as the users timer, but for processes. Its counter starts at 2, so on the
    ''' first cycle it fires one tick after the users list. It recolours the list on every tick, not
    ''' only on the ticks when it refreshes.
    ''' </summary>
    Private Sub TimerProcesses_Tick(sender As Object, e As EventArgs) Handles TimerProcesses.Tick

        Try

            iProcessesSeconds -= 1
            lblProcesses.Text = iProcessesSeconds

            If iProcessesSeconds <= 0 Then      ' Set right below These........
                TimerProcesses.Enabled = False

                If gbElevated = True Then
                    LoadList_Process()
                    ListViewToXML(lstProcesses, gsProcessesListPath, "Processes")
                Else
                    XMLToListView(lstProcesses, gsProcessesListPath, True, True)
                End If

                iProcessesSeconds = 10

                TimerProcesses.Enabled = True
            End If

            ColorProcessesList(lstProcesses, True)

            lblListCountProcesses.Text = lstProcesses.Items.Count

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TimerProcesses_Tick", ex.Message, Erl)
        End Try

    End Sub
    ''' <summary>
    ''' Works the same way for services, starting at 3 so that the three lists refresh on different
    ''' ticks. For example, the ticks run users at 1, processes at 2 and services at 3, then each
    ''' list again 10 ticks after its own refresh.
    ''' </summary>
    Private Sub TimerServices_Tick(sender As Object, e As EventArgs) Handles TimerServices.Tick

        Try

            iServicesSeconds -= 1
            lblServices.Text = iServicesSeconds

            ' The helper is created on every tick before any reload, and ReselectOriginal runs at
            ' the end of the same tick, so the rows selected before a refresh are handed back to
            ' it afterwards.
            Dim sl As New ListViewRemember_class(lstServices)

            If iServicesSeconds <= 0 Then      ' Set right below These........
                TimerServices.Enabled = False

                If gbElevated = True Then
                    LoadListServices(lstServices)
                    ListViewToXML(lstServices, gsServicesListPath, "Services")
                Else
                    XMLToListView(lstServices, gsServicesListPath, True, True)
                End If

                iServicesSeconds = 10

                TimerServices.Enabled = True
            End If

            lblListCountServices.Text = lstServices.Items.Count

            sl.ReselectOriginal()

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TimerServices_Tick", ex.Message, Erl)
        End Try

    End Sub

    Private Sub ShowRunningProcessesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowRunningProcessesToolStripMenuItem.Click

        Try

            If lstUsers.SelectedItems.Count > 0 Then
                ' Passes the first column of the first selected user row, together with this form,
                ' to the per-user process window.
                frmUserProcesses.LoadTheForm(lstUsers.SelectedItems(0).SubItems(0).Text, Me)
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ShowRunningProcessesToolStripMenuItem_Click", ex.Message, Erl)
        End Try

    End Sub
    ''' <summary>
    ''' While a context menu is open, its list's timer is paused so the list is not cleared and
    ''' rebuilt. A rebuild would change what SelectedItems returns when a menu item is clicked. The
    ''' timer resumes when the menu closes.
    ''' </summary>
    Private Sub rcProcesses_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles rcProcesses.Opening
        TimerProcesses.Enabled = False
    End Sub

    Private Sub rcProcesses_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles rcProcesses.Closed
        TimerProcesses.Enabled = True
    End Sub
    Private Sub rcUsers_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles rcUsers.Opening
        TimerUsers.Enabled = False
    End Sub
    Private Sub rcUsers_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles rcUsers.Closing
        TimerUsers.Enabled = True
    End Sub
    ''' <summary>
    ''' Asks for confirmation twice, then logs off the selected session by its ID. The command runs
    ''' only when the instance is elevated and the ID is greater than zero; either way, the session
    ''' list is then reloaded.
    ''' </summary>
    Private Sub LogUserOffToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LogUserOffToolStripMenuItem.Click

        Try

            If lstUsers.SelectedItems.Count > 0 Then
                If ConfirmDelete("Are you sure?") = True Then
                    ' Subitem 2 holds the session ID in the layout built by GetUsersSessions. A
                    ' blank or non-numeric value is expected to end up as zero, which blocks the
                    ' command further down.
                    Dim lID As Integer = MakeZeroIfNull(lstUsers.SelectedItems(0).SubItems(2).Text, "")
                    If ConfirmDelete("Are you sure you want to log off " & lstUsers.SelectedItems(0).SubItems(0).Text) = True Then
                        If lID > 0 Then
                            If gbElevated = True Then
                                SetStatus("Loggin off " & lstUsers.SelectedItems(0).SubItems(0).Text)
                                ' Runs logoff with a hidden window and waits up to 20000 ms for it
                                ' to finish, so the reload below sees the session list after the
                                ' logoff.
                                Shell("logoff " & lID, vbHide, True, 20000)
                            Else
                            End If
                        End If

                        GetUsersSessions()
                    End If
                End If
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ShowRunningProcessesToolStripMenuItem_Click", ex.Message, Erl)
        End Try

    End Sub
    ''' <summary>
    ''' Clicking the level label flips only the shared flag and the toolbar. It does not change the
    ''' process's real Windows privileges, so every branch that checks gbElevated switches over from
    ''' then on.
    ''' </summary>
    Private Sub lblLevel_Click(sender As Object, e As EventArgs) Handles lblLevel.Click
        If gbElevated = True Then
            SetElevatedStatus(False)
        Else
            SetElevatedStatus(True)
        End If
    End Sub
    Private Sub rcServices_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles rcServices.Opening
        TimerServices.Enabled = False
    End Sub
    Private Sub rcServices_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles rcServices.Closing
        TimerServices.Enabled = True
    End Sub
    ''' <summary>
    ''' Starts or stops a Windows service by running the net command and waiting up to 30000 ms. For
    ''' example, DoStart False with My Svc runs net Stop "My Svc". The services timer is paused
    ''' during the call and always resumed in the Finally block.
    ''' </summary>
    Private Sub StartStopService(DoStart As Boolean, sServiceName As String)
        Dim sStartStop As String = "Stop"

        Try

            TimerServices.Enabled = False
            If DoStart = True Then
                sStartStop = "Start"
            End If

            ' Double quotes are stripped from the name so it stays one quoted argument to net.
            Shell("net " & sStartStop & " """ & Replace(sServiceName, """", "") & """", vbNormalFocus, True, 30000)

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "StartStopService", ex.Message, Erl)
        Finally
            TimerServices.Enabled = True
        End Try

    End Sub
    ''' <summary>
    ''' An elevated instance changes the selected service directly. A non-elevated instance instead
    ''' queues the request, which the elevated instance's admin services timer later carries out.
    ''' </summary>
    Private Sub StartServiceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StartServiceToolStripMenuItem.Click
        Try

            If lstServices.SelectedItems.Count > 0 Then
                If gbElevated = True Then
                    StartStopService(True, lstServices.SelectedItems(0).SubItems(1).Text)
                Else
                    AddServiceToChange(lstServices.SelectedItems(0).SubItems(1).Text, True)
                End If
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "StartServiceToolStripMenuItem_Click", ex.Message, Erl)
        End Try


    End Sub
    Private Sub StopServiceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StopServiceToolStripMenuItem.Click
        Try

            If lstServices.SelectedItems.Count > 0 Then

                If gbElevated = True Then
                    StartStopService(False, lstServices.SelectedItems(0).SubItems(1).Text)
                Else
                    AddServiceToChange(lstServices.SelectedItems(0).SubItems(1).Text, False)
                End If

            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "StartServiceToolStripMenuItem_Click", ex.Message, Erl)
        End Try


    End Sub
    ''' <summary>
    ''' Processes the kill queue every 5 ticks, only when the database file exists and this instance
    ''' is elevated. The connection is opened once on first use and kept in db. Each queued PID is
    ''' killed and its row removed, so it is not handled again on the next cycle.
    ''' </summary>
    Private Sub TimerAdminProcess_Tick(sender As Object, e As EventArgs) Handles TimerAdminProcess.Tick

        Dim dt As DataTable
        Dim lID As Long

        Try

            miSecondsToAdminProcesses -= 1
            lblAdminProcess.Text = miSecondsToAdminProcesses

            If miSecondsToAdminProcesses <= 0 Then      ' Set right below These........
                TimerAdminProcess.Enabled = False

                If File.Exists(gsDatabasePath) = True Then
                    If gbElevated = True Then
                        If db Is Nothing Then
                            ConnectToDatabase(db, gsDatabasePath)
                        End If

                        dt = New DataTable

                        If GetProcessesToKill(dt) = True Then
                            If dt.Rows.Count > 0 Then
                                For Each r As DataRow In dt.Rows
                                    lID = r("ID")
                                    ' The ProcessID column is converted to Integer on assignment.
                                    ' A value that cannot convert throws, which sends control to
                                    ' the Catch and leaves this row and any later rows queued.
                                    Dim iProcessID As Integer = r("ProcessID").ToString
                                    KillMyProcess(iProcessID, "")
                                    RemoveThisRow(lID, "tblProcessesToKill")
                                Next
                            End If
                        End If
                    End If
                End If
                miSecondsToAdminProcesses = 5

                TimerAdminProcess.Enabled = True
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TimerAdminProcess_Tick", ex.Message, Erl)
        End Try

    End Sub
    ''' <summary>
    ''' Processes the service queue in the same way. Each row's DoStart value picks start or stop,
    ''' and the row is deleted after StartStopService returns.
    ''' </summary>
    Private Sub TimerAdminServices_Tick(sender As Object, e As EventArgs) Handles TimerAdminServices.Tick

        Dim dt As DataTable
        Dim lID As Long

        Try

            miSecondsToAdminServices -= 1
            lblAdminServices.Text = miSecondsToAdminServices

            If miSecondsToAdminServices <= 0 Then      ' Set right below These........
                ' StartStopService turns TimerServices back on, but this timer stays off until its
                ' own counter is reset below.
                TimerAdminServices.Enabled = False

                If File.Exists(gsDatabasePath) = True Then
                    If gbElevated = True Then
                        If db Is Nothing Then
                            ConnectToDatabase(db, gsDatabasePath)
                        End If

                        dt = New DataTable

                        If GetServicesToStartOrStop(dt) = True Then
                            If dt.Rows.Count > 0 Then

                                For Each r As DataRow In dt.Rows
                                    lID = r("ID")
                                    Dim sServiceName As String = r("ServiceName").ToString
                                    Dim bStart As Boolean = r("DoStart")
                                    StartStopService(bStart, sServiceName)
                                    RemoveThisRow(lID, "tblServicesToChange")
                                Next

                            End If
                        End If
                    End If
                End If
                miSecondsToAdminServices = 5

                TimerAdminServices.Enabled = True
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "TimerAdminServices_Tick", ex.Message, Erl)
        End Try

    End Sub
    ''' <summary>
    ''' Handles every selected process row. An elevated instance kills each PID from subitem 2
    ''' directly, while a non-elevated instance queues the PID, name and user for the admin process
    ''' timer to handle.
    ''' </summary>
    Private Sub KillSelectedProcessesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KillSelectedProcessesToolStripMenuItem.Click

        Dim lID As Integer

        Try

            If lstProcesses.SelectedItems.Count > 0 Then
                If ConfirmDelete("Are you sure?") = True Then
                    For Each li As ListViewItem In lstProcesses.SelectedItems
                        If gbElevated = True Then


                            lID = MakeZeroIfNull(li.SubItems(2).Text, "")
                            KillMyProcess(lID, "")
                        Else
                            AddProcessToKillToDB(li.SubItems(2).Text, li.SubItems(0).Text, li.SubItems(1).Text)
                        End If

                    Next
                End If
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "KillSelectedProcessesToolStripMenuItem_Click", ex.Message, Erl)
        End Try

    End Sub
    Private Sub cmdStopTimerUsers_Click(sender As Object, e As EventArgs) Handles cmdStopTimerUsers.Click
        TimerUsers.Enabled = False
    End Sub
    Private Sub cmdStartTimerUsers_Click(sender As Object, e As EventArgs) Handles cmdStartTimerUsers.Click
        TimerUsers.Enabled = True
    End Sub
    Private Sub cmdStopTimerServices_Click(sender As Object, e As EventArgs) Handles cmdStopTimerServices.Click
        TimerServices.Enabled = False
    End Sub
    Private Sub cmdStartTimerServices_Click(sender As Object, e As EventArgs) Handles cmdStartTimerServices.Click
        TimerServices.Enabled = True
    End Sub
    Private Sub cmdStopTimerProcesses_Click(sender As Object, e As EventArgs) Handles cmdStopTimerProcesses.Click
        TimerProcesses.Enabled = False
    End Sub
    Private Sub cmdStartTimerProcesses_Click(sender As Object, e As EventArgs) Handles cmdStartTimerProcesses.Click
        TimerProcesses.Enabled = True
    End Sub
    ''' <summary>
    ''' Installs the service under the same name that TimerService_Tick polls, so the status label
    ''' picks up the change on a later tick.
    ''' </summary>
    Private Sub cmdInstallService_Click(sender As Object, e As EventArgs) Handles cmdInstallService.Click

        Try

            ServiceControl("AdminControlService", ServiceFunction_enum.Install_e, Me, "", "", "", "", "")

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdInstallService_Click", ex.Message, Erl)
        End Try

    End Sub
    Private Sub cmdRemoveService_Click(sender As Object, e As EventArgs) Handles cmdRemoveService.Click

        Try

            ServiceControl("AdminControlService", ServiceFunction_enum.UnInstall_e, Me, "", "", "", "", "")

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdRemoveService_Click", ex.Message, Erl)
        End Try

    End Sub
    ''' <summary>
    ''' Shows the state of the companion service on each tick: green for Running, pink for Stopped,
    ''' coral for any other state. When the service cannot be queried, for example because it is not
    ''' installed, the exception path shows Not Installed. The controller is disposed on every path.
    ''' </summary>
    Private Sub TimerService_Tick(sender As Object, e As EventArgs) Handles TimerService.Tick

        Dim scService As System.ServiceProcess.ServiceController = Nothing

        Try

            scService = New System.ServiceProcess.ServiceController()
            scService.ServiceName = "AdminControlService"
            scService.Refresh()

            lblServiceStatus.Text = scService.Status.ToString

            Select Case scService.Status
                Case ServiceProcess.ServiceControllerStatus.Running
                    lblServiceStatus.BackColor = Color.LightGreen
                Case ServiceProcess.ServiceControllerStatus.Stopped
                    lblServiceStatus.BackColor = Color.LightPink
                Case Else
                    lblServiceStatus.BackColor = Color.LightCoral
            End Select

        Catch ex As Exception
            lblServiceStatus.BackColor = Color.LightCoral
            lblServiceStatus.Text = "Not Installed"
            WriteToErrorLog(msModuleName, "TimerService_Tick", ex.Message, Erl)
        Finally
            If scService IsNot Nothing Then scService.Dispose()
        End Try


    End Sub
    Private Sub cmdStartService_Click(sender As Object, e As EventArgs) Handles cmdStartService.Click
        Try

            ServiceControl("AdminControlService", ServiceFunction_enum.Start_e, Me, "", "", "", "", "")

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdStartService_Click", ex.Message, Erl)
        End Try
    End Sub

    Private Sub cmdStopService_Click(sender As Object, e As EventArgs) Handles cmdStopService.Click
        Try

            ServiceControl("AdminControlService", ServiceFunction_enum.Stop_e, Me, "", "", "", "", "")

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "cmdStopService_Click", ex.Message, Erl)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes any earlier installer in the local application data folder, downloads a new one, and
    ''' launches it elevated. On success, End closes the application straight away, so the function
    ''' only returns when something fails or the file is missing.
    ''' </summary>
    Private Function DownloadAndUpdate() As Boolean

        Dim bReturn As Boolean = False

        Try

            Dim bDone As Boolean
            bDone = False

            ' The wait cursor is reset in the Finally block whether the download succeeds or
            ' throws.
            Me.Cursor = Cursors.WaitCursor

            If File.Exists(msTargetForDownloadUpdateFile) = True Then
                File.Delete(msTargetForDownloadUpdateFile)
            End If
            bDone = True

            If bDone = True Then
                bDone = False
                ' Target does not exist; thus create one
                Dim wc As New System.Net.WebClient
                wc.DownloadFile("https://downloads.example/zips/Tools/AdminControl/AdminControl_Install.exe", msTargetForDownloadUpdateFile)
                wc.Dispose()
                wc = Nothing
                Wait(1)
                bDone = True
            End If

            ' The installer runs only if the file exists after the download. A failed download
            ' usually throws first and goes to the Catch.
            If File.Exists(msTargetForDownloadUpdateFile) = True Then
                RunThisElevated(msTargetForDownloadUpdateFile, "", True, False)

                bReturn = True
                End
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DownloadAndUpdate", ex.Message, Erl)
        Finally
            Me.Cursor = Cursors.Default
        End Try

        Return bReturn

    End Function
    Private Sub cmdUpdate_Click(sender As Object, e As EventArgs) Handles cmdUpdate.Click
        DownloadAndUpdate()
    End Sub
End Class
