Imports System.IO

' A fresh folder for one test, and executable scripts in it.
Module TestFiles
    Function NewFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "AdminToolsTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    Function NewScript(sFolder As String, sName As String, sBody As String) As String
        Dim sPath As String = Path.Combine(sFolder, sName)
        File.WriteAllText(sPath, "#!/bin/sh" & vbLf & sBody & vbLf)
        Process.Start("chmod", "+x " & sPath).WaitForExit()
        Return sPath
    End Function

    ' Waits up to iSeconds for bCheck to become True.
    Function WaitFor(bCheck As Func(Of Boolean), Optional iSeconds As Integer = 15) As Boolean
        Dim dEnd As Date = Now.AddSeconds(iSeconds)
        Do Until bCheck()
            If Now > dEnd Then Return False
            Threading.Thread.Sleep(200)
        Loop
        Return True
    End Function
End Module
