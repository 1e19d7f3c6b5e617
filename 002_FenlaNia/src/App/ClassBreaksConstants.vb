' Named values the class-breaks reader (App/ClassBreaksHelper.vb) uses that no file held:
' written from that caller.
Namespace Global.App
    Module ClassBreaksConstants
        ''' <summary>The ProgId of the engine's legend colour ramp (value and colour pairs).</summary>
        Public Const LEGEND_COLOR_RAMP As String = "ETS30_100.LegendColorRamp"
        ''' <summary>The column separator of a class-breaks file.</summary>
        Public Const CHR_TAB As String = vbTab
        ''' <summary>Marks a colour text that is not a colour number.</summary>
        Public Const CHR_ERROR_COLOR As String = "!"
        ''' <summary>Grid colours as RGB numbers (red + 256 * green + 65536 * blue).</summary>
        Public Const GRID_GREEN As Long = 65280
        Public Const GRID_YELLOW As Long = 65535
        Public Const GRID_RED As Long = 255
    End Module
End Namespace
