' Stand-in for Office's command bars (Microsoft.Office.Core): each stand-in application holds
' one CommandBars with a "Standard" bar; a bar holds buttons with Caption, OnAction, Tag and
' Delete, and Execute on a button raises its Click.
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
        Public ReadOnly Property Controls As New CommandBarControls

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>The controls of a bar, counted from 1.</summary>
    Public Class CommandBarControls
        Friend ReadOnly List As New List(Of CommandBarControl)

        ''' <summary>Adds a button at the end of the bar (a button is the default kind).</summary>
        Public Function Add() As CommandBarControl
            Dim button As New CommandBarButton(Me)
            List.Add(button)
            Return button
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As CommandBarControl
            Get
                Return List(index - 1)
            End Get
        End Property
    End Class

    Public Class CommandBarControl
        Private ReadOnly owner As CommandBarControls

        Public Property Caption As String
        Public Property OnAction As String
        Public Property Tag As String

        Friend Sub New(ByVal owner As CommandBarControls)
            Me.owner = owner
        End Sub

        ''' <summary>Takes the control off its bar.</summary>
        Public Sub Delete()
            owner.List.Remove(Me)
        End Sub
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl

        Public Event Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        Friend Sub New(ByVal owner As CommandBarControls)
            MyBase.New(owner)
        End Sub

        ''' <summary>Clicks the button.</summary>
        Public Sub Execute()
            Dim cancelDefault As Boolean = False
            RaiseEvent Click(Me, cancelDefault)
        End Sub
    End Class

End Namespace
