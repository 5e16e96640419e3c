' Stand-in for Word (Microsoft.Office.Interop.Word): a range, a place (Start, End) in one story of a
' document that moves as text before it or within it is inserted or deleted, as Word's ranges do;
' its font and its find.
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Word

    ''' <summary>A range of a story: Start and End are character positions (a cell or row mark is one).</summary>
    Partial Public Class Range
        Friend ReadOnly Story As WordStory
        Private rStart As Integer
        Private rEnd As Integer
        Private myFind As Find
        ''' <summary>Word's clipboard: one for the process.</summary>
        Private Shared Clipboard As New List(Of StyledChar)

        Friend Sub New(ByVal story As WordStory, ByVal start As Integer, ByVal [end] As Integer)
            Me.Story = story
            story.Track(Me)
            SetRange(start, [end])
        End Sub

        Public ReadOnly Property Start As Integer
            Get
                Return rStart
            End Get
        End Property

        Public ReadOnly Property [End] As Integer
            Get
                Return rEnd
            End Get
        End Property

        Public Sub SetRange(ByVal Start As Integer, ByVal [End] As Integer)
            rStart = Math.Max(0, Math.Min(Start, Story.Chars.Count))
            rEnd = Math.Max(rStart, Math.Min([End], Story.Chars.Count))
        End Sub

        ''' <summary>Moves this range for text put in place of start to end (count characters).</summary>
        Friend Sub Move(ByVal start As Integer, ByVal [end] As Integer, ByVal count As Integer)
            rStart = Moved(rStart, start, [end], count, True)
            rEnd = Moved(rEnd, start, [end], count, False)
        End Sub

        ''' <summary>Text inserted at a range's start falls inside it, at its end outside; a range inside replaced text takes in the new text.</summary>
        Private Shared Function Moved(ByVal p As Integer, ByVal start As Integer, ByVal [end] As Integer, ByVal count As Integer, ByVal isStart As Boolean) As Integer
            If p <= start Then Return p
            If p >= [end] Then Return p + count - ([end] - start)
            Return If(isStart, start, start + count)
        End Function

        ''' <summary>The text, with each cell or row mark read as vbCr and Chr(7); setting it replaces the range, which then holds the new text.</summary>
        Public Property Text As String
            Get
                Return Story.Text(rStart, rEnd)
            End Get
            Set(ByVal value As String)
                Dim model As StyledChar = Story.FontAt(rStart, rEnd)
                Dim chars As List(Of StyledChar) = (If(value, "")).Select(Function(c) New StyledChar(c, model.FontName, model.FontSize)).ToList()
                rStart = Story.Replace(rStart, rEnd, chars, Me)
                rEnd = rStart + chars.Count
            End Set
        End Property

        Public Sub [Select]()
            Story.Document.Selected = New Range(Story, rStart, rEnd)
        End Sub

        Public Sub Copy()
            Clipboard = Story.Chars.GetRange(rStart, rEnd - rStart).Select(Function(c) c.Copy()).ToList()
        End Sub

        ''' <summary>Puts the clipboard, fonts and all, in place of the range, which then holds it.</summary>
        Public Sub Paste()
            Dim chars As List(Of StyledChar) = Clipboard.Select(Function(c) c.Copy()).ToList()
            rStart = Story.Replace(rStart, rEnd, chars, Me)
            rEnd = rStart + chars.Count
        End Sub

        ''' <summary>Deletes the text; an empty last paragraph goes with the mark before it, as in Word.</summary>
        Public Sub Delete()
            Dim last As Integer = Story.Chars.Count - 1
            If rStart = last AndAlso rEnd > last AndAlso last > 0 AndAlso Story.Chars(last - 1).Ch = vbCr(0) Then rStart = last - 1
            rStart = Story.Replace(rStart, rEnd, New List(Of StyledChar), Me)
            rEnd = rStart
        End Sub

        ''' <summary>Adds a paragraph mark after the range, which then takes it in.</summary>
        Public Sub InsertParagraphAfter()
            Dim model As StyledChar = Story.FontAt(rEnd, rEnd)
            Story.Replace(rEnd, rEnd, New List(Of StyledChar) From {New StyledChar(vbCr(0), model.FontName, model.FontSize)}, Me)
            rEnd += 1
        End Sub

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        ''' <summary>The same Find for every call, as its Found tells of the last Execute on this range.</summary>
        Public ReadOnly Property Find As Find
            Get
                If myFind Is Nothing Then myFind = New Find(Me)
                Return myFind
            End Get
        End Property

        ''' <summary>The paragraphs that the range touches, each whole.</summary>
        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Dim result As New Paragraphs
                For Each p As Integer() In Story.ParagraphSpans()
                    If WordStory.Touches(p, rStart, rEnd) Then result.Items.Add(New Paragraph(New Range(Story, p(0), p(1))))
                Next
                Return result
            End Get
        End Property

        ''' <summary>The words that the range touches, each whole.</summary>
        Public ReadOnly Property Words As Words
            Get
                Dim result As New Words
                For Each w As Integer() In Story.WordSpans(rStart, rEnd)
                    result.Items.Add(New Range(Story, w(0), w(1)))
                Next
                Return result
            End Get
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                Dim result As New Tables
                For Each t As List(Of RowSpan) In Story.TableSpans()
                    If WordStory.Touches({t(0).Start, t.Last().End}, rStart, rEnd) Then result.Items.Add(New Table(New Range(Story, t(0).Start, t.Last().End)))
                Next
                Return result
            End Get
        End Property

        ''' <summary>The table rows that the range touches.</summary>
        Public ReadOnly Property Rows As Rows
            Get
                Dim result As New Rows
                For Each r As RowSpan In Story.RowSpans()
                    If WordStory.Touches(r.Span, rStart, rEnd) Then result.Items.Add(New Row(New Range(Story, r.Start, r.End)))
                Next
                Return result
            End Get
        End Property

        ''' <summary>The columns of the first table that the range touches, whole, as Word gives them.</summary>
        Public ReadOnly Property Columns As Columns
            Get
                Dim result As New Columns
                Dim t As List(Of RowSpan) = Story.TableSpans().FirstOrDefault(Function(rows) WordStory.Touches({rows(0).Start, rows.Last().End}, rStart, rEnd))
                If t Is Nothing Then Return result
                For j As Integer = 0 To t.Max(Function(r) r.Cells.Count) - 1
                    Dim column As New Column
                    For Each r As RowSpan In t
                        If j < r.Cells.Count Then column.Cells.Items.Add(New Cell(New Range(Story, r.Cells(j)(0), r.Cells(j)(1))))
                    Next
                    result.Items.Add(column)
                Next
                Return result
            End Get
        End Property

        ' A plain document has none of these.
        Public ReadOnly Property InlineShapes As New InlineShapes
        Public ReadOnly Property ShapeRange As New ShapeRange
        Public ReadOnly Property Comments As New Comments
        Public ReadOnly Property Hyperlinks As New Hyperlinks
        Public ReadOnly Property Footnotes As New Footnotes
        Public ReadOnly Property Endnotes As New Endnotes

        ''' <summary>The characters of the range now.</summary>
        Friend Function Chars() As List(Of StyledChar)
            Return Story.Chars.GetRange(rStart, rEnd - rStart)
        End Function

        ''' <summary>A new range at the same place (what a Paragraph's or a Cell's Range gives).</summary>
        Friend Function Duplicate() As Range
            Return New Range(Story, rStart, rEnd)
        End Function
    End Class

    ''' <summary>The font of a range: one name and size per character (the stand-in keeps no separate complex-script font).</summary>
    Partial Public Class Font
        Private ReadOnly owner As Range

        Friend Sub New(ByVal owner As Range)
            Me.owner = owner
        End Sub

        ''' <summary>The characters read: the range's, or the one a new character there would take after.</summary>
        Private Function Chars() As List(Of StyledChar)
            Dim c As List(Of StyledChar) = owner.Chars()
            If c.Count = 0 Then c.Add(owner.Story.FontAt(owner.Start, owner.End))
            Return c
        End Function

        Private Sub Apply(ByVal change As Action(Of StyledChar))
            owner.Chars().ForEach(change)
            owner.Story.Document.IsChanged = True
        End Sub

        ''' <summary>The font name; "" where the range mixes fonts.</summary>
        Public Property Name As String
            Get
                Dim names As List(Of String) = Chars().Select(Function(c) c.FontName).Distinct().ToList()
                Return If(names.Count = 1, names(0), "")
            End Get
            Set(ByVal value As String)
                Apply(Sub(c) c.FontName = value)
            End Set
        End Property

        ''' <summary>The size; 9999999 (wdUndefined) where the range mixes sizes.</summary>
        Public Property Size As Single
            Get
                Dim sizes As List(Of Single) = Chars().Select(Function(c) c.FontSize).Distinct().ToList()
                Return If(sizes.Count = 1, sizes(0), 9999999)
            End Get
            Set(ByVal value As Single)
                Apply(Sub(c) c.FontSize = value)
            End Set
        End Property

        Public Property NameBi As String
            Get
                Return Name
            End Get
            Set(ByVal value As String)
                Name = value
            End Set
        End Property

        Public Property NameAscii As String
            Get
                Return Name
            End Get
            Set(ByVal value As String)
                Name = value
            End Set
        End Property

        Public Property SizeBi As Single
            Get
                Return Size
            End Get
            Set(ByVal value As Single)
                Size = value
            End Set
        End Property
    End Class

    ''' <summary>Finds text within its range, which it moves onto what it finds ("^w": a run of white space).</summary>
    Partial Public Class Find
        Private ReadOnly owner As Range

        Friend Sub New(ByVal owner As Range)
            Me.owner = owner
        End Sub

        ''' <summary>Whether the last Execute found its text.</summary>
        Public ReadOnly Property Found As Boolean

        Public Function Execute(Optional ByVal FindText As Object = Nothing, Optional ByVal Forward As Object = True) As Boolean
            Dim pattern As String = If(CStr(FindText) = "^w", "[ \t\u00A0]+", Regex.Escape(CStr(FindText)))
            Dim raw As New String(owner.Chars().Select(Function(c) c.Ch).ToArray())
            Dim m As Match = Regex.Match(raw, pattern)
            _Found = m.Success AndAlso m.Length > 0
            If _Found Then owner.SetRange(owner.Start + m.Index, owner.Start + m.Index + m.Length)
            Return _Found
        End Function
    End Class

End Namespace
