' Reports whether an attribute field of a named map layer holds numbers, text or dates, as a type
' word for other code to branch on. The layer is found by name through ET_getLayer, and the
' field's geodatabase type is mapped to that word.
Option Explicit On
Imports FenlaNia
Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

Namespace Global.App
Module FieldTypeHelper

    Private m_pApp As IApplication
    Private m_pMxDoc As IMxDocument
    Private m_pActiveView As IActiveView
    Private m_pMap As IMap

#Region "File Format Checks"

    ''' <summary>
    ''' Neither ByRef argument is changed here. Any exception while finding the layer or field is
    ''' logged and gives "".
    ''' </summary>
    Public Function ET_GetFieldType(ByRef sInLayerName As String, ByRef sFieldName As String) As String
        'check the type of the field and set the type accordingly
        Try
            Dim pFLayer As IFeatureLayer = ET_getLayer(sInLayerName)
            Dim pFClass As IFeatureClass = pFLayer.FeatureClass
            Dim sRetType As String
            Dim lngIndex As Integer, ipField As IField, lngFieldType As Integer

            ' FindField returns -1 when no field has this name, and that index is then used
            ' unchecked on the next line.
            lngIndex = pFClass.FindField(sFieldName)
            ipField = pFClass.Fields.Field(lngIndex)
            lngFieldType = ipField.Type
            ' The four numeric field kinds all map to "NUMBER" and strings to "TEXT". Dates map to
            ' a looked-up text, and every other kind maps to "".
            Select Case lngFieldType
                Case esriFieldType.esriFieldTypeSmallInteger
                    sRetType = "NUMBER"
                Case esriFieldType.esriFieldTypeInteger
                    sRetType = "NUMBER"
                Case esriFieldType.esriFieldTypeSingle
                    sRetType = "NUMBER"
                Case esriFieldType.esriFieldTypeDouble
                    sRetType = "NUMBER"
                Case esriFieldType.esriFieldTypeString
                    sRetType = "TEXT"
                Case esriFieldType.esriFieldTypeDate
                    sRetType = StringTable.sw(103950)
                Case Else
                    sRetType = ""
            End Select
            ET_GetFieldType = sRetType
        Catch ex As Exception
            'notify the user
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "modInputOutput", False)
            ET_GetFieldType = ""
        Finally
        End Try
    End Function
#End Region

End Module
End Namespace
