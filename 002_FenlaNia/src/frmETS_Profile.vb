' Defines a form that charts either an elevation profile or a line-of-sight view along a polyline,
' selected by a mode string passed to its constructor. The constructor creates the chart control,
' fills its profile collection from surface layers and the polyline's own Z values, then sizes and
' adds the chart. It also places the toolstrips, sets menu and toolbar state for the mode, and
' builds the layer tree. Any exception during construction is written to the application log
' rather than raised to the caller. Dispose releases the designer container and the cached tool
' cursors before the base form is disposed.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesGDB

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents mainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents tsmFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmLegend As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmOpenProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSampleDistance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSaveProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ofdProject As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdProject As System.Windows.Forms.SaveFileDialog
    Friend WithEvents mainChart As ZalsaZo.chartControl
    Friend WithEvents mainToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents tZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents tZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents tZoomAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents profileMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miProfileProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tIdentify As System.Windows.Forms.ToolStripButton
    Friend WithEvents tLabel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tDeleteLabel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmViewProfileData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmVeiwProfileStatistics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAddLabelAtStation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDeleteAllLabels As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCrossSections As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tslZScale As System.Windows.Forms.ToolStripLabel
    Friend WithEvents miActivateProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miCreateProfileLabels As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAddLayer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents visToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents visRotateClock As System.Windows.Forms.ToolStripButton
    Friend WithEvents visRotateBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents visRotClock360 As System.Windows.Forms.ToolStripButton
    Friend WithEvents visRotBack360 As System.Windows.Forms.ToolStripButton
    Friend WithEvents visRotStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmAddSurface As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlvTOC As BrightIdeasSoftware.TreeListView
    Friend WithEvents toc As BrightIdeasSoftware.OLVColumn
    Friend WithEvents aniToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents aniPlayBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents aniStepBack As System.Windows.Forms.ToolStripButton
    Friend WithEvents aniPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents aniStepFore As System.Windows.Forms.ToolStripButton
    Friend WithEvents aniPlayFore As System.Windows.Forms.ToolStripButton
    Friend WithEvents aniStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmSaveInCurrentLayer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSaveInNewLayer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmExportProfileAsTextFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSaveAsImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dialogSaveAsImage As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tsmDrawProfileOnView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDrawProfileOnLayout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmSaveProjectAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmProfileSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmLosSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tZoomInFixed As System.Windows.Forms.ToolStripButton
    Friend WithEvents tZoomOutFixed As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tMeasure As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsMeasureText As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents miShowDataPoints As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents visExtent As System.Windows.Forms.ToolStripButton
    Friend WithEvents aniExtent As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmExportStatistics As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cControl As ZalsaZo.chartControl

#Region "Field Variables"
    ''' <summary>
    ''' Line the profile is built along; the constructor stores it only after checking it is not
    ''' Nothing.
    ''' </summary>
    Private _profilePolyline As IPolyline
    ''' <summary>
    ''' Mode string from the constructor, compared against the string-table entries to choose
    ''' between line-of-sight and profile behaviour.
    ''' </summary>
    Private _profileMode As String
    Private _profiles As List(Of ZalsaZo.graphDefinition)
    ''' <summary>
    ''' Created with the form; the constructor sets it to 80 by 20 images at 32-bit colour depth.
    ''' </summary>
    Private imlToolstrip As New ImageList
    Private _isReady As Boolean
    Private _lastUpdateTicks As Long
    Private sAniMsg As String = String.Empty
    Private _titleText As String
    ''' <summary>
    ''' Cleared at the end of construction, so a new form always starts with animation off.
    ''' </summary>
    Public bAnimation As Boolean
