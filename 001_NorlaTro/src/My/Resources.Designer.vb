Namespace My.Resources

    ''' <summary>
    ''' The control's images. The logo is a blank placeholder of the logo's size.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Friend ReadOnly Property ets2() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(285, 50)
            End Get
        End Property

    End Module
End Namespace
