' Named values App/ClassBreaksHelper.vb reads and no file held, written from that file's uses: the
' ProgId of the engine's legend colour ramp, the grid colours of the default percent ramp (RGB
' values packed as Windows colours, red in the low byte), the column separator of a class-break
' file and the mark put before a colour text that is not a number.
Public Module ClassBreaksHelper_Names

    ' progid, read in App/ClassBreaksHelper.vb:43,126
    Public Const LEGEND_COLOR_RAMP As String = "ETS30_100.LegendColorRamp"
    ' colour, read in App/ClassBreaksHelper.vb:129
    Public Const GRID_GREEN As Integer = &HFF00
    ' colour, read in App/ClassBreaksHelper.vb:130
    Public Const GRID_YELLOW As Integer = &HFFFF
    ' colour, read in App/ClassBreaksHelper.vb:131,132
    Public Const GRID_RED As Integer = &HFF
    ' separator, read in App/ClassBreaksHelper.vb:57-87
    Public Const CHR_TAB As String = vbTab
    ' mark, read in App/ClassBreaksHelper.vb:96
    Public Const CHR_ERROR_COLOR As String = "!"

End Module
