' Stand-in for Word (Microsoft.Office.Interop.Word): the collections and the objects in them
' (paragraphs, words, tables, sections with their header and footer), each holding its place as a
' range; and those a plain document never fills (shapes, comments, notes, hyperlinks), Count 0.
Namespace Microsoft.Office.Interop.Word

    ''' <summary>Stand-in base of Word's collections: Count, Item (from 1) and For Each.</summary>
    Partial Public Class WordCollection(Of T)
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Partial Public Class Paragraphs
        Inherits WordCollection(Of Paragraph)

        Public ReadOnly Property Last As Paragraph
            Get
                Return Items(Items.Count - 1)
            End Get
        End Property
    End Class

    ''' <summary>A paragraph: its range ends with its mark.</summary>
    Partial Public Class Paragraph
        Friend ReadOnly Extent As Range

        Friend Sub New(ByVal extent As Range)
            Me.Extent = extent
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return Extent.Duplicate()
            End Get
        End Property
    End Class

    ''' <summary>Words: each a range.</summary>
    Partial Public Class Words
        Inherits WordCollection(Of Range)
    End Class

    Partial Public Class Tables
        Inherits WordCollection(Of Table)
    End Class

    Partial Public Class Table
        Friend ReadOnly Extent As Range

        Friend Sub New(ByVal extent As Range)
            Me.Extent = extent
        End Sub

        ''' <summary>Deletes the table's rows.</summary>
        Public Sub Delete()
            Extent.Story.Replace(Extent.Start, Extent.End, New List(Of StyledChar), Nothing)
        End Sub
    End Class

    Partial Public Class Rows
        Inherits WordCollection(Of Row)
    End Class

    Partial Public Class Row
        Friend ReadOnly Extent As Range

        Friend Sub New(ByVal extent As Range)
            Me.Extent = extent
        End Sub
    End Class

    Partial Public Class Columns
        Inherits WordCollection(Of Column)
    End Class

    ''' <summary>A table column: its cells from the first row down.</summary>
    Partial Public Class Column
        Public ReadOnly Property Cells As New Cells
    End Class

    Partial Public Class Cells
        Inherits WordCollection(Of Cell)
    End Class

    ''' <summary>A cell: its range ends with the end-of-cell mark (Text: ... & vbCr & Chr(7)).</summary>
    Partial Public Class Cell
        Friend ReadOnly Extent As Range

        Friend Sub New(ByVal extent As Range)
            Me.Extent = extent
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return Extent.Duplicate()
            End Get
        End Property
    End Class

    Partial Public Class Sections
        Inherits WordCollection(Of Section)

        Friend Sub New(ByVal doc As Document)
            Items.Add(New Section(doc))
        End Sub
    End Class

    ''' <summary>The one section: its primary header and footer, each a story of its own (empty in a document file).</summary>
    Partial Public Class Section
        Public ReadOnly Property Headers As New HeadersFooters
        Public ReadOnly Property Footers As New HeadersFooters

        Friend Sub New(ByVal doc As Document)
            Headers.Items.Add(New HeaderFooter(doc.HeaderStory))
            Footers.Items.Add(New HeaderFooter(doc.FooterStory))
        End Sub
    End Class

    ''' <summary>Item(wdHeaderFooterPrimary) is the one there is.</summary>
    Partial Public Class HeadersFooters
        Inherits WordCollection(Of HeaderFooter)
    End Class

    Partial Public Class HeaderFooter
        Private ReadOnly story As WordStory

        Friend Sub New(ByVal story As WordStory)
            Me.story = story
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(story, 0, story.Chars.Count)
            End Get
        End Property
    End Class

    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
    End Enum

    ' What a plain document never holds: the collections stay empty.

    Partial Public Class Shapes
        Inherits WordCollection(Of Shape)
    End Class

    Partial Public Class ShapeRange
        Inherits WordCollection(Of Shape)
    End Class

    Partial Public Class Shape
        Public ReadOnly Property Type As Microsoft.Office.Core.MsoShapeType
        Public ReadOnly Property TextFrame As New TextFrame
    End Class

    Partial Public Class TextFrame
        Public ReadOnly Property HasText As Integer
        Public ReadOnly Property TextRange As Range
    End Class

    Partial Public Class InlineShapes
        Inherits WordCollection(Of InlineShape)
    End Class

    Partial Public Class InlineShape
        Public ReadOnly Property TextEffect As New TextEffectFormat
    End Class

    Partial Public Class TextEffectFormat
        Public Property Text As String
        Public Property FontName As String
        Public Property FontSize As Single
    End Class

    Partial Public Class Hyperlinks
        Inherits WordCollection(Of Hyperlink)
    End Class

    Partial Public Class Hyperlink
        Public Property TextToDisplay As String
        Public ReadOnly Property Range As Range
        Public ReadOnly Property Type As Microsoft.Office.Core.MsoHyperlinkType
        ''' <summary>A Shape or an InlineShape, by Type.</summary>
        Public ReadOnly Property Shape As Object
    End Class

    Partial Public Class Comments
        Inherits WordCollection(Of Comment)
    End Class

    Partial Public Class Comment
        Public ReadOnly Property Range As Range
    End Class

    Partial Public Class Footnotes
        Inherits WordCollection(Of Footnote)
    End Class

    Partial Public Class Footnote
        Public ReadOnly Property Range As Range
    End Class

    Partial Public Class Endnotes
        Inherits WordCollection(Of Endnote)
    End Class

    Partial Public Class Endnote
        Public ReadOnly Property Range As Range
    End Class

End Namespace
