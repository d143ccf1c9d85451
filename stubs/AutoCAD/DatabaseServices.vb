' A stand-in for AutoCAD's managed API (Autodesk.AutoCAD.DatabaseServices), not AutoCAD: only what the
' plug-in calls. A drawing is a Database with a layer table, a text style table and a block table whose
' model space holds the entities.
Namespace Autodesk.AutoCAD.DatabaseServices
    Public Enum OpenMode
        ForRead
        ForWrite
    End Enum

    Public Enum DxfCode
        Start = 0
        LayerName = 8
    End Enum

    Public Enum LineWeight
        ByLineWeightDefault = -3
        LineWeight013 = 13
    End Enum

    Public Enum TextVerticalMode
        TextBase
        TextBottom
        TextVerticalMid
        TextTop
    End Enum

    Public Enum HatchPatternType
        UserDefined
        PreDefined
    End Enum

    Public Enum HatchLoopTypes
        Outermost = 16
    End Enum

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Integer
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = typeCode
            Me.Value = value
        End Sub
    End Structure

    ''' <summary>Names one object of a database; ids of the same object are equal.</summary>
    Public Structure ObjectId
        Private ReadOnly Target As DBObject
        Public Shared ReadOnly Null As ObjectId
        Friend Sub New(target As DBObject)
            Me.Target = target
        End Sub
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Target Is Nothing
            End Get
        End Property
        ''' <summary>
        ''' The mode is ignored and no transaction is needed. In AutoCAD this opens the object
        ''' through the database's top transaction, throws when none is active, and keeps to read or
        ''' write.
        ''' </summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return Target
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits List(Of ObjectId)
    End Class

    Public Class DBObjectCollection
        Inherits List(Of DBObject)
    End Class

    Public Class DBObject
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property Database As Database
        Public ReadOnly Property IsErased As Boolean
        ' The list that holds this object, for a transaction that takes it back.
        Friend Owner As IList

        Friend Sub Register(db As Database, owner As IList)
            _Database = db
            _ObjectId = New ObjectId(Me)
            Me.Owner = owner
            owner?.Add(Me)
        End Sub
        ''' <summary>
        ''' Unlike AutoCAD, erasing here does not require the object to be open for write. The undo
        ''' entry is queued only while a transaction is started, so an erase made outside one is
        ''' never taken back.
        ''' </summary>
        Public Sub [Erase]()
            _IsErased = True
            If Database?.TransactionManager.Started.Count > 0 Then Database.TransactionManager.Started.Peek().Undo.Add(Sub() _IsErased = False)
        End Sub
        ''' <summary>
        ''' Empty here, since open modes are not enforced. AutoCAD reopens an object that was opened
        ''' for read so that it is open for write.
        ''' </summary>
        Public Sub UpgradeOpen()
        End Sub
        Public Shared Operator =(a As DBObject, b As DBObject) As Boolean
            Return a Is b
        End Operator
        Public Shared Operator <>(a As DBObject, b As DBObject) As Boolean
            Return a IsNot b
        End Operator
        ' The ids of the objects in items that are not erased.
        Friend Shared Function Ids(items As List(Of DBObject)) As IEnumerator
            Return items.Where(Function(o) Not o.IsErased).Select(Function(o) o.ObjectId).GetEnumerator()
        End Function
    End Class

    Public Class Entity
        Inherits DBObject
        Public Property Layer As String = "0"
        Public Property Linetype As String = "ByLayer"
        Public Property LinetypeScale As Double = 1
        ''' <summary>The entity's name in DXF, as a selection filter's DxfCode.Start names it.</summary>
        Public Overridable ReadOnly Property DxfName As String
            Get
                Return TypeName(Me).ToUpper()
            End Get
        End Property
        ''' <summary>
        ''' Empty in this stub, so an entity keeps layer "0" and linetype "ByLayer" from its
        ''' property defaults. AutoCAD gives it the database's current layer, colour, linetype and
        ''' other settings.
        ''' </summary>
        Public Sub SetDatabaseDefaults()
        End Sub
        ' Gives piece the layer and linetype of this entity, for Explode.
        Friend Function Piece(Of T As Entity)(part As T) As T
            part.Layer = Layer
            part.Linetype = Linetype
            part.LinetypeScale = LinetypeScale
            Return part
        End Function
    End Class

    Public MustInherit Class Curve
        Inherits Entity
        Public MustOverride ReadOnly Property StartPoint As Point3d
        Public MustOverride ReadOnly Property EndPoint As Point3d
    End Class

    Public Class Line
        Inherits Curve
        Private ReadOnly P1, P2 As Point3d
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            P1 = pointer1
            P2 = pointer2
        End Sub
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return P1
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return P2
            End Get
        End Property
        ''' <summary>The direction from start to end, in radians from 0 up to 2π.</summary>
        Public ReadOnly Property Angle As Double
            Get
                Dim a As Double = Math.Atan2(P2.Y - P1.Y, P2.X - P1.X)
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property
    End Class

    ''' <summary>A circular arc, counterclockwise from StartAngle to EndAngle.</summary>
    Public Class Arc
        Inherits Curve
        Public ReadOnly Property Center As Point3d
        Public ReadOnly Property Radius As Double
        Public ReadOnly Property StartAngle As Double
        Public ReadOnly Property EndAngle As Double
        Public Sub New(center As Point3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.Center = center
            Me.Radius = radius
            Me.StartAngle = startAngle
            Me.EndAngle = endAngle
        End Sub
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return New Point3d(Center.X + Radius * Math.Cos(StartAngle), Center.Y + Radius * Math.Sin(StartAngle), Center.Z)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return New Point3d(Center.X + Radius * Math.Cos(EndAngle), Center.Y + Radius * Math.Sin(EndAngle), Center.Z)
            End Get
        End Property
    End Class

    ''' <summary>A lightweight polyline; each vertex is {x, y, bulge, start width, end width}.</summary>
    Public Class Polyline
        Inherits Curve
        Friend ReadOnly Vertices As New List(Of Double())
        Public Property Closed As Boolean
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "LWPOLYLINE"
            End Get
        End Property
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return Vertices.Count
            End Get
        End Property
        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            Vertices.Insert(index, {pt.X, pt.Y, bulge, startWidth, endWidth})
        End Sub
        Public Function GetPoint3dAt(index As Integer) As Point3d
            Return New Point3d(Vertices(index)(0), Vertices(index)(1), 0)
        End Function
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return GetPoint3dAt(0)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return GetPoint3dAt(Vertices.Count - 1)
            End Get
        End Property
        ''' <summary>The width of every segment.</summary>
        Public Property ConstantWidth As Double
            Get
                Return If(Vertices.Count = 0, 0, Vertices(0)(3))
            End Get
            Set(value As Double)
                For Each v As Double() In Vertices
                    v(3) = value
                    v(4) = value
                Next
            End Set
        End Property
        ''' <summary>Adds a Line for each straight segment and an Arc for each bulged one, the closing
        ''' segment included when the polyline is closed.</summary>
        Public Sub Explode(entitySet As DBObjectCollection)
            For i As Integer = 0 To Vertices.Count - If(Closed, 1, 2)
                Dim a As Double() = Vertices(i), b As Double() = Vertices((i + 1) Mod Vertices.Count)
                If a(2) = 0 Then
                    entitySet.Add(Piece(New Line(New Point3d(a(0), a(1), 0), New Point3d(b(0), b(1), 0))))
                    Continue For
                End If
                ' The bulge is the tangent of a quarter of the included angle; a negative one turns clockwise.
                Dim angle As Double = 4 * Math.Atan(a(2)), dx As Double = b(0) - a(0), dy As Double = b(1) - a(1)
                Dim chord As Double = Math.Sqrt(dx * dx + dy * dy)
                Dim r As Double = chord / 2 / Math.Sin(angle / 2)
                Dim h As Double = r * Math.Cos(angle / 2) / chord
                Dim cx As Double = (a(0) + b(0)) / 2 - dy * h, cy As Double = (a(1) + b(1)) / 2 + dx * h
                Dim startAngle As Double = Math.Atan2(a(1) - cy, a(0) - cx), endAngle As Double = Math.Atan2(b(1) - cy, b(0) - cx)
                If a(2) < 0 Then
                    entitySet.Add(Piece(New Arc(New Point3d(cx, cy, 0), -r, endAngle, startAngle)))
                Else
                    entitySet.Add(Piece(New Arc(New Point3d(cx, cy, 0), r, startAngle, endAngle)))
                End If
            Next
        End Sub
    End Class

    ''' <summary>An old-style 2D polyline; enumerating it gives the ids of its Vertex2d objects.</summary>
    Public Class Polyline2d
        Inherits Entity
        Implements IEnumerable
        Friend ReadOnly Vertices As New List(Of DBObject)
        Public Property Closed As Boolean
        Public Property DefaultStartWidth As Double
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "POLYLINE"
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids(Vertices)
        End Function
        Public Function VertexPosition(vertex As Vertex2d) As Point3d
            Return vertex.Position
        End Function
    End Class

    ''' <summary>An old-style 3D polyline.</summary>
    Public Class Polyline3d
        Inherits Entity
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "POLYLINE"
            End Get
        End Property
    End Class

    Public Class Vertex2d
        Inherits Entity
        Public Property Position As Point3d
        Public Property Bulge As Double
    End Class

    Public Class DBText
        Inherits Entity
        Public Property TextString As String = ""
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property Height As Double
        Public Property Rotation As Double
        Public Property WidthFactor As Double = 1
        Public Property TextStyleId As ObjectId
        Public Property VerticalMode As TextVerticalMode
        Public Overrides ReadOnly Property DxfName As String
            Get
                Return "TEXT"
            End Get
        End Property
    End Class

    Public Class MText
        Inherits Entity
        Public Property Contents As String = ""
        Public Property Location As Point3d
        Public Property TextHeight As Double
        Public Property Rotation As Double
        ''' <summary>The contents with each \P paragraph code as a line break.</summary>
        Public ReadOnly Property Text As String
            Get
                ' Only \P is turned into a line break here. AutoCAD's Text also strips the
                ' contents' other formatting codes.
                Return Contents.Replace("\P", vbCrLf)
            End Get
        End Property
        ''' <summary>Adds a DBText for each line, each 5/3 of the height below the last.</summary>
        Public Sub Explode(entitySet As DBObjectCollection)
            Dim lines As String() = Text.Split({vbCrLf}, StringSplitOptions.None)
            For i As Integer = 0 To lines.Length - 1
                Dim down As Double = i * TextHeight * 5 / 3
                entitySet.Add(Piece(New DBText With {.TextString = lines(i), .Height = TextHeight, .Rotation = Rotation,
                    .Position = New Point3d(Location.X + down * Math.Sin(Rotation), Location.Y - down * Math.Cos(Rotation), Location.Z)}))
            Next
        End Sub
    End Class

    Public Class Hatch
        Inherits Entity
        Public Property PatternScale As Double = 1
        Public ReadOnly Property PatternName As String = ""
        Public Property Associative As Boolean
        Public ReadOnly Property Loops As New List(Of ObjectIdCollection)
        ''' <summary>Refuses a name that no pattern file defines: acad.pat beside this assembly, or acad.pat
        ''' or NAME.pat in the drawing's folder.</summary>
        Public Sub SetHatchPattern(patternType As HatchPatternType, patternName As String)
            Dim files As New List(Of String) From {IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Hatch).Assembly.CodeBase).LocalPath), "acad.pat")}
            If Database?.Filename <> "" Then
                Dim folder As String = IO.Path.GetDirectoryName(Database.Filename)
                files.Add(IO.Path.Combine(folder, "acad.pat"))
                files.Add(IO.Path.Combine(folder, patternName & ".pat"))
            End If
            If Not files.Any(Function(f) IO.File.Exists(f) AndAlso IO.File.ReadLines(f).Any(
                Function(l) l.StartsWith("*" & patternName & ",", StringComparison.OrdinalIgnoreCase))) Then
                Throw New Runtime.Exception("eInvalidInput: no hatch pattern " & patternName)
            End If
            _PatternName = patternName
        End Sub
        ''' <summary>
        ''' loopType is ignored and only the ids are kept, while AutoCAD uses the loop type.
        ''' </summary>
        Public Sub AppendLoop(loopType As HatchLoopTypes, dbObjIds As ObjectIdCollection)
            Loops.Add(dbObjIds)
        End Sub
        ''' <summary>
        ''' Empty, so no pattern lines are computed, where AutoCAD evaluates the hatch here.
        ''' </summary>
        Public Sub EvaluateHatch(underEstimateNumLines As Boolean)
        End Sub
    End Class

    ''' <summary>A table of named records; enumerating it gives their ids.</summary>
    Public Class SymbolTable
        Inherits DBObject
        Implements IEnumerable
        Private ReadOnly Records As New List(Of DBObject)
        Private Function Find(name As String) As DBObject
            Return Records.FirstOrDefault(Function(r) String.Equals(CType(r, SymbolTableRecord).Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function Has(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function
        ''' <summary>The id of the record called name; throws when there is none.</summary>
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim record As DBObject = Find(name)
                If record Is Nothing Then Throw New Runtime.Exception("eKeyNotFound: " & name)
                Return record.ObjectId
            End Get
        End Property
        ''' <summary>
        ''' A name already in the table is added again as a second record, and Find then returns
        ''' only the first. AutoCAD refuses a duplicate name with eDuplicateRecordName.
        ''' </summary>
        Public Function Add(record As SymbolTableRecord) As ObjectId
            record.Register(Database, Records)
            Return record.ObjectId
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids(Records)
        End Function
    End Class

    Public Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String = ""
    End Class

    Public Class LayerTable
        Inherits SymbolTable
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property Color As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Public Property IsPlottable As Boolean = True
        Public Property IsOff As Boolean
    End Class

    Public Class TextStyleTable
        Inherits SymbolTable
    End Class

    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
        Public Property Font As GraphicsInterface.FontDescriptor
        Public Property FileName As String = ""
        Public Property BigFontFileName As String = ""
        Public Property XScale As Double = 1
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    ''' <summary>A block; enumerating it gives the ids of its entities that are not erased.</summary>
    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable
        Public Const ModelSpace As String = "*Model_Space"
        Private ReadOnly Entities As New List(Of DBObject)
        Public Function AppendEntity(entity As Entity) As ObjectId
            entity.Register(Database, Entities)
            Return entity.ObjectId
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids(Entities)
        End Function
    End Class

    Public Class Database
        Public ReadOnly Property TransactionManager As New TransactionManager
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property TextStyleTableId As ObjectId
        Public ReadOnly Property BlockTableId As ObjectId
        ''' <summary>The file the drawing was read from.</summary>
        Public Property Filename As String = ""

        Public Sub New()
            _LayerTableId = NewTable(New LayerTable, New LayerTableRecord With {.Name = "0"})
            _TextStyleTableId = NewTable(New TextStyleTable, New TextStyleTableRecord With {.Name = "Standard"})
            _BlockTableId = NewTable(New BlockTable, New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace})
        End Sub
        Private Function NewTable(table As SymbolTable, first As SymbolTableRecord) As ObjectId
            table.Register(Me, Nothing)
            table.Add(first)
            Return table.ObjectId
        End Function
    End Class

    Public NotInheritable Class HostApplicationServices
        ''' <summary>The database of the active document.</summary>
        Public Shared ReadOnly Property WorkingDatabase As Database
            Get
                Return Application.DocumentManager.MdiActiveDocument.Database
            End Get
        End Property
    End Class

    Public Class TransactionManager
        Friend ReadOnly Started As New Stack(Of Transaction)
        Public Function StartTransaction() As Transaction
            Started.Push(New Transaction(Me))
            Return Started.Peek()
        End Function
    End Class

    ''' <summary>Objects added in a transaction stay, and objects erased in it stay erased, only when it
    ''' commits, and the transaction it is nested in (if any) commits too.</summary>
    Public Class Transaction
        Implements IDisposable
        Private ReadOnly Manager As TransactionManager
        ' What takes back each object added or erased in this transaction.
        Friend ReadOnly Undo As New List(Of Action)
        Private Committed As Boolean

        Friend Sub New(manager As TransactionManager)
            Me.Manager = manager
        End Sub
        ''' <summary>
        ''' mode and openErased are both ignored, so an erased object is returned like any other.
        ''' AutoCAD throws eWasErased for an erased object unless openErased is true.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode, Optional openErased As Boolean = False) As DBObject
            Return id.GetObject(mode)
        End Function
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then Undo.Add(Sub() obj.Owner?.Remove(obj))
        End Sub
        Public Sub Commit()
            Committed = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Manager.Started.Pop()
            ' Aborting takes back only objects added or erased in the transaction; property
            ' changes made in it stay. AutoCAD's abort rolls back every change.
            If Not Committed Then
                Undo.ForEach(Sub(takeBack) takeBack())
            ElseIf Manager.Started.Count > 0 Then
                Manager.Started.Peek().Undo.AddRange(Undo)
            End If
        End Sub
    End Class
End Namespace
