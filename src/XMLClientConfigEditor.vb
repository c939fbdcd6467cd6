Imports System.Xml, System.IO

Public Class XMLClientConfigEditor

    Dim _File As String

    Public Sub New(ByVal File As String)
        _File = File
    End Sub

    ''' <summary>
    ''' Returns the first element named ID's content, or Nothing if absent.
    ''' </summary>
    Public Function ReadNode(ByVal ID As String)
        Dim content As String = GetAllText()

        Using reader As StringReader = New StringReader(content)
            Using xml = XmlReader.Create(reader)
                While xml.Read()
                    If xml.IsStartElement(ID) Then
                        Return xml.ReadElementContentAsString()
                    End If
                End While
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Matches only the literal "&lt;ID&gt;old&lt;/ID&gt;" text, so attributes leave the file
    ''' unchanged; the old and the new text are matched and written escaped.
    ''' </summary>
    Public Sub WriteNode(ByVal ID As String, ByVal text As String)
        Dim contents As String = My.Computer.FileSystem.ReadAllText(_File).Replace("<" & ID & ">" & Escape(ReadNode(ID)) & "</" & ID & ">", "<" & ID & ">" & Escape(text) & "</" & ID & ">")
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
