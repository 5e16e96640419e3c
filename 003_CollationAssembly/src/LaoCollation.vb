''' <summary>
''' Sorts Lao text. Each item runs through Line_Break.controller, and only the characters of the Lao
''' block count. Consonants compare in the order of the consonant row of linebreakalgo.txt, other
''' characters by their codes.
''' </summary>
Public Class LaoCollation
    Public Enum SortType
        ''' <summary>Syllable by syllable, each syllable in the order its weights give, consonant first.</summary>
        Combinational
        ''' <summary>The characters as they are written.</summary>
        Alphabetical
    End Enum

    Private lineBreak As New Line_Break
    ''' <summary>The third line of the table file: the consonants in their traditional order.</summary>
    Private consonants As String = IO.File.ReadAllLines("./linebreakalgo.txt")(2)

    ''' <summary>
    ''' Returns the 1-based positions of items in ascending order; equal items keep their order.
    ''' </summary>
    Public Function Sort(ByVal items() As String, ByVal type As SortType) As Integer()
        Dim keys(items.Length - 1) As List(Of String)
        Dim positions As New List(Of Integer)
        Dim i As Integer
        For i = 0 To items.Length - 1
            keys(i) = sortKey(items(i), type)
            positions.Add(i + 1)
        Next
        positions.Sort(Function(x As Integer, y As Integer) As Integer
                           Dim result As Integer = compareKeys(keys(x - 1), keys(y - 1))
                           If result = 0 Then result = x - y
                           Return result
                       End Function)
        Return positions.ToArray()
    End Function

    ''' <summary>
    ''' One string per syllable (Alphabetical: one for the whole item) of the ranks of its Lao
    ''' characters: a consonant's index in the consonant row, else the character's code.
    ''' </summary>
    Private Function sortKey(ByVal item As String, ByVal type As SortType) As List(Of String)
        Dim chars(item.Length - 1) As collLaoChar
        Dim syllables As New List(Of String)
        Dim syllable As New List(Of Integer)
        Dim i As Integer
        For i = 0 To item.Length - 1
            chars(i) = New collLaoChar
            chars(i).u = AscW(item(i))
        Next
        lineBreak.controller(chars)

        For i = 0 To chars.Length - 1
            If chars(i).u >= &HE80 And chars(i).u <= &HEFF Then
                syllable.Add(i)
            End If
            If (type = SortType.Combinational And chars(i).b = 1) Or i = chars.Length - 1 Then
                If type = SortType.Combinational Then
                    ' Weight first, then the written order for equal weights.
                    syllable.Sort(Function(x As Integer, y As Integer) If(chars(x).w = chars(y).w, x - y, chars(x).w.CompareTo(chars(y).w)))
                End If
                If syllable.Count > 0 Then
                    syllables.Add(New String(syllable.ConvertAll(Function(p As Integer) rank(chars(p).u)).ToArray()))
                End If
                syllable = New List(Of Integer)
            End If
        Next
        Return syllables
    End Function

    Private Function rank(ByVal u As Integer) As Char
        Dim index As Integer = consonants.IndexOf(ChrW(u))
        If index >= 0 Then
            Return ChrW(index)
        End If
        Return ChrW(u)
    End Function

    ''' <summary>
    ''' Compares syllable by syllable; an item whose syllables all match the start of the other's
    ''' comes first.
    ''' </summary>
    Private Function compareKeys(ByVal a As List(Of String), ByVal b As List(Of String)) As Integer
        Dim i As Integer
        For i = 0 To Math.Min(a.Count, b.Count) - 1
            If a(i) <> b(i) Then
                Return String.CompareOrdinal(a(i), b(i))
            End If
        Next
        Return a.Count - b.Count
    End Function
End Class
