'the window's jobs, run through its own handlers as the program joins them
Public Class ReleasesTests

    ''' <summary>
    ''' Reads the notes from the first control on the first tab, so it depends on the window keeping
    ''' that layout.
    ''' </summary>
    Private Function NotesOf(ByVal frm As Releases) As String
        Return frm.TabPage1.Controls(0).Text
    End Function

    ''' <summary>
    ''' Writes the set where Release loads it from: Releases.xml in the test's program folder, which
    ''' CleanSettings has emptied.
    ''' </summary>
    Private Sub Seed(ByVal ds As Data)
        ds.WriteXml(Path.Combine(Folder, "Releases.xml"))
    End Sub

    <Fact>
    Public Sub Start_ListsReleasesNewestFirstWithNotesLogAndInstallForUninstalledOnly()
        ' Release 1 is installed and has a log; release 2 is not installed and has one DB file, so
        ' both states of the install button can be checked.
        Dim oSettings As Config = CleanSettings()
        Dim ds As New Data
        AddRelease(ds, 1, "2026.01", True)
        ds.Release.Rows(0)("LogText") = "installed before"
        AddRelease(ds, 2, "2026.02")
        AddFile(ds, 21, 2, "schema.sql", 1, "select 1;")
        Seed(ds)

        Dim frm As Releases = Open(oSettings)
        Assert.Equal("Releases and Installation Log for DEMO", frm.Text)
        ' Item(0, 1) is row 0, column 1. Release 2 there shows the newest release first, with its
        ' ReleaseID in the second column.
        Assert.Equal("2026.02", frm.dgRelease.Item(0, 1))
        Assert.Contains("1. schema.sql (DB)", NotesOf(frm))
        Assert.True(frm.cmdInstall.Enabled)

        ' Moving the current row to the installed release must change the notes and the log, and
        ' turn the install button off.
        frm.dgRelease.CurrentRowIndex = 1
        Assert.Contains("Release 2026.01", NotesOf(frm))
        Assert.Equal("installed before", frm.txtLogText.Text)
        Assert.False(frm.cmdInstall.Enabled)
        frm.Close()
    End Sub

    <Fact>
    Public Sub Start_WithNoReleasesFileListsNothingAndInstallsNothing()
        Dim frm As Releases = Open(CleanSettings())
        ' With no Releases.xml the view has no rows, and with nothing selected there is nothing to
        ' install.
        Assert.Equal(0, CType(frm.dgRelease.DataSource, DataView).Count)
        Assert.False(frm.cmdInstall.Enabled)
        frm.Close()
    End Sub

    'clearing is saved by closing the window, and the program opens it again
    <Fact>
    Public Sub ClearDateInstalled_ReopensTheWindowShowingTheReleaseNotInstalled()
        Dim oSettings As Config = CleanSettings()
        Dim ds As New Data
        AddRelease(ds, 1, "2026.01", True)
        Seed(ds)
        ' One Start object serves both windows, as in Main, so the test can see the reload flag
        ' the first window sets.
        Dim oStart As New Start

        Dim frm As Releases = Open(oSettings, oStart)
        ' Click answers Yes to the confirmation; the window must then be closed and must have
        ' asked to be opened again.
        Assert.Equal({"Are you sure you want to clear the Date Installed for Release 2026.01?"}, Click(frm.cmdClearDateInstalled))
        Assert.True(frm.IsDisposed)
        Assert.True(oStart.mbReloadReleaseForm)

        frm = Open(oSettings, oStart)
        ' Column 2 is DateInstalled; it is empty after reopening only if the clear was written to
        ' Releases.xml.
        Assert.Equal("", frm.dgRelease.Item(0, 2).ToString)
        Assert.True(frm.cmdInstall.Enabled)
        frm.Close()
    End Sub

    <Fact>
    Public Sub ImportARelease_ExtractsItsFilesAndListsIt_AgainOverTheOldFiles()
        Dim oSettings As Config = CleanSettings()
        Dim ds As New Data
        AddRelease(ds, 5, "2026.05")
        Seed(ds)
        Dim frm As Releases = Open(oSettings)
        ' The zip holds ReleaseData.xml, with the release as attributes and its files as child
        ' elements, plus the one SQL file it names.
        frm.OpenFileDialog1.FileName = MakeZip("ReleaseData.xml", "<Release ReleaseKey=""7"" ReleaseID=""2026.07"" InstallOrder=""7"" BackupDatabase=""1"" Priority=""2"" Description=""What this release brings""><releaseFiles><releaseFile><ReleaseFileKey>71</ReleaseFileKey><ReleaseKey>7</ReleaseKey><FileName>schema.sql</FileName><Type>1</Type><InstallOrder>1</InstallOrder></releaseFile></releaseFiles></Release>", "schema.sql", "select 1;")

        Assert.Equal({"Release 2026.07 imported successfully"}, Click(frm.cmdImport))
        ' A second import of the same zip must also succeed, over the files the first import
        ' extracted.
        Assert.Equal({"Release 2026.07 imported successfully"}, Click(frm.cmdImport))
        Assert.Equal("select 1;", File.ReadAllText(Path.Combine(Folder, "Releases", "2026.07", "Installx64", "schema.sql")))
        Assert.Equal("2026.07", frm.dgRelease.Item(0, 1))
        Assert.Equal("2026.05", frm.dgRelease.Item(1, 1))
        ' A fresh Release reading Releases.xml shows the import was saved with its description and
        ' its file.
        Dim oRelease As New Release(oSettings, Folder) With {.ReleaseKey = 7}
        oRelease.BuildReleaseNotes()
        Assert.Contains("What this release brings", oRelease.msReleaseNotes)
        Assert.Contains("1. schema.sql (DB)", oRelease.msReleaseNotes)
        frm.Close()
    End Sub

    <Fact>
    Public Sub ImportARelease_RefusesWhatTheCodeRefuses()
        Dim oSettings As Config = CleanSettings()
        ' Release 8 requires 2026.07, which this test never imports.
        Dim sRequires As String = MakeZip("ReleaseData.xml", "<Release ReleaseKey=""8"" ReleaseID=""2026.08"" RequiresRelease=""2026.07"" />")
        Dim frm As Releases = Open(oSettings)
        frm.OpenFileDialog1.FileName = sRequires 'while no release is imported yet
        Assert.Equal({"This release requires release 2026.07 to be imported first."}, Click(frm.cmdImport))
        Dim ds As New Data
        AddRelease(ds, 5, "2026.05")
        Seed(ds)
        Dim sNoZip As String = Path.Combine(Folder, "Server", "release.zip")
        Directory.CreateDirectory(Path.GetDirectoryName(sNoZip))
        ' A .zip name holding plain text reaches the refusal for an archive that cannot be opened.
        File.WriteAllText(sNoZip, "no zip")
        ' Each file is paired with the one message its import must give: not a zip, no
        ' ReleaseData.xml, a ReleaseID with .. parts, and an unmet requirement.
        Dim asRefusals As New Dictionary(Of String, String) From {
            {sNoZip, "Unable to open the Release File: " & sNoZip},
            {MakeZip("schema.sql", "select 1;"), "ReleaseData.xml is missing from release file"},
            {MakeZip("ReleaseData.xml", "<Release ReleaseKey=""8"" ReleaseID=""..\..\x"" />"), "ReleaseData.xml is invalid"},
            {sRequires, "This release requires release 2026.07 to be imported first."}}

        For Each oRefusal As KeyValuePair(Of String, String) In asRefusals
            frm.OpenFileDialog1.FileName = oRefusal.Key
            Assert.Equal({oRefusal.Value}, Click(frm.cmdImport))
        Next
        ' Only the seeded release 5 is in Releases.xml, so no refused import added a row.
        Assert.Equal(1, New Release(oSettings, Folder).BindReleaseGrid.Count)
        frm.Close()
    End Sub

    <Fact>
    Public Sub GetLatestReleases_DownloadsAndListsThemKeepingTheDateInstalled()
        Dim oSettings As Config = CleanSettings()
        Dim ds As New Data
        AddRelease(ds, 1, "2026.01", True)
        Seed(ds)
        ' The site knows release 1 as installed; the server lists releases 1 and 2 with one file
        ' each, under Server, where UpdateURL points.
        Dim dsServer As New Data
        AddRelease(dsServer, 1, "2026.01")
        AddRelease(dsServer, 2, "2026.02")
        AddFile(dsServer, 11, 1, "a.sql", 1, "select 1;", True)
        AddFile(dsServer, 21, 2, "web/b.txt", 2, "b", True)
        dsServer.WriteXml(Path.Combine(Folder, "Server", "Releases.xml"))

        Dim frm As Releases = Open(oSettings)
        Assert.Equal({"The latest releases have been downloaded successfully."}, Click(frm.cmdGetReleases))
        Assert.Equal("2026.02", frm.dgRelease.Item(0, 1))
        Assert.Equal("2026.01", frm.dgRelease.Item(1, 1))
        ' Release 1's DateInstalled must survive the merge, although the server's copy has none.
        Assert.NotEqual("", frm.dgRelease.Item(1, 2).ToString)
        Assert.Equal("b", File.ReadAllText(Path.Combine(Folder, "Releases", "2026.02", "Installx64", "web", "b.txt")))
        Assert.True(File.Exists(Path.Combine(Folder, "Releases", "2026.01", "Installx64", "a.sql")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub GetLatestReleases_SaysSoWhenAFileIsMissing()
        Dim oSettings As Config = CleanSettings()
        Dim dsServer As New Data
        AddRelease(dsServer, 2, "2026.02")
        AddFile(dsServer, 21, 2, "b.sql", 1, "select 1;", True)
        ' A file row with nothing behind it on the server, so its download fails.
        dsServer.ReleaseFile.Rows.Add(22, 2, "missing.sql", 1, 22)
        dsServer.WriteXml(Path.Combine(Folder, "Server", "Releases.xml"))

        Dim frm As Releases = Open(oSettings)
        Assert.Equal({"There was a problem downloading the install files"}, Click(frm.cmdGetReleases))
        ' Read through a new Release object, so the failure must have been saved to Releases.xml
        ' on release 2's log.
        Assert.Contains("Download of 2026.02/missing.sql failed", New Release(oSettings, Folder).GetLogText(2))
        Assert.False(File.Exists(Path.Combine(Folder, "Releases", "2026.02", "Installx64", "missing.sql")))
        frm.Close()
    End Sub

    'the chosen parts only, after a backup of the database
    <Fact>
    Public Sub InstallSelectedRelease_InstallsTheChosenPartsLogsAndDatesIt()
        Dim oSettings As Config = CleanSettings()
        ' Drops what an earlier run made and makes sure melnotro_before exists for the backup to
        ' contain.
        Sql("DROP TABLE IF EXISTS melnotro_db, melnotro_conversion; CREATE TABLE IF NOT EXISTS melnotro_before (id int)")
        Dim ds As New Data
        AddRelease(ds, 1, "2026.01", iBackup:=1)
        AddFile(ds, 11, 1, "db.sql", 1, "CREATE TABLE melnotro_db (id int); INSERT INTO melnotro_db VALUES (1);")
        AddFile(ds, 12, 1, "bin/web.txt", 2, "web")
        AddFile(ds, 13, 1, "task.txt", 3, "task")
        AddFile(ds, 14, 1, "conversion.sql", 4, "CREATE TABLE melnotro_conversion (id int);")
        Seed(ds)

        Dim frm As Releases = Open(oSettings)
        ' Unticking Conversion leaves the other three parts chosen, so conversion.sql is logged as
        ' skipped and its table never appears.
        frm.chkConversion.Checked = False
        Assert.Equal({"The Release was installed successfully."}, Click(frm.cmdInstall))
        Assert.Equal(1L, Sql("SELECT count(*) FROM melnotro_db"))
        ' to_regclass gives NULL for a table that does not exist, which comes back as DBNull.
        Assert.Equal(DBNull.Value, Sql("SELECT to_regclass('melnotro_conversion')::text"))
        Assert.Equal("web", File.ReadAllText(Path.Combine(oSettings.WebPath, "bin", "web.txt")))
        Assert.Equal("task", File.ReadAllText(Path.Combine(oSettings.TaskManagerPath, "task.txt")))
        Assert.Contains("melnotro_before", File.ReadAllText(Path.Combine(Folder, "Backups", "2026.01.sql")))
        Assert.Contains("Conversion file conversion.sql skipped", frm.txtLogText.Text)
        Assert.Contains("Release 2026.01 installed", frm.txtLogText.Text)
        Assert.NotEqual("", frm.dgRelease.Item(0, 2).ToString)
        frm.Close()
    End Sub

    <Fact>
    Public Sub InstallAllReleases_InstallsEveryUninstalledReleaseInOrder()
        Dim oSettings As Config = CleanSettings()
        Sql("DROP TABLE IF EXISTS melnotro_all")
        Dim ds As New Data
        ' Release 1 is installed and its SQL would fail, so it must be passed over; release 3
        ' inserts into the table release 2 creates, so order matters.
        AddRelease(ds, 1, "2026.01", True)
        AddFile(ds, 11, 1, "old.sql", 1, "SELECT * FROM no_such_table;")
        AddRelease(ds, 2, "2026.02")
        AddFile(ds, 21, 2, "create.sql", 1, "CREATE TABLE melnotro_all (id int);")
        AddRelease(ds, 3, "2026.03")
        AddFile(ds, 31, 3, "insert.sql", 1, "INSERT INTO melnotro_all VALUES (3);")
        Seed(ds)

        Dim frm As Releases = Open(oSettings)
        Assert.Equal({"Are you sure that you want to install all releases that haven't yet been installed?", "All Releases were installed successfully."}, Click(frm.cmdInstallAll))
        ' One row shows that release 3 ran after release 2 had created the table.
        Assert.Equal(1L, Sql("SELECT count(*) FROM melnotro_all"))
        Assert.NotEqual("", frm.dgRelease.Item(0, 2).ToString)
        Assert.NotEqual("", frm.dgRelease.Item(1, 2).ToString)
        frm.Close()
    End Sub

    'the first failure ends that install, undated, and its log goes by mail
    <Fact>
    Public Sub InstallAllReleases_MailsTheLogOfTheReleaseThatFailed()
        Dim oSettings As Config = CleanSettings()
        Dim asReceived As New List(Of String)
        ' Points the mail settings at a local listener, so the failure mail can be read.
        oSettings.SMTPPort = ListenForMail(asReceived)
        Dim ds As New Data
        AddRelease(ds, 1, "2026.01")
        AddFile(ds, 11, 1, "ok.txt", 2, "ok")
        ' Release 2 has a failing SQL file ahead of a web file, so the missing late.txt shows the
        ' install stopped at the failure.
        AddRelease(ds, 2, "2026.02")
        AddFile(ds, 21, 2, "broken.sql", 1, "SELECT * FROM no_such_table;")
        AddFile(ds, 22, 2, "late.txt", 2, "late")
        Seed(ds)

        Dim frm As Releases = Open(oSettings)
        Assert.Contains("Errors occurred during the install of release 2026.02.", Click(frm.cmdInstallAll))
        Assert.Equal("", frm.dgRelease.Item(0, 2).ToString)
        Assert.False(File.Exists(Path.Combine(oSettings.WebPath, "late.txt")))
        Assert.True(File.Exists(Path.Combine(oSettings.WebPath, "ok.txt")))
        ' The listener fills the list on another thread, so it is read under the same lock.
        SyncLock asReceived
            Assert.Contains("RCPT TO:<install@updates.example>", asReceived)
            Assert.Contains(asReceived, Function(s) s.Contains("Install of release 2026.02 failed"))
        End SyncLock
        frm.Close()
    End Sub

End Class
