' Stand-in for ArchaicSoft.Framework.IO.TextStream, an outside library that no registry serves:
' only what GameLauncher calls, reading and writing one INI file of [section] and key=value lines.
Imports System.IO

Public Class TextStream

    Dim _File As String

    Public Sub New(ByVal File As String)
        _File = File
    End Sub

    ''' <summary>
    ''' Returns the value of Key in [Section], or "" when either is absent.
    ''' </summary>
    Public Function GetVar(ByVal Section As String, ByVal Key As String) As String
        Dim lines As List(Of String) = ReadLines()
        Dim i As Integer = FindKey(lines, Section, Key, Nothing)
        If i < 0 Then Return ""
        Return lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim()
    End Function

    ''' <summary>
    ''' Sets Key in [Section], adding the key or the section where absent, and writes the file.
    ''' </summary>
    Public Sub PutVar(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim lines As List(Of String) = ReadLines()
        Dim sectionLine As Integer = -1
        Dim i As Integer = FindKey(lines, Section, Key, sectionLine)
        If i >= 0 Then
            lines(i) = Key & "=" & Value
        Else
            If sectionLine < 0 Then
                lines.Add("[" & Section & "]")
                sectionLine = lines.Count - 1
            End If
            lines.Insert(sectionLine + 1, Key & "=" & Value)
        End If
        File.WriteAllLines(_File, lines)
    End Sub

    Private Function ReadLines() As List(Of String)
        If Not File.Exists(_File) Then Return New List(Of String)
        Return New List(Of String)(File.ReadAllLines(_File))
    End Function

    ' Index of the Key line in [Section], or -1; sectionLine gets the index of the [Section] line.
    Private Function FindKey(ByVal lines As List(Of String), ByVal Section As String, ByVal Key As String, ByRef sectionLine As Integer) As Integer
        Dim inSection As Boolean = False
        sectionLine = -1
        For i As Integer = 0 To lines.Count - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") Then
                inSection = String.Equals(line, "[" & Section & "]", StringComparison.OrdinalIgnoreCase)
                If inSection Then sectionLine = i
            ElseIf inSection AndAlso line.Contains("=") AndAlso
                String.Equals(line.Substring(0, line.IndexOf("="c)).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
