' The toolbar and work-time images of the forms are not in the repo: blank placeholders of the
' controls' size (16x16).
Namespace My.Resources

    Friend Module Resources
        ''' <summary>
        ''' Each call returns a new, fully transparent 16x16 bitmap in the default 32bpp ARGB
        ''' format. No bitmap is shared between properties or between reads.
        ''' </summary>
        Private Function Blank() As Drawing.Bitmap
            Return New Drawing.Bitmap(16, 16)
        End Function

        ''' <summary>
        ''' Each toolbar property returns Blank(), so a form that reads one image twice gets two
        ''' separate objects.
        ''' </summary>
        Friend ReadOnly Property _05刷新 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _07重算 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _08属性 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _10设置 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _12导入 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _12导出 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _21预览 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _32恢复 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property _99退出 As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        ''' <summary>
        ''' time_circle and time_out also return Blank(), so the work-time images are transparent
        ''' too, at the same 16x16 size as the toolbar images.
        ''' </summary>
        Friend ReadOnly Property time_circle As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
        Friend ReadOnly Property time_out As Drawing.Bitmap
            Get
                Return Blank()
            End Get
        End Property
    End Module

End Namespace
