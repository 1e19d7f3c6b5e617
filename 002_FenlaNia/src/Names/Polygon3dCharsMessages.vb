' The texts and names ETS_GPPolygon3dCharsPolygonZTIN.vb reads (there under FenlaNia.GPMessages, a
' name every other GP file gives to the geoprocessing message list; the set was renamed so that
' New GPMessages keeps meaning the message list). Written from that file's uses.
Public Module Polygon3dCharsMessages

    ' tool: name (the factory's), display name, help, metadata
    Public Const sMYETS_GPPolygon3dCharsPolygonZTIN_Name As String = "Polygon3dCharsPolygonZTIN"
    Public Const sGP_3DChars_TI As String = "Polygon 3D Characteristics (Polygon Z TIN)"
    Public Const sETS_HelpURL As String = "\Help\Polygon3dCharsPolygonZTIN.htm"
    Public Const sMYETS_GPPolygon3dCharsPolygonZTIN_XML As String = "Polygon3dCharsPolygonZTIN.xml"

    ' parameters: display names and names
    Public Const sDefInputTinFC As String = "Input polygon Z TIN"
    Public Const sMYInputTinFC As String = "in_tin_fc"
    Public Const sDefPolygonFC As String = "Input polygons"
    Public Const sMYPolygonFC As String = "in_polygon_fc"
    Public Const sOutputTinFC As String = "Output feature class"
    Public Const sOutTinFC As String = "out_fc"

    ' marks a value that comes from a toolbox constraint (resolved by FileTypeResolver)
    Public Const sToolboxConstraint As String = "'"
    ' the two output names that pick the field set (compared with the output's base name)
    Public Const sFieldsConstraint As String = "Constraint"
    Public Const sFieldsAllField As String = "AllFields"

    ' the output fields
    Public Const sFldFace As String = "FACE"
    Public Const sFldType As String = "TYPE"
    Public Const sFldAngle As String = "ANGLE"
    Public Const sFldDip As String = "DIP"
    Public Const sFldSlope As String = "SLOPE"

    ' messages and log lines
    Public Const sFeatureClassNotHaveZ As String = " : the feature class has no Z values."
    Public Const sErrorTINInputParameter As String = " : the output name is not valid."
    Public Const sValError As String = "Validation failed ("
    Public Const sOverwriteExistFileOK As String = " already exists and will be overwritten."
    Public Const sOverwriteExistFileErr As String = " already exists."
    Public Const sMsgExecuteStart As String = "Execution started"
    Public Const sMsgExecuteEnd As String = "Execution ended"
    Public Const sMsgNewLine As String = ""
    Public Const sMsgLogSeparateLine As String = General.LogSeparator
    Public Const sMsgSuccessOK As String = "Execution succeeded"
    Public Const sMsgGenericErr As String = "Error in "
    Public Const sExecError As String = " failed: "

End Module
