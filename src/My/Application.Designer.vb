Namespace My

    'Start-up settings of the program: the splash screen is the main form; its Timer1 then shows Form1.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WallPaperExpert.SplashScreen1
        End Sub
    End Class
End Namespace
