Public Class KeyTests
    ''' <summary>
    ''' Real key presses reach HookProc1 through the hook that Form1_Load installs. On a bare X server the
    ''' focus follows the pointer: over no window it is the desktop, over the settings window it is not.
    ''' </summary>
    <Fact>
    Public Sub PageDownOnDesktopShowsNextPictureAndNotOverOwnWindow()
        Reset()
        Pictures("a", "b")
        Using f = Open()
            Key(1000, 740)
            Shows(1)
            Dim own = f.PointToScreen(New Point(20, 20))
            Key(own.X, own.Y)
            Assert.Equal("1", Setting("wallpaperindex"))
        End Using
    End Sub

    Private Sub Key(ByVal x As Integer, ByVal y As Integer)
        Process.Start("xdotool", String.Format("mousemove {0} {1} key Next", x, y)).WaitForExit()
        Pump(1500)
    End Sub
End Class
