Imports System.ComponentModel
Imports System.Net
Imports System.IO
Imports ArchaicSoft.Framework.IO
Public Class Form1
    ''' <summary>
    ''' Supplies the window title through its "gamename" node.
    ''' </summary>
    Dim xml As New XMLLangEditor(My.Application.Info.DirectoryPath & "\Resources\languages\Client.English.xml")
    ''' <summary>
    ''' Supplies the file names of the background ("MenuBG") and logo ("Logo") images, both resolved
    ''' inside Resources\gui.
    ''' </summary>
    Dim confxml As New XMLClientConfigEditor(My.Application.Info.DirectoryPath & "\Resources\Config.xml")
    ''' <summary>
    ''' Opened in Form1_Load and used throughout: its "config" section holds the colors, both URLs
    ''' and the installed version, which processversion writes back.
    ''' </summary>
    Dim ini As TextStream
    Private WithEvents cinfo As New WebClient()
    Private WithEvents cversion As New WebClient()
    Private WithEvents cdownloader As New WebClient()
    ''' <summary>
    ''' Handshake between processversion and the download events: it is set False before each
    ''' download and set True again when that download completes.
    ''' </summary>
    Dim completeddownload As Boolean = True
    Private WithEvents zip1 As Ionic.Zip.ZipFile
    ''' <summary>
    ''' The last manifest text cversion received, kept so ColoredButton2 can replay it; it stays
    ''' empty if that download fails, which makes ColoredButton2 do nothing.
    ''' </summary>
    Private versioninfo As String = ""
    Dim currentname As String = ""
    ''' <summary>
    ''' Cleared at the start of each processversion run and set by each completed download; a
    ''' non-Nothing value stops the remaining manifest entries.
    ''' </summary>
    Private downloaderror As Exception
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The ini file must be opened first, because every color and URL below is read from it.
        ini = New TextStream(My.Application.Info.DirectoryPath & "\config.ini")
        Me.Text = xml.ReadNode("gamename")

        Me.BackgroundImage = Image.FromFile(My.Application.Info.DirectoryPath & "\Resources\gui\" & confxml.ReadNode("MenuBG"))
        Panel1.BackgroundImage = Image.FromFile(My.Application.Info.DirectoryPath & "\Resources\gui\event3responses.png")

        LogoP.Load(My.Application.Info.DirectoryPath & "\Resources\gui\" & confxml.ReadNode("Logo"))

        Me.ForeColor = Color.FromName(ini.GetVar("config", "fontcolor"))

        ColoredProgressBar2.BackColor = Color.FromName(ini.GetVar("config", "backcolor1"))
        ColoredProgressBar2.BackColor2 = Color.FromName(ini.GetVar("config", "backcolor2"))
        ColoredProgressBar1.BackColor = Color.FromName(ini.GetVar("config", "backcolor1"))
        ColoredProgressBar1.BackColor2 = Color.FromName(ini.GetVar("config", "backcolor2"))

        ColoredProgressBar2.ProgressBarColor = Color.FromName(ini.GetVar("config", "color1"))
        ColoredProgressBar2.ProgressBarColor2 = Color.FromName(ini.GetVar("config", "color2"))
        ColoredProgressBar1.ProgressBarColor = Color.FromName(ini.GetVar("config", "color1"))
        ColoredProgressBar1.ProgressBarColor2 = Color.FromName(ini.GetVar("config", "color2"))

        ColoredButton1.BackColor = Color.FromName(ini.GetVar("config", "backcolor2"))
        ColoredButton1.Color = Color.FromName(ini.GetVar("config", "color1"))
        ColoredButton1.Color2 = Color.FromName(ini.GetVar("config", "color2"))

        ColoredButton2.BackColor = Color.FromName(ini.GetVar("config", "backcolor2"))
        ColoredButton2.Color = Color.FromName(ini.GetVar("config", "color1"))
        ColoredButton2.Color2 = Color.FromName(ini.GetVar("config", "color2"))

        ' The news and manifest downloads run in parallel; each finishes in its own Completed
        ' handler.
        Dim newsurl As New Uri(ini.GetVar("config", "newsurl"))

        cinfo.DownloadStringAsync(newsurl)

        Dim updateurl As New Uri(ini.GetVar("config", "mainfileurl"))

        cversion.DownloadStringAsync(updateurl)
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub cinfo_DownloadStringCompleted(sender As Object, e As DownloadStringCompletedEventArgs) Handles cinfo.DownloadStringCompleted

        ' Shows either the news text or the download error message in the same box.
        News.Text = If(e.Error Is Nothing, e.Result, e.Error.Message)
    End Sub

    ''' <summary>
    ''' The manifest is fully applied, including any downloads and extraction, before the buttons
    ''' are enabled and its text is stored.
    ''' </summary>
    Private Sub cversion_DownloadStringCompleted(sender As Object, e As DownloadStringCompletedEventArgs) Handles cversion.DownloadStringCompleted
        If e.Error IsNot Nothing Then
            Info.Text = e.Error.Message
            Return
        End If
        processversion(e.Result)
        ColoredButton1.Enabled = True
        ColoredButton2.Enabled = True
        versioninfo = e.Result
    End Sub

    ''' <summary>
    ''' Applies a manifest of entries separated by ";" with fields separated by "|". An entry
    ''' "unzip|N|url" downloads and extracts url when the stored version is below N, and
    ''' "setversion|N" raises the stored version to N; any other entry only advances the bar. Val
    ''' compares numerically, so with version 2 the manifest "unzip|1|a;unzip|3|b;setversion|3"
    ''' skips a, fetches b, then stores 3.
    ''' </summary>
    Private Sub processversion(text As String)
        Dim myversion As String = ini.GetVar("config", "version")
        Dim tags As String() = text.Split(";")
        ColoredProgressBar2.Maximum = tags.Count
        ColoredProgressBar2.Value = 0
        downloaderror = Nothing
        For Each line In tags
            If line.ToLower().Trim().Trim(Environment.NewLine).StartsWith("unzip|") Then
                Dim fields As String() = line.Split("|"c)
                If Val(myversion) < Val(fields(1)) Then
                    completeddownload = False
                    ' Every archive is saved to the same download.zip, which Unzip deletes after
                    ' extracting.
                    cdownloader.DownloadFileAsync(New Uri(fields(2)), My.Application.Info.DirectoryPath & "\download.zip")
                    ' The name after the last "/" of the URL is used only in the progress text.
                    currentname = fields(2).Substring(fields(2).LastIndexOf("/") + 1)

                    ' DoEvents lets the DownloadFileCompleted event run on this thread. That
                    ' handler also runs Unzip, so this loop resumes only after extraction has
                    ' finished. Without pumping messages, the flag would never change.
                    Do Until completeddownload = True
                        Windows.Forms.Application.DoEvents()
                    Loop
                    ' Stopping here also skips any later setversion entries, so the stored version
                    ' does not move past a failed archive.
                    If downloaderror IsNot Nothing Then Exit For
                End If
            ElseIf line.ToLower().Trim().StartsWith("setversion|") Then
                Dim fields As String() = line.Split("|"c)
                If Val(myversion) < Val(fields(1)) Then
                    myversion = fields(1)
                    ' The version is saved right away, so a later run compares against it.
                    ini.PutVar("config", "version", myversion)

                End If
            ElseIf line.ToLower().Trim().StartsWith("//") Then

            End If
            ' Every entry counts here, including comments and the empty entry left by a trailing
            ' ";".
            ColoredProgressBar2.Value += 1
        Next

        Info.Text = If(downloaderror Is Nothing, "Done", downloaderror.Message)
    End Sub

    Private Sub cdownloader_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles cdownloader.DownloadProgressChanged
        ColoredProgressBar1.Maximum = e.TotalBytesToReceive
        ColoredProgressBar1.Value = e.BytesReceived

        ' Produces text such as "Work 1/3 - Downloading b.zip 40%".
        Info.Text = "Work " + CStr(ColoredProgressBar2.Value) + "/" + CStr(ColoredProgressBar2.Maximum) + " - Downloading " + currentname + " " + CStr(e.ProgressPercentage) + "%"
    End Sub

    Private Sub cdownloader_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs) Handles cdownloader.DownloadFileCompleted
        ' The wait loop only rechecks this flag after the whole handler returns, so setting it
        ' before Unzip does not let processversion continue early.
        completeddownload = True
        cdownloader.Dispose()
        downloaderror = e.Error
        ' Extraction happens only if the download succeeded; otherwise processversion sees the
        ' error and stops.
        If e.Error Is Nothing Then Unzip()
    End Sub
    ''' <summary>
    ''' Extracts download.zip into the application directory, overwriting existing files, and then
    ''' deletes the archive.
    ''' </summary>
    Private Sub Unzip()
        Dim ZipToUnpack As String = My.Application.Info.DirectoryPath & "\download.zip"
        Dim UnZipDir As String = My.Application.Info.DirectoryPath
        Using archive = Ionic.Zip.ZipFile.Read(ZipToUnpack)
            AddHandler archive.ExtractProgress,
                           AddressOf MyExtractProgress
            Dim e As Ionic.Zip.ZipEntry
            For Each e In archive
                ' An entry is extracted only if its resolved path lies under the application
                ' directory; for example, "..\x.dll" resolves outside it and is skipped.
                If Path.GetFullPath(Path.Combine(UnZipDir, e.FileName)).StartsWith(Path.GetFullPath(UnZipDir) & Path.DirectorySeparatorChar) Then
                    e.Extract(UnZipDir, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
                End If
            Next
            completeddownload = True
        End Using
        ' Deletion is retried until the file is gone, and each failed attempt is ignored.
        While (IO.File.Exists(ZipToUnpack))
            Try
                IO.File.Delete(ZipToUnpack)
            Catch ex As Exception

            End Try
        End While

    End Sub

    ''' <summary>
    ''' Attached in Unzip, so it reports entry counts for the archive being extracted.
    ''' </summary>
    Private Sub MyExtractProgress(ByVal sender As Object, ByVal e As Ionic.Zip.ExtractProgressEventArgs)
        ColoredProgressBar1.Maximum = e.EntriesTotal
        ColoredProgressBar1.Value = e.EntriesExtracted


        Info.Text = "Work " + CStr(ColoredProgressBar2.Value) + "/" + CStr(ColoredProgressBar2.Maximum) + " - Extracting " + currentname + " " + CStr(e.EntriesExtracted) + "/" + CStr(e.EntriesTotal)
    End Sub

    ''' <summary>
    ''' Shows the same extraction text as MyExtractProgress, but for events raised by zip1.
    ''' </summary>
    Private Sub zip1_ExtractProgress(ByVal sender As Object, ByVal e As Ionic.Zip.ExtractProgressEventArgs) Handles zip1.ExtractProgress
        ColoredProgressBar1.Maximum = e.EntriesTotal
        ColoredProgressBar1.Value = e.EntriesExtracted

        Info.Text = "Work " + CStr(ColoredProgressBar2.Value) + "/" + CStr(ColoredProgressBar2.Maximum) + " - Extracting " + currentname + " " + CStr(e.EntriesExtracted) + "/" + CStr(e.EntriesTotal)
    End Sub

    ''' <summary>
    ''' Forces a full reinstall by resetting the stored version to "0" and replaying the saved
    ''' manifest. The buttons are disabled meanwhile, because DoEvents would otherwise let them
    ''' start a second run.
    ''' </summary>
    Private Sub ColoredButton2_Click(sender As Object, e As EventArgs) Handles ColoredButton2.Click
        If versioninfo <> "" Then
            ini.PutVar("config", "version", "0")
            ColoredButton1.Enabled = False
            ColoredButton2.Enabled = False
            processversion(versioninfo)
            ColoredButton1.Enabled = True
            ColoredButton2.Enabled = True
        End If
    End Sub

    Private Sub ColoredButton1_Click(sender As Object, e As EventArgs) Handles ColoredButton1.Click
        ' Launches client.exe from the application directory.
        Process.Start(My.Application.Info.DirectoryPath & "\client.exe")

    End Sub

    Private Sub ColoredButton1_Load(sender As Object, e As EventArgs) Handles ColoredButton1.Load

    End Sub
End Class
