' Stand-in for Excel (Microsoft.Office.Interop.Excel): ranges of cells, the characters of a cell
' and their fonts, over the worksheets of Excel.vb. The file format holds each character's font
' name and size; bold, italic, underline and colour are not held and read as plain text.
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>A block of cells of a worksheet; Rows and Columns give the same block counted by rows or columns.</summary>
    Partial Public Class Range
        Private Enum Counting
            ByCells
            ByRows
            ByColumns
        End Enum

        ''' <summary>The one clipboard of the process: the cells copied last, row by row.</summary>
        Private Shared clipboard As List(Of List(Of List(Of StyledChar)))
        Private Shared ReadOnly AddressPattern As New Regex("^\$?([A-Z]+)\$?([0-9]+)(?::\$?([A-Z]+)\$?([0-9]+))?$", RegexOptions.IgnoreCase)

        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Top, Left, Bottom, Right As Integer
        Private ReadOnly kind As Counting

        Friend Sub New(ByVal sheet As Worksheet, ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer)
            Me.New(sheet, top, left, bottom, right, Counting.ByCells)
        End Sub

        Private Sub New(ByVal sheet As Worksheet, ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer, ByVal kind As Counting)
            Me.Sheet = sheet
            Me.Top = Math.Min(top, bottom)
            Me.Bottom = Math.Max(top, bottom)
            Me.Left = Math.Min(left, right)
            Me.Right = Math.Max(left, right)
            Me.kind = kind
        End Sub

        ''' <summary>The range at an address such as "B2", "$B$2" or "B2:C4".</summary>
        Friend Sub New(ByVal sheet As Worksheet, ByVal address As String)
            Dim m As Match = AddressPattern.Match(address.Trim())
            If Not m.Success Then Throw New ArgumentException("Not a cell address: " & address)
            Dim bottomRight As Integer = If(m.Groups(3).Success, 3, 1)
            Me.Sheet = sheet
            Top = Math.Min(CInt(m.Groups(2).Value), CInt(m.Groups(bottomRight + 1).Value))
            Bottom = Math.Max(CInt(m.Groups(2).Value), CInt(m.Groups(bottomRight + 1).Value))
            Left = Math.Min(ColumnNumber(m.Groups(1).Value), ColumnNumber(m.Groups(bottomRight).Value))
            Right = Math.Max(ColumnNumber(m.Groups(1).Value), ColumnNumber(m.Groups(bottomRight).Value))
        End Sub

        ''' <summary>"$A$1" for one cell, "$A$1:$C$4" for more.</summary>
        Public ReadOnly Property Address As String
            Get
                Dim first As String = "$" & ColumnName(Left) & "$" & Top
                If Top = Bottom AndAlso Left = Right Then Return first
                Return first & ":$" & ColumnName(Right) & "$" & Bottom
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right, Counting.ByRows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right, Counting.ByColumns)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right, Counting.ByCells)
            End Get
        End Property

        ''' <summary>The number of rows, columns or cells, as the range counts.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Select Case kind
                    Case Counting.ByRows : Return Bottom - Top + 1
                    Case Counting.ByColumns : Return Right - Left + 1
                    Case Else : Return (Bottom - Top + 1) * (Right - Left + 1)
                End Select
            End Get
        End Property

        ''' <summary>
        ''' With two indexes, the cell at that row and column of the range (from 1); with one, the
        ''' row, column or cell (across the rows) of that number, as the range counts.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Range
            Get
                Dim n As Integer = CInt(RowIndex)
                If ColumnIndex IsNot Nothing AndAlso Not TypeOf ColumnIndex Is Global.System.Reflection.Missing Then
                    Return New Range(Sheet, Top + n - 1, Left + CInt(ColumnIndex) - 1, Top + n - 1, Left + CInt(ColumnIndex) - 1)
                End If
                Select Case kind
                    Case Counting.ByRows : Return New Range(Sheet, Top + n - 1, Left, Top + n - 1, Right)
                    Case Counting.ByColumns : Return New Range(Sheet, Top, Left + n - 1, Bottom, Left + n - 1)
                    Case Else
                        Dim width As Integer = Right - Left + 1
                        Dim r As Integer = Top + (n - 1) \ width, c As Integer = Left + (n - 1) Mod width
                        Return New Range(Sheet, r, c, r, c)
                End Select
            End Get
        End Property

        ''' <summary>The top-left cell's text; Nothing for an empty cell.</summary>
        Public ReadOnly Property Value(Optional ByVal RangeValueDataType As Object = Nothing) As Object
            Get
                Dim s As String = CellText(Top, Left)
                Return If(s = "", Nothing, s)
            End Get
        End Property

        ''' <summary>The text shown: the one cell's, or the text all cells share (Nothing where they differ).</summary>
        Public ReadOnly Property Text As Object
            Get
                Dim s As String = CellText(Top, Left)
                For r As Integer = Top To Bottom
                    For c As Integer = Left To Right
                        If CellText(r, c) <> s Then Return Nothing
                    Next
                Next
                Return s
            End Get
        End Property

        ''' <summary>Whether the top-left cell holds a formula (its text starts with "=").</summary>
        Public ReadOnly Property HasFormula As Object
            Get
                Return CellText(Top, Left).StartsWith("=")
            End Get
        End Property

        ''' <summary>Characters of the top-left cell, from Start (from 1) for Length (none: to the end).</summary>
        Public ReadOnly Property Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As Characters
            Get
                Dim chars As List(Of StyledChar) = Sheet.Cell(Top, Left)
                Dim s As Integer = If(Start Is Nothing, 1, Math.Max(1, CInt(Start)))
                Dim n As Integer = If(Length Is Nothing, chars.Count, CInt(Length))
                Return New Characters(Sheet.Book, chars, s, Math.Max(0, Math.Min(n, chars.Count - s + 1)))
            End Get
        End Property

        ''' <summary>Selects the range on its worksheet and activates the worksheet.</summary>
        Public Sub Activate()
            Sheet.Activate()
            Sheet.Selected = Me
        End Sub

        ''' <summary>Copies the cells to the destination, or (none) to the clipboard.</summary>
        Public Sub Copy(Optional ByVal Destination As Object = Nothing)
            clipboard = New List(Of List(Of List(Of StyledChar)))
            For r As Integer = Top To Bottom
                Dim row As New List(Of List(Of StyledChar))
                For c As Integer = Left To Right
                    row.Add(Sheet.Cell(r, c).Select(Function(ch) ch.Copy()).ToList())
                Next
                clipboard.Add(row)
            Next
            If TypeOf Destination Is Range Then CType(Destination, Range).PasteSpecial()
        End Sub

        ''' <summary>Pastes the cells copied last, from the range's top-left cell on.</summary>
        Public Sub PasteSpecial(Optional ByVal Paste As XlPasteType = XlPasteType.xlPasteAll)
            For r As Integer = 0 To clipboard.Count - 1
                For c As Integer = 0 To clipboard(r).Count - 1
                    Dim target As List(Of StyledChar) = Sheet.Cell(Top + r, Left + c)
                    target.Clear()
                    target.AddRange(clipboard(r)(c).Select(Function(ch) ch.Copy()))
                Next
            Next
            Sheet.Book.Changed = True
        End Sub

        ''' <summary>
        ''' The first cell after After (none: the top-left cell) whose text matches What, with * and
        ''' ? as wildcards, going on from the start at the end; Nothing when none does.
        ''' </summary>
        Public Function Find(ByVal What As Object, Optional ByVal After As Object = Nothing, Optional ByVal LookIn As Object = Nothing,
                             Optional ByVal LookAt As Object = Nothing, Optional ByVal SearchOrder As Object = Nothing,
                             Optional ByVal SearchDirection As XlSearchDirection = XlSearchDirection.xlNext, Optional ByVal MatchCase As Object = Nothing,
                             Optional ByVal MatchByte As Object = Nothing, Optional ByVal SearchFormat As Object = Nothing) As Range
            Dim app As Application = Sheet.Book.Application
            app.FindWhat = CStr(What)
            app.FindWhole = LookAt IsNot Nothing AndAlso CInt(LookAt) = XlLookAt.xlWhole
            app.FindByColumns = SearchOrder IsNot Nothing AndAlso CInt(SearchOrder) = XlSearchOrder.xlByColumns
            app.FindPrevious = SearchDirection = XlSearchDirection.xlPrevious
            app.FindMatchCase = MatchCase IsNot Nothing AndAlso CBool(MatchCase)
            Return FindNext(After)
        End Function

        ''' <summary>Goes on with the last Find from After.</summary>
        Public Function FindNext(Optional ByVal After As Object = Nothing) As Range
            Dim app As Application = Sheet.Book.Application
            Dim order As New List(Of Range)
            If app.FindByColumns Then
                For c As Integer = Left To Right
                    For r As Integer = Top To Bottom
                        order.Add(New Range(Sheet, r, c, r, c))
                    Next
                Next
            Else
                For r As Integer = Top To Bottom
                    For c As Integer = Left To Right
                        order.Add(New Range(Sheet, r, c, r, c))
                    Next
                Next
            End If
            If app.FindPrevious Then order.Reverse()
            Dim from As Range = If(TryCast(After, Range), New Range(Sheet, Top, Left, Top, Left))
            Dim start As Integer = order.FindIndex(Function(x) x.Top = from.Top AndAlso x.Left = from.Left)
            Dim pattern As String = If(app.FindWhole, app.FindWhat, "*" & app.FindWhat & "*")
            If Not app.FindMatchCase Then pattern = pattern.ToLowerInvariant()
            For k As Integer = 1 To order.Count
                Dim cell As Range = order((start + k) Mod order.Count)
                Dim s As String = CellText(cell.Top, cell.Left)
                If Not app.FindMatchCase Then s = s.ToLowerInvariant()
                If s <> "" AndAlso s Like pattern Then Return cell
            Next
            Return Nothing
        End Function

        Private Function CellText(ByVal r As Integer, ByVal c As Integer) As String
            Return New String(Sheet.Cell(r, c).Select(Function(ch) ch.Ch).ToArray())
        End Function

        Private Shared Function ColumnNumber(ByVal letters As String) As Integer
            Dim n As Integer = 0
            For Each ch As Char In letters.ToUpperInvariant()
                n = n * 26 + AscW(ch) - AscW("A"c) + 1
            Next
            Return n
        End Function

        Private Shared Function ColumnName(ByVal n As Integer) As String
            Dim s As String = ""
            While n > 0
                s = ChrW(AscW("A"c) + (n - 1) Mod 26) & s
                n = (n - 1) \ 26
            End While
            Return s
        End Function
    End Class

    ''' <summary>A run of characters of one cell.</summary>
    Partial Public Class Characters
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Cell As List(Of StyledChar)
        Friend ReadOnly Start, Length As Integer

        Friend Sub New(ByVal book As Workbook, ByVal cell As List(Of StyledChar), ByVal start As Integer, ByVal length As Integer)
            Me.Book = book
            Me.Cell = cell
            Me.Start = start
            Me.Length = length
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Length
            End Get
        End Property

        ''' <summary>The run's text; set, it replaces the run, the new characters taking the font of its first one.</summary>
        Public Property Text As String
            Get
                Return New String(Cell.Skip(Start - 1).Take(Length).Select(Function(ch) ch.Ch).ToArray())
            End Get
            Set(ByVal value As String)
                Dim at As Integer = Math.Min(Start - 1, Cell.Count)
                Dim model As StyledChar
                If at < Cell.Count Then
                    model = Cell(at)
                ElseIf at > 0 Then
                    model = Cell(at - 1)
                Else
                    model = New StyledChar(" "c, FontTokens.DefaultName, FontTokens.DefaultSize)
                End If
                Cell.RemoveRange(at, Length)
                Cell.InsertRange(at, value.Select(Function(ch) New StyledChar(ch, model.FontName, model.FontSize)))
                Book.Changed = True
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Friend ReadOnly Property Chars As IEnumerable(Of StyledChar)
            Get
                Return Cell.Skip(Start - 1).Take(Length)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The font of a run: name and size as the file holds them (Nothing where they differ within the
    ''' run). Bold, italic, underline and colour are not held by the file: they read as plain text.
    ''' </summary>
    Partial Public Class Font
        Private ReadOnly run As Characters

        Public Property Bold As Object = False
        Public Property Italic As Object = False
        Public Property Underline As Object = XlUnderlineStyle.xlUnderlineStyleNone
        Public Property Color As Object = 0
        ''' <summary>xlColorIndexAutomatic.</summary>
        Public Property ColorIndex As Object = -4105

        Friend Sub New(ByVal run As Characters)
            Me.run = run
        End Sub

        Public Property Name As Object
            Get
                Dim names = run.Chars.Select(Function(ch) ch.FontName).Distinct().ToList()
                Return If(names.Count = 1, names(0), Nothing)
            End Get
            Set(ByVal value As Object)
                For Each ch As StyledChar In run.Chars
                    ch.FontName = CStr(value)
                Next
                run.Book.Changed = True
            End Set
        End Property

        Public Property Size As Object
            Get
                Dim sizes = run.Chars.Select(Function(ch) ch.FontSize).Distinct().ToList()
                Return If(sizes.Count = 1, CObj(sizes(0)), Nothing)
            End Get
            Set(ByVal value As Object)
                For Each ch As StyledChar In run.Chars
                    ch.FontSize = CSng(value)
                Next
                run.Book.Changed = True
            End Set
        End Property
    End Class

End Namespace