#End Region

    ''' <summary>
    ''' dType selects the mode. String 42539 builds the line-of-sight view and string 43445 builds
    ''' the elevation profile. Any other value matches neither branch, so the chart is added without
    ''' configChart and the menus are set as in profile mode.
    ''' </summary>
    Public Sub New(ByVal pPolyline As IPolyline, ByVal dType As String)
        ' These run before the Try block, so an exception here reaches the caller instead of the
        ' log.
        InitializeControls()
        InitializeProfileMenus()
        Try
            'Get the polyline passed from the user definition
            If pPolyline Is Nothing Then
                ' A missing polyline stops construction before any chart is created, leaving
                ' cControl as Nothing.
                Me.Close()
                Return
            End If
            Me._profilePolyline = pPolyline
            ' The polyline's ZAware flag decides whether its own Z values can supply a profile
            ' when the surface layers give none.
            Dim pZAware As IZAware = pPolyline
            Me._profileMode = dType

            'Create chart control
            Me.cControl = New ZalsaZo.chartControl
            Me.cControl.Name = "chartControl"

            ' Starting with an empty collection means the line-of-sight branch, and any unmatched
            ' mode, still hand the chart a non-null ColProfiles.
            cControl.ColProfiles = New Collection

            'Create profile object
            If Me._profileMode = App.StringTable.GetString(42539) Then
                setLOSEnabled()
                Me.RedoMenuItem.Enabled = False
                Me.PrintMenuItem.Enabled = False
                Me.PrintPreviewMenuItem.Enabled = True
                Me.Text = "LOS Profile"
            ElseIf Me._profileMode = App.StringTable.GetString(43445) Then
                ' Returns Nothing when the surface layers give no profile, which sends control to
                ' the Z-value fallback below.
                Dim colProfile As Collection = App.SurfaceLayerHelpers.calculateColProfile(Me._profilePolyline)
                If Not IsNothing(colProfile) Then
                    cControl.ColProfiles = colProfile
                    ' The polyline's own profile is added beside the surface profiles and keyed by
                    ' its Name. A key already in the collection makes Add throw, and the Catch
                    ' block below logs it.
                    If pZAware.ZAware Then
                        Dim activeProfile As ZalsaZo.Profile
                        activeProfile = App.SurfaceLayerHelpers.setProfile(Me._profilePolyline)
                        cControl.ColProfiles.Add(activeProfile, activeProfile.Name)
                    End If
                Else
                    ' No surface profile: a Z-aware line still yields one profile from its own
                    ' vertices, in a fresh collection.
                    If pZAware.ZAware Then
                        cControl.ColProfiles = New Collection
                        Dim activeProfile As ZalsaZo.Profile
                        activeProfile = App.SurfaceLayerHelpers.setProfile(Me._profilePolyline)
                        cControl.ColProfiles.Add(activeProfile, activeProfile.Name)
                    Else
                        ' Neither surface data nor Z values are available, so the user is told and
                        ' construction stops before the chart is added.
                        MsgBox("There is not enough data set to create a profile.  Try to create a profile over a larger surface extent.")
                        Me.Close()
                        Return
                    End If
                End If
                ' Only the profile branch configures the chart, after ColProfiles holds every
                ' profile it will draw.
                cControl.configChart()
                ' Menu states here are the opposite of the line-of-sight branch: Redo and Print
                ' enabled, Print Preview disabled.
                Me.RedoMenuItem.Enabled = True
                Me.PrintMenuItem.Enabled = True
                Me.PrintPreviewMenuItem.Enabled = False
                Me.Text = "Profile"
            End If

            ' Anchoring all four sides lets the chart stretch with the form; 678 by 480 is only
            ' its starting size.
            Me.cControl.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            Me.cControl.BackColor = Drawing.SystemColors.Control
            Me.cControl.Size = New System.Drawing.Size(678, 480)
            Me.cControl.TabIndex = 2

            Me.imlToolstrip.ImageSize = New Size(80, 20)
            Me.imlToolstrip.ColorDepth = ColorDepth.Depth32Bit

            ' The chart appears only once it is in Controls, after its profiles and layout are
            ' set.
            Me.Controls.Add(cControl)

            'sloppy way to adjust animation toolbar when elevation zscale label appears
            Me.MainToolStrip.Left = Me.MainMenuStrip.Right
            Me.TreeToolStrip.Left = Me.MainToolStrip.Right
            Me.SecondaryToolStrip.Left = Me.MainToolStrip.Right

            ' The mode is tested a second time for state that both branches share. An unmatched
            ' mode falls to the Else branch and gets the profile settings.
            If Me._profileMode = App.StringTable.GetString(42539) Then
                Me.RedoMenuItem.Enabled = False
                Me.GroupMenuItem.Enabled = False
                ' The secondary toolstrip is shown only in line-of-sight mode; profile mode hides
                ' it.
                Me.SecondaryToolStrip.Visible = True
            Else
                Me.RedoMenuItem.Enabled = True
                Me.GroupMenuItem.Enabled = True
                Me.SecondaryToolStrip.Visible = False
            End If

            Me.bAnimation = False
            ' The tree toolstrip starts hidden in every mode, together with the animation flag
            ' cleared above.
            Me.TreeToolStrip.Visible = False

            ' The tree is built last, after the chart has been added to the form.
            Call InitializeTree()

        Catch ex As Exception
            ' The log entry joins the exception message with the version string and tags it with
            ' the form name, so a failed constructor leaves a partly built form instead of an
            ' exception.
            Call App.LogFile.ET_WriteLogEntry("ERROR - ETS: " & ex.Message & App.SpatialFunctions.ET_GetVerString(), Me.Name & "_class.New", False)
        End Try
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form's Dispose runs even if releasing the container or a
        ' cursor throws.
        Try
            ' The designer container and the tool cursors cached in frmETS_Profile.ChartTools.vb are
            ' disposed only when called from Dispose rather than from the finalizer.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
            If disposing Then
                ' Cursors that were never created are Nothing and are skipped.
                For Each c As Cursor In New Cursor() {_zoomInCursor, _zoomOutCursor, _infoCursor, _measureCursor, _labelCursor, _labelDeleteCursor}
                    If c IsNot Nothing Then c.Dispose()
                Next
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
