' Lets the user pick a project file, loads its layer definitions into the public layerCollection
' through App.LayerFieldNames.ET_loadObjectDefinitions, and shows them in an ObjectListView with a
' status icon and tooltip per row. cmdResultShape_Click does the loading, labels the project type
' and decides whether Save is enabled from how many definitions carry an OK status. Save and
' Cancel only set DialogResult and close, so layerCollection keeps what was loaded. The image and
' tooltip getters are wired in the constructor and called by the list view for each row.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Public Class frmETS_OpenProject

#Region "Class level variables"
   Private moMainForm As frmETS_Profile
   ''' <summary>
   ''' Filled by ET_loadObjectDefinitions; every item is cast to importDef in this form, and as a VB
   ''' Collection it is indexed from 1.
   ''' </summary>
   Public layerCollection As New Collection

#End Region

#Region " Constructor "
   ''' <summary>
   ''' Save starts disabled and is only enabled by cmdResultShape_Click. Any exception during setup
   ''' is swallowed without logging.
   ''' </summary>
   Public Sub New(ByRef mainForm As frmETS_Profile)
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call.
      'Initialisation des variables du formulaire


      Try
         'Assigner la form principale

         moMainForm = mainForm

         'Add custom code after calling InitializeComponent
         Me.SaveButton.Enabled = False


         'charger la list view

         ListImages.Images.Add(ETG.STAT_IMPORTED_OK, App.ImageResources.Ok16)
         ' Each image is keyed by the status constant itself, so LayerImageGetter can return a
         ' status value as the image key.
         ListImages.Images.Add(ETG.STAT_IMPORTED_ERROR, App.ImageResources.Error16)

         'Configure the Layer Column to Draw Images
         LayerColumn.ImageGetter = AddressOf Me.LayerImageGetter
         LayerListView.CellToolTipGetter = AddressOf Me.CellToolTipGetter

      Catch ex As Exception
      End Try
   End Sub
#End Region

#Region " Méthodes du form "
   ''' <summary>
   ''' Setting DialogResult before Close makes ShowDialog return OK to the caller.
   ''' </summary>
   Private Sub SaveButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SaveButton.Click
      Try
         'affecter le résultat du formulaire
         Me.DialogResult = System.Windows.Forms.DialogResult.OK


         'fermer la feuille
         Me.Close()

      Catch ex As Exception

      End Try

   End Sub

   ''' <summary>
   ''' DialogResult Cancel tells a ShowDialog caller not to use layerCollection.
   ''' </summary>
   Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click


      'fermer la feuille
      Try
         Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
         Me.Close()
      Catch ex As Exception

      End Try

   End Sub

  
