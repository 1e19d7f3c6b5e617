Option Explicit On

Imports FenlaNia
Namespace Global.App
''' <summary>
''' These are element names for the project file. XML names are case-sensitive, so each value must
''' match the file text exactly, including casing such as "XmajorTickColor". A changed value no
''' longer matches elements written under the old name.
''' </summary>
Module LayerFieldNames

#Region "XML - Project file element names"

    ''' <summary>
    ''' Root element name; ET_loadObjectDefinitions rejects any file whose root element is not
    ''' exactly this, and lf always writes it as the document root.
    ''' </summary>
    Private Const XML_PROJECT As String = "Project"
    ''' <summary>
    ''' lf always writes "1" here.
    ''' </summary>
    Private Const XML_VERSION As String = "Version"
    ''' <summary>
    ''' Holds the sMode passed to lf, and ET_loadObjectDefinitions returns it as projType.
    ''' </summary>
    Private Const XML_PRJTYPE As String = "ProjectType"
    Private Const XML_TITLE As String = "Title"
    ''' <summary>
    ''' Together with XML_LAYER this forms the XPath "Layers/Layer" used by both loaders, so only
    ''' Layer elements directly inside a Layers element under the root are read.
    ''' </summary>
    Private Const XML_LAYERS As String = "Layers"
    Private Const XML_LAYER As String = "Layer"
    Private Const XML_CONT As String = "Control"
    Private Const XML_CVFILLTYPE As String = "ControlFillType"
    Private Const XML_CVFILLCOLOR As String = "ControlFillColor"
    Private Const XML_CVFILLCOLOR_2 As String = "ControlFillColor2"
    Private Const XML_CVFILLTYPE_GRAD As String = "ControlFillGradientStyle"
    Private Const XML_CVFILLTYPE_HATCH As String = "ControlFillHatchStyle"
    Private Const XML_CVCOLORTRANS As String = "ControlFillTransparency"
    Private Const XML_CVBORDERCOLOR As String = "ControlBorderColor"
    Private Const XML_CVBORDERWIDTH As String = "ControlBorderWidth"
    Private Const XML_CVBORDERSTYLE As String = "ControlBorderStyle"
    Private Const XML_CHART As String = "Chart"
    Private Const XML_CHLINESTYLE As String = "ChartLineStyle"
    Private Const XML_CHLINECOLOR As String = "ChartLineColor"
    Private Const XML_CHLINEWIDTH As String = "ChartLineWidth"
    Private Const XML_CHFILLTYPE As String = "ChartFillType"
    Private Const XML_CHFILLCOLOR As String = "ChartFillColor"
    Private Const XML_CHFILLCOLOR_2 As String = "ChartFillColor2"
    Private Const XML_CHFILLTYPE_GRAD As String = "ChartFillGradientStyle"
    Private Const XML_CHFILLTYPE_HATCH As String = "ChartFillHatchStyle"
    Private Const XML_TTITLE As String = "TitleText"
    Private Const XML_TFONT As String = "TitleFont"
    Private Const XML_TCOLOR As String = "TitleColor"
    Private Const XML_TBACKCOLOR As String = "TitleBackColor"
    Private Const XML_TBACKFILLTYPE As String = "TitleBackFillType"
    ''' <summary>
    ''' The constant names and values differ here: TBACKBORDERCOLOR holds "TitleBackLineColor" and
    ''' TBACKVISIBLE holds "TitleBackDisplay". Search by value, not by constant name.
    ''' </summary>
    Private Const XML_TBACKBORDERCOLOR As String = "TitleBackLineColor"
    Private Const XML_TBACKVISIBLE As String = "TitleBackDisplay"
    Private Const XML_TVISIBLE As String = "TitleVisible"
    Private Const XML_TLOCX As String = "TitleLeft"
    Private Const XML_TLOCY As String = "TitleTop"
    Private Const XML_XAXIS As String = "AxisX"
    Private Const XML_XAXISFONT As String = "AxisXFont"
    Private Const XML_XAXISFONTCOLOR As String = "AxisXFontColor"
    ''' <summary>
    ''' X axis tick and grid names start with a lower-case "Xmajor"/"Xminor", unlike "AxisXFont"
    ''' above them.
    ''' </summary>
    Private Const XML_XAXISMAJTICKCOLOR As String = "XmajorTickColor"
    Private Const XML_XAXISMAJTICKLENGTH As String = "XmajorTickLength"
    Private Const XML_XAXISMAJTICKWIDTH As String = "XmajorTickWidth"
    Private Const XML_XAXISMAJTICKVISIBLE As String = "XmajorTickVisible"
    Private Const XML_XAXISMINTICKCOLOR As String = "XminorTickColor"
    Private Const XML_XAXISMINTICKLENGTH As String = "XminorTickLength"
    Private Const XML_XAXISMINTICKWIDTH As String = "XminorTickWidth"
    Private Const XML_XAXISMINTICKVISIBLE As String = "XminorTickVisible"
    Private Const XML_XAXISMAJGRIDCOLOR As String = "XmajorGridColor"
    Private Const XML_XAXISMAJGRIDSTYLE As String = "XmajorGridStyle"
    Private Const XML_XAXISMAJGRIDWIDTH As String = "XmajorGridWidth"
    Private Const XML_XAXISMAJGRIDVISIBLE As String = "XmajorGridVisible"
    Private Const XML_XAXISMINGRIDCOLOR As String = "XminorGridColor"
    Private Const XML_XAXISMINGRIDSTYLE As String = "XminorGridStyle"
    Private Const XML_XAXISMINGRIDWIDTH As String = "XminorGridWidth"
    Private Const XML_XAXISMINGRIDVISIBLE As String = "XminorGridVisible"
    Private Const XML_YAXIS As String = "AxisY"
    Private Const XML_YAXISFONT As String = "AxisYFont"
    Private Const XML_YAXISFONTCOLOR As String = "AxisYFontColor"
    ''' <summary>
    ''' The Y axis names mirror the X axis set one for one, with "Y" in place of "X".
    ''' </summary>
    Private Const XML_YAXISMAJTICKCOLOR As String = "YmajorTickColor"
    Private Const XML_YAXISMAJTICKLENGTH As String = "YmajorTickLength"
    Private Const XML_YAXISMAJTICKWIDTH As String = "YmajorTickWidth"
    Private Const XML_YAXISMAJTICKVISIBLE As String = "YmajorTickVisible"
    Private Const XML_YAXISMINTICKCOLOR As String = "YminorTickColor"
    Private Const XML_YAXISMINTICKLENGTH As String = "YminorTickLength"
    Private Const XML_YAXISMINTICKWIDTH As String = "YminorTickWidth"
    Private Const XML_YAXISMINTICKVISIBLE As String = "YminorTickVisible"
    Private Const XML_YAXISMAJGRIDCOLOR As String = "YmajorGridColor"
    Private Const XML_YAXISMAJGRIDSTYLE As String = "YmajorGridStyle"
    Private Const XML_YAXISMAJGRIDWIDTH As String = "YmajorGridWidth"
    Private Const XML_YAXISMAJGRIDVISIBLE As String = "YmajorGridVisible"
    Private Const XML_YAXISMINGRIDCOLOR As String = "YminorGridColor"
    Private Const XML_YAXISMINGRIDSTYLE As String = "YminorGridStyle"
    Private Const XML_YAXISMINGRIDWIDTH As String = "YminorGridWidth"
    Private Const XML_YAXISMINGRIDVISIBLE As String = "YminorGridVisible"

    ''' <summary>
    ''' Line-of-sight values use a "Vis" prefix rather than the constants' "LOS".
    ''' </summary>
    Private Const XML_LOS As String = "LineOfSight"
    Private Const XML_LOSOBSOFF As String = "VisObserverOffset"
    Private Const XML_LOSTARGOFF As String = "VisTargetOffset"
    Private Const XML_LOSVIS As String = "VisColorVisible"
    Private Const XML_LOSINVIS As String = "VisColorInvisible"
    Private Const XML_LOSLINEWIDTH As String = "VisLineWidth"
    Private Const XML_LOSLINESTYLE As String = "VisLineStyle"
    ''' <summary>
    ''' XML_LOSCOEFEFECT holds "VisEarthCurv"; the constant name and value do not match.
    ''' </summary>
    Private Const XML_LOSCOEFEFECT As String = "VisEarthCurv"
    Private Const XML_LOSREFRAC As String = "VisRefraction"
    Private Const XML_LOSRADIO As String = "VisRadio"
    Private Const XML_LOSREFRACVAL As String = "VisRefractionValue"
    Private Const XML_LOSRADIOVAL As String = "VisRadioValue"
    Private Const XML_LOSDRAWBRK As String = "VisDrawBreaklines"
    Private Const XML_LOSROTANGLE As String = "VisRotationAngle"
    Private Const XML_LOSDELETEPREV As String = "VisDeletePrev"

    ''' <summary>
    ''' Several values below repeat: "Symbol" (XML_SYMBOL, XML_LAYERSYMBOL), "LineColor"
    ''' (XML_LINECOLOR, XML_LINELINECOLOR) and "FillColor" (XML_FILLCOLOR, XML_FILLFILLCOLOR).
    ''' Changing one constant of a pair leaves the other on the old name.
    ''' </summary>
    Private Const XML_NAME As String = "Name"
    ''' <summary>
    ''' lh compares this element's text with StringTable.sw(41447) to decide which layers are
    ''' surfaces, and it also sorts on that test.
    ''' </summary>
    Private Const XML_LTYPE As String = "LayerType"
    ''' <summary>
    ''' lh reads this as the display type; the exact text "Total Curve" on a surface layer picks a
    ''' different profiling call.
    ''' </summary>
    Private Const XML_DTYPE As String = "DisplayType"
    Private Const XML_SRC As String = "Source"
    Private Const XML_SURF As String = "Surface"
    Private Const XML_NAMEFLD As String = "NameField"
    ''' <summary>
    ''' lf writes a Buffer element only for point layers, so lh uses the mere presence of this
    ''' element to treat a saved layer as a point layer.
    ''' </summary>
    Private Const XML_BUFFER As String = "Buffer"
    Private Const XML_ELEVTYP As String = "ElevationType"
    Private Const XML_STACKED As String = "Stacked"
    Private Const XML_CHARTDEFLST As String = "DefinitionList"
    Private Const XML_CHARTDEF As String = "GraphDefinition"
    Private Const XML_VALFIELD As String = "Field"
    Private Const XML_FLDTYP As String = "Type"
    Private Const XML_LABEL As String = "Label"
    Private Const XML_SYMBOL As String = "Symbol"
    Private Const XML_LINETYPE As String = "LineType"
    Private Const XML_FILLCOLOR As String = "FillColor"
    Private Const XML_LINECOLOR As String = "LineColor"
    Private Const XML_SIZE As String = "Size"

    ''' <summary>
    ''' Holds a layer's saved symbology. A layer without it loads with no restored symbology,
    ''' because lh then skips that layer in its restore step.
    ''' </summary>
    Private Const XML_LAYERSYMBOLOGY As String = "Symbology"
    Private Const XML_SYMBOLOGYTYPE As String = "SymbologyType"

    ''' <summary>
    ''' Line and Fill values carry no layer prefix, e.g. "LineWidth" and "FillType".
    ''' </summary>
    Private Const XML_LAYERLINE As String = "Line"
    Private Const XML_LINEWIDTH As String = "LineWidth"
    Private Const XML_LINELINECOLOR As String = "LineColor"
    Private Const XML_LINELINESTYLE As String = "LineStyle"
    Private Const XML_LINELINEVISIBLE As String = "LineVisible"
    Private Const XML_LAYERFILL As String = "Fill"
    Private Const XML_FILLTYPE As String = "FillType"
    Private Const XML_FILLFILLCOLOR As String = "FillColor"
    Private Const XML_FILLFILLCOLOR_2 As String = "FillColor2"
    Private Const XML_FILLFILLHATCH As String = "FillHatch"
    Private Const XML_FILLFILLGRADIENT As String = "FillGradient"
    Private Const XML_FILLFILLTRANSPARENCY As String = "FillTransparency"

    ''' <summary>
    ''' This is the same string as XML_SYMBOL, so both name a "Symbol" element.
    ''' </summary>
    Private Const XML_LAYERSYMBOL As String = "Symbol"
    Private Const XML_SYMBOLBORDER As String = "SymbolBorder"
    Private Const XML_SYMBOLLINEWIDTH As String = "SymbolLineWidth"
    Private Const XML_SYMBOLLINECOLOR As String = "SymbolLineColor"
    Private Const XML_SYMBOLLINESTYLE As String = "SymbolLineStyle"
    Private Const XML_SYMBOLLINEVISIBLE As String = "SymbolLineVisible"
    Private Const XML_SYMBOLFILL As String = "SymbolFill"
    Private Const XML_SYMBOLFILLTYPE As String = "SymbolFillType"
    Private Const XML_SYMBOLFILLCOLOR As String = "SymbolFillColor"
    Private Const XML_SYMBOLFILLCOLOR_2 As String = "SymbolFillColor2"
    Private Const XML_SYMBOLFILLHATCH As String = "SymbolFillHatch"
    Private Const XML_SYMBOLFILLGRADIENT As String = "SymbolFillGradient"
    Private Const XML_SYMBOLFILLTRANSPARENCY As String = "SymbolFillTransparency"
    Private Const XML_SYMBOLSIZE As String = "SymbolSize"
    Private Const XML_SYMBOLTYPE As String = "SymbolType"
    Private Const XML_SYMBOLPOINTVISIBLE As String = "SymbolPointVisible"
    Private Const XML_SYMBOLFONT As String = "SymbolFont"
    Private Const XML_SYMBOLFONTFAMILY As String = "SymbolFontFamily"
    Private Const XML_SYMBOLFONTSIZE As String = "SymbolFontSize"
    Private Const XML_SYMBOLFONTSTYLE As String = "SymbolFontStyle"
    Private Const XML_SYMBOLFONTUNIT As String = "SymbolFontUnit"
    Private Const XML_SYMBOLLABELCOLOR As String = "SymbolLabelColor"
    Private Const XML_SYMBOLLABELBACKGROUND As String = "SymbolLabelBackground"
    Private Const XML_SYMBOLLABELBORDER As String = "SymbolLabelBorder"
    Private Const XML_SYMBOLPRECISION As String = "SymbolPrecision"
    Private Const XML_SYMBOLBACKDISPLAY As String = "SymbolBackDisplay"
    Private Const XML_SYMBOLLABELVISIBLE As String = "SymbolLabelVisible"
    Private Const XML_SYMBOLLABELFROMNAME As String = "SymbolLabelFromName"
    Private Const XML_SYMBOLLABELPOSITION As String = "SymbolLabelPosition"
    Private Const XML_SYMBOLVERTICAL As String = "SymbolVertical"
    ''' <summary>
    ''' Vertical line values drop the "Symbol" prefix. XML_SYMBOLVERTPOINTVISIBLE keeps it
    ''' ("SymbolVerticalVisible"), and it differs from XML_SYMBOLVERTVISIBLE ("VerticalVisible")
    ''' only by that prefix.
    ''' </summary>
    Private Const XML_SYMBOLVERTWIDTH As String = "VerticalWidth"
    Private Const XML_SYMBOLVERTCOLOR As String = "VerticalColor"
    Private Const XML_SYMBOLVERTTYPE As String = "VerticalStyle"
    Private Const XML_SYMBOLVERTVISIBLE As String = "VerticalVisible"
    Private Const XML_SYMBOLVERTPOINTVISIBLE As String = "SymbolVerticalVisible"
    Private Const XML_SYMBOLVISIBLE As String = "SymbolVisible"

    Private Const XML_LAYERPROFVISIBLE As String = "ProfileVisible"
    Private Const XML_LABELPTS As String = "LabelPoints"
    ''' <summary>
    ''' LYR_SYMBOL is "LayerSymbol", a different name from the "Symbol" held by XML_LAYERSYMBOL.
    ''' </summary>
    Private Const LYR_SYMBOL As String = "LayerSymbol"

#End Region

#Region "Project file: save and load"

    ''' <summary>
    ''' Saves the chart's profiles as a project file: the project's mode and title, then one Layer
    ''' element per layer of the chart in its drawing order, with its kind, source, surface, fields
    ''' and symbology. False when the file can't be written.
    ''' </summary>
    Public Function lf(ByVal sFile As String, ByVal sMode As String, ByVal chart As FenlaNia.ZalsaZo.chartControl) As Boolean
        ' Everything is built in memory and saved only at the end. An exception anywhere, such as
        ' a missing property in a CallByName, leaves the target file untouched and returns False.
        Try
            Dim doc As New System.Xml.XmlDocument
            Dim root As System.Xml.XmlElement = doc.CreateElement(XML_PROJECT)
            doc.AppendChild(root)
            AddText(root, XML_VERSION, "1")
            AddText(root, XML_PRJTYPE, sMode)
            ' A chart with no title object still gets an empty Title element, so the element count
            ' per project stays fixed.
            AddText(root, XML_TITLE, If(chart.ChartTitle Is Nothing, String.Empty, chart.ChartTitle.titleText))
            Dim layers As System.Xml.XmlElement = doc.CreateElement(XML_LAYERS)
            root.AppendChild(layers)
            ' Layers are written in the order of colNames, and each profile object is looked up in
            ' ColProfiles by its pName.
            For Each ld As FenlaNia.ZalsaZo.layerDef In chart.colNames
                Dim item As Object = chart.ColProfiles(ld.pName)
                Dim lay As System.Xml.XmlElement = doc.CreateElement(XML_LAYER)
                layers.AppendChild(lay)
                AddText(lay, XML_NAME, ld.pName)
                AddText(lay, XML_LTYPE, ld.pType)
                ' CallByName reads the Type and Source properties late-bound, so these two lines
                ' work for any profile kind that exposes properties of those names; one that lacks
                ' them throws into the Catch.
                AddText(lay, XML_DTYPE, CallByName(item, "Type", CallType.Get))
                AddText(lay, XML_SRC, CallByName(item, "Source", CallType.Get))
                ' Only crossing and point layers carry a surface and a name field. Surface
                ' profiles get neither element, and lh then reads those values back as empty
                ' strings.
                If TypeOf item Is FenlaNia.ZalsaZo.pInter OrElse TypeOf item Is FenlaNia.ZalsaZo.pPoint Then
                    AddText(lay, XML_SURF, CallByName(item, "Surface", CallType.Get))
                    AddText(lay, XML_NAMEFLD, CallByName(item, "NameField", CallType.Get))
                End If
                If TypeOf item Is FenlaNia.ZalsaZo.pPoint Then
                    Dim pp As FenlaNia.ZalsaZo.pPoint = item
                    ' The invariant culture always writes a period as the decimal mark, for
                    ' example "12.5". Val in lh reads numbers the same way whatever the user's
                    ' culture, so the value round-trips.
                    AddText(lay, XML_BUFFER, pp.Buffer.ToString(Globalization.CultureInfo.InvariantCulture))
                    AddText(lay, XML_ELEVTYP, pp.elevationType)
                    ' Boolean.ToString gives "True" or "False"; lh counts only an exact "True" as
                    ' stacked.
                    AddText(lay, XML_STACKED, pp.bStacked.ToString)
                    Dim defs As System.Xml.XmlElement = doc.CreateElement(XML_CHARTDEFLST)
                    lay.AppendChild(defs)
                    For Each gd As FenlaNia.ZalsaZo.graphDefinition In pp.definitionList
                        Dim d As System.Xml.XmlElement = doc.CreateElement(XML_CHARTDEF)
                        defs.AppendChild(d)
                        AddText(d, XML_VALFIELD, gd.pField)
                        AddText(d, XML_FLDTYP, gd.pType)
                        AddText(d, XML_LABEL, gd.pLabel)
                        AddText(d, XML_SYMBOL, gd.pSymbol)
                        AddText(d, XML_LINETYPE, gd.lineType)
                        ' ToArgb gives a signed Int32, so opaque colours are stored as negative
                        ' numbers. For example, opaque red (A=255, R=255) is written as -65536.
                        AddText(d, XML_FILLCOLOR, gd.pColor.ToArgb.ToString)
                        AddText(d, XML_LINECOLOR, gd.pColor2.ToArgb.ToString)
                        AddText(d, XML_SIZE, gd.pSize.ToString(Globalization.CultureInfo.InvariantCulture))
                    Next
                End If
                ' Symbology is written only for layers that have an entry in ColSymbology under
                ' the same name.
                If chart.ColSymbology.Contains(ld.pName) Then
                    Dim ps As FenlaNia.ZalsaZo.profileSymbology = chart.ColSymbology(ld.pName)
                    Dim sym As System.Xml.XmlElement = doc.CreateElement(XML_LAYERSYMBOLOGY)
                    lay.AppendChild(sym)
                    AddText(sym, XML_SYMBOLOGYTYPE, ps.Type)
                    AddText(sym, XML_LAYERPROFVISIBLE, ps.visible.ToString)
                    AddText(sym, XML_LABELPTS, ps.labelPoints.ToString)
                    AddText(sym, LYR_SYMBOL, ps.layerSymbol.ToString)
                    Dim ln As System.Xml.XmlElement = doc.CreateElement(XML_LAYERLINE)
                    sym.AppendChild(ln)
                    AddText(ln, XML_LINEWIDTH, ps.line.width.ToString(Globalization.CultureInfo.InvariantCulture))
                    AddText(ln, XML_LINELINECOLOR, ps.line.color.ToArgb.ToString)
                    ' Enum values are stored by member name through ToString. lh parses these
                    ' names back, so renaming an enum member makes older files unreadable for that
                    ' field.
                    AddText(ln, XML_LINELINESTYLE, ps.line.style.ToString)
                    AddText(ln, XML_LINELINEVISIBLE, ps.line.visible.ToString)
                    Dim fl As System.Xml.XmlElement = doc.CreateElement(XML_LAYERFILL)
                    sym.AppendChild(fl)
                    ' The fill type is stored as a fillType member name; lh turns it back with
                    ' Enum.Parse, which needs an exact member name.
                    AddText(fl, XML_FILLTYPE, ps.fill.pType.ToString)
                    AddText(fl, XML_FILLFILLCOLOR, ps.fill.pColor.ToArgb.ToString)
                    AddText(fl, XML_FILLFILLCOLOR_2, ps.fill.pColor2.ToArgb.ToString)
                    Dim sy As System.Xml.XmlElement = doc.CreateElement(XML_LAYERSYMBOL)
                    sym.AppendChild(sy)
                    AddText(sy, XML_SYMBOLVISIBLE, ps.symbol.visible.ToString)
                    AddText(sy, XML_SYMBOLSIZE, ps.symbol.Size.ToString(Globalization.CultureInfo.InvariantCulture))
                    AddText(sy, XML_SYMBOLTYPE, ps.symbol.Type.ToString)
                    AddText(sy, XML_SYMBOLFILLCOLOR, ps.symbol.Fill.pColor.ToArgb.ToString)
                    AddText(sy, XML_SYMBOLLABELVISIBLE, ps.symbol.labelVisible.ToString)
                End If
            Next
            ' XmlDocument.Save writes the whole document at once and replaces any existing file at
            ' sFile.
            doc.Save(sFile)
            Return True
        Catch ex As Exception
            ' The error is logged with this function's name, and the caller learns of the failure
            ' only through the False result.
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString(), "LayerFieldNames.lf", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens a project file into the chart: every layer it names is profiled again along the line
    ''' from the map's layers of that name (a surface, the line's own Z, a crossing or point layer)
    ''' and gets its saved symbology. Layers the map no longer holds are left out. False when the
    ''' file can't be read or gives no layer.
    ''' </summary>
    Public Function lh(ByVal sFile As String, ByVal chart As FenlaNia.ZalsaZo.chartControl, ByVal pPolyline As ESRI.ArcGIS.Geometry.IPolyline) As Boolean
        Try
            Dim doc As New System.Xml.XmlDocument
            ' A missing file or malformed XML throws here, before the chart is touched, so the
            ' Catch returns False with the chart unchanged.
            doc.Load(sFile)
            Dim layers As New List(Of Object)
            ' This list runs parallel to layers: both get one entry for each layer that produced
            ' an item, so index i in one matches index i in the other.
            Dim syms As New List(Of System.Xml.XmlElement)
            ' Surfaces first: crossing and point layers are laid on theirs.
            Dim nodes As New List(Of System.Xml.XmlElement)
            For Each lay As System.Xml.XmlElement In doc.DocumentElement.SelectNodes(XML_LAYERS & "/" & XML_LAYER)
                nodes.Add(lay)
            Next
            ' Layers whose LayerType matches StringTable.sw(41447) get the key 0 and all others
            ' get 1, so surface layers sort ahead of the rest.
            nodes.Sort(Function(a, b) (If(Text(a, XML_LTYPE) = StringTable.sw(41447), 0, 1)).CompareTo(If(Text(b, XML_LTYPE) = StringTable.sw(41447), 0, 1)))
            For Each lay As System.Xml.XmlElement In nodes
                Dim name As String = Text(lay, XML_NAME)
                Dim dType As String = Text(lay, XML_DTYPE)
                Dim item As Object = Nothing
                If Text(lay, XML_LTYPE) = StringTable.sw(41447) Then
                    ' "Total Curve" profiles are built from the polyline alone; every other
                    ' surface layer is profiled by its saved name.
                    If dType = "Total Curve" Then
                        item = SurfaceLayerHelpers.setProfile(pPolyline)
                    Else
                        item = SurfaceLayerHelpers.ET_updateChartVC(name, pPolyline)
                    End If
                ElseIf lay.SelectSingleNode(XML_BUFFER) IsNot Nothing Then
                    Dim pp As New FenlaNia.ZalsaZo.pPoint(name)
                    pp.Type = dType
                    pp.Source = Text(lay, XML_SRC)
                    pp.Surface = Text(lay, XML_SURF)
                    pp.NameField = Text(lay, XML_NAMEFLD)
                    ' Val reads the leading number with a period decimal mark and gives 0 for
                    ' empty or non-numeric text. For example, "12.5" becomes 12.5 and a missing
                    ' Buffer text becomes 0.
                    pp.Buffer = CSng(Val(Text(lay, XML_BUFFER)))
                    pp.elevationType = Text(lay, XML_ELEVTYP)
                    ' Only the exact text "True" sets stacking; an empty, missing or differently
                    ' cased value gives False.
                    pp.bStacked = Text(lay, XML_STACKED) = True.ToString
                    For Each d As System.Xml.XmlElement In lay.SelectNodes(XML_CHARTDEFLST & "/" & XML_CHARTDEF)
                        Dim gd As New FenlaNia.ZalsaZo.graphDefinition(Text(d, XML_VALFIELD), Text(d, XML_FLDTYP), Text(d, XML_LABEL))
                        gd.pSymbol = Text(d, XML_SYMBOL)
                        gd.lineType = Text(d, XML_LINETYPE)
                        ' This reverses ToArgb from lf: "-65536" gives Val -65536, CInt gives
                        ' -65536, and FromArgb rebuilds opaque red. An empty text gives 0, which
                        ' is fully transparent black.
                        gd.pColor = Color.FromArgb(CInt(Val(Text(d, XML_FILLCOLOR))))
                        gd.pColor2 = Color.FromArgb(CInt(Val(Text(d, XML_LINECOLOR))))
                        gd.pSize = CSng(Val(Text(d, XML_SIZE)))
                        gd.pImage = gd.GetImage()
                        pp.definitionList.Add(gd)
                    Next
                    ' The definitions are passed to the point profiling, so the loop above has to
                    ' fill definitionList before this call.
                    pp.pointList = SurfaceLayerHelpers.ET_fillPointProfile(pPolyline, name, pp.Surface, pp.NameField, pp.Buffer, pp.Type, pp.elevationType, pp.bStacked, pp.definitionList)
                    item = pp
                Else
                    Dim pi As New FenlaNia.ZalsaZo.pInter(name)
                    pi.Type = dType
                    pi.Source = Text(lay, XML_SRC)
                    pi.Surface = Text(lay, XML_SURF)
                    pi.NameField = Text(lay, XML_NAMEFLD)
                    ' The crossing profile is computed from the polyline, the layer name and the
                    ' name field only; the saved Surface is kept on the object but is not passed
                    ' here.
                    pi.pointList = SurfaceLayerHelpers.ET_fillSurfaceProfile(pPolyline, name, pi.NameField)
                    item = pi
                End If
                ' A layer that yields no item is skipped in both lists at once, which keeps layers
                ' and syms aligned.
                If item Is Nothing Then Continue For
                layers.Add(item)
                ' This is Nothing when the layer has no Symbology element; the restore loop checks
                ' for that case.
                syms.Add(CType(lay.SelectSingleNode(XML_LAYERSYMBOLOGY), System.Xml.XmlElement))
            Next
            ' The chart is cleared only after at least one layer was built. A file that yields no
            ' layer returns False and leaves the current chart as it was.
            If layers.Count = 0 Then Return False
            chart.ColProfiles.Clear()
            chart.ColSymbology.Clear()
            chart.ColLabelPoints.Clear()
            chart.colNames.Clear()
            ' The surface profiles first, set up as the profile window sets up its chart; then the
            ' crossing and point layers laid on them.
            For Each item As Object In layers
                ' Only items of type Profile go straight into ColProfiles, keyed by their Name.
                ' configChart below therefore sees just the surface profiles.
                If TypeOf item Is FenlaNia.ZalsaZo.Profile Then chart.ColProfiles.Add(item, CType(item, FenlaNia.ZalsaZo.Profile).Name)
            Next
            chart.configChart()
            For i As Integer = 0 To layers.Count - 1
                ' Items that are not Profiles are handed to addProfile after configChart. Profile
                ' items are already in ColProfiles and are not added a second time.
                If Not TypeOf layers(i) Is FenlaNia.ZalsaZo.Profile Then chart.addProfile(layers(i))
                ' The name is read late-bound so that the same line serves every item kind; it is
                ' the key used in ColSymbology.
                Dim name As String = CStr(CallByName(layers(i), "Name", CallType.Get))
                ' Saved values are applied only when the layer had a Symbology element and the
                ' chart now holds a symbology entry under that name. Otherwise the layer keeps
                ' whatever symbology the chart gave it.
                If syms(i) Is Nothing OrElse Not chart.ColSymbology.Contains(name) Then Continue For
                Dim ps As FenlaNia.ZalsaZo.profileSymbology = chart.ColSymbology(name)
                Dim sym As System.Xml.XmlElement = syms(i)
                ' Visibility defaults to on: only the exact text "False" hides the layer, so a
                ' missing element (empty text) leaves it visible.
                ps.visible = Text(sym, XML_LAYERPROFVISIBLE) <> False.ToString
                ' Point labelling is the opposite case: it turns on only for the exact text
                ' "True".
                ps.labelPoints = Text(sym, XML_LABELPTS) = True.ToString
                Dim ln As System.Xml.XmlElement = sym.SelectSingleNode(XML_LAYERLINE)
                If ln IsNot Nothing Then
                    ps.line.width = CSng(Val(Text(ln, XML_LINEWIDTH)))
                    ps.line.color = Color.FromArgb(CInt(Val(Text(ln, XML_LINELINECOLOR))))
                    ' The dash style is rebuilt from the enum name written by lf.
                    ps.line.style = DrawingStyleParser.getDashStyle(Text(ln, XML_LINELINESTYLE))
                End If
                Dim fl As System.Xml.XmlElement = sym.SelectSingleNode(XML_LAYERFILL)
                If fl IsNot Nothing Then
                    ' Enum.Parse throws on empty or unknown text. The load then ends in the Catch
                    ' with False.
                    ps.fill.pType = CType([Enum].Parse(GetType(FenlaNia.ZalsaZo.fillType), Text(fl, XML_FILLTYPE)), FenlaNia.ZalsaZo.fillType)
                    ps.fill.pColor = Color.FromArgb(CInt(Val(Text(fl, XML_FILLFILLCOLOR))))
                    ps.fill.pColor2 = Color.FromArgb(CInt(Val(Text(fl, XML_FILLFILLCOLOR_2))))
                End If
                Dim sy As System.Xml.XmlElement = sym.SelectSingleNode(XML_LAYERSYMBOL)
                If sy IsNot Nothing Then
                    ' Only the exact text "True" shows the symbol; a missing value hides it.
                    ps.symbol.visible = Text(sy, XML_SYMBOLVISIBLE) = True.ToString
                    ps.symbol.Size = CSng(Val(Text(sy, XML_SYMBOLSIZE)))
                    ps.symbol.Fill.pColor = Color.FromArgb(CInt(Val(Text(sy, XML_SYMBOLFILLCOLOR))))
                End If
            Next
            ' The extent is computed only after every profile is in place and styled, and
            ' configExtent runs after it.
            chart.calculateExtent()
            chart.configExtent()
            Return True
        Catch ex As Exception
            ' The failure is logged under this function's name and reported to the caller only as
            ' False.
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString(), "LayerFieldNames.lh", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists the layers a project file names, each marked STAT_IMPORTED_OK when the map holds a
    ''' layer of that name, else STAT_IMPORTED_ERROR; projType is the file's project type. False,
    ''' with the reason in sMessage, when the file is no project or names no layer.
    ''' </summary>
    Public Function ET_loadObjectDefinitions(ByVal sFile As String, ByRef layerCollection As Collection, ByRef projType As String, ByRef sMessage As String) As Boolean
        ' The collection is replaced before anything can fail, so the caller gets an empty
        ' collection on every False result.
        layerCollection = New Collection
        Try
            Dim doc As New System.Xml.XmlDocument
            doc.Load(sFile)
            ' The root element must exist and be named exactly "Project" (case-sensitive).
            ' Otherwise sMessage receives the file path rather than an exception message.
            If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> XML_PROJECT Then
                sMessage = sFile
                Return False
            End If
            ' projType is set only when the root check passes; on earlier failures it keeps its
            ' incoming value.
            projType = Text(doc.DocumentElement, XML_PRJTYPE)
            Dim mapLayers As Dictionary(Of String, String) = SurfaceLayerHelpers.ETS_GetMapLayers()
            For Each lay As System.Xml.XmlElement In doc.DocumentElement.SelectNodes(XML_LAYERS & "/" & XML_LAYER)
                Dim d As New FenlaNia.ZalsaZo.importDef
                d.pName = Text(lay, XML_NAME)
                d.pType = Text(lay, XML_LTYPE)
                ' A layer counts as found only when its saved name is a key of the map-layer
                ' dictionary. When that dictionary is Nothing, every layer is marked
                ' STAT_IMPORTED_ERROR.
                d.pStatus = If(mapLayers IsNot Nothing AndAlso mapLayers.ContainsKey(d.pName), ETG.STAT_IMPORTED_OK, ETG.STAT_IMPORTED_ERROR)
                layerCollection.Add(d)
            Next
            ' A valid project with no Layer entries is treated like a wrong file: the path goes
            ' into sMessage and the result is False.
            If layerCollection.Count = 0 Then
                sMessage = sFile
                Return False
            End If
            Return True
        Catch ex As Exception
            ' On an exception, sMessage holds the exception text instead of the file path, so the
            ' caller can tell a read error from a wrong file.
            sMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a child element holding the value's ToString text. Nothing becomes an empty element, so
    ''' every name the caller passes is always present in the output.
    ''' </summary>
    Private Sub AddText(ByVal parent As System.Xml.XmlElement, ByVal name As String, ByVal value As Object)
        Dim e As System.Xml.XmlElement = parent.OwnerDocument.CreateElement(name)
        ' ToString uses the current culture, which is why callers pass Single values already
        ' formatted with the invariant culture.
        e.InnerText = If(value Is Nothing, String.Empty, value.ToString)
        parent.AppendChild(e)
    End Sub

    ''' <summary>
    ''' Returns the inner text of the first child matching name, read as a relative XPath. A missing
    ''' element and an empty one both give an empty string, so callers cannot tell them apart.
    ''' </summary>
    Private Function Text(ByVal parent As System.Xml.XmlElement, ByVal name As String) As String
        Dim n As System.Xml.XmlNode = parent.SelectSingleNode(name)
        Return If(n Is Nothing, String.Empty, n.InnerText)
    End Function

#End Region

End Module
End Namespace
