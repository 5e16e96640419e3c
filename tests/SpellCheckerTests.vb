Imports System.IO
Imports Spell_Checker

''' <summary>
''' Checks Segmentation and SpellChecker in process against the tool's dictionary, and
''' SpellChecker.exe on a copy of SpellCheck.doc. SpellCheck returns True for a word it does not
''' know and fills the list it is given with suggestions.
''' </summary>
Public Class SpellCheckerTests

    Private Shared Function Checker() As SpellChecker
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Return New SpellChecker()
    End Function

    <Fact>
    Public Sub SegmentsAPhraseIntoDictionaryWords()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' Segmentation is built with a Form1 instance, and every segment it returns must be a
        ' dictionary word.
        Dim s As Sentence = New Segmentation(New Form1()).segment("ຂ້ອຍໄປໂຮງຮຽນ")
        Assert.Equal(New String() {"ຂ້ອຍ", "ໄປ", "ໂຮງຮຽນ"}, s.lword.Select(Function(w) w.word))
        Assert.True(s.lword.All(Function(w) w.inDictionary))
    End Sub

    <Fact>
    Public Sub SuggestsForUnknownWordsNearestFirst()
        Dim sc As SpellChecker = Checker()
        Dim suggestions As New ArrayList
        ' Two letters swapped: the swap back comes first.
        Assert.True(sc.SpellCheck("ພສາາ", suggestions))
        Assert.Equal("ພາສາ", suggestions(0))
        ' Long words are looked up by letter pairs, short ones by letters.
        Assert.True(sc.SpellCheck("ໂຮງຮຽມ", suggestions))
        ' Comparing the whole list shows it was cleared first, because the previous call had put
        ' ພາສາ in it.
        Assert.Equal(New Object() {"ໂຮງຮຽນ", "ນັກຮຽນ"}, suggestions.ToArray())
        ' ພາສາ shares only its last letter pair, ສາ, with ພະສາ.
        Assert.True(sc.SpellCheck("ພະສາ", suggestions))
        Assert.Equal("ພາສາ", suggestions(0))
        Assert.True(sc.SpellCheck("ຮຽມ", suggestions))
        Assert.Equal("ຮຽນ", suggestions(0))
    End Sub

    <Fact>
    Public Sub PassesKnownAndEmptyWords()
        Dim sc As SpellChecker = Checker()
        Dim suggestions As New ArrayList From {"old"}
        Assert.False(sc.SpellCheck("ພາສາ", suggestions))
        ' A known word returns False and still empties the list, dropping the old entry.
        Assert.Empty(suggestions)
        Assert.False(sc.SpellCheck("", suggestions))
    End Sub

    <Fact>
    Public Sub ChangesOrLeavesEachWordNotInTheDictionary()
        Dim doc As String = ToolRun.CopySample("SpellCheck.doc")
        ToolRun.Run("SpellChecker.exe", "WORD_DOCUMENT", doc, "!bIgnore_Click", "!bChange_Click", "close")
        ' Ignore leaves the misspelt ໂຮງຮຽມ on the first line, and Change then acts on the next
        ' word that is not in the dictionary.
        Assert.Equal(New String() {"{Phetsarath OT:12}ຂ້ອຍໄປໂຮງຮຽມ", "ພວກເຮົາຮຽນພາສາລາວ", "ປະເທດລາວງາມ"}, File.ReadAllLines(doc))
    End Sub

End Class
