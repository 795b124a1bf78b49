Imports System.Net
Imports Npgsql

'the site's releases: kept in Releases.xml in the program folder, got from the update server, and installed
Public Class Release

    ''' <summary>
    ''' Filled by BuildReleaseNotes for the current ReleaseKey; it stays "" until then, and goes
    ''' back to "" when the key finds no release.
    ''' </summary>
    Public msReleaseNotes As String = ""

    Private moSettings As Config
    Private msProgramFolder As String
    Private u As New Utilities

    ''' <summary>
    ''' Loads Releases.xml straight away, so ReleaseDataSet is ready once the object exists; the
    ''' folder is also the root of the Releases and Backups folders.
    ''' </summary>
    Public Sub New(ByVal oSettings As Config, ByVal sProgramFolder As String)
        moSettings = oSettings
        msProgramFolder = sProgramFolder
        LoadReleaseData()
    End Sub

    Public Property ReleaseDataSet As Data

    'the current release
    Public Property ReleaseKey As Long

#Region "Releases file"
    Private ReadOnly Property ReleasesFile As String
        Get
            Return Path.Combine(msProgramFolder, "Releases.xml")
        End Get
    End Property

    Public Sub LoadReleaseData()
        ReleaseDataSet = New Data
        ' Without a Releases.xml the set stays empty with both tables; IgnoreSchema reads the file
        ' into the columns Data already defines.
        If u.FileExists(ReleasesFile) Then ReleaseDataSet.ReadXml(ReleasesFile, XmlReadMode.IgnoreSchema)
    End Sub

    ''' <summary>
    ''' Writes the whole set over Releases.xml without a schema; changes to dates and logs live only
    ''' in memory until this runs.
    ''' </summary>
    Public Sub SaveReleases()
        ReleaseDataSet.WriteXml(ReleasesFile)
    End Sub
#End Region

