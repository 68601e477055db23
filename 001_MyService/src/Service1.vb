<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Service1
    Inherits System.ServiceProcess.ServiceBase

    'UserService overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ServicesToRun = New System.ServiceProcess.ServiceBase() {New Service1}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the service Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the service Designer
    ' It can be modified using the service Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Timer1 = New System.Timers.Timer()
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 10000.0R
        '
        'Service1
        '
        Me.ServiceName = "Service1"
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Friend WithEvents Timer1 As System.Timers.Timer

  Private myProcess As New Process
  Private msModuleName As String = "Service1"
  Private ResetTimeHour As Integer = 0
  Private ResetTimeMinutes As Integer = 0
  Private ResetTimeSeconds As Integer = 0

  Protected Overrides Sub OnStart(ByVal args() As String)
    Try
      System.Diagnostics.Process.GetCurrentProcess.PriorityClass = ProcessPriorityClass.BelowNormal

      ResetTimeHour = moProgram.GetRandomNumber(21, 23)
      ResetTimeMinutes = moProgram.GetRandomNumber(0, 60)
      ResetTimeSeconds = moProgram.GetRandomNumber(0, 60)

      ' Timer1_Elapsed rereads these keys on every tick, so editing the file changes the reset
      ' time without restarting the service.
      writeIni("Settings", "ResetTimeHour", ResetTimeHour)
      writeIni("Settings", "ResetTimeMinutes", ResetTimeMinutes)
      writeIni("Settings", "ResetTimeSeconds", ResetTimeSeconds)

      StartMyProcess()
      ' iTimerinterval is in seconds here and in the window check in Timer1_Elapsed; both must
      ' keep the same unit.
      Timer1.Interval = moProgram.iTimerinterval * 1000
      Timer1.Start()
    Catch ex As Exception
      WriteToErrorLog(msModuleName, "OnStart", ex.Message, Erl)
    End Try
  End Sub

  Private Sub StartMyProcess()
    Try
10:   Dim sExeToLoad As String = ReadIni("Settings", "ExeToLoad", "Enter_Full_Path_Of_EXE_Here")

20:   writeIni("Settings", "ExeToLoad", sExeToLoad)

30:   Dim pInfo As New ProcessStartInfo

40:   pInfo.FileName = sExeToLoad

50:   pInfo.Arguments = ""

60:   pInfo.WindowStyle = ProcessWindowStyle.Normal

70:   myProcess = Process.Start(pInfo)

      myProcess.PriorityClass = ProcessPriorityClass.BelowNormal

    Catch ex As Exception
      WriteToErrorLog(msModuleName, "StartMyProcess", ex.Message, Erl)
    End Try
  End Sub

  Protected Overrides Sub OnStop()
    ' Don't bother handling errors here, we're shutting down
    Try
      Timer1.Stop()
      ' Kill throws if the program has already exited; the empty Catch ignores that.
      myProcess.Kill()
    Catch ex As Exception

    End Try
  End Sub

  Private Sub Timer1_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer1.Elapsed
    Try
      ResetTimeHour = MakeZeroIfNull(ReadIni("Settings", "ResetTimeHour", ResetTimeHour), "")
      ResetTimeMinutes = MakeZeroIfNull(ReadIni("Settings", "ResetTimeMinutes", ResetTimeMinutes), "")
      ResetTimeSeconds = MakeZeroIfNull(ReadIni("Settings", "ResetTimeSeconds", ResetTimeSeconds), "")

      Dim ResetTime As Date
      ' Midnight today plus the configured hour, minutes and seconds.
      ResetTime = Now.Date
      ResetTime = DateAdd(DateInterval.Hour, ResetTimeHour, ResetTime)
      ResetTime = DateAdd(DateInterval.Minute, ResetTimeMinutes, ResetTime)
      ResetTime = DateAdd(DateInterval.Second, ResetTimeSeconds, ResetTime)

      ' The exited check below runs on every tick; the daily restart only after today's reset time.
      If ResetTime.TimeOfDay < Now.TimeOfDay AndAlso DateDiff(DateInterval.Second, ResetTime, Now) < moProgram.iTimerinterval Then
        ' Restart only on the first tick that falls within one timer interval after the reset
        ' time, so it happens once a day. Example: reset 22:30:00, interval 10 s; a tick at
        ' 22:30:07 restarts (7 < 10), the tick at 22:30:17 does not. A program that has already
        ' exited is only started again.
          If Not myProcess.HasExited Then myProcess.Kill()
          Wait(5)
          myProcess.Start()
        Else
          If myProcess.HasExited Then
            WriteToErrorLog(msModuleName, "Timer1_Elapsed", "myProcess.HasExited", 0)
            If sAutoRestartService = "Yes" Then
              WriteToErrorLog(msModuleName, "Timer1_Elapsed", "Trying to ReStart", 0)
              myProcess.Start()
            Else
              WriteToErrorLog(msModuleName, "Timer1_Elapsed", "NOT Trying to ReStart: [" + sAutoRestartService + "]", 0)
            End If
          End If
      End If

    Catch ex As Exception
      WriteToErrorLog(msModuleName, "Timer1_Elapsed", ex.Message, Erl)
    End Try
  End Sub

End Class
