Imports System.Security.Cryptography
Imports System.ServiceProcess

Module modProgram
    Private msModuleName As String = "modProgram"
    ' The key of the passwords kept in MyService.ini and Settings.ini
    Private Const msPasswordKey As String = "InstallService.Password"
    Private ReadOnly mbPasswordSalt As Byte() = Text.Encoding.UTF8.GetBytes("MyService.ini")

    ' The state as text, "Start Pending" for StartPending
    Function ReturnServiceStatusText(ByVal eStatus As ServiceControllerStatus) As String
        Return Text.RegularExpressions.Regex.Replace(eStatus.ToString, "(?<=[a-z])(?=[A-Z])", " ")
    End Function

    ' Shows the typed password, or hides it again
    Sub ShowHidePassword(ByVal txtPassword As TextBox)
        If txtPassword.PasswordChar = ChrW(0) Then
            txtPassword.PasswordChar = "*"c
        Else
            txtPassword.PasswordChar = ChrW(0)
        End If
    End Sub

    ' Lets the user pick a file matching sPattern (such as "*.exe"), starting from sFileName; True when
    ' one was picked, its path then in txtPath
    Function BrowseMeAFile(ByVal oDialog As OpenFileDialog, ByVal txtPath As TextBox, ByVal sPattern As String, ByVal sFileName As String) As Boolean
        BrowseMeAFile = False
        Try
            oDialog.Filter = sPattern & "|" & sPattern
            oDialog.FileName = sFileName
            If oDialog.ShowDialog() = DialogResult.OK Then
                txtPath.Text = oDialog.FileName
                BrowseMeAFile = True
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "BrowseMeAFile", ex.Message, Erl())
        End Try
    End Function

    ' Starts a program. With bWaitForExit it waits, at most TimeOutInSeconds unless that is 0, and
    ' returns what the program printed in sTextReturned. bHide hides its window. True when it started.
    Function RunMyProcess(ByVal sProcToRun As String, ByVal sArgument As String, ByVal bWaitForExit As Boolean, ByVal bHide As Boolean, ByRef sTextReturned As String, ByVal TimeOutInSeconds As Integer) As Boolean
        RunMyProcess = False
        Try
            Dim oProcessInfo As New ProcessStartInfo(sProcToRun, sArgument)
            oProcessInfo.UseShellExecute = Not bWaitForExit
            oProcessInfo.RedirectStandardOutput = bWaitForExit
            If bHide Then oProcessInfo.WindowStyle = ProcessWindowStyle.Hidden

            Dim oProcess As Process = Process.Start(oProcessInfo)
            If bWaitForExit Then
                sTextReturned = oProcess.StandardOutput.ReadToEnd()
                If TimeOutInSeconds > 0 Then oProcess.WaitForExit(TimeOutInSeconds * 1000) Else oProcess.WaitForExit()
            End If
            RunMyProcess = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "RunMyProcess", ex.Message, Erl())
        End Try
    End Function

    Private Function PasswordCipher() As Aes
        Dim oCipher As Aes = Aes.Create()
        Using oKey As New Rfc2898DeriveBytes(msPasswordKey, mbPasswordSalt, 1000)
            oCipher.Key = oKey.GetBytes(32)
            oCipher.IV = oKey.GetBytes(16)
        End Using
        Return oCipher
    End Function

    ' The password encrypted as Base64 text; "" stays ""
    Function EncryptString(ByVal sText As String) As String
        If sText = "" Then Return ""
        Using oCipher As Aes = PasswordCipher()
            Dim bText As Byte() = Text.Encoding.UTF8.GetBytes(sText)
            Return Convert.ToBase64String(oCipher.CreateEncryptor().TransformFinalBlock(bText, 0, bText.Length))
        End Using
    End Function

    ' The password that EncryptString encrypted; "" for "" or for text it did not make
    Function DecryptString(ByVal sText As String) As String
        DecryptString = ""
        If sText = "" Then Exit Function
        Try
            Using oCipher As Aes = PasswordCipher()
                Dim bText As Byte() = Convert.FromBase64String(sText)
                DecryptString = Text.Encoding.UTF8.GetString(oCipher.CreateDecryptor().TransformFinalBlock(bText, 0, bText.Length))
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "DecryptString", ex.Message, Erl())
        End Try
    End Function
End Module
