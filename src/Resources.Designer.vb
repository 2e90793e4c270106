Namespace My.Resources

    'zasoby programu (Resources.resx): ikony wyboru towaru głównego
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("JK_WZ_PWP.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property OK_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OK_16x16"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ZAMKNIJ_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ZAMKNIJ_16x16"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
