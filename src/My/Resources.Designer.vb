Namespace My.Resources

    ''' <summary>
    ''' Reads the images of Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("EMFAC2011_HD.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ' The logo shown on the Homepage tab.
        Friend ReadOnly Property Arblogow() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Arblogow"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
