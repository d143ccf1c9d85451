' A stand-in for AutoCAD's managed API (Autodesk.AutoCAD.EditorInput), not AutoCAD: only what the plug-in calls.
Namespace Autodesk.AutoCAD.EditorInput
    Public Enum PromptStatus
        [Error] = -5001
        OK = 5100
    End Enum

    Public Class SelectionFilter
        Friend ReadOnly Values As TypedValue()
        Public Sub New(value As TypedValue())
            Values = value
        End Sub
    End Class

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Friend Sub New(id As ObjectId)
            ObjectId = id
        End Sub
    End Class

    ''' <summary>Selected objects; enumerating it gives a SelectedObject for each.</summary>
    Public Class SelectionSet
        Implements IEnumerable
        Private ReadOnly Ids As ObjectId()
        Friend Sub New(ids As ObjectId())
            Me.Ids = ids
        End Sub
        Public Function GetObjectIds() As ObjectId()
            Return Ids
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids.Select(Function(id) New SelectedObject(id)).GetEnumerator()
        End Function
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
    End Class

    Public Class Editor
        Private ReadOnly Document As Document
        Friend Sub New(document As Document)
            Me.Document = document
        End Sub
        ''' <summary>Writes to the command line; here to the console.</summary>
        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            Console.WriteLine(String.Format(message, parameter))
        End Sub
        ''' <summary>The entities of model space, not erased, that match every value of the filter: DxfCode.Start
        ''' names the DXF name and DxfCode.LayerName the layer, each a comma-separated list of alternatives.</summary>
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Dim db As Database = Document.Database
            Dim modelSpace As BlockTableRecord = CType(db.BlockTableId.GetObject(DatabaseServices.OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace).GetObject(DatabaseServices.OpenMode.ForRead)
            Dim found As New List(Of ObjectId)
            For Each id As ObjectId In modelSpace
                Dim ent As Entity = id.GetObject(DatabaseServices.OpenMode.ForRead)
                If filter.Values.All(Function(v) CStr(v.Value).Split(","c).Any(Function(s) String.Equals(s.Trim(),
                    If(v.TypeCode = DxfCode.Start, ent.DxfName, ent.Layer), StringComparison.OrdinalIgnoreCase))) Then found.Add(id)
            Next
            Return New PromptSelectionResult(If(found.Count > 0, PromptStatus.OK, PromptStatus.Error), New SelectionSet(found.ToArray()))
        End Function
    End Class
End Namespace
