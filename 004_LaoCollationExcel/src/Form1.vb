' Reorders the rows of the current Excel selection by Lao collation of one chosen column. On load
' the form attaches to the running Excel and keeps the workbook, sheet and selection in fields for
' the Sort button. Sorting asks LaoCollation.Sort for a row order, copies the selection to a
' temporary sheet, then copies rows back in that order.
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports CollationAssembly

Public Class Form1

    Dim xlApp As Excel.Application
    Dim xlBook As Excel.Workbook
    Dim xlSheet As Excel.Worksheet
    Dim tmpSheet As Excel.Worksheet

    Dim myRange As Excel.Range
    Dim tRange As Excel.Range


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Integer

        Try
            xlApp = GetObject(, "excel.Application")
            xlBook = xlApp.ActiveWorkbook
            xlSheet = xlApp.ActiveSheet
        Catch ex As Exception
            MsgBox("No Active Excel Application", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            End
        End Try

        myRange = TryCast(xlApp.Selection, Excel.Range)

        ' Nothing when the selection is not a cell range; a single cell has nothing to reorder.
        If myRange Is Nothing OrElse (myRange.Rows.Count = 1 AndAlso myRange.Columns.Count = 1) Then
            MsgBox("Please select some text to sort", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Me.Close()
            End
        End If

        ' Column numbers are relative to the selection, so index 0 maps to its first column.
        For i = 1 To myRange.Columns.Count
            ComboBox1.Items.Add("Column " & i)
        Next

        RadioButton1.Checked = True
        RadioAscending.Checked = True
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.SelectedIndex = 0

        Show()

    End Sub

    Private Sub SortBtn_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortBtn.Click

        Dim sortColumn, i As Integer

        Dim Ind() As Integer
        Dim el(myRange.Rows.Count - 1) As String
        Dim lCollate As New CollationAssembly.LaoCollation

        sortColumn = ComboBox1.SelectedIndex + 1

        For i = 0 To myRange.Rows.Count - 1
            ' Concatenating turns an empty cell into a string instead of Nothing.
            el(i) = "" & myRange.Cells(i + 1, sortColumn).value
        Next

        If RadioButton1.Checked = True Then
            Ind = lCollate.Sort(el, LaoCollation.SortType.Combinational)
        Else
            Ind = lCollate.Sort(el, LaoCollation.SortType.Alphabetical)
        End If

        myRange.Copy(Missing.Value)
        tmpSheet = xlBook.Sheets.Add(Missing.Value, xlBook.Sheets.Item(xlBook.Sheets.Count))
        tmpSheet.Name = "Lao Sorting temp"
        ' Same address as the selection, so row k of tRange keeps row k's original content while
        ' myRange is overwritten.
        tRange = tmpSheet.Range(myRange.Address)

        xlSheet.Paste(tRange)

        If RadioAscending.Checked = True Then
            'ascending
            For i = 0 To myRange.Rows.Count - 1
                tRange.Rows(Ind(i), Missing.Value).copy()
                myRange.Rows(i + 1, Missing.Value).Pastespecial(Excel.XlPasteType.xlPasteAll)
            Next

        Else
            'Descending
            For i = myRange.Rows.Count - 1 To 0 Step -1
                tRange.Rows(Ind(i), Missing.Value).copy()
                myRange.Rows(myRange.Rows.Count - i, Missing.Value).Pastespecial(Excel.XlPasteType.xlPasteAll)
            Next
        End If

        ' Suppresses the delete confirmation prompt.
        xlBook.Application.DisplayAlerts = False
        tmpSheet.Delete()
        xlBook.Application.DisplayAlerts = True

        xlSheet.Activate()
        Me.Close()
        End

    End Sub
End Class
