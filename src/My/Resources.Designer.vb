Namespace My.Resources

    '''<summary>
    '''  Strongly typed access to the project's resources (My/Resources.resx).
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WallPaperExpert.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property xuanguang() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("xuanguang"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
