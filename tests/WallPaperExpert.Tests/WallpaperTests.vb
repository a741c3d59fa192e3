''' <summary>
''' Checks wallpaper switching over pictures made by Pictures in pic: next and previous with
''' wrap-around, the timer tick gated by CheckBox1, deleting the current picture, an empty folder,
''' and what the program hands to xdg-open. Shows checks the pixel colour of wallpaper1.bmp, the
''' name in url.xml and the saved index together, so each step is confirmed three ways.
''' </summary>
Public Class WallpaperTests
    <Fact>
    Public Sub NextAndPreviousWrapAround()
        Reset()
        Pictures("a", "b", "c")
        Using f = Open()
            f.后一张壁纸ToolStripMenuItem.PerformClick()
            ' Reset leaves the index at 0, so one "next" gives 1; two more give 2 and then wrap to
            ' 0, and "previous" from 0 wraps to 2.
            Shows(1)
            f.后一张壁纸ToolStripMenuItem.PerformClick()
            f.后一张壁纸ToolStripMenuItem.PerformClick()
            Shows(0)
            f.前一张壁纸ToolStripMenuItem.PerformClick()
            Shows(2)
        End Using
    End Sub

    <Fact>
    Public Sub TimerChangesOnlyWhenAutomaticChangeIsChecked()
        Reset()
        Pictures("a", "b")
        Using f = Open()
            f.ComboBox1.Text = "1"
            ' The tick runs with CheckBox1 unchecked and must write no wallpaper1.bmp; after
            ' checking the box, the same call moves from index 0 to 1.
            Run(f, "Timer2_Tick", Nothing, EventArgs.Empty)
            Assert.False(File.Exists(Path.Combine(Folder, "wallpaper1.bmp")))
            f.CheckBox1.Checked = True
            Run(f, "Timer2_Tick", Nothing, EventArgs.Empty)
            Shows(1)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesCurrentAndShowsNextWrappingAtEnd()
        Reset()
        Pictures("a", "b", "c")
        ' The test starts on the middle of three pictures. Deleting it leaves two, and index 1 now
        ' names the old third. Deleting that last one wraps the index to 0.
        SetSetting("wallpaperindex", "1")
        Dim before = Listed()
        Using f = Open()
            f.删除壁纸ToolStripMenuItem.PerformClick()
            Assert.Equal({before(0), before(2)}, Listed())
            Shows(1)
            f.删除壁纸ToolStripMenuItem.PerformClick()
            Assert.Equal({before(0)}, Listed())
            Shows(0)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyPictureFolderOnlyTellsTheUser()
        Reset()
        Using f = Open()
            Assert.Equal(1, ClosingMessageBoxes(Sub() f.后一张壁纸ToolStripMenuItem.PerformClick()))
            Assert.False(File.Exists(Path.Combine(Folder, "wallpaper1.bmp")))
            Assert.Equal("0", Setting("wallpaperindex"))
        End Using
    End Sub

    ''' <summary>An xdg-open of the test's own, first on PATH, records what the program opens.</summary>
    <Fact>
    Public Sub OpensPicturePageHomePageFolderAndHelp()
        Reset()
        Dim opener = Path.Combine(Folder, "opener")
        Directory.CreateDirectory(opener)
        File.WriteAllText(Path.Combine(opener, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & opener & "/opened.txt""" & vbLf)
        Process.Start("chmod", "+x " & opener & "/xdg-open").WaitForExit()
        File.Delete(Path.Combine(opener, "opened.txt"))
        ' Changing PATH for this process reaches the program, which runs in the same process, and
        ' any xdg-open it starts.
        Environment.SetEnvironmentVariable("PATH", opener & ":" & Environment.GetEnvironmentVariable("PATH"))
        Dim url = XDocument.Load(Path.Combine(Folder, "url.xml"))
        url.Root.Element("wallpaper").Value = "httpwallpaper.example.12.jpg"
        url.Save(Path.Combine(Folder, "url.xml"))
        Using f = Open()
            f.gotourl()
            Pictures("a")
            f.后一张壁纸ToolStripMenuItem.PerformClick()
            f.gotourl()
            f.Button3.PerformClick()
            f.Button4.PerformClick()
        End Using
        Dim expected = {"http://wallpaper.example.12", "http://wallpaper.example", Folder & "/pic", Folder & "/使用说明.txt"}
        ' The opener runs as separate processes, so the test waits up to 50 rounds of 100 ms for
        ' all four lines before comparing.
        For i = 1 To 50
            If File.Exists(Path.Combine(opener, "opened.txt")) AndAlso File.ReadAllLines(Path.Combine(opener, "opened.txt")).Length = 4 Then Exit For
            Pump(100)
        Next
        ' Sorting by position in expected ignores arrival order. A line not in expected gets index
        ' -1 and sorts first, so the equality still fails.
        Assert.Equal(expected, File.ReadAllLines(Path.Combine(opener, "opened.txt")).OrderBy(Function(l) Array.IndexOf(expected, l)))
    End Sub
End Class
