Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' Plays ArcMap's part: builds the stand-in application (its focus map holds one layer per --layer),
''' creates a class of FenlaNia by its ProgId or full name, as ArcMap does, and uses it: a command is
''' created with the application as hook and clicked (a map tool then gets the clicks of the ARGs),
''' a toolbar or menu lists its items, the GP factory goes to GPHost.RunFactory.
''' Usage: FenlaNiaHost [--layer PATH]... CLASS [ARG]...
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        Dim layers As New List(Of String)
        Dim i As Integer = 0
        While i < args.Length - 1 AndAlso args(i) = "--layer"
            layers.Add(args(i + 1))
            i += 2
        End While
        If i >= args.Length Then
            Console.Error.WriteLine("usage: FenlaNiaHost [--layer PATH]... CLASS [ARG]...")
            Return 2
        End If
        Dim className As String = args(i)
        Dim rest() As String = args.Skip(i + 1).ToArray()

        Dim app As New MxApplication()
        Dim doc As IMxDocument = CType(app.Document, IMxDocument)
        For Each path As String In layers
            Dim layer As ESRI.ArcGIS.Carto.ILayer = GPHost.OpenLayer(path)
            doc.FocusMap.AddLayer(layer)
            Console.WriteLine("layer " & layer.Name)
        Next

        If className = "FenlaNia.ETS_GPFactory" Then Return GPHost.RunFactory(rest)

        Dim classType As Type = FindClass(className)
        If classType Is Nothing Then
            Console.Error.WriteLine("no class " & className)
            Return 1
        End If
        Dim instance As Object = Activator.CreateInstance(classType)
        Console.WriteLine("created " & classType.FullName)

        For Each arg As String In rest.Where(Function(r) r.StartsWith("surface="))
            PickSurface(app, arg.Substring(8))
        Next
        rest = rest.Where(Function(r) Not r.StartsWith("surface=")).ToArray()
        If TypeOf instance Is ICommand Then Return RunCommand(CType(instance, ICommand), app, rest)
        If TypeOf instance Is IToolBarDef Then
            Dim bar As IToolBarDef = CType(instance, IToolBarDef)
            Console.WriteLine("toolbar " & bar.Name & " """ & bar.Caption & """")
            PrintItems(bar.ItemCount, AddressOf bar.GetItemInfo)
            Return 0
        End If
        If TypeOf instance Is IMenuDef Then
            Dim menu As IMenuDef = CType(instance, IMenuDef)
            Console.WriteLine("menu " & menu.Name & " """ & menu.Caption & """")
            PrintItems(menu.ItemCount, AddressOf menu.GetItemInfo)
            Return 0
        End If
        If TypeOf instance Is System.Configuration.Install.Installer Then
            ' A RunInstaller class is run by the setup program, which calls Install.
            Try
                CType(instance, System.Configuration.Install.Installer).Install(New Hashtable())
                Console.WriteLine("installed")
                Return 0
            Catch ex As Exception
                Console.WriteLine("error " & ex.GetType().Name & ": " & ex.Message)
                Return 1
            End Try
        End If
        Console.Error.WriteLine(classType.FullName & " is no command, tool, toolbar or menu")
        Return 1
    End Function

    ''' <summary>OnCreate with the application as hook, then the click; a tool control's window is put
    ''' on a toolbar window first, and a map tool gets the clicks of the ARGs. The program ends when
    ''' every window it opened is closed.</summary>
    Function RunCommand(ByVal cmd As ICommand, ByVal app As MxApplication, ByVal clicks() As String) As Integer
        Try
            cmd.OnCreate(app)
            Console.WriteLine("caption " & cmd.Caption)
            Console.WriteLine("enabled " & cmd.Enabled)
            Dim toolControl As IToolControl = TryCast(cmd, IToolControl)
            If toolControl IsNot Nothing Then ShowOnToolbar(toolControl, cmd.Caption)
            Console.WriteLine("click")
            cmd.OnClick()
            Dim tool As ITool = TryCast(cmd, ITool)
            If tool IsNot Nothing Then
                Mouse(tool, app, clicks)
                PrintGraphics(app)
                For Each f As Form In Application.OpenForms
                    If f.Visible Then Console.WriteLine("window " & f.GetType().Name & " " & f.Text)
                Next
            End If
        Catch ex As Exception
            Console.WriteLine("error " & ex.GetType().Name & ": " & ex.Message)
            WaitForWindows()
            Return 1
        End Try
        WaitForWindows()
        Return 0
    End Function

    ''' <summary>ARG "x,y" (map units) is a press and release of the left button there; "dbl" a
    ''' double click.</summary>
    Sub Mouse(ByVal tool As ITool, ByVal app As MxApplication, ByVal clicks() As String)
        Dim doc As IMxDocument = CType(app.Document, IMxDocument)
        For Each arg As String In clicks
            If arg = "dbl" Then
                Console.WriteLine("double click")
                tool.OnDblClick()
                Continue For
            End If
            ' x,y: a click there; x1,y1>x2,y2: the button pressed at the first point, the pointer
            ' dragged to the second and released there.
            Dim pts As ESRI.ArcGIS.Geometry.IPoint() = arg.Split(">"c).Select(Function(xy) MapPoint(xy)).ToArray()
            Dim display As ESRI.ArcGIS.Display.IScreenDisplay = doc.ActiveView.ScreenDisplay
            Dim px, py As Integer
            Dim track As Queue(Of ESRI.ArcGIS.Geometry.IPoint) = CType(display, ESRI.ArcGIS.Display.ScreenDisplay).PointerTrack
            If pts.Length > 1 Then
                For Each p As ESRI.ArcGIS.Geometry.IPoint In pts
                    track.Enqueue(p)
                Next
            End If
            Console.WriteLine(If(pts.Length > 1, "drag ", "click at ") & arg)
            display.DisplayTransformation.FromMapPoint(pts(0), px, py)
            tool.OnMouseMove(0, 0, px, py)
            tool.OnMouseDown(1, 0, px, py)
            display.DisplayTransformation.FromMapPoint(pts(pts.Length - 1), px, py)
            If pts.Length > 1 Then tool.OnMouseMove(1, 0, px, py)
            tool.OnMouseUp(1, 0, px, py)
            track.Clear()
        Next
    End Sub

    ''' <summary>ArcMap hosts a tool control's window (hWnd) on a toolbar: here a small window.</summary>
    Function MapPoint(ByVal xy As String) As ESRI.ArcGIS.Geometry.IPoint
        Dim c() As String = xy.Split(","c)
        Dim p As New ESRI.ArcGIS.Geometry.Point()
        p.X = Double.Parse(c(0), Globalization.CultureInfo.InvariantCulture)
        p.Y = Double.Parse(c(1), Globalization.CultureInfo.InvariantCulture)
        Return p
    End Function

    ''' <summary>What the map shows after the clicks: each graphic's name, text and vertices (x y z).</summary>
    Sub PrintGraphics(ByVal app As MxApplication)
        Dim gc As ESRI.ArcGIS.Carto.IGraphicsContainer = CType(CType(app.Document, IMxDocument).FocusMap, ESRI.ArcGIS.Carto.IGraphicsContainer)
        gc.Reset()
        Dim e As ESRI.ArcGIS.Carto.IElement = gc.Next()
        While e IsNot Nothing
            Dim props As ESRI.ArcGIS.Carto.IElementProperties = TryCast(e, ESRI.ArcGIS.Carto.IElementProperties)
            Dim textProp As PropertyInfo = e.GetType().GetProperty("Text")
            Dim text As Object = If(textProp Is Nothing, Nothing, textProp.GetValue(e, Nothing))
            Console.WriteLine("graphic " & If(props Is Nothing, "", props.Name) & If(text Is Nothing, "", " text " & text.ToString()))
            Dim pt As ESRI.ArcGIS.Geometry.IPoint = TryCast(e.Geometry, ESRI.ArcGIS.Geometry.IPoint)
            Dim pc As ESRI.ArcGIS.Geometry.IPointCollection = TryCast(e.Geometry, ESRI.ArcGIS.Geometry.IPointCollection)
            If pt IsNot Nothing Then Console.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "  {0:0.###} {1:0.###} {2:0.###}", pt.X, pt.Y, pt.Z))
            If pc IsNot Nothing Then
                For i As Integer = 0 To pc.PointCount - 1
                    Console.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "  {0:0.###} {1:0.###} {2:0.###}", pc.Point(i).X, pc.Point(i).Y, pc.Point(i).Z))
                Next
            End If
            e = gc.Next()
        End While
    End Sub

    ''' <summary>ARG surface=NAME: the user picks NAME in the surface chooser on the toolbar (the
    ''' tool control FenlaNia.ETS_SurfaceLayerCombo, created and hooked as ArcMap does).</summary>
    Sub PickSurface(ByVal app As MxApplication, ByVal name As String)
        Dim chooser As ICommand = CType(Activator.CreateInstance(FindClass("FenlaNia.ETS_SurfaceLayerCombo")), ICommand)
        chooser.OnCreate(app)
        Dim box As ComboBox = CType(Control.FromHandle(New IntPtr(CType(chooser, IToolControl).hWnd)), ComboBox)
        box.SelectedItem = name
        Console.WriteLine("surface " & box.Text)
    End Sub

        Sub ShowOnToolbar(ByVal toolControl As IToolControl, ByVal caption As String)
        Console.WriteLine("drop on toolbar " & toolControl.OnDrop(esriCmdBarType.esriCmdBarTypeToolbar))
        Dim child As Control = Control.FromHandle(New IntPtr(toolControl.hWnd))
        Dim bar As New Form()
        bar.Text = caption
        bar.FormBorderStyle = FormBorderStyle.FixedToolWindow
        bar.ClientSize = child.Size
        bar.Controls.Add(child)
        bar.Show()
    End Sub

    ''' <summary>Runs the windows' messages until every open window is closed.</summary>
    Sub WaitForWindows()
        Application.DoEvents()
        While Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Sub PrintItems(ByVal count As Integer, ByVal getItem As Action(Of Integer, IItemDef))
        For pos As Integer = 0 To count - 1
            Dim item As New ItemDef()
            getItem(pos, item)
            If item.Group Then Console.WriteLine("  ----")
            Dim found As Type = FindItem(item.ID)
            Console.WriteLine("  " & item.ID & If(found Is Nothing, "  (no such command)", "  -> " & found.FullName))
        Next
    End Sub

    ''' <summary>An item of a toolbar or menu, as ArcMap reads it.</summary>
    Class ItemDef
        Implements IItemDef
        Public Property ID As String Implements IItemDef.ID
        Public Property Group As Boolean Implements IItemDef.Group
        Public Property SubType As Integer Implements IItemDef.SubType
    End Class

    ''' <summary>An item of a bar, named by ProgId or by the command's Name, as ArcMap finds it.</summary>
    Function FindItem(ByVal id As String) As Type
        Dim t As Type = FindClass(id)
        If t IsNot Nothing Then Return t
        For Each c As Type In Assembly.Load("FenlaNia").GetTypes()
            If c.IsAbstract OrElse Not GetType(ICommand).IsAssignableFrom(c) OrElse c.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
            If CType(Activator.CreateInstance(c), ICommand).Name = id Then Return c
        Next
        Return Nothing
    End Function

    ''' <summary>The class of FenlaNia whose ProgId attribute or full name is the given name.</summary>
    Function FindClass(ByVal name As String) As Type
        For Each t As Type In Assembly.Load("FenlaNia").GetTypes()
            Dim progId As ProgIdAttribute = t.GetCustomAttribute(Of ProgIdAttribute)()
            If (progId IsNot Nothing AndAlso progId.Value = name) OrElse t.FullName = name Then Return t
        Next
        Return Nothing
    End Function

End Module
