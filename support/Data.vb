'the typed DataSet of releases and their files
Public Class Data
    Inherits DataSet

    ''' <summary>
    ''' Builds both tables in code. The ReleaseKey column of ReleaseFile ties each file to its
    ''' release, and no DataRelation is declared between the tables.
    ''' </summary>
    Public Sub New()
        DataSetName = "Data"
        Dim dt As DataTable = Tables.Add("Release")
        With dt.Columns
            ' The primary key lets Rows.Find look up a release, and lets Merge update a row with
            ' the same ReleaseKey instead of adding it twice.
            dt.PrimaryKey = {.Add("ReleaseKey", GetType(Long))}
            .Add("ReleaseID", GetType(String))
            .Add("InstallOrder", GetType(Long))
            .Add("BackupDatabase", GetType(Short))
            .Add("Priority", GetType(Short))
            .Add("Description", GetType(String))
            .Add("DateInstalled", GetType(Date))
            .Add("LogText", GetType(String))
        End With
        dt = Tables.Add("ReleaseFile")
        With dt.Columns
            dt.PrimaryKey = {.Add("ReleaseFileKey", GetType(Long))}
            .Add("ReleaseKey", GetType(Long))
            .Add("FileName", GetType(String))
            .Add("Type", GetType(Integer))
            .Add("InstallOrder", GetType(Long))
        End With
    End Sub

    Public ReadOnly Property Release As DataTable
        Get
            Return Tables("Release")
        End Get
    End Property

    Public ReadOnly Property ReleaseFile As DataTable
        Get
            Return Tables("ReleaseFile")
        End Get
    End Property

End Class
