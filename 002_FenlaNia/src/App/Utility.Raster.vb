' Raster helpers that read grid geometry and band statistics from rasters, pick a default cell
' size for a feature class, copy a raster into a new dataset with another pixel type, and set up
' classified renderers for slope and aspect layers. ETG_GetGridParamsFromRaster is the shared
' source of size, origin, cell size, pixel type and nodata; ETG_NeedToChangeType,
' ETG_CanChangeType and ETG_ChangeDataType all call it first. ETG_ChangeDataType checks each band
' with ETG_CanChangeType, which relies on ETG_GetRasterStats. It then copies pixels block by block
' and uses isNodata to map input nodata to the nodata chosen for the target type. The aspect
' renderer builds breaks, symbols and labels and hands them to ETG_SetClassBreaksRaster. Most
' routines catch their own errors and return False, Nothing or a fixed number instead of throwing.
Option Explicit On

Imports FenlaNia
Imports ArcE = ESRI.ArcGIS.Editor
Imports ArcM = ESRI.ArcGIS.ArcMapUI
Imports ArcF = ESRI.ArcGIS.Framework
Imports ArcCat = ESRI.ArcGIS.Catalog
Imports DT = ESRI.ArcGIS.Geodatabase
Imports DSR = ESRI.ArcGIS.DataSourcesRaster
Imports GT = ESRI.ArcGIS.Geometry
Imports Syst = ESRI.ArcGIS.esriSystem
Imports Carto = ESRI.ArcGIS.Carto
Imports Display = ESRI.ArcGIS.Display
Imports System.IO

