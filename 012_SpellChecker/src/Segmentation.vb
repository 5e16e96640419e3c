''' <summary>
''' Splits text into words by choosing which syllable breaks, marked by Line_Break with zero-width
''' spaces, become word boundaries, and scores each choice against a word list read once in the
''' constructor. segment takes every allowed boundary pattern from Dec2Bin, builds a Sentence for
''' each, and returns the first whose words are all listed, otherwise the one with most listed
''' words. The other routines build and load syllable statistics under SpellChkData: makeFrequency
''' fills the shared hash that addHash and the FindDifference routines use, and makeBigram writes
''' the counts readBigram loads.
''' </summary>
Public Class Segmentation
    Public LB As Line_Break
    ''' <summary>
    ''' Token to occurrence count, filled through addHash by makeFrequency and compared with
    ''' laosyllables.txt by the FindDifference routines.
    ''' </summary>
    Private hash As New Hashtable
    Private bigram(,) As Integer
    Private syllable As New ArrayList
    Private frequency As New ArrayList
    Private grandCount As Double
    Private syllableCount As Double
    Private result() As String
    Private wordlist As New ArrayList     'This will contain the word list
    ''' <summary>
    ''' Must expose PBar and Label3; segment updates both while it scores candidates.
    ''' </summary>
    Private form As Form1
    'Constructor
    Sub New(ByRef f As Windows.Forms.Form)

        form = f
        LB = New Line_Break
        ' Each line is one dictionary word; later lookups are exact string matches through
        ' ArrayList.Contains, and the relative path resolves against the current directory.
        Dim strTemp() As String = System.IO.File.ReadAllLines("./SpellChkData/Wordlist.txt")
        wordlist.AddRange(strTemp)

    End Sub

    Function segment(ByVal str As String) As Sentence
        Dim a, i, x, no As Integer, y As Double  'y is double, for it represents like probability, weights. 
        Dim maxWeight As Integer = -999999999
        Dim maxWeightIndex As Integer = 0
        Dim z As Double
        Dim sent() As Sentence
        Dim strLine(), s1() As String
        Dim c() As Char
        Dim word As String
        Dim searchValue As Integer

        Dim str1 As String = LB.lineBreaking(str)

        ' Splitting on U+200B gives the syllables; their count minus one is the number of gaps
        ' that may become word boundaries.
        strLine = str1.Split(ChrW(8203))

        If strLine.Length = 1 Then         'any sentence with only one word do not segment

            Dim sen As New Sentence
            sen.lword = New LaoWord(0) {}
            sen.lword(0) = New LaoWord
            sen.lword(0).syllables.Add(strLine(0))
            sen.lword(0).word = strLine(0)
            If wordlist.Contains(strLine(0)) Then
                sen.lword(0).inDictionary = True  'Determine if a word is inside the dictionary
            End If
            Return sen
        End If

        ' Each pattern has one character per gap: "1" makes a boundary, "0" joins. Example:
        ' syllables A, B, C give "00", "01", "10", "11", i.e. ABC, AB C, A BC, A B C.
        Dim splits As ArrayList = Dec2Bin(strLine.Length - 1)
        ReDim sent(splits.Count - 1)

        'Progressbar initialization
        x = 0
        y = 0
        z = 0
        form.PBar.Value = 0
        form.PBar.Maximum = splits.Count
        form.Label3.Text = "Segmenting: Please Wait"

        searchValue = -1
        x = 0
        no = 0
        a = 0


        For index As Integer = 0 To splits.Count - 1
            x = 0
            no = 0
            c = str1.ToCharArray

            searchValue = splits(index).indexof("1")   'find the first position of '1'
            While searchValue <> -1

                ' For a "1" at position p the loop takes p-x+1 more IndexOf steps, landing on the
                ' (p+1)-th break; for "01" it steps twice from no = 0 and replaces the second
                ' break.
                For i = x To searchValue
                    no = Array.IndexOf(c, ChrW(8203), no + 1)
                Next
                c(no) = " "

                x = searchValue + 1
                searchValue = splits(index).IndexOf("1", x)

            End While

            word = New String(c)
            ' Unchosen breaks are removed, joining their syllables into one word before the split
            ' on spaces.
            word = word.Replace(ChrW(8203), "")
            sent(index) = New Sentence
            s1 = word.Split(" ")

            ReDim sent(index).lword(s1.Length - 1)

            For i = 0 To s1.Length - 1
                sent(index).lword(i) = New LaoWord
                sent(index).lword(i).word = s1(i)
                If wordlist.Contains(s1(i)) Then
                    sent(index).lword(i).inDictionary = True  'Determine if a word is inside the dictionary
                    sent(index).dicPos += 1
                Else
                    ' dicNeg counts unknown words downward, so zero means every word was found.
                    sent(index).dicNeg -= 1
                End If

            Next

            ' Patterns are tried in ascending binary order, so the earliest all-dictionary pattern
            ' wins and later ones are never built.
            If sent(index).dicNeg = 0 Then
                form.Label3.Text = ""
                Return sent(index)
            End If

            ' Strict comparison keeps the earliest of equally scored candidates; unknown words do
            ' not lower the score.
            If sent(index).dicPos > maxWeight Then
                maxWeight = sent(index).dicPos
                maxWeightIndex = index
            End If

            form.PBar.Value = form.PBar.Value + 1
            ' Lets the form repaint the progress bar and handle input between candidates.
            System.Windows.Forms.Application.DoEvents()

        Next
        form.Label3.Text = ""
        Return sent(maxWeightIndex)

    End Function

    Private Sub readBigram()

        ' Each line is a syllable and its count separated by "#"; line order fixes each syllable's
        ' row and column in bigram.
        Dim SYLL() As String = System.IO.File.ReadAllLines("./SpellChkData/frequencyu.txt")
        ReDim bigram(SYLL.Length - 1, SYLL.Length - 1)


        ' The file must hold a total, then at least N×N Int32 counts row by row, N being the line
        ' count above; fewer values make ReadInt32 throw at end of stream.
        Dim br As New IO.BinaryReader(New IO.FileStream("./SpellChkData/SyllableBigram.bin", IO.FileMode.Open, IO.FileAccess.Read))

        grandCount = br.ReadInt32()
        For i As Integer = 0 To SYLL.Length - 1
            Dim s() As String = SYLL(i).Split("#")
            syllable.Add(s(0))

            Dim f As Integer = Convert.ToInt32(s(1))
            frequency.Add(f)
            syllableCount = syllableCount + f

            For j As Integer = 0 To SYLL.Length - 1
                ' One is added to every pair so no bigram count is zero, and so to the total.
                bigram(i, j) = 1 + br.ReadInt32
                grandCount = grandCount + 1
            Next

        Next
        br.Close()

    End Sub

    Private Sub makeBigram()
        Dim grand As Integer

        Dim SYL() As String = System.IO.File.ReadAllLines("./SpellChkData/UniqueSyllables.txt")

        result = System.IO.File.ReadAllLines("./SpellChkData/result.txt")

        ' Bounds equal SYL.Length, so one spare row, column and slot exist; only indices below
        ' SYL.Length are written.
        Dim count(SYL.Length, SYL.Length) As Integer
        Dim c(SYL.Length) As String
        Dim s() As String
        Dim first, second As Integer

        For x As Integer = 0 To result.Length - 3
            s = result(x).Split(ChrW(8203)) 'ZeroWidthSpace
            ' Only pairs within one line are counted; a line's last token is never paired with the
            ' next line's first.
            For y As Integer = 0 To s.Length - 2
                ' Tokens not starting with a Lao character become "punc", counted only if
                ' UniqueSyllables.txt lists "punc". An empty token stays empty, as in makeFrequency.
                If s(y) <> "" AndAlso isLao(AscW(s(y)(0))) = False Then
                    s(y) = "punc"
                End If
                If s(y + 1) <> "" AndAlso isLao(AscW(s(y + 1)(0))) = False Then
                    s(y + 1) = "punc"
                End If
                first = Array.IndexOf(SYL, s(y))
                second = Array.IndexOf(SYL, s(y + 1))
                ' Pairs with a token absent from UniqueSyllables.txt are dropped and do not add to
                ' grand.
                If first = -1 Or second = -1 Then Continue For
                count(first, second) = count(first, second) + 1
                grand = grand + 1
            Next

        Next

        ' Layout readBigram expects: the pair total, then count(i, j) row by row.
        Dim bw As New IO.BinaryWriter(New IO.FileStream("./SpellChkData/SyllableBigram.bin", IO.FileMode.Create, IO.FileAccess.Write))
        bw.Write(grand)
        For i As Integer = 0 To SYL.Length - 1
            For j As Integer = 0 To SYL.Length - 1
                bw.Write(count(i, j))
            Next
        Next
        bw.Close()

    End Sub

    Private Sub makeFrequency()
        result = System.IO.File.ReadAllLines("./SpellChkData/result.txt")
        ' Holds 150 slots per input line plus one; tokens and marker lines are written straight
        ' into it, so their total must fit.
        Dim SYL(result.Length * 150) As String

        Dim p As Integer
        Dim s As String = ""
        p = 0
        For x As Integer = 0 To result.Length - 3

            ' At each line's start s holds the previous line's last token, which no zero-width
            ' space followed; on the first pass it is empty, so an empty token is recorded and
            ' counted.
            If s <> "" AndAlso isLao(AscW(s(0))) = False Then
                s = "punc"
            End If

            SYL(p) = s
            p = p + 1
            addHash(s)
            s = ""

            ' Markers go only into Syllables.txt, never into the counts.
            SYL(p) = "++++++++++++++Line Number: " & x + 1
            p = p + 1

            For y As Integer = 0 To result(x).Length - 1
                'ZeroWidthSpace
                If Convert.ToInt16(result(x)(y)) = 8203 Then
                    If s <> "" AndAlso isLao(AscW(s(0))) = False Then
                        s = "punc"
                    End If
                    SYL(p) = s
                    addHash(s)
                    p = p + 1
                    s = ""
                Else
                    s = s & result(x)(y)
                End If
            Next
        Next
        ' The last line's tail has no next line to flush it.
        If s <> "" Then
            If isLao(AscW(s(0))) = False Then s = "punc"
            SYL(p) = s
            addHash(s)
        End If

        ' Bounds of hash.Count leave one extra slot; the last element of lines stays unset.
        Dim keys(hash.Count) As String
        Dim counts(hash.Count) As Integer

        Dim lines(hash.Count) As String

        hash.Keys.CopyTo(keys, 0)
        ' Hashtable Keys and Values enumerate in the same order, so keys(x) pairs with counts(x).
        hash.Values.CopyTo(counts, 0)

        For x As Integer = 0 To hash.Count - 1
            lines(x) = keys(x) & "# " & counts(x)
        Next

        System.IO.File.WriteAllLines("./SpellChkData/Syllables.txt", SYL)
        System.IO.File.WriteAllLines("./SpellChkData/frequency.txt", lines)
    End Sub

    Private Function Dec2Bin(ByVal n As Long) As ArrayList
        Dim output As New ArrayList
        Dim t As String
        Dim c, l, bin, Counter As Integer
        t = ""

        ' Every value below 2^n is visited, so work doubles with each extra syllable even though
        ' the filter keeps fewer.
        For bin = 0 To Math.Pow(2, n) - 1
            c = bin
            Do Until c = 0
                If c Mod 2 <> 0 Then
                    t = "1" & t
                    Counter = Counter + 1
                Else
                    t = "0" & t
                End If
                c \= 2
            Loop

            ' Rounds log2(2^n-1): n for n of 2 or more, 0 for n = 1, where the value 0 yields an
            ' empty string replaced by "0".
            l = Math.Log(Math.Pow(2, n) - 1, 2)
            t = t.PadLeft(l, "0")
            If t = "" Then t = t & "0"
            ' Keeps patterns with at most eight boundaries and no five joined gaps in a row, so no
            ' word spans six syllables; for n = 6, "000001" is dropped, "010010" kept.
            If Counter < 9 AndAlso t.IndexOf("00000") = -1 Then
                output.Add(t)
            End If
            Counter = 0
            t = ""
        Next
        Return output
    End Function

    Private Sub addHash(ByVal s As String)
        Dim i As Integer

        ' New tokens start at one; existing ones are replaced by their count plus one.
        If hash.Contains(s) = True Then
            i = hash(s)
            i = i + 1
            hash.Remove(s)
            hash.Add(s, i)
        Else
            hash.Add(s, 1)
        End If

    End Sub

    Private Function isLao(ByVal u As Integer) As Boolean
        ' 3712 to 3805 is U+0E80 to U+0EDD, inside the Unicode Lao block; callers pass a token's
        ' first character.
        If u >= 3712 And u <= 3805 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub FindDifferenceAB()
        ' Depends on makeFrequency having filled hash on this instance; with an empty hash every
        ' listed syllable is written.
        Dim original() As String = System.IO.File.ReadAllLines("./SpellChkData/laosyllables.txt")
        Dim temp As New ArrayList

        For x As Integer = 0 To original.Length - 1
            If hash.Contains(original(x)) = False Then
                temp.Add(original(x))
            End If
        Next

        System.IO.File.WriteAllLines("./SpellChkData/A-B.txt", DirectCast(temp.ToArray(GetType(String)), String()))
    End Sub

    Private Sub FindDifferenceBA()
        Dim original As New ArrayList
        Dim hashy As New ArrayList
        Dim temp As New ArrayList

        hashy.AddRange(hash.Keys)
        original.AddRange(System.IO.File.ReadAllLines("./SpellChkData/laosyllables.txt"))

        For x As Integer = 0 To hash.Count - 1
            ' Includes "punc" and any empty token if counted; ArrayList.Contains makes this a
            ' linear search per key.
            If original.Contains(hashy(x)) = False Then
                temp.Add(hashy(x))
            End If
        Next

        System.IO.File.WriteAllLines("./SpellChkData/B-A.txt", DirectCast(temp.ToArray(GetType(String)), String()))
    End Sub
End Class
