Imports System.Xml, System.IO

Public Class XMLLangEditor

    Dim _File As String

    Public Sub New(ByVal File As String)
        _File = File
    End Sub

    ''' <summary>
    ''' Returns the content of the first string element whose id attribute equals ID, or Nothing if
    ''' none does.
    ''' </summary>
    Public Function ReadNode(ByVal ID As String)
        Dim content As String = GetAllText()

        Using reader As StringReader = New StringReader(content)
            Using xml = XmlReader.Create(reader)
                While xml.Read()
                    If xml.IsStartElement("string") Then
                        If xml.GetAttribute("id") = ID Then
                            Return xml.ReadElementContentAsString()
                        End If
                    End If
                End While
            End Using
        End Using
    End Function

    Public Sub WriteNode(ByVal ID As String, ByVal text As String)
        ' Only matches a tag spelled exactly <string id="ID"> with no other attributes; every such
        ' occurrence is replaced. The old and the new text are matched and written escaped.
        Dim contents As String = My.Computer.FileSystem.ReadAllText(_File).Replace("<string id=""" & ID & """>" & Escape(ReadNode(ID)) & "</string>", "<string id=""" & ID & """>" & Escape(text) & "</string>")
        My.Computer.FileSystem.WriteAllText(_File, contents, False)

    End Sub

    ' The text as XML element content, with &, < and > written as entities.
    Private Function Escape(ByVal text As String) As String
        Return If(text, "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    Private Function GetAllText()

        Return System.IO.File.ReadAllText(_File)

    End Function

End Class
