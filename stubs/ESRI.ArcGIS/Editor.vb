' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Editor: the editor
' extension as the map tools ask it (edit state, operations, snapping), and the edit session the
' user opens in ArcMap on a workspace with a target layer; only the members FenlaNia calls.

Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Editor

    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
        esriStateEditingUnfocused = 2
    End Enum

    ''' <summary>The editor: its state, its display and its operations.</summary>
    Public Interface IEditor
        ReadOnly Property EditState() As esriEditState
        ReadOnly Property Display() As ESRI.ArcGIS.Display.IScreenDisplay
        Sub StartOperation()
        Sub StopOperation(ByVal menuText As String)
        Sub AbortOperation()
        Sub InvertAgent(ByVal loc As IPoint, ByVal hDC As Integer)
        Sub StartEditing(ByVal workspace As ESRI.ArcGIS.Geodatabase.IWorkspace)
        Sub StopEditing(ByVal saveChanges As Boolean)
    End Interface

    ''' <summary>The layer edits go to.</summary>
    Public Interface IEditLayers
        ReadOnly Property CurrentLayer() As ESRI.ArcGIS.Carto.IFeatureLayer
        Sub SetCurrentLayer(ByVal layer As ESRI.ArcGIS.Carto.IFeatureLayer, ByVal subtype As Integer)
    End Interface

    ''' <summary>Moves a point onto the nearest snapping agent's location, if any.</summary>
    Public Interface ISnapEnvironment
        Function SnapPoint(ByVal point As IPoint) As Boolean
    End Interface

    ''' <summary>The editor: editing between StartEditing and StopEditing, which writes the new
    ''' features when asked; with no snapping agents a point is never snapped.</summary>
    Public Class Editor
        Implements IEditor, IEditLayers, ISnapEnvironment
        Private ReadOnly m_display As New ESRI.ArcGIS.Display.ScreenDisplay()
        Private m_operations As Integer
        Private m_editing As Boolean
        Private m_layer As ESRI.ArcGIS.Carto.IFeatureLayer
        Public ReadOnly Property EditState() As esriEditState Implements IEditor.EditState
            Get
                Return If(m_editing, esriEditState.esriStateEditing, esriEditState.esriStateNotEditing)
            End Get
        End Property
        Public Sub StartEditing(ByVal workspace As ESRI.ArcGIS.Geodatabase.IWorkspace) Implements IEditor.StartEditing
            m_editing = True
        End Sub
        ''' <summary>Saving writes every feature class with inserts not yet written.</summary>
        Public Sub StopEditing(ByVal saveChanges As Boolean) Implements IEditor.StopEditing
            If saveChanges Then ESRI.ArcGIS.Geodatabase.ShapefileFeatureClass.SaveUnsaved(Nothing)
            m_editing = False
        End Sub
        Public Sub SetCurrentLayer(ByVal layer As ESRI.ArcGIS.Carto.IFeatureLayer, ByVal subtype As Integer) Implements IEditLayers.SetCurrentLayer
            m_layer = layer
        End Sub
        Public ReadOnly Property Display() As ESRI.ArcGIS.Display.IScreenDisplay Implements IEditor.Display
            Get
                Return m_display
            End Get
        End Property
        Public Sub StartOperation() Implements IEditor.StartOperation
            m_operations += 1
        End Sub
        Public Sub StopOperation(ByVal menuText As String) Implements IEditor.StopOperation
            If m_operations > 0 Then m_operations -= 1
        End Sub
        ''' <summary>Edits are written at once, so an aborted operation only ends.</summary>
        Public Sub AbortOperation() Implements IEditor.AbortOperation
            If m_operations > 0 Then m_operations -= 1
        End Sub
        ''' <summary>The snap agent is drawn on screen only: nothing to do here.</summary>
        Public Sub InvertAgent(ByVal loc As IPoint, ByVal hDC As Integer) Implements IEditor.InvertAgent
        End Sub
        Public ReadOnly Property CurrentLayer() As ESRI.ArcGIS.Carto.IFeatureLayer Implements IEditLayers.CurrentLayer
            Get
                Return If(m_editing, m_layer, Nothing)
            End Get
        End Property
        Public Function SnapPoint(ByVal point As IPoint) As Boolean Implements ISnapEnvironment.SnapPoint
            Return False
        End Function
    End Class

End Namespace
