' Stand-in for Office's command bars (Microsoft.Office.Core): each stand-in application holds
' one CommandBars with a "Standard" bar.
Namespace Microsoft.Office.Core

    Public Class CommandBars
        Private ReadOnly bars As New List(Of CommandBar) From {New CommandBar("Standard")}

        Default Public ReadOnly Property Item(ByVal index As Object) As CommandBar
            Get
                If TypeOf index Is String Then Return bars.First(Function(b) String.Equals(b.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                Return bars(CInt(index) - 1)
            End Get
        End Property
    End Class

    Public Class CommandBar
        Public ReadOnly Property Name As String

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

End Namespace
