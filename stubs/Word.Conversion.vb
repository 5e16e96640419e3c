' Stand-in for Word (Microsoft.Office.Interop.Word): what 013's KhmerPhrase reads of a floating
' shape beyond WordCollections.vb, the shapes of a group and a WordArt's text. A plain document
' holds no shapes, so these stay empty.
Namespace Microsoft.Office.Interop.Word

    Partial Public Class Shape
        Public ReadOnly Property GroupItems As New GroupShapes
        Public ReadOnly Property TextEffect As New TextEffectFormat
    End Class

    ''' <summary>The shapes of a group.</summary>
    Partial Public Class GroupShapes
        Inherits WordCollection(Of Shape)
    End Class

End Namespace
