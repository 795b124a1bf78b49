Imports System.Environment
Imports System.IO
Imports System.Windows.Forms.Control
Imports DORLEMEXUpdateManagerSupport
Imports Chilkat
Imports System.Windows.Forms

''' <summary>
''' Window that lists releases from the Release object, shows the notes and install log for the
''' selected row, and installs, imports or downloads releases; most handlers end by calling BindGrid
''' so the grid and buttons reflect the saved data.
''' </summary>
Public Class Releases

    ''' <summary>
    ''' Grid row whose notes are shown and whose DateInstalled drives the button states; -1 means
    ''' the grid has no rows, and SetInstallNowButton then falls into its Catch branch.
    ''' </summary>
    Private mlCurrentRow As Long = 0
    Private msLogText As String = ""
    Private miNewReleaseCount As Integer = 0
    Private mlLookForFilesReleaseKey As Long = 0
    Private msReleaseLogInfo As String = ""
    Private sSQL As String
    Private iBatchCount As Long
    Private moRelease As Release
    ''' <summary>
    ''' Key of the release being installed, set before InstallNow so that EmailErrors sends that
    ''' release's log text.
    ''' </summary>
    Private mlReleaseKey As Long
    Private u As New Utilities
    ''' <summary>
    ''' Late-bound reference to the calling form; cmdClearDateInstalled sets mbReloadReleaseForm on
    ''' it, so it must be assigned before that button is used.
    ''' </summary>
    Public frmOpener As Object            'used to determine what form opened it, and when back again

#Region "declarations"
    Public moSettings As Config


#End Region

    Public Sub New(ByVal oSettings As DORLEMEXUpdateManagerSupport.Config)

        moSettings = oSettings

        ' Load builds a second Release with the same arguments and replaces this one, so the form
        ' works with the instance created there.
        moRelease = New Release(moSettings, AppDomain.CurrentDomain.SetupInformation.ApplicationBase)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "page events"
    Private Sub Releases_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The settings may be Nothing here, but BindGrid reads SiteID without a check, so loading
        ' still needs settings.
        If Not IsNothing(moSettings) Then Me.Text = "Releases and Installation Log for " & Me.moSettings.SiteID

        'create the release object
        moRelease = New Release(moSettings, AppDomain.CurrentDomain.SetupInformation.ApplicationBase)

        'bind the grid with any data
        Me.BindGrid(moRelease.BindReleaseGrid)

        'set current release row
        mlCurrentRow = dgRelease.CurrentRowIndex
        ' An empty binding context forces -1, which makes the Else branch disable Install.
        If dgRelease.BindingContext(dgRelease.DataSource).Count = 0 Then mlCurrentRow = -1 'Mono's grid gives row 0 when it has none
        If mlCurrentRow >= 0 Then
            ' ReleaseKey must be set before BuildReleaseNotes, since the notes are built for
            ' whichever key the Release object holds.
            moRelease.ReleaseKey = dgRelease.Item(mlCurrentRow, dgReleaseCols.ReleaseKey).ToString
            moRelease.BuildReleaseNotes()
            Me.txtRelNotes.Text = moRelease.msReleaseNotes
            Call Me.SetInstallNowButton()

        Else
            'no releases exist
            Me.cmdInstall.Enabled = False

        End If

        ' All four install parts start checked; cmdInstall_Click passes these states to
        ' InstallNow, while cmdInstallAll_Click ignores them and installs every part.
        chkDB.Checked = True
        chkWeb.Checked = True
        chkTaskManager.Checked = True
        chkConversion.Checked = True

    End Sub
    Private Sub Releases_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Persists release data whenever the window closes, including edits made by imports or
        ' installs in this session.
        moRelease.SaveReleases()

    End Sub
#End Region

#Region "Bind functions"
    ''' <summary>
    ''' Rebuilds the column styles from scratch each time, so it can be called again after any
    ''' change to the release data.
    ''' </summary>
    Private Sub BindGrid(ByVal dv As DataView)
        'sets the defaults for all columns, as well as loads the data
        Dim tsDefault As New DataGridTableStyle

        dgRelease.TableStyles.Clear()

        Dim cs As DataGridTextBoxColumn
        cs = New DataGridTextBoxColumn
        cs.NullText = ""
        cs.ReadOnly = True
        cs.HeaderText = ""
        ' Width 0 hides the key but keeps it as column 0, which dgReleaseCols.ReleaseKey reads;
        ' the order in which the styles are added must match the enum values.
        cs.Width = 0
        cs.MappingName = "ReleaseKey"
        tsDefault.GridColumnStyles.Add(cs)
        ' The style is attached before its other columns are added; because it is the same object,
        ' the later columns still appear.
        dgRelease.TableStyles.Add(tsDefault)

        cs = Nothing

        cs = New DataGridTextBoxColumn
        cs.NullText = ""
        cs.ReadOnly = True
        cs.HeaderText = "Release ID"
        cs.MappingName = "ReleaseID"
        tsDefault.GridColumnStyles.Add(cs)

        cs = Nothing

        cs = New DataGridTextBoxColumn
        cs.NullText = ""
        cs.ReadOnly = True
        cs.HeaderText = "Date Installed on " & moSettings.SiteID
        cs.MappingName = "DateInstalled"
        cs.Width = 175
        tsDefault.GridColumnStyles.Add(cs)

        cs = Nothing

        ' The style applies only if this matches the name of the table behind the DataView,
        ' otherwise the grid falls back to default columns and the hidden key shows.
        tsDefault.MappingName = "Release"
        ' Stops the grid from offering a blank new row, which would give SetInstallNowButton an
        ' empty date and enable Install for a row that does not exist.
        dv.AllowNew = False

        With dgRelease
            ' Newest release first, e.g. InstallOrder 3, 2, 1 from top to bottom;
            ' cmdInstallAll_Click sorts ascending instead so installs run oldest first.
            dv.Sort = "InstallOrder DESC"
            .DataSource = dv
            .ReadOnly = False
        End With

        ' Runs for whatever ReleaseKey the Release object already holds; mlCurrentRow is not
        ' updated here, so the button states reflect the previously tracked row index.
        moRelease.BuildReleaseNotes()
        Call SetInstallNowButton()

        'load work notes
        Me.txtLogText.DataBindings.Clear()
        ' Bound to the same view as the grid, so the log box follows the selected row through the
        ' shared binding context.
        Me.txtLogText.DataBindings.Add("Text", dv, "LogText")


        'Rebind the data to the grid
        dgRelease.Refresh()

    End Sub
#End Region

#Region "Get data"

    ''' <summary>
    ''' Disables the grid and buttons while downloading so no second install or download can start
    ''' from this window mid-run.
    ''' </summary>
    Private Sub cmdGetReleases_Click(sender As Object, e As EventArgs) Handles cmdGetReleases.Click
        Cursor = Cursors.WaitCursor
        Me.cmdGetReleases.Enabled = False
        Me.cmdInstall.Enabled = False
        Me.dgRelease.Enabled = False
        Try
            If moRelease.GetReleaseData(False) Then
                MsgBox("The latest releases have been downloaded successfully.")
            Else
                MsgBox("There was a problem downloading the install files")
            End If
            ' Saves and rebinds whether or not the download succeeded, so partial results are
            ' kept.
            moRelease.SaveReleases()
            Me.BindGrid(moRelease.BindReleaseGrid)
        Catch ex As Exception
            ' Exceptions are only written to the release log; the user sees no message box in this
            ' case.
            moRelease.LogMessage("Get Releases << EXCEPTION >> : " & ex.Message & vbNewLine & vbNewLine & "<< STACK TRACE >> : " & ex.StackTrace)

        Finally
            Me.cmdGetReleases.Enabled = True
            Me.dgRelease.Enabled = True
            ' Install is re-enabled through SetInstallNowButton, not directly, so it stays off for
            ' a release that is already installed.
            Me.SetInstallNowButton()
            Cursor = Cursors.Arrow
        End Try
    End Sub
#End Region

#Region "Control events"
    Private Sub dgRelease_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgRelease.CurrentCellChanged

        ' Reacts only to row changes; moving between cells of the same row, e.g. row 2 column 0 to
        ' row 2 column 1, leaves the notes alone.
        If dgRelease.CurrentRowIndex <> mlCurrentRow Then
            mlCurrentRow = dgRelease.CurrentRowIndex
            moRelease.ReleaseKey = dgRelease.Item(mlCurrentRow, dgReleaseCols.ReleaseKey).ToString()
            moRelease.BuildReleaseNotes()
            Me.txtRelNotes.Text = moRelease.msReleaseNotes
            Me.SetInstallNowButton()

        End If
    End Sub

    ''' <summary>
    ''' A non-empty DateInstalled means installed: Install and the part checkboxes turn off and
    ''' Clear Date turns on; an empty date gives the reverse.
    ''' </summary>
    Private Sub SetInstallNowButton()
        Try
            If dgRelease.Item(mlCurrentRow, dgReleaseCols.DateInstalled).ToString.Length > 0 Then
                Me.cmdInstall.Enabled = False
                chkWeb.Enabled = False
                chkDB.Enabled = False
                chkTaskManager.Enabled = False
                chkConversion.Enabled = False
                Me.cmdClearDateInstalled.Enabled = True
            Else
                Me.cmdInstall.Enabled = True
                chkWeb.Enabled = True
                chkDB.Enabled = True
                chkTaskManager.Enabled = True
                chkConversion.Enabled = True
                Me.cmdClearDateInstalled.Enabled = False
            End If
        Catch ex As Exception
            Me.cmdInstall.Enabled = False
            chkWeb.Enabled = False
            chkDB.Enabled = False
            chkTaskManager.Enabled = False
            chkConversion.Enabled = False
            Me.cmdClearDateInstalled.Enabled = True
        End Try

    End Sub

    Private Sub cmdInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstall.Click

        Dim lCurrentRow As Long

        ' Row index is saved because BindGrid in the Finally block rebinds the grid, and
        ' SetCurrentGridRow restores this selection afterwards.
        lCurrentRow = Me.mlCurrentRow
        ' The cell value is a string converted implicitly to Long, so a non-numeric key would
        ' throw before the Try block.
        mlReleaseKey = dgRelease.Item(mlCurrentRow, dgReleaseCols.ReleaseKey).ToString()
        tabDetail.SelectedTab = TabPage2

        cmdInstall.Text = "Installing ..."
        Me.cmdInstall.Enabled = False
        Me.cmdInstallAll.Enabled = False
        ' Lets the new button text and disabled state paint before InstallNow blocks the UI
        ' thread.
        Application.DoEvents()

        Try
            If moRelease.InstallNow(mlReleaseKey, False, chkDB.Checked, chkWeb.Checked, chkTaskManager.Checked, chkConversion.Checked) Then
                MsgBox("The Release was installed successfully.")
            Else
                MsgBox("Errors occurred during the install.")
                ' Only the False return and exception paths email the log; a successful install
                ' sends nothing.
                Me.EmailErrors()
            End If
        Catch ex As Exception
            MsgBox("Errors occurred during the install.")
            Me.EmailErrors()
        Finally
            cmdInstall.Text = "Install This Release"
            Me.cmdInstall.Enabled = True
            Me.cmdInstallAll.Enabled = True
            ' Rebinding shows the new DateInstalled; it also resets the grid selection, hence the
            ' restore on the following line.
            BindGrid(moRelease.BindReleaseGrid)
        End Try

        Me.SetCurrentGridRow(lCurrentRow)

    End Sub

    Private Sub cmdClearDateInstalled_Click(sender As Object, e As EventArgs) Handles cmdClearDateInstalled.Click
        If Not IsNothing(moRelease) Then
            Dim lRelKey As Long
            Dim sRelID As String
            'get the release 
            lRelKey = dgRelease.Item(mlCurrentRow, dgReleaseCols.ReleaseKey).ToString()
            ' The ID is looked up only to name the release in the confirmation prompt.
            sRelID = moRelease.GetReleaseID(lRelKey)

            If MsgBox("Are you sure you want to clear the Date Installed for Release " & sRelID & "?", vbYesNo) = MsgBoxResult.Yes Then
                ' The reload flag is set on the opener and this window closed, instead of
                ' rebinding in place.
                moRelease.SetDateInstalled(lRelKey, True)
                frmOpener.mbReloadReleaseForm = True
                Me.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Any failure, including bad SMTP settings, is swallowed so that mailing problems never hide
    ''' the install result shown to the user.
    ''' </summary>
    Private Sub EmailErrors()
        Try
            Dim glob As New Chilkat.Global
            Call glob.UnlockBundle("YOUR-CHILKAT-UNLOCK-CODE")

            'send the results of the Installer
            Dim mm As New Chilkat.MailMan
            Dim email As New Chilkat.Email

            With mm
                .SmtpHost = moSettings.SMTPHost
                .SmtpUsername = moSettings.SMTPUserName
                .SmtpPassword = moSettings.SMTPPassword
                .SmtpAuthMethod = moSettings.SMTPAuthMethod
                .SmtpPort = moSettings.SMTPPort
                .SmtpSsl = moSettings.SMTPSSL
            End With

            With email
                .AddTo("install@updates.example", "install@updates.example")
                .From = "Update Manager"
                .Subject = "Installer Error"
                ' Reads the log for mlReleaseKey, so callers must set that field to the failing
                ' release before calling.
                .Body = moRelease.GetLogText(mlReleaseKey)
            End With
            mm.SendEmail(email)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' -1 is the sentinel for keeping the tracked row, so -1 itself can never be selected through
    ''' this method.
    ''' </summary>
    Private Sub SetCurrentGridRow(Optional ByVal SetRow As Long = -1)
        If SetRow = -1 Then SetRow = mlCurrentRow 'So I can pass in the current row to set. If I don't, set it to the current row

        If Not IsNothing(Me.dgRelease) Then
            Me.dgRelease.CurrentRowIndex = SetRow
        End If
    End Sub

    Private Sub UpdateStatusWindow(ByVal ms As String)

        ' Appends only when LogMessages.txt already exists in the application folder; nothing is
        ' created otherwise.
        If u.FileExists(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "LogMessages.txt") Then
            Dim oWrite As StreamWriter = New StreamWriter(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "LogMessages.txt", True)
            With oWrite
                Try
                    .WriteLine(ms)
                    .Close()
                Finally

                    oWrite = Nothing
                End Try
            End With
        End If
    End Sub

    Private Sub cmdInstallAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstallAll.Click

        ' A fresh view from the Release object, so changing its Sort here does not reorder the one
        ' bound to the grid.
        Dim dv As DataView = moRelease.BindReleaseGrid
        Dim dr As DataRowView
        Dim lKey As Long
        Dim sReleaseID As String = Nothing
        Dim bError As Boolean = False

        If MsgBox("Are you sure that you want to install all releases that haven't yet been installed?", vbYesNo, Me.Text) = MsgBoxResult.No Then Exit Sub
        cmdInstallAll.Text = "Installing All ..."
        Me.cmdInstall.Enabled = False
        Me.cmdInstallAll.Enabled = False
        Application.DoEvents()
        Try
            ' Ascending order installs the oldest pending release first, e.g. InstallOrder 1, 2,
            ' 3.
            dv.Sort = "InstallOrder"
            For Each dr In dv
                ' Only rows with an empty DateInstalled are installed; rows already installed are
                ' skipped.
                If u.OverrideNull(dr("DateInstalled")).Length = 0 Then
                    lKey = u.OverrideNull(dr("ReleaseKey"), 0)
                    ' Updated each pass so EmailErrors reports the release that just failed.
                    mlReleaseKey = lKey
                    sReleaseID = u.OverrideNull(dr("ReleaseID"))
                    Try
                        ' Every part is installed regardless of the checkboxes, and a failed
                        ' release does not stop the loop; later releases are still tried.
                        If moRelease.InstallNow(lKey, False, True, True, True, True) = False Then
                            bError = True
                            MsgBox("Errors occurred during the install of release " & sReleaseID & ".")
                            Me.EmailErrors()
                        End If
                    Catch ex As Exception
                        bError = True
                        MsgBox("Errors occurred during the install of release " & sReleaseID & ".")
                        Me.EmailErrors()
                    End Try
                End If
            Next
            ' bError only suppresses the success message; each failure has already shown its own
            ' message.
            If Not bError Then MsgBox("All Releases were installed successfully.")
        Catch ex As Exception
            ' Reports the last release ID reached, which may be Nothing if the error happened
            ' before any row was read.
            MsgBox("Errors occurred during the install of release " & sReleaseID & ".")
            Me.EmailErrors()
        Finally
            cmdInstallAll.Text = "Install All Releases"
            Me.cmdInstall.Enabled = True
            Me.cmdInstallAll.Enabled = True
            BindGrid(moRelease.BindReleaseGrid)
        End Try
    End Sub
    Private Sub cmdImport_Click(sender As Object, e As EventArgs) Handles cmdImport.Click
        'ask for the file to import
        Dim sFile As String
        If Me.OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            sFile = OpenFileDialog1.FileName
            ' Only files chosen in the dialog are imported; Cancel leaves the data untouched.
            If Not IsNothing(sFile) Then Me.ImportRelease(sFile)
        End If
    End Sub
    ''' <summary>
    ''' Import order: read ReleaseData.xml, check the target folder and the required release, upsert
    ''' the Release row, replace its file rows, extract the zip, then save.
    ''' </summary>
    Private Sub ImportRelease(ImportFile As String)
        'assumes we have the release file to import in the root directory where the installer runs from

        Dim sUpdateLocation As String = AppDomain.CurrentDomain.SetupInformation.ApplicationBase
        Dim oGlob As New Chilkat.Global
        oGlob.UnlockBundle("YOUR-CHILKAT-UNLOCK-CODE")

        Dim oZip As New Zip
        If Not oZip.OpenZip(ImportFile) Then
            MsgBox("Unable to open the Release File: " & ImportFile)
            Return
        End If

        'open metadata.xml so we can read the data - add to the ReleaseFile table.
        Dim oEntry As ZipEntry = oZip.GetEntryByName("ReleaseData.xml")
        If IsNothing(oEntry) Then
            MsgBox("ReleaseData.xml is missing from release file")
            Return
        End If
        'extract the metadata
        oEntry.ExtractInto(sUpdateLocation)

        'load into xml document
        Dim xDoc As New Xml.XmlDocument
        xDoc.Load(u.EndsWith(sUpdateLocation, "\") & "ReleaseData.xml")

        'find Release node
        Dim xNode As Xml.XmlElement
        Dim xSubNode As Xml.XmlElement
        Dim xfileNode As Xml.XmlElement

        If IsNothing(xDoc) Then
            MsgBox("ReleaseData.xml is invalid")
            Return
        End If
        xNode = xDoc.DocumentElement

        If IsNothing(xNode) Then
            MsgBox("ReleaseData.xml is invalid")
            Return
        End If

        'load the dataset with the current data
        moRelease.LoadReleaseData()

        'get release data from dataset, creating the new row if needed
        Dim ds As DORLEMEXUpdateManagerSupport.Data = moRelease.ReleaseDataSet
        Dim dv As DataView = ds.Release.DefaultView

        Dim nReleaseKey As Long = u.OverrideBlank(u.XMLGetAttrValue(xNode, "ReleaseKey"), 0, "")
        Dim sReleaseID As String = u.OverrideBlank(u.XMLGetAttrValue(xNode, "ReleaseID"))
        Dim sRequiresRelease As String = u.OverrideBlank(u.XMLGetAttrValue(xNode, "RequiresRelease"))
        Dim nInstallOrder As Long = u.OverrideBlank(u.XMLGetAttrValue(xNode, "InstallOrder"), 0, "")
        Dim nBackupDatabase As Int16 = u.OverrideBlank(u.XMLGetAttrValue(xNode, "BackupDatabase"), 0, "")
        Dim nPriority As Int16 = u.OverrideBlank(u.XMLGetAttrValue(xNode, "Priority"), 0, "")
        Dim sDescription = u.OverrideBlank(u.XMLGetAttrValue(xNode, "Description"))

        'the release folder has to stay inside the Releases directory
        Dim sReleasesFolder As String = u.EndsWith(sUpdateLocation, "\") & "Releases\"
        ' Rejects IDs that escape the folder, e.g. ReleaseID "..\Other" resolves outside Releases,
        ' while "R1" stays inside it.
        If Not IsInsideFolder(sReleasesFolder, sReleasesFolder & sReleaseID & "\Installx64\") Then
            MsgBox("ReleaseData.xml is invalid")
            Return
        End If

        'if we have a requires release, check to see if that has been imported. If not, we don't continue
        If sRequiresRelease.Length > 0 Then
            ' Quotes are doubled because RowFilter takes a string literal; an ID like O'Neil
            ' becomes O''Neil.
            dv.RowFilter = "ReleaseID = '" & sRequiresRelease.Replace("'", "''") & "'"
            If Not dv.Count > 0 Then
                MsgBox("This release requires release " & sRequiresRelease & " to be imported first.")
                Return
            End If
        End If

        'if a record exists, use it
        dv.RowFilter = "ReleaseKey = " & nReleaseKey
        Dim drv As DataRowView
        ' An existing key is updated in place, so importing the same release twice overwrites its
        ' fields and does not add a second row.
        If dv.Count > 0 Then
            drv = dv(0)
            drv.BeginEdit()
        Else
            'insert a new record
            drv = dv.AddNew
            drv.BeginEdit()
            drv("ReleaseKey") = nReleaseKey
        End If

        drv("ReleaseID") = sReleaseID
        drv("BackupDatabase") = nBackupDatabase
        drv("Priority") = nPriority
        drv("Description") = sDescription
        drv("InstallOrder") = nInstallOrder
        ' DateInstalled is not set here, so a re-imported row keeps its install date and a new row
        ' starts with none, which counts as pending.
        drv.EndEdit()


        'now see if we have a ReleaseFiles node
        Dim dv2 As DataView = ds.ReleaseFile.DefaultView
        'First clear any existing releasefile records
        dv2.RowFilter = "ReleaseKey = " & nReleaseKey
        Dim drv2 As DataRowView
        ' Always removes item 0 because deleted rows drop out of the view and Count shrinks until
        ' no file rows remain for the key.
        While (dv2.Count > 0)
            drv2 = dv2(0)
            drv2.Delete()
        End While

        'now add the add new releasefile records
        xSubNode = xNode.SelectSingleNode("releaseFiles")
        If Not IsNothing(xSubNode) Then
            'we have some manifest files
            For Each xfileNode In xSubNode.ChildNodes
                Dim nRelFileKey As Long = u.OverrideBlank(u.XMLGetNodeValue(xfileNode, "ReleaseFileKey"), 0, "")
                'see if release file exists, if not add it
                dv2.RowFilter = "ReleaseFileKey = " & nRelFileKey
                If dv2.Count > 0 Then
                    drv2 = dv2(0)
                    drv2.BeginEdit()
                Else
                    drv2 = dv2.AddNew
                    drv2.BeginEdit()
                    drv2("ReleaseFileKey") = nRelFileKey
                End If

                drv2("ReleaseKey") = u.OverrideBlank(u.XMLGetNodeValue(xfileNode, "ReleaseKey"), 0, "")
                drv2("FileName") = u.OverrideBlank(u.XMLGetNodeValue(xfileNode, "FileName"))
                drv2("Type") = u.OverrideBlank(u.XMLGetNodeValue(xfileNode, "Type"), 0, "")
                drv2("InstallOrder") = u.OverrideBlank(u.XMLGetNodeValue(xfileNode, "InstallOrder"), 0, "")
                drv2.EndEdit()
            Next
        End If

        'finally extract the install files into the Releases directory
        Dim sReleasePath As String = u.EndsWith(sUpdateLocation, "\") & "Releases\" & sReleaseID & "\Installx64\"
        u.FolderExists(sReleasePath, True)
        ' Extracts the whole zip, ReleaseData.xml included, and a failure returns before
        ' SaveReleases, so nothing is saved to disk in that case.
        If Not oZip.Extract(sReleasePath) Then
            MsgBox("Unable to import the release files. " & oZip.LastErrorText)
            Return
        End If

        'now save the dataset
        moRelease.ReleaseDataSet = ds
        moRelease.BuildReleaseNotes()
        moRelease.SaveReleases()
        Me.BindGrid(moRelease.BindReleaseGrid)

        MsgBox("Release " & sReleaseID & " imported successfully")

    End Sub

    ''' <summary>
    ''' The separator is appended to the base so a sibling folder is rejected, e.g.
    ''' C:\App\Releases2\x does not start with C:\App\Releases\.
    ''' </summary>
    Private Function IsInsideFolder(ByVal sBase As String, ByVal sPath As String) As Boolean
        Try
            Dim sFullBase As String = Path.GetFullPath(sBase).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Return Path.GetFullPath(sPath).StartsWith(sFullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Enumerated Constants"

    ''' <summary>
    ''' Column positions read from dgRelease.Item; they must follow the order of the column styles
    ''' added in BindGrid.
    ''' </summary>
    Private Enum dgReleaseCols
        ReleaseKey = 0
        ReleaseID = 1
        DateInstalled = 2

    End Enum

#End Region

End Class
