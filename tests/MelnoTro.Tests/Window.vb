Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Linq
Imports System.Reflection
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'runs the Releases window as the program does, in the test's own program folder, and answers its dialogs
Friend Module Window

    ''' <summary>
    ''' The tests' program folder, used as Release's program folder and as the root of every file
    ''' the tests write.
    ''' </summary>
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.SetupInformation.ApplicationBase

    'the settings of App.config, pointed at a clean program folder and at the test's database
    Public Function CleanSettings() As Config
        ' Removes what earlier tests left, so each test starts with no releases, backups, site
        ' files or server files.
        For Each sName As String In {"Releases", "Backups", "Site", "Server"}
            If Directory.Exists(Path.Combine(Folder, sName)) Then Directory.Delete(Path.Combine(Folder, sName), True)
        Next
        For Each sName As String In {"Releases.xml", "ReleaseData.xml"}
            File.Delete(Path.Combine(Folder, sName))
        Next
        Dim oSettings As New Config
        oSettings.WebPath = Path.Combine(Folder, "Site", "Web")
        oSettings.TaskManagerPath = Path.Combine(Folder, "Site", "TaskManager")
        ' A file: URI for the Server folder, so downloads read the files the tests put there.
        oSettings.UpdateURL = New Uri(Path.Combine(Folder, "Server")).AbsoluteUri
        oSettings.ConnectionString = ConnectionString()
        Return oSettings
    End Function

    'the database that .ci/run starts, else the one in App.config
    Public Function ConnectionString() As String
        ' The environment variable wins when it is set; otherwise a new Config reads App.config.
        Return If(Environment.GetEnvironmentVariable("MELNOTRO_TEST_DB"), New Config().ConnectionString)
    End Function

    Public Sub AddRelease(ByVal ds As Data, ByVal lKey As Long, ByVal sID As String, Optional ByVal bInstalled As Boolean = False, Optional ByVal iBackup As Short = 0)
        ' Values follow Data's column order: key, ID, InstallOrder equal to the key,
        ' BackupDatabase, priority 1, description, DateInstalled as now or null, and an empty log.
        ds.Release.Rows.Add(lKey, sID, lKey, iBackup, 1, "Release " & sID, If(bInstalled, CObj(Now), DBNull.Value), "")
    End Sub

    'adds the file to the release, and writes it where Import and Get put it, or where the update server has it
    Public Sub AddFile(ByVal ds As Data, ByVal lKey As Long, ByVal lReleaseKey As Long, ByVal sName As String, ByVal iType As Integer, ByVal sText As String, Optional ByVal bOnServer As Boolean = False)
        ds.ReleaseFile.Rows.Add(lKey, lReleaseKey, sName, iType, lKey)
        Dim sID As String = ds.Release.Rows.Find(lReleaseKey)("ReleaseID")
        ' Server files go under Server\<ReleaseID>, the path the download asks for; the others go
        ' where an import or a download puts them.
        Dim sFile As String = If(bOnServer, Path.Combine(Folder, "Server", sID, sName), Path.Combine(Folder, "Releases", sID, "Installx64", sName))
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        File.WriteAllText(sFile, sText)
    End Sub

    ''' <summary>
    ''' Show rather than Application.Run, so the test keeps control while the window is open.
    ''' </summary>
    Public Function Open(ByVal oSettings As Config, Optional ByVal oOpener As Object = Nothing) As Releases
        Dim frm As New Releases(oSettings)
        frm.frmOpener = oOpener
        frm.Show()
        Return frm
    End Function

    Public Function MakeZip(ByVal ParamArray asEntries() As String) As String
        ' A new file name each time, so two zips in one test never clash.
        Dim sZip As String = Path.Combine(Folder, "Server", Guid.NewGuid.ToString & ".zip")
        Directory.CreateDirectory(Path.GetDirectoryName(sZip))
        Using oZip As ZipArchive = ZipFile.Open(sZip, ZipArchiveMode.Create)
            ' The arguments come in pairs of entry name and entry text.
            For i As Integer = 0 To asEntries.Length - 1 Step 2
                Using w As New StreamWriter(oZip.CreateEntry(asEntries(i)).Open)
                    w.Write(asEntries(i + 1))
                End Using
            Next
        End Using
        Return sZip
    End Function

    'clicks the button, answering each message box with Yes (or OK) and a file dialog with Open; returns the messages
    Public Function Click(ByVal oButton As Button) As List(Of String)
        Dim asMessages As New List(Of String)
        Dim oAnswered As New HashSet(Of Form)
        ' The timer ticks on the UI thread while a modal dialog runs its own message loop, so
        ' dialogs can be answered during the click.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                                   ' oAnswered.Add is True only the first time a form is seen, so
                                   ' each box is recorded and answered once, even if it stays open
                                   ' across ticks.
                                   If frm.GetType.Name = "MessageBoxForm" AndAlso oAnswered.Add(frm) Then
                                       asMessages.Add(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm))
                                       frm.DialogResult = DialogResult.Yes
                                   End If
                                   If frm.GetType.Name = "DialogForm" AndAlso oAnswered.Add(frm) Then
                                       ' The file dialog is answered by its Open button, found by
                                       ' its text with any & removed.
                                       Dim b As Button = Buttons(frm).First(Function(x) x.Text.Replace("&", "") = "Open")
                                       b.PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            ' PerformClick returns only after the handler and every dialog it opened have
            ' finished.
            oButton.PerformClick()
        Finally
            t.Dispose()
        End Try
        Return asMessages
    End Function

    Private Function Buttons(ByVal c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button).Concat(c.Controls.Cast(Of Control).SelectMany(Function(x) Buttons(x)))
    End Function

    Public Function Sql(ByVal sText As String) As Object
        Using cn As New NpgsqlConnection(ConnectionString)
            cn.Open()
            ' ExecuteScalar gives the first column of the first row.
            Return New NpgsqlCommand(sText, cn).ExecuteScalar
        End Using
    End Function

    'a small SMTP server on 127.0.0.1 that takes one mail; returns its port, and fills the list with what the client said
    Public Function ListenForMail(ByVal asReceived As List(Of String)) As Integer
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint at the
        ' end.
        Dim oListener As New TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        ' Serves a single connection on a background task, so the port is returned before any
        ' client connects.
        Threading.Tasks.Task.Run(Sub()
                                     Using oClient As TcpClient = oListener.AcceptTcpClient, r As New StreamReader(oClient.GetStream), w As New StreamWriter(oClient.GetStream)
                                         w.AutoFlush = True
                                         w.Write("220 localhost" & vbCrLf)
                                         Dim bData As Boolean = False
                                         Do
                                             Dim sLine As String = r.ReadLine
                                             If IsNothing(sLine) Then Exit Do
                                             SyncLock asReceived
                                                 asReceived.Add(sLine)
                                             End SyncLock
                                             If bData Then
                                                 ' Inside DATA every line is mail text until a lone
                                                 ' period, which ends the message.
                                                 If sLine = "." Then w.Write("250 OK" & vbCrLf) : bData = False
                                             ElseIf sLine.StartsWith("DATA") Then
                                                 w.Write("354 Go on" & vbCrLf) : bData = True
                                             ElseIf sLine.StartsWith("QUIT") Then
                                                 w.Write("221 Bye" & vbCrLf) : Exit Do
                                             Else
                                                 ' Any other command, such as EHLO, MAIL FROM or RCPT
                                                 ' TO, is accepted with 250.
                                                 w.Write("250 OK" & vbCrLf)
                                             End If
                                         Loop
                                     End Using
                                     ' Listening stops after the one client, so a second mail
                                     ' would find no server.
                                     oListener.Stop()
                                 End Sub)
        Return CType(oListener.LocalEndpoint, IPEndPoint).Port
    End Function

End Module
