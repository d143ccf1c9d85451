' A stand-in for AutoCAD's managed API (Autodesk.AutoCAD.Runtime), not AutoCAD: only what the plug-in calls.
Namespace Autodesk.AutoCAD.Runtime
    ''' <summary>Marks the method that AutoCAD calls when its command name is typed.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    ''' <summary>What AutoCAD throws when it refuses a call.</summary>
    Public Class Exception
        Inherits System.Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