#End Region

   Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
      Dim layerDef As FenlaNia.ZalsaZo.importDef

      Try
         ' If the file dialog is cancelled, the path box is cleared and Save is disabled.
         If Me.FileOpenDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Charger le chemin 

            Me.FileNameTextBox.Text = Me.FileOpenDialog.FileName

            Dim bIsValid As Boolean = False
         
            Dim sMessage As String = String.Empty

            Dim projType As String = String.Empty

            ' Fills layerCollection and sets projType and sMessage by reference; the result says
            ' whether the definitions are usable.
            bIsValid = App.LayerFieldNames.ET_loadObjectDefinitions(Me.FileNameTextBox.Text, layerCollection, projType, sMessage)

            'types de projet
            Select Case projType
               ' Any other value, including an empty projType, is shown as an existing project.
               Case ETG.PROJECT_TYPE_NEW
                  Me.ProjTypeLabel.Text = "New Project"
               Case Else
                  Me.ProjTypeLabel.Text = "Existing Project"
            End Select

            ' On failure the list is hidden and Save disabled before the list is bound.
            If Not bIsValid Then
               Me.MessageLabel.Text = sMessage


               ' cacher la liste view de merge
               Me.LayerListView.Visible = False
               Me.SaveButton.Enabled = False
               Exit Sub
            End If

            'Charger la liste de layers
            Dim lStat As Int32 = 0
            Me.LayerListView.SetObjects(layerCollection)
            Me.LayerListView.Visible = True
            ' An empty collection leaves the message and Save button as they were.
            If layerCollection.Count > 0 Then
               For Each layerDef In layerCollection
                  If layerDef.pStatus = ETG.STAT_IMPORTED_OK Then
                     lStat += 1
                  End If
               Next
               ' Example for an existing project with 5 definitions: 5 OK gives the proceed
               ' message, 3 OK gives the overwrite warning, and both enable Save; 0 OK disables
               ' Save.
               If lStat > 0 Then
                  ' For a new project only the first definition's name is checked, whatever the
                  ' other statuses are.
                  If projType = ETG.PROJECT_TYPE_NEW Then
                     Dim tmpLayerDef As FenlaNia.ZalsaZo.importDef = layerCollection.Item(1)
                     Dim dbID As String = tmpLayerDef.pName
                     ' When the conversion of that name returns exactly -1000000000.0, Save stays
                     ' disabled and the message warns that definitions may already exist.
                     Dim profileID As Double = App.SurfaceLayerHelpers.ET_ConvertToID(dbID, App.WindowInterop.StartPoint)

                     If profileID = -1000000000.0 Then
                        Me.MessageLabel.Text = "Catalog definition may already exist in database for profile: " & dbID _
                           & ControlChars.CrLf & "You could save but choose 'NO' to overwrite existing definitions in next step."
                        Me.SaveButton.Enabled = False
                     Else
                        Me.SaveButton.Enabled = True
                     End If
                  ElseIf lStat = layerCollection.Count Then
                     Me.MessageLabel.Text = "Click Save to proceed or Cancel to close current dialog box."
                     Me.SaveButton.Enabled = True
                  Else
                     Me.MessageLabel.Text = "Catalog definition may already exist in database. You could save but choose 'NO' to overwrite " _
                        & ControlChars.CrLf & "existing definitions in next step."
                     Me.SaveButton.Enabled = True
                  End If
               Else
                  Me.MessageLabel.Text = "No layers defined in current project. You could cancel or click OK to create empty catalog."
                  Me.SaveButton.Enabled = False
               End If
            End If

         Else
            'Reinit text
            Me.FileNameTextBox.Text = String.Empty
            SaveButton.Enabled = False
         End If

      Catch ex As Exception
         ' traitement de l'erreur

         Dim sEvent As String = "Form load error: " & ex.Message & App.SpatialFunctions.ET_GetVerString()
         ' Errors are logged with the version string appended and the form name plus the
         ' catalog-loading error constant as the method name.
         Dim sMethod As String = Me.Name & ET_Constants.errorCatalogLoading
         Dim eventUsrAnswer As Boolean = False
         Call App.LogFile.ET_WriteLogEntry(sEvent, sMethod, eventUsrAnswer)
      End Try
        
   End Sub

   ''' <summary>
   ''' Called by LayerColumn for each row; any status other than OK maps to the error image, and a
   ''' failed cast is logged and returns Nothing, so the row shows no image.
   ''' </summary>
   Private Function LayerImageGetter(ByVal rowObject As Object) As Object
      ' Displays an image based on the data object
      Try
         Dim layerDef As FenlaNia.ZalsaZo.importDef = CType(rowObject, FenlaNia.ZalsaZo.importDef)
         Select Case layerDef.pStatus
            Case ETG.STAT_IMPORTED_OK
               Return ETG.STAT_IMPORTED_OK
            Case Else
               Return ETG.STAT_IMPORTED_ERROR
         End Select
      Catch ex As Exception
         ' traitement de l'erreur

         Dim sEvent As String = "Form load error: " & ex.Message & App.SpatialFunctions.ET_GetVerString()
         Dim sMethod As String = Me.Name & ET_Constants.errorCatalogLoading
         Dim eventUsrAnswer As Boolean = False
         Call App.LogFile.ET_WriteLogEntry(sEvent, sMethod, eventUsrAnswer)

         Return Nothing
      End Try
   End Function

   ''' <summary>
   ''' The tooltip is the raw pStatus value; a failed cast is logged and gives an empty tooltip.
   ''' </summary>
   Private Function CellToolTipGetter(ByVal column As BrightIdeasSoftware.OLVColumn, ByVal modelObject As Object) As String
      ' Displays the layer status as tooltip
      Try
         Dim layerDef As FenlaNia.ZalsaZo.importDef = CType(modelObject, FenlaNia.ZalsaZo.importDef)
         Return layerDef.pStatus
      Catch ex As Exception
         ' traitement de l'erreur

         Dim sEvent As String = "Form load error: " & ex.Message & App.SpatialFunctions.ET_GetVerString()
         Dim sMethod As String = Me.Name & ET_Constants.errorCatalogLoading
         Dim eventUsrAnswer As Boolean = False
         Call App.LogFile.ET_WriteLogEntry(sEvent, sMethod, eventUsrAnswer)

         Return String.Empty
      End Try
   End Function

End Class
