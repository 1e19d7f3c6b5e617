Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports FenlaNia.ZalsaZo
Imports BrightIdeasSoftware
Imports App

Public Class frmETS_AddLayer

    Public profNames As List(Of String)
    Public layerNames As List(Of String)
    Dim layerType As String
    Public displayType As String
    Public defList As New List(Of graphDefinition)

    ''' <summary>
    ''' Help texts set here replace the designer values. Errors are ignored so the form is still
    ''' built.
    ''' </summary>
    Public Sub New()
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()

        'setting the help text of each page
        Try
            FirstPage.HelpText = StringTable.GetStringSYS(51090)
            SecondPage.HelpText = StringTable.GetStringSYS(51944)
            ThirdPage.HelpText = StringTable.GetStringSYS(52572)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmETS_AddLayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Filling-up layer list
        If layerNames.Count > 0 Then
            cmbLay.Items.Clear()
            For Each pName In layerNames
                cmbLay.Items.Add(pName)
            Next
        End If

        'filling-up profile name list
        addProfName()

        'filling-up record dropdown
        RecordTypeCombo.Items.Clear()
        RecordTypeCombo.Items.Add(StringTable.GetStringSYS(50835))
        RecordTypeCombo.Items.Add(StringTable.GetStringSYS(50854))
        RecordTypeCombo.Items.Add(StringTable.GetStringSYS(50865))

        'filling-up graph dropdown 
        DisplayTypeCombo.Items.Clear()
        DisplayTypeCombo.Items.Add(StringTable.GetStringSYS(41281))
        DisplayTypeCombo.Items.Add(StringTable.GetStringSYS(41292))
        DisplayTypeCombo.Items.Add(StringTable.GetStringSYS(41301))

        'filling-up default list
        buildListOfEnv(defList)

    End Sub

    ''' <summary>
    ''' KeyPreview is on, so these keys reach the form before the focused control. Escape closes
    ''' without the confirmation asked by Cancel.
    ''' </summary>
    Private Sub frmETS_AddLayer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub AddWizard_HelpClick() Handles AddWizard.HelpClick
    End Sub

    Private Sub AddWizard_CancelClick() Handles AddWizard.CancelClick
        Dim CheckWizard As MsgBoxResult = MsgBox(StringTable.GetStringSYS(50884), MsgBoxStyle.Question + MsgBoxStyle.YesNo, StringTable.GetStringSYS(50969))

        If CheckWizard = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs the check that matches the page being moved to, so its buttons start in the right
    ''' state.
    ''' </summary>
    Private Sub AddWizard_OnMoveNext(ByVal pendingPage As NorlaTro.WizardPage) Handles AddWizard.OnMoveNext
        If pendingPage Is SecondPage Then
            checkDefinition()
        ElseIf pendingPage Is ThirdPage Then
            checkListLength()
        End If
    End Sub

    Private Sub AddWizard_FinishClick() Handles AddWizard.FinishClick
        Try
            ' DialogResult is set before Close so the caller sees OK. Closing any other way leaves
            ' it unset.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFeatLay As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim SpaRef As ISpatialReference
        Dim pFClass As IFeatureClass
        Dim spRefL3 As IProjectedCoordinateSystem
        Dim GridCoordUnit As IUnit
        Dim spRefGeo As IGeographicCoordinateSystem
        Dim GeoCoordUnit As IUnit

        'Identification of the feature layer
        pFeatLay = LayerFinder.ET_getLayer(cmbLay.Text)

        'Collecting the layer geodataset.
        pFClass = pFeatLay.FeatureClass
        pGeoDataset = pFClass
        SpaRef = pGeoDataset.SpatialReference

        'verifications on the layer to determine what kind of geometry we have.
        Select Case pFClass.ShapeType
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                layerType = StringTable.GetStringSYS(41281)
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                layerType = StringTable.GetStringSYS(41308)
            Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                layerType = StringTable.GetStringSYS(50994)
        End Select

        'Getting the unit from the layer stringRef
        If TypeOf SpaRef Is IProjectedCoordinateSystem Then
            spRefL3 = SpaRef
            GridCoordUnit = spRefL3.CoordinateUnit
            UnitsLabel.Text = GridCoordUnit.Name.ToUpper

        ElseIf TryCast(SpaRef, IGeographicCoordinateSystem) IsNot Nothing Then
            spRefGeo = SpaRef
            GeoCoordUnit = spRefGeo.CoordinateUnit
            UnitsLabel.Text = GeoCoordUnit.Name.ToUpper
        Else
            UnitsLabel.Text = StringTable.GetStringSYS(28414)
        End If


        'Adding information to on-screen environment list
        addEnvInfo(cmbLay.Text)

        'reinitializing the info set for the format.
        defList.Clear()
        DefinitionListView.SetObjects(defList)

        'Enabling the drop down to define step 2
        labS1.Visible = True
        cmbSurface.Visible = True
        'displaying the option so that the user can manipulate de display
        labS2.Visible = True
        FieldListCombo.Visible = True

        'If the layer is a point layer, than the buffer is asked
        If layerType = StringTable.GetStringSYS(41281) Then
            BufferLabel.Visible = True
            BufferTextBox.Visible = True
            UnitsLabel.Visible = True
            'Display type is set by default
            DisplayTypeCombo.Text = StringTable.GetStringSYS(41281)

            'clearing the definition list
            defList.Clear()

            'adding the category & at least the one field
            Dim de As graphDefinition = Nothing
            de = New graphDefinition(StringTable.GetStringSYS(51009), StringTable.GetStringSYS(41281), StringTable.GetStringSYS(51036))
            defList.Add(de)
            DefinitionListView.SetObjects(defList)

        Else
            'hiding the buffer parameters
            BufferLabel.Visible = False
            BufferTextBox.Visible = False
            UnitsLabel.Visible = False
        End If

        'Rule checking
        checkDisplayRules()

    End Sub

    '------------------------------------
    ' BLOCK OF FUNCTION ON SURFACE LAYER LEVEL 
    '------------------------------------
    Private Sub cmbSurface_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSurface.SelectedIndexChanged
        'Rule checking
        checkDisplayRules()
    End Sub

    '-----------------------------------
    'BLOCK OF FUNCTION ON SURFACE FIELD LEVEL
    '-----------------------------------
    Private Sub FieldListCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldListCombo.SelectedIndexChanged
        'Rule checking
        checkDisplayRules()
    End Sub

    Private Sub KeepOnlyNumeric(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txtBox As TextBox
        txtBox = CType(sender, TextBox)
        e.Handled = SpatialFunctions.FilterNumericKey(txtBox, e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Sets the flags on whichever page is current. The layer must be checked first, because
    ''' layerType decides which rules apply.
    ''' </summary>
    Private Sub checkDisplayRules()

        'Checking if a layer is selected
        'This step must occur in any case and is the first step of the process.
        If cmbLay.SelectedIndex >= 0 Then
            'No action to be performed
        Else
            'Non valid category: Blanking the two switches

            AddWizard.CurrentPage.NextEnabled = False
            AddWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        'The layer has been recognized as a point based one: checking the surface layer
        If layerType = StringTable.GetStringSYS(41281) Then
            'Checking in the surface presence in the database. Valid entry = anything but the default nothing selected.
            If cmbSurface.SelectedIndex >= 0 Then
                'Proceeding with the test
            Else : AddWizard.CurrentPage.NextEnabled = False
                AddWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            'Checking if a Field is selected.
            If FieldListCombo.Text = String.Empty Then
                AddWizard.CurrentPage.NextEnabled = False
                AddWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            'Checking a value is given for the buffer number
            If BufferTextBox.Text = String.Empty Then
                AddWizard.CurrentPage.NextEnabled = False
                AddWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If


            ' Point layers go on to the display and field pages.
            AddWizard.CurrentPage.NextEnabled = True
            AddWizard.CurrentPage.FinishEnabled = True

        Else
            'The layer has been recognized as a line/polygon based one: checking the parameters
            'Checking the surface presence in the database. Valid entry = anything but the default nothing selected.
            If cmbSurface.SelectedIndex >= 0 Then
                'Proceeding with the test
            Else : AddWizard.CurrentPage.NextEnabled = False
                AddWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            'Checking if a Field is selected.
            If FieldListCombo.Text <> String.Empty Then
            Else : AddWizard.CurrentPage.NextEnabled = False
                AddWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If

            ' Line and polygon layers finish on the first page. Next stays disabled.
            AddWizard.CurrentPage.NextEnabled = False
            AddWizard.CurrentPage.FinishEnabled = True

        End If
    End Sub

    Private Sub DisplayTypeCombo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayTypeCombo.TextChanged, DisplayTypeCombo.SelectedIndexChanged
        ' AddButton reads displayType to pick the kind of definition to build.
        displayType = DisplayTypeCombo.Text

        'modifying the number of fields available for the user depending on the display
        If DisplayTypeCombo.Text = StringTable.GetStringSYS(41292) Or DisplayTypeCombo.Text = StringTable.GetStringSYS(41301) Then
            If RecordTypeCombo.Text = StringTable.GetStringSYS(50835) Or RecordTypeCombo.Text = StringTable.GetStringSYS(50854) Then
                StackedCheck.Visible = True
            Else
                StackedCheck.Checked = False
                StackedCheck.Visible = False
            End If
        Else
            StackedCheck.Checked = False
            StackedCheck.Visible = False
        End If

        'reinitializing the info set for the format.
        defList.Clear()

        If DisplayTypeCombo.Text = StringTable.GetStringSYS(41281) Then
            'adding the category & all the field for a profile.
            Dim de As graphDefinition = Nothing
            de = New graphDefinition(StringTable.GetStringSYS(51009), StringTable.GetStringSYS(41281), StringTable.GetStringSYS(51036))
            defList.Add(de)
        End If

        addDefaultInfo(cmbLay.Text)
        DefinitionListView.SetObjects(defList)

        'checking if button can be accessed.
        checkDefinition()
    End Sub

    ''' <summary>
    ''' Same steps as DisplayTypeCombo_TextChanged. A record type change also resets the definition
    ''' list.
    ''' </summary>
    Private Sub RecordTypeCombo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecordTypeCombo.TextChanged, RecordTypeCombo.SelectedIndexChanged
        'modifying the number of fields available for the user depending on the display
        If DisplayTypeCombo.Text = StringTable.GetStringSYS(41292) Or DisplayTypeCombo.Text = StringTable.GetStringSYS(41301) Then
            If RecordTypeCombo.Text = StringTable.GetStringSYS(50835) Or RecordTypeCombo.Text = StringTable.GetStringSYS(50854) Then
                StackedCheck.Visible = True
            Else
                StackedCheck.Checked = False
                StackedCheck.Visible = False
            End If
        Else
            StackedCheck.Checked = False
            StackedCheck.Visible = False
        End If

        'reinitializing the info set for the format.
        defList.Clear()

        If DisplayTypeCombo.Text = StringTable.GetStringSYS(41281) Then
            'adding the category & at least the one field
            Dim de As graphDefinition = Nothing
            de = New graphDefinition(StringTable.GetStringSYS(51009), StringTable.GetStringSYS(41281), StringTable.GetStringSYS(51036))
            defList.Add(de)
        End If

        addDefaultInfo(cmbLay.Text)
        DefinitionListView.SetObjects(defList)
        checkDefinition()
    End Sub

    ''' <summary>
    ''' The display type gates Finish, and only the profile type may finish here. The record type
    ''' gates Next.
    ''' </summary>
    Private Sub checkDefinition()
        'Controls that the two needed variable were filled-up to enable modifications to go further.
        If DisplayTypeCombo.Text = String.Empty Then
            AddWizard.CurrentPage.NextEnabled = False
            AddWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            'If the display type is profile, the user may quit the process
            If DisplayTypeCombo.Text = StringTable.GetStringSYS(41281) Then
                AddWizard.CurrentPage.FinishEnabled = True
            Else : AddWizard.CurrentPage.FinishEnabled = False
            End If
        End If

        If RecordTypeCombo.Text = String.Empty Then
            AddWizard.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            AddWizard.CurrentPage.NextEnabled = True
        End If

    End Sub

    ' FUNCTIONS ASSOCIATED WITH DEFINITION LIST

    Private Sub RemoveMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveMenuItem.Click

        If DefinitionListView.SelectedIndex >= 0 Then
            Dim item As OLVListItem = DefinitionListView.Items(DefinitionListView.SelectedIndex)
            Dim objectCH As graphDefinition = item.RowObject
            ' SelectedIndex is used directly on defList. This holds only while the view shows
            ' defList unsorted and in the same order. Headers are not clickable and every change
            ' ends in SetObjects(defList).
            defList.RemoveAt(DefinitionListView.SelectedIndex)
            DefinitionListView.SetObjects(defList)
            ' Rebuilds FieldsCombo so the removed field can be added again.
            addDefaultInfo(cmbLay.Text)
        Else
            'nothing = unselected.
        End If

        checkListLength()
    End Sub

    ''' <summary>
    ''' Finish needs at least one definition in the list.
    ''' </summary>
    Private Sub checkListLength()
        'Checking how many fields are in the list
        If defList.Count <= 0 Then
            AddWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        AddWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub addProfName()
        If profNames.Count > 0 Then
            cmbSurface.Items.Clear()
            For Each name As String In profNames
                cmbSurface.Items.Add(name)
            Next
        End If
    End Sub

    'Function filling-up the Fields to be displayed
    Private Sub addEnvInfo(ByVal currentLayer As String)

        Dim i As Integer
        Try
            Dim pCurField As IField = Nothing
            Dim pFeatLay As IFeatureLayer
            Dim pFClass As IFeatureClass
            Dim pFields As IFields

            pFeatLay = LayerFinder.ET_getLayer(currentLayer)
            pFClass = pFeatLay.FeatureClass
            pFields = pFClass.Fields

            'initializing both lists
            FieldListCombo.Items.Clear()
            FieldsCombo.Items.Clear()

            'looping in all fields
            For i = 0 To pFields.FieldCount - 1

                pCurField = pFields.Field(i)

                'adding the field name to both boxes
                Select Case pCurField.Type
                    ' The value-field combo also accepts string fields. The definition combo below
                    ' takes numeric fields only.
                    Case esriFieldType.esriFieldTypeSmallInteger, _
                         esriFieldType.esriFieldTypeInteger, _
                         esriFieldType.esriFieldTypeSingle, _
                         esriFieldType.esriFieldTypeDouble, _
                         esriFieldType.esriFieldTypeString
                        FieldListCombo.Items.Add(pCurField.Name)
                End Select

                Select Case pCurField.Type
                    Case esriFieldType.esriFieldTypeSmallInteger, _
                         esriFieldType.esriFieldTypeInteger, _
                         esriFieldType.esriFieldTypeSingle, _
                         esriFieldType.esriFieldTypeDouble
                        FieldsCombo.Items.Add(pCurField.Name)
                End Select

            Next

        Catch ex As Exception
            ' Errors are logged, not rethrown. The combos may be left cleared or partly filled.
            Dim msg As String = StringTable.GetStringSYS(28451) & ex.Message & SpatialFunctions.ET_GetVerString()
            Dim sourceFunc As String = Me.Name & StringTable.GetStringSYS(51063)
            LogFile.ET_WriteLogEntry(msg, sourceFunc, False)
        End Try
    End Sub

    Private Sub addDefaultInfo(ByVal currentLayer As String)
        Dim pCurField As IField = Nothing
        Dim pFeatLay As IFeatureLayer
        Dim pFClass As IFeatureClass
        Dim pFields As IFields

        ' There is no error handling here, so cmbLay.Text must name a layer that LayerFinder can
        ' resolve.
        pFeatLay = LayerFinder.ET_getLayer(currentLayer)
        pFClass = pFeatLay.FeatureClass
        pFields = pFClass.Fields

        Dim i As Integer = 0

        'resetting the fields
        FieldsCombo.Items.Clear()

        'initializing control
        Dim CatFilled As Boolean = False

        ' The category entry is offered only for the profile display type, and only while it is
        ' not already in defList.
        If DisplayTypeCombo.Text = StringTable.GetStringSYS(41281) Then
            'checking if the category is already in the list
            For Each gd In defList
                If gd.pField = StringTable.GetStringSYS(51009) Then
                    'identifier as already used
                    CatFilled = True
                    Exit For
                End If
            Next

            If CatFilled = False Then
                FieldsCombo.Items.Add(StringTable.GetStringSYS(51009))
            End If
        End If

        ' Only numeric fields are offered, and only those not yet in defList, matched by name.
        For i = 0 To pFields.FieldCount - 1
            pCurField = pFields.Field(i)

            Select Case pCurField.Type
                Case esriFieldType.esriFieldTypeSmallInteger, _
                     esriFieldType.esriFieldTypeInteger, _
                     esriFieldType.esriFieldTypeSingle, _
                     esriFieldType.esriFieldTypeDouble
                    'Checking if the field value is already present in the array
                    CatFilled = False
                    For Each gd In defList
                        If gd.pField = pCurField.Name Then
                            'identifier as already used
                            CatFilled = True
                            Exit For
                        End If
                    Next

                    If CatFilled = False Then 'value was not present. Adding value to the dropdown
                        FieldsCombo.Items.Add(pCurField.Name)
                    End If
            End Select

        Next i
    End Sub

    ''' <summary>
    ''' cmbSurface is not a drop-down list, so swallowing every key press limits it to the listed
    ''' surfaces.
    ''' </summary>
    Private Sub cmbSurface_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbSurface.KeyPress
        e.Handled = True
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim newElement As graphDefinition = Nothing

        'creating the formatting line
        If FieldsCombo.Text = String.Empty Then
            'nothing to add

        Else
            ' displayType is kept up to date by DisplayTypeCombo_TextChanged.
            Select Case displayType
                Case StringTable.GetStringSYS(41281) 'profile selected
                    ' The field name serves as both the identifier and the first label. The label
                    ' can then be edited in the list.
                    newElement = New graphDefinition(FieldsCombo.Text, StringTable.GetStringSYS(41281), FieldsCombo.Text)

                Case StringTable.GetStringSYS(41292)
                    newElement = New graphDefinition(FieldsCombo.Text, StringTable.GetStringSYS(41292), FieldsCombo.Text)
                Case StringTable.GetStringSYS(41301)
                    newElement = New graphDefinition(FieldsCombo.Text, StringTable.GetStringSYS(41301), FieldsCombo.Text)
            End Select

            defList.Add(newElement)

            'making sure an image list is assigned
            If DefinitionListView.SmallImageList Is Nothing Then
                DefinitionListView.SmallImageList = DefinitionImages
            End If

            'checking if the label is already in the image list
            If Not DefinitionListView.SmallImageList.Images.ContainsKey(newElement.pField) Then
                ' Images are keyed by field name and added only once. A field that is removed and
                ' added again reuses its cached image.
                DefinitionListView.SmallImageList.Images.Add(newElement.pField, CType(newElement.pImage, Image))
            End If

            DefinitionListView.SetObjects(defList)

            ' Removing the entry keeps the same field from being added twice.
            FieldsCombo.Items.Remove(FieldsCombo.Text)

        End If
        checkListLength()
    End Sub

    Private Sub buildListOfEnv(ByRef inList As List(Of graphDefinition))

        'Configuring the list: drag and drop and default image list
        Dim dropSink As SimpleDropSink = New SimpleDropSink()
        'Thanks to the object taking the whole line the only target location which is meaningful is the one between elements.
        dropSink.CanDropBetween = True
        dropSink.CanDropOnItem = False
        dropSink.CanDropOnBackground = False
        dropSink.FeedbackColor = Color.IndianRed
        Me.DefinitionListView.DropSink = dropSink
        Me.DefinitionListView.DragSource = New SimpleDragSource()
        ' AddButton assigns this image list again if it has been cleared.
        Me.DefinitionListView.SmallImageList = DefinitionImages

        'filling-up the object list
        DefinitionListView.SetObjects(inList)
    End Sub

    ''' <summary>
    ''' Without a target model the drop is refused. This matches the drop sink, which allows drops
    ''' only between rows.
    ''' </summary>
    Private Sub DefinitionListView_ModelCanDrop(ByVal sender As Object, ByVal e As BrightIdeasSoftware.ModelDropEventArgs) Handles DefinitionListView.ModelCanDrop
        'Dropping is only permitted on an existing element
        Dim targetModel As graphDefinition = e.TargetModel
        If targetModel Is Nothing Then
            e.Effect = DragDropEffects.None
        Else
            'dropping - authorized
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Reorders defList by hand and then reloads the view, so the list order is the display order
    ''' the caller reads. Only one model is dragged at a time because MultiSelect is off.
    ''' </summary>
    Private Sub DefinitionListView_ModelDropped(ByVal sender As Object, ByVal e As BrightIdeasSoftware.ModelDropEventArgs) Handles DefinitionListView.ModelDropped
        ' If there was no target, then reject the drop
        If e.TargetModel Is Nothing Then Return

        'Control variable
        Dim OLVTargetIndex As Integer
        Dim OLVSourceIndex As Integer
        Dim OLVSourceItem As graphDefinition

        'Retrieving the source object set
        OLVSourceItem = e.SourceModels(0) 'Index 0 = only one item declared in this case
        'Correspondence in the existing list
        OLVSourceIndex = defList.IndexOf(OLVSourceItem)

        OLVTargetIndex = e.DropTargetIndex

        'Manual process for delete/insert
        If OLVTargetIndex <> OLVSourceIndex Then
            If OLVTargetIndex > OLVSourceIndex Then 'Moving an item down the list
                'reordering using insert/delete
                Select Case e.DropTargetLocation
                    Case DropTargetLocation.AboveItem
                        ' The item already sits directly above the next item, so nothing changes.
                        If OLVTargetIndex = OLVSourceIndex + 1 Then ' Dropping above the next item leaves the item in place
                        Else
                            ' When moving down, the insert comes first: it lands after the source,
                            ' so OLVSourceIndex still points at the original. For example, source
                            ' 1 dropped above target 3: insert at 3, remove 1, and the item ends
                            ' at 2, just above the old item 3.
                            defList.Insert(OLVTargetIndex, OLVSourceItem)
                            defList.RemoveAt(OLVSourceIndex)
                        End If
                    Case DropTargetLocation.BelowItem
                        ' Below the target means one slot past it. The insert still lies after the
                        ' source, so removing at OLVSourceIndex is still right.
                        defList.Insert(OLVTargetIndex + 1, OLVSourceItem)
                        defList.RemoveAt(OLVSourceIndex)
                End Select
            Else
                'reordering using delete/insert
                defList.RemoveAt(OLVSourceIndex)
                If e.DropTargetLocation = DropTargetLocation.BelowItem Then OLVTargetIndex += 1
                defList.Insert(OLVTargetIndex, OLVSourceItem)
            End If

            'Resetting the ListView
            DefinitionListView.SetObjects(defList)
        End If

    End Sub

End Class
