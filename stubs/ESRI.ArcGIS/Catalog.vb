' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Catalog and CatalogUI: only the types and members that
' FenlaNia calls.

Namespace ESRI.ArcGIS.Catalog
    Public Interface IGxObject
        ReadOnly Property FullName() As String
        ReadOnly Property IsValid() As Boolean
        ReadOnly Property InternalObjectName() As ESRI.ArcGIS.esriSystem.IName
    End Interface
    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
        Sub Reset()
    End Interface
    Public Interface IGxObjectFilter
    End Interface

    ''' <summary>A catalog object: a file or folder by its full path.</summary>
    Public Class GxPath
        Implements IGxObject, IEnumGxObject
        Private m_done As Boolean
        Public Sub New(ByVal path As String)
            FullName = path
        End Sub
        Public ReadOnly Property FullName As String Implements IGxObject.FullName
        Public ReadOnly Property IsValid As Boolean Implements IGxObject.IsValid
            Get
                Return System.IO.File.Exists(FullName) OrElse System.IO.Directory.Exists(FullName)
            End Get
        End Property
        Public ReadOnly Property InternalObjectName As ESRI.ArcGIS.esriSystem.IName Implements IGxObject.InternalObjectName
            Get
                Return New ESRI.ArcGIS.Geodatabase.DatasetName(System.IO.Path.GetFileName(FullName))
            End Get
        End Property
        ''' <summary>As a selection of one object.</summary>
        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            If m_done Then Return Nothing
            m_done = True
            Return Me
        End Function
        Public Sub Reset() Implements IEnumGxObject.Reset
            m_done = False
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.CatalogUI
    Public Interface IGxDialog
        Property ObjectFilter() As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Property Title() As String
        Property Name() As String
        Property AllowMultiSelect() As Boolean
        ReadOnly Property FinalLocation() As ESRI.ArcGIS.Catalog.IGxObject
        Function DoModalSave(ByVal parentWindow As Integer) As Boolean
        Function DoModalOpen(ByVal parentWindow As Integer, ByRef Selection As ESRI.ArcGIS.Catalog.IEnumGxObject) As Boolean
    End Interface
    Public Interface IGxObjectFilterCollection
        Sub AddFilter(ByVal filter As ESRI.ArcGIS.Catalog.IGxObjectFilter, ByVal default_ As Boolean)
    End Interface
    Public Class GxDialogClass
        Implements IGxDialog, IGxObjectFilterCollection
        Public Property ObjectFilter() As ESRI.ArcGIS.Catalog.IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public Property Title() As String Implements IGxDialog.Title
        Public Property Name() As String Implements IGxDialog.Name
        Public Property AllowMultiSelect() As Boolean Implements IGxDialog.AllowMultiSelect
        Public ReadOnly Property FinalLocation() As ESRI.ArcGIS.Catalog.IGxObject Implements IGxDialog.FinalLocation
        ''' <summary>A plain save dialog: the chosen folder is FinalLocation, the file's name Name.</summary>
        Public Function DoModalSave(ByVal parentWindow As Integer) As Boolean Implements IGxDialog.DoModalSave
            ' Unlike the ArcGIS Catalog dialog, this shows the Windows save dialog. parentWindow,
            ' ObjectFilter and AllowMultiSelect are ignored, and an existing file is not flagged
            ' because OverwritePrompt is off.
            Using d As New System.Windows.Forms.SaveFileDialog With {.Title = Title, .FileName = Name, .OverwritePrompt = False}
                If d.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
                _FinalLocation = New ESRI.ArcGIS.Catalog.GxPath(System.IO.Path.GetDirectoryName(d.FileName))
                Name = System.IO.Path.GetFileName(d.FileName)
                Return True
            End Using
        End Function
        ''' <summary>A plain open dialog: the chosen file is the selection.</summary>
        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef Selection As ESRI.ArcGIS.Catalog.IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            ' This shows the Windows open dialog instead. The filter is not applied, and only one
            ' file can be chosen whatever AllowMultiSelect says.
            Using d As New System.Windows.Forms.OpenFileDialog With {.Title = Title}
                If d.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
                Selection = New ESRI.ArcGIS.Catalog.GxPath(d.FileName)
                _FinalLocation = New ESRI.ArcGIS.Catalog.GxPath(System.IO.Path.GetDirectoryName(d.FileName))
                Name = System.IO.Path.GetFileName(d.FileName)
                Return True
            End Using
        End Function
        Public Sub AddFilter(ByVal filter As ESRI.ArcGIS.Catalog.IGxObjectFilter, ByVal default_ As Boolean) Implements IGxObjectFilterCollection.AddFilter
            ' ArcObjects keeps every added filter and marks the default one. Here the last filter
            ' replaces ObjectFilter, and default_ is ignored.
            ObjectFilter = filter
        End Sub
    End Class
    ''' <summary>
    ''' These filter classes are empty, so they filter nothing here, unlike ArcObjects, where they
    ''' limit what the dialog lists.
    ''' </summary>
    Public Class GxFilterFeatureClassesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Class GxFilterdBASEFilesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Class GxFilterTextFilesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Class GxFilterWorkspacesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Class GxFilterBasicTypesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Interface ISpatialReferenceDialog2
        Function DoModalEdit(ByVal spatialReference As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal isXYOnly As Boolean, ByVal isZ As Boolean, ByVal isM As Boolean, ByVal isPrecision As Boolean, ByVal isDomain As Boolean, ByVal isTolerance As Boolean, ByVal isResolution As Boolean, ByVal hWnd As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface
    Public Class SpatialReferenceDialog
        Implements ISpatialReferenceDialog2
        Public Function DoModalEdit(ByVal spatialReference As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal isXYOnly As Boolean, ByVal isZ As Boolean, ByVal isM As Boolean, ByVal isPrecision As Boolean, ByVal isDomain As Boolean, ByVal isTolerance As Boolean, ByVal isResolution As Boolean, ByVal hWnd As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference Implements ISpatialReferenceDialog2.DoModalEdit
            ' Plain: the reference is accepted as it is.
            Return spatialReference
        End Function
    End Class
End Namespace
