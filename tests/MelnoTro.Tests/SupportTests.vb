'the rules of the support code that Import and the release notes rest on
Public Class SupportTests

    <Fact>
    Public Sub OverrideBlank_GivesTheDefaultForBlankOrNullAndKeepsAnythingElse()
        Dim u As New Utilities
        ' The blank value is compared as text, so both "" and DBNull give the default 0, and
        ' Nothing with every default gives "".
        Assert.Equal(0, u.OverrideBlank("", 0, ""))
        Assert.Equal(0, u.OverrideBlank(DBNull.Value, 0, ""))
        Assert.Equal("", u.OverrideBlank(Nothing))
        Assert.Equal("none", u.OverrideBlank("-", "none", "-"))
        ' Any value other than the blank one comes back unchanged, so "7" stays a string.
        Assert.Equal("7", u.OverrideBlank("7", 0, ""))
    End Sub

    <Fact>
    Public Sub BuildReleaseNotes_SaysWhenAReleaseHasNoFiles()
        Dim oSettings As Config = CleanSettings()
        Dim oRelease As New Release(oSettings, Folder)
        AddRelease(oRelease.ReleaseDataSet, 3, "2026.03")
        oRelease.ReleaseKey = 3
        oRelease.BuildReleaseNotes()
        ' Priority 1 and the description "Release 2026.03" are the values AddRelease writes.
        Assert.Equal("Release 2026.03, priority 1" & vbNewLine & vbNewLine & "Release 2026.03" & vbNewLine & vbNewLine & "This release has no files." & vbNewLine, oRelease.msReleaseNotes)
    End Sub

End Class
