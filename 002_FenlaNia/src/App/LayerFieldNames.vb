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

    Private Const XML_PROJECT As String = "Project"
    Private Const XML_VERSION As String = "Version"
    Private Const XML_PRJTYPE As String = "ProjectType"
    Private Const XML_TITLE As String = "Title"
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
    Private Const XML_LTYPE As String = "LayerType"
    Private Const XML_DTYPE As String = "DisplayType"
    Private Const XML_SRC As String = "Source"
    Private Const XML_SURF As String = "Surface"
    Private Const XML_NAMEFLD As String = "NameField"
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

End Module
End Namespace
