' Shows statistics for one elevation profile and can save them as a CSV file. Choosing a name in
' SurfaceComboBox looks up that profile through the main form. The code walks the profile's points
' in pairs, sums distances and angles, and fills StatsGrid with header/value rows. The Export
' button writes those rows to a file through ET_Stats_ExportToCSV and then closes the form with
' OK. The constructor must set mainForm before any combo box event runs, since the handler reads
' profiles through it.
Imports System.IO
Imports FenlaNia.ZalsaZo
Imports App

Public Class frmETS_Stats

    ''' <summary>
    ''' Set only in the constructor, and read by SurfaceComboBox_TextChanged to reach ColProfiles.
    ''' </summary>
    Private mainForm As frmETS_Profile

    Public pPolyline As ESRI.ArcGIS.Geometry.IPolyline


#Region "Start up"
    '------------------------------------------------------------------------------------
    Public Sub New(ByRef mainForm As frmETS_Profile)

        'Call your standard VB.NET InitializeComponent
        InitializeComponent()

        Try
            '
            Me.mainForm = mainForm

            ' The header column gets the control background colour and the value column is
            ' right-aligned, so the grid reads as a label/value table.
            With StatsGrid
                Dim col As DataGridViewColumn = .Columns("colHeader")
                col.DefaultCellStyle.BackColor = SystemColors.Control

                col = .Columns("colValue")
                col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End With

        Catch ex As Exception
            ' Errors are logged and not rethrown, so the form is still created even if styling
            ' fails.
            Call LogFile.ET_WriteLogEntry("Error " & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ".New", False)
        End Try

    End Sub


#End Region

    Private Sub ExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportButton.Click

        Try

            ' launch save file dialog
            If SaveDialog.ShowDialog() = DialogResult.OK Then

                ' open stream writer based on user's selection
                Dim CSVStream As New StreamWriter(SaveDialog.FileName)
                Dim exportOK As Boolean
                ' The Using block disposes the writer before the message box appears, so the file
                ' is flushed and closed by the time the user is told it was saved.
                Using CSVStream

                    exportOK = ET_Stats_ExportToCSV(CSVStream)

                End Using

                If exportOK Then
                    Dim msgRes As MsgBoxResult = MsgBox(ET_INF_FILE_SAVED & SaveDialog.FileName)
                Else
                    Dim msgRes As MsgBoxResult = MsgBox(ET_INF_FILE_SAVE_FAILED)
                End If

                ' The form closes with OK after any attempt that reached this point, whether the
                ' export succeeded or failed.
                DialogResult = DialogResult.OK
                Me.Close()

            End If
        Catch ex As Exception
            Call LogFile.ET_WriteLogEntry("Error " & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ".btnExport_Click", False)
        End Try


    End Sub

    Private Sub DismissButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DismissButton.Click

        Try
            Me.DialogResult = DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Bound to both TextChanged and SelectedIndexChanged, so one pick can recompute twice.
    ''' Clearing the rows at the start of each run keeps the grid from filling with duplicates.
    ''' </summary>
    Private Sub SurfaceComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurfaceComboBox.TextChanged, SurfaceComboBox.SelectedIndexChanged

        Try

            ' get the currently selected surface from the combo box
            Dim profileName As String

            profileName = SurfaceComboBox.Text

            StatsGrid.Rows.Clear()

            Dim lOCount As Integer = 0

            Dim dMaxAscentAngle As Double = 0.0
            Dim dMaxDescentAngle As Double = 0.0

            Dim dElevChange As Double = 0.0

            Dim dSlopeDistance As Double = 0.0
            Dim dGripDistance As Double = 0.0

            Dim dDescentDistance As Double = 0.0
            Dim dAscentDistance As Double = 0.0

            Dim dDescentUp As Double = 0.0
            Dim dDescentRun As Double = 0.0
            Dim dAscentUp As Double = 0.0
            Dim dAscentRun As Double = 0.0

            Dim dFlatDistance As Double = 0.0

            Dim dMinZ As Double = 0.0
            Dim dMaxZ As Double = 0.0

            Dim currentPoint, previousPoint As profPoint

            Dim humahumaProfiule As Profile

            ' If the lookup throws, the catch below logs it and the grid stays empty.
            humahumaProfiule = mainForm.cControl.ColProfiles.Item(profileName)

            For Each currentPoint In humahumaProfiule.pointList

                ' The first point only seeds previousPoint and the min/max values. If it has no
                ' usable height, the 999999/-999999 seeds let the first valid height replace both.
                If lOCount = 0 Then
                    previousPoint = currentPoint
                    If previousPoint.Height <> -1000000000.0 Then
                        dMinZ = previousPoint.Height
                        dMaxZ = previousPoint.Height
                    Else
                        dMinZ = 999999
                        dMaxZ = -999999
                    End If

                    ' Skips the pair work but still reaches the counter increment, so later points
                    ' are handled as pairs.
                    GoTo ET_Continue
                End If

                Dim st As Double
                ' dElevChange sums station steps, which gives the total horizontal run that is
                ' shown under ET_STF_DIST_LONG.
                st = currentPoint.Station - previousPoint.Station
                dElevChange += st
                ' A pair counts toward slope statistics only if neither height equals
                ' -1000000000.0. Otherwise its station step goes to dGripDistance.
                If previousPoint.Height <> -1000000000.0 And currentPoint.Height <> -1000000000.0 Then
                    ' get the height difference to the preceding point
                    Dim updown As Double
                    updown = currentPoint.Height - previousPoint.Height
                    ' For example, st = 10 and updown = 10 give 45 degrees, and temp is about
                    ' 14.14.
                    Dim dz As Double = System.Math.Atan2(updown, st)
                    Dim degrees As Double = dz * (180 / Math.PI)

                    Dim temp As Double
                    temp = Math.Sqrt((st * st) + (updown * updown))
                    dSlopeDistance += temp

                    ' The sign of the angle picks ascent, descent or flat. Descent rises are
                    ' negative, so dDescentUp becomes a negative sum.
                    If degrees > 0.0 Then
                        ' up slope
                        dAscentDistance += temp
                        dAscentRun += st
                        dAscentUp += updown

                        If degrees > dMaxAscentAngle Then dMaxAscentAngle = degrees
                    ElseIf degrees < 0.0 Then
                        ' down slope

                        dDescentDistance += temp
                        dDescentRun += st
                        dDescentUp += updown
                        If Math.Abs(degrees) > dMaxDescentAngle Then dMaxDescentAngle = Math.Abs(degrees)
                    Else
                        ' flat
                        dFlatDistance += st
                    End If

                    ' see if we have a new max/min elevation
                    If currentPoint.Height < dMinZ Then dMinZ = currentPoint.Height
                    ' Min and max are checked only inside this branch, so a point whose
                    ' predecessor had no height is never compared.
                    If currentPoint.Height > dMaxZ Then dMaxZ = currentPoint.Height
                Else
                    dGripDistance += st
                End If


                ' previousPoint moves forward even past heightless points, so the next step's st
                ' is measured from that point.
                previousPoint = currentPoint
ET_Continue:
                lOCount += 1
            Next

            ' calculate the slopes
            Dim dSlopeAngle As Double = 0.0
            Dim dMinAscentAngle As Double = 0.0

            ' Gives the overall ascent angle from the total rise over the total run, not a mean of
            ' the pair angles. For example, rises of 3 over 4 and 1 over 6 give Atan2(4, 10),
            ' about 21.8 degrees.
            If dAscentDistance > 0.0 Then
                Dim dz As Double = System.Math.Atan2(dAscentUp, dAscentRun)
                dSlopeAngle = Math.Abs(dz * (180 / Math.PI))
            Else
                dSlopeAngle = 0.0
            End If

            ' Gives the same overall angle for descents. Abs makes it positive, and it is stored
            ' in dMinAscentAngle and shown under ET_STF_MIN_ASCENT_ANG_TXT.
            If dDescentDistance > 0.0 Then
                Dim dz As Double = System.Math.Atan2(dDescentUp, dDescentRun)
                dMinAscentAngle = Math.Abs(dz * (180 / Math.PI))
            Else
                dMinAscentAngle = 0.0
            End If


            ' now format the stats
            Dim rId As Integer
            Dim aRow As DataGridViewRow

            ' Rows are added in a fixed order. The flat and grip rows appear only when their
            ' totals are above zero, so the row count can vary.
            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STATISTICS & ":"
            aRow.Cells("colValue").Value = profileName

            'Stats
            '-----------------------------------------------------------
            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STF_DIST_LONG
            aRow.Cells("colValue").Value = dElevChange.ToString(ET_NumFormat)


            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_FLOW_DIST_TXT
            aRow.Cells("colValue").Value = dSlopeDistance.ToString(ET_NumFormat)

            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STF_MINZ_TXT
            aRow.Cells("colValue").Value = dMinZ.ToString(ET_NumFormat)

            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STF_MAXZ_TXT
            aRow.Cells("colValue").Value = dMaxZ.ToString(ET_NumFormat)


            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STF_ASCENT_DIST_TXT
            aRow.Cells("colValue").Value = dAscentDistance.ToString(ET_NumFormat)

            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STF_DESC_DIST_TXT
            aRow.Cells("colValue").Value = dDescentDistance.ToString(ET_NumFormat)

            If dFlatDistance > 0.0 Then
                rId = StatsGrid.Rows.Add()
                aRow = StatsGrid.Rows(rId)
                aRow.Cells("colHeader").Value = ET_STF_FLAT_DIST_TXT
                aRow.Cells("colValue").Value = dFlatDistance.ToString(ET_NumFormat)
            End If

            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STF_SLOPE_ANG_TXT
            aRow.Cells("colValue").Value = dSlopeAngle.ToString(ET_NumFormat)

            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STF_MIN_ASCENT_ANG_TXT
            aRow.Cells("colValue").Value = dMinAscentAngle.ToString(ET_NumFormat)

            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STF_MAX_ASCENT_ANG_TXT
            aRow.Cells("colValue").Value = dMaxAscentAngle.ToString(ET_NumFormat)

            rId = StatsGrid.Rows.Add()
            aRow = StatsGrid.Rows(rId)
            aRow.Cells("colHeader").Value = ET_STF_MAX_DESCENT_ANG_TXT

            aRow.Cells("colValue").Value = dMaxDescentAngle.ToString(ET_NumFormat)

            If dGripDistance > 0.0 Then
                rId = StatsGrid.Rows.Add()
                aRow = StatsGrid.Rows(rId)
                aRow.Cells("colHeader").Value = ET_STF_GRIP_DIST_TXT
                aRow.Cells("colValue").Value = dGripDistance.ToString(ET_NumFormat)
            End If

        Catch ex As Exception
            Call LogFile.ET_WriteLogEntry("Error " & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ".cmbSurface_TextChanged", False)
        End Try

    End Sub

    ''' <summary>
    ''' Writes each grid row as its cell values joined by commas, with no quoting. Returns False if
    ''' any write or cell conversion throws.
    ''' </summary>
    Private Function ET_Stats_ExportToCSV(ByVal CSVStream As StreamWriter) As Boolean

        Const csvSeparator As String = ","

        Try

            Dim iRow As Integer
            Dim rowCount As Integer

            Dim iCol As Integer
            Dim colCount As Integer

            Dim gridRow As DataGridViewRow

            rowCount = StatsGrid.Rows.Count - 1

            For iRow = 0 To rowCount
                gridRow = StatsGrid.Rows(iRow)
                colCount = gridRow.Cells.Count - 1
                For iCol = 0 To colCount
                    ' A cell whose Value is Nothing throws here, and the catch then returns False.
                    CSVStream.Write(gridRow.Cells(iCol).Value.ToString)
                    ' The separator goes only between cells, so no row ends with a trailing comma.
                    If iCol < gridRow.Cells.Count - 1 Then CSVStream.Write(csvSeparator)
                Next iCol
                CSVStream.WriteLine()
            Next iRow

            Return True
        Catch ex As Exception
            Call LogFile.ET_WriteLogEntry("Error " & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ".pbnHelp_Click", False)
            ' The caller uses False to show ET_INF_FILE_SAVE_FAILED instead of the saved message.
            Return False
        End Try
    End Function

End Class
