' Helpers for a Windows admin tool. They fill ListViews with processes (read through WMI, with
' each owner) and with services (from ServiceController), and color the rows. They end processes
' through taskkill and run a program to capture its output. They also queue process-kill and
' service start/stop requests in the OleDb tables tblProcessesToKill and tblServicesToChange, or
' in a ProcessesToKill.xml file. Most members catch their own exceptions, pass the message to
' WriteToErrorLog with the module and method name, and return False, 0 or an empty string. The
' column layout that the loaders write is the one the color routines read, so the two must change
' together.
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.IO
Imports System.ServiceProcess
Imports System.Management
Imports System.Security.Principal
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml
Imports System.Windows.Forms
Imports Microsoft.Win32

Module modProgram
    Private msModuleName As String = "modProgram"
    ''' <summary>
    ''' Each list path is built the same way: a folder named after the assembly, under the
    ''' machine-wide common application data folder, so every user on the machine shares the same
    ''' files.
    ''' </summary>
    Public gsProcessesListPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName & "\Processes.xml"
    Public gsServicesListPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName & "\Services.xml"
    Public gsUsersListPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName & "\Users.xml"
    Public gbElevated As Boolean = False
    ''' <summary>
    ''' ProcessesToKill.xml is the file that WriteProcessesToKill creates and ReadProcessesToKill
    ''' loads.
    ''' </summary>
    Public gsProcessesToKill As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName & "\ProcessesToKill.xml"
    Public gsUsersToLogOff As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.AssemblyName & "\UsersToLogOff.xml"

    ''' <summary>
    ''' Returns a Double. Commas and spaces are stripped before the numeric test, so "1,234 5"
    ''' becomes "12345" and returns 12345. Nothing returns 0. Text that is still not numeric returns
    ''' 0 unless a non-empty ValueIfNull is passed, and in that case that value is converted and
    ''' returned.
    ''' </summary>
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
    Function ConfirmDelete(Optional ByVal sMessage As String = "Are you sure?") As Boolean
        ConfirmDelete = False
        Try
            ' Only Yes returns True. No, Cancel and closing the box all count as not confirmed.
            If MsgBox(sMessage, MsgBoxStyle.YesNoCancel) = vbYes Then ConfirmDelete = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ConfirmDelete", ex.Message, Erl())
        End Try
    End Function
    Public Function IAmElevated() As Boolean
        IAmElevated = False
        Try
            ' Under UAC, a non-elevated token has the Administrators group filtered out, so this
            ' is True only when the process runs elevated. Any error leaves the result False
            ' without logging.
            Dim oWindowsIdentity As WindowsIdentity = WindowsIdentity.GetCurrent
            Dim oWindowsPrincipal As WindowsPrincipal = New WindowsPrincipal(oWindowsIdentity)
            IAmElevated = oWindowsPrincipal.IsInRole(WindowsBuiltInRole.Administrator)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Scans every process on the machine and compares each name exactly, after adding ".exe". So
    ''' "notepad" matches notepad.exe but not Notepad.exe. When several processes match, the last
    ''' one wins, and "" is returned when none match.
    ''' </summary>
    Function GetProcessUserName(ByVal ProcessName As String)
        Dim sUserName As String = ""

        Try
            'Get all prcoesses
            Dim oSelectQuery As New SelectQuery("Win32_Process")
            Dim oManagementObjectSearcher As New ManagementObjectSearcher(oSelectQuery)
            Dim oManagementObjects As ManagementObjectCollection = oManagementObjectSearcher.Get()

            For Each oManagmentObject As ManagementObject In oManagementObjects
                Dim OwnerInfo(1) As String
                ' GetOwner fills the array as (user, domain). If it fails, both entries stay
                ' Nothing.
                oManagmentObject.InvokeMethod("GetOwner", OwnerInfo)

                Dim sName As String = oManagmentObject("Name").ToString
                If sName = ProcessName & ".exe" Then
                    ' VB strings have no escapes, so "\\" puts two backslashes between the domain
                    ' and the user. This is unlike the single backslash in
                    ' GetUsernameFromProcessID and LoadProcesList.
                    sUserName = "User: " & OwnerInfo(1) & "\\" & OwnerInfo(0)
                End If
            Next
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetProcessUserName", ex.Message, Erl())
        End Try
        Return sUserName
    End Function
    ' The owner of the process as DOMAIN\user, the form of My.User.Name; "" when it can't be read
    ' (a process that has ended, or one whose owner this user may not see).
    Function GetUsernameFromProcessID(ByVal iProcessID As Integer) As String
        Dim sUserName As String = ""
        Try
            ' The ID is an Integer, so only digits and an optional sign go into the WQL text.
            Dim oSearcher As New ManagementObjectSearcher("SELECT * FROM Win32_Process WHERE ProcessId = " & iProcessID)
            For Each oProcess As ManagementObject In oSearcher.Get()
                Dim OwnerInfo(1) As String
                ' GetOwner returns 0 on success. Any other code leaves the name as "".
                If CInt(oProcess.InvokeMethod("GetOwner", OwnerInfo)) = 0 Then sUserName = OwnerInfo(1) & "\" & OwnerInfo(0)
            Next
        Catch ex As Exception
        End Try
        Return sUserName
    End Function
    ''' <summary>
    ''' Pumps the message loop every 50 ms until the time is up, so the form stays responsive.
    ''' Clicks and other events can run inside the wait. Zero or negative seconds returns at once.
    ''' </summary>
    Sub Wait(ByVal iSeconds As Integer)
        Dim dEnd As Date = Now.AddSeconds(iSeconds)
        Do While Now < dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub
    Function LoadProcesList(ByRef MyList As ListView, ByRef ProgressBar As ToolStripProgressBar) As Boolean
        LoadProcesList = False
        Dim iCounter As Integer
        Try
            iCounter = 0
            MyList.Items.Clear()

            Dim oSelectQuery As New SelectQuery("Win32_Process")
            Dim oManagementObjectSearcher As New ManagementObjectSearcher(oSelectQuery)
            Dim oManagementObjects As ManagementObjectCollection = oManagementObjectSearcher.Get()

            ProgressBar.Visible = True
            ' Count enumerates the query. The extra 1 keeps Maximum above the last Value, which
            ' equals Count.
            ProgressBar.Maximum = oManagementObjects.Count + 1
            For Each oManagmentObject As ManagementObject In oManagementObjects

                iCounter = iCounter + 1
                ProgressBar.Value = iCounter

                Dim OwnerInfo(1) As String
                oManagmentObject.InvokeMethod("GetOwner", OwnerInfo)

                Dim sName As String = oManagmentObject("Name").ToString
                ' When GetOwner fails, both parts are Nothing, so the column reads just "\".
                Dim sUserName As String = OwnerInfo(1) & "\" & OwnerInfo(0)
                Dim oListViewItem As New ListViewItem
                oListViewItem.Text = sName
                oListViewItem.SubItems.Add(sUserName)
                MyList.Items.Add(oListViewItem)
            Next
            LoadProcesList = True
            ' This is reached only on success. After an exception the progress bar stays visible.
            ProgressBar.Visible = False
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetProcessUserName", ex.Message, Erl())
        End Try
    End Function

    ''' <summary>
    ''' The timeout is in seconds and becomes milliseconds here. The default, 3600 × 60 = 216,000 s,
    ''' becomes 216,000,000 ms, which still fits in an Integer. Anything above about 2,147,483 s
    ''' makes CInt throw, and the function then returns False even though the program already ran.
    ''' </summary>
    Function RunMyProcessAndReturnText(ByVal sProcToRun As String, ByVal sArgument As String, ByRef sTextReturned As String, Optional ByVal TimeOutInSeconds As Long = 3600 * 60) As Boolean
        RunMyProcessAndReturnText = False
        Try
            TimeOutInSeconds = TimeOutInSeconds * 1000
            Dim oProcessInfo As New ProcessStartInfo()
            oProcessInfo.FileName = sProcToRun
            oProcessInfo.UseShellExecute = False
            oProcessInfo.Arguments = sArgument
            oProcessInfo.RedirectStandardOutput = True
            oProcessInfo.RedirectStandardError = False
            oProcessInfo.WindowStyle = ProcessWindowStyle.Normal
            oProcessInfo.CreateNoWindow = True

            'Starts the process
            Using ExecResult As Process = Process.Start(oProcessInfo)
            ' Reading all of standard output before waiting keeps the child from blocking on a
            ' full pipe. It also means the wait starts only after the child closes its output, so
            ' the timeout rarely matters.
            sTextReturned = ExecResult.StandardOutput.ReadToEnd()
            ExecResult.WaitForExit(CInt(TimeOutInSeconds))

            End Using
            RunMyProcessAndReturnText = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RunMyProcessAndReturnText", ex.Message, Erl())
            RunMyProcessAndReturnText = False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Lists the users with a loaded profile by reading the machine's ProfileList keys. Registry
    ''' errors are not caught here and reach the caller.
    ''' </summary>
    Function GetActiveUsers() As List(Of String)
        Dim sResult As New List(Of String)
        Using profileListKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList")

        For Each subKeyName As String In profileListKey.GetSubKeyNames()
            Using profileKey As RegistryKey = profileListKey.OpenSubKey(subKeyName)
                Dim userProfilePath As String = DirectCast(profileKey.GetValue("ProfileImagePath"), String)
                ' The user name is the last folder of the profile path, so C:\Users\name gives
                ' "name".
                Dim userName As String = System.IO.Path.GetFileName(userProfilePath)
                Dim refCount As Integer = 0

                ' Profiles without a RefCount value keep 0 and are left out.
                If profileKey.GetValueNames().Contains("RefCount") Then
                    ' RefCount is a DWORD, which the registry API returns as an Integer.
                    refCount = DirectCast(profileKey.GetValue("RefCount"), Integer)
                End If

                ' The RefCount is incremented when a user logs in and decremented when they log out.
                ' If it is not zero, the user is still active.
                If refCount <> 0 Then
                    sResult.Add(userName)
                End If
            End Using
        Next
        End Using
        Return sResult
    End Function

    Sub LoadListServices(ByRef MyList As ListView)
        Try
            MyList.Items.Clear()
            Dim oServices() As ServiceController = ServiceController.GetServices()

            For Each oService As ServiceController In oServices
                ' Services with no display name are skipped.
                If String.IsNullOrEmpty(oService.DisplayName) = False Then
                    Dim oItem As New ListViewItem
                    oItem.Text = oService.DisplayName
                    ' The column order is display name, service name, then status.
                    ' ColorServiceList reads the status from column 2, so it must run after this
                    ' fill.
                    oItem.SubItems.Add(oService.ServiceName)
                    ' Status.ToString gives the enum name, such as Running or Stopped.
                    oItem.SubItems.Add(oService.Status.ToString)
                    MyList.Items.Add(oItem)
                End If
            Next
            ColorServiceList(MyList)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadListServices", ex.Message, Erl())
        End Try
    End Sub
    Public Function ReturnString(ByVal oBoject As Object) As String
        ReturnString = ""
        Try
            If oBoject Is Nothing Then Exit Function
            ReturnString = oBoject.ToString
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReturnString", ex.Message, Erl())
        End Try
    End Function
    Sub ColorServiceList(ByRef MyList As ListView)
        Try

            If MyList.Items.Count > 0 Then
                For Each oRow As ListViewItem In MyList.Items
                    ' Only the exact text "Stopped" keeps the default color. Any other state, such
                    ' as Running, Paused or StartPending, is shown green.
                    If oRow.SubItems(2).Text = "Stopped" Then
                        oRow.BackColor = System.Drawing.SystemColors.Window
                    Else
                        oRow.BackColor = System.Drawing.Color.LightGreen
                    End If
                Next
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ColorServiceList", ex.Message, Erl())
        End Try
    End Sub
    Sub ColorProcessesList(ByRef MyList As ListView, Optional ByVal DoColor As Boolean = True)
        Try
            If DoColor = False Then Exit Sub

            If MyList.Items.Count > 0 Then
                For Each oRow As ListViewItem In MyList.Items
                    If oRow.SubItems(1).Text = My.User.Name Then
                        oRow.BackColor = System.Drawing.Color.LightGreen
                    Else
                        oRow.BackColor = System.Drawing.SystemColors.Window
                    End If
                Next
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ColorServiceList", ex.Message, Erl())
        End Try
    End Sub
    Function KillMyProcess(ByVal ProcessID As Integer, Optional ByVal sProcessName As String = "") As Boolean
        KillMyProcess = False
        Try
            ' /F forces termination. Shell waits at most 10 seconds and then returns, while
            ' taskkill may still be running; True once taskkill has finished in that time.
            KillMyProcess = (Shell("taskkill /F /PID " & ProcessID & "", AppWinStyle.Hide, True, 10000) = 0)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "KillMyProcess", ex.Message, Erl())
        End Try
    End Function
    ''' <summary>
    ''' Each string becomes one row in a single ProcessID column. An empty array writes nothing and
    ''' returns False. Whether anything is stored depends on WriteProcessesToKill, which writes only
    ''' when the file does not exist yet.
    ''' </summary>
    Public Function AddProcessesToKill(ByVal sProcessesToKill() As String) As Boolean
        AddProcessesToKill = False
        Try
            If sProcessesToKill.Length > 0 Then
                Dim dtProcessesToKill As New DataTable
                dtProcessesToKill.Columns.Add("ProcessID")

                For Each ProcessID As String In sProcessesToKill
                    Dim oRow As DataRow = dtProcessesToKill.NewRow()
                    oRow(0) = ProcessID
                    dtProcessesToKill.Rows.Add(oRow)
                Next
                If WriteProcessesToKill(dtProcessesToKill) Then AddProcessesToKill = True
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddProcessesToKill", ex.Message, Erl())
        End Try
    End Function
    Private Function AddProcessToKill(ByVal sProcessToKill As String) As Boolean
        AddProcessToKill = False
        Try
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddProcessToKill", ex.Message, Erl())
        End Try
    End Function
    Public Function WriteProcessesToKill(ByRef dt As DataTable) As Boolean
        WriteProcessesToKill = False
        Dim ds As New DataSet
        Try
            ' The file is written only the first time, when it is absent and the table has rows.
            ' If the file already exists, nothing is written and the function returns False.
            If File.Exists(gsProcessesToKill) = False Then
                If dt.Rows.Count > 0 Then
                    ' A DataTable can belong to only one DataSet. A table already owned by another
                    ' DataSet makes Add throw, and the function then returns False.
                    ds.Tables.Add(dt)
                    ds.WriteXml(gsProcessesToKill)
                    WriteProcessesToKill = True
                End If
            End If
            ' The file is read back after any write. If it still does not exist, for example
            ' because the table had no rows, ReadXml throws and the error is logged.
            ds.ReadXml(gsProcessesToKill)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "WriteProcessesToKill", ex.Message, Erl())
        End Try
    End Function

    Public Function ReadProcessesToKill(ByRef dt As DataTable) As Boolean
        ReadProcessesToKill = False
        Dim ds As New DataSet
        Try
            If File.Exists(gsProcessesToKill) = False Then Exit Function

            ' Only the first table in the file is used. A file holding no table makes Tables(0)
            ' throw, and that error is logged.
            ds.ReadXml(gsProcessesToKill)

            If ds.Tables(0).Rows.Count > 0 Then

                If dt Is Nothing Then dt = New DataTable
                ' Copy gives the caller a separate table that replaces its reference through
                ' ByRef. The New on the line before is always replaced by this copy.
                dt = ds.Tables(0).Copy()
                ReadProcessesToKill = True
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReadProcessesToKill", ex.Message, Erl())
        End Try
    End Function
    ''' <summary>
    ''' Adds one queued kill request to tblProcessesToKill. ConnectToDatabase is called only when db
    ''' is Nothing, and its result is not checked before the insert.
    ''' </summary>
    Public Function AddProcessToKillToDB(ByVal iProcessID As Integer, ByVal sProcessName As String, ByVal sUserName As String) As Boolean
        AddProcessToKillToDB = False
        Dim oCommand As New OleDbCommand
        Try
            If db Is Nothing Then ConnectToDatabase(db, "")
            Dim SqlString As String = ""
            SqlString = SqlString & " INSERT INTO tblProcessesToKill "
            SqlString = SqlString & "  ([ProcessID], [ProcessName], [UserName] )"
            SqlString = SqlString & " VALUES (@ProcessID, @ProcessName, @UserName) "

            oCommand = New OleDbCommand(SqlString, db)
            ' OleDb binds parameters by position, not by name, so these three values must stay in
            ' the same order as the VALUES list.
            oCommand.Parameters.AddWithValue("@ProcessID", MakeZeroIfNull(iProcessID))
            oCommand.Parameters.AddWithValue("@ProcessName", sProcessName)
            oCommand.Parameters.AddWithValue("@UserName", sUserName)

            oCommand.ExecuteNonQuery()
            AddProcessToKillToDB = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddProcessToKillToDB", ex.Message, Erl())
            AddProcessToKillToDB = False
        Finally
            ' The command is disposed whether the insert succeeded or threw.
            oCommand.Dispose()
            oCommand = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unlike the insert helpers, this calls ConnectToDatabase on every call and stops with False
    ''' when it fails.
    ''' </summary>
    Public Function GetProcessesToKill(ByRef dt As DataTable) As Boolean
        GetProcessesToKill = False
        Dim oCommand As New OleDbCommand
        Try
            If ConnectToDatabase(db, "") = False Then Exit Function

            If dt Is Nothing Then
                dt = New DataTable
            Else
                ' Clearing the rows keeps the caller's existing columns, and Fill then adds the
                ' rows from tblProcessesToKill to them.
                dt.Rows.Clear()
            End If
            Dim SqlString As String = ""
            SqlString = SqlString & " SELECT tblProcessesToKill.*  "
            SqlString = SqlString & " FROM tblProcessesToKill  "

            oCommand = New OleDbCommand(SqlString, db)

            Using da As OleDbDataAdapter = New OleDbDataAdapter(oCommand)
                da.Fill(dt)
            End Using

            GetProcessesToKill = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetProcessesToKill", ex.Message, Erl())
        Finally
            oCommand.Dispose()
            oCommand = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Queues one service start (True) or stop (False) request. The two parameters are bound by
    ''' position, in the order of the VALUES list.
    ''' </summary>
    Public Function AddServiceToChange(ByVal sServiceName As String, ByVal DoStart As Boolean) As Boolean
        AddServiceToChange = False
        Dim oCommand As New OleDbCommand
        Try
            If db Is Nothing Then ConnectToDatabase(db, "")

            Dim SqlString As String = ""
            SqlString = SqlString & " INSERT INTO tblServicesToChange "
            SqlString = SqlString & "  ([ServiceName], [DoStart] )"
            SqlString = SqlString & " VALUES (@ServiceName, @DoStart) "

            oCommand = New OleDbCommand(SqlString, db)
            oCommand.Parameters.AddWithValue("@ServiceName", sServiceName)
            oCommand.Parameters.AddWithValue("@DoStart", DoStart)

            oCommand.ExecuteNonQuery()
            AddServiceToChange = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddServiceToChange", ex.Message, Erl())
            AddServiceToChange = False
        Finally
            oCommand.Dispose()
            oCommand = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Deletes by ID from the given table, which is tblServicesToChange by default.
    ''' </summary>
    Function RemoveThisRow(ByVal ID As Long, Optional ByVal sTableName As String = "tblServicesToChange") As Boolean
        RemoveThisRow = False
        Dim oCommand As New OleDbCommand
        Try
            If db Is Nothing Then ConnectToDatabase(db, "")

            Dim SqlString As String = ""
            ' A closing bracket in the table name is doubled, so "a]b" becomes [a]]b] and cannot
            ' end the bracketed name early.
            SqlString = SqlString & " Delete From  [" & sTableName.Replace("]", "]]") & "]"
            ' ID is a Long, so only digits and an optional sign are joined into the SQL text.
            SqlString = SqlString & " Where ID = " & ID

            oCommand = New OleDbCommand(SqlString, db)
            oCommand.ExecuteNonQuery()
            RemoveThisRow = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddServiceToChange", ex.Message, Erl())
            RemoveThisRow = False
        Finally
            oCommand.Dispose()
            oCommand = Nothing

        End Try
    End Function
    ''' <summary>
    ''' Fills the table with every queued service request from tblServicesToChange, using the same
    ''' connect, clear and fill steps as GetProcessesToKill.
    ''' </summary>
    Public Function GetServicesToStartOrStop(ByRef dt As DataTable) As Boolean
        GetServicesToStartOrStop = False
        Dim oCommand As New OleDbCommand
        Try
            ' A failed ConnectToDatabase returns False before the caller's table is touched.
            If ConnectToDatabase(db, "") = False Then Exit Function

            If dt Is Nothing Then
                dt = New DataTable
            Else
                dt.Rows.Clear()
            End If
            Dim SqlString As String = ""
            SqlString = SqlString & " SELECT tblServicesToChange.*  "
            SqlString = SqlString & " FROM tblServicesToChange  "

            oCommand = New OleDbCommand(SqlString, db)

            Using da As OleDbDataAdapter = New OleDbDataAdapter(oCommand)
                da.Fill(dt)
            End Using

            GetServicesToStartOrStop = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetServicesToStartOrStop", ex.Message, Erl())
        Finally
            oCommand.Dispose()
            oCommand = Nothing
        End Try
    End Function


End Module
