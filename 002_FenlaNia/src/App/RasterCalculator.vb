' Runs cell-by-cell raster arithmetic and NoData filling over ArcObjects rasters, reading and
' writing in tiles of at most 1024 by 1024 cells. ETG_CalcRasters evaluates a parser expression
' over up to four rasters that must share A's grid and writes the results into a given dataset.
' ETG_CalcRastersA resamples the other inputs to A's cell size, intersects their extents and
' writes a new double-precision dataset. ETG_ReplaceNoDataValues fills A's NoData cells from
' raster B or from a constant. Each function gathers grid parameters, checks spatial references,
' acquires a raw-pixel cache, loops over blocks and cells, returns the cache and refreshes band
' statistics, and reports failure as False or Nothing after logging.
Imports FenlaNia
#Region "Imports"

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports muWrapper

#End Region

Namespace Global.App
Module RasterCalculator


#Region "Calculate 1 dimensional Raster Math With Numeric Values"

    ''' <summary>
    ''' Evaluates sExpression once per cell of raster A, with A and any of B, C and D that are given
    ''' bound to parser variables, and writes each result through the raw pixels of pRDS at the same
    ''' pixel position it was read from. Returns True only after every block is written and the
    ''' first band's statistics are refreshed. A grid mismatch, a missing pixel cache, a cancel or
    ''' any exception returns False after logging. bInt stores results and NoData as whole numbers,
    ''' and bSilent suppresses the progress dialog and with it the chance to cancel.
    ''' </summary>
    Function ETG_CalcRasters(ByVal pRA As IRaster, _
                             ByVal pRB As IRaster, _
                             ByVal pRC As IRaster, _
                             ByVal pRD As IRaster, _
                             ByVal pRDS As IRasterDataset, _
                             ByVal sExpression As String, _
                             Optional ByVal bInt As Boolean = False, _
                             Optional ByVal bSilent As Boolean = False) As Boolean

        Dim pSpatialRefA As ISpatialReference2 = Nothing
        Dim pSpatialRefB As ISpatialReference2 = Nothing
        Dim pSpatialRefC As ISpatialReference2 = Nothing
        Dim pSpatialRefD As ISpatialReference2 = Nothing
        Dim nPixelTypeA As rstPixelType
        Dim nPixelTypeB As rstPixelType
        Dim nPixelTypeC As rstPixelType
        Dim nPixelTypeD As rstPixelType
        Dim dNoDataA As Double
        Dim dNoDataB As Double
        Dim dNoDataC As Double
        Dim dNoDataD As Double
        Dim dCellSizeA As Double
        Dim dCellSizeB As Double
        Dim dCellSizeC As Double
        Dim dCellSizeD As Double
        Dim dXMinA As Double, dYMinA As Double
        Dim dXMinB As Double, dYMinB As Double
        Dim dXMinC As Double, dYMinC As Double
        Dim dXMinD As Double, dYMinD As Double
        Dim nWidthA As Integer
        Dim nHeightA As Integer
        Dim nWidthB As Integer
        Dim nHeightB As Integer
        Dim nWidthC As Integer
        Dim nHeightC As Integer
        Dim nWidthD As Integer
        Dim nHeightD As Integer
        Dim pEnvRA As IEnvelope = Nothing
        Dim pEnvRB As IEnvelope = Nothing
        Dim pEnvRC As IEnvelope = Nothing
        Dim pEnvRD As IEnvelope = Nothing
        Dim pPixelBlockA As IPixelBlock = Nothing
        Dim pPixelBlockB As IPixelBlock = Nothing
        Dim pPixelBlockC As IPixelBlock = Nothing
        Dim pPixelBlockD As IPixelBlock = Nothing
        Dim pDestPixelBlock As IPixelBlock3
        Dim pRBC As IRasterBandCollection
        Dim pSize As IPnt
        Dim pOrigin As IPnt
        Dim pWritePnt As IPnt
        Dim pDestCache2 As IRawPixels
        Dim pDestCoPoRa As IRasterProps
        Dim pDestUnk1 As stdole.IUnknown

        Dim ipProgDlg2 As IProgressDialog2 = Nothing
        Dim pProgDlgFact As IProgressDialogFactory
        Dim pTrackCancel As ITrackCancel = Nothing
        Dim pStepProg As IStepProgressor = Nothing
        Dim nTotalBlocks As Integer
        Dim bMoreBlocks As Boolean
        Dim pDestRaBa As IRasterBand
        Dim pRSA As IRasterStatistics
        Dim dValA As Double
        Dim dValB As Double
        Dim dValC As Double
        Dim dValD As Double
        Dim x As Integer
        Dim y As Integer
        Dim nX As Integer
        Dim nY As Integer
        Dim nBlockSizeX As Integer
        Dim nBlockSizeY As Integer
        Dim nBlockWidth As Integer
        Dim nBlockHeight As Integer

        Dim bRasterBExists As Boolean
        Dim bRasterCExists As Boolean
        Dim bRasterDExists As Boolean

        Dim bNotNoData As Boolean
        Dim bOK As Boolean

        ' Each ParserVariable is bound to a parser name through DefineVar further down. Assigning
        ' its Value later changes what the next evaluation sees, which is how per-cell pixel
        ' values reach the expression without parsing it again.
        Dim pParser As Parser
        Dim pVarA As New ParserVariable
        Dim pVarB As New ParserVariable
        Dim pVarC As New ParserVariable
        Dim pVarD As New ParserVariable

        Dim pValArray As System.Array
        Dim varNoData As Object
        ' Holds a step marker, not a count of cells. It is set to values such as 4, 51 or 72 as
        ' execution passes each stage, and the Catch block appends it to the logged caller text so
        ' that a failure can be placed within the function.
        Dim lNumCellsProcessed As Long = 1
        Dim lBlock As Long
        Dim sMessage As String = ""
        Dim sTitle As String = ""
        Dim sError As String = ""
        Dim sDetail As String = ""
        Dim dRes As Double

        ' The parser is created first, using the system decimal sign read just before it, and then
        ' raster A's grid parameters are read. A is the reference grid: every other input and the
        ' block layout are measured against A's cell size, origin, width and height.
        Try
            ' Look for decimal sign of current system
            Dim sDecimalSign As String = SpatialFunctions.ET_GetDecimalSign()
            ' Setup parser
            pParser = ExpressionEvaluator.ETG_InitParser(sDecimalSign)

            ' Get grid params from input raster A
            bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRA, _
                                              pSpatialRefA, _
                                              nPixelTypeA, _
                                              dNoDataA, _
                                              dCellSizeA, _
                                              dXMinA, dYMinA, _
                                              nWidthA, _
                                              nHeightA, _
                                              pEnvRA, 0)

            ' Failing to read A's parameters ends the call with False at once. At this point no
            ' cache has been acquired and no dialog has been shown.
            If Not bOK Then
                ETG_CalcRasters = False
                Exit Function
            End If

            ' Make sure that VarA is defined in parser
            pParser.DefineVar(StringTable.GetString(78301), pVarA)

            ' Set varA to value
            pVarA.Value = 1

            ' Read input raster B and its params if it was specified
            If Not pRB Is Nothing Then
                ' B is accepted only if its spatial reference matches A's and its cell size,
                ' minimum X and Y, column count and row count equal A's. The tests are exact
                ' Double comparisons, so an origin that differs from A's in any digit is refused.
                bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRB, _
                                                  pSpatialRefB, _
                                                  nPixelTypeB, _
                                                  dNoDataB, _
                                                  dCellSizeB, _
                                                  dXMinB, dYMinB, _
                                                  nWidthB, _
                                                  nHeightB, _
                                                  pEnvRB, 0)

                ' Check if spatial references are the same
                If Not SpatialFunctions.ET_CompareSrefs(pSpatialRefA, pSpatialRefB) Then
                    sError = StringTable.GetString(78304)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRasters = False
                    Exit Function
                End If

                ' For example, an A of 400 by 300 cells of size 30 and a B that matches in every
                ' respect except for 401 columns fails this test. The mismatch text is logged and
                ' the function returns False.
                If dCellSizeA <> dCellSizeB _
                    Or dXMinA <> dXMinB _
                    Or dYMinA <> dYMinB _
                    Or nWidthA <> nWidthB _
                    Or nHeightA <> nHeightB Then

                    sError = StringTable.GetString(78448)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRasters = False
                    Exit Function
                End If

                ' Set flag 
                bRasterBExists = True

                ' Make sure that VarB is defined in parser
                pParser.DefineVar(StringTable.GetString(78565), pVarB)
                ' Setting 1 gives the variable a defined value for the trial evaluation after
                ' SetExpr. The cell loop replaces it with real pixel values later.
                pVarB.Value = 1

            Else
                ' Set flag 
                bRasterBExists = False

            End If

            ' Read input raster C and its params if it was specified
            If Not pRC Is Nothing Then
                ' C goes through the same spatial-reference and exact-grid tests as B. Each test
                ' compares C with A and not with B, so A stays the single reference grid.
                bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRC, _
                                                  pSpatialRefC, _
                                                  nPixelTypeC, _
                                                  dNoDataC, _
                                                  dCellSizeC, _
                                                  dXMinC, dYMinC, _
                                                  nWidthC, _
                                                  nHeightC, _
                                                  pEnvRC, 0)
                ' Check if spatial references are the same
                If Not SpatialFunctions.ET_CompareSrefs(pSpatialRefA, pSpatialRefC) Then
                    sError = StringTable.GetString(78304)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRasters = False
                    Exit Function
                End If

                If dCellSizeA <> dCellSizeC _
                    Or dXMinA <> dXMinC _
                    Or dYMinA <> dYMinC _
                    Or nWidthA <> nWidthC _
                    Or nHeightA <> nHeightC Then

                    sError = StringTable.GetString(78448)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRasters = False
                    Exit Function
                End If

                ' Set flag 
                bRasterCExists = True
                ' Make sure that VarC is defined in parser
                pParser.DefineVar(StringTable.GetString(78568), pVarC)
                ' The placeholder value 1 serves the trial evaluation only, as it does for A and
                ' B.
                pVarC.Value = 1
            Else
                ' Set flag 
                bRasterCExists = False
            End If

            ' Read input raster D
            If Not pRD Is Nothing Then
                ' D is checked against A in the same way as B and C before its variable is bound.
                bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRD, _
                                                  pSpatialRefD, _
                                                  nPixelTypeD, _
                                                  dNoDataD, _
                                                  dCellSizeD, _
                                                  dXMinD, dYMinD, _
                                                  nWidthD, _
                                                  nHeightD, _
                                                  pEnvRD, 0)
                ' Check if spatial references are the same
                If Not SpatialFunctions.ET_CompareSrefs(pSpatialRefA, pSpatialRefD) Then
                    sError = StringTable.GetString(78304)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRasters = False
                    Exit Function
                End If

                If dCellSizeA <> dCellSizeD _
                    Or dXMinA <> dXMinD _
                    Or dYMinA <> dYMinD _
                    Or nWidthA <> nWidthD _
                    Or nHeightA <> nHeightD Then

                    sError = StringTable.GetString(78448)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRasters = False
                    Exit Function
                End If

                ' Make sure that VarD is defined in parser
                bRasterDExists = True
                ' D's parser name is bound only after both tests pass. When pRD is Nothing, the
                ' name is never defined in this parser.
                pParser.DefineVar(StringTable.GetString(78571), pVarD)
                pVarD.Value = 1
            Else
                ' Set flag 
                bRasterDExists = False
            End If

            ' Set expression for parser
            pParser.SetExpr(LCase(sExpression))

            ' Evaluate function
            Dim dfValue_eval As Double
            ' The expression is lowercased and set just before this call. Evaluating it once with
            ' every bound variable at 1 runs it before the destination cache is touched, so an
            ' exception raised by the parser reaches the Catch block while the step marker is
            ' still 1.
            dfValue_eval = pParser.Eval()
            Dim sValue As String = dfValue_eval.ToString()

            ' Access destination raster
            pDestCache2 = RasterHelpers.ETG_GetRawPixels(pRDS, 0)
            ' If ETG_GetRawPixels yields nothing for pRDS, the error is logged and False is
            ' returned before any cache is acquired.
            If pDestCache2 Is Nothing Then
                sError = StringTable.GetString(78574)
                sTitle = StringTable.GetString(78417)
                bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                ETG_CalcRasters = False
                Exit Function
            End If

            ' AcquireCache and the ReturnCache(pDestUnk1) call after the block loop form a pair
            ' around all block writes. The object it returns is kept until that point. The same
            ' IRawPixels object is cast to IRasterProps so that the output NoData value can be set
            ' on it.
            pDestUnk1 = CType(pDestCache2.AcquireCache(), stdole.IUnknown)
            pDestCoPoRa = CType(pDestCache2, IRasterProps)

            ' Set raster properties
            lNumCellsProcessed = 2

            ' Only the inputs that were given are compared with A. When a type differs, NoData is
            ' stored as a Single taken from A.
            If (bRasterBExists AndAlso nPixelTypeA <> nPixelTypeB) _
                Or (bRasterCExists AndAlso nPixelTypeA <> nPixelTypeC) _
                Or (bRasterCExists AndAlso nPixelTypeA <> nPixelTypeC) _
                Or (bRasterDExists AndAlso nPixelTypeA <> nPixelTypeD) Then
                varNoData = CSng(dNoDataA)
            Else
                ' When the types match, bInt forces -32768 as NoData and records PT_SHORT as A's
                ' type. Without bInt, a float A keeps its NoData as a Single and every other type
                ' has it converted with CLng; for example, a NoData of -9999.0 on a PT_LONG A
                ' becomes the Long -9999.
                If bInt Then
                    varNoData = -32768
                    nPixelTypeA = rstPixelType.PT_SHORT
                Else
                    Select Case nPixelTypeA
                        Case rstPixelType.PT_FLOAT
                            varNoData = CSng(dNoDataA)
                        Case Else
                            varNoData = CLng(dNoDataA)
                    End Select
                End If

            End If

            lNumCellsProcessed = 3
            ' The NoData value is declared before any block is written, so the value later written
            ' into NoData cells is the same one the output declares as NoData.
            pDestCoPoRa.NoDataValue = varNoData ' get nodata value from source raster

            lNumCellsProcessed = 31
            ' Create blocks
            pWritePnt = New Pnt
            ' Blocks are 1024 by 1024 cells. Here pSize keeps that full size for every input read
            ' and every destination block, and only the cell loops are cut short at A's right and
            ' bottom edges.
            nBlockWidth = 1024
            nBlockHeight = 1024

            lNumCellsProcessed = 32
            ' Set block size
            pSize = New Pnt
            pSize.X = nBlockWidth
            pSize.Y = nBlockHeight

            lNumCellsProcessed = 33
            ' Each factor counts blocks along one axis. With nWidthA 2500, 2500 / 1024 + 0.49 =
            ' 2.93 rounds to 3. With nHeightA 1000, 0.98 + 0.49 = 1.47 rounds to 1. The progress
            ' range is therefore 3.
            nTotalBlocks = CInt(Math.Round(nWidthA / nBlockWidth + 0.49) * Math.Round(nHeightA / nBlockHeight + 0.49))

            ' Lets pending window messages be handled before the progress dialog is created and
            ' the long block loop starts.
            System.Windows.Forms.Application.DoEvents()

            ' A cancel tracker and a spiral progress dialog exist only when bSilent is False. In
            ' silent mode pTrackCancel, ipProgDlg2 and pStepProg stay Nothing, and every use of
            ' them below sits behind a bSilent test.
            If Not bSilent Then
                pTrackCancel = New CancelTracker
                ' CheckTime limits how often Continue actually looks for a cancel request, so
                ' polling once per block stays cheap.
                pTrackCancel.CheckTime = 10

                pProgDlgFact = New ProgressDialogFactory
                ipProgDlg2 = CType(pProgDlgFact.Create(pTrackCancel, 0), IProgressDialog2)
                With ipProgDlg2
                    .CancelEnabled = True
                    .Description = StringTable.GetString(78609)
                    .Title = StringTable.GetString(78638)
                    .Animation = esriProgressAnimationTypes.esriProgressSpiral
                End With

                ' bOK is reset here because it becomes the cancel flag. Continue overwrites it for
                ' each block, and its value after the loops decides whether the run is treated as
                ' cancelled.
                bOK = True
                pStepProg = CType(ipProgDlg2, IStepProgressor) 'QI
                With pStepProg
                    .MinRange = 0
                    ' The progressor runs from 0 to the block estimate in steps of one and is
                    ' stepped once for each block visited.
                    .MaxRange = nTotalBlocks
                    .StepValue = 1
                End With

            End If

            ' Iterate through each block
            lNumCellsProcessed = 4
            ' lBlock only feeds the progress message. It goes up once after each block and once
            ' more after each row of blocks.
            lBlock = 0

            ' Blocks are visited row by row, starting at pixel (0, 0), with x and y as pixel
            ' offsets into A that grow by one block at a time. For example, a grid of 2500 by 1000
            ' cells gives x = 0, 1024 and 2048 at y = 0, and no further rows.
            For y = 0 To nHeightA - 1 Step nBlockHeight
                For x = 0 To nWidthA - 1 Step nBlockWidth
                    If Not bSilent Then
                        ' The message is the block number followed by the total, joined by two
                        ' texts from the string table.
                        pStepProg.Message = CStr(lBlock) & StringTable.GetString(78679) & CStr(nTotalBlocks) & StringTable.GetString(78688) 'block# of count blocks
                        ' Continue is polled before each block is processed. When it returns False
                        ' the inner loop is left for this row of blocks, and a False bOK after the
                        ' loops reports the cancel.
                        bOK = pTrackCancel.Continue()
                        pStepProg.Step()
                        If Not bOK Then
                            Exit For
                        End If
                    End If

                    ' For edge blocks the cell loops cover only the pixels left inside A. With
                    ' nWidthA 2500, the block at x 2048 covers 2500 - 2048 = 452 columns, while
                    ' the blocks before it cover 1024.
                    If (nWidthA - x) < nBlockWidth Then
                        nBlockSizeX = nWidthA - x
                    Else : nBlockSizeX = nBlockWidth
                    End If

                    If (nHeightA - y) < nBlockHeight Then
                        nBlockSizeY = nHeightA - y
                    Else : nBlockSizeY = nBlockHeight
                    End If

                    lNumCellsProcessed = 41
                    ' A new destination pixel block is created for each block, and its first plane
                    ' is taken as pValArray. Cells are written into this array, which is stored
                    ' back into the block only just before the write.
                    pDestPixelBlock = CType(pDestCache2.CreatePixelBlock(pSize), IPixelBlock3)
                    pValArray = CType(pDestPixelBlock.PixelData(0), System.Array) 'get an array to write with the complete size

                    pOrigin = New Pnt
                    ' pOrigin is the block's top-left pixel in A. Since B, C and D were required
                    ' to share A's grid, the same pixel coordinate reads the same map location
                    ' from each of them.
                    pOrigin.SetCoords(x, y)

                    ' Each input gets its own pixel block of pSize, filled by Read from pOrigin.
                    ' Blocks for B, C and D are made only for the inputs that passed the grid
                    ' tests.
                    pPixelBlockA = pRA.CreatePixelBlock(pSize)
                    pRA.Read(pOrigin, pPixelBlockA)

                    If bRasterBExists Then
                        pPixelBlockB = pRB.CreatePixelBlock(pSize)
                        pRB.Read(pOrigin, pPixelBlockB)
                    End If

                    If bRasterCExists Then
                        pPixelBlockC = pRC.CreatePixelBlock(pSize)
                        pRC.Read(pOrigin, pPixelBlockC)
                    End If

                    If bRasterDExists Then
                        pPixelBlockD = pRD.CreatePixelBlock(pSize)
                        pRD.Read(pOrigin, pPixelBlockD)
                    End If

                    lNumCellsProcessed = 5
                    ' Iterate through each pixel of block
                    For nY = 0 To nBlockSizeY - 1
                        ' nX is the column and nY the row inside the block. pValArray is indexed
                        ' as (column, row), as ArcObjects pixel arrays are.
                        For nX = 0 To nBlockSizeX - 1
                            lNumCellsProcessed = 51

                            ' Read data from pixel block A
                            dValA = RasterHelpers.ETG_GetPBVal(dNoDataA, pPixelBlockA, 0, nX, nY)
                            lNumCellsProcessed = 52

                            ' A NoData cell in A gets the output NoData value and clears
                            ' bNotNoData. That skips the reads of B, C and D and the expression
                            ' for this cell. Under bInt the value goes into the array as a Long,
                            ' otherwise as a Double.
                            If GridUtilities.isNodata(dValA, dNoDataA) Then
                                If bInt Then
                                    pValArray.SetValue(CLng(varNoData), nX, nY)
                                Else
                                    pValArray.SetValue(CDbl(varNoData), nX, nY)
                                End If
                                bNotNoData = False
                            Else
                                bNotNoData = True
                                lNumCellsProcessed = 53
                                ' Only a valid A value is copied into the parser variable. On a
                                ' NoData cell the variable keeps the previous cell's value, but
                                ' the expression is not evaluated then.
                                pVarA.Value = dValA
                            End If

                            ' Read data from pixel block B
                            lNumCellsProcessed = 54
                            ' B is read only when A was valid. Example: A holds 12.5 and B holds
                            ' its own NoData value. The cell receives the output NoData value,
                            ' bNotNoData becomes False, and C, D and the expression are skipped.
                            If bNotNoData AndAlso bRasterBExists Then
                                dValB = RasterHelpers.ETG_GetPBVal(dNoDataB, pPixelBlockB, 0, nX, nY)

                                If GridUtilities.isNodata(dValB, dNoDataB) Then
                                    If bInt Then
                                        pValArray.SetValue(CLng(varNoData), nX, nY)
                                    Else
                                        pValArray.SetValue(CDbl(varNoData), nX, nY)
                                    End If
                                    bNotNoData = False
                                Else
                                    bNotNoData = True
                                    pVarB.Value = dValB
                                End If

                            End If

                            ' Read data from pixel block C
                            If bNotNoData Then
                                ' C and D follow the same pattern, each guarded by bNotNoData. A
                                ' cell reaches the expression only after every input that was
                                ' given has produced a non-NoData value, so each bound variable
                                ' then holds this cell's value.
                                If bRasterCExists Then
                                    dValC = RasterHelpers.ETG_GetPBVal(dNoDataC, pPixelBlockC, 0, nX, nY)
                                    If GridUtilities.isNodata(dValC, dNoDataC) Then
                                        If bInt Then
                                            pValArray.SetValue(CLng(varNoData), nX, nY)
                                        Else
                                            pValArray.SetValue(CDbl(varNoData), nX, nY)
                                        End If
                                        bNotNoData = False
                                    Else
                                        bNotNoData = True
                                        pVarC.Value = dValC
                                    End If
                                End If
                            End If

                            ' Read data from pixel block D
                            If bNotNoData Then
                                If bRasterDExists Then
                                    dValD = RasterHelpers.ETG_GetPBVal(dNoDataD, pPixelBlockD, 0, nX, nY)
                                    If GridUtilities.isNodata(dValD, dNoDataD) Then
                                        If bInt Then
                                            pValArray.SetValue(CLng(varNoData), nX, nY)
                                        Else
                                            pValArray.SetValue(CDbl(varNoData), nX, nY)
                                        End If
                                        bNotNoData = False
                                    Else
                                        bNotNoData = True
                                        pVarD.Value = dValD
                                    End If
                                End If
                            End If

                            ' Check if NoData values are found, otherwise, set output value
                            lNumCellsProcessed = 7

                            ' The expression is evaluated with the variables just set. The helper
                            ' is also given A's NoData value and the message, title, error and
                            ' detail strings, and the same strings are shared by every cell.
                            If bNotNoData Then
                                lNumCellsProcessed = 71
                                dRes = ExpressionEvaluator.ETG_GetResultOfExpression(pParser, dNoDataA, sMessage, sTitle, sError, sDetail)
                                lNumCellsProcessed = 72

                                ' Under bInt the result is stored through CLng, which rounds to
                                ' the nearest whole number and sends halves to the even neighbour,
                                ' so 7.5 becomes 8 and 6.5 becomes 6. A result outside the Long
                                ' range raises an overflow, which ends the run through the Catch
                                ' block. Otherwise the result is stored as a Double.
                                If bInt Then
                                    pValArray.SetValue(CLng(dRes), nX, nY)
                                Else
                                    pValArray.SetValue(Convert.ToDouble(dRes), nX, nY)
                                End If
                                lNumCellsProcessed = 74
                            End If
                        Next
                    Next

                    ' Use offset when writing pixel data
                    pWritePnt.X = x
                    ' The write position is the block's top-left pixel, the same (x, y) used to
                    ' read the inputs. Each output cell therefore lands at the position of the
                    ' input cells it was computed from.
                    pWritePnt.Y = y

                    ' First save your pixeldata to the pixel block, then write your
                    ' pixelblock to the output raster.  If you don't save your data
                    ' you have to fill your pixel block with original values before
                    ' writing
                    pDestPixelBlock.PixelData(0) = pValArray
                    ' Write copies the block into the raster through the acquired cache. Both
                    ' references are then dropped so that the next block gets a new block and a
                    ' new array.
                    pDestCache2.Write(pWritePnt, CType(pDestPixelBlock, IPixelBlock))

                    pValArray = Nothing
                    pDestPixelBlock = Nothing

                    ' Update progressor
                    lBlock = lBlock + 1

                Next
                'When last block has been reached reset to full size
                bMoreBlocks = False
                ' After each row of blocks, pSize.X returns to the full block width. When fewer
                ' than nBlockHeight rows of A remain from the row start y, pSize.Y shrinks to that
                ' count and a destination block of the new size is created. With nHeightA 2500
                ' this happens only after the row at y 2048, where 2500 - 2048 = 452.
                If pSize.X <> nBlockWidth Then
                    pSize.X = nBlockWidth
                    bMoreBlocks = True
                End If

                If (nHeightA - y) < nBlockHeight Then
                    pSize.Y = nHeightA - y
                    bMoreBlocks = True
                End If

                If bMoreBlocks Then
                    pDestPixelBlock = CType(pDestCache2.CreatePixelBlock(pSize), IPixelBlock3)
                    pValArray = CType(pDestPixelBlock.PixelDataByRef(0), System.Array) 'reduce main array to the smaller sized array for the remaining blocks
                End If
                lBlock = lBlock + 1
            Next

            ' The dialog is hidden before the cancel check. A cancelled run logs the cancel text
            ' and returns False before the statistics step.
            If Not bSilent Then
                ipProgDlg2.HideDialog()
                If Not bOK Then 'Cancel pressed?
                    sError = StringTable.GetString(78709)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRasters = False
                    Exit Function
                End If
            End If

            ' ReturnCache hands back the cache taken by AcquireCache. It follows the last Write
            ' and comes before the dataset is finalized and its statistics are read.
            pDestCache2.ReturnCache(pDestUnk1)

            ' Calculating statistics
            Dim pGenFR As ETS30_100.STE_GenFR
            ' The shared GeneratorForm held by WindowInterop is created on first use, and its
            ' ETS_Finalize2 is then run on the destination dataset.
            pGenFR = WindowInterop.GeneratorForm
            If pGenFR Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
            bOK = WindowInterop.GeneratorForm.ETS_Finalize2(CType(pRDS, IRasterDataset2))

            pRBC = CType(pRDS, IRasterBandCollection)
            pDestRaBa = pRBC.Item(0)

            ' The first band's statistics are used if they exist. If the band has none, statistics
            ' and a histogram are computed first. Recalculate is called in both cases.
            pRSA = pDestRaBa.Statistics
            If pRSA Is Nothing Then
                pDestRaBa.ComputeStatsAndHist()
                pRSA = pDestRaBa.Statistics
            End If
            pRSA.Recalculate()

            ' Return True
            ETG_CalcRasters = True

        Catch ex As Exception
            ' Any exception hides the progress dialog, if one was made, and logs the VB error
            ' description. The caller text ends in the step marker; for example, a failure while
            ' the expression is evaluated inside the cell loop is logged with 71.
            If Not bSilent AndAlso Not ipProgDlg2 Is Nothing Then
                ipProgDlg2.HideDialog()
            End If
            Dim oErr As ErrObject = Err()
            Dim sErrDescription As String = oErr.Description
            Dim sCaller As String = StringTable.GetString(78738) & CStr(lNumCellsProcessed)
            Dim bLogged As Boolean = LogFile.ET_WriteLogEntry(sErrDescription, sCaller, False)
            oErr.Description = sErrDescription
            ETG_CalcRasters = False
        Finally
            ' Finally runs on every exit path, including the early Exit Function returns inside
            ' the Try, and drops the COM references held here.
            pValArray = Nothing
            pSpatialRefA = Nothing
            pDestPixelBlock = Nothing
            pPixelBlockA = Nothing
            pPixelBlockB = Nothing
            pDestUnk1 = Nothing
            pDestCache2 = Nothing
            pRBC = Nothing
            pDestRaBa = Nothing
            pRSA = Nothing
            pDestCoPoRa = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Works like ETG_CalcRasters, but the inputs may differ in cell size and extent. B, C and D
    ''' are resampled to A's cell size when needed. The output covers only the intersection of all
    ''' input envelopes and is written into a new PT_DOUBLE dataset built from sDir, sName and
    ''' sFormat. An extra parser variable carries A's NoData value, and a result equal to A's NoData
    ''' becomes output NoData. Returns the new dataset, or Nothing after logging on any failure or
    ''' cancel.
    ''' </summary>
    Function ETG_CalcRastersA(ByVal sDir As String, _
                              ByVal sName As String, _
                              ByVal sFormat As String, _
                              ByVal pRA As IRaster, _
                              ByVal pRB As IRaster, _
                              ByVal pRC As IRaster, _
                              ByVal pRD As IRaster, _
                              ByVal sExpression As String, _
                              Optional ByVal bPerm As Boolean = False, _
                              Optional ByVal bInt As Boolean = False, _
                              Optional ByVal bSilent As Boolean = False) As IRasterDataset2

        Dim pSpatialRefA As ISpatialReference2 = Nothing
        Dim pSpatialRefB As ISpatialReference2 = Nothing
        Dim pSpatialRefC As ISpatialReference2 = Nothing
        Dim pSpatialRefD As ISpatialReference2 = Nothing
        Dim nPixelTypeA As rstPixelType
        Dim nPixelTypeB As rstPixelType
        Dim nPixelTypeC As rstPixelType
        Dim nPixelTypeD As rstPixelType
        Dim dNoDataA As Double
        Dim dNoDataB As Double
        Dim dNoDataC As Double
        Dim dNoDataD As Double
        Dim dCellSizeA As Double
        Dim dCellSizeB As Double
        Dim dCellSizeC As Double
        Dim dCellSizeD As Double
        Dim dXMinA As Double, dYMinA As Double
        Dim dXMinB As Double, dYMinB As Double
        Dim dXMinC As Double, dYMinC As Double
        Dim dXMinD As Double, dYMinD As Double
        Dim dXMinOut As Double, dYMinOut As Double
        Dim nWidthA As Integer
        Dim nHeightA As Integer
        Dim nWidthB As Integer
        Dim nHeightB As Integer
        Dim nWidthC As Integer
        Dim nHeightC As Integer
        Dim nWidthD As Integer
        Dim nHeightD As Integer
        Dim nWidthOut As Integer
        Dim nHeightOut As Integer
        Dim pSize As IPnt
        Dim pDestCache2 As IRawPixels
        Dim pDestCoPoRa As IRasterProps
        Dim pDestUnk1 As stdole.IUnknown

        Dim ipProgDlg2 As IProgressDialog2 = Nothing
        Dim pProgDlgFact As IProgressDialogFactory
        Dim pTrackCancel As ITrackCancel = Nothing
        Dim pStepProg As IStepProgressor = Nothing
        Dim nTotalBlocks As Integer
        Dim pCloneRaDS As IRasterDataset2
        Dim pDestRaBa As IRasterBand
        Dim pRasterStats As IRasterStatistics
        Dim dValA As Double
        Dim dValB As Double
        Dim dValC As Double
        Dim dValD As Double
        Dim x As Integer
        Dim y As Integer
        Dim nX As Integer
        Dim nY As Integer
        Dim nBlockSizeX As Integer
        Dim nBlockSizeY As Integer
        Dim nBlockWidth As Integer
        Dim nBlockHeight As Integer

        Dim bRasterBExists As Boolean
        Dim bRasterCExists As Boolean
        Dim bRasterDExists As Boolean

        Dim bNotNoData As Boolean
        Dim bMoreBlocks As Boolean
        Dim bOK As Boolean

        Dim pParser As Parser
        Dim pVarA As New ParserVariable
        Dim pVarB As New ParserVariable
        Dim pVarC As New ParserVariable
        Dim pVarD As New ParserVariable
        Dim pVarE As New ParserVariable

        Dim pValArray As System.Array
        Dim varNoData As Object
        Dim lNumCellsProcessed As Long = 1
        Dim lBlock As Long
        Dim sMessage As String = ""
        Dim sTitle As String = ""
        Dim sError As String = ""
        Dim sDetail As String = ""
        Dim dRes As Double
        Dim pPnt As ESRI.ArcGIS.Geometry.IPoint
        Dim pMultiBand As IRasterBandCollection
        Dim pEnvRA As IEnvelope = Nothing
        Dim pEnvRB As IEnvelope = Nothing
        Dim pEnvRC As IEnvelope = Nothing
        Dim pEnvRD As IEnvelope = Nothing
        Dim pEnvRE As IEnvelope
        Dim pRDSC As IRasterDataset2
        Dim dLLX As Double
        Dim dLLY As Double
        ' These offsets lead from the common lower-left corner to each input's own pixel grid. The
        ' row offsets are later turned from bottom-up counts into top-down row indices.
        Dim nOffsetXA As Integer
        Dim nOffsetXB As Integer
        Dim nOffsetXC As Integer
        Dim nOffsetXD As Integer
        Dim nOffsetYA As Integer
        Dim nOffsetYB As Integer
        Dim nOffsetYC As Integer
        Dim nOffsetYD As Integer
        Dim pOPoint As IPnt
        Dim pOBlock As IPixelBlock3
        Dim pIPoint As IPnt
        Dim pIPoint2 As IPnt
        Dim pIPoint3 As IPnt
        Dim pIPoint4 As IPnt
        Dim pInputBlock As IPixelBlock = Nothing
        Dim pInputBlock2 As IPixelBlock = Nothing
        Dim pInputBlock3 As IPixelBlock = Nothing
        Dim pInputBlock4 As IPixelBlock = Nothing

        Try
            ' Look for decimal sign of current system
            Dim sDecimalSign As String = SpatialFunctions.ET_GetDecimalSign()
            ' Setup parser
            pParser = ExpressionEvaluator.ETG_InitParser(sDecimalSign)

            ' Get grid params from input raster A
            bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRA, _
                                              pSpatialRefA, _
                                              nPixelTypeA, _
                                              dNoDataA, _
                                              dCellSizeA, _
                                              dXMinA, dYMinA, _
                                              nWidthA, _
                                              nHeightA, _
                                              pEnvRA, 0)
            ' A failure to read A's parameters returns Nothing before any dataset exists.
            If Not bOK Then
                ETG_CalcRastersA = Nothing
                Exit Function
            End If

            ' Make sure that VarA is defined in parser
            pParser.DefineVar(StringTable.GetString(78301), pVarA)
            ' pVarE is bound under its own parser name and set once to A's NoData value, so an
            ' expression can refer to that value directly. It keeps this value for the whole run.
            pParser.DefineVar(StringTable.GetString(78775), pVarE)
            pVarE.Value = dNoDataA

            ' Set varA to value
            pVarA.Value = 1

            ' var A is always there and will define the first Envelope
            pEnvRE = pEnvRA

            ' Read input raster B and its params if it was specified - resampling might be needed 
            If Not pRB Is Nothing Then
                bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRB, _
                                                  pSpatialRefB, _
                                                  nPixelTypeB, _
                                                  dNoDataB, _
                                                  dCellSizeB, _
                                                  dXMinB, dYMinB, _
                                                  nWidthB, _
                                                  nHeightB, _
                                                  pEnvRB, 0)

                ' Check if spatial references are the same
                If Not SpatialFunctions.ET_CompareSrefs(pSpatialRefA, pSpatialRefB) Then
                    sError = StringTable.GetString(78304)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If

                ' When B's cell size differs from A's, B is replaced by a full raster over a copy
                ' resampled to A's cell size, and its grid parameters are read again. Later
                ' offsets and reads therefore all use A's cell size. Only the cell size is matched
                ' here; any difference in origin or extent is handled by the intersection and the
                ' offsets below. A failed resample is logged and returns Nothing.
                If dCellSizeA <> dCellSizeB Then
                    pRDSC = RasterHelpers.ETG_ResampleRaster(pRB, dCellSizeA)
                    If pRDSC Is Nothing Then
                        sError = StringTable.GetString(78788)
                        sTitle = StringTable.GetString(78417)
                        bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                        ETG_CalcRastersA = Nothing
                        Exit Function
                    End If
                    ' pRB is passed ByVal, so replacing it affects only this call's reads and not
                    ' the caller's variable.
                    pRB = pRDSC.CreateFullRaster
                    bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRB, _
                                                      pSpatialRefB, _
                                                      nPixelTypeB, _
                                                      dNoDataB, _
                                                      dCellSizeB, _
                                                      dXMinB, dYMinB, _
                                                      nWidthB, _
                                                      nHeightB, _
                                                      pEnvRB, 0)

                End If
                bRasterBExists = True ' Set flag 
                ' Make sure that VarB is defined in parser
                pParser.DefineVar(StringTable.GetString(78565), pVarB)
                pVarB.Value = 1

                ' if dataset B is present Intersect B with A
                pEnvRE.Intersect(pEnvRB)

                ' pEnvRE was assigned pEnvRA without a copy, so both names refer to one envelope
                ' object, and each Intersect narrows that object in place. An empty result means B
                ' shares no area with A, and the run stops with Nothing.
                If pEnvRE.IsEmpty Then
                    sError = StringTable.GetString(78845)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If

            Else
                bRasterBExists = False ' Set flag

            End If

            ' Read input raster C and its params if it was specified - resampling might be needed
            If Not pRC Is Nothing Then
                bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRC, _
                                                  pSpatialRefC, _
                                                  nPixelTypeC, _
                                                  dNoDataC, _
                                                  dCellSizeC, _
                                                  dXMinC, dYMinC, _
                                                  nWidthC, _
                                                  nHeightC, _
                                                  pEnvRC, 0)
                ' Check if spatial references are the same
                If Not SpatialFunctions.ET_CompareSrefs(pSpatialRefA, pSpatialRefC) Then
                    sError = StringTable.GetString(78304)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
                ' C is resampled to A's cell size under the same rule as B, with its own error
                ' text if the resample fails.
                If dCellSizeA <> dCellSizeC Then
                    pRDSC = RasterHelpers.ETG_ResampleRaster(pRC, dCellSizeA)
                    If pRDSC Is Nothing Then
                        sError = StringTable.GetString(78916)
                        sTitle = StringTable.GetString(78417)
                        bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                        ETG_CalcRastersA = Nothing
                        Exit Function
                    End If
                    pRC = pRDSC.CreateFullRaster

                    bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRC, _
                                                      pSpatialRefC, _
                                                      nPixelTypeC, _
                                                      dNoDataC, _
                                                      dCellSizeC, _
                                                      dXMinC, dYMinC, _
                                                      nWidthC, _
                                                      nHeightC, _
                                                      pEnvRC, 0)
                End If

                bRasterCExists = True
                ' Make sure that VarC is defined in parser
                pParser.DefineVar(StringTable.GetString(78568), pVarC)
                pVarC.Value = 1

                ' if dataset C is present Intersect C with A and B
                pEnvRE.Intersect(pEnvRC)
                ' C's envelope is intersected with the area already common to A and B, so an empty
                ' result here can also mean that C misses only B's part of the area.
                If pEnvRE.IsEmpty Then
                    sError = StringTable.GetString(78845)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
            Else
                bRasterCExists = False ' Set flag 
            End If

            ' Read input raster D
            If Not pRD Is Nothing Then
                bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRD, _
                                                  pSpatialRefD, _
                                                  nPixelTypeD, _
                                                  dNoDataD, _
                                                  dCellSizeD, _
                                                  dXMinD, dYMinD, _
                                                  nWidthD, _
                                                  nHeightD, _
                                                  pEnvRD, 0)
                ' Check if spatial references are the same
                If Not SpatialFunctions.ET_CompareSrefs(pSpatialRefA, pSpatialRefD) Then
                    sError = StringTable.GetString(78304)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
                ' D is resampled to A's cell size in the same way as B and C.
                If dCellSizeA <> dCellSizeD Then
                    pRDSC = RasterHelpers.ETG_ResampleRaster(pRD, dCellSizeA)
                    If pRDSC Is Nothing Then
                        sError = StringTable.GetString(78973)
                        sTitle = StringTable.GetString(78417)
                        bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                        ETG_CalcRastersA = Nothing
                        Exit Function
                    End If
                    pRD = pRDSC.CreateFullRaster
                    bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRD, _
                                                      pSpatialRefD, _
                                                      nPixelTypeD, _
                                                      dNoDataD, _
                                                      dCellSizeD, _
                                                      dXMinD, dYMinD, _
                                                      nWidthD, _
                                                      nHeightD, _
                                                      pEnvRD, 0)
                End If

                bRasterDExists = True ' Set flag 
                ' Make sure that VarD is defined in parser
                pParser.DefineVar(StringTable.GetString(78571), pVarD)
                pVarD.Value = 1

                ' if dataset D is present Intersect with A, B and C
                pEnvRE.Intersect(pEnvRD)
                ' After this intersection, pEnvRE is the area covered by every input that was
                ' given, or A's full envelope when only A was passed.
                If pEnvRE.IsEmpty Then
                    sError = StringTable.GetString(78845)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
            Else
                bRasterDExists = False ' Set flag 
            End If

            ' all raster envelopes have been intersected
            dLLX = pEnvRE.LowerLeft.X
            ' The lower-left corner of the final intersection becomes the origin of the output
            ' raster and the point from which every input offset is measured.
            dLLY = pEnvRE.LowerLeft.Y

            'Compute the cell offsets of the inputs to the processing extent
            nOffsetXA = GridUtilities.ETG_GetOffset(dXMinA - dLLX, dCellSizeA)
            ' ETG_GetOffset turns the map distance between an input's minimum corner and the
            ' common lower-left into a cell count at A's cell size. The resampled inputs are
            ' measured with A's cell size as well.
            nOffsetYA = GridUtilities.ETG_GetOffset(dYMinA - dLLY, dCellSizeA)

            If bRasterBExists Then
                nOffsetXB = GridUtilities.ETG_GetOffset(dXMinB - dLLX, dCellSizeA)
                nOffsetYB = GridUtilities.ETG_GetOffset(dYMinB - dLLY, dCellSizeA)
            End If

            If bRasterCExists Then
                nOffsetXC = GridUtilities.ETG_GetOffset(dXMinC - dLLX, dCellSizeA)
                nOffsetYC = GridUtilities.ETG_GetOffset(dYMinC - dLLY, dCellSizeA)
            End If

            If bRasterDExists Then
                nOffsetXD = GridUtilities.ETG_GetOffset(dXMinD - dLLX, dCellSizeA)
                nOffsetYD = GridUtilities.ETG_GetOffset(dYMinD - dLLY, dCellSizeA)
            End If

            ' The output origin, column count and row count are derived from the common envelope
            ' at A's cell size. nWidthOut and nHeightOut size both the new dataset and the block
            ' loops.
            bOK = GridUtilities.ETG_GetGridParamsFromEnvelope(pEnvRE, _
                                               dCellSizeA, _
                                               dXMinOut, dYMinOut, nWidthOut, nHeightOut)

            ' Pixel rows count down from the top while map Y counts up, so the bottom offset is
            ' turned into the top row to read. If A is 100 rows high, the bottom offset is 10 and
            ' the output is 60 rows high, reading starts at row 100 - 10 - 60 = 30.
            nOffsetYA = nHeightA - nOffsetYA - nHeightOut

            If bRasterBExists Then
                nOffsetYB = nHeightB - nOffsetYB - nHeightOut
            End If

            If bRasterCExists Then
                nOffsetYC = nHeightC - nOffsetYC - nHeightOut
            End If

            If bRasterDExists Then
                nOffsetYD = nHeightD - nOffsetYD - nHeightOut
            End If

            ' Use the origin of the intersected Envelope
            pPnt = New ESRI.ArcGIS.Geometry.Point
            ' The new dataset is anchored at the common lower-left corner and has nWidthOut by
            ' nHeightOut cells of A's cell size and A's spatial reference. Its pixel type is
            ' PT_DOUBLE whatever the input types are.
            pPnt.PutCoords(dLLX, dLLY)

            ' Create raster
            pCloneRaDS = RasterHelpers.ETG_CreateRasterDataset(sDir, _
                                                 sName, _
                                                 sFormat, _
                                                 pPnt, _
                                                 nWidthOut, _
                                                 nHeightOut, _
                                                 dCellSizeA, _
                                                 rstPixelType.PT_DOUBLE, _
                                                 pSpatialRefA, _
                                                 bPerm, _
                                                 1)

            ' Set expression for parser
            pParser.SetExpr(LCase(sExpression))

            ' Evaluate function
            Dim dfValue_eval As Double
            ' This trial evaluation happens after the output dataset is created, so a parser
            ' exception here leaves the new dataset in place while the function returns Nothing.
            dfValue_eval = pParser.Eval()
            Dim sValue As String = dfValue_eval.ToString()

            pDestCache2 = RasterHelpers.ETG_GetRawPixels(pCloneRaDS, 0)
            ' Without raw pixels for the new dataset, the run is logged and returns Nothing.
            If pDestCache2 Is Nothing Then
                sError = StringTable.GetString(78574)
                sTitle = StringTable.GetString(78417)
                bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                ETG_CalcRastersA = Nothing
                Exit Function
            End If

            ' The cache taken here is held in pDestUnk1 until ReturnCache after the last block.
            pDestUnk1 = CType(pDestCache2.AcquireCache(), stdole.IUnknown)
            pDestCoPoRa = CType(pDestCache2, IRasterProps)

            ' Set raster properties
            lNumCellsProcessed = 2

            ' Mixed input types store A's NoData as a Double. Otherwise bInt forces -32768. Types
            ' after PT_SHORT in the pixel-type enumeration, such as PT_LONG, PT_FLOAT and
            ' PT_DOUBLE, store it as a Double, and the smaller integer types store it as a Long; a
            ' PT_UCHAR A with NoData 255 gives the Long 255.
            If (bRasterBExists AndAlso nPixelTypeA <> nPixelTypeB) _
                Or (bRasterCExists AndAlso nPixelTypeA <> nPixelTypeC) _
                Or (bRasterCExists AndAlso nPixelTypeA <> nPixelTypeC) _
                Or (bRasterDExists AndAlso nPixelTypeA <> nPixelTypeD) Then
                varNoData = CDbl(dNoDataA)
            Else
                If bInt Then
                    varNoData = -32768
                    nPixelTypeA = rstPixelType.PT_SHORT
                Else
                    If nPixelTypeA > rstPixelType.PT_SHORT Then
                        varNoData = CDbl(dNoDataA)
                    Else
                        varNoData = CLng(dNoDataA)
                    End If
                End If

            End If
            lNumCellsProcessed = 3
            ' The NoData value is set only when the cast produced an IRasterProps object.
            If Not pDestCoPoRa Is Nothing Then pDestCoPoRa.NoDataValue = varNoData ' get nodata value from source raster

            lNumCellsProcessed = 31
            ' Create blocks
            pOPoint = New Pnt
            nBlockWidth = 1024
            nBlockHeight = 1024
            ' Block dimensions are clamped to the output size, so an output of 300 by 200 cells is
            ' handled as a single block of 300 by 200. In that case nTotalBlocks works out to 1.
            If nWidthOut < nBlockWidth Then nBlockWidth = nWidthOut
            If nHeightOut < nBlockHeight Then nBlockHeight = nHeightOut

            lNumCellsProcessed = 32
            ' Set block size
            pSize = New Pnt
            pSize.X = nBlockWidth
            pSize.Y = nBlockHeight

            lNumCellsProcessed = 33
            ' With nWidthOut 3000 and nHeightOut 1500, 3000 / 1024 + 0.49 = 3.42 rounds to 3 and
            ' 1500 / 1024 + 0.49 = 1.95 rounds to 2, so the progress range is 6.
            nTotalBlocks = CInt(Math.Round(nWidthOut / nBlockWidth + 0.49) * Math.Round(nHeightOut / nBlockHeight + 0.49))

            System.Windows.Forms.Application.DoEvents()
            ' Construct progressor
            If Not bSilent Then
                ' The progress dialog and cancel tracker are built exactly as in ETG_CalcRasters
                ' and exist only when bSilent is False.
                pTrackCancel = New CancelTracker
                pTrackCancel.CheckTime = 10

                pProgDlgFact = New ProgressDialogFactory
                ipProgDlg2 = CType(pProgDlgFact.Create(pTrackCancel, 0), IProgressDialog2)
                With ipProgDlg2
                    .CancelEnabled = True
                    .Description = StringTable.GetString(78609)
                    .Title = StringTable.GetString(78638)
                    .Animation = esriProgressAnimationTypes.esriProgressSpiral
                End With
                bOK = True
                pStepProg = CType(ipProgDlg2, IStepProgressor) ' QI
                With pStepProg
                    .MinRange = 0
                    .MaxRange = nTotalBlocks
                    .StepValue = 1
                End With

            End If

            ' Iterate through each block
            lNumCellsProcessed = 4
            lBlock = 0

            ' x and y are positions in the output grid. They reach the inputs only through each
            ' input's offsets.
            For y = 0 To nHeightOut - 1 Step nBlockHeight
                For x = 0 To nWidthOut - 1 Step nBlockWidth
                    If Not bSilent Then
                        pStepProg.Message = CStr(lBlock) & StringTable.GetString(78679) & CStr(nTotalBlocks) & StringTable.GetString(78688) 'block# of count blocks
                        bOK = pTrackCancel.Continue()
                        pStepProg.Step()
                        If Not bOK Then
                            Exit For
                        End If
                    End If
                    If (nWidthOut - x) < nBlockWidth Then
                        nBlockSizeX = nWidthOut - x
                    Else : nBlockSizeX = nBlockWidth
                    End If

                    If (nHeightOut - y) < nBlockHeight Then
                        nBlockSizeY = nHeightOut - y
                    Else : nBlockSizeY = nBlockHeight
                    End If
                    ' pSize is set to the clipped size before each block, so the destination and
                    ' input pixel blocks match the cells actually processed. For example, the last
                    ' block in a row of a 2500-wide output is 452 wide.
                    pSize.X = nBlockSizeX
                    pSize.Y = nBlockSizeY
                    lNumCellsProcessed = 41
                    pOBlock = CType(pDestCache2.CreatePixelBlock(pSize), IPixelBlock3)
                    pValArray = CType(pOBlock.PixelData(0), System.Array) 'get an array to write with the complete size

                    pIPoint = New Pnt
                    ' The output block at (x, y) is read from pixel (x + nOffsetXA, y + nOffsetYA)
                    ' of A, and B, C and D use their own offsets the same way. Cells with the same
                    ' (nX, nY) in every input block therefore refer to the same map location.
                    pIPoint.SetCoords(x + nOffsetXA, y + nOffsetYA)
                    pInputBlock = pRA.CreatePixelBlock(pSize)
                    pRA.Read(pIPoint, pInputBlock)
                    If bRasterBExists Then
                        pIPoint2 = New Pnt
                        pIPoint2.SetCoords(x + nOffsetXB, y + nOffsetYB)
                        pInputBlock2 = pRB.CreatePixelBlock(pSize)
                        pRB.Read(pIPoint2, pInputBlock2)
                    End If

                    If bRasterCExists Then
                        pIPoint3 = New Pnt
                        pIPoint3.SetCoords(x + nOffsetXC, y + nOffsetYC)
                        pInputBlock3 = pRC.CreatePixelBlock(pSize)
                        pRC.Read(pIPoint3, pInputBlock3)
                    End If

                    If bRasterDExists Then
                        pIPoint4 = New Pnt
                        pIPoint4.SetCoords(x + nOffsetXD, y + nOffsetYD)
                        pInputBlock4 = pRD.CreatePixelBlock(pSize)
                        pRD.Read(pIPoint4, pInputBlock4)
                    End If
                    lNumCellsProcessed = 5

                    'Iterate through each pixel of block
                    For nY = 0 To nBlockSizeY - 1
                        For nX = 0 To nBlockSizeX - 1
                            lNumCellsProcessed = 51
                            ' Read data from pixel block A
                            dValA = RasterHelpers.ETG_GetPBVal(dNoDataA, pInputBlock, 0, nX, nY)
                            lNumCellsProcessed = 52

                            ' A NoData in A writes the output NoData value and skips every later
                            ' input and the expression for this cell.
                            If GridUtilities.isNodata(dValA, dNoDataA) Then
                                If bInt Then
                                    pValArray.SetValue(CLng(varNoData), nX, nY)
                                Else
                                    pValArray.SetValue(CDbl(varNoData), nX, nY)
                                End If

                                bNotNoData = False
                            Else
                                bNotNoData = True
                                lNumCellsProcessed = 53
                                pVarA.Value = dValA
                            End If

                            ' Read data from pixel block B
                            lNumCellsProcessed = 54
                            ' B, C and D each test bNotNoData together with their own flag, so the
                            ' first NoData found among the inputs decides the cell and the
                            ' remaining inputs are not read.
                            If bNotNoData AndAlso bRasterBExists Then
                                dValB = RasterHelpers.ETG_GetPBVal(dNoDataB, pInputBlock2, 0, nX, nY)

                                If GridUtilities.isNodata(dValB, dNoDataB) Then
                                    If bInt Then
                                        pValArray.SetValue(CLng(varNoData), nX, nY)
                                    Else
                                        pValArray.SetValue(CDbl(varNoData), nX, nY)
                                    End If

                                    bNotNoData = False
                                Else
                                    bNotNoData = True
                                    pVarB.Value = dValB
                                End If
                            End If

                            ' Read data from pixel block C
                            If bNotNoData AndAlso bRasterCExists Then
                                dValC = RasterHelpers.ETG_GetPBVal(dNoDataC, pInputBlock3, 0, nX, nY)
                                If GridUtilities.isNodata(dValC, dNoDataC) Then
                                    If bInt Then
                                        pValArray.SetValue(CLng(varNoData), nX, nY)
                                    Else
                                        pValArray.SetValue(CDbl(varNoData), nX, nY)
                                    End If

                                    bNotNoData = False
                                Else
                                    bNotNoData = True
                                    pVarC.Value = dValC
                                End If
                            End If

                            ' Read data from pixel block D
                            If bNotNoData AndAlso bRasterDExists Then
                                dValD = RasterHelpers.ETG_GetPBVal(dNoDataD, pInputBlock4, 0, nX, nY)

                                If GridUtilities.isNodata(dValD, dNoDataD) Then
                                    If bInt Then
                                        pValArray.SetValue(CLng(varNoData), nX, nY)
                                    Else
                                        pValArray.SetValue(CDbl(varNoData), nX, nY)
                                    End If

                                    bNotNoData = False
                                Else
                                    bNotNoData = True
                                    pVarD.Value = dValD
                                End If
                            End If

                            ' Check if NoData values are found, otherwise, set output value
                            lNumCellsProcessed = 7

                            If bNotNoData Then
                                lNumCellsProcessed = 71
                                ' By this point every bound variable holds this cell's value, and
                                ' pVarE still holds A's NoData value.
                                dRes = ExpressionEvaluator.ETG_GetResultOfExpression(pParser, dNoDataA, sMessage, sTitle, sError, sDetail)
                                lNumCellsProcessed = 72

                                ' A result that isNodata judges equal to A's NoData value is
                                ' written as the output NoData value rather than as a number. For
                                ' example, an expression that returns exactly A's NoData of -9999
                                ' gives a NoData cell.
                                If GridUtilities.isNodata(dRes, dNoDataA) Then
                                    If bInt Then
                                        pValArray.SetValue(CLng(varNoData), nX, nY)
                                    Else
                                        pValArray.SetValue(CDbl(varNoData), nX, nY)
                                    End If

                                Else
                                    If bInt Then
                                        pValArray.SetValue(CLng(dRes), nX, nY)
                                    Else
                                        pValArray.SetValue(Convert.ToDouble(dRes), nX, nY)
                                    End If
                                End If
                                lNumCellsProcessed = 74

                            End If

                        Next

                    Next
                    ' Use offset when writing pixel data
                    lNumCellsProcessed = 75
                    ' The write position is in output pixel space, (x, y) without the input
                    ' offsets, because the output grid starts at the common lower-left.
                    pOPoint.X = x
                    pOPoint.Y = y

                    ' First save your pixeldata to the pixel block, then write your
                    ' pixelblock to the output raster.  If you don't save your data
                    ' you have to fill your pixel block with original values before
                    ' writing
                    pOBlock.PixelData(0) = pValArray
                    pDestCache2.Write(pOPoint, CType(pOBlock, IPixelBlock))

                    pValArray = Nothing
                    pOBlock = Nothing
                    ' Update progressor
                    lBlock = lBlock + 1
                    lNumCellsProcessed = 79

                Next
                'When last block has been reached reset to full size
                lNumCellsProcessed = 8

                bMoreBlocks = False

                ' After each row, pSize.X returns to nBlockWidth. When A has fewer than
                ' nBlockHeight rows from y on, pSize.Y is set to that count and a block of that
                ' size is created. The next block's own size is set again at the top of the inner
                ' loop.
                If pSize.X <> nBlockWidth Then
                    pSize.X = nBlockWidth
                    bMoreBlocks = True
                End If
                If (nHeightA - y) < nBlockHeight Then
                    pSize.Y = nHeightA - y
                    bMoreBlocks = True
                End If
                If bMoreBlocks Then
                    pOBlock = CType(pDestCache2.CreatePixelBlock(pSize), IPixelBlock3)
                    pValArray = CType(pOBlock.PixelDataByRef(0), System.Array) 'reduce main array to the smaller sized array for the remaining blocks
                End If

                lBlock = lBlock + 1
                lNumCellsProcessed = 89
            Next

            lNumCellsProcessed = 9
            ' The dialog is hidden first. A cancelled run is logged and returns Nothing, and the
            ' dataset created above is not returned to the caller.
            If Not bSilent Then
                ipProgDlg2.HideDialog()

                If Not bOK Then 'Cancel pressed?
                    sError = StringTable.GetString(78709)
                    sTitle = StringTable.GetString(78417)
                    bOK = LogFile.ET_WriteLogEntry(sError, sTitle, False)
                    ETG_CalcRastersA = Nothing
                    Exit Function
                End If
            End If

            ' The cache is returned after the last Write and before the dataset is finalized and
            ' its statistics are read.
            pDestCache2.ReturnCache(pDestUnk1)

            ' Calculating statistics
            lNumCellsProcessed = 91
            Dim sNoDataSet As String = String.Empty
            Dim sStatistics As String = String.Empty

            Dim pGenFR As ETS30_100.STE_GenFR
            pGenFR = WindowInterop.GeneratorForm
            If pGenFR Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
            ' The shared GeneratorForm is created on first use and its ETS_Finalize2 is run on the
            ' new dataset.
            bOK = WindowInterop.GeneratorForm.ETS_Finalize2(pCloneRaDS)

            lNumCellsProcessed = 92
            pMultiBand = CType(pCloneRaDS, IRasterBandCollection)
            lNumCellsProcessed = 93
            pDestRaBa = pMultiBand.Item(0)
            lNumCellsProcessed = 94

            ' Statistics and a histogram are computed only if the first band has none; Recalculate
            ' then runs in every case.
            pRasterStats = pDestRaBa.Statistics
            If pRasterStats Is Nothing Then
                pDestRaBa.ComputeStatsAndHist()
                pRasterStats = pDestRaBa.Statistics
            End If
            pRasterStats.Recalculate()
            lNumCellsProcessed = 99

            ETG_CalcRastersA = pCloneRaDS

        Catch ex As Exception
            ' The caller text for the log ends in the step marker; for example, a failure while
            ' the block is written is logged with 75.
            If Not bSilent AndAlso Not ipProgDlg2 Is Nothing Then
                ipProgDlg2.HideDialog()
            End If
            Dim oErr As ErrObject = Err()
            Dim sErrDescription As String = oErr.Description
            Dim sCaller As String = StringTable.GetString(79030) & CStr(lNumCellsProcessed)
            Dim bLogged As Boolean = LogFile.ET_WriteLogEntry(sErrDescription, sCaller, False)
            oErr.Description = sErrDescription
            ETG_CalcRastersA = Nothing
        Finally
            ' These references are dropped on every exit path, including the early returns of
            ' Nothing.
            pValArray = Nothing
            pSpatialRefA = Nothing
            pOBlock = Nothing
            pInputBlock = Nothing
            pInputBlock2 = Nothing
            pDestUnk1 = Nothing
            pDestCache2 = Nothing
            pMultiBand = Nothing
            pDestRaBa = Nothing
            pRasterStats = Nothing
            pDestCoPoRa = Nothing
        End Try

    End Function

