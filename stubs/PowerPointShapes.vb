' Stand-in for PowerPoint (Microsoft.Office.Interop.PowerPoint): slides, the slide master, notes
' pages and their shapes. Every shape of a stand-in file is a text box holding one line of text
' with its fonts; groups, tables, diagrams and WordArt are types a plain presentation never holds.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    ''' <summary>The slides of a presentation, counted from 1.</summary>
    Partial Public Class Slides
        Friend ReadOnly List As New List(Of Slide)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Slide
            Get
                Return List(index - 1)
            End Get
        End Property
    End Class

    Partial Public Class Slide
        Public ReadOnly Property Shapes As New Shapes
        Public ReadOnly Property NotesPage As New SlideRange
    End Class

    ''' <summary>The slide master.</summary>
    Partial Public Class Master
        Public ReadOnly Property Shapes As New Shapes
    End Class

    ''' <summary>A slide's notes page.</summary>
    Partial Public Class SlideRange
        Public ReadOnly Property Shapes As New Shapes
    End Class

    ''' <summary>The shapes of a slide, master or notes page, counted from 1.</summary>
    Partial Public Class Shapes
        Friend ReadOnly List As New List(Of Shape)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Shape
            Get
                Return List(index - 1)
            End Get
        End Property
    End Class

    ''' <summary>A text box: one line of the file.</summary>
    Partial Public Class Shape
        Public ReadOnly Property Type As MsoShapeType = MsoShapeType.msoTextBox
        Public ReadOnly Property HasTextFrame As MsoTriState = MsoTriState.msoTrue
        Public ReadOnly Property HasTable As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property HasDiagram As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property HasDiagramNode As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property TextFrame As TextFrame
        ' A text box is none of these.
        Public ReadOnly Property GroupItems As GroupShapes
        Public ReadOnly Property Table As Table
        Public ReadOnly Property Diagram As Diagram
        Public ReadOnly Property TextEffect As TextEffectFormat

        Friend Sub New(ByVal owner As Presentation, ByVal chars As List(Of StyledChar))
            TextFrame = New TextFrame(owner, chars)
        End Sub
    End Class

    Partial Public Class TextFrame
        Friend ReadOnly Owner As Presentation
        Friend ReadOnly Chars As List(Of StyledChar)
        ''' <summary>Kept while the presentation is open; the file holds no line spacing.</summary>
        Friend ReadOnly Paragraphs As New ParagraphFormat

        Friend Sub New(ByVal owner As Presentation, ByVal chars As List(Of StyledChar))
            Me.Owner = owner
            Me.Chars = chars
        End Sub

        Public ReadOnly Property TextRange As TextRange
            Get
                Return New TextRange(Me, 0, Chars.Count)
            End Get
        End Property
    End Class

    ''' <summary>Characters of a text frame, from a 0-based start.</summary>
    Partial Public Class TextRange
        Private ReadOnly frame As TextFrame
        Private ReadOnly start As Integer
        Private count As Integer

        Friend Sub New(ByVal frame As TextFrame, ByVal start As Integer, ByVal count As Integer)
            Me.frame = frame
            Me.start = start
            Me.count = count
        End Sub

        Friend Function Chars() As List(Of StyledChar)
            Return frame.Chars.GetRange(start, count)
        End Function

        Friend Sub Changed()
            frame.Owner.Changed = True
        End Sub

        Public ReadOnly Property Length As Integer
            Get
                Return count
            End Get
        End Property

        ''' <summary>Set: the new text takes the font of the range's first character (or of the one before it).</summary>
        Public Property Text As String
            Get
                Return New String(Chars().Select(Function(c) c.Ch).ToArray())
            End Get
            Set(ByVal value As String)
                Dim model As StyledChar = If(count > 0, frame.Chars(start), If(start > 0, frame.Chars(start - 1), New StyledChar(" "c, FontTokens.DefaultName, FontTokens.DefaultSize)))
                frame.Chars.RemoveRange(start, count)
                frame.Chars.InsertRange(start, value.Select(Function(ch) New StyledChar(ch, model.FontName, model.FontSize)))
                count = value.Length
                Changed()
            End Set
        End Property

        ''' <summary>Length characters from Start, counted from 1 within this range.</summary>
        Public Function Characters(ByVal Start As Integer, ByVal Length As Integer) As TextRange
            Return New TextRange(frame, Me.start + Start - 1, Length)
        End Function

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property ParagraphFormat As ParagraphFormat
            Get
                Return frame.Paragraphs
            End Get
        End Property
    End Class

    ''' <summary>The font of a range, read from its first character and set on all of them.</summary>
    Partial Public Class Font
        Private ReadOnly range As TextRange

        Friend Sub New(ByVal range As TextRange)
            Me.range = range
        End Sub

        Public Property Name As String
            Get
                Return range.Chars()(0).FontName
            End Get
            Set(ByVal value As String)
                range.Chars().ForEach(Sub(c) c.FontName = value)
                range.Changed()
            End Set
        End Property

        ''' <summary>The file keeps one font for each character, so this is that font.</summary>
        Public Property NameComplexScript As String
            Get
                Return Name
            End Get
            Set(ByVal value As String)
                Name = value
            End Set
        End Property

        Public Property Size As Single
            Get
                Return range.Chars()(0).FontSize
            End Get
            Set(ByVal value As Single)
                range.Chars().ForEach(Sub(c) c.FontSize = value)
                range.Changed()
            End Set
        End Property

        ' The file holds no colour or style: all text is black and plain.
        Public ReadOnly Property Color As New ColorFormat
        Public ReadOnly Property Bold As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property Italic As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property Underline As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property Superscript As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property Subscript As MsoTriState = MsoTriState.msoFalse
    End Class

    Partial Public Class ColorFormat
        Public ReadOnly Property RGB As Integer = 0
    End Class

    Partial Public Class ParagraphFormat
        Public Property SpaceWithin As Single = 1
    End Class

    ' Types a plain presentation never holds.
    Public Interface GroupShapes
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As Shape
    End Interface

    Public Interface Table
        ReadOnly Property Rows As Rows
        ReadOnly Property Columns As Columns
        Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
    End Interface

    Public Interface Rows
        ReadOnly Property Count As Integer
    End Interface

    Public Interface Columns
        ReadOnly Property Count As Integer
    End Interface

    Public Interface Cell
        ReadOnly Property Shape As Shape
    End Interface

    Public Interface Diagram
        ReadOnly Property Type As MsoDiagramType
        ReadOnly Property Nodes As DiagramNodes
    End Interface

    Public Interface DiagramNodes
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As DiagramNode
    End Interface

    Public Interface DiagramNode
        ReadOnly Property Shape As Shape
        ReadOnly Property TextShape As Shape
    End Interface

    Public Interface TextEffectFormat
        Property FontName As String
        Property Text As String
    End Interface

End Namespace
