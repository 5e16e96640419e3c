' Stand-in for Word (Microsoft.Office.Interop.Word): a document, read from and written to the
' stand-in's text files (one line per paragraph, "|" table rows, « » the selection, font tokens),
' and its stories: one list of characters each, which the ranges view by position.
Imports System.IO
Imports System.Text

Namespace Microsoft.Office.Interop.Word

    ''' <summary>A document: its text (the main story), its header and footer, and its selection.</summary>
    Partial Public Class Document
        Implements IStandInDocument

        Friend ReadOnly MainStory As WordStory
        Friend ReadOnly HeaderStory As WordStory
        Friend ReadOnly FooterStory As WordStory
        ''' <summary>The selection of the document's window.</summary>
        Friend Selected As Range
        Friend IsChanged As Boolean
        Private path As String

        ''' <summary>Reads a document file: lines are paragraphs, or table rows where they start with "|".</summary>
        Friend Sub New(ByVal fileName As String)
            path = fileName
            MainStory = New WordStory(Me)
            HeaderStory = New WordStory(Me)
            FooterStory = New WordStory(Me)
            Dim tokens As New FontTokens
            Dim chars As List(Of StyledChar) = MainStory.Chars
            chars.Clear()
            Dim selStart As Integer = -1, selEnd As Integer = -1
            Dim lines() As String = File.ReadAllText(fileName).Replace(vbCrLf, vbLf).Split(vbLf(0))
            Dim count As Integer = If(lines.Length > 1 AndAlso lines(lines.Length - 1) = "", lines.Length - 1, lines.Length)
            For k As Integer = 0 To count - 1
                Dim row As Boolean = False, seen As Boolean = False
                For Each c As StyledChar In tokens.Parse(lines(k))
                    If c.Ch = "«"c Then
                        selStart = chars.Count
                    ElseIf c.Ch = "»"c Then
                        selEnd = chars.Count
                    ElseIf c.Ch = "|"c AndAlso Not seen Then
                        row = True
                    ElseIf c.Ch = "|"c AndAlso row Then
                        chars.Add(New StyledChar(WordStory.CellMark, c.FontName, c.FontSize))
                    Else
                        chars.Add(c)
                    End If
                    seen = seen OrElse (c.Ch <> "«"c AndAlso c.Ch <> "»"c)
                Next
                If row AndAlso (chars.Count = 0 OrElse chars(chars.Count - 1).Ch <> WordStory.CellMark) Then chars.Add(New StyledChar(WordStory.CellMark, tokens.FontName, tokens.FontSize))
                chars.Add(New StyledChar(If(row, WordStory.RowMark, vbCr(0)), tokens.FontName, tokens.FontSize))
            Next
            ' Word always has a paragraph after a table.
            If chars.Count = 0 OrElse chars(chars.Count - 1).Ch = WordStory.RowMark Then chars.Add(New StyledChar(vbCr(0), tokens.FontName, tokens.FontSize))
            If selStart < 0 Then selStart = 0
            If selEnd < selStart Then selEnd = selStart
            ' A selection across cells takes in whole rows, as Word's does.
            Dim rows As List(Of RowSpan) = MainStory.RowSpans()
            If Not rows.Exists(Function(r) r.Cells.Exists(Function(c) c(0) <= selStart AndAlso selEnd < c(1))) Then
                For Each r As RowSpan In rows
                    If r.Start < selStart AndAlso selStart < r.End Then selStart = r.Start
                    If r.Start < selEnd AndAlso selEnd < r.End Then selEnd = r.End
                Next
            End If
            Selected = New Range(MainStory, selStart, selEnd)
        End Sub

        ''' <summary>Writes the main story back in the file format, with the selection where it lies in it.</summary>
        Friend Sub WriteFile(ByVal fileName As String) Implements IStandInDocument.WriteFile
            Dim tokens As New FontTokens
            Dim sb As New StringBuilder
            Dim chars As List(Of StyledChar) = MainStory.Chars
            Dim selStart As Integer = -1, selEnd As Integer = -1
            If Selected.Story Is MainStory AndAlso Selected.End > 0 Then
                selStart = Math.Min(Selected.Start, chars.Count - 1)
                selEnd = Math.Min(Selected.End, chars.Count - 1)
            End If
            Dim a As Integer = 0
            For b As Integer = 0 To chars.Count - 1
                Dim mark As Char = chars(b).Ch
                If mark <> vbCr(0) AndAlso mark <> WordStory.RowMark Then Continue For
                ' The paragraph that follows a table at the end is Word's, not a line of the file.
                If b = chars.Count - 1 AndAlso a = b AndAlso b > 0 AndAlso chars(b - 1).Ch = WordStory.RowMark AndAlso selEnd <> b Then Exit For
                Dim line As New List(Of StyledChar)
                For i As Integer = a To b
                    If i = selStart Then line.Add(New StyledChar("«"c, chars(i).FontName, chars(i).FontSize))
                    If i = selEnd Then line.Add(New StyledChar("»"c, chars(i).FontName, chars(i).FontSize))
                    If i = a AndAlso mark = WordStory.RowMark Then line.Add(New StyledChar("|"c, chars(i).FontName, chars(i).FontSize))
                    If i < b Then line.Add(If(chars(i).Ch = WordStory.CellMark, New StyledChar("|"c, chars(i).FontName, chars(i).FontSize), chars(i)))
                Next
                ' A selection of whole rows ends after the last one's bar.
                If mark = WordStory.RowMark AndAlso selEnd = b + 1 AndAlso selStart <= b Then
                    line.Add(New StyledChar("»"c, chars(b).FontName, chars(b).FontSize))
                    selEnd = -1
                End If
                sb.Append(tokens.Format(line)).Append(vbLf)
                a = b + 1
            Next
            File.WriteAllText(fileName, sb.ToString())
        End Sub

        Friend ReadOnly Property FilePath As String Implements IStandInDocument.FilePath
            Get
                Return path
            End Get
        End Property

        Friend ReadOnly Property Changed As Boolean Implements IStandInDocument.Changed
            Get
                Return IsChanged
            End Get
        End Property

        ''' <summary>True while nothing has changed since the document was opened or saved.</summary>
        Public ReadOnly Property Saved As Boolean
            Get
                Return Not IsChanged
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileName(path)
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return System.IO.Path.GetFullPath(path)
            End Get
        End Property

        Public Sub Save()
            WriteFile(path)
            IsChanged = False
        End Sub

        ''' <summary>Writes the document to a new file, which it bears from then on.</summary>
        Public Sub SaveAs(ByVal FileName As Object)
            path = CStr(FileName)
            Save()
        End Sub

        ''' <summary>The range from Start to End of the text; the whole text where they are missing.</summary>
        Public Function Range(Optional ByVal Start As Object = Nothing, Optional ByVal [End] As Object = Nothing) As Range
            Dim all As Integer = MainStory.Chars.Count
            Return New Range(MainStory, If(IsNumeric(Start), CInt(Start), 0), If(IsNumeric([End]), CInt([End]), all))
        End Function

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return Range().Paragraphs
            End Get
        End Property

        ''' <summary>One section, with a primary header and footer.</summary>
        Public ReadOnly Property Sections As Sections
            Get
                Return New Sections(Me)
            End Get
        End Property

        Public ReadOnly Property Shapes As New Shapes
        Public ReadOnly Property Comments As New Comments
        Public ReadOnly Property Footnotes As New Footnotes
        Public ReadOnly Property Endnotes As New Endnotes
        Public ReadOnly Property Hyperlinks As New Hyperlinks

    End Class

    ''' <summary>
    ''' Stand-in only: the characters of one story with the ranges that view them. A paragraph ends
    ''' in vbCr; a table cell in CellMark and a table row in RowMark (each one position, read as
    ''' vbCr and Chr(7), as Word's end-of-cell and end-of-row marks are).
    ''' </summary>
    Friend Class WordStory
        Friend Const CellMark As Char = ChrW(7)
        Friend Const RowMark As Char = ChrW(&H1E)
        Friend ReadOnly Chars As New List(Of StyledChar)
        Friend ReadOnly Document As Document
        Private ReadOnly Ranges As New List(Of WeakReference(Of Range))

        ''' <summary>A new story holds an empty paragraph.</summary>
        Friend Sub New(ByVal doc As Document)
            Document = doc
            Chars.Add(New StyledChar(vbCr(0), FontTokens.DefaultName, FontTokens.DefaultSize))
        End Sub

        Friend Sub Track(ByVal r As Range)
            Ranges.Add(New WeakReference(Of Range)(r))
        End Sub

        ''' <summary>The text from start to end, with each cell or row mark read as vbCr and Chr(7).</summary>
        Friend Function Text(ByVal start As Integer, ByVal [end] As Integer) As String
            Dim sb As New StringBuilder
            For i As Integer = start To [end] - 1
                If Chars(i).Ch = CellMark OrElse Chars(i).Ch = RowMark Then sb.Append(vbCr & Chr(7)) Else sb.Append(Chars(i).Ch)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Puts text in place of start to end, as Word does: the story's last mark stays, and so
        ''' does the mark of a cell whose contents are replaced. Every other range moves with the
        ''' text; actor sets its own place. Returns where the new text starts.
        ''' </summary>
        Friend Function Replace(ByVal start As Integer, ByVal [end] As Integer, ByVal text As List(Of StyledChar), ByVal actor As Range) As Integer
            [end] = Math.Min([end], Chars.Count - 1)
            start = Math.Min(start, [end])
            If [end] > start AndAlso Chars([end] - 1).Ch = CellMark AndAlso (text.Count = 0 OrElse text(text.Count - 1).Ch <> CellMark) Then [end] -= 1
            Chars.RemoveRange(start, [end] - start)
            Chars.InsertRange(start, text)
            Dim r As Range = Nothing
            Ranges.RemoveAll(Function(w) Not w.TryGetTarget(r))
            For Each w As WeakReference(Of Range) In Ranges
                If w.TryGetTarget(r) AndAlso r IsNot actor Then r.Move(start, [end], text.Count)
            Next
            Document.IsChanged = True
            Return start
        End Function

        ''' <summary>The character whose font new text at start to end takes: the first replaced, else the one before.</summary>
        Friend Function FontAt(ByVal start As Integer, ByVal [end] As Integer) As StyledChar
            Return Chars(If(start < [end] OrElse start = 0, Math.Min(start, Chars.Count - 1), start - 1))
        End Function

        ''' <summary>Whether a span touches start to end (contains it, where that is a point).</summary>
        Friend Shared Function Touches(ByVal span() As Integer, ByVal start As Integer, ByVal [end] As Integer) As Boolean
            If start = [end] Then Return span(0) <= start AndAlso start < span(1)
            Return span(0) < [end] AndAlso span(1) > start
        End Function

        ''' <summary>The paragraphs (start, end): each ends in a paragraph, cell or row mark.</summary>
        Friend Function ParagraphSpans() As List(Of Integer())
            Dim result As New List(Of Integer())
            Dim a As Integer = 0
            For i As Integer = 0 To Chars.Count - 1
                If Chars(i).Ch = vbCr(0) OrElse Chars(i).Ch = CellMark OrElse Chars(i).Ch = RowMark Then
                    result.Add({a, i + 1})
                    a = i + 1
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' The words (start, end) that touch start to end, as Word counts them: a run of letters or a
        ''' punctuation mark, each with the spaces after it; a run of spaces; a mark.
        ''' </summary>
        Friend Function WordSpans(ByVal start As Integer, ByVal [end] As Integer) As List(Of Integer())
            Dim result As New List(Of Integer())
            For Each p As Integer() In ParagraphSpans()
                If Not Touches(p, start, [end]) Then Continue For
                Dim i As Integer = p(0)
                While i < p(1)
                    Dim kind As Integer = KindOf(Chars(i).Ch)
                    Dim j As Integer = i + 1
                    If kind = 3 Then
                        While j < p(1) AndAlso KindOf(Chars(j).Ch) = 3
                            j += 1
                        End While
                    End If
                    If kind <> 1 Then
                        While j < p(1) AndAlso KindOf(Chars(j).Ch) = 0
                            j += 1
                        End While
                    End If
                    If Touches({i, j}, start, [end]) Then result.Add({i, j})
                    i = j
                End While
            Next
            Return result
        End Function

        ''' <summary>0 a space, 1 a mark or other control character, 2 an ASCII punctuation mark, 3 a letter.</summary>
        Private Shared Function KindOf(ByVal c As Char) As Integer
            If c = vbCr(0) OrElse c = CellMark OrElse c = RowMark Then Return 1
            If Char.IsWhiteSpace(c) Then Return 0
            If Char.IsControl(c) Then Return 1
            If AscW(c) < 128 AndAlso (Char.IsPunctuation(c) OrElse Char.IsSymbol(c)) Then Return 2
            Return 3
        End Function

        ''' <summary>The table rows, each with its cells (start, end; the mark included).</summary>
        Friend Function RowSpans() As List(Of RowSpan)
            Dim rows As New List(Of RowSpan)
            Dim row As New RowSpan With {.Start = 0}
            Dim cellStart As Integer = 0
            For i As Integer = 0 To Chars.Count - 1
                Select Case Chars(i).Ch
                    Case CellMark
                        row.Cells.Add({cellStart, i + 1})
                        cellStart = i + 1
                    Case RowMark
                        row.End = i + 1
                        rows.Add(row)
                        row = New RowSpan With {.Start = i + 1}
                        cellStart = i + 1
                    Case vbCr(0)
                        If row.Cells.Count = 0 Then
                            row.Start = i + 1
                            cellStart = i + 1
                        End If
                End Select
            Next
            Return rows
        End Function

        ''' <summary>The tables: rows that follow each other.</summary>
        Friend Function TableSpans() As List(Of List(Of RowSpan))
            Dim tables As New List(Of List(Of RowSpan))
            For Each r As RowSpan In RowSpans()
                If tables.Count = 0 OrElse tables(tables.Count - 1).Last().End <> r.Start Then tables.Add(New List(Of RowSpan))
                tables(tables.Count - 1).Add(r)
            Next
            Return tables
        End Function
    End Class

    ''' <summary>Stand-in only: where a table row lies, and its cells.</summary>
    Friend Class RowSpan
        Public Start As Integer
        Public [End] As Integer
        Public ReadOnly Cells As New List(Of Integer())

        Friend ReadOnly Property Span As Integer()
            Get
                Return {Start, [End]}
            End Get
        End Property
    End Class

End Namespace
