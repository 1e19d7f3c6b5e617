' Rotates the profile line around its start point and moves a playback position along the current
' polyline, and sets up the tree list of profile layers (expansion, check boxes, icons, tooltips,
' row decoration and drag-and-drop). Playback state is shared through WindowInterop. RunningTotal
' is the distance reached, SegmentLength is the step size and CurrentPolyline is the line.
' IsLoaded and IsBusy are stop flags that the rotation and play loops poll, and those loops call
' Application.DoEvents so a stop-button click can run mid-loop. After each move
' SurfaceLayerHelpers.AnimateProfile redraws and UpdateButtonStates re-enables buttons from
' RunningTotal, and most handlers log exceptions instead of raising them.
Imports System.Math
Imports App
Imports BrightIdeasSoftware
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

#Region "properties"

#End Region

#Region "UI -  form db"

    ''' <summary>
    ''' Turns the profile line one VisRotationAngle step at a time, rebuilding the profile after
    ''' each step, for a full turn unless stopped. With an angle of 15 the loop runs CInt(360/15) =
    ''' 24 steps of -15 degrees each.
    ''' </summary>
    Private Sub RotateCounterClockwise(e As Object, g As EventArgs) Handles RotateLeftButton.Click

        Try

            ' Degrees are converted to radians and negated relative to RotateClockwise, so an
            ' angle of 10 becomes -0.1745.
            Dim dAngle As Double = (AppConfig.Settings.VisRotationAngle * -1) * PI / 180
            ' The pivot is the line's start, which rotating around itself leaves in place, so
            ' every step turns around the same point.
            Dim pPointM As IPoint = _profilePolyline.FromPoint
            ' IsLoaded serves as the run flag here: it is cleared on start and set by
            ' StopAnimation.
            WindowInterop.IsLoaded = False

            ' An angle of 0 makes 360/0 Infinity, and CInt then throws, which is caught and logged
            ' without rotating.
            For pLoop = 1 To CInt(360 / AppConfig.Settings.VisRotationAngle)
                ' The flag is checked before each step, so a stop click handled during the
                ' previous DoEvents prevents any further rotation.
                If WindowInterop.IsLoaded = True Then Exit For
                Dim pTransform As ITransform2D = CType(_profilePolyline, ITransform2D)
                pTransform.Rotate(pPointM, dAngle)
                ' Rotate changes the geometry in place, and it is stored back into the field that
                ' updateProfileCreation reads.
                _profilePolyline = CType(pTransform, IPolyline)
                updateProfileCreation()
                ' DoEvents lets the form repaint between steps and lets the stop button's click
                ' handler run.
                System.Windows.Forms.Application.DoEvents()
            Next

        Catch ex As Exception
            ' The log text joins a string-table prefix, the exception message and the version
            ' string, and the path joins the form name with a per-handler suffix.
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(70728)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same loop as RotateCounterClockwise, with the same pivot, step count and stop flag, but with
    ''' the angle not negated.
    ''' </summary>
    Private Sub RotateClockwise(e As Object, g As EventArgs) Handles RotateRightButton.Click

        Try

            Dim dAngle As Double = (AppConfig.Settings.VisRotationAngle * 1) * PI / 180
            Dim pPointM As IPoint = _profilePolyline.FromPoint
            WindowInterop.IsLoaded = False

            For pLoop = 1 To CInt(360 / AppConfig.Settings.VisRotationAngle)
                If WindowInterop.IsLoaded = True Then Exit For
                Dim pTransform As ITransform2D = CType(_profilePolyline, ITransform2D)
                pTransform.Rotate(pPointM, dAngle)
                _profilePolyline = CType(pTransform, IPolyline)
                updateProfileCreation()
                System.Windows.Forms.Application.DoEvents()
            Next

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(70771)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only affects a rotation loop that is running; the next rotation resets the flag to False.
    ''' </summary>
    Private Sub StopAnimation(e As Object, g As EventArgs) Handles RotateStopButton.Click

        WindowInterop.IsLoaded = True
    End Sub

    ''' <summary>
    ''' Recomputes visibility on demand, and any failure is logged.
    ''' </summary>
    Private Sub UpdateVisibilityClick(e As Object, g As EventArgs) Handles UpdateVisibilityButton.Click

        Try
            updateVisibility()
        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(70812)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the position forward one SegmentLength, clamped to the polyline length, then redraws.
    ''' With a length of 100, a segment of 30 and a total of 90, the sum 120 exceeds 100, so the
    ''' total becomes exactly 100.
    ''' </summary>
    Private Sub StepForward(e As Object, g As EventArgs) Handles ClearSelectionButton.Click

        Try
            Dim pPolyLength As Double = (WindowInterop.CurrentPolyline.Length)
            ' Clamping to the exact length lets UpdateButtonStates recognise the end by equality.
            If ((WindowInterop.RunningTotal + WindowInterop.SegmentLength) > pPolyLength) Then
                WindowInterop.RunningTotal = pPolyLength
            Else
                WindowInterop.RunningTotal += WindowInterop.SegmentLength
            End If

            SurfaceLayerHelpers.AnimateProfile()
            UpdateButtonStates()
        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(70845)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the position back one SegmentLength, clamped at zero. With a total of 20 and a segment
    ''' of 30 the result is 0, not -10.
    ''' </summary>
    Private Sub StepBackward(e As Object, g As EventArgs) Handles CollapseButton.Click

        Try
            ' Using <= means that landing exactly on zero also takes the assignment, so the start
            ' is stored as exactly 0.
            If ((WindowInterop.RunningTotal - WindowInterop.SegmentLength) <= (0)) Then
                WindowInterop.RunningTotal = 0
            Else
                WindowInterop.RunningTotal -= WindowInterop.SegmentLength
            End If

            SurfaceLayerHelpers.AnimateProfile()
            UpdateButtonStates()
        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(70882)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Advances segment by segment until the end of the line, redrawing and yielding to the UI each
    ''' time. The stop button is enabled only while this loop runs. With SegmentLength 0 the total
    ''' never grows, so the loop ends only through the stop button.
    ''' </summary>
    Private Sub PlayForward(e As Object, g As EventArgs) Handles HelpButton.Click

        Try
            ' The length is read once, so the end test uses the line as it was when play began.
            Dim pPolyLength As Double = (WindowInterop.CurrentPolyline.Length)
            WindowInterop.IsBusy = False
            SelectAllButton.Enabled = True

            ' The clamp below makes the total reach the length exactly, which ends the loop.
            Do Until WindowInterop.RunningTotal >= pPolyLength
                ' IsBusy is set by StopPlayback during DoEvents. Returning skips the final
                ' UpdateButtonStates, because StopPlayback has already called it.
                If WindowInterop.IsBusy = True Then
                    SelectAllButton.Enabled = False
                    Return
                End If

                If ((WindowInterop.RunningTotal + WindowInterop.SegmentLength) > pPolyLength) Then
                    WindowInterop.RunningTotal = pPolyLength
                Else
                    WindowInterop.RunningTotal += WindowInterop.SegmentLength
                End If

                SurfaceLayerHelpers.AnimateProfile()
                System.Windows.Forms.Application.DoEvents()
            Loop

            UpdateButtonStates()
        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(70919)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of PlayForward: steps back until the total reaches 0, with the same IsBusy stop check
    ''' and the same stop-button handling.
    ''' </summary>
    Private Sub PlayBackward(e As Object, g As EventArgs) Handles ExpandButton.Click

        Try
            WindowInterop.IsBusy = False
            SelectAllButton.Enabled = True
            Do Until WindowInterop.RunningTotal <= (0)
                If WindowInterop.IsBusy = True Then
                    SelectAllButton.Enabled = False
                    Return
                End If

                If ((WindowInterop.RunningTotal - WindowInterop.SegmentLength) <= 0) Then
                    WindowInterop.RunningTotal = 0
                Else
                    WindowInterop.RunningTotal -= WindowInterop.SegmentLength
                End If

                SurfaceLayerHelpers.AnimateProfile()
                System.Windows.Forms.Application.DoEvents()
            Loop

            UpdateButtonStates()
        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(70956)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Setting IsBusy makes a running play loop return at its next check, and the button states are
    ''' refreshed at once.
    ''' </summary>
    Private Sub StopPlayback(e As Object, g As EventArgs) Handles SelectAllButton.Click

        Try
            WindowInterop.IsBusy = True
            UpdateButtonStates()
        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(70993)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the profile from the current polyline. It halts playback, zeroes the distance
    ''' counters, hides the tree toolbar, clears two groups of graphics and redraws the line under
    ''' the first group's key. The line is held in pPoly before CurrentPolyline is cleared, so
    ''' newProfile still receives it.
    ''' </summary>
    Private Sub ResetProfile(e As Object, g As EventArgs) Handles ResetProfileButton.Click

        Try
            Dim pPoly As IPolyline = WindowInterop.CurrentPolyline

            ' IsBusy is set first so that a play loop still running stops at its next check.
            WindowInterop.IsBusy = True
            WindowInterop.RunningTotal = 0
            WindowInterop.MeasuredLength = 0
            WindowInterop.SegmentLength = 0
            TreeToolStrip.Visible = False
            GraphicElementHelpers.ETS_DeleteGraphicElements(StringTable.sw(43355), True, False)
            GraphicElementHelpers.ETS_DeleteGraphicElements(StringTable.sw(66797), True, False)
            GraphicElementHelpers.ETS_DrawPolyline(pPoly, True, StringTable.sw(43355), 16711680, 1, 0)
            ' CurrentPolyline is cleared only after the drawing call above has used the saved
            ' reference.
            WindowInterop.CurrentPolyline = Nothing

            bAnimation = False

            newProfile(pPoly)

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71024)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Widens the animation height range so that it covers every Profile and pPoint item, starting
    ''' from the control's current min and max. Items of other types are ignored. If the current
    ''' range is 100..500 and a profile's minimum is 80, pMin becomes 80 and the extent is
    ''' reconfigured to 80..500.
    ''' </summary>
    Private Sub ComputeHeightExtent(e As Object, g As EventArgs) Handles HeightExtentButton.Click

        Try
            Dim pMax As Single
            Dim pMin As Single = cControl.minHeight
            pMax = cControl.maxHeight

            For Each obj In cControl.ColProfiles

                If TypeOf obj Is FenlaNia.ZalsaZo.Profile Then
                    Dim pObj As FenlaNia.ZalsaZo.Profile = CType(obj, FenlaNia.ZalsaZo.Profile)
                    If CSng(pObj.MinHeight) < pMin Then pMin = CSng(pObj.MinHeight)
                    If CSng(pObj.MaxHeight) > pMax Then pMax = CSng(pObj.MaxHeight)
                ElseIf TypeOf obj Is FenlaNia.ZalsaZo.pPoint Then
                    Dim pObj As FenlaNia.ZalsaZo.pPoint = CType(obj, FenlaNia.ZalsaZo.pPoint)
                    ' A pPoint height equal to -1000000000 is skipped, so it never widens the
                    ' range.
                    If pObj.MinHeight <> -1000000000 Then
                        If CSng(pObj.MinHeight) < pMin Then pMin = CSng(pObj.MinHeight)
                    End If
                    If pObj.MaxHeight <> -1000000000 Then
                        If CSng(pObj.MaxHeight) > pMax Then pMax = CSng(pObj.MaxHeight)
                    End If
                End If
            Next
            ' The extent is reconfigured only when the range actually grew; otherwise it is left
            ' untouched.
            If pMin < cControl.minHeight Or pMax > cControl.maxHeight Then
                cControl.configAnimationExtent(pMin, pMax)
            End If

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(70812)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Enables step and play buttons from the position. At 0 the backward pair (CollapseButton,
    ''' ExpandButton) is disabled; at the line's end the forward pair (ClearSelectionButton,
    ''' HelpButton) is disabled; otherwise all four are enabled. Exact equality works because every
    ''' move clamps to exactly 0 or the length.
    ''' </summary>
    Private Sub UpdateButtonStates()

        Try
            ' Up and down allowed

            Select Case WindowInterop.RunningTotal
                Case Is = 0
                    CollapseButton.Enabled = False
                    ExpandButton.Enabled = False
                    ClearSelectionButton.Enabled = True
                    HelpButton.Enabled = True
                ' If the line length is 0, the first case matches first, so the forward buttons
                ' stay enabled.
                Case Is = WindowInterop.CurrentPolyline.Length
                    CollapseButton.Enabled = True
                    ExpandButton.Enabled = True
                    ClearSelectionButton.Enabled = False
                    HelpButton.Enabled = False
                Case Else
                    CollapseButton.Enabled = True
                    ExpandButton.Enabled = True
                    ClearSelectionButton.Enabled = True
                    HelpButton.Enabled = True
            End Select
            ' Pause and stop allowed
            SelectAllButton.Enabled = False

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71053)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

#End Region

#Region "layer selection"

    ''' <summary>
    ''' Wires the tree list's delegates for expansion, children, icon, check state, tooltip and row
    ''' formatting, then loads colNames as the root rows. Drops are allowed only between rows, and
    ''' HandleModelDrop filters them further.
    ''' </summary>
    Private Sub InitializeTree()

        Try
            ProfileTreeList.CanExpandGetter = AddressOf CanExpandItem
            ProfileTreeList.ChildrenGetter = AddressOf GetChildren
            ProfileColumn.ImageGetter = AddressOf GetRowImage
            ProfileTreeList.CheckStateGetter = AddressOf GetCheckState
            ProfileTreeList.CheckStatePutter = AddressOf SetCheckState
            ProfileTreeList.CellToolTipGetter = AddressOf GetCellToolTip

            Dim pDropSink As New SimpleDropSink()
            pDropSink.CanDropBetween = True
            pDropSink.CanDropOnItem = False
            pDropSink.CanDropOnSubItem = False
            pDropSink.CanDropOnBackground = False
            ProfileTreeList.DropSink = pDropSink
            ProfileTreeList.DragSource = New SimpleDragSource()

            ' The renderer is cast, changed to hide connector lines, and assigned back.
            Dim pRenderer As TreeListView.TreeRenderer = CType(ProfileTreeList.TreeColumnRenderer, TreeListView.TreeRenderer)
            pRenderer.IsShowLines = False
            ProfileTreeList.TreeColumnRenderer = pRenderer
            ' Tri-state check boxes let header rows show Indeterminate, as GetCheckState returns
            ' for them.
            ProfileTreeList.TriStateCheckBoxes = True
            ProfileTreeList.SetObjects(cControl.colNames)

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71082)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rows with an empty pType get their own image; all other rows get no icon.
    ''' </summary>
    Private Function GetRowImage(o As Object) As Object

        Try
            Dim profObj As FenlaNia.ZalsaZo.layerDef = o
            If profObj.pType = String.Empty Then
                Return profObj.pImage
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71105)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rows with an empty pType always show Indeterminate. For other rows the state comes from the
    ''' visible flag of the ColSymbology entry keyed by pName, and a failed lookup is logged and
    ''' shown as Unchecked.
    ''' </summary>
    Private Function GetCheckState(e As Object) As CheckState

        Try
            Dim profObj As FenlaNia.ZalsaZo.layerDef = e

            Select Case profObj.pType
                Case Is = String.Empty
                    Return System.Windows.Forms.CheckState.Indeterminate
                Case Else
                    Dim pPSymb As FenlaNia.ZalsaZo.profileSymbology = cControl.ColSymbology.Item(profObj.pName)
                    If pPSymb.visible = True Then
                        Return System.Windows.Forms.CheckState.Checked
                    Else
                        Return System.Windows.Forms.CheckState.Unchecked
                    End If
            End Select

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71142)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
            Return System.Windows.Forms.CheckState.Unchecked
        End Try
    End Function

    ''' <summary>
    ''' Ignores the requested state g and toggles the symbology's visible flag instead, returning
    ''' the new state. A visible layer becomes Unchecked and a hidden one becomes Checked, while
    ''' empty-pType rows stay Indeterminate.
    ''' </summary>
    Private Function SetCheckState(e As Object, g As CheckState) As CheckState

        Try

            Dim profObj As FenlaNia.ZalsaZo.layerDef = e

            Select Case profObj.pType
                Case Is = String.Empty
                    Return System.Windows.Forms.CheckState.Indeterminate
                Case Else
                    Dim pPSymb As FenlaNia.ZalsaZo.profileSymbology = cControl.ColSymbology.Item(profObj.pName)
                    If pPSymb.visible = True Then
                        pPSymb.visible = False
                        Return System.Windows.Forms.CheckState.Unchecked
                    Else
                        pPSymb.visible = True
                        Return System.Windows.Forms.CheckState.Checked
                    End If
            End Select

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71189)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
            Return System.Windows.Forms.CheckState.Unchecked
        End Try
    End Function

    ''' <summary>
    ''' Builds the tooltip from the row's pType. The first kind shows the name and the Profile's
    ''' Type, the next two kinds show the name and their pointList count, and any other kind shows
    ''' only the name. A failure returns an empty tooltip.
    ''' </summary>
    Private Function GetCellToolTip(col As BrightIdeasSoftware.OLVColumn, model As Object) As String

        Try
            Dim subOwner As FenlaNia.ZalsaZo.layerDef = model
            If subOwner.pType = StringTable.sw(41447) Then
                Dim member As FenlaNia.ZalsaZo.Profile = cControl.ColProfiles.Item(subOwner.pName)
                Return subOwner.pName & StringTable.sw(71236) & member.Type & StringTable.sw(71259)
            ElseIf subOwner.pType = StringTable.sw(41281) Then
                Dim member As FenlaNia.ZalsaZo.pPoint = cControl.ColProfiles.Item(subOwner.pName)
                Dim countert = member.pointList.Count
                Return subOwner.pName & StringTable.sw(71262) & countert.ToString & StringTable.sw(71269)
            ElseIf subOwner.pType = StringTable.sw(41589) Then
                Dim member As FenlaNia.ZalsaZo.pInter = cControl.ColProfiles.Item(subOwner.pName)
                Dim countert = member.pointList.Count
                Return subOwner.pName & StringTable.sw(71262) & countert.ToString & StringTable.sw(71269)
            Else
                Return subOwner.pName

            End If
        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71286)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
            Return String.Empty

        End Try
    End Function

    ''' <summary>
    ''' Only rows with an empty pType are leaves; every other row reports that it can expand, and
    ''' errors also return False.
    ''' </summary>
    Private Function CanExpandItem(e As Object) As Boolean

        Try
            Dim profObj As FenlaNia.ZalsaZo.layerDef = e
            Select Case profObj.pType
                Case Is = String.Empty

                    Return False
                Case Else
                    Return True
            End Select

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71327)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
            Return False
        End Try

    End Function

