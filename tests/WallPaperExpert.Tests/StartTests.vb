''' <summary>
''' Covers start-up and the settings round trip. The splash test runs a first and a later start from
''' a single Reset. The load test edits config.xml through SetSetting before opening Form1 and reads
''' the controls back. The save test sets the controls, clicks Button1, then checks config.xml, the
''' registry and a freshly opened form. The tray test hides and shows the window. Each test begins
''' with Reset because all of them share the output folder and run one at a time.
''' </summary>
Public Class StartTests
    ''' <summary>The splash's tick shows the default Form1: normal on the first run, hidden in the tray after.</summary>
    <Fact>
    Public Sub SplashShowsSettingsWindowOnFirstRunAndTrayAfter()
        Reset()
        ' The second pass needs no Reset of its own: the first pass must leave IsFirstRun at "0",
        ' as the assert inside the loop checks, so the False pass sees a later run.
        For Each firstRun In {True, False}
            Using splash As New SplashScreen1
                splash.Show()
                Pump(1500)
                Dim main = Global.WallPaperExpert.My.MyProject.Forms.Form1
                Assert.False(splash.Visible)
                Assert.Equal("0", Setting("IsFirstRun"))
                Assert.Equal(firstRun, main.Visible)
                Assert.Equal(If(firstRun, FormWindowState.Normal, FormWindowState.Minimized), main.WindowState)
                ' Assigning Nothing to a My.Forms default instance disposes it, so the next pass's
                ' splash creates a new Form1 rather than reusing this one.
                Global.WallPaperExpert.My.MyProject.Forms.Form1 = Nothing
            End Using
        Next
    End Sub

    <Fact>
    Public Sub LoadMakesFoldersAndReadsConfig()
        Reset()
        For Each s In {"autochange", "autorun", "screensaver", "美女明星", "游戏动漫"}
            SetSetting(s, "1")
        Next
        SetSetting("minutes", "5")
        SetSetting("wallpaper", "拉伸")
        Using f = Open()
            Assert.True(Directory.Exists(Path.Combine(Folder, "pic")))
            Assert.True(Directory.Exists(Path.Combine(Folder, "screensaver")))
            Assert.True(f.CheckBox1.Checked And f.CheckBox2.Checked And f.CheckBox3.Checked)
            Assert.Equal("5", f.ComboBox1.Text)
            Assert.Equal("拉伸", f.ComboBox2.Text)
            ' The two category settings set to "1" above must come back as checked items 1 and 9,
            ' and no others.
            Assert.Equal({1, 9}, f.CheckedListBox1.CheckedIndices.Cast(Of Integer)())
            Assert.False(File.Exists(Path.Combine(Folder, "log.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesConfigInOrderAndRegistry()
        Reset()
        Using f = Open()
            f.CheckBox1.Checked = True
            f.CheckBox2.Checked = True
            f.CheckBox3.Checked = True
            f.ComboBox1.SelectedItem = "10"
            f.ComboBox2.SelectedItem = "拉伸"
            f.CheckedListBox1.SetItemChecked(2, True)
            f.CheckedListBox1.SetItemChecked(8, True)
            f.Button1.PerformClick()
        End Using
        ' Takes the first seven root elements in document order, so the test also fails if the
        ' save writes them in another order.
        Dim values = XDocument.Load(Path.Combine(Folder, "config.xml")).Root.Elements().Take(7).Select(Function(e) e.Value)
        Assert.Equal({"1", "1", "10", "1", "拉伸", "0", "1"}, values)
        ' One digit per list item, in item order: checking items 2 and 8 of ten gives
        ' "0010000010".
        Assert.Equal("0010000010", String.Concat(XDocument.Load(Path.Combine(Folder, "config.xml")).Descendants("checkedlistbox").Elements().Select(Function(e) e.Value)))
        Assert.Equal(Folder & "\wallpaperexpert.exe", Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "wallpaperexpert", ""))
        ' With ComboBox2 on "拉伸", the saved style must be 2 with tiling off.
        Assert.Equal("2", Registry.GetValue("HKEY_CURRENT_USER\control panel\desktop", "wallpaperstyle", ""))
        Assert.Equal("0", Registry.GetValue("HKEY_CURRENT_USER\control panel\desktop", "tilewallpaper", ""))
        Assert.Equal(Folder & "\screensaver", Registry.GetValue("HKEY_CURRENT_USER\control panel\screen saver.slideshow", "imagedirectory", ""))
        ' A second form, opened after the first is disposed, shows that the saved values load back
        ' into the same controls.
        Using f = Open()
            Assert.True(f.CheckBox1.Checked And f.CheckBox2.Checked And f.CheckBox3.Checked)
            Assert.Equal("10", f.ComboBox1.Text)
            Assert.Equal("拉伸", f.ComboBox2.Text)
            Assert.Equal({2, 8}, f.CheckedListBox1.CheckedIndices.Cast(Of Integer)())
        End Using
    End Sub

    ''' <summary>Minimizing is seen in the splash test: a plain X server without a window manager can't minimize a shown window.</summary>
    <Fact>
    Public Sub WindowHidesAndShowsFromTray()
        Reset()
        Using f = Open()
            f.Button2.PerformClick()
            Assert.False(f.Visible)
            f.显示主菜单ToolStripMenuItem.PerformClick()
            Assert.True(f.Visible)
            f.Button2.PerformClick()
            ' A NotifyIcon has no click method, so the double-click handler is invoked by
            ' reflection with the icon as sender.
            Run(f, "NotifyIcon1_DoubleClick", f.NotifyIcon1, EventArgs.Empty)
            Assert.True(f.Visible)
            Assert.Equal(FormWindowState.Normal, f.WindowState)
        End Using
    End Sub
End Class
