''' <summary>
''' The wallpaper server stand-in on a folder of the test's own, reached as the program's web proxy.
''' </summary>
Public Class WallpaperServer
    Implements IDisposable
    ''' <summary>
    ''' Folder the stub serves from. Each subfolder is a category number and each file inside it is
    ''' one picture.
    ''' </summary>
    Public ReadOnly Pictures As String = Path.Combine(Folder, "server")
    Private ReadOnly server As Process

    Public Sub New()
        Directory.CreateDirectory(Pictures)
        server = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}/stubs/wallpaper_server.py"" ""{1}"" 0", Root, Pictures)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the stub writes its first output line, which must be the port. The proxy
        ' variable is set for the whole test process, so the program's web requests reach the
        ' stub.
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & server.StandardOutput.ReadLine())
    End Sub

    ''' <summary>Serves these files, such as "2/x.png": category folder, then name.</summary>
    Public Sub Serve(ByVal ParamArray files() As String)
        ' Removing the whole folder first means a test serves only the files it names, not those
        ' left by an earlier test.
        Directory.Delete(Pictures, True)
        For Each name In files
            Directory.CreateDirectory(Path.Combine(Pictures, Path.GetDirectoryName(name)))
            ' Each file's content is its own name, for example the text "2/x.png".
            File.WriteAllText(Path.Combine(Pictures, name), name)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs once, when xUnit disposes the shared fixture after the last test in the class.
        server.Kill()
    End Sub
End Class

''' <summary>
''' xUnit builds a new instance for each test but passes every one the same WallpaperServer. Dispose
''' runs after each test.
''' </summary>
Public Class DownloadTests
    Implements IClassFixture(Of WallpaperServer), IDisposable
    Private ReadOnly server As WallpaperServer
    Private ReadOnly errors As New List(Of Exception)

    Public Sub New(ByVal server As WallpaperServer)
        Me.server = server
        ' Restores the data files from src before each test, so settings and download.txt start
        ' the same every time.
        Reset()
        AddHandler Application.ThreadException, AddressOf Failed
    End Sub

    ''' <summary>An exception on the UI thread, such as a paint broken by a write from the download thread.</summary>
    Private Sub Failed(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        errors.Add(e.Exception)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The handler is removed before the assertion, so a failing assertion does not leave it
        ' attached for later tests.
        RemoveHandler Application.ThreadException, AddressOf Failed
        Assert.Empty(errors)
    End Sub

    Private Function Files(ByVal folderName As String) As String()
        ' Names are sorted, so comparisons do not depend on the order the folder returns them in.
        Return Directory.GetFiles(Path.Combine(Folder, folderName)).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n).ToArray()
    End Function

    Private Function Downloaded() As String()
        Return File.ReadAllLines(Path.Combine(Folder, "download.txt"))
    End Function

    ''' <summary>Category 0 (自然风景) is dir2, category 2 (屏保地带) dir11 into screensaver; dir1 always.</summary>
    <Fact>
    Public Sub DownloadsChosenCategoriesOnceEach()
        ' Only the folders of categories 0 and 2 are read, plus folder 1 every time. So
        ' 3/other.png is counted on the server (4 pictures) but not downloaded.
        server.Serve("1/one.png", "2/two.png", "11/saver.png", "3/other.png")
        Using f = Open()
            f.CheckedListBox1.SetItemChecked(0, True)
            f.CheckedListBox1.SetItemChecked(2, True)
            f.Button5.PerformClick()
            Assert.Equal({"one.png", "two.png"}, Files("pic"))
            Assert.Equal({"saver.png"}, Files("screensaver"))
            Assert.Equal({"one.png", "two.png", "saver.png"}, Downloaded())
            Assert.Equal("3", f.ToolStripStatusLabel3.Text)
            Assert.StartsWith("服务器上共有 4 张图片", f.RichTextBox1.Text)
            Assert.False(File.Exists(Path.Combine(Folder, "serverimagelist.xml")))
            ' A second click downloads nothing new: download.txt keeps 3 names and the count stays
            ' 3.
            f.Button5.PerformClick()
            Assert.Equal(3, Downloaded().Length)
            Assert.Equal("3", f.ToolStripStatusLabel3.Text)
        End Using
    End Sub

    ''' <summary>MaxDownLoad 3 over two chosen categories: 1.5 each, so the category stops after its second file.</summary>
    <Fact>
    Public Sub CategoryStopsPastItsShareOfMaxDownLoad()
        ' Category 0 has three files. After a.png 1 is within 1.5, after b.png 2 is past it, so
        ' c.png is never fetched.
        server.Serve("2/a.png", "2/b.png", "2/c.png")
        Using f = Open()
            f.CheckedListBox1.SetItemChecked(0, True)
            f.CheckedListBox1.SetItemChecked(1, True)
            f.Button5.PerformClick()
            Assert.Equal(2, Files("pic").Length)
        End Using
    End Sub

    <Fact>
    Public Sub NoCategoryChosenDownloadsNothing()
        server.Serve("1/one.png")
        Using f = Open()
            Assert.Equal(1, ClosingMessageBoxes(Sub() f.Button5.PerformClick()))
            ' Timer1_Tick is private, so it is invoked by reflection with no sender. It shows the
            ' same single message box as the button.
            Assert.Equal(1, ClosingMessageBoxes(Sub() Run(f, "Timer1_Tick", Nothing, EventArgs.Empty)))
            Assert.Empty(Files("pic"))
            Assert.True(f.Timer1.Enabled And f.Button5.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NameOutsideFolderIsLoggedNotWritten()
        server.Serve("2/a.png")
        Directory.CreateDirectory(Path.Combine(server.Pictures, "1"))
        ' On Linux the backslash is an ordinary character, so this creates one file named
        ' "..\evil.png" in folder 1. The path is quoted so touch receives it as one argument, and
        ' WaitForExit ensures the file exists before the form opens.
        Process.Start("touch", """" & server.Pictures & "/1/..\evil.png""").WaitForExit()
        Using f = Open()
            f.CheckedListBox1.SetItemChecked(0, True)
            f.Button5.PerformClick()
        End Using
        Assert.Equal({"a.png"}, Downloaded())
        Assert.False(File.Exists(Path.Combine(Folder, "evil.png")))
        ' The rejected name must still appear in log.txt.
        Assert.Contains("/1/..\evil.png", File.ReadAllText(Path.Combine(Folder, "log.txt")))
    End Sub
End Class
