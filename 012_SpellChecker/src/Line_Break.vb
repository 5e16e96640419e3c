''' <summary>
''' Inserts the invisible character 8203 into a string at boundaries it finds by matching runs of
''' classified characters against fifteen fixed code patterns. lineBreaking turns the text into code
''' points and passes them to controller. controller runs classifyInput, filterInput, reOrder,
''' testConditions and unFilterInput in that order over the shared input and list arrays, then
''' copies b and w back. lineBreaking then builds the result from b and from changes between isLao
''' and non-isLao characters. classifyInput reads the Mapping tables, so the constructor's
''' loadMapping must have succeeded before any call.
''' </summary>
Public Class Line_Break
    ''' <summary>
    ''' Rows 0 to 11 are lookup lists of 16-bit values. initMapping allocates them and loadMapping
    ''' fills them. classifyInput turns a match in row r at position k into a pb code.
    ''' </summary>
    Dim Mapping(12)() As Integer
    ''' <summary>
    ''' Holds one entry per character of the text plus one extra trailing entry. filterInput sets b
    ''' on these entries, and unFilterInput writes the list entries back into it at their ps
    ''' positions.
    ''' </summary>
    Dim input() As LaoChar
    ''' <summary>
    ''' Holds the input entries whose u is from 3713 to 3805, in input order, with ps set to their
    ''' input index. Two extra entries follow them; testConditions starts no match at these two and
    ''' unFilterInput skips them.
    ''' </summary>
    Dim list() As LaoChar
    ''' <summary>
    ''' Shared counter: controller sets it to the text length, and filterInput reuses it first as a
    ''' tally and then as the next free list index. It is passed through CInt wherever it sizes or
    ''' indexes an array.
    ''' </summary>
    Dim count As Double = 0

    ''' <summary>
    ''' A missing or unreadable file shows a message, and the exception then goes on to the caller,
    ''' so no instance is created without the Mapping tables.
    ''' </summary>
    Sub New()
        Try
            ' loadMapping returns 0 only when the data file is not found. An error while reading
            ' the file throws inside loadMapping and reaches the same Catch.
            If Me.loadMapping() = 0 Then
                Throw New IO.FileNotFoundException("File linebreakingalgo.txt does not exist")
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Returns the text with 8203 inserted where the pipeline left b = 1 and where the text changes
    ''' between isLao and non-isLao characters. The characters come out in input order, apart from
    ''' the pair swap below, because controller copies back only b and w and never u.
    ''' </summary>
    Public Function lineBreaking(ByVal text As String) As String
        lineBreaking = ""
        ' Dim with text.Length - 1 as the upper bound gives text.Length elements, so an empty
        ' string gives a zero-length array. Each element needs a collLaoChar object before u can
        ' be set in the next loop.
        Dim chars(text.Length - 1) As collLaoChar
        Dim i, tem As Integer
        Dim tempword As String = ""
        Dim oldchar As Char
        Dim newchar As Char
        For i = 0 To chars.Length - 1
            chars(i) = New collLaoChar
        Next
        For i = 0 To text.Length - 1
            chars(i).u = Convert.ToInt32(text(i)) 'Convert String input to Laostring

            ' When the previous code is 3784 to 3787 and this one is 3764 to 3769 or 3789, the two
            ' are exchanged, so (3785, 3766) becomes (3766, 3785). Both classifyInput and the
            ' result string see the swapped order. The i < text.Length - 1 test leaves such a pair
            ' unswapped when it ends the text.
            If i > 0 AndAlso (chars(i - 1).u = 3784 Or chars(i - 1).u = 3785 Or chars(i - 1).u = 3786 Or chars(i - 1).u = 3787) AndAlso i < text.Length - 1 Then
                If chars(i).u = 3764 Or chars(i).u = 3765 Or chars(i).u = 3766 Or chars(i).u = 3767 Or chars(i).u = 3768 Or chars(i).u = 3769 Or chars(i).u = 3789 Then
                    tem = chars(i - 1).u
                    chars(i - 1).u = chars(i).u
                    chars(i).u = tem
                End If
            End If
        Next
        ' controller only changes b and w of chars, so the u values set above are what the output
        ' loop writes.
        Me.controller(chars) 'Start LineBreaking

        tempword = "" 'Convert LaoChar to String including unvisible characters
        oldchar = Chr(0)
        newchar = Chr(0)
        ' Writes each character, then decides on a separator after it. No separator is ever added
        ' after the last character, because each branch checks i < chars.Length - 1.
        For i = 0 To chars.Length - 1
            tempword &= Convert.ToChar(chars(i).u)
            If i < chars.Length - 1 Then
                ' An entry without b = 1 that is followed by code 3759 or 3782 gets 8203 appended,
                ' so the separator falls just before that code.
                If chars(i).b <> 1 Then
                    If (chars(i + 1).u = 3759) Or (chars(i + 1).u = 3782) Then
                        tempword &= Convert.ToChar(8203)

                    End If
                End If
            End If
            ' With b = 1, the separator goes after this character unless the character is itself
            ' 8203 or the next one already is, so an existing separator is not doubled.
            If chars(i).b = 1 And chars(i).u <> 8203 And i < chars.Length - 1 Then
                If chars(i + 1).u <> 8203 Then
                    tempword &= Convert.ToChar(8203)
                End If
            ElseIf i < chars.Length - 1 And chars(i).u <> 8203 Then
                If Not Me.isLao(chars(i).u) And Me.isLao(chars(i + 1).u) Then
                    tempword &= Convert.ToChar(8203)
                ElseIf Me.isLao(chars(i).u) And Not Me.isLao(chars(i + 1).u) Then
                    tempword &= Convert.ToChar(8203)
                End If
            End If
        Next
        lineBreaking = tempword
    End Function
    ''' <summary>
    ''' True for code points 3712 through 3805 inclusive. lineBreaking uses it to place separators
    ''' at changes of range.
    ''' </summary>
    Public Function isLao(ByVal u As Integer) As Boolean
        If (u >= 3712 And u <= 3805) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the codes into input, runs the five stages and copies b and w back into array by
    ''' index. The order matters: filterInput copies the pb and w that classifyInput wrote, and
    ''' reOrder sorts by those classifyInput w values, so it must run before testConditions replaces
    ''' w with pattern weights. unFilterInput comes last to bring the list results back into input.
    ''' </summary>
    Public Sub controller(ByVal array() As collLaoChar)
        Dim i As Integer = 0

        count = array.Length             'Count letters of text
        ' ReDim input(count) gives count + 1 entries. The last entry gets a new LaoChar but no
        ' code from array.
        ReDim input(CInt(count))
        For i = 0 To count
            input(i) = New LaoChar          'Create next laochar object
        Next
        For i = 0 To count - 1
            input(i).u = array(i).u       'Copy letters to array input
        Next

        Call Me.classifyInput()
        Call Me.filterInput()
        Call Me.reOrder()
        Call Me.testConditions()
        Call Me.unFilterInput()

        ' array.Length is the original character count, so only the real characters receive b and
        ' w, and the extra trailing input entry is dropped.
        For i = 0 To array.Length - 1       'Copy array input to array collLaoChar
            array(i).b = input(i).b
            array(i).w = input(i).w
        Next
    End Sub

    'SUB-Functions

    Private Function loadMapping() As Byte ' File Excistence Test
        ' Returns 1 after reading the file and 0 when it does not exist; the path is relative to
        ' the current directory. Layout: two leading bytes are skipped, then come twelve tables of
        ' 5, 1, 29, 4, 2, 7, 4, 3, 3, 8, 6 and 3 values. Each value is two bytes, low byte first,
        ' and four bytes separate consecutive tables, which makes 196 bytes in all.
        Dim i As Integer = 0
        Dim fn As String

        fn = ".\SpellChkData\linebreakalgo.txt"
        If System.IO.File.Exists(fn) = True Then
            Dim fs As New IO.FileStream(fn, IO.FileMode.Open, IO.FileAccess.Read)
            ' initMapping must run before the reads, because the Mapping rows are Nothing until it
            ' allocates them.
            Call initMapping()
            fs.ReadByte()
            fs.ReadByte()
            For i = 0 To 4
                ' Two bytes combine low first: bytes 2 and 3 give 2 + 3 * 256 = 770. Past the end
                ' of the file ReadByte returns -1, so a short file yields -1 + -1 * 256 = -257 for
                ' each missing value rather than an error.
                Me.Mapping(0)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            ' These four bytes lie between two tables and are read only to move past them; the
            ' same gap precedes every later table.
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 0
                Me.Mapping(1)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 28
                Me.Mapping(2)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 3
                Me.Mapping(3)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 1
                Me.Mapping(4)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 6
                Me.Mapping(5)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 3
                Me.Mapping(6)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 2
                Me.Mapping(7)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 2
                Me.Mapping(8)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 7
                Me.Mapping(9)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 5
                Me.Mapping(10)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            For i = 0 To 3
                fs.ReadByte()
            Next
            For i = 0 To 2
                Me.Mapping(11)(i) = fs.ReadByte + fs.ReadByte * 256
            Next
            fs.Close()
            Return 1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' These row lengths must match both the read counts in loadMapping and the k limits in
    ''' classifyInput: 5, 1, 29, 4, 2, 7, 4, 3, 3, 8, 6 and 3. A longer file table would otherwise
    ''' index past the row.
    ''' </summary>
    Private Sub initMapping()
        Me.Mapping(0) = New Integer(4) {}
        Me.Mapping(1) = New Integer(0) {}
        Me.Mapping(2) = New Integer(28) {}
        Me.Mapping(3) = New Integer(3) {}
        Me.Mapping(4) = New Integer(1) {}
        Me.Mapping(5) = New Integer(6) {}
        Me.Mapping(6) = New Integer(3) {}
        Me.Mapping(7) = New Integer(2) {}
        Me.Mapping(8) = New Integer(2) {}
        Me.Mapping(9) = New Integer(7) {}
        Me.Mapping(10) = New Integer(5) {}
        Me.Mapping(11) = New Integer(2) {}
    End Sub

    ''' <summary>
    ''' For each input entry, writes into pb the code of each table that contains u, in table order,
    ''' using j as the next free pb slot. Table 0 gives 1 to 5, table 1 gives 51, table 2 gives ten
    ''' times the position (0 to 280), table 3 gives 52 and table 4 gives 53. Table 5 gives 11 to
    ''' 17, table 6 gives 54, table 7 gives 21 to 23, table 8 gives 31 to 33, table 9 gives 55,
    ''' table 10 gives 56 and table 11 gives 41 to 43.
    ''' </summary>
    Private Sub classifyInput()
        Dim i As Integer = 0 'all purposes
        Dim j, k As Integer
        j = 0
        k = 0
        For i = 0 To Me.input.Length - 1
            ' j and k restart for each character, so a character found in two tables gets its
            ' first code in pb(0) and its second in pb(1). For example, position 2 in table 0 and
            ' position 4 in table 2 give pb(0) = 3 and pb(1) = 40.
            j = 0
            k = 0
            ' Do ... Loop While runs the body before testing, so position 0 is checked every time,
            ' and the While limit is the last index of that row.
            Do
                If Me.input(i).u = Me.Mapping(0)(k) Then
                    Me.input(i).pb(j) = (k + 1)
                    j += 1
                End If
                k += 1
            Loop While (k <= 4)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(1)(k) Then
                    Me.input(i).pb(j) = 51
                    j += 1
                End If
                k += 1
            Loop While (k <= 0)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(2)(k) Then
                    ' Table 2 codes are multiples of 10, which is how the condition functions
                    ' recognise them with Mod 10 = 0. Position 0 gives code 0, which passes the
                    ' same test.
                    Me.input(i).pb(j) = (k * 10)
                    j += 1
                End If
                k += 1
            Loop While (k <= 28)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(3)(k) Then
                    Me.input(i).pb(j) = 52
                    j += 1
                End If
                ' w becomes 1 for u = 3772 whether or not the table matched. A later table can
                ' overwrite w, so the last assignment reached for a character decides its w.
                If Me.input(i).u = 3772 Then
                    Me.input(i).w = 1
                End If
                k += 1
            Loop While (k <= 3)
            k = 0
            Do
                ' Tables 4, 5 and 6 set w to 2, 3 and 4 on a match, and the fixed codes 3772, 3773
                ' and 3762 set 1, 5 and 6. These w values are the sort keys reOrder uses.
                If Me.input(i).u = Me.Mapping(4)(k) Then
                    Me.input(i).pb(j) = 53
                    j += 1
                    Me.input(i).w = 2
                End If
                k += 1
            Loop While (k <= 1)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(5)(k) Then
                    ' The code is 11 plus the position, so position 3 in this table gives 14.
                    Me.input(i).pb(j) = 11 + k
                    j += 1
                    Me.input(i).w = 3
                End If
                k += 1
            Loop While (k <= 6)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(6)(k) Then
                    Me.input(i).pb(j) = 54
                    j += 1
                    Me.input(i).w = 4
                End If
                k += 1
            Loop While (k <= 3)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(7)(k) Then
                    Me.input(i).pb(j) = 21 + k
                    j += 1
                End If
                If Me.input(i).u = 3773 Then
                    Me.input(i).w = 5
                End If
                k += 1
            Loop While (k <= 2)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(8)(k) Then
                    Me.input(i).pb(j) = 31 + k
                    j += 1
                End If
                If Me.input(i).u = 3762 Then
                    Me.input(i).w = 6
                End If
                k += 1
            Loop While (k <= 2)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(9)(k) Then
                    Me.input(i).pb(j) = 55
                    j += 1
                End If
                k += 1
            Loop While (k <= 7)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(10)(k) Then
                    Me.input(i).pb(j) = 56
                    j += 1
                End If
                k += 1
            Loop While (k <= 5)
            k = 0
            Do
                If Me.input(i).u = Me.Mapping(11)(k) Then
                    Me.input(i).pb(j) = 41 + k
                    j += 1
                End If
                k += 1
            Loop While (k <= 2)
        Next
    End Sub

    ''' <summary>
    ''' Builds list from the input entries with u from 3713 to 3805. It also sets b = 1 on input
    ''' entries next to each gap left by the other characters.
    ''' </summary>
    Private Sub filterInput()
        Dim i As Integer = 0 'all purposes
        ' The first pass only counts, so list can be sized: count + 1 as the upper bound gives
        ' count + 2 entries, and the last two stay fresh LaoChar objects.
        count = 0
        For i = 0 To Me.input.Length - 1
            If Me.input(i).u >= 3713 And Me.input(i).u <= 3805 Then
                count += 1
            End If
        Next
        ReDim list(CInt(count + 1))
        For i = 0 To Me.list.Length - 1
            Me.list(i) = New LaoChar
        Next
        count = 0
        For i = 0 To Me.input.Length - 1
            If Me.input(i).u >= 3713 And Me.input(i).u <= 3805 Then
                Me.list(CInt(count)).u = Me.input(i).u
                Me.list(CInt(count)).w = Me.input(i).w
                ' ps keeps the input index, which unFilterInput uses to put the entry back.
                Me.list(CInt(count)).ps = i
                Me.list(CInt(count)).pb = Me.input(i).pb
                count += 1
            ElseIf count = 0 Then

            Else
                ' An excluded character sets b = 1 on the kept character before it, and on itself
                ' when a kept one follows. For example, codes 3713, 32, 3714 give list entries
                ' 3713 (ps 0) and 3714 (ps 2). At i = 1, input(0).b and input(1).b become 1, so
                ' lineBreaking writes 3713, 8203, 32, 8203, 3714.
                If Me.input(i - 1).u >= 3713 And Me.input(i - 1).u <= 3805 Then
                    Me.input(i - 1).b = 1
                End If
                ' AndAlso stops input(i + 1) from being read when i is the last index.
                If i + 1 <= Me.input.Length - 1 AndAlso Me.input(i + 1).u >= 3713 AndAlso Me.input(i + 1).u <= 3805 Then
                    Me.input(i).b = 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds runs in list that begin at an entry whose pb(0) is 52, 53, 54, 11 to 17, 23 or 31, and
    ''' sorts each run by w with bubbleSort.
    ''' </summary>
    Private Sub reOrder()
        Dim i As Integer = 0 'all purposes
        Dim first, last As Integer
        first = 0
        last = 0
        For i = 0 To Me.list.Length - 1
            If Me.list(i).pb(0) = 52 Or Me.list(i).pb(0) = 53 Or Me.list(i).pb(0) = 54 Or (Me.list(i).pb(0) >= 11 And Me.list(i).pb(0) <= 17) Or Me.list(i).pb(0) = 23 Or Me.list(i).pb(0) = 31 Then
                first = i
                ' The run grows while the current entry has no multiple of 10 in pb(0) to pb(3),
                ' its pb(0) is not 32, 33, 41 to 43 or 1 to 5, and the end of list is not reached.
                ' The entry that stops it is left out by passing last - 1.
                While (Me.list(i).pb(0) Mod 10 <> 0 And Me.list(i).pb(1) Mod 10 <> 0 And Me.list(i).pb(2) Mod 10 <> 0 And Me.list(i).pb(3) Mod 10 <> 0 And Me.list(i).pb(0) <> 32 And Me.list(i).pb(0) <> 33 And Me.list(i).pb(0) <> 41 And Me.list(i).pb(0) <> 42 And Me.list(i).pb(0) <> 43 And i < Me.list.Length - 1 And (Me.list(i).pb(0) < 1 Or Me.list(i).pb(0) > 5))
                    ' Changing i here carries into the For loop, so scanning resumes after the
                    ' stopping entry and runs do not overlap. For example, entries 5 and 6 with w
                    ' 4 and 3 and a stop at 7 give bubbleSort(5, 6), which puts them in w order 3,
                    ' 4.
                    i += 1
                End While
                last = i
                Me.bubbleSort(first, last - 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sorts list(start) to list(last) into ascending w with adjacent swaps. Entries with equal w
    ''' keep their order, because only a strictly larger w moves. start = last, or last below start,
    ''' leaves list unchanged.
    ''' </summary>
    Private Sub bubbleSort(ByVal start As Integer, ByVal last As Integer)
        Dim i, j, e As Integer   'all purposes
        Dim s As New LaoChar
        If start = last Then

        Else
            For i = start To last - 1
                For j = start To last - 1
                    If Me.list(j).w > Me.list(j + 1).w Then
                        ' ps is exchanged before the entries, so after the swap each slot still
                        ' holds the ps it had. The entries change places while the ps sequence
                        ' stays in input order. unFilterInput therefore writes the sorted entries
                        ' into the original positions, and the b and w set on an entry later land
                        ' at its new position.
                        e = Me.list(j).ps
                        Me.list(j).ps = Me.list(j + 1).ps
                        Me.list(j + 1).ps = e
                        s = Me.list(j)
                        Me.list(j) = Me.list(j + 1)
                        Me.list(j + 1) = s
                    End If
                Next
            Next
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------------------------
    Private Function conditionOne(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK
        ' Each condition function matches a fixed sequence of pb codes from list(start). start is
        ' ByRef and moves past each matched entry even when the match later fails. With collBit =
        ' 1, matched entries also get a new w. The result is 1 once the required part matched, and
        ' oFlag becomes 1 when certain optional entries follow. Here: pb(0) of 1, 2 or 3, the 51
        ' step, then an entry with a multiple of 10 in pb(0) or pb(1), which makes the result 1.
        conditionOne = 0
        If Me.list(start).pb(0) = 1 Or Me.list(start).pb(0) = 2 Or Me.list(start).pb(0) = 3 Then
            If collBit = 1 Then
                ' w is 20 + pb(0), so a leading 3 gets w = 23.
                Me.list(start).w = 20 + Me.list(start).pb(0)
            End If
            start += 1
            ' The 51 step, shared by all the condition functions: an entry with pb(0) = 51 is
            ' consumed, with w = 1, only when the next entry's pb(0) is 30, 70, 120, 190, 210, 220
            ' or 230. Otherwise start stays on it, and the multiple-of-10 test that follows runs
            ' against the 51 entry itself.
            If Me.list(start).pb(0) = 51 Then
                If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                    If collBit = 1 Then
                        Me.list(start).w = 1
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
                conditionOne = 1
                ' Each optional step from here is tried once, in this order, and sets oFlag: 52,
                ' 11 or 12, 54, 31, 55, 56 followed by 43, and 41 to 43. A step that does not
                ' match does not stop the later ones.
                If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 11 Or Me.list(start).pb(0) = 12 Then 'PRE
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 54 Then 'AR
                    If collBit = 1 Then
                        Me.list(start).w = 250
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 31 Then ' OV1
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    oFlag = 1
                End If

                ' 55 is looked for in pb(1) to pb(3), not pb(0). classifyInput fills pb in table
                ' order, so such an entry also matched an earlier table.
                If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then 'PO
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                ' This looks one entry ahead and consumes only the 56 entry; the 43 entry after it
                ' is then taken by the next step with w = 300.
                If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then 'OV2
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                    If collBit = 1 Then
                        Me.list(start).w = 300
                    End If
                    start += 1
                    oFlag = 1
                End If
            End If
        End If
    End Function

    Private Function conditionTwo(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte ' PR
        ' Needs pb(0) = 1, the 51 step, a multiple of 10, an optional 52, then 13 or 14, an
        ' optional 54, and an entry with pb(1) = 22. Only that last entry makes the result 1, with
        ' w = 42. A 55, a 56 with 43 after it, and 41 to 43 may follow and set oFlag.
        conditionTwo = 0
        If Me.list(start).pb(0) = 1 Then '  PRE
            If collBit = 1 Then
                Me.list(start).w = 20 + Me.list(start).pb(0)
            End If
            start += 1
            If Me.list(start).pb(0) = 51 Then ' AR
                If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                    If collBit = 1 Then
                        Me.list(start).w = 1
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
                If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 13 Or Me.list(start).pb(0) = 14 Then ' PR
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    If Me.list(start).pb(0) = 54 Then
                        If collBit = 1 Then
                            Me.list(start).w = 250
                        End If
                        start += 1
                    End If
                    If Me.list(start).pb(1) = 22 Then
                        If collBit = 1 Then 'OS
                            Me.list(start).w = 20 + Me.list(start).pb(1)
                        End If
                        start += 1
                        conditionTwo = 1
                        If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then ' PO
                            If collBit = 1 Then
                                Me.list(start).w = 200
                            End If
                            start += 1
                            oFlag = 1
                        End If
                        If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2
                            If collBit = 1 Then
                                Me.list(start).w = 200
                            End If
                            start += 1
                            oFlag = 1
                        End If
                        If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                            If collBit = 1 Then
                                Me.list(start).w = 300
                            End If
                            start += 1
                            oFlag = 1
                        End If
                    End If
                End If
            End If
        End If
    End Function
    Private Function conditionThree(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK
        ' Needs pb(0) = 1, the 51 step, a multiple of 10, an optional 52, an optional 31, and then
        ' 32, which makes the result 1 with w = 52. No step here sets oFlag, so testConditions
        ' records lastx = 0 after this match.
        conditionThree = 0
        If Me.list(start).pb(0) = 1 Then '  PRE
            If collBit = 1 Then
                Me.list(start).w = 20 + Me.list(start).pb(0)
            End If
            start += 1
            If Me.list(start).pb(0) = 51 Then ' AR
                If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                    If collBit = 1 Then
                        Me.list(start).w = 1
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
                If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 31 Then ' OV1 + X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 32 Then ' OV2+X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    conditionThree = 1
                End If
            End If
        End If
    End Function
    Private Function conditionFour(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK
        ' Needs pb(0) = 1, the 51 step, a multiple of 10, an optional 52, then 16 (w = 36), an
        ' optional 54, and 31. The 31 entry makes the result 1, and an optional 55, a 56 with 43
        ' after it, and 41 to 43 set oFlag.
        conditionFour = 0
        If Me.list(start).pb(0) = 1 Then '  PRE
            If collBit = 1 Then
                Me.list(start).w = 20 + Me.list(start).pb(0)
            End If
            start += 1
            If Me.list(start).pb(0) = 51 Then ' AR
                If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                    If collBit = 1 Then
                        Me.list(start).w = 1
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
                If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 16 Then ' PR + X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    If Me.list(start).pb(0) = 54 Then
                        If collBit = 1 Then
                            Me.list(start).w = 250
                        End If
                        start += 1
                    End If
                    If Me.list(start).pb(0) = 31 Then ' OV2+X
                        If collBit = 1 Then
                            Me.list(start).w = 20 + Me.list(start).pb(0)
                        End If
                        start += 1
                        conditionFour = 1
                        If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then ' PO
                            If collBit = 1 Then
                                Me.list(start).w = 200
                            End If
                            start += 1
                            oFlag = 1
                        End If
                        If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2
                            If collBit = 1 Then
                                Me.list(start).w = 200
                            End If
                            start += 1
                            oFlag = 1
                        End If
                        If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                            If collBit = 1 Then
                                Me.list(start).w = 300
                            End If
                            start += 1
                            oFlag = 1
                        End If
                    End If
                End If
            End If
        End If
    End Function
    Private Function conditionFive(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK
        ' Needs pb(0) of 1 or 2, the 51 step, a multiple of 10, an optional 52, then 17, an
        ' optional 54, and an entry with 55 in pb(1) to pb(3). That entry makes the result 1 with
        ' w = 200. A following 56 with 43 after it, and 41 to 43, set oFlag.
        conditionFive = 0
        If Me.list(start).pb(0) = 1 Or Me.list(start).pb(0) = 2 Then '  PR Pre
            If collBit = 1 Then
                Me.list(start).w = 20 + Me.list(start).pb(0)
            End If
            start += 1
            If Me.list(start).pb(0) = 51 Then ' AR
                If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                    If collBit = 1 Then
                        Me.list(start).w = 1
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
                If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 17 Then ' NU + X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    If Me.list(start).pb(0) = 54 Then ' AR
                        If collBit = 1 Then
                            Me.list(start).w = 250
                        End If
                        start += 1
                    End If
                    If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then
                        If collBit = 1 Then
                            Me.list(start).w = 200
                        End If
                        start += 1
                        conditionFive = 1
                        If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2
                            If collBit = 1 Then
                                Me.list(start).w = 200
                            End If
                            start += 1
                            oFlag = 1
                        End If
                        If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                            If collBit = 1 Then
                                Me.list(start).w = 300
                            End If
                            start += 1
                            oFlag = 1
                        End If
                    End If
                End If
            End If
        End If
    End Function

    Private Function conditionThirteen(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK
        ' Needs pb(0) = 1, the 51 step and a multiple of 10, then an optional 52, 17 and 54 in
        ' that order, and finally 23, which makes the result 1 with w = 43. oFlag is not set here.
        conditionThirteen = 0    'PR+X
        If Me.list(start).pb(0) = 1 Then '  PRE
            If collBit = 1 Then
                Me.list(start).w = 20 + Me.list(start).pb(0)
            End If
            start += 1
            If Me.list(start).pb(0) = 51 Then ' AR
                If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                    If collBit = 1 Then
                        Me.list(start).w = 1
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then 'AR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
                If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 17 Then 'NU
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 54 Then ' AR
                    If collBit = 1 Then
                        Me.list(start).w = 250
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 23 Then 'OS+X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    conditionThirteen = 1
                    start += 1
                End If
            End If
        End If
    End Function
    Private Function conditionFourteen(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'ok
        ' Needs pb(0) = 3, the 51 step, a multiple of 10, an optional 52, and 17; the 17 entry (w
        ' = 37) makes the result 1. An optional 54 and 55 after it are still consumed, which moves
        ' the boundary testConditions sets, but neither sets oFlag.
        conditionFourteen = 0
        If Me.list(start).pb(0) = 3 Then '  POST
            If collBit = 1 Then
                Me.list(start).w = 20 + Me.list(start).pb(0)
            End If
            start += 1
            If Me.list(start).pb(0) = 51 Then ' AR
                If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                    If collBit = 1 Then
                        Me.list(start).w = 1
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
                If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 17 Then ' NU
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    conditionFourteen = 1
                    If Me.list(start).pb(0) = 54 Then ' AR
                        If collBit = 1 Then
                            Me.list(start).w = 250
                        End If
                        start += 1
                    End If
                    If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then ' PO
                        If collBit = 1 Then
                            Me.list(start).w = 200
                        End If
                        start += 1
                    End If


                End If
            End If
        End If
    End Function

    Private Function conditionSix(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte ' Pre+X
        ' Needs pb(0) of 2 or 3, the 51 step, a multiple of 10, an optional 52 and 54, then 32 (w
        ' = 52), which makes the result 1. oFlag is not set here.
        conditionSix = 0
        If Me.list(start).pb(0) = 2 Or Me.list(start).pb(0) = 3 Then '  Pre + X
            If collBit = 1 Then
                Me.list(start).w = 20 + Me.list(start).pb(0)
            End If
            start += 1
            If Me.list(start).pb(0) = 51 Then ' AR
                If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                    If collBit = 1 Then
                        Me.list(start).w = 1
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
                If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 54 Then ' AR
                    If collBit = 1 Then
                        Me.list(start).w = 250
                    End If
                    start += 1
                End If
                If Me.list(start).pb(0) = 32 Then ' Ov2 + X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    conditionSix = 1
                End If
            End If
        End If
    End Function

    Private Function conditionSeven(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK POW1
        ' Needs pb(0) of 4 or 5, the 51 step and a multiple of 10, and the result is 1 at that
        ' point. Every later step is optional and sets oFlag: 52, 54, pb(2) = 21 (w = 41), 56 with
        ' 43 after it, and 41 to 43.
        conditionSeven = 0
        If Me.list(start).pb(0) = 4 Or Me.list(start).pb(0) = 5 Then '  POW1
            If collBit = 1 Then
                Me.list(start).w = 20 + Me.list(start).pb(0)
            End If
            start += 1
            If Me.list(start).pb(0) = 51 Then ' AR
                If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                    If collBit = 1 Then
                        Me.list(start).w = 1
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
                conditionSeven = 1
                If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 54 Then ' AR
                    If collBit = 1 Then
                        Me.list(start).w = 250
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(2) = 21 Then ' OP1
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(2)
                    End If
                    start += 1
                    oFlag = 1
                End If
                If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2 + X
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                    If collBit = 1 Then
                        Me.list(start).w = 300
                    End If
                    start += 1
                    oFlag = 1
                End If
            End If
        End If
    End Function

    Private Function conditionEight(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK     POW2
        ' Has no leading entry: the 51 step, a multiple of 10, an optional 52, then 53, which
        ' makes the result 1. The 53 entry gets w = 53 - 27 = 26. An optional 54, 55, 56 with 43
        ' after it, and 41 to 43 set oFlag.
        conditionEight = 0
        If Me.list(start).pb(0) = 51 Then ' AR
            If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                If collBit = 1 Then
                    Me.list(start).w = 1
                End If
                start += 1
            End If
        End If
        If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
            If collBit = 1 Then
                Me.list(start).w = 0
            End If
            start += 1
            If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                If collBit = 1 Then
                    Me.list(start).w = 2
                End If
                start += 1
            End If
            If Me.list(start).pb(0) = 53 Then 'POW2
                If collBit = 1 Then
                    Me.list(start).w = Me.list(start).pb(0) - 27
                End If
                start += 1
                conditionEight = 1
                If Me.list(start).pb(0) = 54 Then ' AR
                    If collBit = 1 Then
                        Me.list(start).w = 250
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then 'PO
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                    If collBit = 1 Then
                        Me.list(start).w = 300
                    End If
                    start += 1
                    oFlag = 1
                End If
            End If
        End If
    End Function

    Private Function conditionNine(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK
        ' The 51 step, a multiple of 10, an optional 52 (given w = 0 here), then pb(0) from 11 to
        ' 15, which makes the result 1. An optional 54, 31, 55, 56 with 43 after it, and 41 to 43
        ' set oFlag.
        conditionNine = 0 ' OV1 + X
        If Me.list(start).pb(0) = 51 Then ' AR
            If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                If collBit = 1 Then
                    Me.list(start).w = 1
                End If
                start += 1
            End If
        End If
        If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then 'AR
            If collBit = 1 Then
                Me.list(start).w = 0
            End If
            start += 1
            If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
            End If
            If Me.list(start).pb(0) >= 11 And Me.list(start).pb(0) <= 15 Then ' PRE + X
                If collBit = 1 Then
                    Me.list(start).w = 20 + Me.list(start).pb(0)
                End If
                start += 1
                conditionNine = 1
                If Me.list(start).pb(0) = 54 Then ' AR
                    If collBit = 1 Then
                        Me.list(start).w = 250
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 31 Then 'OV1 + X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then ' PO
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                    If collBit = 1 Then
                        Me.list(start).w = 300
                    End If
                    start += 1
                    oFlag = 1
                End If
            End If
        End If
    End Function

    Private Function conditionTen(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK
        ' The result comes from bFlag, which is assigned at the end. The sequence is the 51 step,
        ' a multiple of 10, an optional 52, then 16 or 17, an optional 54, and for 17 only an
        ' optional pb(2) = 21. An entry with 55 in pb(1) to pb(3) then sets bFlag. flag records
        ' that the entry was 17, and the steps for 56 with 43 after it and for 41 to 43 run only
        ' after the 55 entry.
        Dim flag As Byte = 0               'NU or PRE+X
        Dim bFlag As Byte = 0
        conditionTen = 0
        If Me.list(start).pb(0) = 51 Then ' AR
            If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                If collBit = 1 Then
                    Me.list(start).w = 1
                End If
                start += 1
            End If
        End If
        If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
            If collBit = 1 Then
                Me.list(start).w = 0
            End If
            start += 1
            If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                If collBit = 1 Then
                    Me.list(start).w = 2
                End If
                start += 1
            End If
            If Me.list(start).pb(0) = 16 Or Me.list(start).pb(0) = 17 Then 'PR+X / NU+X
                If Me.list(start).pb(0) = 17 Then
                    flag = 1
                End If
                If collBit = 1 Then
                    Me.list(start).w = 20 + Me.list(start).pb(0)
                End If
                start += 1
                If Me.list(start).pb(0) = 54 Then ' AR
                    If collBit = 1 Then
                        Me.list(start).w = 250
                    End If
                    start += 1
                End If
                If flag = 1 Then
                    If Me.list(start).pb(2) = 21 Then ' OP1 + X
                        If collBit = 1 Then
                            Me.list(start).w = 20 + Me.list(start).pb(2)
                        End If
                        start += 1
                    End If
                End If
                If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then ' PO
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    bFlag = 1
                    If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2
                        If collBit = 1 Then
                            Me.list(start).w = 200
                        End If
                        start += 1
                        oFlag = 1
                    End If
                    If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                        If collBit = 1 Then
                            Me.list(start).w = 300
                        End If
                        start += 1
                        oFlag = 1
                    End If
                End If
            End If
        End If
        conditionTen = bFlag
    End Function

    Private Function conditionFifteen(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK OV1 + X AR
        ' The 51 step, a multiple of 10, an optional 52 (w = 0), then 16, an optional 54, pb(2) =
        ' 21 and 32 in that order. Only the 32 entry makes the result 1, so a match takes at least
        ' four entries, and oFlag is not set.
        conditionFifteen = 0
        If Me.list(start).pb(0) = 51 Then ' AR
            If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                If collBit = 1 Then
                    Me.list(start).w = 1
                End If
                start += 1
            End If
        End If
        If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
            If collBit = 1 Then
                Me.list(start).w = 0
            End If
            start += 1
            If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                If collBit = 1 Then
                    Me.list(start).w = 0
                End If
                start += 1
            End If
            If Me.list(start).pb(0) = 16 Then ' PR + X
                If collBit = 1 Then
                    Me.list(start).w = 20 + Me.list(start).pb(0)
                End If
                start += 1
                If Me.list(start).pb(0) = 54 Then
                    If collBit = 1 Then
                        Me.list(start).w = 250
                    End If
                    start += 1
                End If
                If Me.list(start).pb(2) = 21 Then ' OP1 + X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(2)
                    End If
                    start += 1
                    If Me.list(start).pb(0) = 32 Then ' OV2
                        If collBit = 1 Then
                            Me.list(start).w = 20 + Me.list(start).pb(0)
                        End If
                        start += 1
                        conditionFifteen = 1
                    End If
                End If
            End If
        End If
    End Function

    Private Function conditionEleven(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK
        ' The 51 step and a multiple of 10, then one of two branches, each of which makes the
        ' result 1: an entry with pb(2) = 21, or one with pb(1) = 22 or pb(0) = 23. A 52 and a 54
        ' may come before the branch entry. After either branch, a 55, a 56 with 43 after it, and
        ' 41 to 43 may follow and set oFlag.
        conditionEleven = 0
        If Me.list(start).pb(0) = 51 Then ' AR
            If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                If collBit = 1 Then
                    Me.list(start).w = 1
                End If
                start += 1
            End If
        End If
        If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
            If collBit = 1 Then
                Me.list(start).w = 0
            End If
            start += 1
            If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                ' A 52 entry that also has pb(2) = 21 is taken as the 52 step in two cases. One is
                ' when the look-ahead finds, past an optional 54, another pb(2) = 21 entry with 55
                ' in pb(1) to pb(3) after it. The other is when it finds an entry with pb(0) = 23
                ' or pb(1) = 22. Otherwise start stays on it, so the pb(2) = 21 test below can
                ' take it. i is a local look-ahead index and start does not move while looking.
                Dim i As Integer = start
                If Me.list(i).pb(2) = 21 Then ' OP1 + X
                    If Me.list(i + 1).pb(0) = 54 Then
                        i += 1 ' AR
                    End If
                    If Me.list(i + 1).pb(2) = 21 Then ' OP1 + X
                        If Me.list(i + 2).pb(1) = 55 Or Me.list(i + 2).pb(2) = 55 Or Me.list(i + 2).pb(3) = 55 Then 'BR
                            If collBit = 1 Then
                                Me.list(start).w = 2
                            End If
                            start += 1
                        End If
                    ElseIf Me.list(i + 1).pb(0) = 23 Or Me.list(i + 1).pb(1) = 22 Then 'OS
                        If collBit = 1 Then
                            Me.list(start).w = 2
                        End If
                        start += 1
                    End If
                Else
                    If collBit = 1 Then
                        Me.list(start).w = 2
                    End If
                    start += 1
                End If
            End If
            If Me.list(start).pb(0) = 54 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 250
                End If
                start += 1
            End If
            If Me.list(start).pb(2) = 21 Then ' OP1 + X
                If collBit = 1 Then
                    Me.list(start).w = 20 + Me.list(start).pb(2)
                End If
                start += 1
                conditionEleven = 1
                ' After the 21 entry, a 31 or a 23 is consumed and sets oFlag.
                If Me.list(start).pb(0) = 31 Then ' OV1 + X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    oFlag = 1
                ElseIf Me.list(start).pb(0) = 23 Or Me.list(start).pb(0) = 31 Then 'OS + X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    start += 1
                    oFlag = 1
                ElseIf Me.list(start).pb(0) = 33 Then 'CM + X
                    If collBit = 1 Then
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                    conditionEleven = 0
                    oFlag = 0
                    If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then
                        If collBit = 1 Then
                            Me.list(start).w = 200
                        End If
                        start += 1
                        conditionEleven = 1
                    End If
                End If
                If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then ' PO
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                    If collBit = 1 Then
                        Me.list(start).w = 300
                    End If
                    start += 1
                    oFlag = 1
                End If
            ElseIf Me.list(start).pb(1) = 22 Or Me.list(start).pb(0) = 23 Then 'OS+X
                If collBit = 1 Then
                    If Me.list(start).pb(2) = 21 Then
                        Me.list(start).w = 20 + Me.list(start).pb(2)
                    ElseIf Me.list(start).pb(1) = 22 Then
                        Me.list(start).w = 20 + Me.list(start).pb(1)
                    Else
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                End If
                start += 1
                conditionEleven = 1
                If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then ' PO
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
                If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                    If collBit = 1 Then
                        Me.list(start).w = 300
                    End If
                    start += 1
                    oFlag = 1
                End If
            End If
        End If
    End Function

    Private Function conditionTwelve(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte 'OK  OV2+ X, CM X, OS+X
        ' The 51 step, a multiple of 10, an optional 52 and 54, and an optional entry with pb(2) =
        ' 21, pb(0) = 23 or pb(1) = 22. That entry gets w of 41, 42 or 20 + pb(0), checked in that
        ' priority. Then 32, 31 or 33 makes the result 1.
        conditionTwelve = 0
        If Me.list(start).pb(0) = 51 Then ' AR
            If (Me.list(start + 1).pb(0) = 30 Or Me.list(start + 1).pb(0) = 70 Or Me.list(start + 1).pb(0) = 120 Or Me.list(start + 1).pb(0) = 190 Or Me.list(start + 1).pb(0) = 210 Or Me.list(start + 1).pb(0) = 220 Or Me.list(start + 1).pb(0) = 230) Then
                If collBit = 1 Then
                    Me.list(start).w = 1
                End If
                start += 1
            End If
        End If
        If Me.list(start).pb(0) Mod 10 = 0 Or Me.list(start).pb(1) Mod 10 = 0 Then ' AR
            If collBit = 1 Then
                Me.list(start).w = 0
            End If
            start += 1
            If Me.list(start).pb(0) = 52 Or Me.list(start).pb(1) = 52 Then 'BR
                If collBit = 1 Then
                    Me.list(start).w = 2
                End If
                start += 1
            End If
            If Me.list(start).pb(0) = 54 Then ' AR
                If collBit = 1 Then
                    Me.list(start).w = 250
                End If
                start += 1
            End If
            If Me.list(start).pb(2) = 21 Or Me.list(start).pb(0) = 23 Or Me.list(start).pb(1) = 22 Then ' OP1+X OS+X
                If collBit = 1 Then
                    If Me.list(start).pb(2) = 21 Then
                        Me.list(start).w = 20 + Me.list(start).pb(2)
                    ElseIf Me.list(start).pb(1) = 22 Then
                        Me.list(start).w = 20 + Me.list(start).pb(1)
                    Else
                        Me.list(start).w = 20 + Me.list(start).pb(0)
                    End If
                End If
                start += 1
            End If
            ' A 32 entry returns at once, so no trailing step is tried after it.
            If Me.list(start).pb(0) = 32 Then 'OV2+X
                If collBit = 1 Then
                    Me.list(start).w = 20 + Me.list(start).pb(0)
                End If
                conditionTwelve = 1
                start += 1
                Return conditionTwelve
            ElseIf Me.list(start).pb(0) = 31 Then 'OV1 + X
                If collBit = 1 Then
                    Me.list(start).w = 20 + Me.list(start).pb(0)
                End If
                conditionTwelve = 1
                start += 1
                ' A 55 entry is taken here only after 31, and it sets oFlag.
                If Me.list(start).pb(1) = 55 Or Me.list(start).pb(2) = 55 Or Me.list(start).pb(3) = 55 Then ' PO
                    If collBit = 1 Then
                        Me.list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
            ElseIf Me.list(start).pb(0) = 33 Then ' CM+X
                If collBit = 1 Then
                    Me.list(start).w = 20 + Me.list(start).pb(0)
                End If
                conditionTwelve = 1
                start += 1
            End If
            ' These two steps run after any branch and also when none of 32, 31 or 33 matched.
            ' They can then consume entries and set oFlag while the result stays 0.
            If (Me.list(start).pb(0) = 56 Or Me.list(start).pb(1) = 56) And Me.list(start + 1).pb(0) = 43 Then ' OV2
                If collBit = 1 Then
                    Me.list(start).w = 200
                End If
                start += 1
                oFlag = 1
            End If
            If Me.list(start).pb(0) = 41 Or Me.list(start).pb(0) = 42 Or Me.list(start).pb(0) = 43 Then ' POST
                If collBit = 1 Then
                    Me.list(start).w = 300
                End If
                start += 1
                oFlag = 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Walks list from its first entry. At each start f0, it tries all fifteen condition functions
    ''' with collBit = 0 and keeps the match that ends furthest; ties go to the one tried later. It
    ''' then sets the boundary b values and replays the winner with collBit = 1 to write w. The
    ''' While bound, list.Length - 2, is the number of real entries, so no match starts at the two
    ''' extra ones.
    ''' </summary>
    Private Sub testConditions()
        Dim winner As Integer
        Dim f0 As Integer = 0
        ' k is the last index of the best match in this round. It stays 0 only when nothing
        ' matched, because each condition consumes at least two entries before returning 1, so any
        ' match ends at f0 + 1 or later. lastx carries oFlag of the last accepted match into later
        ' rounds, and cnt drives the step-back retry after an unmatched position.
        Dim k, lastx, oFlag As Integer      'Last character
        Dim i As Integer = 0
        k = 0
        lastx = 0
        oFlag = 0
        Dim cnt As Integer = 0
        winner = 0
        While i < Me.list.Length - 2
            k = 0
            winner = 0
            f0 = i
            oFlag = 0
            ' With collBit = 0 the matchers write nothing into list and only move i and oFlag. i -
            ' 1 is then the last entry consumed.
            If conditionOne(i, oFlag, 0) = 1 Then
                ' Using >= lets a later condition with an equal end replace an earlier winner.
                If i - 1 >= k Then
                    k = i - 1
                    ' oFlag is cleared before each try, so lastx holds only what the accepted
                    ' condition set.
                    lastx = oFlag
                    oFlag = 0
                    winner = 1
                End If
            End If
            ' i is reset before each try, because the previous try advanced it even when it
            ' failed.
            i = f0
            oFlag = 0
            If conditionTwo(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 2
                End If
            End If
            i = f0
            oFlag = 0
            If conditionThree(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 3
                End If
            End If
            i = f0
            oFlag = 0
            If conditionFour(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 4
                End If
            End If
            i = f0
            oFlag = 0
            If conditionFive(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 5
                End If
            End If
            i = f0
            oFlag = 0
            If conditionSix(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 6
                End If
            End If
            i = f0
            oFlag = 0
            If conditionSeven(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 7
                End If
            End If
            i = f0
            oFlag = 0
            If conditionEight(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 8
                End If
            End If
            i = f0
            oFlag = 0
            If conditionNine(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 9
                End If
            End If
            i = f0
            oFlag = 0
            If conditionTen(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 10
                End If
            End If
            i = f0
            oFlag = 0
            If conditionEleven(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 11
                End If
            End If
            i = f0
            oFlag = 0
            If conditionTwelve(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 12
                End If
            End If
            i = f0
            oFlag = 0
            If conditionThirteen(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 13
                End If
            End If
            i = f0
            oFlag = 0
            If conditionFourteen(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 14
                End If
            End If
            i = f0
            oFlag = 0
            If conditionFifteen(i, oFlag, 0) = 1 Then
                If i - 1 >= k Then
                    k = i - 1
                    lastx = oFlag
                    oFlag = 0
                    winner = 15
                End If
            End If

            i = f0
            If k = 0 Then
                If cnt = 0 Then
                    ' This point is reached right after a match whose optional trailing entries
                    ' set lastx. The code steps back to that match's last entry, moves its
                    ' boundary one entry earlier and retries from there. i is at least 2 here,
                    ' since that match had k of at least 1 and i was set to k + 1. For example, k
                    ' = 4 with nothing matching at 5 gives i = 4, list(4).b = 0, list(3).b = 1,
                    ' and a new try from 4.
                    If lastx = 1 Then
                        cnt = 1
                        i -= 1
                        Me.list(i).b = 0
                        Me.list(i - 1).b = 1
                        f0 = i
                    Else
                        i = i + 1
                        cnt = 2
                    End If
                ElseIf cnt = 1 Then
                    Me.list(i - 1).b = 0
                    Me.list(i).b = 1
                    i = i + 2
                    cnt = 2
                ElseIf cnt = 2 Then
                    i = i + 1

                End If
            Else                 'BR or EOL
                ' Sets b = 1 on the end of the match and on the entry just before its start (i
                ' equals f0 here). With f0 = 0 there is no entry before the start.
                Me.list(k).b = 1
                If i <> 0 Then
                    Me.list(i - 1).b = 1
                End If
                ' The replay starts from f0 with collBit = 1 and follows the same path as the test
                ' run, because the matchers read only pb and nothing has changed it in between.
                ' The i and oFlag the replay leaves are not used, since i is set from k next.
                If winner = 1 Then
                    conditionOne(i, oFlag, 1)
                ElseIf winner = 2 Then
                    conditionTwo(i, oFlag, 1)
                ElseIf winner = 3 Then
                    conditionThree(i, oFlag, 1)
                ElseIf winner = 4 Then
                    conditionFour(i, oFlag, 1)
                ElseIf winner = 5 Then
                    conditionFive(i, oFlag, 1)
                ElseIf winner = 6 Then
                    conditionSix(i, oFlag, 1)
                ElseIf winner = 7 Then
                    conditionSeven(i, oFlag, 1)

                ElseIf winner = 8 Then
                    conditionEight(i, oFlag, 1)

                ElseIf winner = 9 Then
                    conditionNine(i, oFlag, 1)

                ElseIf winner = 10 Then
                    conditionTen(i, oFlag, 1)

                ElseIf winner = 11 Then
                    conditionEleven(i, oFlag, 1)

                ElseIf winner = 12 Then
                    conditionTwelve(i, oFlag, 1)

                ElseIf winner = 13 Then
                    conditionThirteen(i, oFlag, 1)

                ElseIf winner = 14 Then
                    conditionFourteen(i, oFlag, 1)

                ElseIf winner = 15 Then
                    conditionFifteen(i, oFlag, 1)
                End If
                ' Scanning continues after the match, and cnt = 0 arms the step-back retry for the
                ' next unmatched position.
                i = k + 1
                cnt = 0
            End If
        End While
    End Sub
    ''' <summary>
    ''' Puts each real list entry back into input at its position ps, skipping the two padding
    ''' entries. The entries are the list objects themselves, so b set by testConditions goes with
    ''' them, and a b = 1 that filterInput set on a position is kept.
    ''' </summary>
    Private Sub unFilterInput()
        Dim i As Integer = 0
        For i = 0 To Me.list.Length - 3
            If Me.input(Me.list(i).ps).b = 1 Then Me.list(i).b = 1
            Me.input(Me.list(i).ps) = Me.list(i)
        Next
    End Sub

    Private Sub writeFile()
        Dim i As Integer = 0
        Dim fs As IO.FileStream
        Dim lowByte As Byte = 0
        Dim highByte As Byte = 0
        fs = New IO.FileStream("c:\file.txt", IO.FileMode.Append, IO.FileAccess.Write)
        fs.WriteByte(255)
        fs.WriteByte(254)

        For i = 0 To Me.input.Length - 3
            Try
                lowByte = CByte(Me.input(i).u Mod 256)
                highByte = CByte(Me.input(i).u \ 256)
                If (lowByte = 0 And highByte = 0) Then
                    i += 1
                    While (Me.input(i).u <= 3713 Or Me.input(i).u >= 3805)
                        i += 1
                        If i > Me.input.Length - 3 Then
                            Exit While
                        End If
                    End While
                End If
                fs.WriteByte(lowByte)
                fs.WriteByte(highByte)
                If (Me.input(i).b = 1) Then
                    fs.WriteByte(32)
                    fs.WriteByte(0)
                End If
            Catch ex As OverflowException

            End Try
        Next
        fs.WriteByte(13)
        fs.WriteByte(0)
        fs.WriteByte(10)
        fs.WriteByte(0)
        fs.Close()
    End Sub
End Class
