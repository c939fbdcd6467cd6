Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports ArchaicSoft.Framework.IO
Imports Xunit

' Starts the stand-in update server (stubs/server) on 127.0.0.1:8765 for the launcher's tests, and stops it after them.
Public Class ServerFixture
    Implements IDisposable

    ''' <summary>
    ''' Four ".." steps up from the tests' build folder reach the repository root, from which the
    ''' served folder, news.txt and the client executable are found.
    ''' </summary>
    Friend Shared ReadOnly Repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Private ReadOnly server As Process

    Public Sub New()
        ' Starts Python's built-in http.server on port 8765, bound to the loopback address and
        ' serving stubs/server; every test's URL points at this port.
        server = Process.Start(New ProcessStartInfo("python3", "-m http.server 8765 --bind 127.0.0.1 --directory " & Path.Combine(Repo, "stubs", "server")) With {
                               .UseShellExecute = False, .RedirectStandardError = True})
        ' Standard error is redirected and read asynchronously, because http.server logs each
        ' request there and an unread pipe could fill and stall the server.
        server.BeginErrorReadLine()
        ' Polls up to 100 times, 100 ms apart (about 10 seconds), and returns on the first
        ' successful download; if none succeeds the constructor still ends, and the tests then
        ' fail on their own downloads.
        For i As Integer = 1 To 100
            Try
                Using client As New Net.WebClient
                    client.DownloadString("http://127.0.0.1:8765/news.txt")
                End Using
                Return
            Catch ex As Net.WebException
                Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' xUnit disposes a class fixture once, after every test of the class has run, so one server
    ''' process serves them all.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
    End Sub

End Class

' Each job of the launcher, through Form1 shown as the program shows it, against the stand-in server.
Public Class FormJobsTests
    Implements IClassFixture(Of ServerFixture)

    ' The launcher's folder: the tests' build folder, where its run-time files are copied.
    Private ReadOnly dir As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' The launcher unpacks the game files here; deleting this folder forces the next update or
    ''' repair to unpack them again.
    ''' </summary>
    Private ReadOnly data As String = Path.Combine(dir, "data")

    ' Shows a new launcher and pumps its events until the manifest is processed, or its download failed.
    Private Shared Function OpenLauncher() As Form1
        ' Installed before the form is created, so work posted through the current synchronization
        ' context comes back to this thread, where Pump's DoEvents runs it.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim form As New Form1()
        form.Show()
        ' An enabled ExitButton together with Info text other than "Info" marks the end of the
        ' start-up update, whether it succeeded or failed.
        Pump(Function() form.ExitButton.Enabled AndAlso form.Info.Text <> "Info")
        Return form
    End Function

    ''' <summary>
    ''' Runs the message loop in 10 ms steps until done holds or 30 seconds pass, then asserts done,
    ''' so a hang fails the test instead of blocking it.
    ''' </summary>
    Private Shared Sub Pump(ByVal done As Func(Of Boolean))
        Dim limit As Date = Date.Now.AddSeconds(30)
        While Not done() AndAlso Date.Now < limit
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Assert.True(done())
    End Sub

    Private Shared Sub Click(ByVal control As Control)
        ' Invokes the protected Control.OnClick through reflection, which raises the Click event
        ' synchronously as a user's click would; when it returns, the handler has finished and may
        ' already have closed the form.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    Private Sub DeleteGameFiles()
        If Directory.Exists(data) Then Directory.Delete(data, True)
    End Sub

    Private Function Version() As String
        ' Reads version from the [config] section of config.ini in the launcher's folder;
        ' TextStream gives "" when the section or key is absent.
        Return New TextStream(Path.Combine(dir, "config.ini")).GetVar("config", "version")
    End Function

    ' Sets config.ini's key to value, and gives back the value it had.
    Private Function SetConfig(ByVal key As String, ByVal value As String) As String
        Dim ini As New TextStream(Path.Combine(dir, "config.ini"))
        ' Assigning to the function's name sets its result and still lets PutVar run afterwards,
        ' so the old value is returned after the new one is written.
        SetConfig = ini.GetVar("config", key)
        ini.PutVar("config", key, value)
    End Function

    <Fact>
    Public Sub StartShowsTitleArtAndColours()
        Using form As Form1 = OpenLauncher()
            Assert.Equal("Game", form.Text)
            Assert.NotNull(form.BackgroundImage)
            Assert.NotNull(form.Panel1.BackgroundImage)
            Assert.NotNull(form.LogoP.Image)
            Assert.Equal(Color.White, form.ForeColor)
            Assert.Equal(Color.LightCoral, form.ColoredButton1.Color)
            Assert.Equal(Color.DarkRed, form.ColoredProgressBar2.ProgressBarColor2)
        End Using
    End Sub

    <Fact>
    Public Sub MissingArtStillOpensWindow()
        Dim art As String = Path.Combine(dir, "Resources", "gui", "event3responses.png")
        ' The art file is moved aside, and the Finally block restores it even when an assert
        ' fails, so later tests find it in place.
        File.Move(art, art & ".away")
        Try
            Using form As Form1 = OpenLauncher()
                Assert.True(form.Visible)
                Assert.Equal("Game", form.Text)
                Assert.Null(form.Panel1.BackgroundImage)
            End Using
        Finally
            File.Move(art & ".away", art)
        End Try
    End Sub

    <Fact>
    Public Sub DraggingWithLeftButtonMovesWindow()
        Using form As Form1 = OpenLauncher()
            Dim start As Point = form.Location
            ' A right-button press and move must leave the window where it is.
            form.MoveForm_MouseDown(form.LogoP, New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0))
            form.MoveForm_MouseMove(form.LogoP, New MouseEventArgs(MouseButtons.Right, 0, 50, 50, 0))
            Assert.Equal(start, form.Location)
            ' Left press at (10,10) and move to (30,25) is an offset of (20,15); after MouseUp,
            ' the buttonless move to (90,90) must not move the window further, so it ends at start
            ' + (20,15).
            form.MoveForm_MouseDown(form.LogoP, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
            form.MoveForm_MouseMove(form.LogoP, New MouseEventArgs(MouseButtons.Left, 0, 30, 25, 0))
            form.MoveForm_MouseUp(form.LogoP, New MouseEventArgs(MouseButtons.Left, 1, 30, 25, 0))
            form.MoveForm_MouseMove(form, New MouseEventArgs(MouseButtons.None, 0, 90, 90, 0))
            Assert.Equal(start + New Size(20, 15), form.Location)
        End Using
    End Sub

    <Fact>
    Public Sub NewsShowsTextAtNewsUrl()
        Using form As Form1 = OpenLauncher()
            Pump(Function() form.News.Text <> "Nothing")
            Assert.Equal(File.ReadAllText(Path.Combine(ServerFixture.Repo, "stubs", "server", "news.txt")), form.News.Text)
        End Using
        ' When the server answers with an error, the news panel and Info show it, and the window stays open.
        Dim newsurl As String = SetConfig("newsurl", "http://127.0.0.1:8765/missing-news.txt")
        ' Each SetConfig returns the previous URL, which the Finally block writes back so the
        ' other tests use the working server files.
        Dim mainfileurl As String = SetConfig("mainfileurl", "http://127.0.0.1:8765/missing-manifest.txt")
        Try
            Using form As Form1 = OpenLauncher()
                Pump(Function() form.News.Text <> "Nothing")
                Assert.Contains("404", form.News.Text)
                Assert.Contains("404", form.Info.Text)
                ' The window is still open and Start Game stays disabled after the failed manifest
                ' download.
                Assert.False(form.IsDisposed OrElse form.ColoredButton1.Enabled)
            End Using
        Finally
            SetConfig("newsurl", newsurl)
            SetConfig("mainfileurl", mainfileurl)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateUnpacksNewerZipsAndStoresVersionAndHost()
        Dim config As New XMLClientConfigEditor(Path.Combine(dir, "Resources", "Config.xml"))
        config.WriteNode("Host", "localhost")
        ' A zip that the server lacks stops the update before the version is stored, and Info shows why.
        Dim zip As String = Path.Combine(ServerFixture.Repo, "stubs", "server", "game2.zip")
        ' Version 0 with game2.zip moved aside: level1.dat is unpacked, but the 404 on the second
        ' zip leaves the stored version at "0".
        SetConfig("version", "0")
        DeleteGameFiles()
        File.Move(zip, zip & ".away")
        Try
            Using form As Form1 = OpenLauncher()
                Assert.True(File.Exists(Path.Combine(data, "level1.dat")))
                Assert.Equal("0", Version())
                Assert.Contains("404", form.Info.Text)
            End Using
        Finally
            File.Move(zip & ".away", zip)
        End Try
        DeleteGameFiles()
        Using form As Form1 = OpenLauncher()
            Assert.Equal("Done", form.Info.Text)
            Assert.True(File.Exists(Path.Combine(data, "level1.dat")) AndAlso File.Exists(Path.Combine(data, "level2.dat")))
            ' The downloaded archive is removed once it has been unpacked.
            Assert.False(File.Exists(Path.Combine(dir, "download.zip")))
            Assert.Equal("2", Version())
            Assert.Equal("127.0.0.1", config.ReadNode("Host"))
            Assert.Equal(5, form.ColoredProgressBar2.Value)
            Assert.True(form.ColoredButton1.Enabled AndAlso form.ColoredButton2.Enabled AndAlso form.ExitButton.Enabled)
        End Using
        ' A start at a stored version of more digits than the manifest's fetches nothing and keeps it.
        SetConfig("version", "10")
        DeleteGameFiles()
        Using form As Form1 = OpenLauncher()
            Assert.False(Directory.Exists(data))
            Assert.Equal("10", Version())
        End Using
    End Sub

    <Fact>
    Public Sub RepairFetchesEveryZipAgain()
        Using form As Form1 = OpenLauncher()
            DeleteGameFiles()
            ' Repair and Start Game stay disabled while the repair runs.
            Dim busyEnabled As Boolean = False
            ' Records whether either button was enabled at any Info change during the repair;
            ' since Click runs the repair synchronously, the flag is final when it is checked.
            AddHandler form.Info.TextChanged, Sub() busyEnabled = busyEnabled OrElse form.ColoredButton1.Enabled OrElse form.ColoredButton2.Enabled
            Click(form.ColoredButton2)
            Assert.False(busyEnabled)
            Assert.True(File.Exists(Path.Combine(data, "level1.dat")) AndAlso File.Exists(Path.Combine(data, "level2.dat")))
            Assert.Equal("2", Version())
        End Using
    End Sub

    <Fact>
    Public Sub StartGameStartsClientAndCloses()
        Dim log As String = Path.Combine(dir, "client.log")
        ' The client executable is copied over any earlier copy, and the old log is deleted so
        ' that the Pump below only sees a log written by this run's client.
        File.Copy(Path.Combine(ServerFixture.Repo, "stubs", "client", "client.exe"), Path.Combine(dir, "client.exe"), True)
        File.Delete(log)
        Dim form As Form1 = OpenLauncher()
        Click(form.ColoredButton1)
        Assert.True(form.IsDisposed)
        Pump(Function() File.Exists(log))
    End Sub

    <Fact>
    Public Sub ExitPictureCloses()
        Dim form As Form1 = OpenLauncher()
        Click(form.ExitButton)
        Assert.True(form.IsDisposed)
    End Sub

End Class
