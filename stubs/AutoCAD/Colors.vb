' A stand-in for AutoCAD's managed API (Autodesk.AutoCAD.Colors and .GraphicsInterface), not AutoCAD:
' only what the plug-in calls.
Namespace Autodesk.AutoCAD.Colors
    Public Enum ColorMethod
        ByLayer = 192
        ByBlock
        ByColor
        ByAci
    End Enum

    ''' <summary>An indexed colour (0 to 256) or an RGB colour.</summary>
    Public NotInheritable Class Color
        Private ReadOnly Index As Short
        Private ReadOnly Rgb As Integer = -1

        Private Sub New(index As Short, rgb As Integer)
            Me.Index = index
            Me.Rgb = rgb
        End Sub
        ''' <summary>ByAci takes the index, and ByLayer gives 256 whatever the index is. ByColor, an RGB colour,
        ''' can't be made from an index.</summary>
        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            If colorMethod = ColorMethod.ByLayer Then Return New Color(256, -1)
            If colorMethod = ColorMethod.ByColor OrElse colorIndex < 0 OrElse colorIndex > 256 Then Throw New ArgumentOutOfRangeException(NameOf(colorIndex))
            Return New Color(colorIndex, -1)
        End Function
        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Return New Color(0, red * 65536 + green * 256 + blue)
        End Function
        ''' <summary>"r,g,b" for an RGB colour, the index otherwise.</summary>
        Public Overrides Function ToString() As String
            If Rgb < 0 Then Return Index.ToString()
            Return (Rgb >> 16) & "," & ((Rgb >> 8) And 255) & "," & (Rgb And 255)
        End Function
    End Class
End Namespace

Namespace Autodesk.AutoCAD.GraphicsInterface
    Public Structure FontDescriptor
        Public ReadOnly Property TypeFace As String
        Public Sub New(typeFace As String, bold As Boolean, italic As Boolean, characterSet As Integer, pitchAndFamily As Integer)
            Me.TypeFace = typeFace
        End Sub
    End Structure
End Namespace
