''' <summary>
''' One character as Line_Break.controller takes it (u, the character's code) and gives it back (b,
''' the break flag, and w, the weight).
''' </summary>
Public Class collLaoChar
    Public u As Integer
    Public b As Byte
    Public w As Integer
End Class
