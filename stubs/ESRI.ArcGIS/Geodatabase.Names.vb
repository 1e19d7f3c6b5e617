' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Geodatabase: only the types and members that
' FenlaNia calls.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface ISelectionSet
        ReadOnly Property Count() As Integer
    End Interface
    Public Interface IWorkspace2
        ReadOnly Property NameExists(ByVal DatasetType As esriDatasetType, ByVal Name As String) As Boolean
    End Interface
    Public Interface IDatasetName
        Property Name() As String
    End Interface
    Public Interface IEnumDatasetName
        Function [Next]() As IDatasetName
    End Interface
    Public Interface IFeatureWorkspaceManage
        Function CanDelete(ByVal aName As ESRI.ArcGIS.esriSystem.IName) As Boolean
        Sub DeleteByName(ByVal aName As IDatasetName)
    End Interface
    Public Interface IWorkspaceName
        Property ConnectionProperties() As ESRI.ArcGIS.esriSystem.IPropertySet
        Property WorkspaceFactoryProgID() As String
        ReadOnly Property WorkspaceFactory() As IWorkspaceFactory
    End Interface
    Public Class WorkspaceName
        Implements IWorkspaceName
        Public Property ConnectionProperties() As ESRI.ArcGIS.esriSystem.IPropertySet Implements IWorkspaceName.ConnectionProperties
        Public Property WorkspaceFactoryProgID() As String Implements IWorkspaceName.WorkspaceFactoryProgID
        Public ReadOnly Property WorkspaceFactory() As IWorkspaceFactory Implements IWorkspaceName.WorkspaceFactory
            Get
                Dim id As String = If(WorkspaceFactoryProgID, "")
                ' A ProgID without these words, or no ProgID, gives the shapefile factory.
                ' ArcObjects instead creates the factory that its ProgID names.
                If id.IndexOf("Raster", StringComparison.OrdinalIgnoreCase) >= 0 Then Return New ESRI.ArcGIS.DataSourcesRaster.RasterWorkspaceFactory
                If id.IndexOf("FileGDB", StringComparison.OrdinalIgnoreCase) >= 0 Then Return New ESRI.ArcGIS.DataSourcesGDB.FileGDBWorkspaceFactory
                If id.IndexOf("Access", StringComparison.OrdinalIgnoreCase) >= 0 Then Return New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
                Return New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
            End Get
        End Property
    End Class
    Public Class FieldChecker
        Public Property ValidateWorkspace() As IWorkspace
        ''' <summary>Replaces each character a file name can't hold, and a leading digit, by an underscore; returns the count of changes.</summary>
        Public Function ValidateTableName(ByVal TableName As String, ByRef FixedName As String) As Integer
            ' ValidateWorkspace is never read, so no rules of a particular workspace are checked,
            ' unlike ArcObjects, which validates against that workspace.
            Dim chars() As Char = If(TableName, "").ToCharArray()
            Dim changes As Integer = 0
            For i As Integer = 0 To chars.Length - 1
                If Not (Char.IsLetterOrDigit(chars(i)) OrElse chars(i) = "_"c) OrElse (i = 0 AndAlso Char.IsDigit(chars(i))) Then
                    chars(i) = "_"c : changes += 1
                End If
            Next
            FixedName = New String(chars)
            Return changes
        End Function
    End Class

    ''' <summary>A dataset's name in a folder workspace.</summary>
    Public Class DatasetName
        Implements IDatasetName, IName
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
        Public Property Name As String Implements IDatasetName.Name
    End Class

    Public Class EnumDatasetName
        Implements IEnumDatasetName
        Private ReadOnly m_names As List(Of IDatasetName)
        Private m_index As Integer
        Public Sub New(ByVal names As List(Of IDatasetName))
            m_names = names
        End Sub
        Public Function [Next]() As IDatasetName Implements IEnumDatasetName.Next
            If m_index >= m_names.Count Then Return Nothing
            m_index += 1
            Return m_names(m_index - 1)
        End Function
    End Class

    Partial Public Class FolderWorkspace
        Implements IFeatureWorkspaceManage

        ''' <summary>The shapefiles, grids and TIN folders in the folder, by name.</summary>
        Public ReadOnly Property DatasetNames(ByVal DatasetType As esriDatasetType) As IEnumDatasetName Implements IWorkspace.DatasetNames
            Get
                Dim names As New List(Of IDatasetName)
                For Each f As String In System.IO.Directory.GetFileSystemEntries(PathName)
                    Dim ext As String = System.IO.Path.GetExtension(f).ToLowerInvariant()
                    If {".shx", ".dbf", ".prj", ".cpg", ".xml"}.Contains(ext) Then Continue For
                    Dim kind As esriDatasetType = StandInData.KindOf(f)
                    If kind <> esriDatasetType.esriDTAny AndAlso (DatasetType = esriDatasetType.esriDTAny OrElse DatasetType = kind) Then
                        names.Add(New DatasetName(System.IO.Path.GetFileNameWithoutExtension(f)))
                    End If
                Next
                Return New EnumDatasetName(names)
            End Get
        End Property

        Public Overloads Function CanDelete(ByVal aName As IName) As Boolean Implements IFeatureWorkspaceManage.CanDelete
            ' This is always True for any name, where ArcObjects reports whether the dataset can
            ' be deleted.
            Return True
        End Function

        Public Sub DeleteByName(ByVal aName As IDatasetName) Implements IFeatureWorkspaceManage.DeleteByName
            StandInData.DeletePath(System.IO.Path.Combine(PathName, aName.Name))
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesGDB
    ''' <summary>
    ''' Both geodatabase factories are the shapefile factory under another name here, unlike
    ''' ArcObjects, where they open geodatabases.
    ''' </summary>
    Public Class FileGDBWorkspaceFactory
        Inherits ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
    End Class
    Public Class AccessWorkspaceFactory
        Inherits ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
    End Class
End Namespace
