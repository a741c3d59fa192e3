' Runs a tray wallpaper tool. Timer1 or Button5 downloads a server XML list into
' serverimagelist.xml, and a BackgroundWorker then fetches each chosen category's files into the
' pic or screensaver folder, skipping names already recorded in download.txt. Settings live in
' config.xml. readconfig and saveconfig walk its child elements in one fixed sibling order, which
' must match the ten CheckedListBox1 items and the dirN calls in BackgroundWorker1_DoWork.
' Changing the wallpaper rebuilds ListBox1 from the pic folder, moves wallpaperindex, converts
' that picture to wallpaper1.bmp and hands it to SystemParametersInfo, then stores the index back
' in config.xml. Next, previous, delete and open-page actions come from menu items or from key-up
' events delivered by the hookdll.dll callback.
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' All state is held in form fields and in files under Application.StartupPath. The download worker
''' reaches the controls only through setstatus and itemchecked.
''' </summary>
Public Class Form1
    Private Declare Auto Function SystemParametersInfo Lib "user32.dll" Alias "SystemParametersInfo" (ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As String, ByVal fuWinIni As Integer) As Integer
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    '声明windowsapi的SystemParametersInfo参数
    Const SPI_SETDESKWALLPAPER = &H14
    ''' <summary>
    ''' These two flags are combined in ChangeWallpaper so the new wallpaper is written to the user
    ''' profile and other windows are told of the change.
    ''' </summary>
    Const SPIF_UPDATEINIFILE = &H1
    Const SPIF_SENDWININICHANGE = &H2

    '声明广播消息
    Public Const WM_SETTINGCHANGE As Integer = &H1A
    ''' <summary>
    ''' Used with WM_SETTINGCHANGE in saveconfig so the message goes to every top-level window
    ''' rather than one.
    ''' </summary>
    Public Const HWND_BROADCAST As Long = &HFFFF&

    'hooK
    Public Const WM_KEYDOWN = &H100
    Public Const WM_KEYUP = &H101
    Public Const WM_SYSKEYDOWN = &H104
    Public Const WM_SYSKEYUP = &H105
    ''' <summary>
    ''' HookProc1 reads the memory behind the callback's ks pointer as this layout; only vkCode is
    ''' used.
    ''' </summary>
    Public Structure KBDLLHOOKSTRUCT '定义数据类型
        Public vkCode As Integer
        Public scanCode As Integer
        Public flags As Integer
        Public time As Integer
        Public dwExtraInfo As Integer
    End Structure
    ''' <summary>
    ''' These values equal the WM_ key message constants above, so the message id passed to
    ''' HookProc1 can be cast straight to this enum.
    ''' </summary>
    Public Enum KEYACTION
        ACTION_KEYDOWN = &H100
        ACTION_KEYUP = &H101
        ACTION_SYSKEYDOWN = &H104
        ACTION_SYSKEYUP = &H105
    End Enum
    ''' <summary>
    ''' This signature must match the callback hookdll.dll calls: a carries the key message id and
    ''' ks points to a KBDLLHOOKSTRUCT.
    ''' </summary>
    Public Delegate Sub HookProc(ByVal a As UIntPtr, ByVal ks As IntPtr) '与hooKdll钩子函数一致
    Public Declare Function installhook Lib "hookdll.dll" (ByVal lp As HookProc) As Boolean
    Public Declare Sub UnHook Lib "hookdll.dll" ()
    Public Const DT_LEFT = &H0  '左对齐
    '填充窗口标题
    Public Declare Auto Sub GetWindowText Lib "User32.Dll" (ByVal h As Integer, ByVal s As System.Text.StringBuilder, ByVal nMaxCount As Integer)
    '得到顶层窗口句柄
    Public Declare Function GetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As Integer
    ''' <summary>
    ''' Counts Timer2 ticks since the last automatic change; it is compared with the ComboBox1 value
    ''' and reset to 0 after each change.
    ''' </summary>
    Dim autochangetime As Integer
    ''' <summary>
    ''' Position in ListBox1 as rebuilt from the pic folder; it is loaded from config.xml and
    ''' written back there so it survives restarts.
    ''' </summary>
    Dim wallpaperindex As Integer '顺序下一张的索引
    ''' <summary>
    ''' Per-category download cap: MaxDownLoad divided by the number of checked categories.
    ''' serverImageDownLoad sets it before the worker starts, and BackgroundWorker1_DoWork reads it.
    ''' </summary>
    Dim categorylimit As Single
    ''' <summary>
    ''' Grows across every download run since start-up; nothing in this class resets it.
    ''' </summary>
    Dim totalthisprocess As Integer '本次运行下载图片的个数


    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub


    ''' <summary>
    ''' Setup order matters: the hook and folders come first, and any failure there skips the config
    ''' and the timer. Then the config is loaded into the controls, and finally the wallpaper
    ''' registry entry and the download timer are set.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            '安装键盘钩子
            Static tmphook As HookProc
            ' Static keeps the delegate referenced for the life of the form, so the garbage
            ' collector cannot free it while the native hook still calls through its pointer.
            tmphook = AddressOf HookProc1
            installhook(tmphook)
            ' Both folders are created up front because netdownload saves into them and
            ' listboxadditem lists pic without checking that it exists.
            Dim picdirpath As String = Application.StartupPath & "\pic"
            If (System.IO.Directory.Exists(picdirpath)) Then
            Else
                System.IO.Directory.CreateDirectory(picdirpath)
            End If

            Dim screensaverdirpath As String = Application.StartupPath & "\screensaver"
            If (System.IO.Directory.Exists(screensaverdirpath)) Then
            Else
                System.IO.Directory.CreateDirectory(screensaverdirpath)
            End If
        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
            ' Leaving here means readconfig never runs and Timer1 stays off.
            Exit Sub
        End Try

        ' Called outside the Try because readconfig catches and logs its own errors.
        readconfig()

        Try
            ' Points the desktop wallpaper registry value at wallpaper1.bmp, the single file
            ' changejpgtobmp writes each chosen picture to.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\control panel\desktop\", "wallpaper", Application.StartupPath & "\wallpaper1.bmp")


            Timer1.Enabled = True
            ' 65500 ms is about 65.5 seconds until the first Timer1_Tick starts a download.
            Timer1.Interval = 65500

        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Runs on the UI thread. It fetches the list, counts the checked categories in config.xml,
    ''' sets categorylimit, then starts BackgroundWorker1 and pumps messages until it finishes.
    ''' Early exits turn Button5 and Timer1 back on; the path that reaches the worker turns only
    ''' Button5 back on.
    ''' </summary>
    Public Sub serverImageDownLoad()

        '取得要下载文件总个数
        Button5.Enabled = False
        Dim totalpicnum As Integer '要下载图片的总个数
        'down loadxml
        Try
            ' Overwrites any previous list and gives up after 5000 ms; without a fresh list
            ' nothing else in this method runs.
            My.Computer.Network.DownloadFile("http://wallpaper.example/serverimagelist.xml", Application.StartupPath & "\serverimagelist.xml", "", "", False, 5000, True)
        Catch ExMessage As Exception
            writelog(ExMessage.Message)
            ToolStripStatusLabel1.Text = "网络错误，没能更新图片列表文件"
            Timer1.Enabled = True
            Button5.Enabled = True
            Exit Sub
        End Try


        Dim myxpathdoc As XPathDocument
        Dim myXpathNav As XPathNavigator
        Try
            ' The Using block closes the file at once, so netdownload can open it again and DoWork
            ' can delete it later.
            Using listreader As XmlReader = XmlReader.Create(Application.StartupPath & "\serverimagelist.xml")
                myxpathdoc = New XPathDocument(listreader)
            End Using
            myXpathNav = myxpathdoc.CreateNavigator
            myXpathNav.MoveToChild("root", "")
            myXpathNav.MoveToChild("MaxDownLoad", "")
            ' The navigator is left on MaxDownLoad, and the later MoveToNext to message depends on
            ' that position.
            totalpicnum = myXpathNav.Value
        Catch ExMessage As Exception
            ' A truncated list or a count that is not a number: as when the list can't be had.
            writelog(ExMessage.Message)
            ToolStripStatusLabel1.Text = ExMessage.Message
            Timer1.Enabled = True
            Button5.Enabled = True
            Exit Sub
        End Try
        'read page item config
        Dim configdoc As XPathDocument = New XPathDocument(Application.StartupPath & "\config.xml")
        ' Reads the saved check states rather than CheckedListBox1, which is why Button5_Click
        ' saves the config first.
        Dim configNav As XPathNavigator = configdoc.CreateNavigator
        Dim totalchoice As Integer '被选中的主题的总数

        ' When MoveToNext finds no sibling of that name, the navigator stays where it was, so a
        ' missing element repeats the previous category's value. The ten elements must stay in
        ' this order.
        configNav.MoveToChild("config", "")
        configNav.MoveToChild("checkedlistbox", "")
        configNav.MoveToChild("自然风景", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToNext("美女明星", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToNext("屏保地带", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToNext("流行时尚", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToNext("广告创意", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToNext("汽车帆船", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToNext("植物花卉", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToNext("可爱动物", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToNext("竞技体育", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToNext("游戏动漫", "")
        If configNav.ValueAsBoolean Then
            totalchoice += 1
        End If
        configNav.MoveToParent()
        '获得每个选项下载图片的个数
        If totalchoice = 0 Then
            ' With no category checked, stop before dividing by zero and restore the button and
            ' the timer.
            MsgBox("下载前请至少选择一项图片分类")
            Button5.Enabled = True

            Timer1.Enabled = True
            Exit Sub
        Else
            ' Single division keeps the fraction: 100 pictures over 3 categories gives about
            ' 33.33, and netdownload compares its count against that.
            categorylimit = totalpicnum / totalchoice

            ' message is a sibling of MaxDownLoad, where myXpathNav still sits; its text is shown
            ' in RichTextBox1.
            myXpathNav.MoveToNext("message", "")
            RichTextBox1.Text = myXpathNav.Value
            myXpathNav.MoveToParent()


            '使用backgroundworker线程
            Try
                ' Waiting with DoEvents rather than blocking keeps the form responsive and lets
                ' the worker's Invoke calls in setstatus and itemchecked run; a plain blocking
                ' wait would deadlock them. Button5 and Timer1 are both off meanwhile, so DoEvents
                ' cannot start a second run.
                BackgroundWorker1.RunWorkerAsync()
                While BackgroundWorker1.IsBusy = True
                    Application.DoEvents()
                End While
                Button5.Enabled = True

            Catch ExMessage As Exception
                ToolStripStatusLabel1.Text = ExMessage.Message
                writelog(ExMessage.Message)
                Button5.Enabled = True
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Copies config.xml into the controls and wallpaperindex by walking siblings in the file's
    ''' order. A failure stops at that point, leaves the later controls as they were, and is logged.
    ''' </summary>
    Private Sub readconfig()
        Try
            Dim m_config As XmlDocument = New XmlDocument
            m_config.Load(Application.StartupPath & "\config.xml")
            Dim myxpathnav As XPathNavigator = m_config.CreateNavigator
            myxpathnav.MoveToChild("config", "")
            ' IsFirstRun serves only as the starting sibling; its value is not read.
            myxpathnav.MoveToChild("IsFirstRun", "")
            myxpathnav.MoveToNext("autochange", "")
            CheckBox1.Checked = myxpathnav.ValueAsBoolean
            myxpathnav.MoveToNext("minutes", "")
            ' minutes must parse as an integer. It becomes ComboBox1's text, which Timer2_Tick
            ' compares with its tick count.
            ComboBox1.Text = myxpathnav.ValueAsInt
            myxpathnav.MoveToNext("autorun", "")
            CheckBox2.Checked = myxpathnav.ValueAsBoolean

            myxpathnav.MoveToNext("wallpaper", "")
            ComboBox2.Text = myxpathnav.Value
            myxpathnav.MoveToNext("wallpaperindex", "")
            ' The text is converted to Integer implicitly; a non-numeric value throws and skips
            ' every setting after it.
            wallpaperindex = myxpathnav.Value

            myxpathnav.MoveToNext("screensaver", "")
            CheckBox3.Checked = myxpathnav.ValueAsBoolean



            myxpathnav.MoveToNext("checkedlistbox", "")
            myxpathnav.MoveToChild("自然风景", "")
            ' The child order here fixes which CheckedListBox1 index each element loads into;
            ' saveconfig and BackgroundWorker1_DoWork use the same indexes.
            CheckedListBox1.SetItemChecked(0, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToNext("美女明星", "")
            CheckedListBox1.SetItemChecked(1, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToNext("屏保地带", "")
            CheckedListBox1.SetItemChecked(2, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToNext("流行时尚", "")
            CheckedListBox1.SetItemChecked(3, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToNext("广告创意", "")
            CheckedListBox1.SetItemChecked(4, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToNext("汽车帆船", "")
            CheckedListBox1.SetItemChecked(5, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToNext("植物花卉", "")
            CheckedListBox1.SetItemChecked(6, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToNext("可爱动物", "")
            CheckedListBox1.SetItemChecked(7, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToNext("竞技体育", "")
            CheckedListBox1.SetItemChecked(8, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToNext("游戏动漫", "")
            CheckedListBox1.SetItemChecked(9, myxpathnav.ValueAsBoolean)
            myxpathnav.MoveToParent()
            ' Nothing was edited, so this rewrites config.xml with the same content in
            ' XmlDocument's formatting.
            m_config.Save(Application.StartupPath & "\config.xml")
        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
        End Try


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        saveconfig()


    End Sub
    ''' <summary>
    ''' Scans download.txt line by line, one recorded name per line, and returns True at the first
    ''' equal line. The file must already exist, since StreamReader throws when it is missing.
    ''' </summary>
    Function checkDownload(ByVal serverfile As String) As Boolean
        Dim IsExist As Integer = 0
        Dim downloadedname As String
        Using sr As StreamReader = New StreamReader(Application.StartupPath & "\download.txt")
            Do
                Application.DoEvents()
                downloadedname = sr.ReadLine
                If serverfile = downloadedname Then
                    IsExist = 1
                    Exit Do
                End If

            Loop Until downloadedname Is Nothing
            sr.Close()
        End Using
        If IsExist = 1 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Appends one line to log.txt and creates the file when it is absent. It is called from both
    ''' the UI thread and the download worker.
    ''' </summary>
    Sub writelog(ByVal ExMessage As String)
        Dim log As StreamWriter
        log = File.AppendText(Application.StartupPath & "\log.txt")
        log.WriteLine(ExMessage)
        log.Flush()
        log.Close()
    End Sub


    ''' <summary>
    ''' Downloads new files for one category until more than categorylimit have been fetched. In
    ''' serverimagelist.xml, root/dir holds a server element with the base address, followed by
    ''' sibling elements that each name one file. Any download error ends the whole category, not
    ''' just that file.
    ''' </summary>
    Public Sub netdownload(ByVal dir As String, ByVal categorylimit As Double, ByVal serversubdir As String, ByVal localsubdir As String)
        Dim num As Integer
        Dim imagelist As XPathDocument
        Using imagelistreader As XmlReader = XmlReader.Create(Application.StartupPath & "\serverimagelist.xml")
            imagelist = New XPathDocument(imagelistreader)
        End Using
        Dim imagelistnav As XPathNavigator = imagelist.CreateNavigator
        imagelistnav.MoveToChild("root", "")
        imagelistnav.MoveToChild(dir, "")
        imagelistnav.MoveToChild("server", "")
        Dim filename As String
        ' A file's URL is the server value, then /, serversubdir, /, and the file name: server X
        ' with subdir 2 gives X/2/name.
        Dim serverpiccollectionlisturl As String = imagelistnav.Value & "/" & serversubdir & "/"
        Dim strlen As Integer = Len(imagelistnav.Value)
        Dim t As String = Strings.Left(imagelistnav.Value, strlen - 4)
        strlen = Len(t)
        Dim downloadwebdir As String = Strings.Right(t, strlen - 7)

        ' MoveToNext with no name visits every following sibling of server, whatever its element
        ' name.
        While imagelistnav.MoveToNext()
            filename = imagelistnav.Value
            If checkDownload(filename) = False Then
                '在从列表更新中下载不是选中的图片

                Try
                    Dim localfile As String = Application.StartupPath & localsubdir & filename
                    ' A name that resolves outside the target folder, such as one starting with
                    ' ..\, is logged by URL and skipped rather than written.
                    If Not IsInsideFolder(Application.StartupPath & localsubdir, localfile) Then
                        writelog(serverpiccollectionlisturl & filename)
                        Continue While
                    End If
                    setstatus(ToolStripStatusLabel1, "正在下载")
                    setstatus(ToolStripStatusLabel4, filename)
                    ' Overwrites an existing local file and times out after 5000 ms.
                    My.Computer.Network.DownloadFile(serverpiccollectionlisturl & filename, localfile, "", "", False, 5000, True)
                    Dim download As StreamWriter
                    ' The name is recorded only after a successful download, so a failed file is
                    ' tried again on the next run.
                    download = File.AppendText(Application.StartupPath & "\download.txt")
                    download.WriteLine(filename)
                    download.Flush()
                    download.Close()
                    num += 1
                    totalthisprocess += 1
                    setstatus(ToolStripStatusLabel4, "")
                    setstatus(ToolStripStatusLabel1, "")
                    setstatus(ToolStripStatusLabel3, totalthisprocess)
                    ' Two-second pause between downloads; it runs on the worker thread, so the
                    ' form stays live.
                    System.Threading.Thread.Sleep(2000)


                Catch ExMessage As Exception
                    setstatus(ToolStripStatusLabel1, ExMessage.Message)
                    writelog(serverpiccollectionlisturl & filename)
                    writelog(ExMessage.Message)
                    Exit Sub
                End Try

            End If

            ' Only new downloads count, not skipped names: with categorylimit 10 the loop leaves
            ' once num reaches 11.
            If num > categorylimit Then
                Exit While
            End If
        End While
        imagelistnav.MoveToParent()
    End Sub

    ''' <summary>
    ''' Both paths are made absolute first, so .. segments are resolved before comparing. The
    ''' trailing separator stops a sibling that shares the prefix from passing: base C:\a\pic does
    ''' not contain C:\a\pictures\x.jpg. The comparison ignores case.
    ''' </summary>
    Private Function IsInsideFolder(ByVal baseDir As String, ByVal targetPath As String) As Boolean
        Dim fullBase As String = Path.GetFullPath(baseDir)
        If Not fullBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            fullBase &= Path.DirectorySeparatorChar
        End If
        Dim fullTarget As String = Path.GetFullPath(targetPath)
        Return fullTarget.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' saveconfig runs first because serverImageDownLoad reads the category choices from
    ''' config.xml, not from the list box. Timer1 is stopped so a tick cannot start a second
    ''' download while this one pumps messages.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim ItemCount As Integer = CheckedListBox1.CheckedItems.Count
        If ItemCount = 0 Then
            MsgBox("下载前请最少选择一项分类")
            Button5.Enabled = True
            Exit Sub
        Else
            saveconfig()
            If My.Computer.Network.IsAvailable Then
                Timer1.Enabled = False
                serverImageDownLoad()
            Else
                MsgBox("网络没有连接")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes the controls back to config.xml and applies them to the registry. Navigation starts
    ''' at autochange, and MoveToNext to screensaver steps over wallpaperindex, so IsFirstRun and
    ''' wallpaperindex are left untouched here.
    ''' </summary>
    Sub saveconfig()
        Try
            Dim m_config As XmlDocument = New XmlDocument
            m_config.Load(Application.StartupPath & "\config.xml")
            Dim myxpathnav As XPathNavigator = m_config.CreateNavigator
            myxpathnav.MoveToChild("config", "")
            myxpathnav.MoveToChild("autochange", "")
            ' A CheckState becomes its number as text, so Checked is stored as 1 and Unchecked as
            ' 0; readconfig's ValueAsBoolean reads these as true and false.
            myxpathnav.SetValue(CheckBox1.CheckState)
            myxpathnav.MoveToNext("minutes", "")
            myxpathnav.SetValue(ComboBox1.SelectedItem)
            ' Sets the shown text to the item just saved, so the control matches config.xml.
            ComboBox1.Text = ComboBox1.SelectedItem
            myxpathnav.MoveToNext("autorun", "")
            myxpathnav.SetValue(CheckBox2.CheckState)

            myxpathnav.MoveToNext("wallpaper", "")
            myxpathnav.SetValue(ComboBox2.SelectedItem)
            ComboBox2.Text = ComboBox2.SelectedItem

            If CheckBox2.CheckState <> CheckState.Unchecked Then
                ' CreateSubKey makes sure the Run key exists before SetValue writes the start-up
                ' entry for wallpaperexpert.exe in the program folder.
                My.Computer.Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run").Close()
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "wallpaperexpert", Application.StartupPath & "\wallpaperexpert.exe")
            Else
                ' Unchecking keeps the entry but empties its value.
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "wallpaperexpert", "")
            End If

            ' The three style choices set the desktop's TileWallpaper and WallpaperStyle values: 0
            ' and 0 centre the picture, 0 and 2 stretch it, and TileWallpaper 1 tiles it while
            ' leaving WallpaperStyle as it was.
            If ComboBox2.SelectedItem = "居中" Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\control panel\desktop\", "tilewallpaper", "0")
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\control panel\desktop\", "wallpaperstyle", "0")
            End If
            If ComboBox2.SelectedItem = "拉伸" Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\control panel\desktop\", "tilewallpaper", "0")
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\control panel\desktop\", "wallpaperstyle", "2")
            End If
            If ComboBox2.SelectedItem = "平铺" Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\control panel\desktop\", "tilewallpaper", "1")
            End If


            myxpathnav.MoveToNext("screensaver", "")
            myxpathnav.SetValue(CheckBox3.CheckState)
            If CheckBox3.CheckState <> CheckState.Unchecked Then
                ' Points the slideshow screen saver at the screensaver folder, which netdownload
                ' fills for index 2's category. Unchecking leaves this setting in place. The
                ' broadcast that follows tells running windows to reread their settings.
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\control panel\screen saver.slideshow\", "imagedirectory", Application.StartupPath & "\screensaver")

            End If
            '更新窗体属性
            SendMessage(HWND_BROADCAST, WM_SETTINGCHANGE, 0, 0)

            ' Uses the same element order and indexes as readconfig.
            myxpathnav.MoveToNext("checkedlistbox", "")
            myxpathnav.MoveToChild("自然风景", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(0))
            myxpathnav.MoveToNext("美女明星", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(1))
            myxpathnav.MoveToNext("屏保地带", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(2))
            myxpathnav.MoveToNext("流行时尚", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(3))
            myxpathnav.MoveToNext("广告创意", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(4))
            myxpathnav.MoveToNext("汽车帆船", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(5))
            myxpathnav.MoveToNext("植物花卉", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(6))
            myxpathnav.MoveToNext("可爱动物", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(7))
            myxpathnav.MoveToNext("竞技体育", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(8))
            myxpathnav.MoveToNext("游戏动漫", "")
            myxpathnav.SetValue(CheckedListBox1.GetItemCheckState(9))
            myxpathnav.MoveToParent()
            m_config.Save(Application.StartupPath & "\config.xml")
        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
        End Try

    End Sub



    ''' <summary>
    ''' Stops itself before downloading, and serverImageDownLoad restarts it only on its early-exit
    ''' paths. With no network the timer keeps running and tries again on the next tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If My.Computer.Network.IsAvailable Then
            Timer1.Enabled = False
            serverImageDownLoad()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        opentarget(Application.StartupPath & "\pic")
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        opentarget(Application.StartupPath & "\使用说明.txt")
    End Sub

    ''' <summary>
    ''' Hides the form; a double-click on NotifyIcon1 or the show-menu item brings it back.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Hide()
    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Me.ShowInTaskbar = True
        Me.Show()
        Me.WindowState = FormWindowState.Normal

    End Sub

    Private Sub closemain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closemain.Click
        ' The tray icon is removed first so it does not linger after exit; the steps end with End,
        ' which stops the process.
        NotifyIcon1.Visible = False
        Timer1.Enabled = False
        Timer2.Enabled = False
        BackgroundWorker1.CancelAsync()
        Me.Finalize()
        Me.Dispose(Me.Disposing)
        Me.Close()
        Application.Exit()
        End
    End Sub

    Private Sub gotoDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gotoDir.Click
        opentarget(Application.StartupPath & "\pic\")
    End Sub

    Private Sub 显示主菜单ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示主菜单ToolStripMenuItem.Click
        Me.ShowInTaskbar = True
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        ' Shows the running total of pictures downloaded since start-up.
        ToolStripStatusLabel3.Text = totalthisprocess
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. dir1 is always fetched, with a cap of 1000 rather than
    ''' categorylimit. Each checked CheckedListBox1 index then maps to its own dirN and server
    ''' subfolder; index 2 is saved under screensaver and the rest under pic. itemchecked reads the
    ''' boxes through Invoke because the controls belong to the UI thread.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        netdownload("dir1", 1000, "1", "\pic\")
        If itemchecked(0) = True Then
            netdownload("dir2", categorylimit, "2", "\pic\")
        End If
        If itemchecked(1) = True Then
            netdownload("dir9", categorylimit, "9", "\pic\")
        End If
        If itemchecked(2) = True Then
            netdownload("dir11", categorylimit, "11", "\screensaver\")
        End If
        If itemchecked(3) = True Then
            netdownload("dir10", categorylimit, "10", "\pic\")
        End If
        If itemchecked(4) = True Then
            netdownload("dir5", categorylimit, "5", "\pic\")
        End If
        If itemchecked(5) = True Then
            netdownload("dir6", categorylimit, "6", "\pic\")
        End If
        If itemchecked(6) = True Then
            netdownload("dir8", categorylimit, "8", "\pic\")
        End If
        If itemchecked(7) = True Then
            netdownload("dir7", categorylimit, "7", "\pic\")
        End If
        If itemchecked(8) = True Then
            netdownload("dir3", categorylimit, "3", "\pic\")
        End If
        If itemchecked(9) = True Then
            netdownload("dir4", categorylimit, "4", "\pic\")
        End If
        setstatus(ToolStripStatusLabel1, "下载完毕")
        ' The list is removed only after all categories are done, because each netdownload call
        ' reopens it.
        Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(Application.StartupPath & "\serverimagelist.xml", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)


    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        opentarget("http://wallpaper.example")
    End Sub


    ''' <summary>
    ''' Counts ticks while CheckBox1 is checked and changes the wallpaper once the count reaches the
    ''' number in ComboBox1; with 5, the fifth tick changes it and resets the count. An empty pic
    ''' folder exits before the reset, so every later tick retries.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        Try
            If (CheckBox1.CheckState = CheckState.Checked) Then
                autochangetime = autochangetime + 1
                ' ComboBox1.Text is converted to a number for this comparison; non-numeric text
                ' throws into the Catch.
                If (autochangetime >= ComboBox1.Text) Then

                    listboxadditem()



                    If (ListBox1.Items.Count() = 0) Then
                        Exit Sub

                    End If



                    ' Wraps past the end: with 4 pictures, index 3 goes to 0.
                    If (wallpaperindex = ListBox1.Items.Count() - 1) Then
                        wallpaperindex = 0
                    Else
                        wallpaperindex = wallpaperindex + 1
                    End If

                    '更换壁纸
                    ChangeWallpaper()
                    autochangetime = 0
                    ' ListBox1 is cleared after each change, and listboxadditem rebuilds it next
                    ' time.
                    ListBox1.Items.Clear()


                End If
            End If
        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Converts pic\jpgfilename into wallpaper1.bmp and records the name in url.xml's url/wallpaper
    ''' element for gotourl. Opening the source image is outside the Try, so an unreadable file
    ''' throws to the caller.
    ''' </summary>
    Sub changejpgtobmp(ByVal jpgfilename As String)

        Dim jpgfile As String = Path.Combine(Application.StartupPath, "pic", jpgfilename)
        Dim url As XmlDocument = New XmlDocument
        url.Load(Application.StartupPath & "\url.xml")
        Dim urlnav As XPathNavigator = url.CreateNavigator
        Dim newbmp As New Bitmap(jpgfile)
        Try
            newbmp.Save(Path.Combine(Application.StartupPath, "wallpaper1.bmp"), Imaging.ImageFormat.Bmp)
            urlnav.MoveToChild("url", "")
            urlnav.MoveToChild("wallpaper", "")
            urlnav.SetValue(jpgfilename)
            url.Save(Application.StartupPath & "\url.xml")

        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
        End Try
        ' Disposing releases the source file, which a Bitmap built from a file holds open while it
        ' lives; PictureDel may later delete that file.
        newbmp.Dispose()

    End Sub

    ''' <summary>
    ''' Needs ListBox1 filled and wallpaperindex in range. Every caller runs listboxadditem and
    ''' checks for an empty list before calling this.
    ''' </summary>
    Private Sub ChangeWallpaper()
        Dim wallpaperfilename As String = ListBox1.Items(wallpaperindex)
        changejpgtobmp(wallpaperfilename)

        Try
            ' Hands the BMP path to Windows, which writes it to the profile and broadcasts the
            ' change. An exception here skips saving the index.
            SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, (Application.StartupPath & "\wallpaper1.BMP"), SPIF_UPDATEINIFILE Or SPIF_SENDWININICHANGE)
        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
            Exit Sub
        End Try

        '修改索引
        Try
            ' Only wallpaperindex is written, so readconfig resumes at the same position on the
            ' next start-up.
            Dim changetempactiveindexconfig As XmlDocument = New XmlDocument
            changetempactiveindexconfig.Load(Application.StartupPath & "\config.xml")
            Dim changetempactiveindexnav As XPathNavigator = changetempactiveindexconfig.CreateNavigator
            changetempactiveindexnav.MoveToChild("config", "")
            changetempactiveindexnav.MoveToChild("wallpaperindex", "")
            changetempactiveindexnav.SetValue(wallpaperindex)
            changetempactiveindexconfig.Save(Application.StartupPath & "\config.xml")

        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the same step as Timer2_Tick, but shows a message when the folder is empty and leaves
    ''' autochangetime alone.
    ''' </summary>
    Private Sub PictureShowNext()
        listboxadditem()

        If (ListBox1.Items.Count() = 0) Then
            MsgBox("文件夹中还没有图片，请等待下载完成，或在图片目录中加入图片")
            Exit Sub

        End If


        If (wallpaperindex = ListBox1.Items.Count() - 1) Then
            wallpaperindex = 0
        Else
            wallpaperindex = wallpaperindex + 1
        End If

        '更换壁纸
        ChangeWallpaper()
        ListBox1.Items.Clear()
    End Sub
    Private Sub PictureShowPre()
        listboxadditem()

        If (ListBox1.Items.Count() = 0) Then
            MsgBox("文件夹中还没有图片，请等待下载完成，或在图片目录中加入图片")
            Exit Sub
        End If

        ' Wraps backwards: index 0 goes to the last picture, for example 3 with 4 pictures.
        If (wallpaperindex = 0) Then
            wallpaperindex = ListBox1.Items.Count() - 1
        Else
            wallpaperindex = wallpaperindex - 1
        End If

        '更换壁纸
        ChangeWallpaper()
        ListBox1.Items.Clear()

    End Sub
    ''' <summary>
    ''' Sends the picture at wallpaperindex to the Recycle Bin, then shows the one that moved into
    ''' its place.
    ''' </summary>
    Private Sub PictureDel()

        Try
            listboxadditem()
            If (ListBox1.Items.Count() = 0) Then
                Exit Sub
            End If
            Dim wallpaperfilename As String = ListBox1.Items(wallpaperindex)

            Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(Application.StartupPath & "\pic\" & wallpaperfilename, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            ListBox1.Items.RemoveAt(wallpaperindex)

            ' Deleting the last entry wraps to the first. With 3 pictures and index 2, the list
            ' drops to 2 and the index becomes 0; deleting index 1 instead shows the picture that
            ' was at 2.
            If (wallpaperindex > ListBox1.Items.Count() - 1) Then
                wallpaperindex = 0
            End If
            ' After the only picture is deleted there is nothing to show, and the desktop keeps
            ' the last wallpaper1.bmp.
            If (ListBox1.Items.Count() = 0) Then
                Exit Sub
            End If


            '更换壁纸
            ChangeWallpaper()
            ListBox1.Items.Clear()
        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
            Exit Sub

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the list from the folder, so a list left by a change that failed is not added to.
    ''' wallpaperindex is a position in this list, so it stays on the same picture only while the
    ''' pic folder is unchanged.
    ''' </summary>
    Sub listboxadditem()
        ListBox1.Items.Clear()
        Dim di As DirectoryInfo = New DirectoryInfo(Application.StartupPath & "\pic\")
        ' Lists every file, whatever its type, in the order GetFiles returns; a file that is not
        ' an image makes changejpgtobmp throw.
        Dim filelist() As FileInfo = di.GetFiles()
        Dim fi As FileInfo

        For Each fi In filelist
            ListBox1.Items.Add(fi.Name)
        Next
        ' Clamps a stale index: 7, after the folder shrank to 5 files, becomes 0.
        If wallpaperindex > ListBox1.Items.Count() - 1 Then
            wallpaperindex = 0
        End If
    End Sub

    Private Sub Form1_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Minimizing hides the form, leaving only the tray icon.
        If (Me.WindowState = FormWindowState.Minimized) Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Callback from hookdll.dll for keyboard events. It acts only on key-up, and only while the
    ''' foreground window's title is empty. Escape deletes, PageUp and PageDown step back and
    ''' forward, and Home opens the page for the current picture. Errors are shown and logged so
    ''' none propagate into the native caller.
    ''' </summary>
    Sub HookProc1(ByVal a As UIntPtr, ByVal ks As IntPtr)
        Try
            Dim m As KEYACTION = CType(a.ToUInt32, KEYACTION)
            If m = KEYACTION.ACTION_KEYUP Then
                Dim key As KBDLLHOOKSTRUCT
                ' Copies the native struct at ks into a managed KBDLLHOOKSTRUCT.
                key = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ks, key.GetType), KBDLLHOOKSTRUCT)

                Select Case key.vkCode
                    Case Keys.Escape
                        '消除
                        Dim 这是窗体句柄 As Integer = GetForegroundWindow()
                        Dim 这是窗体标题 As New System.Text.StringBuilder(256) '定义变量
                        GetWindowText(这是窗体句柄, 这是窗体标题, 这是窗体标题.Capacity + 1)   '填充
                        ' An empty title is the condition for acting; keys pressed while a titled
                        ' window is in front are ignored here.
                        If 这是窗体标题.ToString = "" Then
                            PictureDel()
                        End If

                    Case Keys.PageUp
                        Dim 这是窗体句柄 As Integer = GetForegroundWindow()
                        Dim 这是窗体标题 As New System.Text.StringBuilder(256) '定义变量
                        GetWindowText(这是窗体句柄, 这是窗体标题, 这是窗体标题.Capacity + 1)   '填充
                        If 这是窗体标题.ToString = "" Then
                            PictureShowPre()
                        End If

                    Case Keys.PageDown
                        Dim 这是窗体句柄 As Integer = GetForegroundWindow()
                        Dim 这是窗体标题 As New System.Text.StringBuilder(256) '定义变量
                        GetWindowText(这是窗体句柄, 这是窗体标题, 这是窗体标题.Capacity + 1)   '填充
                        If 这是窗体标题.ToString = "" Then
                            PictureShowNext()
                        End If
                    Case Keys.Home
                        Dim 这是窗体句柄 As Integer = GetForegroundWindow()
                        Dim 这是窗体标题 As New System.Text.StringBuilder(256) '定义变量
                        GetWindowText(这是窗体句柄, 这是窗体标题, 这是窗体标题.Capacity + 1)   '填充
                        If 这是窗体标题.ToString = "" Then
                            gotourl()
                        End If


                End Select
            End If

        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
            Exit Sub
        End Try

    End Sub


    Private Sub 前一张壁纸ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 前一张壁纸ToolStripMenuItem.Click
        PictureShowPre()
    End Sub

    Private Sub 后一张壁纸ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 后一张壁纸ToolStripMenuItem.Click
        PictureShowNext()
    End Sub

    Private Sub 删除壁纸ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除壁纸ToolStripMenuItem.Click
        PictureDel()

    End Sub
    Sub gotourl()
        Try
            Dim url As XPathDocument = New XPathDocument(Application.StartupPath & "\url.xml")
            Dim filenav As XPathNavigator = url.CreateNavigator
            filenav.MoveToChild("url", "")
            filenav.MoveToChild("wallpaper", "")
            Dim wallpaperurl As String = filenav.Value
            Dim webhead As String = Strings.Left(wallpaperurl, 4)
            If webhead = "http" Then
                Dim strlen As Integer = Len(wallpaperurl)
                Dim t As String = Strings.Left(wallpaperurl, strlen - 4)
                strlen = Len(t)
                Dim t1 As String = Strings.Right(t, strlen - 4)
                Dim weburl As String = "http://" & t1
                opentarget(weburl)
                Exit Sub
            End If
            opentarget("http://wallpaper.example")

        Catch ExMessage As Exception
            ToolStripStatusLabel1.Text = ExMessage.Message
            writelog(ExMessage.Message)
        End Try


    End Sub

    ''' <summary>Sets a status label from the download thread on the UI thread.</summary>
    Sub setstatus(ByVal label As ToolStripStatusLabel, ByVal text As String)
        ' Invoke blocks the worker until the UI thread runs this same method again, where
        ' InvokeRequired is False and the label is set. The DoEvents loop in serverImageDownLoad
        ' lets that happen.
        If InvokeRequired Then
            Invoke(New Action(Of ToolStripStatusLabel, String)(AddressOf setstatus), label, text)
        Else
            label.Text = text
        End If
    End Sub

    ''' <summary>Reads a category's check box for the download thread on the UI thread.</summary>
    Function itemchecked(ByVal index As Integer) As Boolean
        If InvokeRequired Then
            ' Works like setstatus: the UI thread reads the box and Invoke hands the Boolean back
            ' to the worker.
            Return Invoke(New Func(Of Integer, Boolean)(AddressOf itemchecked), index)
        Else
            Return CheckedListBox1.GetItemChecked(index)
        End If
    End Function

    ''' <summary>
    ''' Opens a folder, a file or a web address with the desktop's opener: xdg-open on Unix, whose
    ''' paths take / where Windows takes \.
    ''' </summary>
    Sub opentarget(ByVal target As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", target.Replace("\", "/"))
        Else
            System.Diagnostics.Process.Start(target)
        End If
    End Sub

    Private Sub 浏览壁纸主页ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 浏览壁纸主页ToolStripMenuItem.Click
        opentarget("http://wallpaper.example")
    End Sub

End Class
