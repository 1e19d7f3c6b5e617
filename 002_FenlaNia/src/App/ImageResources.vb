Imports System.IO

Namespace Global.App

    ''' <summary>
    ''' The program's pictures and cursors. The art is not in the sources: every picture is a blank
    ''' (transparent) placeholder of its button size and every cursor a blank 32x32 cursor file.
    ''' </summary>
    Public NotInheritable Class ImageResources

        ''' <summary>
        ''' The constructor is private, so the class is never instanced and every picture and cursor
        ''' is read through a shared member of the type.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>A new transparent picture, so callers may keep or dispose it.</summary>
        Private Shared Function Blank(ByVal width As Integer, ByVal height As Integer) As Bitmap
            ' A 32bpp ARGB bitmap starts with every pixel zero, alpha included, so it is fully
            ' transparent without any drawing. Each call makes a new object, so two reads never
            ' share one bitmap.
            Return New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)
        End Function

        ''' <summary>The bytes of a .cur file: one 32x32 1-bit cursor, all transparent, hot spot at
        ''' its centre.</summary>
        Private Shared Function BlankCursor() As Byte()
            ' The writer's Using closes before ms.ToArray is called, which flushes every byte into
            ' the stream first. ToArray still works on the MemoryStream after the writer's
            ' disposal has closed it.
            Using ms As New MemoryStream()
                ' BinaryWriter writes shorts and integers little-endian, which is the byte order
                ' the .cur layout uses.
                Using w As New BinaryWriter(ms)
                    ' ICONDIR: reserved, type 2 (cursor), one image
                    w.Write(CShort(0)) : w.Write(CShort(2)) : w.Write(CShort(1))
                    ' ICONDIRENTRY: 32x32, 2 colours, hot spot (16,16), size and offset of the image
                    Dim imageSize As Integer = 40 + 8 + 32 * 4 + 32 * 4
                    ' The bitmap that follows is 40 header bytes, 8 palette bytes, 128 colour
                    ' bytes and 128 mask bytes, so imageSize = 40 + 8 + 128 + 128 = 304.
                    w.Write(CByte(32)) : w.Write(CByte(32)) : w.Write(CByte(2)) : w.Write(CByte(0))
                    ' The image offset 22 counts the 6 bytes of the three ICONDIR shorts plus the
                    ' 16 bytes of this entry (four bytes, two shorts and two integers).
                    w.Write(CShort(16)) : w.Write(CShort(16)) : w.Write(imageSize) : w.Write(22)
                    ' BITMAPINFOHEADER: height counts the colour and the mask rows
                    w.Write(40) : w.Write(32) : w.Write(64) : w.Write(CShort(1)) : w.Write(CShort(1))
                    ' These six zero integers end the 40-byte header: size 40, width 32, height
                    ' 64, one plane, 1 bit per pixel, then no compression and no stated image
                    ' size, resolution or colour counts.
                    w.Write(0) : w.Write(0) : w.Write(0) : w.Write(0) : w.Write(0) : w.Write(0)
                    ' palette: black, white
                    w.Write(0) : w.Write(&HFFFFFF)
                    ' colour rows all 0, mask rows all 1 (transparent)
                    w.Write(New Byte(32 * 4 - 1) {})
                    ' Each row holds 32 one-bit pixels in exactly 4 bytes, so 32 rows make 128
                    ' bytes and no row padding is needed.
                    Dim mask(32 * 4 - 1) As Byte
                    ' A new byte array starts at zero, so every mask byte has to be set to &HFF by
                    ' this loop.
                    For i As Integer = 0 To mask.Length - 1
                        mask(i) = &HFF
                    Next
                    ' After the mask the stream holds 6 + 16 + 304 = 326 bytes, which agrees with
                    ' the offset and size written in the entry.
                    w.Write(mask)
                End Using
                ' A fresh array is built on every call, so a caller that changes its copy leaves
                ' every other cursor property unchanged.
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>
        ''' Each picture property builds a new bitmap on each read, so repeated reads allocate
        ''' repeated images. The caller owns the one it receives and may keep or dispose it.
        ''' </summary>
        Public Shared ReadOnly Property Error16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property IdentifyTool16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        ''' <summary>
        ''' Like most pictures here, this is a blank 16x16 toolbar image.
        ''' </summary>
        Public Shared ReadOnly Property LabelPoint() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property MeasureTool16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property Ok16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property PanTool16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property RecalcExtent() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveLabel() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        ''' <summary>
        ''' RotB360 and RotF360 return identical blank 16x16 images, since their art is not in the
        ''' sources.
        ''' </summary>
        Public Shared ReadOnly Property RotB360() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property RotF360() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomFixedZoomIn_B_16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomFixedZoomOut_B_16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomFullExtent16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomInTool_B_16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomOutTool_B_16() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        ''' <summary>
        ''' arrows_close and arrows_open are 16 wide and 32 high, unlike the square toolbar
        ''' pictures.
        ''' </summary>
        Public Shared ReadOnly Property arrows_close() As Bitmap
            Get
                Return Blank(16, 32)
            End Get
        End Property

        Public Shared ReadOnly Property arrows_open() As Bitmap
            Get
                Return Blank(16, 32)
            End Get
        End Property

        ''' <summary>
        ''' btn15, btn25 and btnGrey share the 190x34 size, the widest pictures in the class.
        ''' </summary>
        Public Shared ReadOnly Property btn15() As Bitmap
            Get
                Return Blank(190, 34)
            End Get
        End Property

        Public Shared ReadOnly Property btn25() As Bitmap
            Get
                Return Blank(190, 34)
            End Get
        End Property

        Public Shared ReadOnly Property btnGrey() As Bitmap
            Get
                Return Blank(190, 34)
            End Get
        End Property

        Public Shared ReadOnly Property calc4() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property draw_VisTool() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property draw_crossSecTool() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        ''' <summary>
        ''' At 48x48, ets2 is the largest square picture the class returns.
        ''' </summary>
        Public Shared ReadOnly Property ets2() As Bitmap
            Get
                Return Blank(48, 48)
            End Get
        End Property

        ''' <summary>
        ''' The imgMove, imgPause and imgStop pictures follow the same 16x16 blank pattern.
        ''' </summary>
        Public Shared ReadOnly Property imgGraphics() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property imgMoveFirst() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property imgMoveLast() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property imgMoveNext() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property imgMovePrevious() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property imgPause() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property imgStop() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property point_on_surface() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        ''' <summary>
        ''' polylgon_on_surface is spelled as it stands, and callers must use that exact name.
        ''' </summary>
        Public Shared ReadOnly Property polylgon_on_surface() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property polyline_on_surface() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property profile_feature() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property profile_graphic() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property visObserver() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        Public Shared ReadOnly Property visTarget() As Bitmap
            Get
                Return Blank(16, 16)
            End Get
        End Property

        ''' <summary>
        ''' Each cursor property returns the bytes of a .cur file rather than a cursor object. All
        ''' five carry the same blank 32x32 content with the hot spot at (16,16).
        ''' </summary>
        Public Shared ReadOnly Property cursorCross() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property

        Public Shared ReadOnly Property cursorObserver() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property

        Public Shared ReadOnly Property cursorProfile() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property

        Public Shared ReadOnly Property cursorSelect() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property

        ''' <summary>
        ''' cursorTarget, like the other cursor properties, rebuilds the whole 326-byte file on each
        ''' read.
        ''' </summary>
        Public Shared ReadOnly Property cursorTarget() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property

    End Class

End Namespace