#End Region

#Region "Replace NoData"

    ''' <summary>
    ''' Builds a new raster over the extent common to A and B. A's valid cells are copied, and A's
    ''' NoData cells are filled from B's cell when B is given, or with dValue otherwise. B is
    ''' resampled to A's cell size if needed. The output pixel type is derived from A's type and is
    ''' always a signed type. Returns the new dataset, or Nothing after logging on any failure or
    ''' cancel.
    ''' </summary>
    Function ETG_ReplaceNoDataValues(ByVal sDir As String, _
                                     ByVal sName As String, _
                                     ByVal sFormat As String, _
                                     ByVal pRA As IRaster, _
                                     ByVal pRB As IRaster, _
                                     ByVal dValue As Double, _
                                     Optional ByVal bPerm As Boolean = False, _
                                     Optional ByVal bSilent As Boolean = False) As IRasterDataset2


        Dim dXCoA As Double                 ' X Coord input raster A
        Dim dYCoA As Double                 ' Y Coord input raster A
        Dim dXCoB As Double                 ' X Coord input raster B
        Dim dYCoB As Double                 ' Y Coord input raster B
        Dim dCoSiA As Double                ' Cell Size input raster A
        Dim dCoSiB As Double                ' Cell Size input raster B
        Dim dNDRaA As Double                ' NoData value input raster A
        Dim dNDRaB As Double                ' NoData value input raster B
        Dim dXMinOut As Double              ' X Coord Min output raster
        Dim dYMinOut As Double              ' Y Coord Min output raster
        Dim nWidA As Integer                ' width input raster A
        Dim nHeiA As Integer                ' height input raster A
        Dim nWidB As Integer                ' width input raster B
        Dim nHeiB As Integer                ' height input raster B
        Dim nWidth As Integer               ' width output raster
        Dim nHeight As Integer              ' height output raster
        Dim pSRef1 As ISpatialReference2 = Nothing  ' spatial ref input raster A
        Dim pSRef2 As ISpatialReference2 = Nothing  ' spatial ref input raster B
        Dim pEnvRaA As IEnvelope = Nothing  ' envelope input raster A
        Dim pEnvRaB As IEnvelope = Nothing  ' envelope input raster B
        Dim nPiTy As rstPixelType           ' pixel type input raster A
        Dim nPiTyB As rstPixelType          ' pixel type input raster B
        Dim pPixeBlockA As IPixelBlock = Nothing
        Dim pPixeBlockB As IPixelBlock = Nothing
        Dim pValArray As System.Array
        Dim pPnt1 As IPnt
        Dim pPntA As IPnt
        Dim pPnt2 As IPnt
        Dim pPntSi As IPnt
        Dim nTotNumBl As Integer                            ' number of total blocks
        Dim nBloSiX As Integer                              ' block size X
        Dim nBloSiY As Integer                              ' block size Y
        Dim nY As Integer                                   ' loop index Y
        Dim nX As Integer                                   ' loop index X
        Dim bRaBExis As Boolean                             ' flag if raster B is present
        Dim bMorRows As Boolean                             ' flag if the currently used Block Height is full or it is the remaining on the bottom 
        Dim pPixBl As IPixelBlock3
        Dim pProDialogF As IProgressDialog2 = Nothing       ' interface progress dialog
        Dim pProDialogFa As IProgressDialogFactory          ' interface progress dialog help
        Dim pTrackC As ITrackCancel = Nothing               ' interface track cancel
        Dim pStepPro As IStepProgressor = Nothing           ' interface stepper
        Dim bOperatOK As Boolean                            ' flag if operation may continue
        ' Besides driving no progress bar itself, this value is a step marker that the Catch block
        ' appends to the logged caller text.
        Dim lNumCellsProcessed As Long = 1      'Progress bar control Counter
        Dim pOutRasterDS As IRasterDataset2
        Dim pInOutRBC As IRasterBandCollection
        Dim pOutRB As IRasterBand
        Dim pRasterStats As IRasterStatistics
        Dim pRaWo As IRawPixels
        Dim unkUnk As stdole.IUnknown
        Dim pRasterProps As IRasterProps
        Dim bOK As Boolean

        'need to have new variables for the output no data values
        Dim val1 As Object
        ' val1 holds the output NoData value and val2 the fill value, both boxed in the output
        ' type chosen below. When B is present, val2 is overwritten for each cell with B's
        ' converted value, so dValue fills cells only when B is absent.
        Dim val2 As Object

        Try
            ' Look for decimal sign of current system
            Dim sDecimalSign As String = SpatialFunctions.ET_GetDecimalSign()

            ' Get grid params from input raster A
            bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRA, _
                                              pSRef1, _
                                              nPiTy, _
                                              dNDRaA, _
                                              dCoSiA, _
                                              dXCoA, dYCoA, _
                                              nWidA, _
                                              nHeiA, _
                                              pEnvRaA, 0)

            ' A failure to read A's parameters returns Nothing before anything is created.
            If Not bOK Then
                ETG_ReplaceNoDataValues = Nothing
                Exit Function
            End If

            Dim pExtEnv As IEnvelope
            ' pExtEnv and pEnvRaA name the same envelope object, so the intersection with B
            ' narrows A's envelope object as well.
            pExtEnv = pEnvRaA

            ' B must have the same spatial reference as A. A different cell size is handled by
            ' resampling, and a different extent by the intersection.
            If Not (pRB) Is Nothing Then

                bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRB, _
                                                  pSRef2, _
                                                  nPiTyB, _
                                                  dNDRaB, _
                                                  dCoSiB, _
                                                  dXCoB, dYCoB, _
                                                  nWidB, _
                                                  nHeiB, _
                                                  pEnvRaB, 0)

                ' Check if spatial references are the same
                If Not SpatialFunctions.ET_CompareSrefs(pSRef1, pSRef2) Then

                    Dim sError As String = StringTable.GetString(78304)
                    Dim sCaption As String = StringTable.GetString(79069)

                    bOK = LogFile.ET_WriteLogEntry(sError, sCaption, False)
                    ETG_ReplaceNoDataValues = Nothing
                    Exit Function
                End If

                ' Check if resample is necessary
                If dCoSiA <> dCoSiB Then

                    ' Resample the grid
                    Dim pOutRasterDSR As IRasterDataset2

                    ' B is resampled to A's cell size, and its parameters are read again from the
                    ' full raster over the result. A failed resample is logged and returns
                    ' Nothing.
                    pOutRasterDSR = RasterHelpers.ETG_ResampleRaster(pRB, dCoSiA)
                    If pOutRasterDSR Is Nothing Then
                        Dim sError As String = StringTable.GetString(78788)
                        Dim sCaption As String = StringTable.GetString(79069)

                        bOK = LogFile.ET_WriteLogEntry(sError, sCaption, False)
                        ETG_ReplaceNoDataValues = Nothing
                        Exit Function
                    End If
                    ' pRB is passed ByVal, so the resampled raster replaces B only inside this
                    ' call.
                    pRB = pOutRasterDSR.CreateFullRaster

                    bOK = GridUtilities.ETG_GetGridParamsFromRaster(pRB, _
                                                      pSRef2, _
                                                      nPiTyB, _
                                                      dNDRaB, _
                                                      dCoSiB, _
                                                      dXCoB, dYCoB, _
                                                      nWidB, _
                                                      nHeiB, _
                                                      pEnvRaB, 0)

                End If

                bRaBExis = True

                ' Align the extent      
                pExtEnv.Intersect(pEnvRaB)

                ' An empty intersection means A and B share no area, and the run returns Nothing
                ' after logging.
                If pExtEnv.IsEmpty Then

                    Dim sError As String = StringTable.GetString(78845)
                    Dim sCaption As String = StringTable.GetString(79069)

                    bOK = LogFile.ET_WriteLogEntry(sError, sCaption, False)

                    ETG_ReplaceNoDataValues = Nothing
                    Exit Function
                End If
            Else
                bRaBExis = False
            End If

            ' Compute the offsets of the inputs to the common extent
            Dim xCoord As Double
            Dim yCoord As Double
            Dim nOffsetXA As Integer
            Dim nOffsetXB As Integer
            Dim nOffsetYA As Integer
            Dim nOffsetYB As Integer

            ' The common lower-left corner is both the output origin and the base for the input
            ' offsets.
            xCoord = pExtEnv.LowerLeft.X
            yCoord = pExtEnv.LowerLeft.Y

            ' Offsets are cell counts at A's cell size from the common lower-left to each input's
            ' minimum corner, computed by ETG_GetOffset.
            nOffsetXA = GridUtilities.ETG_GetOffset(dXCoA - xCoord, dCoSiA)
            nOffsetYA = GridUtilities.ETG_GetOffset(dYCoA - yCoord, dCoSiA)
            If bRaBExis Then
                nOffsetXB = GridUtilities.ETG_GetOffset(dXCoB - xCoord, dCoSiA)
                nOffsetYB = GridUtilities.ETG_GetOffset(dYCoB - yCoord, dCoSiA)
            End If

            bOK = GridUtilities.ETG_GetGridParamsFromEnvelope(pExtEnv, dCoSiA, dXMinOut, dYMinOut, nWidth, nHeight)

            ' Rows are turned into top-down indices. For example, A with 100 rows, a bottom offset
            ' of 10 and an output of 60 rows is read from row 30.
            nOffsetYA = nHeiA - nOffsetYA - nHeight
            If bRaBExis Then
                nOffsetYB = nHeiB - nOffsetYB - nHeight
            End If

            ' Prepare the NoData value and the replace value for the output data type
            If nPiTy < rstPixelType.PT_USHORT Or nPiTy = rstPixelType.PT_SHORT Then
                ' The output type follows A's type, widened to a signed type. By the enum order,
                ' every type below PT_USHORT, including the 1-, 2- and 4-bit and 8-bit types,
                ' becomes PT_SHORT together with PT_SHORT itself. PT_USHORT and PT_LONG become
                ' PT_LONG, PT_ULONG and PT_FLOAT become PT_FLOAT, and the rest become PT_DOUBLE.
                ' For example, a PT_UCHAR A with NoData 255 gives a PT_SHORT output whose NoData
                ' is the Short 255.
                val1 = CShort(dNDRaA)
                val2 = CShort(dValue)
                nPiTy = rstPixelType.PT_SHORT 'convert to signed here
            ElseIf nPiTy = rstPixelType.PT_USHORT Or nPiTy = rstPixelType.PT_LONG Then
                val1 = CInt(dNDRaA)
                val2 = CInt(dValue)
                nPiTy = rstPixelType.PT_LONG
            ElseIf nPiTy = rstPixelType.PT_ULONG Or nPiTy = rstPixelType.PT_FLOAT Then
                val1 = CSng(dNDRaA)
                val2 = CSng(dValue)
                nPiTy = rstPixelType.PT_FLOAT
            Else
                val1 = CDbl(dNDRaA)
                val2 = CDbl(dValue)
                nPiTy = rstPixelType.PT_DOUBLE
            End If

            ' Create raster
            Dim pPoint As ESRI.ArcGIS.Geometry.IPoint

            pPoint = New ESRI.ArcGIS.Geometry.Point
            pPoint.PutCoords(xCoord, yCoord)

            ' The output dataset uses the converted pixel type, A's cell size and spatial
            ' reference, and the common extent's size and origin.
            pOutRasterDS = RasterHelpers.ETG_CreateRasterDataset(sDir, sName, sFormat, pPoint, nWidth, nHeight, dCoSiA, _
                nPiTy, pSRef1, bPerm, 1)

            pRaWo = RasterHelpers.ETG_GetRawPixels(pOutRasterDS, 0)
            ' Without raw pixels for the new dataset, the run is logged and returns Nothing.
            If pRaWo Is Nothing Then
                Dim sError As String = StringTable.GetString(78574)
                Dim sCaption As String = StringTable.GetString(79069)

                bOK = LogFile.ET_WriteLogEntry(sError, sCaption, False)

                ETG_ReplaceNoDataValues = Nothing
                Exit Function
            End If

            ' The cache is held until ReturnCache runs after the last block.
            unkUnk = CType(pRaWo.AcquireCache(), stdole.IUnknown)

            pRasterProps = CType(pRaWo, IRasterProps)

            lNumCellsProcessed = 2

            lNumCellsProcessed = 3
            ' val1 is already in the output type, so the declared NoData value matches the value
            ' later written into NoData cells.
            If Not (pRasterProps Is Nothing) Then pRasterProps.NoDataValue = val1

            lNumCellsProcessed = 31

            ' Create offsets and origin
            pPnt1 = New Pnt
            Dim nBlockHeight As Integer
            Dim nBlockWidth As Integer
            nBlockWidth = 1024
            nBlockHeight = 1024
            ' Block dimensions are clamped to the output size, so a small output is processed as a
            ' single block.
            If nWidth < nBlockWidth Then nBlockWidth = nWidth
            If nHeight < nBlockHeight Then nBlockHeight = nHeight

            lNumCellsProcessed = 32
            pPntSi = New Pnt
            pPntSi.X = nBlockWidth
            pPntSi.Y = nBlockHeight

            lNumCellsProcessed = 33

            ' For a 2500 by 1000 output, 2500 / 1024 + 0.49 = 2.93 rounds to 3 and 1000 / 1024 +
            ' 0.49 = 1.47 rounds to 1, so the progress range is 3 blocks.
            nTotNumBl = CInt(Math.Round(nWidth / nBlockWidth + 0.49) * Math.Round(nHeight / nBlockHeight + 0.49))

            System.Windows.Forms.Application.DoEvents()

            ' Construct progressor
            If Not bSilent Then

                ' The progress dialog and cancel tracker exist only when bSilent is False;
                ' bOperatOK then carries the result of Continue.
                pTrackC = New CancelTracker
                pTrackC.CheckTime = 10

                pProDialogFa = New ProgressDialogFactory
                pProDialogF = CType(pProDialogFa.Create(pTrackC, 0), IProgressDialog2)
                With pProDialogF
                    .CancelEnabled = True
                    .Description = StringTable.GetString(78609)
                    .Title = StringTable.GetString(78638)
                    .Animation = esriProgressAnimationTypes.esriProgressSpiral
                End With

                bOperatOK = True

                pStepPro = CType(pProDialogF, IStepProgressor) ' QI
                With pStepPro
                    .MinRange = 0
                    .MaxRange = nTotNumBl
                    .StepValue = 1
                End With

            End If

            lNumCellsProcessed = 4
            ' l is used only in the progress message. It goes up after each block and again after
            ' each row of blocks.
            Dim l As Long = 0
            'Iterate through each block
            For nY = 0 To nHeight - 1 Step nBlockHeight
                ' In this function nX and nY are block origins in output pixels. The cells inside
                ' a block are addressed by nC (column) and nR (row).
                For nX = 0 To nWidth - 1 Step nBlockWidth

                    ' Progressor
                    If Not bSilent Then
                        pStepPro.Message = CStr(l) & StringTable.GetString(78679) & CStr(nTotNumBl) & StringTable.GetString(78688) 'block# of count blocks
                        bOperatOK = pTrackC.Continue()
                        pStepPro.Step()

                        If Not bOperatOK Then
                            Exit For
                        End If
                    End If

                    ' Get block size by checking outside borders
                    If nWidth - nX < nBlockWidth Then
                        ' Edge blocks are shortened to the pixels left in the output. A 2500-wide
                        ' output ends with a block 452 columns wide.
                        nBloSiX = nWidth - nX
                    Else
                        nBloSiX = nBlockWidth
                    End If

                    If nHeight - nY < nBlockHeight Then
                        nBloSiY = nHeight - nY
                    Else
                        nBloSiY = nBlockHeight
                    End If

                    ' The clipped size is applied to the destination block and to every input
                    ' block read for this position.
                    pPntSi.X = nBloSiX
                    pPntSi.Y = nBloSiY
                    lNumCellsProcessed = 41

                    ' Read the image data   
                    pPixBl = CType(pRaWo.CreatePixelBlock(pPntSi), IPixelBlock3)

                    pValArray = CType(pPixBl.PixelData(0), System.Array)

                    pPntA = New Pnt
                    ' A is read at the block origin shifted by A's offsets, and B at the same
                    ' origin shifted by B's offsets, so cell (nC, nR) refers to the same map
                    ' location in both.
                    pPntA.SetCoords(nX + nOffsetXA, nY + nOffsetYA)

                    pPixeBlockA = pRA.CreatePixelBlock(pPntSi)
                    pRA.Read(pPntA, pPixeBlockA)

                    If bRaBExis Then
                        pPnt2 = New Pnt
                        pPnt2.SetCoords(nX + nOffsetXB, nY + nOffsetYB)
                        pPixeBlockB = pRB.CreatePixelBlock(pPntSi)
                        pRB.Read(pPnt2, pPixeBlockB)
                    End If

                    lNumCellsProcessed = 5

                    ' Iterate each pixel in Y
                    For nR As Integer = 0 To nBloSiY - 1

                        ' Iterate through each pixel in X
                        For nC As Integer = 0 To nBloSiX - 1

                            lNumCellsProcessed = 51

                            ' Read data from pixel block A
                            Dim dPixelValA As Double

                            dPixelValA = RasterHelpers.ETG_GetPBVal(dNDRaA, pPixeBlockA, 0, nC, nR)
                            lNumCellsProcessed = 52

                            ' The output cell depends on A first. A valid A value is always kept,
                            ' and only A's NoData cells look at B or at the fill value.
                            If GridUtilities.isNodata(dPixelValA, dNDRaA) Then
                                If bRaBExis Then
                                    Dim dPixelValB As Double
                                    dPixelValB = RasterHelpers.ETG_GetPBVal(dNDRaB, pPixeBlockB, 0, nC, nR)

                                    'convert the value of raster B to the output data type
                                    If nPiTy < rstPixelType.PT_USHORT Or nPiTy = rstPixelType.PT_SHORT Then
                                        ' B's value is range-checked before it is converted. For a
                                        ' PT_SHORT output, a B value of 40000 is out of range and
                                        ' the cell gets val1, the NoData value, while 123.5
                                        ' becomes the Short 124, since halves go to the even
                                        ' neighbour.
                                        If dPixelValB >= -32768 And dPixelValB <= 32767 Then
                                            val2 = CShort(dPixelValB)
                                        Else
                                            val2 = val1
                                        End If
                                    ElseIf nPiTy = rstPixelType.PT_USHORT Or nPiTy = rstPixelType.PT_LONG Then
                                        ' For a PT_LONG output, B values outside the 32-bit signed
                                        ' range fall back to the NoData value instead of being
                                        ' converted.
                                        If dPixelValB >= -2147483648.0 And dPixelValB <= 2147483647.0 Then
                                            val2 = CInt(dPixelValB)
                                        Else
                                            val2 = val1
                                        End If
                                    ElseIf nPiTy = rstPixelType.PT_ULONG Or nPiTy = rstPixelType.PT_FLOAT Then
                                        ' For a PT_FLOAT output, values beyond the largest Single
                                        ' magnitude fall back to the NoData value.
                                        If dPixelValB >= -3.4028235E+38 And dPixelValB <= 3.4028235E+38 Then
                                            val2 = CSng(dPixelValB)
                                        Else
                                            val2 = val1
                                        End If
                                    Else
                                        ' For PT_DOUBLE and any remaining types, B's value is
                                        ' stored unchanged as a Double and val1 is set again to
                                        ' A's NoData as a Double.
                                        val1 = CDbl(dNDRaA)
                                        val2 = CDbl(dPixelValB)
                                        nPiTy = rstPixelType.PT_DOUBLE
                                    End If

                                    'this handles whether we should get a numeric value or a nodata value
                                    If GridUtilities.isNodata(dPixelValB, dNDRaB) Then
                                        ' B's own NoData decides the outcome over the converted
                                        ' value, so a cell that is NoData in both A and B stays
                                        ' NoData.
                                        pValArray.SetValue(val1, nC, nR)
                                    Else
                                        pValArray.SetValue(val2, nC, nR)
                                    End If
                                Else
                                    ' Without B, each NoData cell of A receives dValue, converted
                                    ' to the output type when val2 was prepared.
                                    pValArray.SetValue(val2, nC, nR)
                                End If
                            Else
                                lNumCellsProcessed = 55
                                Dim oPixVal As Object
                                ' A valid A value is converted to the output type before it is
                                ' stored. For example, a PT_UCHAR value of 200 becomes the Short
                                ' 200, and a PT_ULONG value becomes a Single, which can lose
                                ' low-order digits for values above about sixteen million.
                                If nPiTy < rstPixelType.PT_USHORT Or nPiTy = rstPixelType.PT_SHORT Then
                                    oPixVal = CShort(dPixelValA)
                                ElseIf nPiTy = rstPixelType.PT_USHORT Or nPiTy = rstPixelType.PT_LONG Then
                                    oPixVal = CInt(dPixelValA)
                                ElseIf nPiTy = rstPixelType.PT_ULONG Or nPiTy = rstPixelType.PT_FLOAT Then
                                    oPixVal = CSng(dPixelValA)
                                Else
                                    oPixVal = CDbl(dPixelValA)
                                End If
                                lNumCellsProcessed = 56
                                pValArray.SetValue(oPixVal, nC, nR)
                                lNumCellsProcessed = 57
                            End If
                        Next
                    Next


                    ' Set pixel block
                    lNumCellsProcessed = 7
                    ' Blocks are written at their output-grid origin, without the input offsets.
                    pPnt1.X = nX
                    pPnt1.Y = nY

                    ' First save your pixeldata to the pixel block, then write your
                    ' pixelblock to the output raster.  If you don't save your data
                    ' you have to fill your pixel block with original values before
                    ' writing
                    pPixBl.PixelData(0) = pValArray
                    pRaWo.Write(pPnt1, CType(pPixBl, IPixelBlock))

                    pValArray = Nothing
                    pPixBl = Nothing

                    l = l + 1
                Next
                'When last block has been reached reset to full size
                bMorRows = False
                ' After each row, pPntSi.X returns to the full width. When A has fewer than
                ' nBlockHeight rows from nY on, pPntSi.Y is set to that count and a block of that
                ' size is created; the next block sets its own size again before it is used.
                If pPntSi.X <> nBlockWidth Then
                    pPntSi.X = nBlockWidth
                    bMorRows = True
                End If
                If nHeiA - nY < nBlockHeight Then
                    pPntSi.Y = nHeiA - nY
                    bMorRows = True
                End If
                If bMorRows Then
                    pPixBl = CType(pRaWo.CreatePixelBlock(pPntSi), IPixelBlock3)
                    pValArray = CType(pPixBl.PixelDataByRef(0), System.Array) 'reduce main array to the smaller sized array for the remaining blocks
                End If
                l = l + 1
            Next


            ' The dialog is hidden first. A cancel is logged and the function returns Nothing
            ' instead of the dataset.
            If Not bSilent Then
                pProDialogF.HideDialog()

                If Not bOperatOK Then
                    Dim sError As String = StringTable.GetString(78709)
                    Dim sCaption As String = StringTable.GetString(79069)

                    bOK = LogFile.ET_WriteLogEntry(sError, sCaption, False)

                    ETG_ReplaceNoDataValues = Nothing
                    Exit Function
                End If
            End If

            ' The cache goes back after the last Write and before the dataset is finalized and its
            ' statistics are read.
            pRaWo.ReturnCache(unkUnk)

            ' Calculating statistics
            Dim pGenFR As ETS30_100.STE_GenFR
            pGenFR = WindowInterop.GeneratorForm
            If pGenFR Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR

            ' The shared GeneratorForm is created on first use and its ETS_Finalize2 is run on the
            ' output dataset.
            bOK = WindowInterop.GeneratorForm.ETS_Finalize2(pOutRasterDS)

            pInOutRBC = CType(pOutRasterDS, IRasterBandCollection)

            pOutRB = pInOutRBC.Item(0)

            ' Statistics and a histogram are computed only when the first band has none;
            ' Recalculate runs in either case.
            pRasterStats = pOutRB.Statistics
            If pRasterStats Is Nothing Then
                pOutRB.ComputeStatsAndHist()
                pRasterStats = pOutRB.Statistics
            End If
            pRasterStats.Recalculate()


            ' Return the output raster
            ETG_ReplaceNoDataValues = pOutRasterDS

        Catch ex As Exception
            ' Any exception hides the dialog if one exists and logs the error with the step
            ' marker; for example, a failure while a valid A cell is stored is logged with 56.
            If Not bSilent AndAlso Not pProDialogF Is Nothing Then pProDialogF.HideDialog()

            Dim oErr As ErrObject = Err()
            Dim sErrDescription As String = oErr.Description
            Dim sCaller As String = StringTable.GetString(79104) & CStr(lNumCellsProcessed)
            Dim bLogged As Boolean = LogFile.ET_WriteLogEntry(sErrDescription, sCaller, False)
            oErr.Description = sErrDescription
            ETG_ReplaceNoDataValues = Nothing
        Finally
            ' These references are released on every exit path, including the early returns of
            ' Nothing.
            pValArray = Nothing
            pSRef1 = Nothing
            pPixBl = Nothing
            pPixeBlockA = Nothing
            pPixeBlockB = Nothing
            unkUnk = Nothing
            pRaWo = Nothing
            pInOutRBC = Nothing
            pOutRB = Nothing
            pRasterStats = Nothing
            pRasterProps = Nothing
        End Try

    End Function

#End Region

End Module
End Namespace
