Imports System.IO
Imports MyService
Imports Xunit

' modIni's rules, on the kernel32 stand-in that every part's INI files go through.
Public Class IniTests
    <Fact>
    Sub ReadIni_GivesTheDefaultForAMissingFileSectionOrKey()
        Dim sIni As String = Path.Combine(NewFolder(), "a.ini")
        Assert.Equal("none", modINI.ReadIni("Settings", "Key", "none", sIni))
        ' Key exists only under [Other], so lookups are per section and the next read still gives
        ' the default.
        File.WriteAllText(sIni, "[Other]" & vbCrLf & "Key=1" & vbCrLf & "[Settings]" & vbCrLf & "Else=2" & vbCrLf)
        Assert.Equal("none", modINI.ReadIni("Settings", "Key", "none", sIni))
        ' Lower-case section and key names still find [Settings] Else=2, so lookups ignore case.
        Assert.Equal("2", modINI.ReadIni("settings", "else", "none", sIni))
    End Sub

    <Fact>
    Sub WriteIni_MakesTheFileAndSectionThenAddsOrReplacesTheKey()
        Dim sIni As String = Path.Combine(NewFolder(), "a.ini")
        modINI.WriteIni("Settings", "Name", "first", sIni)
        modINI.WriteIni("Other", "Name", "other", sIni)
        modINI.WriteIni("Settings", "Path", "C:\Program Files\x.exe", sIni)
        ' The result shows how writes work. "name" replaces "Name" in place and keeps the new
        ' spelling. Path is added at the end of its own section, before [Other], not at the end of
        ' the file. Sections stay in the order they were made. The value with spaces and
        ' backslashes is stored as is.
        modINI.WriteIni("Settings", "name", "second", sIni)
        Assert.Equal("[Settings]" & vbCrLf & "name=second" & vbCrLf & "Path=C:\Program Files\x.exe" & vbCrLf &
                     "[Other]" & vbCrLf & "Name=other" & vbCrLf, File.ReadAllText(sIni))
        Assert.Equal("second", modINI.ReadIni("Settings", "Name", "", sIni))
        Assert.Equal("other", modINI.ReadIni("Other", "Name", "", sIni))
    End Sub
End Class