Namespace Global.App
''' <summary>
''' The module holds no fields, so every routine works only on its parameters and ByRef outputs, and
''' calls can be made in any order.
''' </summary>
Module GridUtilities
    ' raster functions to be used in all modules

    Public Function ETG_GetDefaultCellSize(pFC As DT.IFeatureClass) As Double
        'gets the default cellsize for a raster layer based on the given featureclass
        'parameters: featureclass (representing the to be created raster family)
        'return: cell size value
        Dim lWidth, lHeight, lCellSize, lRatio As Double
        Dim pGeoDS As DT.IGeoDataset
        Dim pEnv As GT.IEnvelope

        ' The cell size targets a grid of roughly a hundred thousand cells. For example, a 20000
        ' by 20000 extent has an area of 4e8, giving a ratio of Sqrt(40) ≈ 6.32, which rounds to
        ' 6, so the cell size is 60 and the grid is about 333 by 333 cells.
        Try
            pGeoDS = pFC
            pEnv = pGeoDS.Extent

            lWidth = pEnv.Width
            lHeight = pEnv.Height

            ' Below ten million square units the cell size stays at 10. At that threshold the
            ' formula below also yields a ratio of 1 and a cell size of 10, so both branches agree
            ' where they meet.
            If lWidth * lHeight < 10000000 Then
                Return 10
            Else
                lRatio = Math.Sqrt(lWidth * lHeight / 10000000)
                ' Math.Round uses round-half-to-even by default, so a ratio of exactly 2.5 gives 2
                ' and a cell size of 20, not 30.
                lCellSize = Math.Round(lRatio, 0) * 10
            End If

            Return lCellSize
        Catch
            ' Any exception while reading the extent gives 1000, one hundred times the small-area
            ' value, and nothing is logged.
            Return 1000 'some default value
        End Try

    End Function

    Public Function ETG_GetRasterStats(pRaster As DT.IRaster, iBand As Short, ByRef dMax As Double, ByRef dMin As Double) As Boolean
        'gets maximum and minimum statistics of a given raster band
        'parameters: raster, which band in multiband raster to check, Max and Min statistics for the band (to be feeded by routine)
        'return: true if value was successful received, false otherwise
        Dim pBandCol As DSR.IRasterBandCollection = pRaster
        ' The band lookup and the statistics read sit outside the Try, so a failing cast or an
        ' invalid band index reaches the caller as an exception instead of a False return.
        Dim pRastBand As DSR.IRasterBand = pBandCol.Item(iBand)
        Dim pStats As DSR.IRasterStatistics = pRastBand.Statistics

        Try
            ' Statistics are computed only when the band has none yet. Statistics that already
            ' exist are read as stored, without recalculation.
            If pStats Is Nothing Then
                pRastBand.ComputeStatsAndHist()
                pStats = pRastBand.Statistics
                pStats.Recalculate()
            End If
            ' The results come back through the ByRef parameters; the Boolean only says whether
            ' they were filled.
            dMin = pStats.Minimum
            dMax = pStats.Maximum

            Return True

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description, My.Resources.ET_ErrorGettingRasterStats, False)
            Return False
        End Try

    End Function

    Public Function ETG_NeedToChangeType(pRaster As DT.IRaster) As Boolean
        'checks if need to change type
        'parameters: raster
        'return: true if need to change, false, otherwise
        Dim dNodata, dCellSize, dLLX, dLLY As Double
        Dim eCellType As DT.rstPixelType
        Dim lCol, lRow As Int32
        Dim bCheck As Boolean
        Dim pRptyNew As GT.ISpatialReference2 = Nothing
        Dim pEnvNew As GT.IEnvelope = Nothing

        Try
            ' Only the raster-level pixel type is used here; the other outputs are filled but
            ' ignored. A failed read also gives False.
            bCheck = ETG_GetGridParamsFromRaster(pRaster, pRptyNew, eCellType, dNodata, dCellSize, dLLX, dLLY, lCol, lRow, pEnvNew, 0)
            If bCheck = False Then Return False
            ' Only the three unsigned integer types PT_ULONG, PT_USHORT and PT_UCHAR give True.
            ' Signed types, floating types and the sub-byte types PT_U1, PT_U2 and PT_U4 give
            ' False.
            If eCellType = DT.rstPixelType.PT_ULONG Or eCellType = DT.rstPixelType.PT_USHORT Or eCellType = DT.rstPixelType.PT_UCHAR Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description, My.Resources.ET_ErrorCheckingNeedToChangeType, False)
            Return False
        End Try

    End Function

    Public Function ETG_GetGridParamsFromRaster(pRaster As DT.IRaster, ByRef pSRef As GT.ISpatialReference2, ByRef ePixelType As DT.rstPixelType, ByRef dNodata As Double, ByRef dCellSize As Double, ByRef dLLX As Double, ByRef dLLY As Double, ByRef lCol As Int32, ByRef lRow As Int32, ByRef pEnv As GT.IEnvelope, Optional iBand As Int16 = 0) As Boolean
        'gets the grid parameters of a raster layer
        'parameters: Raster, SpatialReference, pixeltype, nodata value,
        'cellsize as double, x and y coordinates of origin, integer values of grid width and height
        'return: true/false
        Dim pRasterProps As DSR.IRasterProps
        Dim dX, dY As Double
        Try
            ' Each raster property is read through the IRasterProps interface of the same object,
            ' so a raster that does not expose it fails the cast and returns False.
            pRasterProps = pRaster
            lCol = pRasterProps.Width
            lRow = pRasterProps.Height
            pSRef = pRasterProps.SpatialReference
            ' Nodata is read for the requested band. Width, height, extent, pixel type and spatial
            ' reference apply to the whole raster.
            dNodata = pRasterProps.NoDataValue(iBand)
            ePixelType = pRasterProps.PixelType
            pEnv = pRasterProps.Extent

            ' The origin is the lower-left corner of the extent, not a cell centre.
            dLLX = pEnv.LowerLeft.X
            dLLY = pEnv.LowerLeft.Y

            dX = pRasterProps.MeanCellSize.X
            dY = pRasterProps.MeanCellSize.Y
            ' Non-square cells are only logged. The average is used below, so cells of 10 by 12
            ' give a cell size of 11.
            If dX <> dY Then LogFile.ET_WriteLogEntry(My.Resources.ET_RasterNotSquaredCellsize, My.Resources.ET_RasterNotSquaredCellsize1, False)

            dCellSize = (dX + dY) / 2
            Return True
        Catch ex As Exception
            ' The failure is logged under the same resource key as the non-square warning.
            LogFile.ET_WriteLogEntry(Err.Description, My.Resources.ET_RasterNotSquaredCellsize1, False)
            Return False
        End Try

    End Function

    Public Function ETG_GetGridParamsFromEnvelope(pEnv As GT.IEnvelope, dCellSize As Double, ByRef dLLX As Double, ByRef dLLY As Double, ByRef iWidth As Int32, ByRef iHeight As Int32) As Boolean
        'gets the grid parameters from an envelope
        'parameters: envelope, cellsize as double,
        'x and y coordinates of origin, integer values of grid width and height
        'return: true/false

        Dim dWidth, dHeight, dTmpX, dTmpY As Double

        Try
            dTmpX = pEnv.LowerLeft.X
            dTmpY = pEnv.LowerLeft.Y
            ' The envelope's lower-left point is treated as a cell centre, so the origin moves
            ' half a cell down and left. For example, (1000, 2000) with 10-unit cells gives (995,
            ' 1995).
            dLLX = dTmpX - dCellSize / 2
            dLLY = dTmpY - dCellSize / 2
            dWidth = pEnv.Width
            dHeight = pEnv.Height
            ' Assigning a Double to Int32 rounds half to even, so a width of 1005 with cell size
            ' 10 gives 100 columns, and 1015 gives 102. A zero cell size yields Infinity, whose
            ' conversion throws and leads to a False return.
            iWidth = dWidth / dCellSize
            iHeight = dHeight / dCellSize
            Return True
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description, My.Resources.ET_ErrorGetingGridParamsFromEnv, False)
            Return False
        End Try

    End Function

    Public Function ETG_GetNoDataValue(pRaster As DT.IRaster, Optional iBand As Int32 = 0) As Double
        'retrieves the nodata value from a raster (if exists)
        'parameters: Raster, band no
        'return: the nodata value
        Dim dVal As Double
        Dim pProps As DSR.IRasterProps

        Try
            pProps = pRaster
            ' The band index is passed straight to NoDataValue, so the value returned is that
            ' band's nodata.
            dVal = pProps.NoDataValue(iBand)
            Return dVal
        Catch
            ' On failure this returns the same -1000000000 that ETG_CanChangeType picks as output
            ' nodata for the 32-bit and floating targets.
            Return -1000000000
        End Try

    End Function

    Public Function ETG_CanChangeType(pRaster As DT.IRaster,
                                        iBand As Int16,
                                        sOutType As String,
                                        ByRef dNodata As Double, ByRef dNodataOut As Double) As Boolean
        'checks if change data type is possible
        'parameters: Raster, in band of multiband raster and the out band for future comparison (not yet processed, so at this point dNodataOut is just the possible nodata)
        'return: true/false
        Dim dCellSize, dLLX, dLLY, dMax, dMin As Double
        Dim eCellType As DT.rstPixelType = Nothing
        Dim iCol, iRow As Int32
        Dim bCheck As Boolean
        Dim pRptyNew As GT.ISpatialReference2 = Nothing
        Dim pEnvNew As GT.IEnvelope = Nothing

        Try
            ' dNodata is filled from band 0 whatever iBand is. The caller receives it ByRef and
            ' uses it as the input nodata when reading pixels.
            bCheck = ETG_GetGridParamsFromRaster(pRaster, pRptyNew, eCellType, dNodata, dCellSize, dLLX, dLLY, iCol, iRow, pEnvNew, 0)
            If bCheck = False Then Return False
            'pixel value statistics to see if usual raster values are covered in type
            bCheck = ETG_GetRasterStats(pRaster, iBand, dMax, dMin)
            If bCheck = False Then Return False
            'if this band is not covered than don't change
            Select Case sOutType
                Case My.Resources.Byte_Unsigned  'byte
                    dNodataOut = 255
                Case My.Resources.Signed_Integer  '16 bit
                    dNodataOut = -32768
                Case My.Resources.Floating_Point  '32 bit integer
                    dNodataOut = -1000000000
                Case My.Resources.Floating_Point_Decimal  'float
                    dNodataOut = -1000000000
                Case My.Resources.Floating_Point_Double  'double
                    dNodataOut = -1000000000
                Case Else
                    Return False
            End Select

            ' The input pixel type and the band's statistics decide the result. For example, a
            ' PT_SHORT band with minimum 0 and maximum 300 is rejected for unsigned byte because
            ' 300 exceeds 255, but accepted for 16-bit signed.
            Select Case eCellType
                Case DT.rstPixelType.PT_U1
                    ' Sub-byte and unsigned byte inputs are accepted for every target that passed
                    ' the check above.
                    Return True
                Case DT.rstPixelType.PT_U2
                    Return True
                Case DT.rstPixelType.PT_U4
                    Return True
                Case DT.rstPixelType.PT_UCHAR
                    Return True
                Case DT.rstPixelType.PT_CHAR
                    If sOutType = My.Resources.Byte_Unsigned Then
                        If dMin < 0 Then Return False
                    End If
                    Return True
                Case DT.rstPixelType.PT_SHORT
                    If sOutType = My.Resources.Byte_Unsigned Then
                        If dMin < 0 Or dMax > 255 Then Return False
                    End If
                    Return True
                Case DT.rstPixelType.PT_USHORT
                    If sOutType = My.Resources.Byte_Unsigned Then
                        If dMin < 0 Or dMax > 255 Then Return False
                    ElseIf sOutType = My.Resources.Signed_Integer Then
                        If dMax > 32767 Then Return False
                    End If
                    Return True
                Case DT.rstPixelType.PT_LONG
                    If sOutType = My.Resources.Byte_Unsigned Then
                        If dMin < 0 Or dMax > 255 Then Return False
                    ElseIf sOutType = My.Resources.Signed_Integer Then
                        If dMin < -32768 Or dMax > 32767 Then Return False
                    End If
                    Return True
                Case DT.rstPixelType.PT_ULONG
                    If sOutType = My.Resources.Byte_Unsigned Then
                        If dMin < 0 Or dMax > 255 Then Return False
                    ElseIf sOutType = My.Resources.Signed_Integer Then
                        If dMin < -32768 Or dMax > 32767 Then Return False
                    ElseIf sOutType = My.Resources.Floating_Point Then
                        If dMax > 2147483647 Then Return False
                    End If
                    Return True
                ' Float input is accepted only for the float and double targets; every integer
                ' target gives False.
                Case DT.rstPixelType.PT_FLOAT
                    If sOutType = My.Resources.Floating_Point_Decimal Then
                        Return True
                    ElseIf sOutType = My.Resources.Floating_Point_Double Then
                        Return True
                    End If
                    Return False
                Case DT.rstPixelType.PT_DOUBLE
                    If sOutType = My.Resources.Floating_Point_Decimal Then
                        ' Double input is accepted for float only when the statistics lie within
                        ' the single-precision range of ±3.4028235E+38.
                        If dMin < -3.4028235E+38 Or dMax > 3.4028235E+38 Then Return False
                        Return True
                    ElseIf sOutType = My.Resources.Floating_Point_Double Then
                        Return True
                    End If
                    Return False
                Case Else
                    Return False
            End Select

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description, My.Resources.ET_ErrorCheckingDataType, False)
            Return False
        End Try

    End Function

    Public Function ETG_ChangeDataType(pRasterIn As DT.IRaster,
                                  sDir As String,
                                  sName As String,
                                  sFormat As String,
                                  sOutType As String,
                                  bPerm As Boolean,
                                  Optional bSilent As Boolean = False,
                                  Optional sTit As String = "",
                                  Optional sDesc As String = "") As DT.IRasterDataset2
        'changes the raster format to reduce data storage
        'parameters: Raster, output workspace path, name of new raster, format, output pixel type string, boolean to create a permanent raster,
        ' flag for silent mode, title of progress bar, description of prog bar
        'return: reference to newly created raster or nothing if something went wrong
        Dim pEnvNew As GT.IEnvelope = Nothing
        ' dNodata holds the input nodata and dNoDataOut the target nodata. Both are set by
        ' ETG_CanChangeType inside the band loop and used for every cell of that band.
        Dim dNodata, dCellSize, dXorig, dYOrig, dNoDataOut As Double
        Dim iCol, iRow, iCols, iRows As Int32
        Dim bCheck, bChangeNodata As Boolean
        Dim pRPtyIn As GT.ISpatialReference2 = Nothing
        Dim ePixelOut, ePixelIn As DT.rstPixelType
        Dim pRDsOut As DT.IRasterDataset2 = Nothing
        Dim pVal As Object
        Dim pI, iBandCount As Int16
        Dim pPntIn, pPointO, pPointBS, pPB_BS As DT.IPnt
        Dim pLLPointOrig As GT.IPoint
        ' lTotal is not a count. It is set to a stage code before each step and appended to the
        ' log entry in the Catch, so a logged failure shows how far the copy got.
        Dim lcount, lTotal As Int64
        Dim iBlocks As Int32
        Dim pPB_Val As System.Array
        Dim pBCIn, pBCOut As DSR.IRasterBandCollection
        Dim pRBDataset As DSR.IRasterBand
        Dim pStats As DSR.IRasterStatistics
        Dim pStepProg As Syst.IStepProgressor = Nothing
        Dim pPBF As ArcF.IProgressDialogFactory = Nothing
        Dim pTrackCan As Syst.ITrackCancel = Nothing
        Dim pProgDlg As ArcF.IProgressDialog2 = Nothing
        Dim pRawPixelsOut As DSR.IRawPixels
        Dim pPB_I As DT.IPixelBlock
        Dim pPBProp_O As DSR.IRasterProps
        Dim pPBBand_O As DSR.IPixelBlock3
        Dim sType As String
        Dim iRepeat As Int16

        ' The output dataset copies the input's size, origin, cell size, spatial reference and
        ' band count but uses the target pixel type. Each band is then copied in blocks of up to
        ' 1024 by 1024 pixels, with every value converted, and statistics are built for the output
        ' band.
        Try
            'get some data
            pBCIn = pRasterIn
            iBandCount = CShort(pBCIn.Count)

            'retrieve raster properties from cell and band
            bCheck = ETG_GetGridParamsFromRaster(pRasterIn, pRPtyIn,
                                            ePixelIn, dNodata,
                                 dCellSize, dXorig, dYOrig,
                                 iCols, iRows, pEnvNew, 0)

            If bCheck = False Then
                LogFile.ET_WriteLogEntry(My.Resources.ET_GridParametersNotFound,
                                 My.Resources.ET_SubChangeDataType, False)
                Return Nothing
            End If

            ' The returned string serves only as a support check. iRepeat is filled by the same
            ' call and later chooses between plain conversion and explicit Math.Round for the 16-
            ' and 32-bit integer targets.
            sType = RasterHelpers.ETG_GetPixelType(pRasterIn, iRepeat)
            If sType Is Nothing Then
                LogFile.ET_WriteLogEntry(My.Resources.ET_PixelTypeNotSupported,
                                 My.Resources.ET_SubChangeDataType, False)
                Return Nothing
            End If

            ' These type strings must match the ones ETG_CanChangeType and the pixel loop test.
            ' The Floating_Point resource maps to PT_LONG here and is converted with CInt below.
            Select Case sOutType
                Case My.Resources.Byte_Unsigned
                    ePixelOut = DT.rstPixelType.PT_UCHAR '3
                Case My.Resources.Signed_Integer ' 16-bit
                    ePixelOut = DT.rstPixelType.PT_SHORT '6
                Case My.Resources.Floating_Point ' integer 32-bit
                    ePixelOut = DT.rstPixelType.PT_LONG '8
                Case My.Resources.Floating_Point_Decimal ' float 32-bit
                    ePixelOut = DT.rstPixelType.PT_FLOAT
                Case My.Resources.Floating_Point_Double
                    ePixelOut = DT.rstPixelType.PT_DOUBLE '10
                Case Else
                    LogFile.ET_WriteLogEntry(My.Resources.ET_OutputTypeNotSupported,
                                     My.Resources.ET_SubChangeDataType, False)
                    Return Nothing
            End Select

            lTotal = 2
            'create new raster
            pLLPointOrig = New GT.Point
            ' The new dataset is anchored at the input extent's lower-left corner, so output and
            ' input pixel offsets coincide.
            pLLPointOrig.PutCoords(dXorig, dYOrig)

            ' A temporary output gets a generated name and passes LicenseChecks.cc() in place of
            ' sDir. A permanent output uses the caller's directory, name and format.
            If bPerm = False Then
                pRDsOut = RasterHelpers.ETG_CreateRasterDataset(LicenseChecks.cc(),
                                                  RasterFileUtils.ETG_GetTempRasterName(My.Resources.Text_Type, ""), My.Resources.Text_Type, pLLPointOrig,
                                iCols, iRows, dCellSize, ePixelOut,
                                pRPtyIn, True, iBandCount)
            Else
                pRDsOut = RasterHelpers.ETG_CreateRasterDataset(sDir, sName, sFormat, pLLPointOrig,
                                iCols, iRows, dCellSize, ePixelOut,
                                pRPtyIn, True, iBandCount)
            End If

            pBCOut = pRDsOut

            'cycle through all bands
            For pI = 0 To iBandCount - 1

                lTotal = 1
                ' A False result is only logged and the band is still copied. Values outside the
                ' target range are replaced per cell below. This call also sets dNodata and
                ' dNoDataOut, which the pixel loop needs, so it must come before the loop.
                bCheck = ETG_CanChangeType(pRasterIn, pI, sOutType, dNodata, dNoDataOut)

                If bCheck = False Then
                    LogFile.ET_WriteLogEntry(My.Resources.Cannot_change_type,
                                     My.Resources.ET_SubChangeDataType, False)
                End If

                lTotal = 3

                'get raw pixels from output band
                pRawPixelsOut = RasterHelpers.ETG_GetRawPixels(pRDsOut, pI)

                If pRawPixelsOut Is Nothing Then
                    LogFile.ET_WriteLogEntry(My.Resources.ET_RawPixelsNotFound,
                                     My.Resources.ET_SubChangeDataType, False)
                    Return Nothing
                End If

                'create all necessary pixel blocks
                pVal = pRawPixelsOut.AcquireCache()
                pPBProp_O = pRawPixelsOut

                ' The output nodata is cast to the .NET type that matches the target pixel type,
                ' for example 255 as Byte for unsigned byte.
                Select Case sOutType
                    Case My.Resources.Byte_Unsigned 'byte
                        pPBProp_O.NoDataValue = CByte(dNoDataOut)
                    Case My.Resources.Signed_Integer 'short
                        pPBProp_O.NoDataValue = CShort(dNoDataOut)
                    Case My.Resources.Floating_Point 'integer
                        pPBProp_O.NoDataValue = CInt(dNoDataOut)
                    Case My.Resources.Floating_Point_Decimal 'Float
                        pPBProp_O.NoDataValue = CSng(dNoDataOut)
                    Case My.Resources.Floating_Point_Double 'Double
                        pPBProp_O.NoDataValue = CDbl(dNoDataOut)
                End Select

                lTotal = 4
                pPointO = New DT.Pnt
                ' Blocks are 1024 pixels on a side, shrunk for small rasters. For example, 2500
                ' columns by 700 rows gives blocks of 1024 by 700 and iBlocks = 3 × 1 = 3.
                Dim BlSiX As Int32 = 1024
                If iCols < BlSiX Then BlSiX = iCols
                Dim BlSIy As Int32 = 1024
                If iRows < BlSIy Then BlSIy = iRows
                pPointBS = New DT.Pnt
                pPointBS.X = BlSiX
                pPointBS.Y = BlSIy
                'work out blocks in dataset
                iBlocks = CInt(Math.Ceiling(iCols / BlSiX) * Math.Ceiling(iRows / BlSIy))

                ' Pending window messages are processed before a new progress dialog is shown.
                System.Windows.Forms.Application.DoEvents()
                ' A fresh dialog is created for each band after the previous one is hidden. Its
                ' range equals the block count, so each block advances it one step.
                If bSilent = False Then
                    pTrackCan = New Display.CancelTracker()
                    pTrackCan.CheckTime = 10

                    If pProgDlg IsNot Nothing Then pProgDlg.HideDialog()
                    pPBF = New ArcF.ProgressDialogFactory
                    pProgDlg = pPBF.Create(pTrackCan, 0)
                    With pProgDlg
                        .CancelEnabled = True
                        .Description = sDesc
                        .Title = sTit
                        .Animation = ArcF.esriProgressAnimationTypes.esriProgressSpiral
                    End With
                    bCheck = True
                    pStepProg = pProgDlg
                    With pStepProg
                        .MinRange = 0
                        .MaxRange = iBlocks
                        .StepValue = 1
                    End With
                End If

                lTotal = 5
                'loop through raster
                lcount = 1
                Dim addX, addY As Int64
                Dim Xcount, Ycount As Int32
                Dim dcellVal As Double
                ' addX and addY are the pixel offsets of each block's top-left cell in both input
                ' and output.
                For addY = 0 To CLng(iRows - 1) Step CLng(BlSIy)
                    For addX = 0 To CLng(iCols - 1) Step CLng(BlSiX)
                        If bSilent = False Then
                            pStepProg.Message = My.Resources.ET_finaliseRaster1 & CStr(pI + 1) & My.Resources.ET_of & CStr(iBandCount) & My.Resources.ET_ChangeBlock & CStr(lcount) & My.Resources.ET_of & CStr(iBlocks) & My.Resources.ET_ChangeBlockEnd
                            ' Continue also reports whether the user cancelled. Its result stays
                            ' in bCheck and is tested after the band's blocks to abandon the whole
                            ' conversion.
                            bCheck = pTrackCan.Continue()
                            pStepProg.Step()
                            If bCheck = False Then
                                Exit For
                            End If
                        End If

                        'find number of pixels x
                        If CLng(iCols - addX) <= BlSiX Then
                            pPointBS.X = iCols - addX
                            iCol = CInt(pPointBS.X)
                        Else
                            iCol = BlSiX
                        End If
                        'find number of pixels y
                        If CLng(iRows - addY) <= BlSIy Then
                            pPointBS.Y = iRows - addY
                            iRow = CInt(pPointBS.Y)
                        Else
                            iRow = BlSIy
                        End If

                        lTotal = 501
                        ' The output block takes its size from pPointBS. Its band-0 array is
                        ' indexed as (column, row).
                        pPBBand_O = pRawPixelsOut.CreatePixelBlock(pPointBS)

                        lTotal = 502
                        pPB_Val = pPBBand_O.PixelData(0)

                        lTotal = 503
                        'read input value
                        pPntIn = New DT.Pnt
                        ' The input block is read at the same offset and size as the output block,
                        ' so cells correspond one to one.
                        pPntIn.SetCoords(addX, addY)
                        pPB_BS = New DT.Pnt
                        pPB_BS.X = pPointBS.X
                        pPB_BS.Y = pPointBS.Y

                        pPB_I = pRasterIn.CreatePixelBlock(pPB_BS)

                        pRasterIn.Read(pPntIn, pPB_I)

                        lTotal = 505
                        For Ycount = 0 To iRow - 1
                            For Xcount = 0 To iCol - 1
                                lTotal = 506
                                'find cell value
                                dcellVal = RasterHelpers.ETG_GetPBVal(dNodata, pPB_I, pI, Xcount, Ycount)
                                lTotal = 51
                                'if nodata
                                If isNodata(dcellVal, dNodata) Then
                                    lTotal = 52
                                    Select Case sOutType
                                        Case My.Resources.Byte_Unsigned
                                            pPB_Val.SetValue(CByte(dNoDataOut), Xcount, Ycount)
                                        Case My.Resources.Signed_Integer
                                            pPB_Val.SetValue(CShort(dNoDataOut), Xcount, Ycount)
                                        Case My.Resources.Floating_Point
                                            pPB_Val.SetValue(CInt(dNoDataOut), Xcount, Ycount)
                                        Case My.Resources.Floating_Point_Decimal
                                            pPB_Val.SetValue(CSng(dNoDataOut), Xcount, Ycount)
                                        Case My.Resources.Floating_Point_Double
                                            pPB_Val.SetValue(CDbl(dNoDataOut), Xcount, Ycount)
                                    End Select
                                Else
                                    lTotal = 54
                                    'check if need to change data
                                    If sOutType = My.Resources.Byte_Unsigned Then
                                        ' Byte values outside 0 to 255 become the byte nodata 255.
                                        ' CByte rounds the others, so 12.6 is stored as 13.
                                        If dcellVal > 255 Or dcellVal < 0 Then
                                            dcellVal = dNoDataOut
                                        End If
                                        pPB_Val.SetValue(CByte(dcellVal), Xcount, Ycount)
                                    ElseIf sOutType = My.Resources.Signed_Integer Then
                                        ' Values outside the Int16 range are stored as the 16-bit
                                        ' nodata -32768, and Continue For moves straight to the
                                        ' next cell.
                                        If dcellVal < -32768 Or dcellVal > 32767 Then
                                            dcellVal = dNoDataOut
                                            pPB_Val.SetValue(CShort(dcellVal), Xcount, Ycount)
                                            Continue For
                                        End If
                                        If iRepeat < 10 Then
                                            pPB_Val.SetValue(CShort(dcellVal), Xcount, Ycount)
                                        Else
                                            pPB_Val.SetValue(CShort(Math.Round(dcellVal, 0)), Xcount, Ycount)
                                        End If

                                    ElseIf sOutType = My.Resources.Floating_Point Then
                                        ' Values outside the Int32 range become the 32-bit nodata
                                        ' -1000000000.
                                        If dcellVal < -2147483648 Or dcellVal > 2147483647 Then
                                            dcellVal = dNoDataOut
                                            pPB_Val.SetValue(CInt(dcellVal), Xcount, Ycount)
                                            Continue For
                                        End If
                                        If iRepeat < 10 Then
                                            pPB_Val.SetValue(CInt(dcellVal), Xcount, Ycount)
                                        Else
                                            pPB_Val.SetValue(CInt(Math.Round(dcellVal, 0)), Xcount, Ycount)
                                        End If
                                    ElseIf sOutType = My.Resources.Floating_Point_Decimal Then
                                        ' Values beyond single precision become -1000000000
                                        ' instead of overflowing CSng.
                                        If dcellVal < -3.4028235E+38 Or dcellVal > 3.4028235E+38 Then
                                            dcellVal = dNoDataOut
                                            pPB_Val.SetValue(CSng(dcellVal), Xcount, Ycount)
                                            Continue For
                                        End If
                                        pPB_Val.SetValue(CSng(dcellVal), Xcount, Ycount)
                                    ElseIf sOutType = My.Resources.Floating_Point_Double Then
                                        If dcellVal < Double.MinValue Or dcellVal > Double.MaxValue Then
                                            dcellVal = dNoDataOut
                                            pPB_Val.SetValue(CDbl(dcellVal), Xcount, Ycount)
                                            Continue For
                                        End If
                                        pPB_Val.SetValue(CDbl(dcellVal), Xcount, Ycount)
                                    End If
                                End If
                            Next
                        Next

                        lTotal = 55
                        'write raster values
                        pPointO.X = addX
                        pPointO.Y = addY
                        'write block to output
                        pPBBand_O.PixelData(0) = pPB_Val
                        pRawPixelsOut.Write(pPointO, pPBBand_O)

                        'release objects
                        pPB_Val = Nothing
                        pPB_I = Nothing
                        lcount += 1
                    Next
                    lTotal = 6
                    bChangeNodata = False
                    ' After each row of blocks, the width goes back to the full block size so the
                    ' next row starts with full-width blocks. The height is shrunk when fewer than
                    ' a full block of rows remain from the current offset.
                    If pPointBS.X <> BlSiX Then
                        pPointBS.X = BlSiX
                        bChangeNodata = True
                    End If
                    If CLng(iRows - addY) < BlSIy Then
                        pPointBS.Y = iRows - addY
                        bChangeNodata = True
                    End If
                    If bChangeNodata = True Then
                        pPBBand_O = pRawPixelsOut.CreatePixelBlock(pPointBS)
                        pPB_Val = pPBBand_O.PixelData(0)
                    End If
                    lTotal = 61
                Next

                lTotal = 7
                ' Cancellation is acted on only after the band's loops end. Returning Nothing here
                ' still lets the Finally block give back the cache and hide the dialog.
                If bSilent = False Then
                    pStepProg.Position = 0
                    If bCheck = False Then
                        LogFile.ET_WriteLogEntry(My.Resources.cancelled_by_user,
                                         "", False)
                        Return Nothing
                    End If
                End If

                'release cache for that raster
                pRawPixelsOut.ReturnCache(pVal)
                pVal = Nothing

                'compute raster statistics for the band in out-raster
                lTotal = 8
                ' Missing statistics are computed first, and Recalculate then runs in every case,
                ' so the output band's statistics reflect the newly written pixels.
                pRBDataset = pBCOut.Item(pI)
                pStats = pRBDataset.Statistics
                If pStats Is Nothing Then
                    pRBDataset.ComputeStatsAndHist()
                    pStats = pRBDataset.Statistics
                End If
                pStats.Recalculate()
                lTotal = 9
            Next

            If pProgDlg IsNot Nothing Then pProgDlg.HideDialog()
            'release objects

            pTrackCan = Nothing
            pPBF = Nothing
            pProgDlg = Nothing
            Return pRDsOut
        Catch ex As Exception
            ' The log entry carries the error text, the version string and the last stage code
            ' held in lTotal.
            LogFile.ET_WriteLogEntry(Err.Description & SpatialFunctions.ET_GetVerString(), My.Resources.ET_errSubro & lTotal, False)
            Return Nothing
        Finally
            ' Clearing pRDsOut here does not change a result already returned, because the return
            ' value is fixed before Finally runs.
            pPB_Val = Nothing
            pRDsOut = Nothing
            pRPtyIn = Nothing
            pPBProp_O = Nothing
            pPBBand_O = Nothing
            pPB_I = Nothing
            pPointO = Nothing
            pPointBS = Nothing
            pPB_BS = Nothing
            ' The cache is given back here only when an earlier exit left it held; after a normal
            ' band pass pVal is already Nothing.
            If pVal IsNot Nothing Then pRawPixelsOut.ReturnCache(pVal)
            pVal = Nothing
            pBCOut = Nothing
            pRBDataset = Nothing
            pStats = Nothing
            pRawPixelsOut = Nothing
            pPBF = Nothing
            If pProgDlg IsNot Nothing Then pProgDlg.HideDialog()
            pProgDlg = Nothing
            pStepProg = Nothing
            pTrackCan = Nothing
        End Try

    End Function

    Public Function ETG_GetRasterCellSize(pRaster As DT.IRaster) As Double
        'gets the default cellsize for a raster layer
        'parameters: raster
        'returns: the cellsize as double
        Dim dWidth, dHeight, dCellSize As Double
        Dim pRProps As DSR.IRasterProps
        Try
            pRProps = pRaster
            ' The cell size is the mean of the X and Y cell sizes, the same rule
            ' ETG_GetGridParamsFromRaster uses.
            dWidth = pRProps.MeanCellSize.X
            dHeight = pRProps.MeanCellSize.Y
            If dWidth <> dHeight Then LogFile.ET_WriteLogEntry(My.Resources.ET_RasterNotSquaredCellsize, My.Resources.ET_RasterNotSquaredCellsize1, False)

            dCellSize = (dWidth + dHeight) / 2
            Return dCellSize
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description, My.Resources.ET_ErrorGettingCellsizeRaster, False)
            ' Returning Nothing from a Double function gives 0.0, so on failure callers receive a
            ' zero cell size.
            Return Nothing
        End Try
    End Function

    Public Sub ETG_RenderRasterSlope(pRLayer As Carto.IRasterLayer)
        'renders Slope grid in raster category
        'parameters: raster to be rendered
        Try
            ' Nine classes are coloured along an algorithmic ramp that runs from the first colour
            ' to the second.
            Dim lClasses As Int32 = 9
            Dim pLowColorRGB As Display.IColor = New Display.RgbColorClass
            pLowColorRGB.RGB = RGB(56, 168, 0)
            Dim sEasternRGB As Display.IColor = New Display.RgbColorClass
            sEasternRGB.RGB = RGB(255, 0, 0)

            Dim pACR As Display.IAlgorithmicColorRamp = New Display.AlgorithmicColorRamp
            pACR.Size = lClasses
            pACR.FromColor = pLowColorRGB
            pACR.ToColor = sEasternRGB
            Dim bResult As Boolean = True
            ' CreateRamp fills bResult ByRef; the ramp's colours are read by index in the loop
            ' below.
            pACR.CreateRamp(bResult)
            Dim pRCRR As Carto.IRasterClassifyColorRampRenderer
            Dim pRR As Carto.IRasterRenderer
            pRCRR = New Carto.RasterClassifyColorRampRenderer
            pRR = pRCRR
            ' The raster and class count must be set before Update so the renderer computes its
            ' classes before symbols are assigned.
            pRR.Raster = pRLayer.Raster
            pRCRR.ClassCount = lClasses
            pRR.Update()
            Dim pFillSymbol As Display.ISimpleFillSymbol

            pFillSymbol = New Display.SimpleFillSymbol

            Dim j As Int32
            ' Each class gets the ramp colour with the same index, so class 0 takes the first ramp
            ' colour and class 8 the last.
            For j = 0 To pRCRR.ClassCount - 1
                pFillSymbol.Color = pACR.Color(j)
                pRCRR.Symbol(j) = pFillSymbol
            Next j

            ' The renderer is attached only after all symbols are set. Any failure is swallowed,
            ' and the layer keeps its previous renderer.
            pRLayer.Renderer = pRCRR
        Catch
            'just catch
        End Try
    End Sub

    Public Sub ETG_GetClassBreaksRasterAspect(pRLayer As Carto.IRasterLayer)
        'renders layer with aspect classification
        'parameters: Raster to be rendered
        'returns: nothing
        Dim sBreakLab(9) As String
        Dim dBrBounds(9) As Double
        Dim pSym(9) As Display.ISimpleFillSymbol
        Try
            ' The first break, -1, separates the flat class. The remaining breaks start at 0 and
            ' 22.5 and then rise in 45-degree steps up to 337.5.
            dBrBounds(0) = -1
            dBrBounds(1) = 0
            dBrBounds(2) = 22.5
            dBrBounds(3) = 67.5
            dBrBounds(4) = 112.5
            dBrBounds(5) = 157.5
            dBrBounds(6) = 202.5
            dBrBounds(7) = 247.5
            dBrBounds(8) = 292.5
            dBrBounds(9) = 337.5
            Dim pPFS As Display.ISimpleFillSymbol
            Dim pGCol As Display.IColor
            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            ' Colours are set as packed integers through the RGB property.
            pGCol.RGB = 45068207
            pPFS.Color = pGCol
            pSym(0) = pPFS
            sBreakLab(0) = My.Resources.ET_Flat

            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            pGCol.RGB = 33554687
            pPFS.Color = pGCol
            pSym(1) = pPFS
            sBreakLab(1) = My.Resources.ET_NorthEast

            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            pGCol.RGB = 33596927
            pPFS.Color = pGCol
            pSym(2) = pPFS
            sBreakLab(2) = My.Resources.ET_East

            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            pGCol.RGB = 33619967
            pPFS.Color = pGCol
            pSym(3) = pPFS
            sBreakLab(3) = My.Resources.ET_SouthEast

            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            pGCol.RGB = 33619712
            pPFS.Color = pGCol
            pSym(4) = pPFS
            sBreakLab(4) = My.Resources.ET_South

            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            pGCol.RGB = 50331392
            pPFS.Color = pGCol
            pSym(5) = pPFS
            sBreakLab(5) = My.Resources.ET_Southwest

            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            pGCol.RGB = 50308352
            pPFS.Color = pGCol
            pSym(6) = pPFS
            sBreakLab(6) = My.Resources.ET_Westsouthwest

            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            pGCol.RGB = 50266112
            pPFS.Color = pGCol
            pSym(7) = pPFS
            sBreakLab(7) = My.Resources.ET_West

            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            pGCol.RGB = 50266367
            pPFS.Color = pGCol
            pSym(8) = pPFS
            sBreakLab(8) = My.Resources.ET_WestNorthwest

            pPFS = New Display.SimpleFillSymbol
            pGCol = New Display.RgbColor
            ' The last class uses the same colour value as class 1, so those two classes are drawn
            ' alike.
            pGCol.RGB = 33554687
            pPFS.Color = pGCol
            pSym(9) = pPFS
            sBreakLab(9) = My.Resources.ET_NorthNorthwest
            ' All ten breaks, symbols and labels go to ETG_SetClassBreaksRaster in index order.
            ETG_SetClassBreaksRaster(pRLayer, dBrBounds, pSym, sBreakLab)
        Catch
            'just catch
        End Try

    End Sub

    Public Sub ETG_SetClassBreaksRaster(pRLayer As Carto.IRasterLayer, dBreaks() As Double, pSymbols() As Display.ISimpleFillSymbol, sLabels() As String)
        'Set classification parameters and render image accordingly
        'parameters: Raster to be rendered, class breaks, symbols, labels
        'returns: nothing
        Try
            Dim pRRCrend As Carto.IRasterClassifyColorRampRenderer
            pRRCrend = New Carto.RasterClassifyColorRampRenderer
            Dim pRR As Carto.IRasterRenderer
            pRR = pRRCrend

            Dim iCounter, lLower As Int32
            ' The class count is the length of dBreaks. pSymbols and sLabels must hold at least as
            ' many elements, or the index error is swallowed by the Catch and the layer keeps its
            ' old renderer.
            lLower = UBound(dBreaks) + 1
            pRR.Raster = pRLayer.Raster
            pRRCrend.ClassCount = lLower
            ' Update runs before the loop, so the breaks, symbols and labels set manually
            ' overwrite whatever the renderer computed.
            pRR.Update()

            For iCounter = 0 To pRRCrend.ClassCount - 1
                pRRCrend.Symbol(iCounter) = pSymbols(iCounter)
                pRRCrend.Break(iCounter) = dBreaks(iCounter)
                pRRCrend.Label(iCounter) = sLabels(iCounter)
            Next iCounter
            pRLayer.Renderer = pRRCrend
        Catch
            'just catch
        End Try
    End Sub

    Public Function ETG_GetOffset(dReal As Double, dCell As Double) As Int32
        'gets the cell offset of a coordinate value
        'parameters: original value, cellsize
        'uses modulo to decide on rounding up
        'return: new value
        Dim lOffset As Int32
        ' The sign is dropped, so -125 and 125 give the same offset. With 10-unit cells, 125 has
        ' remainder 5, which is not above half a cell, so the result is Floor(12.5) = 12.
        dReal = Math.Abs(dReal)
        ' Only a remainder above half a cell rounds up, so 127 with 10-unit cells has remainder 7
        ' and gives 13. dCell must be non-zero: dividing by zero yields a value CInt cannot
        ' convert, and nothing here catches the exception.
        If (dReal Mod dCell) > (dCell * 0.5) Then lOffset = CInt(Math.Floor(dReal / dCell)) + 1 Else lOffset = CInt(Math.Floor(dReal / dCell))
        Return lOffset

    End Function

    Public Function isNodata(dVal As Double, dNodata As Double) As Boolean
        'cross check if the pixel cell value is nodata val
        'parameters: value, nodata value
        'return: true/false
        Dim dComp, dRat As Double
        Dim tol As Double
        ' The tolerance of 1e-10 is absolute when either value is zero and relative otherwise.
        tol = 0.0000000001
        Try
            ' A ratio test would divide by zero or compare against zero, so zero values use the
            ' absolute difference instead. For example, 0 and 1e-11 count as equal.
            If dNodata = 0.0 Or dVal = 0.0 Then
                'do simple absolute check
                dRat = Math.Abs(dVal - dNodata)
                If dRat < tol Then Return True Else Return False
            Else
                'do a percent compare
                dComp = Math.Abs(dVal / dNodata)
                dRat = Math.Abs(1.0 - dComp)
                If dRat < tol Then Return True Else Return False
            End If
        Catch
            Return False
        End Try

    End Function

End Module
End Namespace
