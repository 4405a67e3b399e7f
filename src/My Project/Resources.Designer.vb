Namespace My.Resources

    ''' <summary>
    ''' Resources.resx の画像を読み出す
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("PRJ_NenkanSido.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property プラス() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("プラス"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property マイナス() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("マイナス"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
