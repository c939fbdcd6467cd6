Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports ArchaicSoft.Framework.IO
Imports Ionic.Zip
Public Class Form1
    ''' <summary>
    ''' Set while the left button is held on the form or the logo, so that the move handler drags
    ''' the window along with the pointer.
    ''' </summary>
    Public MoveForm As Boolean
    ''' <summary>
    ''' Pointer position at mouse-down, relative to the control that raised the event, used as the
    ''' anchor for the drag offset.
    ''' </summary>
    Public MoveForm_MousePosition As Point

    Public Sub MoveForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
        MyBase.MouseDown, LogoP.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveForm = True
            Me.Cursor = Cursors.NoMove2D
            MoveForm_MousePosition = e.Location
        End If
    End Sub

    Public Sub MoveForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
 MyBase.MouseMove, LogoP.MouseMove
        If MoveForm = True Then
            ' Moves the form by how far the pointer has moved from the anchor. For example,
            ' pressing at (10,10) and moving to (15,12) shifts the window by (5,2), which puts the
            ' pointer back at the anchor point.
            Me.Location = Me.Location + (e.Location - MoveForm_MousePosition)
        End If
    End Sub

    Public Sub MoveForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
      MyBase.MouseUp, LogoP.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveForm = False
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Supplies the localized strings, such as the window title read in Form1_Load.
    ''' </summary>
    Private xml As New XMLLangEditor(My.Application.Info.DirectoryPath & "\Resources\languages\Client.English.xml")

    ''' <summary>
    ''' Supplies image file names for the GUI and receives the new Host value when a setip entry is
    ''' applied.
    ''' </summary>
    Private confxml As New XMLClientConfigEditor(My.Application.Info.DirectoryPath & "\Resources\Config.xml")

    Private WithEvents cinfo As New WebClient

    Private WithEvents cversion As New WebClient

    Private WithEvents cdownloader As New WebClient

    ''' <summary>
    ''' Opened in Form1_Load on config.ini, which holds the colors, the news and manifest URLs, and
    ''' the installed version number.
    ''' </summary>
    Private ini As TextStream

    ''' <summary>
    ''' Starts True and is set back to True by the completion handler. processversion clears it
    ''' before each download and waits on it.
    ''' </summary>
    Private completeddownload As Boolean = True

    Private WithEvents zip1 As ZipFile

    Private versioninfo As String = ""

    ''' <summary>
    ''' File name shown in the status text: the part of the URL after its last "/", so a URL ending
    ''' "/files/patch1.zip" gives "patch1.zip".
    ''' </summary>
    Private currentname As String = ""

    ''' <summary>
    ''' Error from the most recent download. processversion clears it first and stops at the first
    ''' entry that sets it.
    ''' </summary>
    Private downloaderror As Exception

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ini = New TextStream(My.Application.Info.DirectoryPath & "\config.ini")
        Me.Text = xml.ReadNode("gamename")


        ' Any failure in this block, such as a missing image or a bad key, silently skips the
        ' remaining assignments. Whatever was set before the failure stays.
        Try
            Using fstream As FileStream = New FileStream(My.Application.Info.DirectoryPath & "\Resources\gui\" & confxml.ReadNode("MenuBG"), FileMode.Open, FileAccess.Read)
                Me.BackgroundImage = Image.FromStream(fstream)
            End Using

            Using fstream2 As FileStream = New FileStream(My.Application.Info.DirectoryPath & "\Resources\gui\event3responses.png", FileMode.Open, FileAccess.Read)
                Me.Panel1.BackgroundImage = Image.FromStream(fstream2)
            End Using

            Using fstream3 As FileStream = New FileStream(My.Application.Info.DirectoryPath & "\Resources\gui\" & confxml.ReadNode("Logo"), FileMode.Open, FileAccess.Read)
                Me.LogoP.Image = Image.FromStream(fstream3)
            End Using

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
        Catch ex As Exception

        End Try


        ' Both requests run at the same time. Their results arrive through the
        ' DownloadStringCompleted handlers below.
        cinfo.DownloadStringAsync(New Uri(ini.GetVar("config", "newsurl")))
        cversion.DownloadStringAsync(New Uri(ini.GetVar("config", "mainfileurl")))

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub cinfo_DownloadStringCompleted(sender As Object, e As System.Net.DownloadStringCompletedEventArgs) _
        Handles cinfo.DownloadStringCompleted
        News.Text = If(e.Error Is Nothing, e.Result, e.Error.Message)
    End Sub

    Private Sub cversion_DownloadStringCompleted(sender As Object, e As System.Net.DownloadStringCompletedEventArgs) _
        Handles cversion.DownloadStringCompleted
        ' On failure the update buttons stay in their designer state and versioninfo stays empty,
        ' so the repair button does nothing.
        If e.Error IsNot Nothing Then
            Info.Text = e.Error.Message
            Return
        End If
        processversion(e.Result)
        ColoredButton1.Enabled = True
        ColoredButton2.Enabled = True
        ' Cached so the repair button can replay the same manifest without fetching it again.
        versioninfo = e.Result
    End Sub


    Private Sub processversion(ByVal text As String)
        ExitButton.Enabled = False
        Dim myversion As String = ini.GetVar("config", "version")
        ' Manifest format: entries are separated by ";" and fields by "|". The entries are
        ' unzip|version|url, setversion|version, setip|version|host, and "//" comment lines. Any
        ' trailing empty entry still counts toward the progress maximum.
        Dim tags As String() = text.Split(New [Char]() {";"c})
        ColoredProgressBar2.Maximum = tags.Count()
        ColoredProgressBar2.Value = 0
        downloaderror = Nothing
        For Each line In tags
            If line.ToLower().Trim().Trim(Environment.NewLine).StartsWith("unzip|") Then
                Dim fields As String() = line.Split(New [Char]() {"|"c})
                ' Val compares the versions numerically. With stored version "2", the entry
                ' "unzip|3|..." is downloaded and "unzip|2|..." is skipped.
                If Val(myversion) < Val(fields(1)) Then
                    completeddownload = False
                    cdownloader.DownloadFileAsync(New Uri(fields(2)), My.Application.Info.DirectoryPath & "\download.zip")
                    currentname = fields(2).Substring(fields(2).LastIndexOf("/") + 1)
                    ' Pumps window messages so the WebClient events can run on this thread. The
                    ' completion handler runs Unzip before returning, so when this loop ends the
                    ' archive has already been extracted.
                    While completeddownload = False
                        Application.DoEvents()
                    End While
                    ' Stops at a failed download, so any later setversion entries do not record a
                    ' version whose files never arrived.
                    If downloaderror IsNot Nothing Then Exit For
                End If
            ElseIf line.ToLower().Trim().StartsWith("setversion|") Then
                Dim fields As String() = line.Split(New [Char]() {"|"c})
                If Val(myversion) < Val(fields(1)) Then
                    ' Updates the in-memory version as well, so later entries in the same manifest
                    ' at or below this version are skipped.
                    myversion = fields(1)
                    ini.PutVar("config", "version", myversion)
                End If
            ElseIf line.ToLower().Trim().StartsWith("setip|") Then
                Dim fields As String() = line.Split(New [Char]() {"|"c})
                If Val(myversion) < Val(fields(1)) Then
                    confxml.WriteNode("Host", fields(2))
                End If
            ElseIf line.ToLower().Trim().StartsWith("//") Then
                Debug.WriteLine(line)
            End If
            ColoredProgressBar2.Value += 1
        Next
        ' Reports either success or the message of the download that stopped processing.
        Info.Text = If(downloaderror Is Nothing, "Done", downloaderror.Message)
        ExitButton.Enabled = True
    End Sub


    Private Sub cdownloader_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) _
        Handles cdownloader.DownloadProgressChanged
        ColoredProgressBar1.Maximum = CInt(e.TotalBytesToReceive)
        ColoredProgressBar1.Value = CInt(e.BytesReceived)
        Info.Text = "Work " & ColoredProgressBar2.Value & "/" & ColoredProgressBar2.Maximum & " - " & "Downloading " & currentname & " " & e.ProgressPercentage & "%"
    End Sub

    Private Sub cdownloader_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs) _
        Handles cdownloader.DownloadFileCompleted
        completeddownload = True
        cdownloader.Dispose()
        ' Stored before Unzip so processversion can see the result once the waiting loop exits.
        downloaderror = e.Error
        If e.Error Is Nothing Then Unzip()
    End Sub

    Private Sub Unzip()
        Dim filesource As String = My.Application.Info.DirectoryPath & "\download.zip"
        Dim sDestination As String = My.Application.Info.DirectoryPath

        Using archive As ZipFile = ZipFile.Read(filesource)
            AddHandler archive.ExtractProgress, AddressOf MyExtractProgress
            Dim e As ZipEntry
            For Each e In archive
                ' Extracts only entries whose resolved full path lies inside the application
                ' folder. Entries that resolve elsewhere, for example through "..", are skipped.
                If Path.GetFullPath(Path.Combine(sDestination, e.FileName)).StartsWith(Path.GetFullPath(sDestination) & Path.DirectorySeparatorChar) Then
                    e.Extract(sDestination, ExtractExistingFileAction.OverwriteSilently)
                End If
            Next
        End Using
        completeddownload = True
        ' Keeps retrying the delete, ignoring exceptions, until the archive file is gone.
        While (File.Exists(filesource))
            Try
                File.Delete(filesource)
            Catch ex As Exception

            End Try
        End While
    End Sub

    ''' <summary>
    ''' Attached to each archive opened in Unzip. It turns extraction progress into the byte bar and
    ''' status text.
    ''' </summary>
    Private Sub MyExtractProgress(ByVal sender As Object, ByVal e As ExtractProgressEventArgs)
        ColoredProgressBar1.Maximum = e.EntriesTotal
        ColoredProgressBar1.Value = e.EntriesExtracted
        Info.Text = "Work " & ColoredProgressBar2.Value & "/" & ColoredProgressBar2.Maximum & " - " & "Extracting " & currentname & " " & e.EntriesExtracted & "/" & e.EntriesTotal
    End Sub


    Private Sub zip1_ExtractProgress(ByVal sender As Object, ByVal e As ExtractProgressEventArgs) _
        Handles zip1.ExtractProgress
        ColoredProgressBar1.Maximum = e.EntriesTotal
        ColoredProgressBar1.Value = e.EntriesExtracted
        Info.Text = "Work " & ColoredProgressBar2.Value & "/" & ColoredProgressBar2.Maximum & " - " & "Extracting " & currentname & " " & e.EntriesExtracted & "/" & e.EntriesTotal
    End Sub

    Private Sub ColoredButton2_Click(sender As Object, e As EventArgs) Handles ColoredButton2.Click
        If versioninfo = "" Then
        Else
            ' Resetting the stored version to "0" makes every entry with a version above 0 apply
            ' again, so the whole manifest is reinstalled.
            ini.PutVar("config", "version", "0")
            ColoredButton1.Enabled = False
            ColoredButton2.Enabled = False
            ' Returns only after every download and extraction has finished, because of the
            ' waiting loop inside processversion, so the buttons stay disabled for the whole run.
            processversion(versioninfo)
            ColoredButton1.Enabled = True
            ColoredButton2.Enabled = True
        End If
    End Sub

    Private Sub ColoredButton1_Click(sender As Object, e As EventArgs) Handles ColoredButton1.Click
        ' Starts the game client from the application folder, then closes the launcher.
        Process.Start(My.Application.Info.DirectoryPath & "\client.exe")
        Me.Close()
    End Sub

    Private Sub ExitButton_Click(sender As Object, e As EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    Private Sub ColoredButton1_Load(sender As Object, e As EventArgs) Handles ColoredButton1.Load

    End Sub

End Class
