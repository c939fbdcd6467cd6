Imports System.IO
Imports System.Xml

Public Class XMLClientConfigEditor

    Private _File As String

    Public Sub New(File As String)
        _File = File
    End Sub

    Public Function ReadNode(ID As String)
        Dim s As String = GetAllText()
        Using reader As StringReader = New StringReader(s)
            Using xml As XmlReader = XmlReader.Create(reader)
                While xml.Read
                    ' Returns the first matching element's text, or Nothing when none exists.
                    If xml.IsStartElement(ID) Then
                        Return xml.ReadElementContentAsString
                    End If
                End While
            End Using
        End Using
    End Function

    Public Sub WriteNode(ID As String, text As String)
        ' Replaces every literal "<ID>value</ID>" match; elements with attributes or other spacing
        ' never match, so the file is rewritten unchanged. The old and the new value are matched and
        ' written escaped.
        Dim newFileText As String = My.Computer.FileSystem.ReadAllText(_File).Replace("<" & ID & ">" & Escape(ReadNode(ID)) & "</" & ID & ">", "<" & ID & ">" & Escape(text) & "</" & ID & ">")
        My.Computer.FileSystem.WriteAllText(_File, newFileText, False)
    End Sub

    ' The text as XML element content, with &, < and > written as entities.
    Private Function Escape(text As String) As String
        Return If(text, "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    Private Function GetAllText()
        Return IO.File.ReadAllText(_File)
    End Function

End Class
