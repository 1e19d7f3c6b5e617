Imports FenlaNia
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoAnalyst

Namespace Global.App
''' <summary>
''' Raster helpers that log failures through ET_WriteLogEntry and return Nothing or a sentinel
''' instead of throwing, so callers must check every result.
''' </summary>
Module RasterHelpers

    ' ===================================
    ' ETG_OpenRasterDataset
    ' -----------------------------------
    ' FUNCTION TO OPEN RASTER DATASET
    ' -----------------------------------
    ' sDir = directory of the raster
    ' sName = name of the raster
    '
    ' returns IRasterDataset2

    Public Function ETG_OpenRasterDataset(ByVal sDir As String, ByVal sName As String) As IRasterDataset2

        Dim pRD2 As IRasterDataset2
        Dim pRWS As IRasterWorkspace


        Try

            pRWS = ETG_OpenRasterWorkspace(sDir)
            ' A workspace that fails to open leaves pRWS as Nothing, so this line throws and both
            ' failures reach the log.
            pRD2 = pRWS.OpenRasterDataset(sName)

            Return pRD2

        Catch

            ET_WriteLogEntry(Err.Description, sER_TOOLNAME, False)

            Return Nothing

        End Try

    End Function

    ' ===================================
    ' ETG_OpenRasterWorkspace
    ' -----------------------------------
    ' FUNCTION TO OPEN RASTER WORKSPACE
    ' -----------------------------------
    ' sDir = directory of the raster
    '
    ' returns IRasterWorkspace

    Public Function ETG_OpenRasterWorkspace(ByVal sDir As String) As IRasterWorkspace

        ' declare variables
        Dim pRWF As IWorkspaceFactory
        Dim pRWS As IRasterWorkspace

        Try
            pRWF = New RasterWorkspaceFactory
            ' The second argument is a window handle, and 0 means no parent window.
            pRWS = pRWF.OpenFromFile(sDir, 0)

            Return pRWS

        Catch

            ET_WriteLogEntry(Err.Description, sER_TOOLNAME, False)

            Return Nothing

        End Try

    End Function

    ' ===================================
    ' ETG_OpenRasterFromLayer
    ' -----------------------------------
    ' FUNCTION TO OPEN RASTER FROM LAYER
    ' -----------------------------------
    ' pRL = raster layer in TOC
    '
    ' returns the full raster of the layer's dataset

    Public Function ETG_OpenRasterFromLayer(ByVal pRL As IRasterLayer) As IRaster

        ' declare variables
        Dim sDir, sName, sErrorMsg As String
        Dim bValid As Boolean
        Dim pRD As IRasterDataset2
        Dim pRWS As IRasterWorkspace
        Dim pRaster As IRaster

        sDir = String.Empty
        sName = String.Empty
        sErrorMsg = String.Empty

        Try

            ' Open associated raster dataset with layers raster2
            Dim sUserRaster As String = pRL.FilePath
            ' The layer's file path is split into sDir and sName by the name check, and a failed
            ' check ends the call with Nothing before any workspace is opened.
            Dim sRes As String = ETG_IsValidRasterName(sUserRaster, sDir, sName, sErrorMsg, bValid, True)

            If bValid = False Then Return Nothing

            pRWS = ETG_OpenRasterWorkspace(sDir)
            ' If the workspace failed to open, pRWS is Nothing and this call throws into the Catch
            ' below.
            pRD = CType(pRWS.OpenRasterDataset(sName), IRasterDataset2)

            If pRD Is Nothing Then
                pRaster = Nothing
            Else
                ' A full raster of the whole dataset is built, so layer-level display settings are
                ' not carried into the result.
                pRaster = pRD.CreateFullRaster()

                If pRaster Is Nothing Then ET_WriteLogEntry("Raster is null.", sER_TOOLNAME, False)

                Return pRaster

            End If

        Catch

            ET_WriteLogEntry(Err.Description, sER_TOOLNAME, False)

            Return Nothing

        End Try

        ' Reached only when the dataset came back as Nothing.
        Return Nothing

    End Function

    ' *******************************************************************************
    '
    ' Given a raster returns an integer in the reference and a string.
    ' Returns a string as follows for further use in raster dataset creation

    Public Function ETG_GetPixelType(ByVal pRaster As IRaster, ByRef iType As Short) As String

        'declare variables
        Dim pType As rstPixelType

        Try

            If pRaster Is Nothing Then

                ' 99 marks "no usable type" and is also set for unlisted pixel types and on error,
                ' always paired with a Nothing descriptor.
                iType = 99
                Return Nothing

            Else

                Dim pProps As IRasterProps = CType(pRaster, IRasterProps)
                pType = pProps.PixelType

                ' return the pixel type as an integer in a referenced var and the type descriptor
                Select Case pType

                    ' Codes run 1 to 11 in the order of the cases below, and descriptors give sign
                    ' and bit depth, e.g. PT_UCHAR is 4 and "U8", PT_CHAR is 5 and "S8".
                    Case rstPixelType.PT_U1
                        iType = 1
                        Return "U1"

                    Case rstPixelType.PT_U2
                        iType = 2
                        Return "U2"

                    Case rstPixelType.PT_U4
                        iType = 3
                        Return "U4"

                    Case rstPixelType.PT_UCHAR
                        iType = 4
                        Return "U8"

                    Case rstPixelType.PT_CHAR
                        iType = 5
                        Return "S8"

                    Case rstPixelType.PT_SHORT
                        iType = 6
                        Return "S16"

                    Case rstPixelType.PT_USHORT
                        iType = 7
                        Return "U16"

                    Case rstPixelType.PT_LONG
                        iType = 8
                        Return "S32"

                    Case rstPixelType.PT_ULONG
                        iType = 9
                        Return "U32"

                    Case rstPixelType.PT_FLOAT
                        iType = 10
                        Return "F32"

                    Case rstPixelType.PT_DOUBLE
                        iType = 11
                        Return "F64"

                    Case Else
                        iType = 99
                        Return Nothing

                End Select

            End If

        Catch

            ET_WriteLogEntry(Err.Description, sER_TOOLNAME, False)

            iType = 99
            Return Nothing

        End Try

    End Function


    ' ===================================
    ' ETG_CreateRasterDataset
    ' -----------------------------------
    ' FUNCTION TO create new raster dataset
    ' -----------------------------------
    ' sDir = directory where raster dataset is creates
    ' sName = name of the rastert dataset
    ' sFormat = Format of the new raster dataset
    ' pOrigin = coordinate of the origin of the raster dataset (lower left corner)
    ' nCol = number of columns raster dataset
    ' nRow = number of rows raster dataset
    ' dCellSize = cell size raster dataset
    ' ePixelType = pixel type of the new raster dataset
    ' pSR = spatial reference of the new raster dataset
    ' bPerm = permanent or temporary raster dataset
    ' lNumBands = number of bands in the new raster dataset
    '
    ' Returns a IRasterDataset2

    Public Function ETG_CreateRasterDataset( _
       ByVal sDir As String, _
       ByVal sName As String, _
       ByVal sFormat As String, _
       ByVal pOrigin As IPoint, _
       ByVal nCol As Integer, _
       ByVal nRow As Integer, _
       ByVal dCellSize As Double, _
       ByVal ePixelType As rstPixelType, _
       ByVal pSR As ISpatialReference2, _
       ByVal bPerm As Boolean, _
       Optional ByVal lNumBands As Integer = 1) As IRasterDataset2


        ' declare function variables
        Dim pWF As IWorkspaceFactory2
        Dim pWS As IWorkspace
        Dim pRWS As IRasterWorkspace2
        Dim pRD As IRasterDataset
        Dim sErrMsg, sModName As String
        Dim bShow As Boolean

        Try

            pWF = New RasterWorkspaceFactory
            pWS = pWF.OpenFromFile(sDir, 0)

            ' The folder must open as an IRasterWorkspace2, because only that interface offers
            ' CreateRasterDataset, which the cast below relies on.
            If Not TypeOf pWS Is IRasterWorkspace2 Then
                sErrMsg = "Problems creating temporary raster geodatset:"
                sModName = sER_TOOLNAME
                bShow = False
                ET_WriteLogEntry(sErrMsg, sModName, bShow)
                Return Nothing
            End If

            pRWS = CType(pWS, IRasterWorkspace2)

            'with description of the variable to create the interactions
            ' with options in the function to be called
            pRD = pRWS.CreateRasterDataset( _
                sName, sFormat, pOrigin, nCol, nRow, dCellSize, dCellSize, _
               lNumBands, ePixelType, pSR, bPerm)

            Return CType(pRD, IRasterDataset2)

        Catch exError As Exception

            sErrMsg = Err.Description & ET_GetVerString()
            sModName = sER_TOOLNAME
            bShow = False
            ET_WriteLogEntry(sErrMsg, sModName, bShow)
            Return Nothing

        Finally

            ' The Return value is evaluated before Finally runs, so clearing these locals does not
            ' clear the dataset handed back to the caller.
            pWF = Nothing
            pWS = Nothing
            pRWS = Nothing
            pRD = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns one band of a dataset as IRawPixels for direct pixel access, or Nothing after
    ''' logging when the cast or band lookup fails.
    ''' </summary>
    Public Function ETG_GetRawPixels(ByVal pRDS As IRasterDataset, ByVal band As Integer) As IRawPixels


        ' declare variables

        Dim pRBC As IRasterBandCollection
        Dim pRBand As IRasterBand
        Dim pRawPixels As IRawPixels

        Try

            pRBC = CType(pRDS, IRasterBandCollection)
            ' band is passed straight to Item, so it follows the collection's own indexing.
            pRBand = CType(pRBC.Item(band), IRasterBand)
            pRawPixels = CType(pRBand, IRawPixels)

            Return pRawPixels

        Catch

            ET_WriteLogEntry(Err.Description, sER_TOOLNAME, False)

            Return Nothing

        Finally

            pRBC = Nothing
            pRBand = Nothing

        End Try

    End Function

    ' ===================================
    ' ETG_GetPBVal
    ' -----------------------------------
    ' FUNCTION TO GET VALUES FROM PIXELBLOCK
    ' -----------------------------------
    ' dNodata = Nodata value
    ' pPB = pixelblock
    ' band = raster band
    ' x = x location
    ' y = y location

    Public Function ETG_GetPBVal(ByVal dNodata As Double, ByVal pPB As IPixelBlock, _
        ByVal band As Short, ByVal x As Integer, ByVal y As Integer) As Double

        ' declare variables

        Try

            ' GetVal returns an object, so a value that converts to a blank string is treated as
            ' NoData rather than passed to CDbl, where it would fail.
            If Len(Trim(CStr(pPB.GetVal(band, x, y)))) = 0 Then

                Return dNodata

            Else

                Return CDbl(pPB.GetVal(band, x, y))

            End If

        Catch

            ' Any failure, including a Nothing block or an x, y or band outside the block, also
            ' yields dNodata without a log entry, so a bad index looks like a NoData cell.
            Return dNodata

        End Try

    End Function


    ' ===================================
    ' ETG_ResampleRaster
    ' -----------------------------------
    ' FUNCTION TO resample a raster to a given cell size
    ' -----------------------------------
    ' pRaster = the raster to process
    ' dCellSize = cell size defined by user
    '
    ' returns IRasterDataset

    Public Function ETG_ResampleRaster( _
        ByVal pRaster As IRaster, _
        ByVal dCellSize As Double) As IRasterDataset2

        ' declare variables

        Dim pRD2 As IRasterDataset2
        Dim pGDS, pGDS2 As IGeoDataset
        Dim pTOP As ITransformationOp

        Try

            pGDS = CType(pRaster, IGeoDataset)
            pTOP = New RasterTransformationOp
            ' Bilinear resampling blends neighbouring cells, so output values can differ from
            ' every input value, which suits continuous surfaces rather than class codes.
            pGDS2 = pTOP.Resample(pGDS, dCellSize, esriGeoAnalysisResampleEnum.esriGeoAnalysisResampleBilinear)
            pRD2 = CType(pGDS2, IRasterDataset2)

            Return pRD2

        Catch

            ET_WriteLogEntry(Err.Description, sER_TOOLNAME, False)

            Return Nothing

        Finally

            ' Clearing locals here does not affect the dataset already returned.
            pGDS = Nothing
            pTOP = Nothing
            pGDS2 = Nothing
            pRD2 = Nothing

        End Try

    End Function

End Module
End Namespace
