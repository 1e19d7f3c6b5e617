' PENDING (cmds helper): the raster calculator dialog as ETSRasterCalc names it, so the command
' builds while frmETG_RasterCalc waits for its own issue. The lead drops this when it is in.
Partial Public Class frmETG_RasterCalc
    Inherits System.Windows.Forms.Form
End Class

Namespace Global.App
    ' PENDING (cmds helper): App.LayerFinder is not in the build yet (it needs the raster helpers
    ' and the layer-type constants); ETHelperFunctions and SpatialFunctions call its ET_getLayer.
    ' This is that one lookup, for the lead to drop when LayerFinder.vb comes in.
    Partial Module LayerFinder
        ''' <summary>The first feature layer of the focus map named etLayName, or Nothing.</summary>
        Public Function ET_getLayer(ByRef etLayName As String) As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pApp As ESRI.ArcGIS.Framework.IApplication = FenlaNia.ETHelperFunctions.m_App
            Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
            Dim uid As New ESRI.ArcGIS.esriSystem.UID
            uid.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
            Dim layers As ESRI.ArcGIS.Carto.IEnumLayer = pDoc.FocusMap.Layers(uid, True)
            Dim l As ESRI.ArcGIS.Carto.ILayer = layers.Next()
            While l IsNot Nothing
                If l.Name = etLayName Then Return CType(l, ESRI.ArcGIS.Carto.IFeatureLayer)
                l = layers.Next()
            End While
            Return Nothing
        End Function
    End Module
End Namespace
