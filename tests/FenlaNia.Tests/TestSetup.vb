Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem

''' <summary>Setups several test classes share: a temp folder of their own, a map over a plane, a GP tool's parameters.</summary>
Friend Module TestSetup

    ''' <summary>A new folder in the temp folder, named prefix and a short unique part; returns its path.</summary>
    Public Function NewFolder(ByVal prefix As String) As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), prefix & Guid.NewGuid().ToString("N").Substring(0, 8))).FullName
    End Function

    ''' <summary>A raster given by its path, as a raster dataset value (a raster opened through a map
    ''' layer stops at the hidden separator of the raster-name check).</summary>
    Public Function RasterValue(ByVal path As String) As IGPValue
        Return New DERasterDatasetType().CreateValue(path)
    End Function

    ''' <summary>Fills the tool's parameters in order (text, or a value as it is; Nothing leaves one
    ''' unset) and returns them.</summary>
    Public Function FillParameters(ByVal tool As IGPFunction, ByVal values() As Object) As IArray
        Dim params As IArray = tool.ParameterInfo
        For i As Integer = 0 To values.Length - 1
            Dim p As IGPParameterEdit = CType(params.Element(i), IGPParameterEdit)
            If TypeOf values(i) Is IGPValue Then
                p.Value = CType(values(i), IGPValue)
            ElseIf values(i) IsNot Nothing Then
                p.Value = p.DataType.CreateValue(CStr(values(i)))
            End If
        Next
        Return params
    End Function

    ''' <summary>A map (set as the extension's application) of one layer a path, in order.</summary>
    Public Function MapWith(ByVal ParamArray paths() As String) As IMap
        Dim app As New MxApplication()
        Dim map As IMap = CType(app.Document, IMxDocument).FocusMap
        For Each file As String In paths
            map.AddLayer(StandInData.OpenLayer(file))
        Next
        FenlaNia.ETHelperFunctions.m_App = app
        Return map
    End Function

    ''' <summary>A property or field of a form, public or not, by name.</summary>
    Public Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
        Dim pi = o.GetType().GetProperty(name, flags)
        If pi IsNot Nothing Then Return pi.GetValue(o)
        Return o.GetType().GetField(name, flags).GetValue(o)
    End Function

    ''' <summary>Opens the dialog of that name with the launcher's arguments, as the launcher does;
    ''' its Finish is off until its inputs and output are given.</summary>
    Public Function Dialog(ByVal name As String, ByVal ParamArray args() As Object) As System.Windows.Forms.Form
        Dim f = CType(Activator.CreateInstance(GetType(App.ResultForm).Assembly.GetType("FenlaNia." & name, True), args), System.Windows.Forms.Form)
        f.Show()
        FinishIsOff(f)
        Return f
    End Function

    ''' <summary>Fails when the dialog's wizard has Finish on.</summary>
    Public Sub FinishIsOff(ByVal f As System.Windows.Forms.Form)
        For Each w In f.Controls.OfType(Of NorlaTro.Wizard)()
            Assert.False(w.cmdFinish.Enabled, f.Name & ": Finish is on before its inputs are given")
        Next
    End Sub

    ''' <summary>Calls the dialog's Finish handler (a method of the form, public or not) and returns
    ''' the message of the result window it shows, which is closed at once.</summary>
    Public Function FinishDialog(ByVal form As System.Windows.Forms.Form, ByVal handler As String) As String
        Dim msg As String = Nothing
        Using t As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each w As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList()
                                       If TypeOf w Is App.ResultForm Then msg = CType(w, App.ResultForm).dwf.Text : w.Close()
                                   Next
                               End Sub
            t.Start()
            form.GetType().GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).Invoke(form, Nothing)
        End Using
        Return msg
    End Function

    ''' <summary>A map (set as the extension's application) holding a 10 x 10 grid of cell size 10
    ''' at the origin with z = x + 2y at every cell centre, named "plane", and a TIN "tin" of the
    ''' same plane's corners, both written in folder.</summary>
    Public Function MapWithPlane(ByVal folder As String) As IMap
        Dim rows As IEnumerable(Of String) = Enumerable.Range(0, 10).Select(Function(r) String.Join(" ", Enumerable.Range(0, 10).Select(Function(c) (5 + c * 10 + 2 * (95 - r * 10)).ToString("0.0", Globalization.CultureInfo.InvariantCulture))))
        Dim grid As String = TestGrids.WriteAsciiGrid(folder, "plane.asc", String.Join(vbLf, rows))
        Dim tin As String = Path.Combine(folder, "tin")
        TinFolder.Write(tin, {New Double() {0, 0, 0}, New Double() {100, 0, 100}, New Double() {0, 100, 200}, New Double() {100, 100, 300}})
        Dim app As New MxApplication()
        Dim map As IMap = CType(app.Document, IMxDocument).FocusMap
        Dim lg As ILayer = StandInData.OpenLayer(grid)
        lg.Name = "plane"
        map.AddLayer(lg)
        Dim lt As ILayer = StandInData.OpenLayer(tin)
        lt.Name = "tin"
        map.AddLayer(lt)
        FenlaNia.ETHelperFunctions.m_App = app
        Return map
    End Function

End Module
