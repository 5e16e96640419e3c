Imports CollationAssembly

Public Class CollationTests

    Private Shared Function Collation() As LaoCollation
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Return New LaoCollation()
    End Function

    ''' <summary>The word with "|" after each character that controller gives b = 1.</summary>
    Private Shared Function Breaks(ByVal word As String) As String
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' Line_Break is Friend in CollationAssembly, so it is created and called late-bound.
        Dim lineBreak As Object = Activator.CreateInstance(GetType(LaoCollation).Assembly.GetType("CollationAssembly.Line_Break"), True)
        Dim chars(word.Length - 1) As collLaoChar
        Dim i As Integer
        For i = 0 To word.Length - 1
            chars(i) = New collLaoChar
            chars(i).u = AscW(word(i))
        Next
        lineBreak.controller(chars)
        Breaks = ""
        For i = 0 To word.Length - 1
            Breaks &= word(i) & If(chars(i).b = 1, "|", "")
        Next
    End Function

    <Fact>
    Public Sub SortsByWeightsOrAsWrittenWithTheTableConsonantOrder()
        Dim coll As LaoCollation = Collation()
        Assert.Equal({3, 2, 1}, coll.Sort({"ຂາ", "ເກົ່າ", "ກາ"}, LaoCollation.SortType.Combinational))
        Assert.Equal({3, 1, 2}, coll.Sort({"ຂາ", "ເກົ່າ", "ກາ"}, LaoCollation.SortType.Alphabetical))
        ' ສ comes before ຊ in the consonant row, after it in Unicode.
        Assert.Equal({2, 1}, coll.Sort({"ຊາ", "ສາ"}, LaoCollation.SortType.Combinational))
        Assert.Equal({2, 1}, coll.Sort({"ຊາ", "ສາ"}, LaoCollation.SortType.Alphabetical))
    End Sub

    <Fact>
    Public Sub LeavesCharactersOutsideTheLaoBlockOut()
        Dim coll As LaoCollation = Collation()
        Assert.Equal({2, 3, 1}, coll.Sort({"ຂາ" & vbCr, "abc", "ກາ" & ChrW(7)}, LaoCollation.SortType.Combinational))
        Assert.Equal({2, 3, 1}, coll.Sort({"ຂາ" & vbCr, "abc", "ກາ" & ChrW(7)}, LaoCollation.SortType.Alphabetical))
    End Sub

    <Fact>
    Public Sub ControllerBreaksAfterEachSyllable()
        Assert.Equal("ສະ|ບາຍ|ດີ|", Breaks("ສະບາຍດີ"))
        Assert.Equal("ປະ|ເທດ|ລາວ|", Breaks("ປະເທດລາວ"))
        Assert.Equal("ໂຮງ|ຮຽນ|", Breaks("ໂຮງຮຽນ"))
        Assert.Equal("ເມືອງ|", Breaks("ເມືອງ"))
        ' A stray vowel after a word stays alone; the syllable before it keeps its consonant.
        Assert.Equal("ຂອບ|ໃຈ|າ|", Breaks("ຂອບໃຈາ"))
        Assert.Equal("abc", Breaks("abc"))
    End Sub

End Class
