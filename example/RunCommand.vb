''' <summary>
''' Plays AutoCAD's part for a run of the plug-in: RunCommand DRAWING.dxf COMMAND opens the drawing, makes
''' it the active document, calls the method of YJKFor2010.dll whose CommandMethod name is COMMAND, and
''' then lists the drawing's layers and the entities of model space, one a line.
''' </summary>
Public Module RunCommand
    ''' <summary>
    ''' Main needs the drawing path in args(0) and the command name in args(1). It returns 1 when no
    ''' method has that command name, and 0 after printing the layers and entities.
    ''' </summary>
    <STAThread>
    Public Function Main(args As String()) As Integer
        ' The invariant culture makes every double below print with a point as the decimal
        ' separator, whatever the machine's locale, so the output is the same on each machine.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Dim doc As Document = Application.DocumentManager.Open(args(0))
        Application.DocumentManager.MdiActiveDocument = doc
        ' Only public methods are searched, since GetMethods is called without binding flags. The
        ' global name is matched ignoring case, and when several methods share it the first one
        ' found is run.
        Dim command As Reflection.MethodInfo = (From t In Reflection.Assembly.Load("YJKFor2010").GetTypes() From m In t.GetMethods()
            From a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
            Where String.Equals(a.GlobalName, args(1), StringComparison.OrdinalIgnoreCase) Select m).FirstOrDefault()
        If command Is Nothing Then
            Console.WriteLine("No command " & args(1) & " in YJKFor2010.dll")
            Return 1
        End If
        ' The declaring type is always made with its parameterless constructor, even for a shared
        ' method. Invoke passes no arguments, so the command method must take none.
        command.Invoke(Activator.CreateInstance(command.DeclaringType), Nothing)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            For Each id As ObjectId In CType(tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead), LayerTable)
                Dim layer As LayerTableRecord = tr.GetObject(id, OpenMode.ForRead)
                Console.WriteLine($"LAYER {layer.Name} colour {layer.Color} lineweight {layer.LineWeight} {If(layer.IsOff, "off", "on")}")
            Next
            Dim blocks As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            For Each id As ObjectId In CType(tr.GetObject(blocks(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Console.WriteLine(Describe(tr.GetObject(id, OpenMode.ForRead)))
            Next
        End Using
        Return 0
    End Function

    ' DXF name, layer, and what the command sets.
    Private Function Describe(ent As Object) As String
        ' ent is typed Object, so DxfName, Layer and the other members are late-bound. This needs
        ' Option Strict Off, and an object without one of these members throws at run time.
        Dim s As String = ent.DxfName & " " & ent.Layer
        ' Polyline is tested before Curve because it derives from Curve. With the order swapped, a
        ' polyline would print only its start and end points and lose its width and closed flag.
        If TypeOf ent Is Polyline Then
            Dim pl As Polyline = ent
            For i As Integer = 0 To pl.NumberOfVertices - 1
                s &= " " & Format(pl.GetPoint3dAt(i))
            Next
            s &= $" width {pl.ConstantWidth}" & If(pl.Closed, " closed", "")
        ElseIf TypeOf ent Is Curve Then
            s &= $" {Format(ent.StartPoint)} {Format(ent.EndPoint)}"
        ElseIf TypeOf ent Is DBText Then
            Dim text As DBText = ent
            Dim style As TextStyleTableRecord = text.TextStyleId.GetObject(OpenMode.ForRead)
            ' Rotation is held in radians and printed in degrees to three places: 1.5707963 gives
            ' 90. style?.Name prints nothing when the id opens no style.
            s &= $" ""{text.TextString}"" at {Format(text.Position)} alignment {Format(text.AlignmentPoint)} height {text.Height}" &
                $" rotation {Math.Round(text.Rotation * 180 / Math.PI, 3)} style {style?.Name} width factor {text.WidthFactor}"
        ElseIf TypeOf ent Is MText Then
            s &= $" ""{ent.Contents}"" at {Format(ent.Location)} height {ent.TextHeight}"
        ElseIf TypeOf ent Is Hatch Then
            s &= $" pattern {ent.PatternName} scale {ent.PatternScale}"
        End If
        Return s & $" linetype {ent.Linetype} scale {ent.LinetypeScale}"
    End Function

    Private Function Format(p As Autodesk.AutoCAD.Geometry.Point3d) As String
        ' Z is dropped and X and Y are rounded to three decimals: (1.23456, 2, 5) prints
        ' "1.235,2".
        Return Math.Round(p.X, 3) & "," & Math.Round(p.Y, 3)
    End Function
End Module
