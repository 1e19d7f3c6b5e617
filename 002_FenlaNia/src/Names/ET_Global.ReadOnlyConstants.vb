' The constant set ET_Global.ReadOnlyConstants, written from its callers (read in ETS_GPAnalyzeTIN.vb).
Namespace ET_Global
Public Module ReadOnlyConstants

    ' marker, read in ETS_GPAnalyzeTIN.vb:234
    Public ReadOnly Property cDiskFilePrefix As String
        Get
            Return ETShared.SmartFilePrefix
        End Get
    End Property
    ' field, read in ETS_GPAnalyzeTIN.vb:380
    Public Const cETAnalAdditionalField As String = "ETNLDDTNLF"
    ' field, read in ETS_GPAnalyzeTIN.vb:357
    Public Const cETAnalBackSightField As String = "ETNLBCKSGH"
    ' field, read in ETS_GPAnalyzeTIN.vb:369
    Public Const cETAnalFrontSightField As String = "ETNLFRNTSG"
    ' field, read in ETS_GPAnalyzeTIN.vb:306
    Public Const cETAnalIsTinVertex As String = "ETNLSTNVRT"
    ' field, read in ETS_GPAnalyzeTIN.vb:317
    Public Const cETAnalLeftSideCandidate As String = "ETNLLFTSDC"
    ' param, read in ETS_GPAnalyzeTIN.vb:121
    Public Const cETAnalPolygonInputLayer As String = "etanal_polygon_input_layer"
    ' msg, read in ETS_GPAnalyzeTIN.vb:477
    Public Const cETAnalPolygonNameAlreadyExistsError As String = " etanal polygon name already exists error"
    ' param, read in ETS_GPAnalyzeTIN.vb:133
    Public Const cETAnalPolygonOutputLayer As String = "etanal_polygon_output_layer"
    ' field, read in ETS_GPAnalyzeTIN.vb:328
    Public Const cETAnalRightSideCandidate As String = "ETNLRGHTSD"
    ' field, read in ETS_GPAnalyzeTIN.vb:338
    Public Const cETAnalTriGeomActIdx As String = "ETNLTRGMCT"
    ' field, read in ETS_GPAnalyzeTIN.vb:347
    Public Const cETAnalTriGeomHorIdx As String = "ETNLTRGMHR"
    ' param, read in ETS_GPAnalyzeTIN.vb:144
    Public Const cETAnalazimuthAngle As String = "etanalazimuth_angle"
    ' label, read in ETS_GPAnalyzeTIN.vb:39
    Public Const cETAnalyzeTINDescription As String = "Etanalyze tindescription"
    ' meta, read in ETS_GPAnalyzeTIN.vb:63
    Public Const cETAnalyzeTINMetaData As String = "AnalyzeTIN.xml"
    ' toolname, read in ETS_GPAnalyzeTIN.vb:69
    Public Const cETAnalyzeTINName As String = "AnalyzeTIN"
    ' param, read in ETS_GPAnalyzeTIN.vb:164
    Public Const cETAnalzenithAngle As String = "etanalzenith_angle"
    ' label, read in ETS_GPAnalyzeTIN.vb:142
    Public Const cETAzimuthAngle As String = "Etazimuth angle"
    ' msg, read in ETS_GPAnalyzeTIN.vb:530
    Public Const cETCoreAnalyseTinError As String = "Etcore analyse tin error: "
    ' msg, read in ETS_GPAnalyzeTIN.vb:474
    Public Const cETCoreDeletePolygonFC As String = " etcore delete polygon fc"
    ' msg, read in ETS_GPAnalyzeTIN.vb:292
    Public Const cETCoreNoValidDestinationWorkspace As String = " etcore no valid destination workspace"
    ' msg, read in ETS_GPAnalyzeTIN.vb:531
    Public Const cETCoreReturnIsNothing As String = "Etcore return is nothing"
    ' msg, read in ETS_GPAnalyzeTIN.vb:532
    Public Const cETFunctionLogSectionHeading As String = "Etfunction log section heading"
    ' msg, read in ETS_GPAnalyzeTIN.vb:543
    Public Const cETGeneralError As String = " etgeneral error "
    ' msg, read in ETS_GPAnalyzeTIN.vb:251
    Public Const cETNo3dInputTIN As String = " etno3d input tin"
    ' label, read in ETS_GPAnalyzeTIN.vb:120
    Public Const cETPolygonInputLayer As String = "Etpolygon input layer"
    ' label, read in ETS_GPAnalyzeTIN.vb:131
    Public Const cETPolygonOutputLayer As String = "Etpolygon output layer"
    ' msg, read in ETS_GPAnalyzeTIN.vb:537
    Public Const cETReturnIsNotNothing As String = "Etreturn is not nothing"
    ' msg, read in ETS_GPAnalyzeTIN.vb:521
    Public Const cETStartAnalyseTinOperation As String = "Etstart analyse tin operation"
    ' msg, read in ETS_GPAnalyzeTIN.vb:419
    Public Const cETValidateParameterError1 As String = "Etvalidate parameter error1: "
    ' msg, read in ETS_GPAnalyzeTIN.vb:419
    Public Const cETValidateParameterError2 As String = " etvalidate parameter error2"
    ' label, read in ETS_GPAnalyzeTIN.vb:162
    Public Const cETZenithAngle As String = "Etzenith angle"
    ' case, read in ETS_GPAnalyzeTIN.vb:288
    Public Const cGeoDatabasePostfix As String = ".gdb"
    ' help, read in ETS_GPAnalyzeTIN.vb:57
    Public Const cScriptHelp As String = "\Help\AnalyzeTIN.htm"
    ' case, read in ETS_GPAnalyzeTIN.vb:285
    Public Const cShapefilePostfix As String = ".shp"

End Module
End Namespace
