Imports System.Xml
''' <summary>
''' Settings in an XML file: one element per section under the root, one child element per key.
''' A bare file name is the file in the program folder.
''' </summary>
Public Class clsXMLCfgFile

    Private ReadOnly FileName As String

    Public Sub New(ByVal aFileName As String)
        FileName = aFileName
        If Not IO.Path.IsPathRooted(FileName) Then FileName = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName)
    End Sub

    Private Function Load() As XmlDocument
        Dim doc As New XmlDocument
        If IO.File.Exists(FileName) Then doc.Load(FileName)
        If doc.DocumentElement Is Nothing Then doc.AppendChild(doc.CreateElement("configuration"))
        Return doc
    End Function

    ''' <summary>
    ''' Element 0 tells whether the key was found, element 1 is its value, or aValue when the file,
    ''' section or key is missing.
    ''' </summary>
    Public Function GetConfigInfo(ByVal aSection As String, ByVal aKey As String, ByVal aValue As String) As Object()
        Dim section As XmlElement = Load().DocumentElement(aSection)
        If section Is Nothing OrElse section(aKey) Is Nothing Then Return New Object() {False, aValue}
        Return New Object() {True, section(aKey).InnerText}
    End Function

    Public Function WriteConfigInfo(ByVal aSection As String, ByVal aKey As String, ByVal aValue As String) As Boolean
        Dim doc As XmlDocument = Load()
        Dim section As XmlElement = doc.DocumentElement(aSection)
        If section Is Nothing Then section = doc.DocumentElement.AppendChild(doc.CreateElement(aSection))
        If section(aKey) Is Nothing Then section.AppendChild(doc.CreateElement(aKey))
        section(aKey).InnerText = aValue
        doc.Save(FileName)
        Return True
    End Function
End Class
