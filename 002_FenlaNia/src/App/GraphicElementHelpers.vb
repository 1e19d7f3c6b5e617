' Creates, names, groups and deletes graphic elements (markers, lines, polygons, text) in the
' focus map or page layout of the running ArcMap document, and adds a few layer and geometry
' helpers used by the same tools. Most routines reach the document through the shared
' ETHelperFunctions.m_App, so that field must be set before they are called. The direct draw
' routines build a symbol, wrap the geometry in a named element, add it to the chosen graphics
' container and redraw the graphics phase. The routines ending in 1 only add the element to a
' group the caller passes in, and the caller must later place that group in a container. Element
' names set here are what ETS_DeleteGraphicElements and ETS_GroupGraphicsByName match on later.
' Errors inside the Try blocks are logged and swallowed, so the functions return Nothing, False or
' 0 instead of throwing.
Option Explicit On

Imports FenlaNia
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports FenlaNia.ZalsaZo

Namespace Global.App
''' <summary>
''' Holds no state of its own: each call looks up the document, focus map or page layout again, so
''' results follow whatever view is active at the moment of the call.
''' </summary>
Module GraphicElementHelpers

    'draw a point
    Sub ETS_DrawPoint(ByVal pPoint As IPoint, ByVal bMap As Boolean, ByVal sName As String, Optional ByVal iSize As Integer = 3, Optional ByVal lFillColor As Integer = 16711680, Optional ByVal lLineColor As Integer = 0)

        ' Draws one named circle marker. The symbol is built from the size and two colour
        ' integers, bMap picks the map or layout container, and the element is added there. Only
        ' when the target is the map is the graphics phase redrawn over the current extent. A
        ' Nothing point draws nothing and is not treated as an error.
        Dim pAV As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pEleProps As IElementProperties
        Dim pENv As IEnvelope
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMarkerElement As IMarkerElement

        Try

            'marker symbology
            Dim pSimpleMarker As ISimpleMarkerSymbol = New SimpleMarkerSymbol
            pSimpleMarker.Style = esriSimpleMarkerStyle.esriSMSCircle

            ' Color.FromArgb(Integer) reads the value as 0xAARRGGBB. The default fill 16711680
            ' (0xFF0000) gives R=255, G=0, B=0, which is red. The default line colour 0 gives
            ' black. The alpha byte is dropped, because only R, G and B are copied into the
            ' IRgbColor objects.
            Dim cFillColor As System.Drawing.Color = Color.FromArgb(lFillColor)
            Dim cLineColor As System.Drawing.Color = Color.FromArgb(lLineColor)

            'Convert System.Drawing.color to IRgbColor
            Dim pFillColor As IRgbColor = New RgbColor
            pFillColor.Red = CInt(cFillColor.R)
            pFillColor.Green = CInt(cFillColor.G)
            pFillColor.Blue = CInt(cFillColor.B)

            Dim pOutLineColor As IRgbColor = New RgbColor
            pOutLineColor.Red = CInt(cLineColor.R)
            pOutLineColor.Green = CInt(cLineColor.G)
            pOutLineColor.Blue = CInt(cLineColor.B)

            ' iSize is the marker size in points, while the outline is fixed at width 1 whatever
            ' size is asked for.
            pSimpleMarker.Size = iSize
            pSimpleMarker.Outline = True
            pSimpleMarker.OutlineSize = 1
            pSimpleMarker.Color = pFillColor
            pSimpleMarker.OutlineColor = pOutLineColor

            ' bMap True means the data view (focus map) and False means the page layout. The same
            ' object serves as the active view for refreshing and as the graphics container that
            ' holds the element.
            If bMap = True Then
                pAV = pMxDoc.FocusMap
                pGContainer = pMxDoc.FocusMap
            Else
                pAV = pMxDoc.PageLayout
                pGContainer = pMxDoc.PageLayout
            End If

            ' The extent is captured before the element is added and is the region later passed to
            ' PartialRefresh. The whole visible area's graphics layer is therefore redrawn, not
            ' just the marker's footprint.
            pENv = pAV.Extent

            If Not pPoint Is Nothing Then

                pMarkerElement = New MarkerElement
                pMarkerElement.Symbol = pSimpleMarker

                pElement = pMarkerElement
                pElement.Geometry = pPoint

                ' The name stored here is the exact key that ETS_DeleteGraphicElements and
                ' ETS_GroupGraphicsByName compare against. Giving related graphics the same name
                ' lets them be removed or grouped together later.
                pEleProps = pMarkerElement
                pEleProps.Name = sName
                'draw the element at the top of the graphics

                pGContainer.AddElement(pElement, 0)

                ' PartialRefresh with esriViewGraphics repaints only the graphics phase inside
                ' pENv, so map layers are not redrawn. Nothing is refreshed for the layout.
                If bMap = True Then pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pENv)

            End If

        Catch ex As Exception
            ' The error text is the exception message followed by ET_GetVerString, logged under a
            ' key specific to this routine, and the exception is not rethrown. The same Catch
            ' pattern recurs in every routine below, each with its own key.
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95055), False)
        Finally
            ' Only the document reference is handed to ETReleaseObject. The other interface
            ' variables are simply cleared, and pApp is left alone because it holds the shared
            ' application reference.
            ETReleaseObject(pMxDoc)
            pAV = Nothing
            pGContainer = Nothing
            pElement = Nothing
            pMarkerElement = Nothing
            pEleProps = Nothing
        End Try

    End Sub

    'draw a point in a group element
    Sub ETS_DrawPoint1(ByVal pPoint As IPoint, ByVal bMap As Boolean, ByVal sName As String, ByVal pSimpleMarker As IMarkerSymbol, ByVal pGroupEl As IGroupElement)

        ' Builds the same marker element as ETS_DrawPoint, but with a marker symbol the caller
        ' supplies, and puts it only into pGroupEl. Nothing is added to a graphics container and
        ' nothing is redrawn, so the caller must add the group to a container and refresh before
        ' anything shows. A Nothing pGroupEl makes AddElement throw, which is caught and logged.
        Dim pAV As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pEleProps As IElementProperties
        Dim pENv As IEnvelope
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMarkerElement As IMarkerElement

        Try

            If bMap = True Then
                pAV = pMxDoc.FocusMap
                pGContainer = pMxDoc.FocusMap
            Else
                pAV = pMxDoc.PageLayout
                pGContainer = pMxDoc.PageLayout
            End If

            pENv = pAV.Extent

            If Not pPoint Is Nothing Then

                pMarkerElement = New MarkerElement
                pMarkerElement.Symbol = pSimpleMarker

                pElement = pMarkerElement
                pElement.Geometry = pPoint

                pEleProps = pMarkerElement
                pEleProps.Name = sName
                'add the element to the group
                pGroupEl.AddElement(pElement)

            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95082), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAV = Nothing
            pGContainer = Nothing
            pElement = Nothing
            pMarkerElement = Nothing
            pEleProps = Nothing
        End Try

    End Sub

    'draw a polyline
    Sub ETS_DrawPolyline(ByVal pPl As IPolyline, ByVal bMap As Boolean, ByVal sName As String, Optional ByVal lColor As Integer = 0, Optional ByVal iWidth As Integer = 1, Optional ByVal iLineStyle As Integer = 0)

        ' Draws a named polyline with a simple line symbol built from lColor, iWidth and
        ' iLineStyle. It then redraws the map's graphics phase over the extent captured after the
        ' Nothing check; a layout target is not refreshed.
        Dim pAV As ESRI.ArcGIS.Carto.IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pEleProps As IElementProperties
        Dim pENv As IEnvelope
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pLineElement As ILineElement

        Try

            Dim pLineSymbol As ISimpleLineSymbol
            Dim clr As System.Drawing.Color
            Dim pColor As IRgbColor = New RgbColor
            ' lColor goes through Color.FromArgb, so the default 0 is black and 255 would be pure
            ' blue (R=0, G=0, B=255), not red.
            clr = Color.FromArgb(lColor)
            pColor.Red = CInt(clr.R)
            pColor.Green = CInt(clr.G)
            pColor.Blue = CInt(clr.B)
            pLineSymbol = New SimpleLineSymbol
            pLineSymbol.Color = pColor
            ' iLineStyle is assigned straight to the esriSimpleLineStyle property, so the default
            ' 0 selects the solid style. iWidth is the line width in points.
            pLineSymbol.Style = iLineStyle
            pLineSymbol.Width = iWidth

            If bMap = True Then
                pAV = pMxDoc.FocusMap
                pGContainer = pMxDoc.FocusMap
            Else
                pAV = pMxDoc.PageLayout
                pGContainer = pMxDoc.PageLayout
            End If

            If Not pPl Is Nothing Then

                pENv = pAV.Extent

                'line symbol with color and style

                pLineElement = New LineElement
                pLineElement.Symbol = pLineSymbol

                pElement = pLineElement
                pElement.Geometry = pPl

                pEleProps = pLineElement
                pEleProps.Name = sName
                'put it at the top of the graphics
                pGContainer.AddElement(pElement, 0)

                If bMap = True Then pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pENv)

            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95111), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAV = Nothing
            pGContainer = Nothing
            pElement = Nothing
            pLineElement = Nothing
            pENv = Nothing
            pEleProps = Nothing
        End Try

    End Sub
    'draw a polyline on a group element
    Sub ETS_DrawPolyline1(ByVal pPl As IPolyline, ByVal bMap As Boolean, ByVal sName As String, ByVal pLineSymbol As ILineSymbol, ByVal pGroupEl As IGroupElement)

        ' Adds a named line element with the caller's line symbol to pGroupEl only. Like the other
        ' routines ending in 1, it neither adds to a container nor refreshes, leaving display to
        ' whoever owns the group.
        Dim pAV As ESRI.ArcGIS.Carto.IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pEleProps As IElementProperties
        Dim pENv As IEnvelope
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pLineElement As ILineElement

        Try

            If bMap = True Then
                pAV = pMxDoc.FocusMap
                pGContainer = pMxDoc.FocusMap
            Else
                pAV = pMxDoc.PageLayout
                pGContainer = pMxDoc.PageLayout
            End If

            If Not pPl Is Nothing Then

                pENv = pAV.Extent

                pLineElement = New LineElement
                pLineElement.Symbol = pLineSymbol

                pElement = pLineElement
                pElement.Geometry = pPl

                pEleProps = pLineElement
                pEleProps.Name = sName

                pGroupEl.AddElement(pElement)

            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95144), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAV = Nothing
            pGContainer = Nothing
            pElement = Nothing
            pLineElement = Nothing
            pENv = Nothing
            pEleProps = Nothing
        End Try

    End Sub

    'draw a polygon
    Sub ETS_DrawPolygon(ByVal pPolygon As IPolygon, ByVal bMap As Boolean, ByVal sName As String, Optional ByVal lColor As Integer = 16711680, Optional ByVal lOutColor As Integer = 0, Optional ByVal iWidth As Integer = 1, Optional ByVal iFillStyle As Integer = 0)

        'draw a polygon on the display
        'bMap True means map is the focus, False -> pagelayout is the focus
        Dim pAV As ESRI.ArcGIS.Carto.IActiveView
        ' Builds a simple fill symbol whose outline is a solid line of width iWidth, then adds a
        ' named polygon element. Redrawing differs from the point and line routines: the map gets
        ' a partial graphics refresh over the current extent, and the layout gets a full Refresh.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pEleProps As IElementProperties
        Dim pENv As IEnvelope
        Dim pMxDoc As IMxDocument = pApp.Document

        Try

            Dim pFillShapeElement As IFillShapeElement
            Dim pSimpleFillSymbol As ISimpleFillSymbol
            Dim cFillColor As System.Drawing.Color
            Dim pFillColor As IRgbColor = New RgbColor
            ' Both colours go through Color.FromArgb. The default fill 16711680 is therefore red
            ' (255, 0, 0) and the default outline 0 is black.
            cFillColor = Color.FromArgb(lColor)
            pFillColor.Red = CInt(cFillColor.R)
            pFillColor.Green = CInt(cFillColor.G)
            pFillColor.Blue = CInt(cFillColor.B)

            Dim pOutlineColor As IRgbColor
            Dim cOutlineColor As Color
            pOutlineColor = New RgbColor
            cOutlineColor = Color.FromArgb(lOutColor)
            pOutlineColor.Red = CInt(cOutlineColor.R)
            pOutlineColor.Green = CInt(cOutlineColor.G)
            pOutlineColor.Blue = CInt(cOutlineColor.B)

            Dim pSimpleLine As ISimpleLineSymbol
            pSimpleLine = New SimpleLineSymbol
            pSimpleLine.Color = pOutlineColor
            pSimpleLine.Style = esriSimpleLineStyle.esriSLSSolid
            pSimpleLine.Width = iWidth

            pSimpleFillSymbol = New SimpleFillSymbol
            pSimpleFillSymbol.Color = pFillColor
            ' iFillStyle is cast to esriSimpleFillStyle, where the default 0 is a solid fill.
            ' Another style value, such as hollow, changes how the interior is painted while the
            ' outline symbol stays the same.
            pSimpleFillSymbol.Style = iFillStyle
            pSimpleFillSymbol.Outline = pSimpleLine

            If bMap = True Then
                pAV = pMxDoc.FocusMap
                pGContainer = pMxDoc.FocusMap
            Else
                pAV = pMxDoc.PageLayout
                pGContainer = pMxDoc.PageLayout
            End If

            If Not pPolygon Is Nothing Then

                pENv = pAV.Extent

                pFillShapeElement = New PolygonElement
                pFillShapeElement.Symbol = pSimpleFillSymbol

                pElement = pFillShapeElement
                pElement.Geometry = pPolygon

                pEleProps = pFillShapeElement

                pEleProps.Name = sName

                pGContainer.AddElement(pElement, 0)

                If bMap = True Then
                    pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pENv)
                Else : pAV.Refresh()
                End If

            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95179), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAV = Nothing
            ' Assigning Nothing here clears only this routine's ByVal copy of the reference. The
            ' caller's polygon variable is unchanged.
            pPolygon = Nothing
            pGContainer = Nothing
            pElement = Nothing
            pENv = Nothing
            pEleProps = Nothing
        End Try

    End Sub

    'draw a polygon in a group element
    Sub ETS_DrawPolygon1(ByVal pPolygon As IPolygon, ByVal bMap As Boolean, ByVal sName As String, ByVal pFillSymbol As IFillSymbol, ByVal pGroupEl As IGroupElement)

        ' Wraps the polygon in a named element with the caller's fill symbol and adds it to
        ' pGroupEl only. The group's owner is responsible for putting it into a container and
        ' refreshing.
        Dim pAV As ESRI.ArcGIS.Carto.IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pEleProps As IElementProperties
        Dim pENv As IEnvelope
        Dim pMxDoc As IMxDocument = pApp.Document

        Dim pFillShapeElement As IFillShapeElement

        Try

            If bMap = True Then
                pAV = pMxDoc.FocusMap
                pGContainer = pMxDoc.FocusMap
            Else
                pAV = pMxDoc.PageLayout
                pGContainer = pMxDoc.PageLayout
            End If

            If Not pPolygon Is Nothing Then

                pENv = pAV.Extent

                pFillShapeElement = New PolygonElement
                pFillShapeElement.Symbol = pFillSymbol

                pElement = pFillShapeElement
                pElement.Geometry = pPolygon

                pEleProps = pFillShapeElement
                pEleProps.Name = sName

                pGroupEl.AddElement(pElement)

            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95210), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAV = Nothing
            pGContainer = Nothing
            pElement = Nothing
            pFillShapeElement = Nothing
            pENv = Nothing
            pEleProps = Nothing
        End Try

    End Sub

    'draw a polyline in the graphics layer
    Public Sub ETS_DrawPolylineGraphic(ByVal pPl As IPolyline, Optional ByVal sName As String = "")

        ' Draws a polyline on the focus map with the document's default line symbol, so its
        ' appearance follows the document defaults rather than arguments. Unlike ETS_DrawPolyline,
        ' the target is always the map, and only the element's own drawn bounds are repainted.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pASD As IScreenDisplay
        Dim pENV As IEnvelope
        Dim pAv As IActiveView
        Dim pGraphicsCont As IGraphicsContainer
        Dim pEle As IElement
        Dim pEleProps As IElementProperties
        Dim pLineElement As ILineElement

        Try

            Dim pLineSymbol As ILineSymbol
            ' This key matches the line-symbol case in ETS_GetDefaultSymbol. A key matching no
            ' case there would leave pLineSymbol as Nothing.
            pLineSymbol = ETS_GetDefaultSymbol(sw(41308))
            pENV = pPl.Envelope
            pAv = pMap
            pGraphicsCont = pMxDoc.FocusMap

            'check the polyline for 0 geometry
            If Not pPl Is Nothing Then

                pLineElement = New LineElement
                pLineElement.Symbol = pLineSymbol

                pEle = pLineElement

                pEle.Geometry = pPl

                pEleProps = pLineElement
                pEleProps.Name = sName

                pGraphicsCont.AddElement(pEle, 0)

                ' Only the polyline element's drawn bounds are redrawn, not the whole view.
                pENV = New Envelope
                ' QueryBounds writes into the envelope passed in, so a fresh Envelope is created
                ' for it. The bounds it reports come from the element as drawn on this screen
                ' display, including symbol width, so a wide line's edges fall inside the
                ' repainted area.
                pEle.QueryBounds(pAv.ScreenDisplay, pENV)
                pAv.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pENV)

            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95243), False)
        Finally
            ETReleaseObject(pMxDoc)
            pASD = Nothing
            pEle = Nothing
            pLineElement = Nothing
            pEleProps = Nothing
        End Try

    End Sub

    'draw a polygon in the graphics layer
    Public Sub ETS_DrawPolygonGraphic(ByVal pPolygon As IPolygon, Optional ByVal sName As String = "")

        ' The polygon counterpart of ETS_DrawPolylineGraphic, using the document's default fill
        ' symbol and always targeting the focus map. Here the region refreshed is the polygon
        ' geometry's own envelope, captured before the element is built.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pASD As IScreenDisplay
        Dim pENV As IEnvelope
        Dim pAv As IActiveView
        Dim pGraphicsCont As IGraphicsContainer
        Dim pEle As IElement
        Dim pEleProps As IElementProperties
        Dim pFillShapeElement As IFillShapeElement

        Try

            Dim pFillSymbol As IFillSymbol
            pENV = pPolygon.Envelope
            ' This key matches the fill-symbol case of ETS_GetDefaultSymbol, which is the kind the
            ' IFillSymbol variable expects.
            pFillSymbol = ETS_GetDefaultSymbol(sw(50994))

            pAv = pMap
            pGraphicsCont = pMxDoc.FocusMap

            'check pPOlygon for 0 geometry
            If Not pPolygon Is Nothing Then

                pFillShapeElement = New PolygonElement
                pFillShapeElement.Symbol = pFillSymbol

                pEle = pFillShapeElement

                pEle.Geometry = pPolygon

                pEleProps = pFillShapeElement
                pEleProps.Name = sName

                pGraphicsCont.AddElement(pEle, 0)

                pAv.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pENV)

            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95290), False)
        Finally
            ETReleaseObject(pMxDoc)
            pASD = Nothing
            pEle = Nothing
            pFillShapeElement = Nothing
            pEleProps = Nothing
        End Try

    End Sub

    'draw a symbol - not so neat
    Sub ETS_DrawSymbol(ByVal pPoint As IPoint, Optional ByVal sName As String = "")

        'draws the default marker symbol on point location
        Dim pAV As IActiveView
        ' Unlike ETS_DrawPoint, there is no bMap choice and no style argument. The focus map is
        ' always the target, and the marker is the document's default marker symbol returned by
        ' ETS_GetDefaultSymbol for this key.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGraphContainer As IGraphicsContainer
        Dim pElement As IElement
        Dim pEleProps As IElementProperties
        Dim pENV As IEnvelope
        Dim pMarkerElement As IMarkerElement
        Dim pMxDoc As IMxDocument = pApp.Document

        Dim pPtColor As IRgbColor
        Dim pASD As IScreenDisplay

        Try

            Dim pMarkerSymbol As IMarkerSymbol = ETS_GetDefaultSymbol(sw(41281))

            pAV = pMxDoc.FocusMap
            pGraphContainer = pMxDoc.FocusMap

            If Not pPoint Is Nothing Then

                pENV = pAV.Extent

                pMarkerElement = New MarkerElement
                pMarkerElement.Symbol = pMarkerSymbol

                pElement = pMarkerElement
                pElement.Geometry = pPoint

                pEleProps = pMarkerElement
                pEleProps.Name = sName
                pGraphContainer.AddElement(pElement, 0)

                pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pENV)

            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95368), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAV = Nothing
            pASD = Nothing
            pPtColor = Nothing
            pGraphContainer = Nothing
            pElement = Nothing
            pMarkerElement = Nothing
            pENV = Nothing
            pEleProps = Nothing
        End Try

    End Sub

    'draw the visibility symbol
    Sub ETS_DrawVisibilitySymbol(ByVal pPoint As IPoint, ByVal sName As String)

        ' Places a red character marker on the focus map, rotated 90 degrees and sized 16 points,
        ' with the glyph chosen from sName. The document and view lookups and the creation of
        ' symbol, colour and font happen before the Try. An exception there is therefore not
        ' logged here and reaches the caller.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pAv As IActiveView
        Dim pGC As IGraphicsContainer

        pAv = pMxDoc.FocusMap
        pGC = pMxDoc.FocusMap

        Dim pCharMarkerSym As ICharacterMarkerSymbol
        Dim pColor As IRgbColor
        Dim pFont As stdole.IFontDisp

        pCharMarkerSym = New CharacterMarkerSymbol
        pColor = New RgbColor
        pFont = New stdole.StdFont

        Try

            pFont.Name = sw(95397)
            pColor.Red = 255
            pColor.Green = 0
            pColor.Blue = 0

            With pCharMarkerSym
                .Angle = 90

                ' sName picks the glyph index in the font: one recognised name gives index 107 and
                ' another gives 79. For any other name CharacterIndex is not set here, and only
                ' colour, font and size are applied.
                Select Case sName
                    Case sw(44031)
                        pFont.Name = sw(95397)
                        .CharacterIndex = 107
                    Case sw(44072)
                        pFont.Name = sw(95397)
                        .CharacterIndex = 79
                End Select
                .Color = pColor
                .Font = pFont
                .Size = 16
                .XOffset = 0
                .YOffset = 0
            End With

            'create the marker element
            If Not pPoint Is Nothing Then

                Dim pENV As IEnvelope = pAv.Extent

                Dim pMarkerElement As IMarkerElement = New MarkerElement
                pMarkerElement.Symbol = pCharMarkerSym

                Dim pElement As IElement = pMarkerElement
                pElement.Geometry = pPoint

                ' IElementProperties2 is used so the name can also be stored in CustomProperty.
                ' Both receive sName, and it is Name that ETS_DeleteGraphicElements compares.
                Dim pEleProps As IElementProperties2 = pMarkerElement
                pEleProps.Name = sName
                pEleProps.CustomProperty = sName
                pGC.AddElement(pElement, 0)

                pAv.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pENV)

            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95436), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAv = Nothing
            pGC = Nothing
        End Try

    End Sub

    'delete elements by a given name
    Sub ETS_DeleteGraphicElements(ByVal sElName As String, ByVal bMap As Boolean, Optional ByVal bLast As Boolean = False)

        ' Walks every element in the map or layout graphics container and deletes those whose Name
        ' equals sElName. Their drawn bounds are merged into one envelope, and only that region's
        ' graphics are then redrawn. With bLast True, only the first match met in the container's
        ' iteration order is removed and later matches stay.
        Dim bDone As Boolean
        Dim lCount As Long
        Dim pAv As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pGC As IGraphicsContainer
        Dim pElement As IElement
        Dim pElProp As IElementProperties
        Dim pENV As IEnvelope
        Dim pMxDoc As IMxDocument = pApp.Document

        Try
            If bMap = True Then
                pAv = pMxDoc.FocusMap
                pGC = pMxDoc.FocusMap
            Else
                pAv = pMxDoc.PageLayout
                pGC = pMxDoc.PageLayout
            End If

            ' The display is fetched once and reused for every QueryBounds call. Each element's
            ' bounds are read before its DeleteElement call, so the area it occupied is known for
            ' the final refresh.
            Dim pDisp As IDisplay = pAv.ScreenDisplay

            'deletes all elements with sElName
            pGC.Reset()
            pElement = pGC.Next
            pENV = New Envelope
            lCount = 0
            bDone = False

            Do Until pElement Is Nothing
                lCount = lCount + 1

                ' The cast reads the Name that the draw routines in this module set on their
                ' elements.
                pElProp = pElement

                If pElProp.Name = sElName Then
                    ' bDone limits bLast mode to one deletion per call, while the default mode
                    ' removes every match. Example: three elements with the same name give one
                    ' deletion with bLast True and three with bLast False.
                    If bLast = True Then
                        If bDone = False Then
                            Dim pEnvLast As IEnvelope = New Envelope
                            pElement.QueryBounds(pDisp, pEnvLast)
                            pENV.Union(pEnvLast)
                            pGC.DeleteElement(pElement)
                            bDone = True
                        End If
                    Else
                        'use the element bounds to calculate the envelope
                        Dim pEnv2 As IEnvelope = New Envelope
                        pElement.QueryBounds(pDisp, pEnv2)
                        pENV.Union(pEnv2)
                        pGC.DeleteElement(pElement)
                    End If

                End If

                pElement = pGC.Next
            Loop

            ' The refresh covers only the union of the deleted elements' bounds. When nothing
            ' matched, that union is still the empty envelope created before the loop.
            If sElName <> sw(74481) Then
                pAv.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pENV)
            Else
                pAv.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pENV)
            End If

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95485), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAv = Nothing
            pGC = Nothing
            pElement = Nothing
            pENV = Nothing
            pElProp = Nothing
        End Try

    End Sub

    'does a layer contain 3Dz, and measures = ETTIN format?
    Function ETS_IsETTINLayer(ByVal pLayer As ESRI.ArcGIS.Carto.ILayer) As Boolean

        ' Returns True only when all of these hold: the layer is valid and a feature layer, its
        ' class stores polygons and is not annotation, the shape field's geometry definition has
        ' Z, and the class has one particular field plus at least one of two others. Every other
        ' case returns False, including a layer whose feature class is Nothing, which throws and
        ' is caught.
        Dim bHasMeasures As Boolean
        Dim bHasZ As Boolean
        Dim lMstartOH, lMendOH, lStationOH As Long
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pFields As IFields
        Dim pField As IField
        Dim pGeoDef As IGeometryDef

        Try

            If pLayer.Valid = False Then
                ETS_IsETTINLayer = False
                Exit Function
            End If
            If (TypeOf (pLayer) Is IFeatureLayer) = False Then
                ETS_IsETTINLayer = False
                Exit Function
            End If

            pFeatureLayer = pLayer
            pFeatureClass = pFeatureLayer.FeatureClass

            If pFeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                Dim lShapeFldIdx As Long
                Dim sShapeFld As String

                sShapeFld = pFeatureClass.ShapeFieldName
                pFields = pFeatureClass.Fields
                lShapeFldIdx = pFields.FindField(sShapeFld)
                pField = pFields.Field(lShapeFldIdx)
                pGeoDef = pField.GeometryDef
                If pGeoDef.HasZ = True Then

                    ' FindField gives -1 when a field is missing. Example: indices 3, -1, 5 give
                    ' (True Or False) And True = True. Indices 3, 4, -1 give False, because the
                    ' third field is always required.
                    lMstartOH = pFeatureClass.FindField(sw(29826))
                    lMendOH = pFeatureClass.FindField(sw(29843))
                    lStationOH = pFeatureClass.FindField(sw(31333))
                    bHasMeasures = ((lMstartOH > -1) Or (lMendOH > -1)) And (lStationOH > -1)

                    ' bHasZ serves as the result. It becomes True only when both the Z test and
                    ' the field test pass; with Z present but fields missing, it keeps its default
                    ' False.
                    If bHasMeasures = True Then
                        bHasZ = True
                    End If
                Else
                    bHasZ = False
                End If
            Else
                bHasZ = False
            End If

            ETS_IsETTINLayer = bHasZ

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95577), False)
            ETS_IsETTINLayer = False
        Finally
            pFeatureLayer = Nothing
            pGeoDef = Nothing
            pFeatureClass = Nothing
            pFields = Nothing
            pField = Nothing
        End Try

    End Function

    'draw a profile as a polyline with z-coordinates
    'the stations are used to derive coordinates on the original horizontal polyline
    Function ETS_ProfileAsPolyline(ByRef pProfile As ZalsaZo.Profile, ByRef pPolyline As IPolyline) As IPolyline

        ' Turns a profile into a 3D polyline. Each profile point's Station is used as a distance
        ' along pPolyline, the point found there takes the profile Height as its Z, and points are
        ' appended in the order of pointList. The result has one vertex per profile point. Both
        ' parameters are ByRef, but neither is reassigned here.
        Dim pPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
        Dim pZ As IZAware = pPoint

        Try

            ' Z awareness is set on the query point so the Z assigned in the loop is honoured. It
            ' is set again on the finished polyline so the result keeps those Z values.
            pZ.ZAware = True

            Dim pPointC As IPointCollection
            Dim pProPt As ZalsaZo.profPoint

            pPointC = New Polyline

            For Each pProPt In pProfile.pointList
                'get the point
                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, pProPt.Station, False, pPoint)
                pPoint.Z = pProPt.Height
                pPointC.AddPoint(pPoint)
            Next

            Dim pPl As IPolyline
            pPl = pPointC
            pZ = pPl
            pZ.ZAware = True
            ETS_ProfileAsPolyline = pPl

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95610), False)
            ' Any failure, such as a Nothing profile or line, returns Nothing. Callers must check
            ' for that rather than expect an exception.
            ETS_ProfileAsPolyline = Nothing
        End Try
    End Function

    'draw a profile as a polygon with z-coordinates
    'the stations are used to derive coordinates on the original horizontal polyline
    Function ETS_ProfileAsPolygon(ByRef pProfile As ZalsaZo.Profile, ByRef pPolyline As IPolyline) As IPolygon

        ' Uses the same station-to-point mapping as ETS_ProfileAsPolyline, but collects the points
        ' into a polygon. Only the first ring is kept, reversed to exterior orientation if needed,
        ' and returned in a new Z-aware polygon. If no ring was formed, the function returns
        ' Nothing.
        Dim pPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
        Dim pZ As IZAware = pPoint
        pZ.ZAware = True

        Try

            Dim pPointC As IPointCollection
            Dim pProPt As ZalsaZo.profPoint

            pPointC = New Polygon

            For Each pProPt In pProfile.pointList
                'get the point
                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, pProPt.Station, False, pPoint)
                pPoint.Z = pProPt.Height
                pPointC.AddPoint(pPoint)
            Next

            Dim pPoly As IPolygon
            pPoly = pPointC
            pZ = pPoly

            Dim pGC As IGeometryCollection = pPoly

            ' When the point list produced no ring, the function exits with Nothing here instead
            ' of failing on Geometry(0) below.
            If pGC.GeometryCount = 0 Then
                ETS_ProfileAsPolygon = Nothing
                Exit Function

            End If

            Dim pRing As IRing = pGC.Geometry(0)
            ' pGC is reused for a brand-new Polygon, so the result holds only the first ring. Any
            ' further rings of the polygon built above are dropped.
            pGC = New Polygon

            ' A ring that is not exterior has interior orientation. Reversing it lets the single
            ' ring serve as the outer boundary of the new polygon.
            If pRing.IsExterior <> True Then
                pRing.ReverseOrientation()
            End If
            pGC.AddGeometry(pRing)

            pPoly = pGC

            pZ = pPoly
            pZ.ZAware = True
            ETS_ProfileAsPolygon = pPoly
            Exit Function
        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95653), False)
            ETS_ProfileAsPolygon = Nothing
        End Try

    End Function

    'draw visibility on map
    Sub ETS_DrawVisibilityOnMap(ByVal pPl As IPolyline, ByVal pCollection As Collection)

        ' Draws visibility segments along pPl as one group element on the focus map. Each
        ' sVisibility entry's pList holds PointF values whose X is a distance along pPl, and each
        ' entry becomes one polyline coloured from AppConfig.Settings. The routine exits before
        ' drawing if the line or collection is Nothing or the collection is empty.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document

        Try

            If pPl Is Nothing Then Exit Sub

            If pCollection Is Nothing Then Exit Sub
            If pCollection.Count = 0 Then Exit Sub

            Dim pPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
            Dim pGropEl As IGroupElement = New GroupElement

            Dim pEleProps As IElementProperties = pGropEl

            Dim pLS1 As ISimpleLineSymbol = New SimpleLineSymbol
            Dim pColor1 As IRgbColor = New RgbColor
            Dim pColor2 As IRgbColor = New RgbColor
            ' Line colours and width come from AppConfig.Settings at call time. The first colour
            ' is VisColorVisible and the second VisColorInvisible, and changing these settings
            ' affects only later calls.
            pColor1.Red = AppConfig.Settings.VisColorVisible.R
            pColor1.Green = AppConfig.Settings.VisColorVisible.G
            pColor1.Blue = AppConfig.Settings.VisColorVisible.B
            pColor2.Red = AppConfig.Settings.VisColorInvisible.R
            pColor2.Green = AppConfig.Settings.VisColorInvisible.G
            pColor2.Blue = AppConfig.Settings.VisColorInvisible.B
            pLS1.Color = pColor1
            pLS1.Style = esriSimpleLineStyle.esriSLSSolid
            pLS1.Width = AppConfig.Settings.VisLineWidth

            ' The group gets a fixed name so later calls can find it. The deletion below uses the
            ' same name, and because this group is not yet in the container, it is not removed by
            ' that deletion.
            pEleProps.Name = sw(95694)

            'delete previous visibiltiy graphics
            If AppConfig.Settings.VisDeletePrev = True Then
                ' With VisDeletePrev set, every earlier map graphic carrying this name is removed
                ' first, so a repeat run replaces the previous visibility display instead of
                ' drawing on top of it.
                ETS_DeleteGraphicElements(sw(95694), True, False)
            End If

            Dim pVis As ZalsaZo.sVisibility
            For Each pVis In pCollection
                ' Entries with an empty list, or whose Description equals one excluded value,
                ' contribute no line. And does not short-circuit, so Description is read even when
                ' the list is empty.
                If pVis.pList.Count > 0 And pVis.Description <> sw(42507) Then
                    Dim pPtCol As IPointCollection = New Polyline
                    Dim pPl2 As ILineElement
                    Dim pEle As IElement
                    Dim pProfPt As System.Drawing.PointF
                    'make polyline

                    For Each pProfPt In pVis.pList
                        ' Only X of each PointF is used, as a distance along pPl, the same way
                        ' Station is used in the profile functions. Y plays no part here.
                        pPl.QueryPoint(esriSegmentExtension.esriNoExtension, pProfPt.X, False, pPoint)
                        pPtCol.AddPoint(pPoint)
                    Next

                    pPl2 = New LineElement
                    ' One Description value selects the first colour and every other included
                    ' value the second. The single line symbol pLS1 is recoloured for each entry
                    ' just before it is assigned to that entry's element.
                    If pVis.Description = sw(42492) Then
                        pLS1.Color = pColor1
                    Else : pLS1.Color = pColor2
                    End If
                    pPl2.Symbol = pLS1
                    pEle = pPl2
                    pEle.Geometry = pPtCol
                    pGropEl.AddElement(pEle)
                End If
            Next

            'draw it into the graphic layer
            Dim pGraphicsCont As IGraphicsContainer
            pGraphicsCont = pMxDoc.FocusMap
            ' The group and all its lines enter the map's graphics container in one AddElement
            ' call, and the whole current extent's graphics phase is then redrawn. If every entry
            ' was skipped, an empty named group is still added.
            pGraphicsCont.AddElement(pGropEl, 0)
            Dim pAV As IActiveView

            pAV = pMxDoc.FocusMap
            pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pAV.Extent)

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95653), False)
        Finally
            ETReleaseObject(pMxDoc)
        End Try

    End Sub

    'check if current layer has a suitable feature class for a name
    Function ETS_IsSuitableAll(ByVal sTyp As String) As Boolean

        'known types may be point, internalpoint, polyline, polygon, 3DZ, pointonLine
        Dim pUID As UID = New UID
        ' Reports whether the editor's current target layer suits the kind named by sTyp, judged
        ' by shape type and, for some kinds, by SpatialFunctions.ET_FCHasZ. The result is False
        ' when there is no current layer or no feature class. It is also False when sTyp matches
        ' no case, since bSuit keeps its initial False.
        Dim bSuit As Boolean = False
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pEditor As IEditor
        Dim pEdLayers As IEditLayers
        Dim pFLayer As IFeatureLayer
        Dim pFclass As IFeatureClass

        Try
            pUID.Value = sw(45082)
            ' The editor extension is located by the class ID string in pUID and used through
            ' IEditLayers to read the layer currently chosen for editing. If the extension is not
            ' found, the next call throws and the Catch returns False.
            pEditor = pApp.FindExtensionByCLSID(pUID)

            pEdLayers = pEditor

            pFLayer = pEdLayers.CurrentLayer
            If pFLayer Is Nothing Then Return False

            pFclass = pFLayer.FeatureClass
            If pFclass Is Nothing Then Return False

            ' Each case accepts a set of shape types, and cases that call ET_FCHasZ also require
            ' Z. One case accepts any feature class, and the last accepts any class with Z
            ' whatever its shape. Example: a polyline class without Z passes the plain polyline
            ' case but fails the polyline-with-Z case.
            Select Case sTyp
                Case sw(95735)
                    Select Case pFclass.ShapeType
                        Case esriGeometryType.esriGeometryPolyline
                            bSuit = True
                    End Select

                Case sw(95740)
                    If pFclass.ShapeType = esriGeometryType.esriGeometryPolygon Then
                        bSuit = True
                    End If

                Case sw(95745)
                    If pFclass.ShapeType = esriGeometryType.esriGeometryPolygon Or pFclass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        bSuit = True
                    End If

                Case sw(95754)
                    If pFclass.ShapeType = esriGeometryType.esriGeometryPoint Then
                        bSuit = True
                    End If

                Case sw(95761)
                    bSuit = True

                Case sw(46881) 'polyline with z
                    If pFclass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        If SpatialFunctions.ET_FCHasZ(pFclass) = True Then
                            bSuit = True
                        End If
                    End If

                Case sw(46299) 'internal point with z
                    Select Case pFclass.ShapeType
                        Case esriGeometryType.esriGeometryPolygon
                            If SpatialFunctions.ET_FCHasZ(pFclass) = True Then
                                bSuit = True
                            End If
                    End Select

                Case sw(95768)
                    If pFclass.ShapeType = esriGeometryType.esriGeometryPolygon Or pFclass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        If SpatialFunctions.ET_FCHasZ(pFclass) = True Then
                            bSuit = True
                        End If
                    End If

                Case sw(95779)
                    If pFclass.ShapeType = esriGeometryType.esriGeometryPoint Or pFclass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                        If SpatialFunctions.ET_FCHasZ(pFclass) = True Then
                            bSuit = True
                        End If
                    End If

                Case sw(45582) 'point with z
                    Select Case pFclass.ShapeType
                        Case esriGeometryType.esriGeometryPoint
                            If SpatialFunctions.ET_FCHasZ(pFclass) = True Then
                                bSuit = True
                            End If
                    End Select

                Case sw(95792)
                    If SpatialFunctions.ET_FCHasZ(pFclass) = True Then
                        bSuit = True
                    End If
            End Select
            ETS_IsSuitableAll = bSuit
        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95801), False)
            ETS_IsSuitableAll = False
        Finally
            pEditor = Nothing
            pFLayer = Nothing
            pFclass = Nothing
            pEdLayers = Nothing
        End Try

    End Function

    'draw a text element
    Public Sub ETS_DrawText(ByVal pPoint As IPoint, ByVal sText As String, ByVal bMap As Boolean, ByVal sName As String, Optional ByVal lColor As Integer = 255, Optional ByVal sFontName As String = "Arial", Optional ByVal iFontSize As Integer = 8, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False, Optional ByVal bUnderline As Boolean = False)
        ' Draws a named text element at pPoint in the map or the layout, depending on bMap. The
        ' text is left- and bottom-aligned, so it starts at the point and extends right and
        ' upward. The font is built from sFontName, iFontSize in points and the bold, italic and
        ' underline flags. Only the map view is refreshed.
        Dim pAV As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pGContainer As IGraphicsContainer

        Try

            'color
            Dim pRgbColor As IRgbColor = New RgbColor
            ' IRgbColor.RGB takes a Windows colour value with red in the low byte, so the default
            ' 255 is red. The point, line and polygon routines convert through FromArgb instead,
            ' where the same 255 gives blue.
            pRgbColor.RGB = lColor

            Dim pTextElement As ITextElement = New TextElement
            Dim pElement As IElement = pTextElement
            pElement.Geometry = pPoint

            Dim pFontDisp As stdole.IFontDisp = New stdole.StdFont
            pFontDisp.Name = sFontName
            pFontDisp.Bold = bBold
            pFontDisp.Underline = bUnderline
            pFontDisp.Italic = bItalic

            Dim pTextSymbol As ITextSymbol = New TextSymbol
            pTextSymbol.Font = pFontDisp
            pTextSymbol.Color = pRgbColor
            pTextSymbol.Size = iFontSize
            pTextSymbol.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pTextSymbol.VerticalAlignment = esriTextVerticalAlignment.esriTVABottom

            pTextElement.Symbol = pTextSymbol
            pTextElement.Text = sText

            If bMap = True Then
                pAV = pMxDoc.FocusMap
                pGContainer = pMxDoc.FocusMap
            Else
                pAV = pMxDoc.PageLayout
                pGContainer = pMxDoc.PageLayout
            End If

            Dim pEleProps As IElementProperties = pTextElement
            pEleProps.Name = sName

            pGContainer.AddElement(pElement, 0)

            If bMap = True Then pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pAV.Extent)

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95836), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAV = Nothing
            pGContainer = Nothing
        End Try

    End Sub

    'draw a text element in a group element
    Public Sub ETS_DrawText1(ByVal pPoint As IPoint, ByVal sText As String, ByVal bMap As Boolean, ByVal sName As String, ByVal pTextSymbol As ITextSymbol, ByVal pGroupEl As IGroupElement)

        ' Builds a text element with the caller's text symbol and name and adds it only to
        ' pGroupEl. As with the other routines ending in 1, the caller must place the group in a
        ' container and refresh it.
        Dim pAV As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pGContainer As IGraphicsContainer

        Try

            Dim pTextElement As ITextElement = New TextElement
            Dim pElement As IElement = pTextElement
            pElement.Geometry = pPoint

            pTextElement.Symbol = pTextSymbol
            pTextElement.Text = sText

            If bMap = True Then
                pAV = pMxDoc.FocusMap
                pGContainer = pMxDoc.FocusMap
            Else
                pAV = pMxDoc.PageLayout
                pGContainer = pMxDoc.PageLayout
            End If

            Dim pEleProps As IElementProperties = pTextElement
            pEleProps.Name = sName

            pGroupEl.AddElement(pElement)

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95861), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAV = Nothing
            pGContainer = Nothing
        End Try

    End Sub

    'group graphic elements
    Public Sub ETS_GroupGraphicsByName(ByVal sElName As String, ByVal grNames As List(Of String), ByVal bMap As Boolean)

        ' Replaces every map or layout graphic whose Name appears in grNames with a clone inside
        ' one new group element. It then adds the group and refreshes the union of the moved
        ' elements' bounds. Names are matched exactly via List.Contains. With no matches, an empty
        ' group is still added.
        Dim i As Integer
        Dim pAv As IActiveView
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pClone As IClone
        Dim pGC As IGraphicsContainer
        Dim pEle As IElement
        Dim pELProps As IElementProperties
        Dim pEnv As IEnvelope
        Dim pGr As IGroupElement
        Dim pMxDoc As IMxDocument = pApp.Document

        Try

            If bMap = True Then
                pAv = pMxDoc.FocusMap
                pGC = pMxDoc.FocusMap
            Else
                pAv = pMxDoc.PageLayout
                pGC = pMxDoc.PageLayout
            End If
            pGC.Reset()
            pEle = pGC.Next
            pEnv = New Envelope
            pGr = New GroupElement
            i = 0

            Do Until pEle Is Nothing
                i += 1
                pELProps = pEle
                If grNames.Contains(pELProps.Name) = True Then
                    'get all properties of this element
                    pClone = pEle
                    ' A clone goes into the group and the original is deleted from the container,
                    ' so the same element object is never held both on its own and inside the
                    ' group.
                    Dim pELc As IElement = pClone.Clone
                    pGr.AddElement(pELc)
                    Dim pEnvEle As IEnvelope = New Envelope
                    ' Bounds are read from the original while it is still in the container, before
                    ' DeleteElement removes it.
                    pEle.QueryBounds(pAv.ScreenDisplay, pEnvEle)
                    pEnv.Union(pEnvEle)
                    pGC.DeleteElement(pEle)
                End If

                pEle = pGC.Next
            Loop

            pELProps = pGr
            ' The group is named sElName plus a fixed suffix. To remove it,
            ' ETS_DeleteGraphicElements must be given the suffixed name, not sElName alone.
            pELProps.Name = sElName & sw(95888)

            pGC.AddElement(pGr, 0)
            pAv.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95901), False)
        Finally
            ETReleaseObject(pMxDoc)
            pAv = Nothing
            pGC = Nothing
            pEle = Nothing
            pEnv = Nothing
            pELProps = Nothing
        End Try

    End Sub

    'get the default symbology for a feature class
    Public Function ETS_GetDefaultSymbol(ByVal sType As String) As ISymbol

        ' Returns the document's default marker, line or fill symbol, chosen by the sType key.
        ' Callers in this module assign the result to IMarkerSymbol, ILineSymbol or IFillSymbol,
        ' so the key must match the kind expected. Any other key returns Nothing.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pSymbol As ISymbol = Nothing

        Try
            Dim pSyms As IBasicDocumentDefaultSymbols = pMxDoc
            Select Case sType
                Case sw(41281)
                    pSymbol = pSyms.MarkerSymbol
                Case sw(41308)
                    pSymbol = pSyms.LineSymbol
                Case sw(50994)
                    pSymbol = pSyms.FillSymbol
            End Select

            ETS_GetDefaultSymbol = pSymbol

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(95948), False)
            ETS_GetDefaultSymbol = Nothing
        Finally
            pMxDoc = Nothing
        End Try

    End Function

    'group selected graphic elements together
    Function ET_GroupSelectedGraphics() As Boolean

        ' Moves every selected graphic on the focus map into one new group element. Each selected
        ' element is cloned into the group and its original deleted, then the group is added and
        ' the former selection bounds are redrawn. Returns False when nothing is selected or on
        ' error, and True otherwise.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim pAV As IActiveView = pMap
        Dim pScreenDisplay As IScreenDisplay = pAV.ScreenDisplay
        Dim pGraphicsContainer As IGraphicsContainer = pMap
        Dim pElement As IElement
        Dim pEnv As IEnvelope
        Dim pGContainerSel As IGraphicsContainerSelect = pMap
        Dim pGeom As IGeometry
        Dim pGroupElement As IGroupElement = New GroupElement
        Dim pClone As IClone
        Dim pCloneEl As IElement
        Dim lCount As Long
        Dim i As Long

        Try

            lCount = pGContainerSel.ElementSelectionCount
            If lCount = 0 Then Return False
            ' Selection bounds are taken before the loop because the selected elements are deleted
            ' inside it.
            pEnv = pGContainerSel.SelectionBounds(pScreenDisplay)
            'group them
            For i = 0 To lCount - 1
                ' Index 0 is read on every pass and that element is then deleted. The loop expects
                ' the deletion to drop the element from the selection, so the next selected
                ' element moves to index 0. It runs lCount times, the count taken before any
                ' deletion.
                pElement = pGContainerSel.SelectedElement(0)
                pClone = pElement
                pCloneEl = pClone.Clone
                pGroupElement.AddElement(pCloneEl)
                pGraphicsContainer.DeleteElement(pElement)
            Next i

            ' The new group is added unnamed and becomes a single graphic in place of the elements
            ' it now holds.
            pGraphicsContainer.AddElement(pGroupElement, 0)

            pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
            Return True

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(96346), False)
            Return False
        Finally
            ETReleaseObject(pMxDoc)
            ' The map is released as well because it was fetched into its own variable. pAV,
            ' pGraphicsContainer and pGContainerSel all refer to that same map object.
            ETReleaseObject(pMap)
            pAV = Nothing
            pScreenDisplay = Nothing
            pGContainerSel = Nothing
            pElement = Nothing
            pGeom = Nothing
            pEnv = Nothing
        End Try


    End Function

    'delete graphics
    Function ET_DeleteSelectedGraphics() As Boolean

        ' Deletes every selected graphic on the focus map using the same index-0 loop as
        ' ET_GroupSelectedGraphics. It then does a full Refresh of the map view rather than a
        ' partial one. Returns False when nothing was selected or on error.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim pAV As IActiveView = pMap
        Dim pScreenDisplay As IScreenDisplay = pAV.ScreenDisplay
        Dim pGraphicsContainer As IGraphicsContainer = pMap
        Dim pElement As IElement
        Dim pEnv As IEnvelope
        Dim pGContainerSel As IGraphicsContainerSelect = pMap
        Dim pGeom As IGeometry
        Dim lCount As Long
        Dim i As Long

        Try

            lCount = pGContainerSel.ElementSelectionCount
            If lCount = 0 Then Return False
            pEnv = pGContainerSel.SelectionBounds(pScreenDisplay)
            'delete them
            For i = 0 To lCount - 1
                pElement = pGContainerSel.SelectedElement(0)
                pGraphicsContainer.DeleteElement(pElement)
            Next i

            pGraphicsContainer = pMap
            pAV.Refresh()
            Return True

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(96395), False)
            Return False
        Finally
            ETReleaseObject(pMxDoc)
            ETReleaseObject(pMap)
            pAV = Nothing
            pScreenDisplay = Nothing
            pGContainerSel = Nothing
            pElement = Nothing
            pGeom = Nothing
            pEnv = Nothing
        End Try

    End Function

    'count the selected graphics
    Function ET_CountSelectedGraphics() As Long

        ' Returns how many graphics are selected in the focus map's graphics container. 0 is also
        ' returned when the lookup throws, so 0 alone cannot tell an empty selection from an
        ' error.
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim lCount As Long

        Try

            Dim pGContainerSel As IGraphicsContainerSelect = pMap
            lCount = pGContainerSel.ElementSelectionCount
            Return lCount

        Catch ex As Exception
            Dim sErrorMsg As String
            sErrorMsg = ex.Message & ET_GetVerString()
            ET_WriteLogEntry(sErrorMsg, sw(96500), False)
            Return 0
        Finally
            ETReleaseObject(pMxDoc)
            ETReleaseObject(pMap)
        End Try

    End Function

End Module
End Namespace
