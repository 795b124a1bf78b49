Imports System.Xml

'small helpers for files, folders, nulls and xml
Public Class Utilities

    Public Function FileExists(ByVal sFile As String) As Boolean
        Return File.Exists(sFile)
    End Function

    'True when the folder exists; bCreate makes it when it doesn't
    Public Function FolderExists(ByVal sFolder As String, Optional ByVal bCreate As Boolean = False) As Boolean
        If Not Directory.Exists(sFolder) AndAlso bCreate Then Directory.CreateDirectory(sFolder)
        Return Directory.Exists(sFolder)
    End Function

    'the value as text, or the default where it is null
    Public Function OverrideNull(ByVal oValue As Object, Optional ByVal oDefault As Object = "") As String
        If IsNothing(oValue) OrElse IsDBNull(oValue) Then Return oDefault.ToString
        Return oValue.ToString
    End Function

    'the value, or the default where it is null or equals the blank value
    Public Function OverrideBlank(ByVal oValue As Object, Optional ByVal oDefault As Object = "", Optional ByVal oBlank As Object = "") As Object
        If IsNothing(oValue) OrElse IsDBNull(oValue) OrElse oValue.ToString = oBlank.ToString Then Return oDefault
        Return oValue
    End Function

    Public Function XMLGetAttrValue(ByVal xElement As XmlElement, ByVal sAttribute As String) As String
        Return xElement.GetAttribute(sAttribute)
    End Function

    'the text of the element's first child element of that name, or "" where it has none
    Public Function XMLGetNodeValue(ByVal xElement As XmlElement, ByVal sChild As String) As String
        Dim xChild As XmlNode = xElement.Item(sChild)
        If IsNothing(xChild) Then Return ""
        Return xChild.InnerText
    End Function

    'the text, with the ending added where it lacks it
    Public Function EndsWith(ByVal sText As String, ByVal sEnding As String) As String
        If sText.EndsWith(sEnding) Then Return sText
        Return sText & sEnding
    End Function

End Class
