'Replaces Chilkat's Global, Zip and ZipEntry here (no registry serves Chilkat): only what the
'program calls, handing on to System.IO.Compression.
Imports System.IO.Compression

Public Class [Global]

    'this replacement has no unlock codes: it refuses every one, and nothing in it needs one
    Public Function UnlockBundle(ByVal sCode As String) As Boolean
        Return False
    End Function

End Class

Public Class Zip

    Private moArchive As ZipArchive

    Public Property LastErrorText As String = ""

    Public Function OpenZip(ByVal sPath As String) As Boolean
        Try
            moArchive = ZipFile.OpenRead(sPath)
            Return True
        Catch ex As Exception
            LastErrorText = ex.Message
            Return False
        End Try
    End Function

    Public Function GetEntryByName(ByVal sName As String) As ZipEntry
        Dim oEntry As ZipArchiveEntry = moArchive.GetEntry(sName)
        If IsNothing(oEntry) Then Return Nothing
        Return New ZipEntry(oEntry)
    End Function

    'extracts every entry under the folder, over files already there
    Public Function Extract(ByVal sFolder As String) As Boolean
        Try
            For Each oEntry As ZipArchiveEntry In moArchive.Entries
                Call New ZipEntry(oEntry).ExtractInto(sFolder)
            Next
            Return True
        Catch ex As Exception
            LastErrorText = ex.Message
            Return False
        End Try
    End Function

End Class

Public Class ZipEntry

    Private moEntry As ZipArchiveEntry

    Friend Sub New(ByVal oEntry As ZipArchiveEntry)
        moEntry = oEntry
    End Sub

    'extracts the entry under the folder by its path in the zip, over a file already there
    Public Function ExtractInto(ByVal sFolder As String) As Boolean
        Dim sTarget As String = Path.Combine(sFolder, moEntry.FullName)
        Directory.CreateDirectory(Path.GetDirectoryName(sTarget))
        If moEntry.Name.Length > 0 Then moEntry.ExtractToFile(sTarget, True)
        Return True
    End Function

End Class
