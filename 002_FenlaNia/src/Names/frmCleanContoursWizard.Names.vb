' The named values of frmCleanContoursWizard, written from their callers: the id of its hidden
' output chooser caption and its help topic.
Public Module frmCleanContoursWizard_Names

    ''' <summary>Id of the caption of the output chooser.</summary>
    Public Const cSaveShapeCaption As Integer = 248

    ''' <summary>Help topic of the clean contours dialog.</summary>
    Public Const cCleanContours As String = "ETHelp.HLP<CleanContours>"

End Module
