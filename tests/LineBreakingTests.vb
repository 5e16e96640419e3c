Imports System.IO
Imports Spell_Checker

''' <summary>
''' Checks Line_Break.lineBreaking in process on short strings, and LineBreakingWORD.exe on copies
''' of LineBreak.doc. Each break in the expected text is a zero-width space, U+200B, held in z.
''' </summary>
Public Class LineBreakingTests

    Private Shared ReadOnly z As String = ChrW(&H200B)

    <Fact>
    Public Sub SeparatesLaoSyllablesAndLeavesALatinWord()
        ' The current directory is pointed at the output folder before Line_Break is built, and
        ' test classes run one after another, so this setting does not race with other tests.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' A break follows each Lao word, including one placed ahead of a space, but none falls
        ' inside the Latin word Word.
        Assert.Equal("ພວກ" & z & "ເຮົາ" & z & "ຮຽນ" & z & " Word " & z & "ລາວ", New Line_Break().lineBreaking("ພວກເຮົາຮຽນ Word ລາວ"))
    End Sub

    <Fact>
    Public Sub KeepsCharactersAboveU8000()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Assert.Equal("ລາວ" & z & " 한국", New Line_Break().lineBreaking("ລາວ 한국"))
    End Sub

    <Fact>
    Public Sub LeavesAStrayVowelAfterAWordAlone()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' The trailing າ cannot join ໃຈ, so it ends up alone after a break of its own.
        Assert.Equal("ຂອບ" & z & "ໃຈ" & z & "າ", New Line_Break().lineBreaking("ຂອບໃຈາ"))
    End Sub

    <Fact>
    Public Sub BreaksEveryParagraphOfTheDocument()
        Dim doc As String = ToolRun.CopySample("LineBreak.doc")
        ToolRun.Run("LineBreakingWORD.exe", "WORD_DOCUMENT", doc, "!bCancel_Click")
        ' The last segment broken stays selected.
        Assert.Equal(New String() {
            "{Phetsarath OT:12}ພວກ" & z & "ເຮົາ" & z & "ຮຽນ" & z & "ພາ" & z & "ສາ" & z & "ລາວ ແລະ Word «ທີ່" & z & "ໂຮງ" & z & "ຮຽນ»",
            "ປະ" & z & "ເທດ" & z & "ລາວ" & z & "ງາມ" & z & "ຫຼາຍ"},
            File.ReadAllLines(doc))
    End Sub

    <Fact>
    Public Sub BreaksAParagraphThatStartsWithWhiteSpaceSegmentBySegment()
        Dim doc As String = ToolRun.CopySample("LineBreak.doc")
        Dim lines() As String = File.ReadAllLines(doc)
        ' This paragraph now opens with a space and has another in its middle, unlike the sample's
        ' line, so it is broken as two segments.
        lines(1) = " ປະເທດລາວ ງາມຫຼາຍ"
        File.WriteAllLines(doc, lines)
        ToolRun.Run("LineBreakingWORD.exe", "WORD_DOCUMENT", doc, "!bCancel_Click")
        ' The spaces stay as they were, with no break next to them; the last segment stays selected.
        Assert.Equal(" ປະ" & z & "ເທດ" & z & "ລາວ «ງາມ" & z & "ຫຼາຍ»", File.ReadAllLines(doc)(1))
    End Sub

End Class
