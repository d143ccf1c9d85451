''' <summary>The settings dialog of TcYJK; the command reads its controls once it is closed.</summary>
Public Class Form1

End Class
