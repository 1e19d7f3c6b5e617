#Region "Imports statements"

Imports System.Windows.Forms 'INFO: Access Windows Forms functionality
Imports ESRI.ArcGIS.Framework 'INFO: Access the "Application" object.
Imports Microsoft.VisualBasic.Constants
Imports App.SurfaceLayerHelpers
Imports App.SpatialFunctions
Imports App.LogFile
Imports System.IO 'INFO: Access to StreamWritter and FileStream
Imports ESRI.ArcGIS.Geometry 'INFO: Access to ArcGIS Geometry
Imports ESRI.ArcGIS.esriSystem 'INFO: Access to ArcGIS System

#End Region

''' <summary>
''' Dialog that shows one profile's points, or the merged points of all profiles, and writes the
''' grid to a file. Surface choices other than the all-surfaces entry come from outside this class.
''' </summary>
Public Class frmETS_SaveData
    'Form that manage the data and its exportation to CSV file. It's created when we open a profile.
    Private mainProfileForm As frmETS_Profile
    ''' <summary>
    ''' This must be set before a surface is chosen. Every station is turned back into map X/Y on
    ''' this line.
    ''' </summary>
    Public pPolyline As IPolyline 'Polyline of the profile to be exported to CSV

#Region "New Form constructor"
    ''' <summary>
    ''' The all-surfaces entry is added first. Any other item added later must name a profile in
    ''' ColProfiles.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            'Set the main Form
            mainProfileForm = mainForm

            'Add element to the combobox
            SurfaceComboBox.Items.Add(ETConstant.EMPTY_SURFACE_NAME)

        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "Buttons events"
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        'INFO: Export the select surface to CSV

        Try
            'Variables definition and initialisation
            Dim pDialogResult As DialogResult
            Dim bWriteCSV As Boolean

            'Define the CSV file
            pDialogResult = SaveDialog.ShowDialog
            ' Cancelling the file dialog leaves this form open and the grid unchanged.
            If pDialogResult = DialogResult.OK Then
                Using objWriter As New StreamWriter(SaveDialog.FileName)
                    'Write the data
                    bWriteCSV = writeDataInCSV(objWriter)
                End Using

                If bWriteCSV = True Then
                    MsgBox("DataGridView data successfully saved to: " + SaveDialog.FileName)
                Else
                    MsgBox("DataGridView data couldn't be saved!")
                End If

                'Change the return code and close the form
                Me.DialogResult = DialogResult.OK
                ' The form closes with OK even when the write failed. Only the message box tells
                ' the two apart.
                Me.Close()
            End If

        Catch ex As Exception
            ' An exception here, such as the file being unwritable, is logged and leaves the form
            ' open.
            Call ET_WriteLogEntry("Operation fails: " + ex.Message + ET_GetVerString, _
                    Me.Name + ":btnExport_Click", False)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelActionButton.Click
        'INFO: Cancels the operations and closes the window without save

        Try
            'Closes the window
            Me.DialogResult = DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "ComboBox - Text change event"
    ''' <summary>
    ''' With a DropDownList combo this fires on each new selection and rebuilds the grid from
    ''' scratch.
    ''' </summary>
    Private Sub cmbSurface_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurfaceComboBox.TextChanged, SurfaceComboBox.SelectedIndexChanged
        'INFO. Manage the event OnTextChanged of the surfaceName element to populate the datagridview

        'Variables definition and initialisation
        Dim newRowDataGrid As Integer
        Dim currentRow As DataGridViewRow
        Dim pColumn As Object
        Dim pColumnName As String
        Dim pProfile As ZalsaZo.Profile
        Dim pProfilePoint As ZalsaZo.profPoint
        Dim bStationPresent As Boolean

        Try
            Dim surfaceName As String = SurfaceComboBox.Text
            ' QueryPoint overwrites this one point on every station. Cells receive X and Y as
            ' Double values, so earlier rows keep their numbers.
            Dim pStationPoint As IPoint = New PointClass
            Dim vectorStationCoor As New List(Of Double)

            'Clear the datagridview
            SurfaceGrid.Rows.Clear()

            If SurfaceComboBox.Text = ETConstant.EMPTY_SURFACE_NAME Then
                ' Columns 0-2 (X, Y, Station) come from the designer. Only the surface columns
                ' from index 3 on are dropped.
                While SurfaceGrid.ColumnCount > 3
                    SurfaceGrid.Columns.RemoveAt(3)
                End While

                'If all surfaces have to be extracted
                For Each pColumn In SurfaceComboBox.Items
                    pColumnName = pColumn.ToString
                    If pColumnName <> ETConstant.EMPTY_SURFACE_NAME Then
                        Call SurfaceGrid.Columns.Add(pColumnName, pColumnName)
                        pProfile = mainProfileForm.cControl.ColProfiles.Item(pColumnName)
                        For Each pProfilePoint In pProfile.pointList
                            ' Stations are merged by exact Double equality. For example, A at 0,
                            ' 10, 20 and B at 0, 15 give rows 0, 10, 15, 20 after sorting.
                            bStationPresent = vectorStationCoor.Contains(pProfilePoint.Station)
                            If bStationPresent = False Then
                                Call vectorStationCoor.Add(pProfilePoint.Station)
                            End If
                        Next
                    End If
                Next

                'Sort the vector
                vectorStationCoor.Sort()

                'For each point (station load) of the polyline
                For Each stationCoord As Double In vectorStationCoor
                    'Get point to stationCoord
                    pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, stationCoord, False, pStationPoint)

                    newRowDataGrid = SurfaceGrid.Rows.Add()
                    currentRow = SurfaceGrid.Rows(newRowDataGrid)
                    currentRow.Cells("colX").Value = pStationPoint.X
                    currentRow.Cells("colY").Value = pStationPoint.Y
                    currentRow.Cells("colStation").Value = stationCoord

                    'For each surface append a new column
                    For Each surfaceColumn As Object In SurfaceComboBox.Items
                        pColumnName = surfaceColumn.ToString
                        If pColumnName <> ETConstant.EMPTY_SURFACE_NAME Then
                            ' In this mode heights are looked up at each merged point, not read
                            ' from the profile points. A surface can then get a value at a station
                            ' it never sampled.
                            currentRow.Cells(pColumnName).Value = ETdirectChargeInfo(pColumnName, _
                                        pStationPoint)
                        End If
                    Next
                Next
                Return
            End If

            'Only the selected surface is extracted
            While SurfaceGrid.ColumnCount > 3
                SurfaceGrid.Columns.RemoveAt(3)
            End While
            ' The column name equals the surface name, so the height cell below can be found by
            ' the combo text.
            Call SurfaceGrid.Columns.Add(SurfaceComboBox.Text, SurfaceComboBox.Text)
            pProfile = mainProfileForm.cControl.ColProfiles.Item(surfaceName)

            'For each point of the profile
            For Each pProfilePoint In pProfile.pointList
                'Get point to station
                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, pProfilePoint.Station, False, pStationPoint)

                newRowDataGrid = SurfaceGrid.Rows.Add()
                currentRow = SurfaceGrid.Rows(newRowDataGrid)
                currentRow.Cells("colX").Value = pStationPoint.X
                currentRow.Cells("colY").Value = pStationPoint.Y
                currentRow.Cells("colStation").Value = pProfilePoint.Station
                currentRow.Cells(SurfaceComboBox.Text).Value = pProfilePoint.Height
            Next
        Catch ex As Exception
            Call ET_WriteLogEntry("Operation fails: " + ex.Message + ET_GetVerString, _
                    Me.Name + ":Cmb_Surface_TextChanged", False)
        End Try

    End Sub
#End Region

#Region "Extended data access"
    ''' <summary>
    ''' The caller owns the writer and closes it. Headers and cells are joined with the same
    ''' separator and one line per row.
    ''' </summary>
    Private Function writeDataInCSV(ByVal objWriter As StreamWriter) As Boolean
        'INFO: Export the content of the datagridview to csv file
        'RETURNS: True if export if succesful, false otherwise

        'Variables definition and initialisation
        Dim objRow As DataGridViewRow
        Dim rowInd As Integer
        Dim colInd As Integer
        Dim valueToEx As String
        Dim cvsSeparator As String = ","

        Try
            'Write the titles
            For colInd = 0 To SurfaceGrid.Columns.Count - 1
                objWriter.Write(SurfaceGrid.Columns.Item(colInd).HeaderText)
                'If this is not the last datagridview column...
                If colInd < SurfaceGrid.Columns.Count - 1 Then
                    objWriter.Write(cvsSeparator)
                End If
            Next

            'First go line
            objWriter.WriteLine()

            'Write the values
            For rowInd = 0 To SurfaceGrid.Rows.Count - 1
                objRow = SurfaceGrid.Rows(rowInd)
                'For each datagridview value
                For colInd = 0 To objRow.Cells.Count - 1
                    'Get the value, with a point for decimals so a comma only separates fields
                    valueToEx = Convert.ToString(objRow.Cells(colInd).Value, Globalization.CultureInfo.InvariantCulture)
                    'Write it
                    objWriter.Write(valueToEx)
                    'If this is no the last element
                    If colInd < objRow.Cells.Count - 1 Then
                        objWriter.Write(cvsSeparator)
                    End If
                Next
                'First go line
                objWriter.WriteLine()
            Next

            'Return true value
            writeDataInCSV = True

        Catch ex As Exception
            Call ET_WriteLogEntry("Operation fails: " + ex.Message + ET_GetVerString, Me.Name + _
                                    ":writeData", False)
            writeDataInCSV = False
        End Try
    End Function
#End Region

End Class
