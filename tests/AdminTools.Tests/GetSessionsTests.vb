Imports Xunit

' GetSessions prints what query.exe prints for "session", through RunMyProcessAndReturnText.
Public Class GetSessionsTests
    <Fact>
    Sub RunMyProcessAndReturnText_ReturnsWhatTheProgramPrints_AndFalseWhenItIsMissing()
        Dim sFolder As String = NewFolder()
        ' The script echoes its first argument, so the expected text proves that "session" was
        ' passed through as the argument.
        Dim sQuery As String = NewScript(sFolder, "query.exe", "echo ""SESSIONNAME for $1""")
        Dim sText As String = ""
        Assert.True(GetSessions.Program.RunMyProcessAndReturnText(sQuery, "session", sText))
        Assert.Equal("SESSIONNAME for session" & vbLf, sText)
        ' A path with no file behind it makes the call return False instead of throwing.
        Assert.False(GetSessions.Program.RunMyProcessAndReturnText(sFolder & "/missing.exe", "session", sText))
    End Sub
End Class
