Imports System.IO

''' <summary>
''' Runs ExcelConversion.exe on copies of the excel-conversion sample and reads the converted copy,
''' written beside the source as name(Unicode).txt. Cells are written as {font:size} runs, so each
''' expectation checks characters, fonts and sizes run by run across every sheet.
''' </summary>
Public Class ExcelConversionTests

    <Fact>
    Public Sub ConvertsEachLegacyFontOfEverySheetIntoACopy()
        Dim book As String = ToolRun.CopySample("excel-conversion.txt")
        Dim original As String = File.ReadAllText(book)
        Dim output As String = ToolRun.Run("ExcelConversion.exe", "EXCEL_WORKBOOK", book, "!btnConvert_Click")
        Assert.Contains("MSG: OK Conversion is complete", output)
        ' Lao Classic keeps its size (factor 1), Lao Keyboard grows by 1.2; Latin text and numbers stay.
        Assert.Equal("# sheet Greetings" & vbLf &
                     "Hello" & vbTab & "{Phetsarath OT:12}ສະບາຍດີ" & vbLf &
                     "{Times New Roman:12}Greeting" & vbTab & "{Phetsarath OT:12}ສະບາຍດີ" & vbLf &
                     "{Times New Roman:12}Say {Phetsarath OT:12}ສະບາຍດີ{Times New Roman:12} now" & vbTab & "42" & vbLf &
                     "# sheet Letters" & vbLf &
                     "{Phetsarath OT:14}ກຂ" & vbLf,
                     File.ReadAllText(Path.Combine(Path.GetDirectoryName(book), "excel-conversion(Unicode).txt")))
        ' Conversion writes only the copy, and the workbook it read from must stay byte for byte
        ' as it was.
        Assert.Equal(original, File.ReadAllText(book))
    End Sub

    <Fact>
    Public Sub ConvertsTheRestOfACellAfterARunGrows()
        Dim book As String = ToolRun.CopySample("excel-conversion.txt")
        ' Lao Classic's þ becomes the pair ຫນ, so the cell is one character longer after it.
        File.WriteAllText(book, "# sheet Pairs" & vbLf & "{Lao Classic:12}þ{Times New Roman:12} x{Lao Classic:12}¡" & vbLf)
        ' The input þ x¡ is four characters and the output ຫນ xກ is five, so the ¡ at index 3 must
        ' be found at index 4. This checks that runs after a longer replacement are still located
        ' correctly.
        ToolRun.Run("ExcelConversion.exe", "EXCEL_WORKBOOK", book, "!btnConvert_Click")
        Assert.Equal("# sheet Pairs" & vbLf & "{Phetsarath OT:12}ຫນ{Times New Roman:12} x{Phetsarath OT:12}ກ" & vbLf,
                     File.ReadAllText(Path.Combine(Path.GetDirectoryName(book), "excel-conversion(Unicode).txt")))
    End Sub

    <Fact>
    Public Sub SaysWhenTheCopyCannotBeSaved()
        Dim book As String = ToolRun.CopySample("excel-conversion.txt")
        ' The copy's folder does not exist, so saving fails with the .NET message for a missing
        ' directory part, and no completion message may follow it.
        Dim output As String = ToolRun.Run("ExcelConversion.exe", "EXCEL_WORKBOOK", book,
                                           "txtSaveAs.Text=" & Path.Combine(Path.GetDirectoryName(book), "missing", "copy.txt"), "!btnConvert_Click", "close")
        Assert.Contains("MSG: OK Could not find a part of the path", output)
        Assert.DoesNotContain("Conversion is complete", output)
    End Sub

End Class
