' The toolbar images of FrmSkin are not in the repo: blank placeholders of the toolbar's size.
Namespace My.Resources

    Friend Module Resources
        ''' <summary>
        ''' Each call creates a new, fully transparent 16x16 bitmap in the default 32bpp ARGB
        ''' format. Nothing is cached, so each caller owns the instance it gets.
        ''' </summary>
        Private Function Blank() As Drawing.Bitmap
            Return New Drawing.Bitmap(16, 16)
        End Function

        ''' <summary>
        ''' Every property here returns Blank(), so each read allocates a separate bitmap. Reading
        ''' the same property twice gives two distinct objects.
        ''' </summary>
        Friend ReadOnly Property _12导入 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _04删除 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _05刷新 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _99退出 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _16向右 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _06撤销 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
    End Module

End Namespace