#End Region

#Region " FormatRow event handler "

    ''' <summary>
    ''' Outlines the active profile's row with a semi-transparent firebrick border, 3 px wide with
    ''' rounded corners, and clears the border on other rows. It then adds a label-point image when
    ''' that layer's symbology has labelPoints set.
    ''' </summary>
    Private Sub FormatRow(sender As Object, e As BrightIdeasSoftware.FormatRowEventArgs) Handles ProfileTreeList.FormatRow

        Try
            Dim wObj As FenlaNia.ZalsaZo.layerDef = e.Model
            ' When no profile is active, any existing row border is left as it was.
            If cControl.activeProfile <> String.Empty Then
                If wObj.pName = cControl.activeProfile Then
                    Dim pRBC As New RowBorderDecoration()
                    pRBC.BorderPen = New Pen(Color.FromArgb(128, Color.Firebrick))
                    pRBC.BorderPen.Width = 3.0F
                    pRBC.BoundsPadding = New Size(-1, -3)
                    Dim pBrush As New SolidBrush(Color.Transparent)
                    pRBC.FillBrush = pBrush
                    pRBC.CornerRounding = 5.0F

                    e.Item.Decoration = pRBC
                Else
                    e.Item.Decoration = Nothing
                End If
            End If

            ' Rows without a symbology entry are not given the label image.
            If Not cControl.ColSymbology.Contains(wObj.pName) Then Return

            Dim tmpSymb As FenlaNia.ZalsaZo.profileSymbology = cControl.ColSymbology.Item(wObj.pName)
            If tmpSymb.labelPoints = True Then
                e.Item.Decorations.Add(New ImageDecoration(ImageResources.LabelPoint, System.Drawing.ContentAlignment.MiddleRight))
            End If

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71375)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rejects drags of empty-pType rows and drops that have no target row; anything else is
    ''' allowed as a move. Only the first dragged model is checked.
    ''' </summary>
    Private Sub HandleModelDrop(sender As Object, e As BrightIdeasSoftware.ModelDropEventArgs) Handles ProfileTreeList.ModelCanDrop

        Try
            Dim targetObj As FenlaNia.ZalsaZo.layerDef
            Dim sourceObj As FenlaNia.ZalsaZo.layerDef = e.SourceModels(0)
            If sourceObj IsNot Nothing Then
                If sourceObj.pType = String.Empty Then
                    e.Effect = DragDropEffects.None
                    Return
                End If
            End If

            targetObj = e.TargetModel
            If targetObj Is Nothing Then
                e.Effect = DragDropEffects.None
                Return
            End If

            e.Effect = DragDropEffects.Move

        Catch ex As Exception
            Dim sErr As String = (StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString())
            Dim sPath As String = Me.Name & StringTable.sw(71410)
            LogFile.ET_WriteLogEntry(sErr, sPath, False)
        End Try
    End Sub

#End Region

End Class
