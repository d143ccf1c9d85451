' A stand-in for AutoCAD's managed API (Autodesk.AutoCAD.ApplicationServices), not AutoCAD: only what the
' plug-in calls. DocumentManager.Open reads a drawing from an ASCII DXF file, the part of it that the
' plug-in's steps use.
Namespace Autodesk.AutoCAD.ApplicationServices
    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
    End Class

    Public Class DocumentLock
        Implements IDisposable
        ''' <summary>
        ''' Disposing does nothing because LockDocument takes no lock in this stub. In AutoCAD the
        ''' document stays locked until this disposal releases it.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Friend Sub New(db As Database)
            Database = db
            Editor = New Editor(Me)
        End Sub
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock
        End Function
        ''' <summary>Queues a command for the command line; here it is written to the console.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            ' Only writes the command out. AutoCAD queues it to run on the command line; here
            ' nothing runs and the drawing is left unchanged.
            Console.WriteLine("Command: " & command.Trim())
        End Sub
    End Class

    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document

        ''' <summary>Opens a drawing saved as ASCII DXF (UTF-8): layers, text style names and, in ENTITIES,
        ''' LINE, LWPOLYLINE, POLYLINE (2D with its VERTEX entities, or 3D), TEXT and MTEXT. All else is
        ''' passed over.</summary>
        Public Function Open(fileName As String) As Document
            Dim db As New Database With {.Filename = IO.Path.GetFullPath(fileName)}
            Dim lines As String() = IO.File.ReadAllLines(fileName)
            Dim records As New List(Of List(Of KeyValuePair(Of Integer, String)))
            For i As Integer = 0 To lines.Length - 2 Step 2
                If CInt(lines(i)) = 0 Then records.Add(New List(Of KeyValuePair(Of Integer, String)))
                records.Last().Add(New KeyValuePair(Of Integer, String)(CInt(lines(i)), lines(i + 1).Trim()))
            Next
            Dim layers As LayerTable = db.LayerTableId.GetObject(DatabaseServices.OpenMode.ForWrite)
            Dim styles As TextStyleTable = db.TextStyleTableId.GetObject(DatabaseServices.OpenMode.ForWrite)
            Dim modelSpace As BlockTableRecord = CType(db.BlockTableId.GetObject(DatabaseServices.OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace).GetObject(DatabaseServices.OpenMode.ForWrite)
            Dim section As String = "", polyline As Polyline2d = Nothing
            For Each r As List(Of KeyValuePair(Of Integer, String)) In records
                Dim ent As Entity = Nothing
                Select Case If(r(0).Value = "SECTION" OrElse section <> "ENTITIES", r(0).Value, "ENTITIES " & r(0).Value)
                    Case "SECTION"
                        section = Group(r, 2)
                    Case "LAYER"
                        If Not layers.Has(Group(r, 2)) Then layers.Add(New LayerTableRecord With {.Name = Group(r, 2)})
                        Dim layer As LayerTableRecord = layers(Group(r, 2)).GetObject(DatabaseServices.OpenMode.ForWrite)
                        Dim rgb As Integer = Group(r, 420, "-1")
                        layer.Color = If(rgb < 0, Color.FromColorIndex(ColorMethod.ByAci, Math.Abs(CInt(Group(r, 62, "7")))),
                            Color.FromRgb(rgb >> 16, (rgb >> 8) And 255, rgb And 255))
                        layer.IsOff = CInt(Group(r, 62)) < 0
                        layer.LineWeight = CInt(Group(r, 370, "-3"))
                    Case "STYLE"
                        If Not styles.Has(Group(r, 2)) Then styles.Add(New TextStyleTableRecord With {.Name = Group(r, 2)})
                    Case "ENTITIES LINE"
                        ent = New Line(Point(r, 10), Point(r, 11))
                    Case "ENTITIES LWPOLYLINE"
                        Dim pl As New Polyline With {.Closed = (CInt(Group(r, 70)) And 1) = 1}
                        For Each g As KeyValuePair(Of Integer, String) In r
                            If g.Key = 10 Then pl.Vertices.Add({Val(g.Value), 0, 0, 0, 0})
                            If g.Key = 20 Then pl.Vertices.Last()(1) = Val(g.Value)
                            If g.Key = 42 Then pl.Vertices.Last()(2) = Val(g.Value)
                        Next
                        pl.ConstantWidth = Val(Group(r, 43))
                        ent = pl
                    Case "ENTITIES POLYLINE"
                        polyline = New Polyline2d With {.Closed = (CInt(Group(r, 70)) And 1) = 1, .DefaultStartWidth = Val(Group(r, 40))}
                        ' Flag 8 makes it a 3D polyline, whose vertices are not kept.
                        ent = If((CInt(Group(r, 70)) And 8) = 8, New Polyline3d, polyline)
                    Case "ENTITIES VERTEX"
                        Dim vertex As New Vertex2d With {.Position = Point(r, 10), .Bulge = Val(Group(r, 42))}
                        vertex.Register(db, polyline.Vertices)
                    Case "ENTITIES TEXT"
                        ent = New DBText With {.TextString = Group(r, 1, ""), .Position = Point(r, 10), .AlignmentPoint = Point(r, 11),
                            .Height = Val(Group(r, 40)), .WidthFactor = Val(Group(r, 41, "1")), .Rotation = Val(Group(r, 50)) * Math.PI / 180,
                            .VerticalMode = CInt(Group(r, 73)), .TextStyleId = styles(If(styles.Has(Group(r, 7)), Group(r, 7), "Standard"))}
                    Case "ENTITIES MTEXT"
                        ent = New MText With {.Contents = String.Concat(From g In r Where g.Key = 3 OrElse g.Key = 1 Select g.Value),
                            .Location = Point(r, 10), .TextHeight = Val(Group(r, 40)), .Rotation = Val(Group(r, 50)) * Math.PI / 180}
                End Select
                If ent Is Nothing Then Continue For
                ent.Layer = Group(r, 8)
                ent.Linetype = Group(r, 6, "ByLayer")
                modelSpace.AppendEntity(ent)
            Next
            Return New Document(db)
        End Function

        ' The last value of the group with this code, or the default.
        Private Shared Function Group(r As List(Of KeyValuePair(Of Integer, String)), code As Integer, Optional default_ As String = "0") As String
            Dim found As String = default_
            For Each g As KeyValuePair(Of Integer, String) In r
                If g.Key = code Then found = g.Value
            Next
            Return found
        End Function

        Private Shared Function Point(r As List(Of KeyValuePair(Of Integer, String)), code As Integer) As Point3d
            Return New Point3d(Val(Group(r, code)), Val(Group(r, code + 10)), Val(Group(r, code + 20)))
        End Function
    End Class
End Namespace
