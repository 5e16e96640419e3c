Partial Public Class KhmerPhrase
    ''' <summary>
    ''' A group passes each of its shapes on in turn. WordArt goes by its TextEffect, through
    ''' GetInLShapeINRange as inline shapes do. Any other shape that holds text has its text
    ''' frame scanned as "SHAPE", so shapes inside it are not looked for again.
    ''' </summary>
    Public Sub GetShapeINRange(ByVal Shape As Microsoft.Office.Interop.Word.Shape, ByVal PType As KhmerPhrase.PhraseType)
        Dim GroupItem As Microsoft.Office.Interop.Word.Shape
        Select Case Shape.Type
            Case Microsoft.Office.Core.MsoShapeType.msoGroup
                For Each GroupItem In Shape.GroupItems
                    GetShapeINRange(GroupItem, PType)
                Next
            Case Microsoft.Office.Core.MsoShapeType.msoTextEffect
                GetInLShapeINRange(Shape, PType)
            Case Else
                If Shape.TextFrame.HasText Then
                    GetKhmerPhrase(Shape.TextFrame.TextRange, PType, "SHAPE")
                End If
        End Select
    End Sub
End Class
