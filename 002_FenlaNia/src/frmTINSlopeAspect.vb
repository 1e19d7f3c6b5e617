' A wizard form builds either a slope or an aspect polygon feature class from a surface layer and
' adds it, symbolized, to the focus map, with the choice fixed by the key passed to the
' constructor. The constructor fills the layer list and sets titles. Picking a layer and then an
' output location enables Finish through ModifyWizardFinishButton. FinishClick may delete an
' existing output, runs ET_TinSlopeRun or ET_TinAspectRun (each calls the shared CoreEngine and
' then ET_RenderSlope or ET_RenderAspect), logs the outcome and shows a ResultForm. m_Function
' steers every branch, and m_FCDetails carries the chosen output location from
' cmdResultShape_Click to FinishClick.
Imports App

Public Class frmTINSlopeAspect
    ''' <summary>
    ''' Output location details, read after ChooseFeatureClassLocation returns True; FinishClick
    ''' uses fullName as the output name and classReplace, locationPath, baseName and
    ''' locationCategory to delete an existing class first.
    ''' </summary>
    Private m_FCDetails As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Function key compared with StringTable.sw(33904) (slope) and sw(108640) (aspect) in every
    ''' handler; a value matching neither leaves titles and help unset, and FinishClick then runs
    ''' nothing and reports failure.
    ''' </summary>
    Private m_Function As String

    Sub New(ByVal sFun As String)
        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        Call InitializeComponent()
        Me.m_Function = sFun

        Dim pcol As New Collection
        Dim i As Integer

        ' The candidate surface layers come back as a Collection; Nothing and an empty collection
        ' are handled alike, with the same message followed by closing the form before any control
        ' is filled.
        pcol = LayerFinder.ET_GfenlaNiaLayers(StringTable.sw(94148), False, 0)
        If pcol Is Nothing Then
            Dim x As MsgBoxResult = MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        If pcol.Count = 0 Then
            Dim x As MsgBoxResult = MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs from 1 to Count.
        For i = 1 To pcol.Count
            Me.cmbLay.Items.Add(pcol.Item(i))
        Next

        ' The engine is created only once and shared through WindowInterop, so later forms reuse
        ' it; both run functions call it without checking for Nothing, which makes this step a
        ' precondition for them.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

        ' Title and help text follow the function key, so one form class serves both the slope and
        ' the aspect wizard.
        Select Case Me.m_Function
            Case StringTable.sw(33904)
                Me.Text = StringTable.sw(108600)
                Me.MainWizard.HelpTitle = StringTable.sw(108600)
                Me.FirstPage.HelpText = StringTable.sw(17000)
            Case StringTable.sw(108640)
                Me.Text = StringTable.sw(108619)
                Me.MainWizard.HelpTitle = StringTable.sw(108619)
                Me.FirstPage.HelpText = StringTable.sw(16716)
        End Select

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic per function as the wizard's Help button.
    ''' </summary>
    Private Sub KeyDownEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.F1
                Select Case Me.m_Function
                    Case StringTable.sw(33904)
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(144329))
                    Case StringTable.sw(108640)
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(144362))
                End Select
        End Select
    End Sub


    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Select Case Me.m_Function
            Case StringTable.sw(33904)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(144329))
            Case StringTable.sw(108640)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(144362))
        End Select
    End Sub


    ''' <summary>
    ''' Cancel only closes after the user confirms with Yes; answering No leaves the wizard open
    ''' with its entries intact.
    ''' </summary>
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim Msg As String
        Dim Style As MsgBoxStyle
        Dim Title As String
        Dim Response As MsgBoxResult
        ' Define message.
        Msg = StringTable.sw(50884)
        ' Define buttons.
        Style = MsgBoxStyle.YesNo Or MsgBoxStyle.Question
        ' Define title.
        Title = StringTable.sw(50969)
        Response = MsgBox(Msg, Style, Title)
        If Response = MsgBoxResult.Yes Then    ' User chose Yes.
            Me.Close()
            Exit Sub
        End If
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    End Sub

    ''' <summary>
    ''' Runs the whole job: optional deletion of the old output, the slope or aspect run, logging,
    ''' the result dialog, and finally closing this wizard.
    ''' </summary>
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim sName As String
        Dim sLayer As String
        Dim sInFC As String
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim bPercentRise As Boolean
        Dim pBreaksCol As Object
        Dim sOutType As String

        Dim ysn As Boolean

        pApp = ETHelperFunctions.m_App
        pMxDoc = pApp.Document

        pMap = pMxDoc.FocusMap

        sName = Me.Text
        sLayer = Me.cmbLay.Text
        ' The chosen output's full name, passed on as the sOutFName argument of the run functions.
        sInFC = Me.m_FCDetails.fullName
        pFC = Nothing

        Try

            ' When the chosen output must replace an existing class, it is deleted first; if
            ' deletion fails, a red message is shown, the result box is cleared and nothing is
            ' run, so the user must pick the output again.
            If Me.m_FCDetails.classReplace = True Then
                If ETHelperFunctions.ET_DeleteFC(Me.m_FCDetails.locationPath, Me.m_FCDetails.baseName, Me.m_FCDetails.locationCategory) = False Then

                    Me.MainWizard.labDescription.Text = StringTable.sw(30255) & Me.m_FCDetails.fullName & StringTable.sw(118189)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim lc As String
            Dim sSource As String

            lc = LayerFinder.ET_SurfaceLayerType(sLayer)
            sSource = String.Empty
            ' A fixed output type string, passed as etGo to whichever engine call runs.
            sOutType = StringTable.sw(28968)

            Dim sCap As String = StringTable.sw(29319)
            ' Start entry in the log, written before the run so that the log records the attempt
            ' even if the run fails.
            Dim bOk As Boolean = LogFile.ET_WriteLogEntry(sCap, sName, True)


            Dim today As New ResultForm
            today.Text = sName

            ' For slope, the class breaks come from the file named in txtSource when that text is
            ' not blank, and fall back to the defaults when that file yields Nothing or no file is
            ' given; bPercentRise, taken from PercentOption, selects percent rise and is passed to
            ' both the break lookup and the run.
            Select Case Me.m_Function
                Case StringTable.sw(33904)
                    bPercentRise = Me.PercentOption.Checked
                    If Len(Trim(Me.txtSource.Text)) > 0 Then
                        pBreaksCol = ClassBreaksHelper.ET_GetClassBreaks(Me.txtSource.Text, bPercentRise)
                        If pBreaksCol Is Nothing Then
                            pBreaksCol = ClassBreaksHelper.ET_GetDefaultClassBreaks(bPercentRise)
                        End If
                    Else
                        pBreaksCol = ClassBreaksHelper.ET_GetDefaultClassBreaks(bPercentRise)
                    End If
                    ysn = Me.ET_TinSlopeRun(sLayer, sInFC, pBreaksCol, bPercentRise, sOutType)
                Case StringTable.sw(108640)
                    ysn = Me.ET_TinAspectRun(sLayer, sInFC, sOutType)
            End Select

            ' ysn is True only when a run created, rendered and added the layer; success and
            ' failure each write a status line to the result form and two log entries, the second
            ' with an empty detail.
            If ysn = True Then
                today.dwf.Text = StringTable.sw(83838)
                sCap = StringTable.sw(83907)
                bOk = LogFile.ET_WriteLogEntry(sCap, sName, True)
                sCap = StringTable.sw(83943)
                Dim sD As String = ""
                bOk = LogFile.ET_WriteLogEntry(sCap, sD, False)
            Else
                If sSource = String.Empty Then
                    today.dwf.Text = StringTable.sw(85285)
                Else
                    today.dwf.Text = sSource
                End If

                Dim sD As String
                sD = StringTable.sw(84143)
                bOk = LogFile.ET_WriteLogEntry(sD, sName, True)
                sD = StringTable.sw(83943)
                Dim sC As String = ""
                bOk = LogFile.ET_WriteLogEntry(sD, sC, False)
            End If


            ' The result dialog opens modally on top of the wizard's position; the wizard closes
            ' only after it is dismissed, whatever the outcome.
            today.StartPosition = FormStartPosition.Manual
            today.Left = Me.Left
            today.Top = Me.Top
            Dim dlgResult As DialogResult = today.ShowDialog()

            Me.Close()

        Catch

        Finally
            ' The Finally block releases the document and map references whether the run
            ' succeeded, failed or threw.
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try

    End Sub

    ''' <summary>
    ''' Selecting a layer reveals the output controls; the slope units and breaks groups appear only
    ''' for slope, and any other function hides them.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Select Case Me.m_Function
            Case StringTable.sw(33904)
                Me.SlopeUnitsGroup.Visible = True
                Me.BreaksGroup.Visible = True
            Case Else
                Me.SlopeUnitsGroup.Visible = False
                Me.BreaksGroup.Visible = False
        End Select
        ModifyWizardFinishButton()
    End Sub

    ''' <summary>
    ''' An output location may only be chosen after a layer is selected; cancelling the location
    ''' dialog clears the result text, which in turn disables Finish.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(StringTable.sw(85507), MsgBoxStyle.OkOnly, StringTable.sw(214))
            Exit Sub
        End If
        If ETHelperFunctions.ChooseFeatureClassLocation(StringTable.sw(76822), Me.m_FCDetails, Me) Then
            Me.txtResult.Text = Me.m_FCDetails.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        ModifyWizardFinishButton()
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is selected and an output name is present, and every
    ''' handler that changes either of them calls this.
    ''' </summary>
    Private Sub ModifyWizardFinishButton()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
        Else
            Me.MainWizard.CurrentPage.FinishEnabled = True
        End If


    End Sub


    Private Sub cmdSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSource.Click
        ' Stores the chosen class breaks file, which FinishClick reads only for slope runs.
        Me.txtSource.Text = ETHelperFunctions.ET_GetUserFileName(StringTable.sw(144397), Me)
    End Sub


    ''' <summary>
    ''' Builds aspect polygons from the named surface layer and adds them to the focus map; returns
    ''' True only when the engine produced a feature class, and returns False when the layer cannot
    ''' be found, the engine returns Nothing, or any step throws.
    ''' </summary>
    Public Function ET_TinAspectRun(ByVal sSurfaceLayer As String, _
                                    ByVal sOutFName As String, _
                                    ByVal etGo As String) As Boolean

        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pTin As ESRI.ArcGIS.Geodatabase.ITin
        Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pTinL As ESRI.ArcGIS.Carto.ITinLayer
        Dim pActiveView As ESRI.ArcGIS.Carto.IActiveView
        Dim sType As String
        Try

            'get maps
            pApp = ETHelperFunctions.m_App
            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap

            ' The layer's type chooses the engine input: a TIN layer supplies its TIN dataset, and
            ' the other recognized type supplies the feature class of a feature layer; an
            ' unrecognized type matches no case, so pOutFC stays Nothing and the function returns
            ' False.
            sType = LayerFinder.ET_SurfaceLayerType(sSurfaceLayer)
            Select Case sType
                Case StringTable.sw(45307)
                    pTinL = LayerFinder.ET_GetTinLayer(sSurfaceLayer)
                    If pTinL Is Nothing Then Return False
                    pTin = pTinL.Dataset
                    pOutFC = WindowInterop.CoreEngine.AspectFromEsriTin(pTin, sOutFName, etGo)
                Case StringTable.sw(45314)
                    pFLayer = LayerFinder.ET_getLayer(sSurfaceLayer)
                    If pFLayer Is Nothing Then Return False
                    pFC = pFLayer.FeatureClass
                    pOutFC = WindowInterop.CoreEngine.AspectFromETTin(pFC, sOutFName, etGo)
            End Select

            If pOutFC Is Nothing Then Return False

            ' The map is used through IActiveView only to redraw after the new layer is added.
            pActiveView = pMap
            pFLayer = New ESRI.ArcGIS.Carto.FeatureLayer

            pFLayer.FeatureClass = pOutFC
            ' The new layer is named after the output class's alias name.
            pFLayer.Name = pFLayer.FeatureClass.AliasName
            Dim bLabels As Boolean
            ' The renderer's result is not checked, so the layer is added even if symbolizing it
            ' failed.
            bLabels = ET_RenderAspect(pFLayer, StringTable.sw(38500))
            pMap.AddLayer(pFLayer)
            pActiveView.Refresh()

            Return True

        Catch
            Return False
        Finally

            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Function


    ''' <summary>
    ''' Slope counterpart of ET_TinAspectRun with the same lookup, engine call and map steps;
    ''' breakDic and bPer go unchanged to the engine and to ET_RenderSlope, so the classes in the
    ''' output field and the legend labels come from the same breaks.
    ''' </summary>
    Public Function ET_TinSlopeRun(ByVal sSurfaceLayer As String, _
                                        ByVal sOutFName As String, _
                                        ByVal breakDic As Object, _
                                        ByVal bPer As Boolean, _
                                        ByVal etGo As String) As Boolean

        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pTin As ESRI.ArcGIS.Geodatabase.ITin
        Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pTinL As ESRI.ArcGIS.Carto.ITinLayer
        Dim pActiveView As ESRI.ArcGIS.Carto.IActiveView
        Dim sType As String
        Try

            'get maps
            pApp = ETHelperFunctions.m_App
            pMxDoc = pApp.Document
            pMap = pMxDoc.FocusMap

            sType = LayerFinder.ET_SurfaceLayerType(sSurfaceLayer)
            Select Case sType
                Case StringTable.sw(45307)
                    pTinL = LayerFinder.ET_GetTinLayer(sSurfaceLayer)
                    If pTinL Is Nothing Then Return False
                    pTin = pTinL.Dataset
                    pOutFC = WindowInterop.CoreEngine.SlopeFromEsriTin(pTin, sOutFName, breakDic, bPer, etGo)
                Case StringTable.sw(45314)
                    pFLayer = LayerFinder.ET_getLayer(sSurfaceLayer)
                    If pFLayer Is Nothing Then Return False
                    pFC = pFLayer.FeatureClass
                    pOutFC = WindowInterop.CoreEngine.SlopeFromETTin(pFC, sOutFName, breakDic, bPer, etGo)
            End Select

            If pOutFC Is Nothing Then Return False


            pActiveView = pMap
            pFLayer = New ESRI.ArcGIS.Carto.FeatureLayer

            pFLayer.FeatureClass = pOutFC
            pFLayer.Name = pFLayer.FeatureClass.AliasName
            Dim bLabels As Boolean
            ' The renderer keys on the field named by sw(39294), and its values must match the
            ' break values the engine wrote from the same breakDic.
            bLabels = Me.ET_RenderSlope(pFLayer, StringTable.sw(39294), breakDic)
            pMap.AddLayer(pFLayer)
            pActiveView.Refresh()

            Return True

        Catch
            Return False
        Finally

            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Function


    ''' <summary>
    ''' Replaces the layer's renderer with a unique value renderer on sField that has nine fixed
    ''' aspect classes, each with its own solid fill colour and label under the heading sw(108640);
    ''' returns False if any ArcObjects call throws.
    ''' </summary>
    Public Function ET_RenderAspect(ByVal pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer, _
                             ByVal sField As String) As Boolean

        Try
            Dim pUvr As ESRI.ArcGIS.Carto.IUniqueValueRenderer
            Dim pGFL As ESRI.ArcGIS.Carto.IGeoFeatureLayer
            Dim pSFS As ESRI.ArcGIS.Display.ISimpleFillSymbol
            Dim pColor As ESRI.ArcGIS.Display.IColor


            'create a new unique value renderer
            pUvr = New ESRI.ArcGIS.Carto.UniqueValueRenderer
            pGFL = pFLayer

            'a filled symbol
            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid

            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 49659080
            pSFS.Color = pColor

            ' A single field drives the renderer; features whose value matches none of the added
            ' classes are drawn with this default symbol because UseDefaultSymbol is on.
            pUvr.FieldCount = 1
            pUvr.Field(0) = sField
            pUvr.DefaultSymbol = pSFS
            pUvr.UseDefaultSymbol = True

            ' Each class gets a fresh symbol and colour object, so each added value keeps its own
            ' colour instead of sharing one instance.
            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 45068207
            pSFS.Color = pColor
            pUvr.AddValue(StringTable.sw(144428), StringTable.sw(108640), pSFS)
            ' The legend label is set separately from the value, keyed by the same value string.
            pUvr.Label(StringTable.sw(144428)) = StringTable.sw(27907)

            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 33554687
            pSFS.Color = pColor
            pUvr.AddValue(StringTable.sw(144431), StringTable.sw(108640), pSFS)
            pUvr.Label(StringTable.sw(144431)) = StringTable.sw(144434)

            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 33596927
            pSFS.Color = pColor
            pUvr.AddValue(StringTable.sw(144471), StringTable.sw(108640), pSFS)
            pUvr.Label(StringTable.sw(144471)) = StringTable.sw(88909)

            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 33619967
            pSFS.Color = pColor
            pUvr.AddValue(StringTable.sw(144476), StringTable.sw(108640), pSFS)
            pUvr.Label(StringTable.sw(144476)) = StringTable.sw(88952)

            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 33619712
            pSFS.Color = pColor
            pUvr.AddValue(StringTable.sw(144479), StringTable.sw(108640), pSFS)
            pUvr.Label(StringTable.sw(144479)) = StringTable.sw(88987)

            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 50331392
            pSFS.Color = pColor
            pUvr.AddValue(StringTable.sw(144484), StringTable.sw(108640), pSFS)
            pUvr.Label(StringTable.sw(144484)) = StringTable.sw(89034)

            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 50308352
            pSFS.Color = pColor
            pUvr.AddValue(StringTable.sw(144487), StringTable.sw(108640), pSFS)
            pUvr.Label(StringTable.sw(144487)) = StringTable.sw(89073)

            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 50266112
            pSFS.Color = pColor
            pUvr.AddValue(StringTable.sw(144492), StringTable.sw(108640), pSFS)
            pUvr.Label(StringTable.sw(144492)) = StringTable.sw(89120)

            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 50266367
            pSFS.Color = pColor
            pUvr.AddValue(StringTable.sw(144495), StringTable.sw(108640), pSFS)
            pUvr.Label(StringTable.sw(144495)) = StringTable.sw(89157)


            ' Marks field 0 as a string field, so feature values are compared as text against the
            ' added value strings.
            pUvr.FieldType(0) = True
            pGFL.Renderer = pUvr
            ' DisplayField is set to the classed field as well, so identify and labels show the
            ' class value.
            pGFL.DisplayField = sField

            Return True
        Catch
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Builds a unique value renderer whose classes come from breakDic, coloured along a ramp from
    ''' green to red in iteration order; returns False if any call throws, including late-bound
    ''' calls on breakDic.
    ''' </summary>
    Public Function ET_RenderSlope(ByVal pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer, _
                            ByVal sField As String, _
                            ByVal breakDic As Object) As Boolean

        Try
            Dim pUvr As ESRI.ArcGIS.Carto.IUniqueValueRenderer
            Dim pGFL As ESRI.ArcGIS.Carto.IGeoFeatureLayer
            Dim pSFS As ESRI.ArcGIS.Display.ISimpleFillSymbol
            Dim pColor As ESRI.ArcGIS.Display.IColor
            Dim pColor0 As ESRI.ArcGIS.Display.IColor
            Dim pColor1 As ESRI.ArcGIS.Display.IColor
            Dim pACR As ESRI.ArcGIS.Display.IAlgorithmicColorRamp
            Dim i As Long
            ' breakDic is late-bound, so it must offer Count, For Each over its keys and a default
            ' indexer from key to value; each key is a class's upper bound and each value is the
            ' string stored in the output field.
            Dim pBreak As Object
            Dim sKey As String
            Dim dL0 As Double

            'create a new unique value renderer
            pUvr = New ESRI.ArcGIS.Carto.UniqueValueRenderer
            pGFL = pFLayer

            'a filled symbol
            pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
            pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid

            pSFS.Outline.Width = 0.4
            pColor = New ESRI.ArcGIS.Display.RGBColor
            pColor.RGB = 49659080
            pSFS.Color = pColor

            pUvr.FieldCount = 1
            pUvr.Field(0) = sField
            pUvr.DefaultSymbol = pSFS
            pUvr.UseDefaultSymbol = True

            ' The ramp runs from pure green to pure red, with one colour per break, so the first
            ' class is green and the last is red.
            pColor0 = New ESRI.ArcGIS.Display.RGBColor
            pColor0.RGB = RGB(0, 255, 0)
            pColor1 = New ESRI.ArcGIS.Display.RGBColor
            pColor1.RGB = RGB(255, 0, 0)

            pACR = New ESRI.ArcGIS.Display.AlgorithmicColorRamp
            ' Ramp size equals the number of breaks, so each index i from 0 to Count - 1 used
            ' below has a colour.
            pACR.Size = breakDic.Count
            pACR.FromColor = pColor0
            pACR.ToColor = pColor1
            pACR.CreateRamp(True)

            ' dL0 holds the previous upper bound and becomes the next class's lower bound,
            ' starting at 0.
            i = 0
            dL0 = 0
            ' Labels assume the keys come out in ascending order; for keys 5, 15 and 1000000, the
            ' labels are "0 - 5", "5 - 15", and sw(79730) followed by "15".
            For Each pBreak In breakDic
                sKey = breakDic(pBreak)
                pSFS = New ESRI.ArcGIS.Display.SimpleFillSymbol
                pSFS.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
                pSFS.Outline.Width = 0.4
                pColor = pACR.Color(i)
                pSFS.Color = pColor
                ' The class value is the dictionary value rather than the numeric bound, under the
                ' heading sw(33904).
                pUvr.AddValue(sKey, StringTable.sw(33904), pSFS)
                ' A bound of 1000000 marks the open-ended top class, so its label shows only its
                ' lower bound after a prefix instead of a range.
                If pBreak <> 1000000 Then
                    pUvr.Label(sKey) = CStr(dL0) & " - " & CStr(pBreak)
                Else
                    pUvr.Label(sKey) = StringTable.sw(79730) & CStr(dL0)
                End If
                dL0 = pBreak
                i = i + 1
            Next

            ' As in ET_RenderAspect, the classed field is treated as a string field, so the stored
            ' class strings must equal the dictionary values exactly.
            pUvr.FieldType(0) = True
            pGFL.Renderer = pUvr
            pGFL.DisplayField = sField

            Return True
        Catch
            Return False
        End Try

    End Function

End Class
