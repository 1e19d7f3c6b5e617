' GraphicElementHelpers members that only the map tools call: the graphics selection
' dialog of ETS_SelectGraphics, written from its caller and from ElementSelectionForm's controls.
Imports FenlaNia
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

Namespace Global.App
Partial Module GraphicElementHelpers

    ''' <summary>The name given to every name or type in the selection dialog's lists.</summary>
    Friend Const ALL_GRAPHICS As String = "<All>"

    ''' <summary>The graphics of the focus map, in drawing order.</summary>
    Private Function MapGraphics() As List(Of IElement)
        Dim gc As IGraphicsContainer = CType(CType(ETHelperFunctions.m_App.Document, IMxDocument).FocusMap, IGraphicsContainer)
        Dim l As New List(Of IElement)
        gc.Reset()
        Dim e As IElement = gc.Next()
        While e IsNot Nothing
            l.Add(e)
            e = gc.Next()
        End While
        Return l
    End Function

    ''' <summary>
    ''' Opens the graphics selection dialog, its lists filled with the names and the types of the
    ''' focus map's graphics (each once, after an entry for all).
    ''' </summary>
    Public Sub ETS_PopulateGraphicsDialog()
        Dim frm As New ElementSelectionForm()
        frm.NamesComboBox.Items.Add(ALL_GRAPHICS)
        frm.TypesComboBox.Items.Add(ALL_GRAPHICS)
        For Each e As IElement In MapGraphics()
            Dim p As IElementProperties = TryCast(e, IElementProperties)
            If p Is Nothing Then Continue For
            If Not String.IsNullOrEmpty(p.Name) AndAlso Not frm.NamesComboBox.Items.Contains(p.Name) Then frm.NamesComboBox.Items.Add(p.Name)
            If Not String.IsNullOrEmpty(p.Type) AndAlso Not frm.TypesComboBox.Items.Contains(p.Type) Then frm.TypesComboBox.Items.Add(p.Type)
        Next
        frm.NamesComboBox.SelectedIndex = 0
        frm.TypesComboBox.SelectedIndex = 0
        frm.SelectedLabel.Text = ET_CountSelectedGraphics().ToString()
        frm.Show()
    End Sub

    ''' <summary>Selects the focus map's graphics of that name and that type (ALL_GRAPHICS: any), as a
    ''' new selection or added to the current one; returns how many are selected.</summary>
    Public Function ETS_SelectGraphicsByNameAndType(ByVal sName As String, ByVal sType As String, ByVal bAdd As Boolean) As Integer
        Dim sel As IGraphicsContainerSelect = CType(CType(ETHelperFunctions.m_App.Document, IMxDocument).FocusMap, IGraphicsContainerSelect)
        If Not bAdd Then sel.UnselectAllElements()
        For Each e As IElement In MapGraphics()
            Dim p As IElementProperties = TryCast(e, IElementProperties)
            If p Is Nothing Then Continue For
            If (sName = ALL_GRAPHICS OrElse p.Name = sName) AndAlso (sType = ALL_GRAPHICS OrElse p.Type = sType) Then sel.SelectElement(e)
        Next
        Return sel.ElementSelectionCount
    End Function

End Module
End Namespace
