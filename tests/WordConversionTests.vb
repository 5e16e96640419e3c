Imports System.IO

''' <summary>
''' Runs wordConversion.exe on copies of LegacyFonts.doc. With nothing selected, it expects the
''' converted text in name(Unicode).doc beside the source. With a selection, it expects the text
''' converted in place, and a document with unsaved changes must be refused. The last test calls
''' KhmerPhrase directly on a document opened through the Word interop classes.
''' </summary>
Public Class WordConversionTests

    <Fact>
    Public Sub ConvertsLegacyFontsIntoTheUnicodeCopy()
        Dim source As String = ToolRun.CopySample("LegacyFonts.doc")
        Dim original As String = File.ReadAllText(source)
        ' The copy must then match Converted line by line, and the source must be left unchanged.
        Assert.Contains("MSG: OK Conversion process is completed", ToolRun.Run("wordConversion.exe", "WORD_DOCUMENT", source, "!btnProcess_Click"))
        Assert.Equal(Converted, File.ReadAllLines(Path.Combine(Path.GetDirectoryName(source), "LegacyFonts(Unicode).doc")))
        Assert.Equal(original, File.ReadAllText(source))
    End Sub

    ''' <summary>
    ''' LegacyFonts.doc converted: Lao Classic is group 1 (size x1), Lao Keyboard group 2 (size x1.2);
    ''' each word is a phrase, so the space between two Lao Classic words keeps its font. Arial and
    ''' Times New Roman stay.
    ''' </summary>
    Private Shared ReadOnly Converted As String() = {
        "{Arial:14}Lao language: {Phetsarath OT:16}ພາສາ{Lao Classic:16} {Phetsarath OT:16}ລາວ",
        "{Phetsarath OT:12}ສະບາຍດີ{Arial:10} means hello",
        "{Times New Roman:12}Latin text only«»"}

    ''' <summary>Word runs with nothing open: the user browses for the file, which is opened in a new Word.</summary>
    <Fact>
    Public Sub ConvertsABrowsedFileWhenWordHasNothingOpen()
        Dim source As String = ToolRun.CopySample("LegacyFonts.doc")
        Dim original As String = File.ReadAllText(source)
        ' An empty variable means Word runs with nothing open, so the path in txtFileName is
        ' opened instead. The result must equal the copy made from an already open document.
        Assert.Contains("MSG: OK Conversion process is completed", ToolRun.Run("wordConversion.exe", "WORD_DOCUMENT", "", "txtFileName.Text=" & source, "!btnProcess_Click"))
        Assert.Equal(Converted, File.ReadAllLines(Path.Combine(Path.GetDirectoryName(source), "LegacyFonts(Unicode).doc")))
        Assert.Equal(original, File.ReadAllText(source))
    End Sub

    <Fact>
    Public Sub ConvertsOnlyTheSelectionInPlace()
        Dim source As String = ToolRun.CopySample("LegacyFonts.doc")
        ' The « » pair selects the Lao Keyboard run together with the following word, means.
        File.WriteAllText(source, File.ReadAllText(source).Replace("{Lao Keyboard:10}lt[kpfu{Arial:10} means", "{Lao Keyboard:10}«lt[kpfu{Arial:10} means»"))
        ToolRun.Run("wordConversion.exe", "WORD_DOCUMENT", source, "!btnProcess_Click")
        ' Only the selected run changes, in place, and its size 10 becomes 12 by the 1.2 factor.
        ' The Lao Classic paragraph keeps its legacy text, and afterwards the markers show the
        ' selection covering means and its space.
        Assert.Equal(New String() {
            "{Arial:14}Lao language: {Lao Classic:16}±Ã¸Ã ¶Ã·",
            "{Phetsarath OT:12}ສະບາຍດີ{Arial:10} «means »hello",
            "{Times New Roman:12}Latin text only"},
            File.ReadAllLines(source))
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(source), "LegacyFonts(Unicode).doc")))
    End Sub

    <Fact>
    Public Sub RefusesADocumentWithUnsavedChanges()
        Dim source As String = ToolRun.CopySample("LegacyFonts.doc")
        ' Adding a paragraph before the click leaves the document with unsaved changes, so the
        ' tool refuses and writes no copy.
        Dim output As String = ToolRun.Run("wordConversion.exe", "WORD_DOCUMENT", source, "varDoc.Paragraphs.Last.Range.InsertParagraphAfter()", "!btnProcess_Click", "close")
        Assert.Contains("MSG: OK Please save file before conversion", output)
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(source), "LegacyFonts(Unicode).doc")))
    End Sub

    ''' <summary>Unicode mode reports Khmer text in a font that FontType.dat does not list.</summary>
    <Fact>
    Public Sub ScansUnicodeKhmerInAFontOutsideTheFontTable()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim source As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        File.WriteAllText(source, "{Khmer OS:12}សួស្តី")
        ' The document is opened through the Word interop classes inside this process, so no
        ' ToolRun child process is involved.
        Dim doc As Microsoft.Office.Interop.Word.Document = New Microsoft.Office.Interop.Word.ApplicationClass().Documents.Open(source)
        Dim phrase As New MSWordKHConversion_23Apr07_.KhmerPhrase(doc)
        Dim found As String = Nothing
        ' PhraseChange fires when a phrase is found, and the handler keeps the last PhraseText
        ' reported.
        AddHandler phrase.PhraseChange, Sub() found = phrase.PhraseText
        phrase.GetKhmerPhrase(doc.Paragraphs(1).Range, MSWordKHConversion_23Apr07_.KhmerPhrase.PhraseType.KhmerUnicode)
        Assert.Equal("សួស្តី", found)
    End Sub

End Class
