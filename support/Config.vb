Imports System.Configuration

'the site's settings, read from the program's appSettings
Public Class Config

    ''' <summary>
    ''' OverrideNull turns a key missing from appSettings into "", so none of the string settings
    ''' read below is ever Nothing.
    ''' </summary>
    Public SiteID As String
    Public UpdateURL As String
    Public ConnectionString As String
    Public WebPath As String
    Public TaskManagerPath As String
    Public SMTPHost As String
    Public SMTPPort As Integer
    Public SMTPUserName As String
    Public SMTPPassword As String
    Public SMTPAuthMethod As String
    Public SMTPSSL As Boolean

    Public Sub New()
        Dim oSettings As Specialized.NameValueCollection = ConfigurationManager.AppSettings
        Dim u As New Utilities

        SiteID = u.OverrideNull(oSettings("SiteID"))
        UpdateURL = u.OverrideNull(oSettings("UpdateURL"))
        ConnectionString = u.OverrideNull(oSettings("ConnectionString"))
        WebPath = u.OverrideNull(oSettings("WebPath"))
        TaskManagerPath = u.OverrideNull(oSettings("TaskManagerPath"))
        SMTPHost = u.OverrideNull(oSettings("SMTPHost"))
        ' OverrideBlank gives 25 for a missing or empty SMTPPort; any other text, such as "587",
        ' is converted to Integer when assigned.
        SMTPPort = u.OverrideBlank(oSettings("SMTPPort"), 25)
        SMTPUserName = u.OverrideNull(oSettings("SMTPUserName"))
        SMTPPassword = u.OverrideNull(oSettings("SMTPPassword"))
        SMTPAuthMethod = u.OverrideNull(oSettings("SMTPAuthMethod"))
        ' A missing or empty SMTPSSL gives False; the text "True" or "true" converts to True when
        ' assigned.
        SMTPSSL = u.OverrideBlank(oSettings("SMTPSSL"), False)
    End Sub

End Class
