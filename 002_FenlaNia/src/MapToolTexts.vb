' The named texts the polyline and polygon map tools read and no file held, written from their
' callers. et_msgs.id_N is StringTable id N under another name; the rest are the ids
' the other tools use for the same text, or plain names.
Imports FenlaNia
Namespace Global.App

    ''' <summary>StringTable's texts under the names ETS_PolylineOnSurface reads.</summary>
    Friend Module et_msgs
        ''' <summary>The tool category, as the other tools give it.</summary>
        Friend ReadOnly Property ETS_ETS() As String
            Get
                Return StringTable.sw(214)
            End Get
        End Property
        ''' <summary>The help file, as the other tools give it.</summary>
        Friend ReadOnly Property ETS_HelpFileName() As String
            Get
                Return StringTable.sw(43613)
            End Get
        End Property
        ''' <summary>Where a cursor that could not be made is logged.</summary>
        Friend ReadOnly Property ETS_CreateCursor() As String
            Get
                Return "ETS_PolylineOnSurface.New"
            End Get
        End Property
        Friend ReadOnly Property id_63957() As String
            Get
                Return StringTable.sw(63957)
            End Get
        End Property
        Friend ReadOnly Property id_64111() As String
            Get
                Return StringTable.sw(64111)
            End Get
        End Property
        Friend ReadOnly Property id_64204() As String
            Get
                Return StringTable.sw(64204)
            End Get
        End Property
        Friend ReadOnly Property id_64205() As String
            Get
                Return StringTable.sw(64205)
            End Get
        End Property
        Friend ReadOnly Property id_64206() As String
            Get
                Return StringTable.sw(64206)
            End Get
        End Property
        Friend ReadOnly Property id_64207() As String
            Get
                Return StringTable.sw(64207)
            End Get
        End Property
        Friend ReadOnly Property id_64208() As String
            Get
                Return StringTable.sw(64208)
            End Get
        End Property
        Friend ReadOnly Property id_64209() As String
            Get
                Return StringTable.sw(64209)
            End Get
        End Property
        Friend ReadOnly Property id_64211() As String
            Get
                Return StringTable.sw(64211)
            End Get
        End Property
        Friend ReadOnly Property id_64213() As String
            Get
                Return StringTable.sw(64213)
            End Get
        End Property
        Friend ReadOnly Property id_64214() As String
            Get
                Return StringTable.sw(64214)
            End Get
        End Property
        Friend ReadOnly Property id_64216() As String
            Get
                Return StringTable.sw(64216)
            End Get
        End Property
        Friend ReadOnly Property id_64219() As String
            Get
                Return StringTable.sw(64219)
            End Get
        End Property
        Friend ReadOnly Property id_64420() As String
            Get
                Return StringTable.sw(64420)
            End Get
        End Property
    End Module

    ''' <summary>The surface layer kinds ETS_PolygonOnSurface compares with
    ''' LayerFinder.ET_SurfaceLayerType's answer: that function's values.</summary>
    Friend Module PolygonOnSurfaceLayerKinds
        Friend ReadOnly ET_IRstLayer As String = gETPointType
        Friend ReadOnly ET_ITinLayer As String = gETBreakDelineateType
        Friend ReadOnly ET_IFeatLayer As String = gETTINBREAKAREA
        Friend ReadOnly ET_IRstBandCollection As String = gETNotValid
    End Module

    ''' <summary>The log entry kind the sight line tools write.</summary>
    Friend NotInheritable Class LogTypes
        Friend Const Error_Log As String = "Error"
    End Class

    ''' <summary>The surface kind the sight line tools refuse, compared with
    ''' LayerFinder.ET_SurfaceLayerType's answer: no surface.</summary>
    Friend NotInheritable Class LayerTypes
        Friend Shared ReadOnly Imagery_Layer As String = gETNotValid
    End Class

    ''' <summary>The tags (name and custom property) of the two observer symbols of a sight line.</summary>
    Friend Module SightLineTags
        Friend Const CUSTPROPERTY_PROFOBSERVER1 As String = "ProfObserver1"
        Friend Const CUSTPROPERTY_PROFOBSERVER2 As String = "ProfObserver2"
    End Module

    ''' <summary>The texts the graphic tools (ETS_ProfileGraphic, ETS_SelectGraphics) read.</summary>
    Friend NotInheritable Class ET_SysStrings
        Friend NotInheritable Class Constants
            ''' <summary>The registration key, as the other tools build it.</summary>
            Friend Shared ReadOnly Property ceREG_ARCGIS_MXTOOLS() As String
                Get
                    Return StringTable.sw(1)
                End Get
            End Property
            ''' <summary>The tool category, as the other tools give it.</summary>
            Friend Shared ReadOnly Property ceET_MxET_OBJ_CATEGORY() As String
                Get
                    Return StringTable.sw(214)
                End Get
            End Property
            ''' <summary>The help file, as the other tools give it.</summary>
            Friend Shared ReadOnly Property ceET_HelpFileName() As String
                Get
                    Return StringTable.sw(43613)
                End Get
            End Property
            Friend Shared ReadOnly Property ceMI_PROFILE_GRAPHIC_CAPTION() As String
                Get
                    Return "Profile Graphic"
                End Get
            End Property
            ''' <summary>The tool's unique name.</summary>
            Friend Shared ReadOnly Property ceMI_PROFILE_GRAPHIC_NAME() As String
                Get
                    Return "FenlaNia_ProfileGraphic"
                End Get
            End Property
            Friend Shared ReadOnly Property ceMI_SELECT_GRAPHIC_CAPTION() As String
                Get
                    Return "Select Graphics"
                End Get
            End Property
            ''' <summary>The command's unique name.</summary>
            Friend Shared ReadOnly Property ceMI_SELECT_GRAPHIC_NAME() As String
                Get
                    Return "FenlaNia_SelectGraphics"
                End Get
            End Property
            ''' <summary>The layer kind LayerFinder.ET_GfenlaNiaLayers lists surfaces for.</summary>
            Friend Shared ReadOnly Property ceSURFACE_GRID() As String
                Get
                    Return gETISurfaceType
                End Get
            End Property
            ''' <summary>The custom property marking the graphic whose profile is shown.</summary>
            Friend Shared ReadOnly Property ceGRAPHIC() As String
                Get
                    Return "ProfileGraphic"
                End Get
            End Property
            ''' <summary>The profile window's display type for a graphic's profile.</summary>
            Friend Shared ReadOnly Property cePROFILE_GRAPHIC() As String
                Get
                    Return "Profile Graphic"
                End Get
            End Property
            ''' <summary>The same display type, as Enabled compares it.</summary>
            Friend Shared ReadOnly Property ceProfileGraphic() As String
                Get
                    Return cePROFILE_GRAPHIC
                End Get
            End Property
            Friend Shared ReadOnly Property ceMSG_NO_HOLES_PROFILE_GRAPHIC() As String
                Get
                    Return "Only graphics of one part without holes can be profiled."
                End Get
            End Property
            Friend Shared ReadOnly Property ceMSG_ONLY_GRAPHICS_TO_BE_PROFILED() As String
                Get
                    Return "Only line and polygon graphics can be profiled."
                End Get
            End Property
            Friend Shared ReadOnly Property ceET_MSGBOX_UNEXPECTED_ERROR_NEW() As String
                Get
                    Return "Unexpected error: "
                End Get
            End Property
            Friend Shared ReadOnly Property ceET_BLANK_STRING() As String
                Get
                    Return ""
                End Get
            End Property
            Friend Shared ReadOnly Property ceERR_COMMAND_TOOL() As String
                Get
                    Return "ETS_ProfileGraphic.OnCreate"
                End Get
            End Property
            Friend Shared ReadOnly Property ceERR_PROCESSING_INPUT() As String
                Get
                    Return "ETS_ProfileGraphic.OnMouseDown"
                End Get
            End Property
            Friend Shared ReadOnly Property ceET_SELECT_GRAPHICS_DIALOG() As String
                Get
                    Return "ETS_SelectGraphics.OnClick"
                End Get
            End Property
            Friend Shared ReadOnly Property ceWSAPP_OBJECT_CREATION_FAILED() As String
                Get
                    Return "ETS_SelectGraphics.OnCreate"
                End Get
            End Property
        End Class
    End Class
End Namespace
