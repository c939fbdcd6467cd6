Imports System.IO
Imports System.Xml

Public Class XMLLangEditor

    Dim _File As String

    Sub New(File As String)

        _File = File

    End Sub

    ''' <summary>
    ''' Returns the first matching entry's content, or Nothing when no "string" element has this id.
    ''' </summary>
    Public Function ReadNode(ID As String)

        Dim _text As String = GetAllText()

        Using strReader As New StringReader(_text)
            Using xmlReader As XmlReader = XmlReader.Create(strReader)

                While xmlReader.Read()
                    If xmlReader.IsStartElement("string") Then
                        If xmlReader.GetAttribute("id") = ID Then
                            Return xmlReader.ReadElementContentAsString
                        End If
                    End If
                End While

            End Using
        End Using

    End Function

    Public Sub WriteNode(ID As String, text As String)

        ' Only the literal form <string id="ID">current text</string> is matched; every such
        ' occurrence is replaced, and if none match, the file is rewritten unchanged. The old and the
        ' new text are matched and written escaped.
        Dim _newContents As String = My.Computer.FileSystem.ReadAllText(_File).Replace("<string id=" & Chr(34) & ID & Chr(34) & ">" & Escape(ReadNode(ID)) & "</string>", "<string id=" & Chr(34) & ID & Chr(34) & ">" & Escape(text) & "</string>")
        My.Computer.FileSystem.WriteAllText(_File, _newContents, False)

    End Sub

    ' The text as XML element content, with &, < and > written as entities.
    Private Function Escape(text As String) As String
        Return If(text, "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    Private Function GetAllText()

        Return File.ReadAllText(_File)

    End Function

End Class
