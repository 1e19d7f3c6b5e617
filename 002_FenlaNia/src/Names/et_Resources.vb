' The constant set et_Resources, written from its callers (read in ETS_GPSlopeFromPolygonZTIN.vb).
Partial Public Module et_Resources

    ' code, read in ETS_GPSlopeFromPolygonZTIN.vb:133
    Public Const Chc_Degree As String = "Chc degree"
    ' code, read in ETS_GPSlopeFromPolygonZTIN.vb:134
    Public Const Chc_Percent As String = "Chc percent"
    ' field, read in ETS_GPSlopeFromPolygonZTIN.vb:247
    Public Const DEM_BuildFC_Field_Area3D As String = "DMBLDFCFLD"
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:385
    Public Const Gen_Blank As String = ""
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:385
    Public Const Gen_LogBoarder As String = General.LogSeparator
    ' marker, read in ETS_GPSlopeFromPolygonZTIN.vb:198
    Public ReadOnly Property InsertGDBPath As String
        Get
            Return ET_dbname
        End Get
    End Property
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:376
    Public Const Log_NewLogEntry As String = "Log new log entry"
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:213
    Public Const Mess012 As String = " mess012"
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:321
    Public Const Mess014 As String = " mess014"
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:324
    Public Const Mess015 As String = " mess015"
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:383
    Public Const Mess055 As String = "Mess055: "
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:384
    Public Const Mess056 As String = "Mess056"
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:389
    Public Const Mess057 As String = "Mess057"
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:397
    Public Const Mess058 As String = " mess058 "
    ' msg, read in ETS_GPSlopeFromPolygonZTIN.vb:277
    Public Const Mess059 As String = "Mess059"
    ' label, read in ETS_GPSlopeFromPolygonZTIN.vb:105
    Public Const Tool_Param2 As String = "Tool param2"
    ' label, read in ETS_GPSlopeFromPolygonZTIN.vb:115
    Public Const Tool_Param3 As String = "Tool param3"
    ' label, read in ETS_GPSlopeFromPolygonZTIN.vb:125
    Public Const Tool_Param5 As String = "Tool param5"
    ' label, read in ETS_GPSlopeFromPolygonZTIN.vb:142
    Public Const Tool_Param6 As String = "Tool param6"
    ' help, read in ETS_GPSlopeFromPolygonZTIN.vb:45
    Public Const et_HelpFile As String = "\Help\SlopeFromPolygonZTIN.htm"

    ' the display names of the polygon Z TIN surface tools, read by index (4 in
    ' ETS_GPSlopeFromPolygonZTIN.vb:27)
    Public ReadOnly et_GPFunctions() As String = {"Aspect From Polygon Z TIN", "Edges From Polygon Z TIN", _
        "Nodes From Polygon Z TIN", "Peaks And Sinks From Polygon Z TIN", "Slope From Polygon Z TIN"}
End Module

''' <summary>The texts ETS_PolygonOnSurface reads.</summary>
Partial Public Module et_Resources
    ''' <summary>The tool category, as the other tools give it.</summary>
    Friend ReadOnly Property strToolCategory() As String
        Get
            Return StringTable.sw(214)
        End Get
    End Property
    ''' <summary>The help file, as the other tools give it.</summary>
    Friend ReadOnly Property strHelpFile() As String
        Get
            Return StringTable.sw(43613)
        End Get
    End Property
    Friend ReadOnly Property strPolyOnSurface() As String
        Get
            Return "Polygon On Surface"
        End Get
    End Property
    ''' <summary>The tool's unique name.</summary>
    Friend ReadOnly Property strETS_PolygonOnSurface() As String
        Get
            Return "FenlaNia_PolygonOnSurface"
        End Get
    End Property
    ''' <summary>The name of the graphic the draped polygon becomes.</summary>
    Friend ReadOnly Property strETS_polyOnSurface_Layer() As String
        Get
            Return "PolygonOnSurface"
        End Get
    End Property
    ''' <summary>The edit layer kind GraphicElementHelpers.ETS_IsSuitableAll takes for a polygon layer with Z.</summary>
    Friend ReadOnly Property strFenlaNiaAsLayer() As String
        Get
            Return StringTable.sw(46299)
        End Get
    End Property
    Friend ReadOnly Property strETS_MinDistance() As String
        Get
            Return "Sample distance:"
        End Get
    End Property
    Friend ReadOnly Property strETS_MsgBoxPrefix() As String
        Get
            Return "Error: "
        End Get
    End Property
    Friend ReadOnly Property strETS_PolygonOnSurface_New() As String
        Get
            Return "ETS_PolygonOnSurface.New"
        End Get
    End Property
    Friend ReadOnly Property strETS_BarrierPtrMethod() As String
        Get
            Return "ETS_PolygonOnSurface.Enabled"
        End Get
    End Property
    Friend ReadOnly Property strETS_PolygonOnSurface_OnClick() As String
        Get
            Return "ETS_PolygonOnSurface.OnClick"
        End Get
    End Property
    Friend ReadOnly Property strETS_CurveOnSurface_OnKeyDown2() As String
        Get
            Return "ETS_PolygonOnSurface.OnKeyDown"
        End Get
    End Property
    Friend ReadOnly Property strETS_PolygonOnSurface_OnMouseDown() As String
        Get
            Return "ETS_PolygonOnSurface.OnMouseDown"
        End Get
    End Property
    Friend ReadOnly Property strETS_DrainageOnSurface_ClickDbl() As String
        Get
            Return "ETS_PolygonOnSurface.OnMouseMove"
        End Get
    End Property
    Friend ReadOnly Property strETS_PolygonOnSurface_OnMDblClk() As String
        Get
            Return "ETS_PolygonOnSurface.OnDblClick"
        End Get
    End Property
End Module
