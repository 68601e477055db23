Imports System.IO
Imports System.Reflection
Imports MyService
Imports Xunit

' Service1 as mono-service runs it (OnStart, Timer1's ticks, OnStop), on MyService.ini.
<Collection("Program folder")>
Public Class MyServiceTests
    ''' <summary>
    ''' TestService calls Service1's protected OnStart and OnStop. It reaches the private
    ''' Timer1_Elapsed handler and myProcess field through reflection, so the tests can drive the
    ''' service without a service host.
    ''' </summary>
    Private Class TestService
        Inherits Service1

        Sub StartIt()
            OnStart(Nothing)
            ' Stopping the timer leaves Tick as the only thing that runs the periodic check.
            Timer1.Stop()   ' the test ticks by hand
        End Sub

        Sub StartItAndWait(fStarted As Func(Of Boolean))
            StartIt()
            Assert.True(WaitFor(fStarted))
        End Sub

        Sub StopIt()
            OnStop()
        End Sub

        ' Ends the program whatever the test did; OnStop may run twice.
        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Using calls Dispose even after a failed assertion, so the started program is still
            ' ended.
            OnStop()
            MyBase.Dispose(disposing)
        End Sub

        Sub Tick()
            ' The handler gets Nothing for both sender and event arguments.
            GetType(Service1).GetMethod("Timer1_Elapsed", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Me, {Nothing, Nothing})
        End Sub

        ReadOnly Property Program As Process
            Get
                ' myProcess is the program the service started. After a restart it holds a new
                ' process, which the tests detect through its Id.
                Return GetType(Service1).GetField("myProcess", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Me)
            End Get
        End Property
    End Class

    Private ReadOnly msIni As String
    Private ReadOnly msLog As String

    Sub New()
        ' The value is unused; reading it first ensures modINI.msIniFileName is set before msIni
        ' copies it.
        Dim iInterval As Integer = moProgram.iTimerinterval   ' points modINI at MyService.ini
        msIni = modINI.msIniFileName
        Dim sFolder As String = NewFolder()
        msLog = Path.Combine(sFolder, "started.log")
        Dim sScript As String = NewScript(sFolder, "prog.sh", "echo $$ >> " & msLog & vbLf & "exec sleep 600")
        ' Each test starts with only ExeToLoad set, so OnStart has to write the other settings
        ' itself.
        File.WriteAllText(msIni, "[Settings]" & vbCrLf & "ExeToLoad=" & sScript & vbCrLf)
    End Sub

    Private Function Starts() As Integer
        Return If(File.Exists(msLog), File.ReadAllLines(msLog).Length, 0)
    End Function

    Private Sub SetResetTime(dTime As Date)
        ' The reset time is kept as three separate keys for hour, minute and second.
        modINI.WriteIni("Settings", "ResetTimeHour", dTime.Hour, msIni)
        modINI.WriteIni("Settings", "ResetTimeMinutes", dTime.Minute, msIni)
        modINI.WriteIni("Settings", "ResetTimeSeconds", dTime.Second, msIni)
    End Sub

    <Fact>
    Sub Start_WritesAResetTimeInTheEveningAndStartsTheProgram()
        Using svc As New TestService
            svc.StartItAndWait(Function() Starts() = 1)
            Dim sText As String = File.ReadAllText(msIni)
            ' With no reset time set, OnStart writes an evening one with the hour 21 or 22. It
            ' also sets the timer to tick every 10 seconds.
            Assert.Matches("ResetTimeHour=2[12]\r\n", sText)
            Assert.Matches("ResetTimeMinutes=[1-5]?[0-9]\r\n", sText)
            Assert.Matches("ResetTimeSeconds=[1-5]?[0-9]\r\n", sText)
            Assert.Equal(10000.0, svc.Timer1.Interval)
        End Using
    End Sub

    <Fact>
    Sub Start_WritesThePlaceholderWhenNoProgramIsNamed()
        ' With no ExeToLoad key, OnStart writes a placeholder path instead of starting a program.
        File.WriteAllText(msIni, "[Settings]" & vbCrLf)
        Using svc As New TestService
            svc.StartIt()
            Assert.Contains("ExeToLoad=Enter_Full_Path_Of_EXE_Here", File.ReadAllText(msIni))
        End Using
    End Sub

    <Fact>
    Sub Tick_RestartsTheProgramOnceJustAfterTheResetTime()
        Using svc As New TestService
            svc.StartItAndWait(Function() Starts() = 1)
            Dim iFirst As Integer = svc.Program.Id
            ' A reset time a minute past does not restart the program. Two seconds past does, so
            ' only a tick shortly after the reset time restarts it.
            SetResetTime(Now.AddMinutes(-1))
            svc.Tick()
            Assert.Equal(iFirst, svc.Program.Id)

            SetResetTime(Now.AddSeconds(-2))
            svc.Tick()
            Assert.True(WaitFor(Function() Starts() = 2))
            Assert.NotEqual(iFirst, svc.Program.Id)
            Assert.False(svc.Program.HasExited)
        End Using
    End Sub

    <Fact>
    Sub Tick_RestartsAnExitedProgramBeforeTheResetTime_UnlessAutoRestartIsNo()
        Using svc As New TestService
            svc.StartItAndWait(Function() Starts() = 1)
            ' The reset time is half an hour ahead, so any restart here comes only from the
            ' program having exited.
            SetResetTime(Now.AddMinutes(30))
            svc.Program.Kill()
            svc.Program.WaitForExit()
            svc.Tick()
            Assert.True(WaitFor(Function() Starts() = 2))
            Assert.False(svc.Program.HasExited)

            ' With AutoRestartService=No, an exited program stays down. The one-second sleep gives
            ' a wrong restart time to show up in the log.
            modINI.WriteIni("Settings", "AutoRestartService", "No", msIni)
            svc.Program.Kill()
            svc.Program.WaitForExit()
            svc.Tick()
            Threading.Thread.Sleep(1000)
            Assert.Equal(2, Starts())
            Assert.True(svc.Program.HasExited)
        End Using
    End Sub

    <Fact>
    Sub Stop_EndsTheProgram()
        Using svc As New TestService
            svc.StartIt()
            Dim oProgram As Process = svc.Program
            svc.StopIt()
            ' OnStop must end the child program, which the earlier reference to it confirms.
            Assert.True(oProgram.WaitForExit(5000))
        End Using
    End Sub
End Class
