Namespace My.Resources

    Friend Module Resources

        Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("AutoUpdateWinSys.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property winsys() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("winsys"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
