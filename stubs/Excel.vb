' Stand-in for Excel (Microsoft.Office.Interop.Excel): the application, its workbooks and their
' worksheets, read from and written to the stand-in's text files, where "# sheet NAME" starts a
' worksheet, each line after it is one row with its cells separated by tabs, and
' "# selection B2:C4" sets the selection of that worksheet (none: A1). Ranges, characters and
' fonts are in ExcelRange.vb.
Imports System.IO
Imports System.Text

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>The running Excel: one per process; started on EXCEL_WORKBOOK, or with nothing open by New.</summary>
    <Global.System.Runtime.InteropServices.ProgId("Excel.Application")>
    Partial Public Class Application
        Implements IStandInApplication

        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars
        Public ReadOnly Property Workbooks As Workbooks
        Public Property DisplayAlerts As Boolean = True
        Public Property Visible As Boolean = True
        Public Property ScreenUpdating As Boolean = True

        ''' <summary>The settings of the last Find, which FindNext goes on with.</summary>
        Friend FindWhat As String
        Friend FindWhole As Boolean
        Friend FindByColumns As Boolean
        Friend FindPrevious As Boolean
        Friend FindMatchCase As Boolean

        Public Sub New()
            Workbooks = New Workbooks(Me)
            StandInApplications.Register("Excel.Application", Me)
        End Sub

        ''' <summary>The workbook opened or activated last; Nothing when none is open.</summary>
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return ActiveWorkbook?.ActiveSheet
            End Get
        End Property

        ''' <summary>The selected cells of the active worksheet; Nothing when no workbook is open.</summary>
        Public ReadOnly Property Selection As Range
            Get
                Return ActiveSheet?.Selected
            End Get
        End Property

        ''' <summary>A range of the active worksheet, by its address ("A1", "$B$2:$C$4").</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object) As Range
            Get
                Return ActiveSheet.Range(Cell1)
            End Get
        End Property

        Private Sub OpenFile(ByVal path As String) Implements IStandInApplication.OpenFile
            Workbooks.Open(path)
        End Sub
    End Class

    ''' <summary>The open workbooks.</summary>
    Partial Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly app As Application
        Friend ReadOnly List As New List(Of Workbook)
        Friend Active As Workbook

        Friend Sub New(ByVal app As Application)
            Me.app = app
        End Sub

        ''' <summary>Reads the file into a new workbook, which becomes the active one; a workbook already open from that path is returned as it is.</summary>
        Public Function Open(ByVal Filename As String) As Workbook
            Dim fullName As String = Path.GetFullPath(Filename)
            Active = List.Find(Function(b) b.FullName = fullName)
            If Active Is Nothing Then
                Active = New Workbook(app, fullName)
                List.Add(Active)
                StandInApplications.Track(Active)
            End If
            Return Active
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>A workbook read from a stand-in file.</summary>
    Partial Public Class Workbook
        Implements IStandInDocument

        Public ReadOnly Property Application As Application
        Public ReadOnly Property Worksheets As New Sheets(Me)
        Friend Active As Worksheet
        Private filePath As String
        Private isChanged As Boolean

        Friend Sub New(ByVal app As Application, ByVal path As String)
            Application = app
            filePath = path
            Dim tokens As New FontTokens
            Dim sheet As Worksheet = Nothing
            For Each line As String In File.ReadAllLines(path, Encoding.UTF8)
                If line.StartsWith("# sheet ") Then
                    sheet = New Worksheet(Me, line.Substring(8).Trim())
                    Worksheets.List.Add(sheet)
                    Continue For
                End If
                If sheet Is Nothing Then
                    sheet = New Worksheet(Me, "Sheet1")
                    Worksheets.List.Add(sheet)
                End If
                If line.StartsWith("# selection ") Then
                    sheet.Selected = sheet.Range(line.Substring(12).Trim())
                Else
                    ' One row: the cells are the runs between tab characters.
                    Dim row As New List(Of List(Of StyledChar)) From {New List(Of StyledChar)}
                    For Each c As StyledChar In tokens.Parse(line)
                        If c.Ch = vbTab Then row.Add(New List(Of StyledChar)) Else row.Last().Add(c)
                    Next
                    sheet.Data.Add(row)
                End If
            Next
            If sheet Is Nothing Then Worksheets.List.Add(New Worksheet(Me, "Sheet1"))
            Active = Worksheets.List(0)
        End Sub

        Public ReadOnly Property Sheets As Sheets
            Get
                Return Worksheets
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return Active
            End Get
        End Property

        Public ReadOnly Property FullName As String Implements IStandInDocument.FilePath
            Get
                Return filePath
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Path.GetFileName(filePath)
            End Get
        End Property

        Friend Property Changed As Boolean Implements IStandInDocument.Changed
            Get
                Return isChanged
            End Get
            Set(ByVal value As Boolean)
                isChanged = value
            End Set
        End Property

        Public Sub Save()
            WriteFile(filePath)
            isChanged = False
        End Sub

        ''' <summary>Writes the workbook to the new path, which it bears from then on.</summary>
        Public Sub SaveAs(ByVal Filename As Object)
            filePath = Path.GetFullPath(CStr(Filename))
            Save()
        End Sub

        ''' <summary>Writes a copy; the workbook keeps its own path.</summary>
        Public Sub SaveCopyAs(ByVal Filename As Object)
            WriteFile(Path.GetFullPath(CStr(Filename)))
        End Sub

        ''' <summary>Closes the workbook without writing it.</summary>
        Public Sub Close()
            Application.Workbooks.List.Remove(Me)
            If Application.Workbooks.Active Is Me Then Application.Workbooks.Active = Application.Workbooks.List.LastOrDefault()
            StandInApplications.Untrack(Me)
        End Sub

        Friend Sub WriteFile(ByVal path As String) Implements IStandInDocument.WriteFile
            Dim tokens As New FontTokens
            Dim lines As New List(Of String)
            For Each sheet As Worksheet In Worksheets.List
                lines.Add("# sheet " & sheet.Name)
                If sheet.Selected.Address <> "$A$1" Then lines.Add("# selection " & sheet.Selected.Address.Replace("$", ""))
                Dim rowCount As Integer = sheet.Data.FindLastIndex(Function(r) r.Any(Function(c) c.Count > 0)) + 1
                For Each row As List(Of List(Of StyledChar)) In sheet.Data.Take(rowCount)
                    ' The tab between two cells keeps the font before it, so it adds no token.
                    Dim chars As New List(Of StyledChar)
                    Dim last As New StyledChar(vbTab, tokens.FontName, tokens.FontSize)
                    Dim cellCount As Integer = row.FindLastIndex(Function(c) c.Count > 0) + 1
                    For i As Integer = 0 To cellCount - 1
                        If i > 0 Then chars.Add(New StyledChar(vbTab, last.FontName, last.FontSize))
                        chars.AddRange(row(i))
                        If row(i).Count > 0 Then last = row(i).Last()
                    Next
                    lines.Add(tokens.Format(chars))
                Next
            Next
            File.WriteAllLines(path, lines, New UTF8Encoding(False))
        End Sub
    End Class

    ''' <summary>The worksheets of a workbook, counted from 1.</summary>
    Partial Public Class Sheets
        Implements IEnumerable

        Private ReadOnly book As Workbook
        Friend ReadOnly List As New List(Of Worksheet)

        Friend Sub New(ByVal book As Workbook)
            Me.book = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>A worksheet by its number.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Adds an empty worksheet before or after the one given (none: before the active one), and activates it.</summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing) As Worksheet
            Dim number As Integer = 1
            While List.Any(Function(s) String.Equals(s.Name, "Sheet" & number, StringComparison.OrdinalIgnoreCase))
                number += 1
            End While
            Dim sheet As New Worksheet(book, "Sheet" & number)
            If TypeOf After Is Worksheet Then
                List.Insert(List.IndexOf(CType(After, Worksheet)) + 1, sheet)
            Else
                List.Insert(List.IndexOf(If(TryCast(Before, Worksheet), book.Active)), sheet)
            End If
            book.Active = sheet
            book.Changed = True
            Return sheet
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>A worksheet: rows of cells, each cell its characters with their fonts.</summary>
    Partial Public Class Worksheet
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Data As New List(Of List(Of List(Of StyledChar)))
        Friend Selected As Range
        Private sheetName As String

        Friend Sub New(ByVal book As Workbook, ByVal name As String)
            Me.Book = book
            sheetName = name
            Selected = Range("A1")
        End Sub

        ''' <summary>The name on the sheet's tab; a name another sheet of the workbook bears is refused.</summary>
        Public Property Name As String
            Get
                Return sheetName
            End Get
            Set(ByVal value As String)
                If Book.Worksheets.List.Any(Function(s) s IsNot Me AndAlso String.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New Global.System.Runtime.InteropServices.COMException("That name is already taken. Try a different one.")
                End If
                sheetName = value
                Book.Changed = True
            End Set
        End Property

        ''' <summary>A range by its address ("A1", "$B$2:$C$4").</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object) As Range
            Get
                Return New Range(Me, CStr(Cell1))
            End Get
        End Property

        ''' <summary>From the first to the last cell that holds text (none: A1).</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                Dim top As Integer = 0, left As Integer = 0, bottom As Integer = 0, right As Integer = 0
                For r As Integer = 1 To Data.Count
                    For c As Integer = 1 To Data(r - 1).Count
                        If Data(r - 1)(c - 1).Count > 0 Then
                            If top = 0 Then top = r
                            bottom = r
                            If left = 0 OrElse c < left Then left = c
                            If c > right Then right = c
                        End If
                    Next
                Next
                If top = 0 Then Return Range("A1")
                Return New Range(Me, top, left, bottom, right)
            End Get
        End Property

        Public Sub Activate()
            Book.Active = Me
        End Sub

        ''' <summary>Pastes what was copied last at the destination (none: the selection).</summary>
        Public Sub Paste(Optional ByVal Destination As Object = Nothing)
            Dim target As Range = If(TryCast(Destination, Range), Selected)
            target.PasteSpecial()
        End Sub

        ''' <summary>Removes the worksheet from its workbook; the first one becomes active if it was.</summary>
        Public Sub Delete()
            Book.Worksheets.List.Remove(Me)
            If Book.Active Is Me Then Book.Active = Book.Worksheets.List(0)
            Book.Changed = True
        End Sub

        ''' <summary>The characters of the cell at row r and column c (from 1); the rows and cells up to it are made as needed.</summary>
        Friend Function Cell(ByVal r As Integer, ByVal c As Integer) As List(Of StyledChar)
            While Data.Count < r
                Data.Add(New List(Of List(Of StyledChar)))
            End While
            Dim row As List(Of List(Of StyledChar)) = Data(r - 1)
            While row.Count < c
                row.Add(New List(Of StyledChar))
            End While
            Return row(c - 1)
        End Function
    End Class

    Public Enum XlFindLookIn
        xlFormulas = -4123
        xlValues = -4163
    End Enum

    Public Enum XlLookAt
        xlWhole = 1
        xlPart = 2
    End Enum

    Public Enum XlSearchOrder
        xlByRows = 1
        xlByColumns = 2
    End Enum

    Public Enum XlSearchDirection
        xlNext = 1
        xlPrevious = 2
    End Enum

    Public Enum XlUnderlineStyle
        xlUnderlineStyleNone = -4142
        xlUnderlineStyleSingle = 2
    End Enum

    Public Enum XlPasteType
        xlPasteAll = -4104
    End Enum

End Namespace
