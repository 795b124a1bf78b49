Partial Class Releases
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents dgRelease As System.Windows.Forms.DataGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtLogText As System.Windows.Forms.TextBox
    Friend WithEvents tabDetail As System.Windows.Forms.TabControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected WithEvents txtRelNotes As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdGetReleases As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdInstallAll As System.Windows.Forms.Button
    Friend WithEvents cmdClearDateInstalled As System.Windows.Forms.Button
    Friend WithEvents chkTaskManager As System.Windows.Forms.CheckBox
    Friend WithEvents chkWeb As System.Windows.Forms.CheckBox
    Friend WithEvents chkDB As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdInstall As System.Windows.Forms.Button
    Friend WithEvents cmdImport As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents chkConversion As CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim configurationAppSettings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Releases))
        Me.dgRelease = New System.Windows.Forms.DataGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabDetail = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtRelNotes = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txtLogText = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdImport = New System.Windows.Forms.Button()
        Me.cmdGetReleases = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdInstallAll = New System.Windows.Forms.Button()
        Me.cmdClearDateInstalled = New System.Windows.Forms.Button()
        Me.chkTaskManager = New System.Windows.Forms.CheckBox()
        Me.chkWeb = New System.Windows.Forms.CheckBox()
        Me.chkDB = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdInstall = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.chkConversion = New System.Windows.Forms.CheckBox()
        CType(Me.dgRelease, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabDetail.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgRelease
        '
        Me.dgRelease.DataMember = ""
        Me.dgRelease.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgRelease.Location = New System.Drawing.Point(32, 32)
        Me.dgRelease.Name = "dgRelease"
        Me.dgRelease.Size = New System.Drawing.Size(306, 304)
        Me.dgRelease.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Releases"
        '
        'tabDetail
        '
        Me.tabDetail.Controls.Add(Me.TabPage1)
        Me.tabDetail.Controls.Add(Me.TabPage2)
        Me.tabDetail.Location = New System.Drawing.Point(32, 344)
        Me.tabDetail.Name = "tabDetail"
        Me.tabDetail.SelectedIndex = 0
        Me.tabDetail.Size = New System.Drawing.Size(488, 232)
        Me.tabDetail.TabIndex = 6
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtRelNotes)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(480, 206)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Release Notes"
        '
        'txtRelNotes
        '
        Me.txtRelNotes.Location = New System.Drawing.Point(8, 8)
        Me.txtRelNotes.Multiline = True
        Me.txtRelNotes.Name = "txtRelNotes"
        Me.txtRelNotes.ReadOnly = CType(configurationAppSettings.GetValue("txtRelNotes.ReadOnly", GetType(System.Boolean)), Boolean)
        Me.txtRelNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRelNotes.Size = New System.Drawing.Size(440, 192)
        Me.txtRelNotes.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtLogText)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(480, 206)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Installation Log"
        '
        'txtLogText
        '
        Me.txtLogText.Location = New System.Drawing.Point(8, 8)
        Me.txtLogText.Multiline = CType(configurationAppSettings.GetValue("TextBox1.Multiline", GetType(System.Boolean)), Boolean)
        Me.txtLogText.Name = "txtLogText"
        Me.txtLogText.ReadOnly = True
        Me.txtLogText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLogText.Size = New System.Drawing.Size(440, 192)
        Me.txtLogText.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdImport)
        Me.GroupBox1.Controls.Add(Me.cmdGetReleases)
        Me.GroupBox1.Location = New System.Drawing.Point(352, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(176, 96)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Releases"
        '
        'cmdImport
        '
        Me.cmdImport.Location = New System.Drawing.Point(16, 56)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(144, 24)
        Me.cmdImport.TabIndex = 16
        Me.cmdImport.Text = "Import a Release"
        '
        'cmdGetReleases
        '
        Me.cmdGetReleases.Location = New System.Drawing.Point(16, 20)
        Me.cmdGetReleases.Name = "cmdGetReleases"
        Me.cmdGetReleases.Size = New System.Drawing.Size(144, 24)
        Me.cmdGetReleases.TabIndex = 15
        Me.cmdGetReleases.Text = "Get Latest Releases"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkConversion)
        Me.GroupBox2.Controls.Add(Me.cmdInstallAll)
        Me.GroupBox2.Controls.Add(Me.cmdClearDateInstalled)
        Me.GroupBox2.Controls.Add(Me.chkTaskManager)
        Me.GroupBox2.Controls.Add(Me.chkWeb)
        Me.GroupBox2.Controls.Add(Me.chkDB)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.cmdInstall)
        Me.GroupBox2.Location = New System.Drawing.Point(352, 115)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(176, 221)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Install"
        '
        'cmdInstallAll
        '
        Me.cmdInstallAll.Location = New System.Drawing.Point(16, 182)
        Me.cmdInstallAll.Name = "cmdInstallAll"
        Me.cmdInstallAll.Size = New System.Drawing.Size(144, 24)
        Me.cmdInstallAll.TabIndex = 20
        Me.cmdInstallAll.Text = "Install All Releases"
        '
        'cmdClearDateInstalled
        '
        Me.cmdClearDateInstalled.Location = New System.Drawing.Point(16, 19)
        Me.cmdClearDateInstalled.Name = "cmdClearDateInstalled"
        Me.cmdClearDateInstalled.Size = New System.Drawing.Size(144, 24)
        Me.cmdClearDateInstalled.TabIndex = 19
        Me.cmdClearDateInstalled.Text = "Clear Date Installed"
        '
        'chkTaskManager
        '
        Me.chkTaskManager.Location = New System.Drawing.Point(64, 95)
        Me.chkTaskManager.Name = "chkTaskManager"
        Me.chkTaskManager.Size = New System.Drawing.Size(96, 24)
        Me.chkTaskManager.TabIndex = 18
        Me.chkTaskManager.Text = "Task Manager"
        '
        'chkWeb
        '
        Me.chkWeb.Location = New System.Drawing.Point(64, 71)
        Me.chkWeb.Name = "chkWeb"
        Me.chkWeb.Size = New System.Drawing.Size(54, 24)
        Me.chkWeb.TabIndex = 17
        Me.chkWeb.Text = "Web"
        '
        'chkDB
        '
        Me.chkDB.Location = New System.Drawing.Point(64, 47)
        Me.chkDB.Name = "chkDB"
        Me.chkDB.Size = New System.Drawing.Size(54, 24)
        Me.chkDB.TabIndex = 16
        Me.chkDB.Text = "DB"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Install:"
        '
        'cmdInstall
        '
        Me.cmdInstall.Location = New System.Drawing.Point(16, 145)
        Me.cmdInstall.Name = "cmdInstall"
        Me.cmdInstall.Size = New System.Drawing.Size(144, 24)
        Me.cmdInstall.TabIndex = 14
        Me.cmdInstall.Text = "Install Selected Release"
        '
        'chkConversion
        '
        Me.chkConversion.Location = New System.Drawing.Point(64, 117)
        Me.chkConversion.Name = "chkConversion"
        Me.chkConversion.Size = New System.Drawing.Size(96, 24)
        Me.chkConversion.TabIndex = 21
        Me.chkConversion.Text = "Conversion"
        '
        'Releases
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(536, 590)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.tabDetail)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgRelease)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Releases"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Releases"
        CType(Me.dgRelease, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabDetail.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
