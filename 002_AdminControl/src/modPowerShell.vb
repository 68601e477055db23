Imports System.IO

Module modPowerShell
    Private msModuleName As String = "modPowerShell"

    'Following routine takes one string and writes it to given file name
    Public Function WriteTextToFile(ByVal sText As String,
                                    ByVal sFile As String) As Boolean

        ' Any existing file is replaced, not appended to, so it holds only sText plus one line
        ' break. Failures are logged and give False, and callers run the file only on True.
        Dim bRet As Boolean = False

        Try
            Dim sfinfo As StreamWriter

            Dim f As New FileInfo(sFile)    ' Check if file exists and delete it
            If f.Exists = True Then f.Delete()
            f = Nothing

            sfinfo = File.CreateText(sFile)     ' Create new file and write our PowerShell script to it
            sfinfo.Write(sText & vbCrLf)
            sfinfo.Flush()
            sfinfo.Close()
            sfinfo = Nothing

            bRet = True
        Catch ex As Exception
            Call WriteToErrorLog(msModuleName, "WriteTextToFile", ex.Message, Erl)
            bRet = False
        End Try

        WriteTextToFile = bRet
    End Function

    'Set execution policy to RemoteSigned
    Public Sub PowerShellSetExecutionPolicy()
        Try
            Dim sText As String = "" 'Empty string for setting text
            sText += vbCrLf
            sText += "powershell Set-ExecutionPolicy RemoteSigned  | echo $shell.sendkeys(""Y"")" + vbCrLf

            Dim sBatFile As String = My.Application.Info.DirectoryPath + "\SetRight.bat"

            ' Shell is called with Wait set to True, so this returns only after the batch process
            ' exits.
            If WriteTextToFile(sText, sBatFile) Then Call Shell(sBatFile, AppWinStyle.NormalFocus, True)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SetExecutionPolicy", ex.Message, Erl)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a script that adds the account to SeServiceLogonRight, writes it to a .ps1 file and
    ''' runs it elevated. The text is returned even if writing or running fails. It is empty only if
    ''' building it throws.
    ''' </summary>
    Public Function AllowLogOnAsServiceText(ByVal sUserName As String) As String
        Dim sRet As String = ""
        Try
            Dim sText As String = "" 'Empty string for setting text
            sText += vbCrLf
            ' The script makes no change and exits when no account is given. It exits with -1 when
            ' the name does not translate to a SID.
            sText += "param($accountToAdd)" + vbCrLf
            sText += "" + vbCrLf
            sText += "if( [string]::IsNullOrEmpty($accountToAdd) ) {" + vbCrLf
            sText += vbTab + "Write-Host ""no account specified""" + vbCrLf
            sText += vbTab + "exit" + vbCrLf
            sText += "}" + vbCrLf
            sText += "" + vbCrLf
            sText += "$sidstr = $null" + vbCrLf
            sText += "try {" + vbCrLf
            sText += vbTab + "$ntprincipal = new-object System.Security.Principal.NTAccount ""$accountToAdd""" + vbCrLf
            sText += vbTab + "$sid = $ntprincipal.Translate([System.Security.Principal.SecurityIdentifier])" + vbCrLf
            sText += vbTab + "$sidstr = $sid.Value.ToString()" + vbCrLf
            sText += "} catch {" + vbCrLf
            sText += vbTab + "$sidstr = $null" + vbCrLf
            sText += "}" + vbCrLf
            sText += "" + vbCrLf
            sText += "Write-Host ""Account: $($accountToAdd)"" -ForegroundColor DarkCyan" + vbCrLf
            sText += "" + vbCrLf
            sText += "if( [string]::IsNullOrEmpty($sidstr) ) {" + vbCrLf
            sText += vbTab + "Write-Host ""Account not found!"" -ForegroundColor Red" + vbCrLf
            sText += vbTab + "exit -1" + vbCrLf
            sText += "}" + vbCrLf
            sText += "" + vbCrLf
            sText += "Write-Host ""Account SID: $($sidstr)"" -ForegroundColor DarkCyan" + vbCrLf
            sText += "" + vbCrLf
            sText += "$tmp = [System.IO.Path]::GetTempFileName()" + vbCrLf
            sText += "" + vbCrLf
            sText += "Write-Host ""Export current Local Security Policy"" -ForegroundColor DarkCyan" + vbCrLf
            ' The export holds the whole local policy, but only the SeServiceLogonRight line is
            ' read from it.
            sText += "secedit.exe /export /cfg ""$($tmp)"" " + vbCrLf
            sText += "" + vbCrLf
            sText += "$c = Get-Content -Path $tmp " + vbCrLf
            sText += "" + vbCrLf
            sText += "$currentSetting = """" " + vbCrLf
            sText += "" + vbCrLf
            sText += "foreach($s in $c) {" + vbCrLf
            sText += vbTab + "if( $s -like ""SeServiceLogonRight*"") {" + vbCrLf
            ' For example, "SeServiceLogonRight = *S-1-5-19,*S-1-5-20" gives
            ' "*S-1-5-19,*S-1-5-20".
            sText += vbTab + vbTab + "$x = $s.split(""="",[System.StringSplitOptions]::RemoveEmptyEntries)" + vbCrLf
            sText += vbTab + vbTab + "$currentSetting = $x[1].Trim()" + vbCrLf
            sText += vbTab + "}" + vbCrLf
            sText += "}" + vbCrLf
            sText += "" + vbCrLf
            sText += "if( $currentSetting -notlike ""*$($sidstr)*"" ) {" + vbCrLf
            sText += vbTab + "Write-Host ""Modify Setting """"Logon as a Service"""""" -ForegroundColor DarkCyan" + vbCrLf
            sText += vbTab + "" + vbCrLf
            ' Entries use the *SID form. The new SID goes first and existing entries are kept.
            sText += vbTab + "if( [string]::IsNullOrEmpty($currentSetting) ) {" + vbCrLf
            sText += vbTab + vbTab + "$currentSetting = ""*$($sidstr)""" + vbCrLf
            sText += vbTab + "} else {" + vbCrLf
            sText += vbTab + vbTab + "$currentSetting = ""*$($sidstr),$($currentSetting)""" + vbCrLf
            sText += vbTab + "}" + vbCrLf
            sText += vbTab + "" + vbCrLf
            sText += vbTab + "Write-Host ""$currentSetting""" + vbCrLf
            sText += vbTab + "" + vbCrLf
            ' The here-string body and its closing "@ start at column 0 because PowerShell
            ' requires the terminator at the start of a line.
            sText += vbTab + "$outfile = @""" + vbCrLf
            sText += "[Unicode]" + vbCrLf
            sText += "Unicode=yes" + vbCrLf
            sText += "[Version]" + vbCrLf
            ' The backticks stop PowerShell from expanding $CHICAGO as a variable inside the
            ' here-string.
            sText += "signature=""`$CHICAGO`$""" + vbCrLf
            sText += "Revision=1" + vbCrLf
            sText += "[Privilege Rights]" + vbCrLf
            sText += "SeServiceLogonRight = $($currentSetting)" + vbCrLf
            sText += """@" + vbCrLf
            sText += "" + vbCrLf
            sText += vbTab + "$tmp2 = [System.IO.Path]::GetTempFileName()" + vbCrLf
            sText += vbTab + "" + vbCrLf
            sText += vbTab + "" + vbCrLf
            sText += vbTab + "Write-Host ""Import new settings to Local Security Policy"" -ForegroundColor DarkCyan" + vbCrLf
            ' The file is saved as Unicode to match the Unicode=yes header.
            sText += vbTab + "$outfile | Set-Content -Path $tmp2 -Encoding Unicode -Force" + vbCrLf
            sText += "" + vbCrLf
            sText += vbTab + "#notepad.exe $tmp2" + vbCrLf
            ' The relative secedit.sdb path resolves against the current location, which is set to
            ' the temp folder and restored in finally. /areas USER_RIGHTS limits the import to
            ' user rights.
            sText += vbTab + "Push-Location (Split-Path $tmp2)" + vbCrLf
            sText += vbTab + "" + vbCrLf
            sText += vbTab + "try {" + vbCrLf
            sText += vbTab + vbTab + "secedit.exe /configure /db ""secedit.sdb"" /cfg ""$($tmp2)"" /areas USER_RIGHTS " + vbCrLf
            sText += vbTab + vbTab + "#write-host ""secedit.exe /configure /db ""secedit.sdb"" /cfg ""$($tmp2)"" /areas USER_RIGHTS """ + vbCrLf
            sText += vbTab + "} finally {" + vbTab + vbCrLf
            sText += vbTab + vbTab + "Pop-Location" + vbCrLf
            sText += vbTab + "}" + vbCrLf
            sText += "} else {" + vbCrLf
            sText += vbTab + "Write-Host ""NO ACTIONS REQUIRED! Account already in """"Logon as a Service"""""" -ForegroundColor DarkCyan" + vbCrLf
            sText += "}" + vbCrLf
            sText += "" + vbCrLf
            sText += "Write-Host ""Done."" -ForegroundColor DarkCyan" + vbCrLf
            sText += "" + vbCrLf

            sRet = sText    ' Return text to calling program

            ' Write the text to a powershell file
            ' Double quote our path if it contains spaces
            ' Run Powershell in PowerShell interactive window
            Call MakeMyTempFolder()
            ' The script that runs elevated goes in this user's own temp folder, which other
            ' users can't write to, not in the shared folder that MakeMyTempFolder makes.
            Dim sFile As String = Path.Combine(Path.GetTempPath(), "AllowLAS.ps1")

            If WriteTextToFile(sText, sFile) Then
                Dim sArgs As String
                ' Quoting keeps a user name with spaces or quotes as the single value of
                ' param($accountToAdd).
                sArgs = "-File " + DoubleQuoteMyPath(sFile) + " " + QuoteArgument(sUserName)   ' Double-quote our file path if necessary plus parameters
                Dim sPath As String = "C:\Windows\System32\WindowsPowerShell\v1.0\powershell.exe"  ' Executable command to run

                ' If powershell.exe is not at this fixed path, nothing runs and nothing is logged.
                If System.IO.File.Exists(sPath) = True Then
                    ' Passing False makes this wait for the elevated script to finish.
                    Call RunThisElevated(sPath, sArgs, False) ' Run our executable with given parameters
                End If
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LogOnAsServiceText", ex.Message, Erl)
        End Try

        Return sRet
    End Function

    Sub RunThisElevated(ByVal sPath As String,
                        ByVal sArguments As String,
                        Optional ByVal bCloseMainForm As Boolean = False,
                        Optional bHide As Boolean = False)

        ' Run the passed process elevated. Provide path and command parameters as sPath and sArguments

        Try
            ' UseShellExecute must be True for the runas verb to show the elevation prompt. If the
            ' user declines, Process.Start throws and the call ends silently.
            Dim startInfo As New ProcessStartInfo()
            With startInfo
                .FileName = sPath
                .Arguments = sArguments
                .UseShellExecute = True
                .WorkingDirectory = Environment.CurrentDirectory
                If bHide Then .WindowStyle = ProcessWindowStyle.Hidden
                .Verb = "runas" ' This is what actually runs the command as an administrator, the rest just sets up the startinfo variables.
            End With

            Dim oProcess As Process = Process.Start(startInfo)
            ' End stops this process at once without waiting for the started one.
            If bCloseMainForm = True Then
                End  ' Just exit this application and force the new one to start on its own
            Else
                oProcess.WaitForExit()
            End If
        Catch ex As Exception
            ' Thrown if we fail to elevate
        End Try
    End Sub

    ' Puts double quotes around a path that holds a space, so it stays one argument
    Public Function DoubleQuoteMyPath(ByVal sPath As String) As String
        If sPath.Contains(" ") Then Return """" & sPath & """"
        Return sPath
    End Function

    ' Quote a single command-line argument so it reaches the script as one literal value
    Public Function QuoteArgument(ByVal sArg As String) As String
        ' Follows Windows argument parsing. Backslashes are literal unless they precede a quote.
        ' Before an embedded quote, n backslashes become 2n+1. Before the closing quote they
        ' become 2n. So a\"b becomes "a\\\"b", dir\ becomes "dir\\", and Nothing becomes "".
        If sArg Is Nothing Then sArg = ""
        Dim sb As New System.Text.StringBuilder("""")
        Dim iSlashes As Integer = 0
        For Each c As Char In sArg
            If c = "\"c Then
                iSlashes += 1
                Continue For
            End If
            If c = """"c Then
                sb.Append("\"c, iSlashes * 2 + 1)
            Else
                sb.Append("\"c, iSlashes)
            End If
            iSlashes = 0
            sb.Append(c)
        Next
        sb.Append("\"c, iSlashes * 2)
        sb.Append(""""c)
        Return sb.ToString()
    End Function

    ' Make a folder named c:\zaldatia\temp for engineers to use
    Private Sub MakeMyTempFolder()
        Try
            ' CreateDirectory does nothing when the folder already exists.
            IO.Directory.CreateDirectory("c:\zaldatia\temp")
        Catch ex As Exception
        End Try
    End Sub
End Module
