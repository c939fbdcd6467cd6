Imports System.IO
Imports Xunit

' The rules under the jobs: the XML editors that give the title and write Host, and the bars' fill.
Public Class PartsTests

    Private Shared Function TempFile(ByVal text As String) As String
        ' GetTempFileName creates an empty file with a unique name, which is then overwritten with
        ' the given XML.
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, text)
        Return path
    End Function

    <Fact>
    Public Sub LangEditorReadsAndWritesStringById()
        Dim editor As New XMLLangEditor(TempFile("<strings><string id=""other"">Other</string><string id=""gamename"">Old</string></strings>"))
        Assert.Equal("Old", editor.ReadNode("gamename"))
        ' A missing id reads as Nothing, not as an empty string.
        Assert.Null(editor.ReadNode("missing"))
        editor.WriteNode("gamename", "New")
        Assert.Equal("New", editor.ReadNode("gamename"))
        Assert.Equal("Other", editor.ReadNode("other"))
        ' Text with XML's special characters is written escaped, and can be written over again.
        editor.WriteNode("gamename", "Cats & <Dogs>")
        ' Reading back the exact text shows that the write escaped it and the read unescaped it.
        Assert.Equal("Cats & <Dogs>", editor.ReadNode("gamename"))
        editor.WriteNode("gamename", "New")
        Assert.Equal("New", editor.ReadNode("gamename"))
    End Sub

    <Fact>
    Public Sub ConfigEditorReadsAndWritesElement()
        Dim editor As New XMLClientConfigEditor(TempFile("<Config><MenuBG>bg.png</MenuBG><Host>old.example</Host></Config>"))
        Assert.Equal("bg.png", editor.ReadNode("MenuBG"))
        Assert.Null(editor.ReadNode("Missing"))
        editor.WriteNode("Host", "localhost")
        Assert.Equal("localhost", editor.ReadNode("Host"))
        Assert.Equal("bg.png", editor.ReadNode("MenuBG"))
        ' Text with XML's special characters is written escaped, and can be written over again.
        editor.WriteNode("Host", "a&b<c>")
        Assert.Equal("a&b<c>", editor.ReadNode("Host"))
        editor.WriteNode("Host", "localhost")
        Assert.Equal("localhost", editor.ReadNode("Host"))
    End Sub

    <Fact>
    Public Sub ProgressBarFillsShareOfValue()
        ' Fill width is 200 * (150 - 100) \ (300 - 100) = 50 pixels, so column 45 is red and
        ' column 55 is blue; Gradient is off, so both brushes are solid.
        Using bar As New ColoredProgressBar With {.Size = New Size(200, 10), .BackColor = Color.Blue, .ProgressBarColor = Color.Red,
                                                  .Minimum = 100, .Maximum = 300, .Value = 150}
            Using bmp As New Bitmap(200, 10)
                bar.DrawToBitmap(bmp, New Rectangle(0, 0, 200, 10))
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(45, 5).ToArgb())
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(55, 5).ToArgb())
                ' 1000 is clamped to Maximum 300, which makes the fill 200 * 200 \ 200 = 200
                ' pixels, the whole bar, so column 195 is red.
                bar.Value = 1000
                bar.DrawToBitmap(bmp, New Rectangle(0, 0, 200, 10))
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(195, 5).ToArgb())
            End Using
        End Using
    End Sub

End Class
