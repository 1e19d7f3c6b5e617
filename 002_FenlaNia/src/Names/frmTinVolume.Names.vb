' The named values of frmTinVolume, written from their callers: the surface-type keys it passes to
' and compares with App.LayerFinder's answers (LayerFinder's own values), its captions, messages,
' help topic and the labels of the report lines it writes.
Public Module frmTinVolume_Names

    ''' <summary>Layer-list key: Esri TIN layers and polygon Z TIN (ET TIN) layers.</summary>
    Public ReadOnly ie012slo23 As String = gETOverviewBreakType
    ''' <summary>Surface type of an Esri TIN layer.</summary>
    Public ReadOnly ArcScan As String = gETBreakDelineateType
    ''' <summary>Surface type of an ET TIN (polygon Z TIN) layer.</summary>
    Public ReadOnly ETT As String = gETTINBREAKAREA

    Public Const ie012slo23a As String = "There is no TIN layer in the map."
    Public Const ie012slo23b As String = "No TIN"
    Public Const ie013 As String = "Volume of TIN"
    Public Const ie0134smiley As String = "Computes the area and volume of the TIN above and below a height and writes them to a text file."
    Public Const ie000 As String = "ETHelp.HLP<TinVolume>"
    Public Const ie1445 As String = "Do you want to cancel?"
    Public Const ie050 As String = "Cancel"
    Public Const ie00A As String = "Starting "
    Public Const ie00B As String = "Done."
    Public Const ie00F As String = "----"
    Public Const ie08C As String = "Failed "
    Public Const ie227 As String = "No result was computed."
    Public Const ie138 As String = "Choose a TIN layer first."
    Public Const ie014 As String = "Volume of TIN"
    ''' <summary>Caption of the text file chooser.</summary>
    Public Const ie142 As String = "Output report file"

    ''' <summary>Labels of the report lines of an ET TIN, whose engine method gives the areas and
    ''' volumes above and below the height: height, volume above, area above, volume below, area
    ''' below, then a blank separator line.</summary>
    Public Const ie1662 As String = "Z value for calculations: "
    Public Const ie1663 As String = "Volume above the height: "
    Public Const ie1664 As String = "Area above the height: "
    Public Const ie1665 As String = "Volume below the height: "
    Public Const ie1666 As String = "Area below the height: "
    Public Const ie1667 As String = ""
    ''' <summary>Labels of the four values of an Esri TIN, whose engine method gives fill, cut, wall
    ''' area and 2D area where the other gives the areas and volumes: cut, fill, 2D area, wall area.</summary>
    Public ReadOnly EsriTinLabels() As String = {"Cut volume (above the height): ", "Fill volume (below the height): ", "2D area: ", "Wall area: "}

End Module
