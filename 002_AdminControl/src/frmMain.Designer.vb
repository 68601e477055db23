<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblLevel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblUsersSeconds = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblProcesses = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel9 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblAdminProcess = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel8 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel7 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblServices = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel11 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblAdminServices = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel6 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel10 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblServiceStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.UsersList = New System.Windows.Forms.TabPage()
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
        Me.cmdLoadList_Users = New System.Windows.Forms.ToolStripButton()
        Me.cmdSaveUsers = New System.Windows.Forms.ToolStripButton()
        Me.cmdLoadUsers = New System.Windows.Forms.ToolStripButton()
        Me.lblListCountUsers = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdStopTimerUsers = New System.Windows.Forms.ToolStripButton()
        Me.cmdStartTimerUsers = New System.Windows.Forms.ToolStripButton()
        Me.lstUsers = New System.Windows.Forms.ListView()
        Me.rcUsers = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowRunningProcessesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.LogUserOffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.CancelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProcessesList = New System.Windows.Forms.TabPage()
        Me.lstProcesses = New System.Windows.Forms.ListView()
        Me.rcProcesses = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.KillSelectedProcessesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.cmdRefreshProcesses = New System.Windows.Forms.ToolStripButton()
        Me.cmdSaveProcesses = New System.Windows.Forms.ToolStripButton()
        Me.cmdLoadProcesses = New System.Windows.Forms.ToolStripButton()
        Me.lblListCountProcesses = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdStopTimerProcesses = New System.Windows.Forms.ToolStripButton()
        Me.cmdStartTimerProcesses = New System.Windows.Forms.ToolStripButton()
        Me.ServicesList = New System.Windows.Forms.TabPage()
        Me.lstServices = New System.Windows.Forms.ListView()
        Me.rcServices = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.StartServiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopServiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.cmdRefreshServices = New System.Windows.Forms.ToolStripButton()
        Me.cmdSaveServices = New System.Windows.Forms.ToolStripButton()
        Me.cmdLoadServices = New System.Windows.Forms.ToolStripButton()
        Me.lblListCountServices = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdStopTimerServices = New System.Windows.Forms.ToolStripButton()
        Me.cmdStartTimerServices = New System.Windows.Forms.ToolStripButton()
        Me.TimerProcesses = New System.Windows.Forms.Timer(Me.components)
        Me.TimerServices = New System.Windows.Forms.Timer(Me.components)
        Me.TimerUsers = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAdminProcess = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAdminServices = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripMainForm = New System.Windows.Forms.ToolStrip()
        Me.cmdInstallService = New System.Windows.Forms.ToolStripButton()
        Me.cmdRemoveService = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdStartService = New System.Windows.Forms.ToolStripButton()
        Me.cmdStopService = New System.Windows.Forms.ToolStripButton()
        Me.cmdUpdate = New System.Windows.Forms.ToolStripButton()
        Me.TimerService = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.UsersList.SuspendLayout()
        Me.ToolStrip4.SuspendLayout()
        Me.rcUsers.SuspendLayout()
        Me.ProcessesList.SuspendLayout()
        Me.rcProcesses.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ServicesList.SuspendLayout()
        Me.rcServices.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStripMainForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.ProgressBar1, Me.ToolStripStatusLabel1, Me.lblLevel, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.lblUsersSeconds, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabel5, Me.lblProcesses, Me.ToolStripStatusLabel9, Me.lblAdminProcess, Me.ToolStripStatusLabel8, Me.ToolStripStatusLabel7, Me.lblServices, Me.ToolStripStatusLabel11, Me.lblAdminServices, Me.ToolStripStatusLabel6, Me.ToolStripStatusLabel10, Me.lblServiceStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 436)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(755, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(29, 17)
        Me.lblStatus.Text = "N/A"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBar1.Visible = False
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(37, 17)
        Me.ToolStripStatusLabel1.Text = "Level:"
        '
        'lblLevel
        '
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(29, 17)
        Me.lblLevel.Text = "N/A"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel2.Text = "|"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(38, 17)
        Me.ToolStripStatusLabel3.Text = "Users:"
        '
        'lblUsersSeconds
        '
        Me.lblUsersSeconds.Name = "lblUsersSeconds"
        Me.lblUsersSeconds.Size = New System.Drawing.Size(13, 17)
        Me.lblUsersSeconds.Text = "0"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel4.Text = "|"
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(61, 17)
        Me.ToolStripStatusLabel5.Text = "Processes:"
        '
        'lblProcesses
        '
        Me.lblProcesses.Name = "lblProcesses"
        Me.lblProcesses.Size = New System.Drawing.Size(13, 17)
        Me.lblProcesses.Text = "0"
        '
        'ToolStripStatusLabel9
        '
        Me.ToolStripStatusLabel9.Name = "ToolStripStatusLabel9"
        Me.ToolStripStatusLabel9.Size = New System.Drawing.Size(12, 17)
        Me.ToolStripStatusLabel9.Text = "/"
        '
        'lblAdminProcess
        '
        Me.lblAdminProcess.Name = "lblAdminProcess"
        Me.lblAdminProcess.Size = New System.Drawing.Size(13, 17)
        Me.lblAdminProcess.Text = "0"
        '
        'ToolStripStatusLabel8
        '
        Me.ToolStripStatusLabel8.Name = "ToolStripStatusLabel8"
        Me.ToolStripStatusLabel8.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel8.Text = "|"
        '
        'ToolStripStatusLabel7
        '
        Me.ToolStripStatusLabel7.Name = "ToolStripStatusLabel7"
        Me.ToolStripStatusLabel7.Size = New System.Drawing.Size(49, 17)
        Me.ToolStripStatusLabel7.Text = "Services"
        '
        'lblServices
        '
        Me.lblServices.Name = "lblServices"
        Me.lblServices.Size = New System.Drawing.Size(13, 17)
        Me.lblServices.Text = "0"
        '
        'ToolStripStatusLabel11
        '
        Me.ToolStripStatusLabel11.Name = "ToolStripStatusLabel11"
        Me.ToolStripStatusLabel11.Size = New System.Drawing.Size(12, 17)
        Me.ToolStripStatusLabel11.Text = "/"
        '
        'lblAdminServices
        '
        Me.lblAdminServices.Name = "lblAdminServices"
        Me.lblAdminServices.Size = New System.Drawing.Size(13, 17)
        Me.lblAdminServices.Text = "0"
        '
        'ToolStripStatusLabel6
        '
        Me.ToolStripStatusLabel6.Name = "ToolStripStatusLabel6"
        Me.ToolStripStatusLabel6.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel6.Text = "|"
        '
        'ToolStripStatusLabel10
        '
        Me.ToolStripStatusLabel10.Name = "ToolStripStatusLabel10"
        Me.ToolStripStatusLabel10.Size = New System.Drawing.Size(82, 17)
        Me.ToolStripStatusLabel10.Text = "Service Status:"
        '
        'lblServiceStatus
        '
        Me.lblServiceStatus.Name = "lblServiceStatus"
        Me.lblServiceStatus.Size = New System.Drawing.Size(29, 17)
        Me.lblServiceStatus.Text = "N/A"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.UsersList)
        Me.TabControl1.Controls.Add(Me.ProcessesList)
        Me.TabControl1.Controls.Add(Me.ServicesList)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(0, 25)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(20, 6)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(755, 411)
        Me.TabControl1.TabIndex = 2
        '
        'UsersList
        '
        Me.UsersList.Controls.Add(Me.lstUsers)
        Me.UsersList.Controls.Add(Me.ToolStrip4)
        Me.UsersList.Location = New System.Drawing.Point(4, 31)
        Me.UsersList.Name = "UsersList"
        Me.UsersList.Size = New System.Drawing.Size(747, 376)
        Me.UsersList.TabIndex = 2
        Me.UsersList.Text = "Logged On Users List"
        Me.UsersList.UseVisualStyleBackColor = True
        '
        'ToolStrip4
        '
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdLoadList_Users, Me.cmdSaveUsers, Me.cmdLoadUsers, Me.lblListCountUsers, Me.ToolStripLabel1, Me.ToolStripSeparator3, Me.cmdStopTimerUsers, Me.cmdStartTimerUsers})
        Me.ToolStrip4.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip4.Name = "ToolStrip4"
        Me.ToolStrip4.Size = New System.Drawing.Size(747, 25)
        Me.ToolStrip4.TabIndex = 2
        Me.ToolStrip4.Text = "ToolStrip4"
        '
        'cmdLoadList_Users
        '
        Me.cmdLoadList_Users.Image = CType(resources.GetObject("cmdLoadList_Users.Image"), System.Drawing.Image)
        Me.cmdLoadList_Users.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdLoadList_Users.Name = "cmdLoadList_Users"
        Me.cmdLoadList_Users.Size = New System.Drawing.Size(66, 22)
        Me.cmdLoadList_Users.Text = "Refresh"
        '
        'cmdSaveUsers
        '
        Me.cmdSaveUsers.Image = CType(resources.GetObject("cmdSaveUsers.Image"), System.Drawing.Image)
        Me.cmdSaveUsers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSaveUsers.Name = "cmdSaveUsers"
        Me.cmdSaveUsers.Size = New System.Drawing.Size(51, 22)
        Me.cmdSaveUsers.Text = "Save"
        '
        'cmdLoadUsers
        '
        Me.cmdLoadUsers.Image = CType(resources.GetObject("cmdLoadUsers.Image"), System.Drawing.Image)
        Me.cmdLoadUsers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdLoadUsers.Name = "cmdLoadUsers"
        Me.cmdLoadUsers.Size = New System.Drawing.Size(53, 22)
        Me.cmdLoadUsers.Text = "Load"
        '
        'lblListCountUsers
        '
        Me.lblListCountUsers.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblListCountUsers.Name = "lblListCountUsers"
        Me.lblListCountUsers.Size = New System.Drawing.Size(13, 22)
        Me.lblListCountUsers.Text = "0"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(61, 22)
        Me.ToolStripLabel1.Text = "List Count"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'cmdStopTimerUsers
        '
        Me.cmdStopTimerUsers.Image = Global.AdminControl.My.Resources.Resources.TRFFC14
        Me.cmdStopTimerUsers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStopTimerUsers.Name = "cmdStopTimerUsers"
        Me.cmdStopTimerUsers.Size = New System.Drawing.Size(84, 22)
        Me.cmdStopTimerUsers.Text = "Stop Timer"
        '
        'cmdStartTimerUsers
        '
        Me.cmdStartTimerUsers.Image = Global.AdminControl.My.Resources.Resources.TRFFC10A
        Me.cmdStartTimerUsers.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStartTimerUsers.Name = "cmdStartTimerUsers"
        Me.cmdStartTimerUsers.Size = New System.Drawing.Size(84, 22)
        Me.cmdStartTimerUsers.Text = "Start Timer"
        '
        'lstUsers
        '
        Me.lstUsers.ContextMenuStrip = Me.rcUsers
        Me.lstUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstUsers.FullRowSelect = True
        Me.lstUsers.HideSelection = False
        Me.lstUsers.Location = New System.Drawing.Point(0, 25)
        Me.lstUsers.Name = "lstUsers"
        Me.lstUsers.Size = New System.Drawing.Size(747, 351)
        Me.lstUsers.TabIndex = 3
        Me.lstUsers.UseCompatibleStateImageBehavior = False
        '
        'rcUsers
        '
        Me.rcUsers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowRunningProcessesToolStripMenuItem, Me.ToolStripMenuItem2, Me.LogUserOffToolStripMenuItem, Me.ToolStripMenuItem4, Me.CancelToolStripMenuItem})
        Me.rcUsers.Name = "rcUsers"
        Me.rcUsers.Size = New System.Drawing.Size(206, 82)
        '
        'ShowRunningProcessesToolStripMenuItem
        '
        Me.ShowRunningProcessesToolStripMenuItem.Name = "ShowRunningProcessesToolStripMenuItem"
        Me.ShowRunningProcessesToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.ShowRunningProcessesToolStripMenuItem.Text = "Show Running Processes"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(202, 6)
        '
        'LogUserOffToolStripMenuItem
        '
        Me.LogUserOffToolStripMenuItem.Name = "LogUserOffToolStripMenuItem"
        Me.LogUserOffToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.LogUserOffToolStripMenuItem.Text = "Log User Off"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(202, 6)
        '
        'CancelToolStripMenuItem
        '
        Me.CancelToolStripMenuItem.Name = "CancelToolStripMenuItem"
        Me.CancelToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.CancelToolStripMenuItem.Text = "Cancel"
        '
        'ProcessesList
        '
        Me.ProcessesList.Controls.Add(Me.lstProcesses)
        Me.ProcessesList.Controls.Add(Me.ToolStrip1)
        Me.ProcessesList.Location = New System.Drawing.Point(4, 31)
        Me.ProcessesList.Name = "ProcessesList"
        Me.ProcessesList.Padding = New System.Windows.Forms.Padding(3)
        Me.ProcessesList.Size = New System.Drawing.Size(747, 376)
        Me.ProcessesList.TabIndex = 0
        Me.ProcessesList.Text = "Processes List"
        Me.ProcessesList.UseVisualStyleBackColor = True
        '
        'lstProcesses
        '
        Me.lstProcesses.ContextMenuStrip = Me.rcProcesses
        Me.lstProcesses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstProcesses.FullRowSelect = True
        Me.lstProcesses.HideSelection = False
        Me.lstProcesses.Location = New System.Drawing.Point(3, 28)
        Me.lstProcesses.Name = "lstProcesses"
        Me.lstProcesses.Size = New System.Drawing.Size(741, 345)
        Me.lstProcesses.TabIndex = 1
        Me.lstProcesses.UseCompatibleStateImageBehavior = False
        '
        'rcProcesses
        '
        Me.rcProcesses.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KillSelectedProcessesToolStripMenuItem, Me.ToolStripSeparator1, Me.ToolStripMenuItem3})
        Me.rcProcesses.Name = "rcProcesses"
        Me.rcProcesses.Size = New System.Drawing.Size(192, 54)
        '
        'KillSelectedProcessesToolStripMenuItem
        '
        Me.KillSelectedProcessesToolStripMenuItem.Name = "KillSelectedProcessesToolStripMenuItem"
        Me.KillSelectedProcessesToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.KillSelectedProcessesToolStripMenuItem.Text = "Kill Selected Processes"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(188, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(191, 22)
        Me.ToolStripMenuItem3.Text = "Cancel"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdRefreshProcesses, Me.cmdSaveProcesses, Me.cmdLoadProcesses, Me.lblListCountProcesses, Me.ToolStripLabel2, Me.ToolStripSeparator5, Me.cmdStopTimerProcesses, Me.cmdStartTimerProcesses})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 3)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(741, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'cmdRefreshProcesses
        '
        Me.cmdRefreshProcesses.Image = CType(resources.GetObject("cmdRefreshProcesses.Image"), System.Drawing.Image)
        Me.cmdRefreshProcesses.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdRefreshProcesses.Name = "cmdRefreshProcesses"
        Me.cmdRefreshProcesses.Size = New System.Drawing.Size(66, 22)
        Me.cmdRefreshProcesses.Text = "Refresh"
        '
        'cmdSaveProcesses
        '
        Me.cmdSaveProcesses.Image = CType(resources.GetObject("cmdSaveProcesses.Image"), System.Drawing.Image)
        Me.cmdSaveProcesses.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSaveProcesses.Name = "cmdSaveProcesses"
        Me.cmdSaveProcesses.Size = New System.Drawing.Size(51, 22)
        Me.cmdSaveProcesses.Text = "Save"
        '
        'cmdLoadProcesses
        '
        Me.cmdLoadProcesses.Image = CType(resources.GetObject("cmdLoadProcesses.Image"), System.Drawing.Image)
        Me.cmdLoadProcesses.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdLoadProcesses.Name = "cmdLoadProcesses"
        Me.cmdLoadProcesses.Size = New System.Drawing.Size(53, 22)
        Me.cmdLoadProcesses.Text = "Load"
        '
        'lblListCountProcesses
        '
        Me.lblListCountProcesses.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblListCountProcesses.Name = "lblListCountProcesses"
        Me.lblListCountProcesses.Size = New System.Drawing.Size(13, 22)
        Me.lblListCountProcesses.Text = "0"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(61, 22)
        Me.ToolStripLabel2.Text = "List Count"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'cmdStopTimerProcesses
        '
        Me.cmdStopTimerProcesses.Image = Global.AdminControl.My.Resources.Resources.TRFFC14
        Me.cmdStopTimerProcesses.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStopTimerProcesses.Name = "cmdStopTimerProcesses"
        Me.cmdStopTimerProcesses.Size = New System.Drawing.Size(84, 22)
        Me.cmdStopTimerProcesses.Text = "Stop Timer"
        '
        'cmdStartTimerProcesses
        '
        Me.cmdStartTimerProcesses.Image = Global.AdminControl.My.Resources.Resources.TRFFC10A
        Me.cmdStartTimerProcesses.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStartTimerProcesses.Name = "cmdStartTimerProcesses"
        Me.cmdStartTimerProcesses.Size = New System.Drawing.Size(84, 22)
        Me.cmdStartTimerProcesses.Text = "Start Timer"
        '
        'ServicesList
        '
        Me.ServicesList.Controls.Add(Me.lstServices)
        Me.ServicesList.Controls.Add(Me.ToolStrip2)
        Me.ServicesList.Location = New System.Drawing.Point(4, 31)
        Me.ServicesList.Name = "ServicesList"
        Me.ServicesList.Padding = New System.Windows.Forms.Padding(3)
        Me.ServicesList.Size = New System.Drawing.Size(747, 376)
        Me.ServicesList.TabIndex = 1
        Me.ServicesList.Text = "Services List"
        Me.ServicesList.UseVisualStyleBackColor = True
        '
        'lstServices
        '
        Me.lstServices.ContextMenuStrip = Me.rcServices
        Me.lstServices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstServices.FullRowSelect = True
        Me.lstServices.HideSelection = False
        Me.lstServices.Location = New System.Drawing.Point(3, 28)
        Me.lstServices.Name = "lstServices"
        Me.lstServices.Size = New System.Drawing.Size(741, 345)
        Me.lstServices.TabIndex = 2
        Me.lstServices.UseCompatibleStateImageBehavior = False
        '
        'rcServices
        '
        Me.rcServices.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartServiceToolStripMenuItem, Me.StopServiceToolStripMenuItem, Me.ToolStripSeparator2, Me.ToolStripMenuItem6})
        Me.rcServices.Name = "rcServices"
        Me.rcServices.Size = New System.Drawing.Size(136, 76)
        '
        'StartServiceToolStripMenuItem
        '
        Me.StartServiceToolStripMenuItem.Name = "StartServiceToolStripMenuItem"
        Me.StartServiceToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.StartServiceToolStripMenuItem.Text = "StartService"
        '
        'StopServiceToolStripMenuItem
        '
        Me.StopServiceToolStripMenuItem.Name = "StopServiceToolStripMenuItem"
        Me.StopServiceToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.StopServiceToolStripMenuItem.Text = "StopService"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(132, 6)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(135, 22)
        Me.ToolStripMenuItem6.Text = "Cancel"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdRefreshServices, Me.cmdSaveServices, Me.cmdLoadServices, Me.lblListCountServices, Me.ToolStripLabel4, Me.ToolStripSeparator4, Me.cmdStopTimerServices, Me.cmdStartTimerServices})
        Me.ToolStrip2.Location = New System.Drawing.Point(3, 3)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(741, 25)
        Me.ToolStrip2.TabIndex = 1
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'cmdRefreshServices
        '
        Me.cmdRefreshServices.Image = CType(resources.GetObject("cmdRefreshServices.Image"), System.Drawing.Image)
        Me.cmdRefreshServices.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdRefreshServices.Name = "cmdRefreshServices"
        Me.cmdRefreshServices.Size = New System.Drawing.Size(66, 22)
        Me.cmdRefreshServices.Text = "Refresh"
        '
        'cmdSaveServices
        '
        Me.cmdSaveServices.Image = CType(resources.GetObject("cmdSaveServices.Image"), System.Drawing.Image)
        Me.cmdSaveServices.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSaveServices.Name = "cmdSaveServices"
        Me.cmdSaveServices.Size = New System.Drawing.Size(51, 22)
        Me.cmdSaveServices.Text = "Save"
        '
        'cmdLoadServices
        '
        Me.cmdLoadServices.Image = CType(resources.GetObject("cmdLoadServices.Image"), System.Drawing.Image)
        Me.cmdLoadServices.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdLoadServices.Name = "cmdLoadServices"
        Me.cmdLoadServices.Size = New System.Drawing.Size(53, 22)
        Me.cmdLoadServices.Text = "Load"
        '
        'lblListCountServices
        '
        Me.lblListCountServices.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.lblListCountServices.Name = "lblListCountServices"
        Me.lblListCountServices.Size = New System.Drawing.Size(13, 22)
        Me.lblListCountServices.Text = "0"
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(61, 22)
        Me.ToolStripLabel4.Text = "List Count"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'cmdStopTimerServices
        '
        Me.cmdStopTimerServices.Image = Global.AdminControl.My.Resources.Resources.TRFFC14
        Me.cmdStopTimerServices.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStopTimerServices.Name = "cmdStopTimerServices"
        Me.cmdStopTimerServices.Size = New System.Drawing.Size(84, 22)
        Me.cmdStopTimerServices.Text = "Stop Timer"
        '
        'cmdStartTimerServices
        '
        Me.cmdStartTimerServices.Image = Global.AdminControl.My.Resources.Resources.TRFFC10A
        Me.cmdStartTimerServices.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStartTimerServices.Name = "cmdStartTimerServices"
        Me.cmdStartTimerServices.Size = New System.Drawing.Size(84, 22)
        Me.cmdStartTimerServices.Text = "Start Timer"
        '
        'TimerProcesses
        '
        Me.TimerProcesses.Enabled = True
        Me.TimerProcesses.Interval = 1000
        '
        'TimerServices
        '
        Me.TimerServices.Enabled = True
        Me.TimerServices.Interval = 1000
        '
        'TimerUsers
        '
        Me.TimerUsers.Enabled = True
        Me.TimerUsers.Interval = 1000
        '
        'TimerAdminProcess
        '
        Me.TimerAdminProcess.Enabled = True
        Me.TimerAdminProcess.Interval = 1000
        '
        'TimerAdminServices
        '
        Me.TimerAdminServices.Enabled = True
        Me.TimerAdminServices.Interval = 1000
        '
        'ToolStripMainForm
        '
        Me.ToolStripMainForm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdInstallService, Me.cmdRemoveService, Me.ToolStripSeparator7, Me.cmdStartService, Me.cmdStopService, Me.cmdUpdate})
        Me.ToolStripMainForm.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripMainForm.Name = "ToolStripMainForm"
        Me.ToolStripMainForm.Size = New System.Drawing.Size(755, 25)
        Me.ToolStripMainForm.TabIndex = 3
        Me.ToolStripMainForm.Text = "ToolStrip3"
        '
        'cmdInstallService
        '
        Me.cmdInstallService.Image = Global.AdminControl.My.Resources.Resources.WindowsService
        Me.cmdInstallService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdInstallService.Name = "cmdInstallService"
        Me.cmdInstallService.Size = New System.Drawing.Size(98, 22)
        Me.cmdInstallService.Text = "Install Service"
        '
        'cmdRemoveService
        '
        Me.cmdRemoveService.Image = Global.AdminControl.My.Resources.Resources.Delete
        Me.cmdRemoveService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdRemoveService.Name = "cmdRemoveService"
        Me.cmdRemoveService.Size = New System.Drawing.Size(110, 22)
        Me.cmdRemoveService.Text = "Remove Service"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'cmdStartService
        '
        Me.cmdStartService.Image = Global.AdminControl.My.Resources.Resources.TRFFC10A1
        Me.cmdStartService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStartService.Name = "cmdStartService"
        Me.cmdStartService.Size = New System.Drawing.Size(91, 22)
        Me.cmdStartService.Text = "Start Service"
        '
        'cmdStopService
        '
        Me.cmdStopService.Image = Global.AdminControl.My.Resources.Resources.TRFFC10C
        Me.cmdStopService.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdStopService.Name = "cmdStopService"
        Me.cmdStopService.Size = New System.Drawing.Size(91, 22)
        Me.cmdStopService.Text = "Stop Service"
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.cmdUpdate.Image = Global.AdminControl.My.Resources.Resources.Download2
        Me.cmdUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(65, 22)
        Me.cmdUpdate.Text = "Update"
        '
        'TimerService
        '
        Me.TimerService.Enabled = True
        Me.TimerService.Interval = 1000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(755, 458)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolStripMainForm)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.UsersList.ResumeLayout(False)
        Me.UsersList.PerformLayout()
        Me.ToolStrip4.ResumeLayout(False)
        Me.ToolStrip4.PerformLayout()
        Me.rcUsers.ResumeLayout(False)
        Me.ProcessesList.ResumeLayout(False)
        Me.ProcessesList.PerformLayout()
        Me.rcProcesses.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ServicesList.ResumeLayout(False)
        Me.ServicesList.PerformLayout()
        Me.rcServices.ResumeLayout(False)
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ToolStripMainForm.ResumeLayout(False)
        Me.ToolStripMainForm.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents ProcessesList As TabPage
    Friend WithEvents lstProcesses As ListView
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ServicesList As TabPage
    Friend WithEvents UsersList As TabPage
    Friend WithEvents cmdRefreshProcesses As ToolStripButton
    Friend WithEvents ProgressBar1 As ToolStripProgressBar
    Friend WithEvents lstUsers As ListView
    Friend WithEvents ToolStrip4 As ToolStrip
    Friend WithEvents cmdLoadList_Users As ToolStripButton
    Friend WithEvents lstServices As ListView
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents cmdRefreshServices As ToolStripButton
    Friend WithEvents cmdSaveProcesses As ToolStripButton
    Friend WithEvents cmdSaveServices As ToolStripButton
    Friend WithEvents cmdSaveUsers As ToolStripButton
    Friend WithEvents cmdLoadUsers As ToolStripButton
    Friend WithEvents cmdLoadServices As ToolStripButton
    Friend WithEvents cmdLoadProcesses As ToolStripButton
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents lblLevel As ToolStripStatusLabel
    Friend WithEvents TimerProcesses As Timer
    Friend WithEvents TimerServices As Timer
    Friend WithEvents TimerUsers As Timer
    Friend WithEvents ToolStripStatusLabel2 As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As ToolStripStatusLabel
    Friend WithEvents lblUsersSeconds As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As ToolStripStatusLabel
    Friend WithEvents lblProcesses As ToolStripStatusLabel
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel8 As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel7 As ToolStripStatusLabel
    Friend WithEvents lblServices As ToolStripStatusLabel
    Friend WithEvents rcUsers As ContextMenuStrip
    Friend WithEvents ShowRunningProcessesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents CancelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LogUserOffToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents lblListCountUsers As ToolStripLabel
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents lblListCountProcesses As ToolStripLabel
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents lblListCountServices As ToolStripLabel
    Friend WithEvents ToolStripLabel4 As ToolStripLabel
    Friend WithEvents rcServices As ContextMenuStrip
    Friend WithEvents StartServiceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StopServiceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents TimerAdminProcess As Timer
    Friend WithEvents ToolStripStatusLabel6 As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel9 As ToolStripStatusLabel
    Friend WithEvents lblAdminProcess As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel11 As ToolStripStatusLabel
    Friend WithEvents lblAdminServices As ToolStripStatusLabel
    Friend WithEvents TimerAdminServices As Timer
    Friend WithEvents rcProcesses As ContextMenuStrip
    Friend WithEvents KillSelectedProcessesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents cmdStopTimerUsers As ToolStripButton
    Friend WithEvents cmdStartTimerUsers As ToolStripButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents cmdStopTimerProcesses As ToolStripButton
    Friend WithEvents cmdStartTimerProcesses As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents cmdStopTimerServices As ToolStripButton
    Friend WithEvents cmdStartTimerServices As ToolStripButton
    Friend WithEvents ToolStripMainForm As ToolStrip
    Friend WithEvents cmdInstallService As ToolStripButton
    Friend WithEvents cmdRemoveService As ToolStripButton
    Friend WithEvents cmdStartService As ToolStripButton
    Friend WithEvents cmdStopService As ToolStripButton
    Friend WithEvents TimerService As Timer
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents cmdUpdate As ToolStripButton
    Friend WithEvents ToolStripStatusLabel10 As ToolStripStatusLabel
    Friend WithEvents lblServiceStatus As ToolStripStatusLabel
End Class
