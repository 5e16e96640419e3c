Imports System.IO

''' <summary>
''' Runs WordCollation.exe on copies of SortParagraphs.doc and SortTable.doc. The « and » in the
''' text mark the selection, which the tool sorts in place.
''' </summary>
Public Class WordCollationTests

    <Fact>
    Public Sub SortsTheSelectedParagraphs()
        Dim doc As String = ToolRun.CopySample("SortParagraphs.doc")
        ToolRun.Run("WordCollation.exe", "WORD_DOCUMENT", doc, "!Button1_Click")
        ' The copy at the end is gone again; the paragraphs keep their font.
        Assert.Equal("Fruit list" & vbLf & "{Phetsarath OT:14}«ກ້ວຍ" & vbLf & "ສົ້ມ" & vbLf & "ແຕງໂມ" & vbLf & "ໝາກມ່ວງ" & vbLf &
                     "{Times New Roman:12}»The end" & vbLf, File.ReadAllText(doc))
    End Sub

    <Fact>
    Public Sub SortsTableRowsByTheSecondColumn()
        Dim rows() As String = {"|ໜຶ່ງ|ໝາກມ່ວງ|", "|ສອງ|ກ້ວຍ|", "|ສາມ|ແຕງໂມ|", "|ສີ່|ສົ້ມ|"}
        Dim doc As String = ToolRun.CopySample("SortTable.doc")
        ToolRun.Run("WordCollation.exe", "WORD_DOCUMENT", doc, "ComboBox1.SelectedIndex=1", "!Button1_Click")
        ' Ascending on the second column expects ກ້ວຍ, ສົ້ມ, ແຕງໂມ, ໝາກມ່ວງ, so the leading ແ does
        ' not push ແຕງໂມ to the end.
        Assert.Equal("Fruit table" & vbLf & "{Phetsarath OT:14}«" & String.Join(vbLf, rows(1), rows(3), rows(2), rows(0)) & "»" & vbLf, File.ReadAllText(doc))

        doc = ToolRun.CopySample("SortTable.doc")
        ToolRun.Run("WordCollation.exe", "WORD_DOCUMENT", doc, "ComboBox1.SelectedIndex=1", "RadioDeScending.Checked=True", "!Button1_Click")
        ' Descending must give exactly the reverse of that order.
        Assert.Equal("Fruit table" & vbLf & "{Phetsarath OT:14}«" & String.Join(vbLf, rows(0), rows(2), rows(3), rows(1)) & "»" & vbLf, File.ReadAllText(doc))
    End Sub

    <Fact>
    Public Sub SaysSoWithoutWord()
        ' There are no steps here, so the message must appear as soon as the form starts.
        Assert.Contains("MSG: OK No Active MS Word Document", ToolRun.Run("WordCollation.exe", Nothing, Nothing))
    End Sub

End Class
