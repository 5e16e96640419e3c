Imports System.IO

''' <summary>
''' Runs ExcelCollation.exe through ToolRun on fresh copies of the excel-collation sample and
''' compares the whole workbook text afterwards. Workbook builds that expected text, and only the
''' selection and the order of rows differ between cases.
''' </summary>
Public Class ExcelCollationTests

    ''' <summary>The sample's Words sheet with the selected rows A2:B4 as given, and the Notes sheet after it.</summary>
    Private Shared Function Workbook(ByVal selection As String, ByVal ParamArray rows() As String) As String
        ' The header row and the Notes sheet are fixed here, so each expectation also checks that
        ' sorting leaves them as they were.
        Return "# sheet Words" & vbLf & "# selection " & selection & vbLf & "No." & vbTab & "Word" & vbLf &
            String.Join(vbLf, rows) & vbLf & "# sheet Notes" & vbLf & "Left as it is" & vbLf
    End Function

    <Fact>
    Public Sub SortsTheSelectedRowsByTheChosenColumn()
        Dim book As String = ToolRun.CopySample("excel-collation.txt")
        ToolRun.Run("ExcelCollation.exe", "EXCEL_WORKBOOK", book, "ComboBox1.SelectedIndex=1", "!SortBtn_Click_1")
        ' The sample holds 1 ຂາ, 2 ເກົ່າ, 3 ກາ. Sorting on the Word column in the default order
        ' expects ກາ, ເກົ່າ, ຂາ, so the leading ເ does not put ເກົ່າ after ຂາ.
        Assert.Equal(Workbook("A2:B4", "3" & vbTab & "ກາ", "2" & vbTab & "ເກົ່າ", "1" & vbTab & "ຂາ"), File.ReadAllText(book))

        book = ToolRun.CopySample("excel-collation.txt")
        ToolRun.Run("ExcelCollation.exe", "EXCEL_WORKBOOK", book, "ComboBox1.SelectedIndex=1",
                    "RadioButton2.Checked=True", "RadioDeScending.Checked=True", "!SortBtn_Click_1")
        ' With RadioButton2 also checked, descending order expects ເກົ່າ first, ahead of ຂາ.
        Assert.Equal(Workbook("A2:B4", "2" & vbTab & "ເກົ່າ", "1" & vbTab & "ຂາ", "3" & vbTab & "ກາ"), File.ReadAllText(book))
    End Sub

    <Fact>
    Public Sub RefusesASingleCell()
        Dim book As String = ToolRun.CopySample("excel-collation.txt")
        File.WriteAllText(book, File.ReadAllText(book).Replace("A2:B4", "B2"))
        Dim output As String = ToolRun.Run("ExcelCollation.exe", "EXCEL_WORKBOOK", book, "!SortBtn_Click_1")
        Assert.Contains("MSG: OK Please select some text to sort", output)
        Assert.Equal(Workbook("B2", "1" & vbTab & "ຂາ", "2" & vbTab & "ເກົ່າ", "3" & vbTab & "ກາ"), File.ReadAllText(book))
        ' Excel running with no workbook open has no selection at all.
        Assert.Contains("MSG: OK Please select some text to sort", ToolRun.Run("ExcelCollation.exe", "EXCEL_WORKBOOK", "", "!SortBtn_Click_1"))
    End Sub

End Class
