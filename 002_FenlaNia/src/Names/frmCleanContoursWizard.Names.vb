' The named values of frmCleanContoursWizard, written from their callers: the ids of its hidden
' output chooser caption and of the layer type it lists, and its help topic.
Public Module frmCleanContoursWizard_Names

    ''' <summary>Id of the caption of the output chooser.</summary>
    Public Const cSaveShapeCaption As Integer = 248

    ''' <summary>Id of the layer-type text it asks LayerFinder for: the line layers, the same
    ''' text id frmCleanSpikes asks with.</summary>
    Public Const ETDefaultLang As Integer = 41308

    ''' <summary>Help topic of the clean contours dialog.</summary>
    Public Const cCleanContours As String = "ETHelp.HLP<CleanContours>"

End Module
