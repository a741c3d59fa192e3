' When the timer fires, the splash hides and reads IsFirstRun from config.xml. On a first run it
' clears the flag and shows Form1; otherwise it shows Form1 minimized and off the taskbar.
Imports System.Xml
Public NotInheritable Class SplashScreen1


    Private Sub SplashScreen1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If My.Application.Info.Title <> "" Then

        End If

        ' Version.Text is the format pattern: {0} gets the major and {1} the minor number, so
        ' "v{0}.{1}" with version 2.3 shows v2.3.
        Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)


    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Disabling the timer first means this handler runs only once.
        Timer1.Enabled = False
        Me.Hide()

        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(Application.StartupPath + "\config.xml")
        Dim nav As XPath.XPathNavigator = doc.CreateNavigator

        nav.MoveToChild("config", "")
        nav.MoveToChild("IsFirstRun", "")

        If nav.ValueAsBoolean Then
            ' Storing 0 sends every later start to the minimized branch.
            nav.SetValue("0")
            doc.Save(Application.StartupPath + "\config.xml")
            Form1.Show()

        Else
            doc.Save(Application.StartupPath + "\config.xml")
            Form1.WindowState = FormWindowState.Minimized
            Form1.ShowInTaskbar = False
            Form1.Show()
        End If
    End Sub
End Class
