<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's folder as the tests find it: Application.StartupPath is this project's output folder,
''' where the program's data files and the native stand-ins are copied.
''' </summary>
Module Fixture
    Public ReadOnly Folder As String = Application.StartupPath
    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(Folder, "../../../../.."))

    ''' <summary>Fresh data files from src/, no pictures, log or wallpaper.</summary>
    Sub Reset()
        For Each name In {"config.xml", "url.xml", "download.txt"}
            File.Copy(Path.Combine(Root, "src", name), Path.Combine(Folder, name), True)
        Next
        For Each name In {"pic", "screensaver"}
            If Directory.Exists(Path.Combine(Folder, name)) Then Directory.Delete(Path.Combine(Folder, name), True)
        Next
        For Each name In {"log.txt", "wallpaper1.bmp", "serverimagelist.xml"}
            File.Delete(Path.Combine(Folder, name))
        Next
    End Sub

    Sub Pump(ByVal ms As Integer)
        Dim until = Date.Now.AddMilliseconds(ms)
        While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Function Open() As WallPaperExpert.Form1
        Dim f As New WallPaperExpert.Form1
        f.Show()
        Pump(300)
        Return f
    End Function

    ''' <summary>Calls a private member of the program, such as an event handler.</summary>
    Function Run(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Function Setting(ByVal name As String, Optional ByVal file As String = "config.xml") As String
        Return XDocument.Load(Path.Combine(Folder, file)).Descendants(name).First().Value
    End Function

    Sub SetSetting(ByVal name As String, ByVal value As String)
        Dim doc = XDocument.Load(Path.Combine(Folder, "config.xml"))
        doc.Descendants(name).First().Value = value
        doc.Save(Path.Combine(Folder, "config.xml"))
    End Sub

    ''' <summary>Pictures in pic, each one plain colour: a red, b green, c blue.</summary>
    Sub Pictures(ByVal ParamArray names() As String)
        Directory.CreateDirectory(Path.Combine(Folder, "pic"))
        For Each name In names
            Using b As New Bitmap(8, 8), g = Graphics.FromImage(b)
                g.Clear(Colour(name))
                b.Save(Path.Combine(Folder, "pic", name & ".png"))
            End Using
        Next
    End Sub

    Function Colour(ByVal name As String) As Color
        Return {Color.Red, Color.Lime, Color.Blue, Color.Yellow}(Asc(name) - Asc("a"))
    End Function

    ''' <summary>The colour of wallpaper1.bmp, the file the desktop shows.</summary>
    Function Wallpaper() As Integer
        Using b As New Bitmap(Path.Combine(Folder, "wallpaper1.bmp"))
            Return b.GetPixel(0, 0).ToArgb()
        End Using
    End Function

    ''' <summary>The pictures in the order the program lists them: the folder's own order.</summary>
    Function Listed() As String()
        Return New DirectoryInfo(Path.Combine(Folder, "pic")).GetFiles().Select(Function(f) f.Name).ToArray()
    End Function

    ''' <summary>The picture at index is the wallpaper, named in url.xml, and its index is saved.</summary>
    Sub Shows(ByVal index As Integer)
        Dim name = Listed()(index)
        Assert.Equal(Colour(name).ToArgb(), Wallpaper())
        Assert.Equal(name, Setting("wallpaper", "url.xml"))
        Assert.Equal(index.ToString(), Setting("wallpaperindex"))
    End Sub

    ''' <summary>Runs an action that shows a message box, closes the box and returns how many were shown.</summary>
    Function ClosingMessageBoxes(ByVal action As Action) As Integer
        Dim closed = 0
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.GetType().Name = "MessageBoxForm" Then f.Close() : closed += 1
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return closed
    End Function
End Module