#Region "Release data"
    Public Function BindReleaseGrid() As DataView
        Return New DataView(ReleaseDataSet.Release)
    End Function

    Private Function FindRelease(ByVal lReleaseKey As Long) As DataRow
        Return ReleaseDataSet.Release.Rows.Find(lReleaseKey)
    End Function

    Private Function ReleaseFiles(ByVal lReleaseKey As Long) As DataRow()
        ' Gives the files of one release ordered by InstallOrder, or an empty array when it has
        ' none; for key 2 the filter reads ReleaseKey = 2.
        Return ReleaseDataSet.ReleaseFile.Select("ReleaseKey = " & lReleaseKey, "InstallOrder")
    End Function

    'where a release's file stands once it is imported or downloaded
    Private Function InstallFile(ByVal sReleaseID As String, ByVal sFileName As String) As String
        ' For ReleaseID 2026.02 and FileName web/b.txt this gives <program
        ' folder>\Releases\2026.02\Installx64\web/b.txt, so subfolders in FileName are kept.
        Return Path.Combine(msProgramFolder, "Releases", sReleaseID, "Installx64", sFileName)
    End Function

    ''' <summary>
    ''' Types 1 to 4 are the parts InstallNow can choose; any other number is shown as, for example,
    ''' "type 7".
    ''' </summary>
    Private Function PartName(ByVal iType As Integer) As String
        Select Case iType
            Case 1 : Return "DB"
            Case 2 : Return "Web"
            Case 3 : Return "Task Manager"
            Case 4 : Return "Conversion"
            Case Else : Return "type " & iType
        End Select
    End Function

    Public Sub BuildReleaseNotes()
        Dim dr As DataRow = FindRelease(ReleaseKey)
        msReleaseNotes = ""
        If IsNothing(dr) Then Return

        msReleaseNotes = "Release " & u.OverrideNull(dr("ReleaseID")) & ", priority " & u.OverrideNull(dr("Priority")) & vbNewLine & vbNewLine &
            u.OverrideNull(dr("Description")) & vbNewLine & vbNewLine
        Dim aFiles() As DataRow = ReleaseFiles(ReleaseKey)
        If aFiles.Length = 0 Then
            msReleaseNotes &= "This release has no files." & vbNewLine
        Else
            msReleaseNotes &= "Files:" & vbNewLine
            For Each drFile As DataRow In aFiles
                ' Each file adds a line such as "1. schema.sql (DB)"; a missing Type is read as 0
                ' and shown as "type 0".
                msReleaseNotes &= u.OverrideNull(drFile("InstallOrder")) & ". " & u.OverrideNull(drFile("FileName")) & " (" & PartName(u.OverrideNull(drFile("Type"), 0)) & ")" & vbNewLine
            Next
        End If
    End Sub

    Public Function GetReleaseID(ByVal lReleaseKey As Long) As String
        Dim dr As DataRow = FindRelease(lReleaseKey)
        If IsNothing(dr) Then Return ""
        Return u.OverrideNull(dr("ReleaseID"))
    End Function

    Public Function GetLogText(ByVal lReleaseKey As Long) As String
        Dim dr As DataRow = FindRelease(lReleaseKey)
        If IsNothing(dr) Then Return ""
        Return u.OverrideNull(dr("LogText"))
    End Function

    ''' <summary>
    ''' The key must name a release in the set; the date is the local time, or DBNull when clearing.
    ''' </summary>
    Public Sub SetDateInstalled(ByVal lReleaseKey As Long, ByVal bClear As Boolean)
        If bClear Then
            FindRelease(lReleaseKey)("DateInstalled") = DBNull.Value
        Else
            FindRelease(lReleaseKey)("DateInstalled") = Now
        End If
    End Sub

    'adds a timed line to the log of the current release, or of the one given
    Public Sub LogMessage(ByVal sMessage As String, Optional ByVal lReleaseKey As Long = -1)
        ' -1 stands for the current ReleaseKey, so callers logging on the current release can
        ' leave the key out.
        If lReleaseKey = -1 Then lReleaseKey = ReleaseKey
        Dim dr As DataRow = FindRelease(lReleaseKey)
        If IsNothing(dr) Then Return
        ' Lines are only ever appended, each starting with the time as yyyy-MM-dd HH:mm:ss and two
        ' spaces.
        dr("LogText") = u.OverrideNull(dr("LogText")) & Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & sMessage & vbNewLine
    End Sub
#End Region

#Region "Get and install"
    'adds or updates the update server's releases, and downloads their files; False when any download fails
    Public Function GetReleaseData(ByVal bForce As Boolean) As Boolean
        Dim sURL As String = u.EndsWith(moSettings.UpdateURL, "/")
        Dim oServer As New Data
        Dim bOK As Boolean = True

        Using wc As New WebClient
            Try
                ' Without the list there is nothing to merge, so the failure goes to the current
                ' release's log and no file is fetched.
                oServer.ReadXml(New StringReader(wc.DownloadString(sURL & "Releases.xml")), XmlReadMode.IgnoreSchema)
            Catch ex As Exception
                LogMessage("Getting " & sURL & "Releases.xml failed: " & ex.Message)
                Return False
            End Try

            'keep what only this site knows of a release
            For Each dr As DataRow In oServer.Release.Rows
                ' Merge replaces a known row with the server's copy, so this site's DateInstalled
                ' and LogText are first copied into that copy; a release new to the site keeps
                ' what the server sends.
                Dim drLocal As DataRow = FindRelease(dr("ReleaseKey"))
                If Not IsNothing(drLocal) Then
                    dr("DateInstalled") = drLocal("DateInstalled")
                    dr("LogText") = drLocal("LogText")
                End If
            Next
            ' Rows are matched by ReleaseKey: known releases are updated, new ones are added, and
            ' local releases the server no longer lists stay.
            ReleaseDataSet.Merge(oServer)

            For Each drFile As DataRow In oServer.ReleaseFile.Rows
                ' The merged set now holds every server release, so the ID is found; the file is
                ' fetched from <UpdateURL>/<ReleaseID>/<FileName>.
                Dim sReleaseID As String = GetReleaseID(drFile("ReleaseKey"))
                Dim sFileName As String = u.OverrideNull(drFile("FileName"))
                Dim sName As String = sReleaseID & "/" & sFileName
                Dim sFile As String = InstallFile(sReleaseID, sFileName)
                ' Without bForce a file already on disk is kept, so a second call fetches only
                ' what an earlier one missed.
                If bForce OrElse Not u.FileExists(sFile) Then
                    Try
                        u.FolderExists(Path.GetDirectoryName(sFile), True)
                        wc.DownloadFile(sURL & sName, sFile)
                    Catch ex As Exception
                        bOK = False
                        ' A failed file is logged on its own release and the loop goes on with the
                        ' rest; only the result turns False.
                        LogMessage("Download of " & sName & " failed: " & ex.Message, drFile("ReleaseKey"))
                    End Try
                End If
            Next
        End Using

        Return bOK
    End Function

    'installs the chosen parts of a release; False, with the reason logged, at the first failure
    Public Function InstallNow(ByVal lReleaseKey As Long, ByVal bForce As Boolean, ByVal bDB As Boolean, ByVal bWeb As Boolean, ByVal bTaskManager As Boolean, ByVal bConversion As Boolean) As Boolean
        Dim dr As DataRow = FindRelease(lReleaseKey)
        ' The key must name a release. Without bForce, a release that already has a DateInstalled
        ' counts as done and returns True at once.
        If Not bForce AndAlso u.OverrideNull(dr("DateInstalled")).Length > 0 Then Return True

        Dim sReleaseID As String = u.OverrideNull(dr("ReleaseID"))
        ' Indexed by file Type, so abChosen(2) is the Web choice; index 0, where a missing Type
        ' falls, is never chosen.
        Dim abChosen() As Boolean = {False, bDB, bWeb, bTaskManager, bConversion}
        Dim bBackedUp As Boolean = False

        LogMessage("Installing release " & sReleaseID & " on " & moSettings.SiteID, lReleaseKey)
        Try
            ' Files go in InstallOrder under one Try, so the first exception ends the install, and
            ' the files before it stay installed.
            For Each drFile As DataRow In ReleaseFiles(lReleaseKey)
                Dim iType As Integer = u.OverrideNull(drFile("Type"), 0)
                Dim sFileName As String = u.OverrideNull(drFile("FileName"))
                Dim sFile As String = InstallFile(sReleaseID, sFileName)

                If Not abChosen(iType) Then
                    LogMessage(PartName(iType) & " file " & sFileName & " skipped: its part is not chosen", lReleaseKey)
                    Continue For
                End If
                Select Case iType
                    Case 1, 4
                        ' The backup runs once, just before the first DB or Conversion file and
                        ' only when BackupDatabase is 1. A failing pg_dump throws before any SQL
                        ' runs.
                        If Not bBackedUp AndAlso u.OverrideNull(dr("BackupDatabase"), 0) = 1 Then
                            LogMessage("Database backed up to " & BackupDatabase(sReleaseID), lReleaseKey)
                        End If
                        bBackedUp = True
                        ' Each SQL file gets its own connection, and its whole text is sent as one
                        ' command, so a file may hold several statements.
                        Using cn As New NpgsqlConnection(moSettings.ConnectionString)
                            cn.Open()
                            Using cmd As New NpgsqlCommand(File.ReadAllText(sFile), cn)
                                cmd.ExecuteNonQuery()
                            End Using
                        End Using
                    Case 2, 3
                        ' Web files go under WebPath and Task Manager files under TaskManagerPath,
                        ' keeping subfolders; bin/web.txt becomes WebPath\bin\web.txt, over any
                        ' file already there.
                        Dim sTarget As String = Path.Combine(If(iType = 2, moSettings.WebPath, moSettings.TaskManagerPath), sFileName)
                        u.FolderExists(Path.GetDirectoryName(sTarget), True)
                        File.Copy(sFile, sTarget, True)
                End Select
                LogMessage(PartName(iType) & " file " & sFileName & " installed", lReleaseKey)
            Next
        Catch ex As Exception
            LogMessage("Install of release " & sReleaseID & " failed: " & ex.Message, lReleaseKey)
            ' The failure is saved with the log, but DateInstalled stays unset, so the release
            ' still counts as not installed.
            SaveReleases()
            Return False
        End Try

        SetDateInstalled(lReleaseKey, False)
        LogMessage("Release " & sReleaseID & " installed", lReleaseKey)
        SaveReleases()
        Return True
    End Function

    'dumps the site's database into Backups\<ReleaseID>.sql with pg_dump, and returns that file
    Private Function BackupDatabase(ByVal sReleaseID As String) As String
        Dim cs As New NpgsqlConnectionStringBuilder(moSettings.ConnectionString)
        Dim sFile As String = Path.Combine(msProgramFolder, "Backups", sReleaseID & ".sql")
        u.FolderExists(Path.GetDirectoryName(sFile), True)

        ' -w makes pg_dump fail rather than prompt for a password; the password is passed through
        ' PGPASSWORD below.
        Dim psi As New ProcessStartInfo("pg_dump", String.Format("-w -h ""{0}"" -p {1} -U ""{2}"" -f ""{3}"" ""{4}""", cs.Host, cs.Port, cs.Username, sFile, cs.Database))
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("PGPASSWORD") = If(cs.Password, "")
        Using p As Process = Process.Start(psi)
            ' Stderr is read to the end before waiting, so a full error pipe cannot stall pg_dump
            ' while this waits for it to exit.
            Dim sErrors As String = p.StandardError.ReadToEnd
            p.WaitForExit()
            ' A non-zero exit throws with pg_dump's messages, and InstallNow's Catch logs them as
            ' the install failure.
            If p.ExitCode <> 0 Then Throw New Exception("pg_dump failed: " & sErrors)
        End Using
        Return sFile
    End Function
#End Region

End Class
