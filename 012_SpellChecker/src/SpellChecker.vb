' Suggests corrections for a misspelled word using a word list and index files built from it. Each
' word is identified by its line position in Wordlist.txt, and the binary files store those
' positions grouped by single characters or by pairs of characters. The constructor loads the word
' list and the offset/count tables, then keeps the two position files open so SpellCheck can seek
' into them on every call. makeGrams must fill the in-memory lists before storeGrams writes them,
' and the written files must match the current word list.
Imports System.IO

Public Class SpellChecker
    Dim lc As New LaoAlpha
    ''' <summary>
    ''' Sized lc.Size in each dimension, so VB gives lc.Size + 1 slots per axis; readGram and
    ''' storeGrams both rely on that count.
    ''' </summary>
    Dim WBigram(lc.Size, lc.Size) As ArrayList
    Dim unigram(lc.Size) As ArrayList
    Dim wordlist As New ArrayList
    Dim bglist(lc.Size, lc.Size) As BiGramList
    Dim Uglist(lc.Size) As BiGramList
    Dim bfs As FileStream
    Dim wg As BinaryReader
    Dim ufs As FileStream
    Dim uwg As BinaryReader

    ''' <summary>
    ''' readGram must succeed first; both position files then stay open for the object's lifetime.
    ''' </summary>
    Sub New()
        Dim sc As String() = System.IO.File.ReadAllLines("./SpellChkData/Wordlist.txt")
        wordlist.AddRange(sc)
        readGram()
        bfs = New FileStream("./SpellChkData/wbigrams.bin", FileMode.Open, FileAccess.Read)
        wg = New BinaryReader(bfs)
        ufs = New FileStream("./SpellChkData/wugram.bin", FileMode.Open, FileAccess.Read)
        uwg = New BinaryReader(ufs)
    End Sub
    ''' <summary>
    ''' Returns False when the word is empty or already in the list, and True with suggestions
    ''' otherwise. suggestions is cleared first, so the caller's list is always replaced.
    ''' </summary>
    Public Function SpellCheck(ByVal word As String, ByRef suggestions As ArrayList) As Boolean
        Dim dis(10) As ArrayList
        Dim s As String
        Dim ch As Char
        Dim letters() As Char
        Dim i, j, n, m As Integer
        Dim candidates As ArrayList
        candidates = New ArrayList()
        suggestions.Clear()
        If word.Length < 1 Then Return False
        If wordlist.Contains(word) Then Return False
        ' Swaps each adjacent pair of characters. editDistance counts a swap as 2 ("ab" to "ba"),
        ' so without this step such typos would rank behind single-edit words.
        For i = 0 To word.Length - 2
            letters = word.ToCharArray
            ch = letters(i)
            letters(i) = letters(i + 1)
            letters(i + 1) = ch
            s = New String(letters)
            If wordlist.Contains(s) AndAlso Not suggestions.Contains(s) Then
                suggestions.Add(s)
            End If
        Next
        ' Uses the same threshold as makeGrams: words of four or more characters are looked up by
        ' character pairs, and shorter ones by single characters.
        If word.Length > 3 Then
            For j = 0 To word.Length - 2
                n = j
                If lc.charNo(word.Chars(n)) <> -1 Then
                    ' Skips characters for which lc.charNo gives -1, so the pair joins the next
                    ' two characters that both have numbers. After the skip, Next moves j onto
                    ' that second character.
                    While j <= word.Length - 2 AndAlso lc.charNo(word.Chars(j + 1)) = -1
                        j = j + 1
                    End While
                    If j < word.Length - 1 Then
                        ' Offsets count Int32 entries, so they are multiplied by 4 to get a byte
                        ' position.
                        bfs.Seek(bglist(lc.charNo(word.Chars(n)), lc.charNo(word.Chars(j + 1))).offset * 4, SeekOrigin.Begin)
                        ' The loop bound is fixed before n is overwritten below. n is reset from j
                        ' on the next pass.
                        For i = 0 To bglist(lc.charNo(word.Chars(n)), lc.charNo(word.Chars(j + 1))).count - 1
                            n = wg.ReadInt32
                            If Not candidates.Contains(n) Then candidates.Add(n)
                        Next
                    End If
                End If
            Next
        Else
            For j = 0 To word.Length - 1
                If lc.charNo(word.Chars(j)) <> -1 Then
                    ufs.Seek(Uglist(lc.charNo(word.Chars(j))).offset * 4, SeekOrigin.Begin)
                    For i = 0 To Uglist(lc.charNo(word.Chars(j))).count - 1
                        n = uwg.ReadInt32
                        If Not candidates.Contains(n) Then candidates.Add(n)
                    Next

                End If
            Next

        End If
        m = 0
        ' candidates holds word-list indices with duplicates removed. Each one is bucketed by its
        ' distance from the word.
        For i = 0 To candidates.Count - 1
            n = editDistance(word, wordlist(candidates.Item(i)))
            If n < 10 AndAlso n > -1 Then
                If Not dis(n) Is Nothing Then
                    dis(n).Add(candidates.Item(i))
                Else
                    dis(n) = New ArrayList
                    dis(n).Add(candidates.Item(i))
                End If
            End If
        Next
        ' Bucket 0 is skipped because an exact match already returned False above. Buckets are
        ' read in rising distance, so closer words come first.
        For i = 1 To dis.Length - 1
            If Not dis(i) Is Nothing Then
                For j = 0 To dis(i).Count - 1
                    If Not suggestions.Contains(wordlist(dis(i)(j))) Then suggestions.Add(wordlist(dis(i)(j)))
                    m = m + 1
                Next
            End If
            ' The limit is checked only after a whole bucket, so more than 21 suggestions can be
            ' returned. m also counts duplicates that were not added.
            If m > 20 Then Exit For
        Next
        Return True

    End Function

    ''' <summary>
    ''' Unit-cost insert, delete and substitute distance, with rows for t and columns for s. For
    ''' "cat" and "cut", only the middle cell adds 1, so the result is 1.
    ''' </summary>
    Private Function editDistance(ByVal s As String, ByVal t As String) As Integer
        Dim d As Integer
        Dim m As Integer
        Dim mdrow As Integer
        Dim i As Integer
        Dim j As Integer
        m = s.Length
        mdrow = t.Length
        Dim md(mdrow, m) As Integer
        For i = 0 To mdrow
            md(i, 0) = i
        Next
        For i = 0 To m
            md(0, i) = i
        Next
        For i = 1 To mdrow
            For j = 1 To m
                If Not t.Chars(i - 1) = s.Chars(j - 1) Then
                    d = 1
                Else
                    d = 0
                End If
                ' Takes the smaller of the up and left cells plus 1, then keeps the diagonal if it
                ' is not larger. The result is the minimum of the three moves.
                If md(i - 1, j) < md(i, j - 1) Then
                    If md(i - 1, j) + 1 < md(i - 1, j - 1) + d Then
                        md(i, j) = md(i - 1, j) + 1
                    Else
                        md(i, j) = md(i - 1, j - 1) + d
                    End If
                Else
                    If md(i, j - 1) + 1 < md(i - 1, j - 1) + d Then
                        md(i, j) = md(i, j - 1) + 1
                    Else
                        md(i, j) = md(i - 1, j - 1) + d
                    End If
                End If
            Next
        Next
        Return md(mdrow, m)

    End Function
    ''' <summary>
    ''' Reads lc.Size + 1 (offset, count) pairs for single characters, then (lc.Size + 1)² pairs in
    ''' row-major order. This must match the write order in storeGrams.
    ''' </summary>
    Private Sub readGram()

        Dim ufg As New BinaryReader(New FileStream("./SpellChkData/uglist.bin", FileMode.Open, FileAccess.Read))
        For i As Integer = 0 To lc.Size

            Uglist(i) = New BiGramList
            Uglist(i).offset = ufg.ReadInt32
            Uglist(i).count = ufg.ReadInt32
        Next

        Dim bg As New FileStream("./SpellChkData/BGlist.bin", FileMode.Open, FileAccess.Read)
        Dim g As New BinaryReader(bg)
        For i As Integer = 0 To lc.Size
            For j As Integer = 0 To lc.Size
                bglist(i, j) = New BiGramList
                bglist(i, j).offset = g.ReadInt32
                bglist(i, j).count = g.ReadInt32
            Next
        Next
        g.Close()
        bg.Close()
        ufg.Close()

    End Sub
    '' stores grams in compact format
    Private Sub storeGrams()
        ' uglist.bin holds the (offset, count) table and wugram.bin holds the positions, written
        ' back to back. Each offset is the running total of earlier counts.
        Dim ugfs As New BinaryWriter(New FileStream("./SpellChkData/uglist.bin", FileMode.Create, FileAccess.Write))
        Dim ugs As New BinaryWriter(New FileStream("./SpellChkData/wugram.bin", FileMode.Create, FileAccess.Write))
        Dim offset As Integer
        offset = 0
        For i As Integer = 0 To unigram.Length - 1
            ugfs.Write(offset)
            ugfs.Write(unigram(i).Count)
            offset = offset + unigram(i).Count
            For j As Integer = 0 To unigram(i).Count - 1
                ugs.Write(unigram(i)(j))
            Next
        Next
        ugfs.Close()
        ugs.Close()

        Dim bg As New FileStream("./SpellChkData/BGlist.bin", FileMode.Create, FileAccess.Write)
        Dim f As New BinaryWriter(bg)
        Dim fs As New FileStream("./SpellChkData/wbigrams.bin", FileMode.Create, FileAccess.Write)
        Dim bs As New BinaryWriter(fs)
        offset = 0
        For i As Integer = 0 To unigram.Length - 1
            ' unigram.Length equals the WBigram dimension, lc.Size + 1, so this loop covers every
            ' pair.
            For j As Integer = 0 To unigram.Length - 1
                f.Write(offset)
                f.Write(WBigram(i, j).Count)
                offset = offset + WBigram(i, j).Count
                For k As Integer = 0 To WBigram(i, j).Count - 1
                    bs.Write(WBigram(i, j)(k))
                Next

            Next
        Next
        f.Close()
        bg.Close()

        bs.Close()
        fs.Close()


    End Sub
    ''' <summary>
    ''' Each word position is added once for every matching character or pair it contains. Repeated
    ''' characters therefore add the same position twice, and SpellCheck removes these duplicates.
    ''' </summary>
    Private Sub makeGrams()
        Dim i, j, k As Integer
        For i = 0 To lc.Size
            unigram(i) = New ArrayList

            For j = 0 To lc.Size
                WBigram(i, j) = New ArrayList
            Next
        Next

        For i = 0 To wordlist.Count - 1
            If wordlist.Item(i).length < 4 Then
                For j = 0 To wordlist.Item(i).length - 1
                    If Not lc.charNo(wordlist.Item(i)(j)) = -1 Then
                        unigram(lc.charNo(wordlist.Item(i)(j))).Add(i)
                    End If
                Next

            Else
                For j = 0 To wordlist.Item(i).length - 2
                    k = j
                    If Not lc.charNo(wordlist.Item(i)(k)) = -1 Then
                        While j <= wordlist.Item(i).length - 2 AndAlso lc.charNo(wordlist.Item(i)(j + 1)) = -1
                            j = j + 1
                        End While
                        If j < wordlist.Item(i).length - 1 Then
                            WBigram(lc.charNo(wordlist.Item(i)(k)), lc.charNo(wordlist.Item(i)(j + 1))).Add(i)
                        End If
                    End If
                Next
            End If
        Next
    End Sub
End Class

''' <summary>
''' offset is measured in Int32 entries from the start of the position file, not in bytes.
''' </summary>
Public Structure BiGramList
    Public offset As Integer
    Public count As Integer
End Structure
