''' <summary>
''' Sets break flags and collation weights on a sequence of characters, using twelve code-point
''' groups loaded at construction. controller copies the caller's code points into input and runs
''' five stages in order: classifyInput tags each entry with group codes in pb, filterInput copies
''' entries with u in &amp;HE81 to &amp;HEDD into list with their input index in ps, reOrder sorts
''' runs of entries by w, testConditions picks the longest pattern at each position to set b and
''' final w, and unFilterInput writes list back into input. The stages pass data only through the
''' fields.
''' </summary>
Friend Class Line_Break
    ''' <summary>
    ''' Jagged table of code points with one row per group; initMapping sizes rows 0 to 11,
    ''' loadMapping fills them, and classifyInput matches each input code point against every value
    ''' in them. Only rows 0 to 11 are sized and read.
    ''' </summary>
    Private Mapping(12)() As Integer
    ''' <summary>
    ''' Working copy of the caller's characters plus one spare entry at the end; after unFilterInput
    ''' each copied position holds the list entry whose ps points to it.
    ''' </summary>
    Private input() As LaoChar
    ''' <summary>
    ''' Holds only the in-range characters, in input order except where reOrder sorted a run,
    ''' followed by two spare entries that the copy loop in filterInput never fills.
    ''' </summary>
    Private list() As LaoChar
    ''' <summary>
    ''' Shared counter: it holds the caller's length in controller, then the number of in-range
    ''' entries after filterInput, which sizes list as count + 2 entries.
    ''' </summary>
    Private count As Double = 0

    ''' <summary>
    ''' Errors are shown with MsgBox and then rethrown, so construction fails when the table was not
    ''' loaded.
    ''' </summary>
    Sub New()
        Try
            ' loadMapping returns 0 only when the file is absent; a file that exists but is too
            ' short still loads, and each missing value reads as -1 + (-1 * 256) = -257 because
            ' ReadByte returns -1 at the end of the stream.
            If loadMapping() = 0 Then
                Throw New IO.FileNotFoundException("File linebreakalgo.txt does not exist")
            End If

        Catch e As Exception
            MsgBox(e.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole pipeline on carray and writes each entry's break flag b and weight w back
    ''' into it; u in carray is read but never changed. The result is always 1, and exceptions from
    ''' the stages are not caught here.
    ''' </summary>
    Public Function controller(ByVal carray() As collLaoChar) As Byte
        Dim countLoop = 0
        count = carray.Length
        ' ReDim input(count) gives count + 1 entries, indexes 0 to count, so the last one is a
        ' spare with no caller character behind it: a 3-character carray gives input 4 entries.
        ReDim input(count)
        For countLoop = 0 To count
            ' Every slot, the spare included, gets a fresh LaoChar, so later stages can read and
            ' write its fields and nothing carries over from an earlier call.
            input(countLoop) = New LaoChar
        Next
        ' Only the first count entries get a code point; the spare keeps the u of a new LaoChar,
        ' and if that u lies outside &HE81 to &HEDD, filterInput treats it as the end of a run and
        ' sets b on the last character.
        For countLoop = 0 To count - 1
            input(countLoop).u = carray(countLoop).u
        Next

        ' The order matters: filterInput copies the pb and w written by classifyInput, reOrder and
        ' testConditions work only on list, and unFilterInput maps list back into input through
        ' ps.
        classifyInput()
        filterInput()
        reOrder()
        testConditions()
        unFilterInput()

        ' The loop runs over carray's length, not input's, so the spare entry's values are
        ' dropped. Because u is not copied back, wherever reOrder moved characters, the b and w at
        ' a position belong to the character that now sits there in input.
        For countLoop = 0 To carray.Length - 1
            carray(countLoop).b = input(countLoop).b
            carray(countLoop).w = input(countLoop).w
        Next

        Return 1
    End Function

    ''' <summary>
    ''' Reads twelve groups of 16-bit values, 75 in all, into rows 0 to 11 of Mapping in that order.
    ''' Each loop bound must equal the matching ReDim bound in initMapping, or a row would be partly
    ''' filled or overrun. Returns 1 when the file exists and 0 otherwise.
    ''' </summary>
    Private Function loadMapping() As Byte
        Dim fileLoop As Integer = 0
        ' The path is relative, so the file is looked up in the process's current directory.
        If IO.File.Exists("./linebreakalgo.txt") Then
            Dim lineFile As New IO.FileStream("./linebreakalgo.txt", IO.FileMode.Open, IO.FileAccess.Read)
            ' The rows must exist before the loops below index into them; initMapping also
            ' replaces any rows left from an earlier load.
            initMapping()
            lineFile.ReadByte()
            lineFile.ReadByte()
            For fileLoop = 0 To 4
                ' Each value takes two bytes, low byte first, because Visual Basic evaluates the
                ' left ReadByte first: bytes &H81 then &HE give &H81 + &HE * 256 = &HE81. The two
                ' bytes skipped above come before the first group.
                Mapping(0)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            ' Four bytes, which is two 16-bit units, separate each group from the next and are
            ' discarded; the same gap follows every group except the last.
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 0
                Mapping(1)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            ' Row 2 is the largest group, with 29 values; classifyInput turns a match at index i
            ' into code i * 10.
            For fileLoop = 0 To 28
                Mapping(2)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 3
                Mapping(3)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 1
                Mapping(4)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 6
                Mapping(5)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 3
                Mapping(6)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 2
                Mapping(7)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 2
                Mapping(8)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 7
                Mapping(9)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 5
                Mapping(10)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            For fileLoop = 0 To 3
                lineFile.ReadByte()
            Next
            For fileLoop = 0 To 2
                Mapping(11)(fileLoop) = lineFile.ReadByte + (lineFile.ReadByte * 256)
            Next
            ' A complete table file is therefore 2 + 75 * 2 + 11 * 4 = 196 bytes, and anything
            ' after that is ignored.
            lineFile.Close()

            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Sets each row's upper bound. The row lengths 5, 1, 29, 4, 2, 7, 4, 3, 3, 8, 6 and 3 are also
    ''' hard-coded in the loops of loadMapping and classifyInput, so a change here must be made in
    ''' all three places.
    ''' </summary>
    Private Sub initMapping()
        ReDim Mapping(0)(4) 'first parent property
        ReDim Mapping(1)(0) 'second parent property
        ReDim Mapping(2)(28) 'third parent property
        ReDim Mapping(3)(3) 'fourth parent property
        ReDim Mapping(4)(1) 'fifth parent property
        ReDim Mapping(5)(6) 'sixth parent property
        ReDim Mapping(6)(3) 'seventh parent property
        ReDim Mapping(7)(2) 'eighth parent property
        ReDim Mapping(8)(2) 'ninth parent property
        ReDim Mapping(9)(7) 'tenth parent property
        ReDim Mapping(10)(5) 'eleventh parent property
        ReDim Mapping(11)(2) 'twelfth parent property
    End Sub

    ''' <summary>
    ''' Gives each input entry a set of codes in pb, one per table value its u equals, written in
    ''' row order, so pb(0) comes from the lowest-numbered matching row and pb(1) to pb(3) hold any
    ''' further codes. The code range tells the rows apart: 1 to 5 for row 0, multiples of 10 for
    ''' row 2, 11 to 17 for row 5, 21 to 23 for row 7, 31 to 33 for row 8, 41 to 43 for row 11, and
    ''' 51 to 56 for the six single-code rows. Some matches also set w, and a later row overrides an
    ''' earlier one.
    ''' </summary>
    Private Sub classifyInput()


        Dim countLoop As Integer
        Dim tempLoop As Integer = 0
        Dim classifySection As Integer = 0

        ' The loop includes the spare entry at the end of input, which is classified from whatever
        ' u it holds.
        For countLoop = 0 To input.Length - 1
            ' classifySection is the next free pb slot for this entry and restarts at 0 for each
            ' one, so a u found in three rows fills pb(0) to pb(2).
            classifySection = 0
            tempLoop = 0
            For tempLoop = 0 To 4
                If input(countLoop).u = Mapping(0)(tempLoop) Then
                    ' Indexes 0 to 4 of row 0 become codes 1 to 5, so a row-0 code is never 0.
                    input(countLoop).pb(classifySection) = tempLoop + 1
                    classifySection += 1
                End If
            Next

            For tempLoop = 0 To 0
                If input(countLoop).u = Mapping(1)(tempLoop) Then
                    ' Row 1 has one value, and a match gets 51; the condition functions treat 51
                    ' as an optional entry that may come before certain row-2 entries.
                    input(countLoop).pb(classifySection) = 51
                    classifySection += 1
                End If
            Next

            For tempLoop = 0 To 28
                If input(countLoop).u = Mapping(2)(tempLoop) Then
                    ' The code is the row index times 10, so a match at index 12 gives 120, and
                    ' the condition functions recognize row-2 entries by Mod 10 = 0. A match at
                    ' index 0 gives code 0.
                    input(countLoop).pb(classifySection) = tempLoop * 10
                    classifySection += 1
                End If
            Next

            For tempLoop = 0 To 3
                If input(countLoop).u = Mapping(3)(tempLoop) Then
                    input(countLoop).pb(classifySection) = 52
                    classifySection += 1
                End If
                ' This test does not depend on the row-3 match and sits inside the loop, so it
                ' runs four times with the same result; the w = 1 is overwritten if u also appears
                ' in rows 4 to 6.
                If input(countLoop).u = &HEBC Then
                    input(countLoop).w = 1
                End If
            Next

            For tempLoop = 0 To 1
                If input(countLoop).u = Mapping(4)(tempLoop) Then
                    input(countLoop).pb(classifySection) = 53
                    classifySection += 1
                    ' Rows 4, 5 and 6 set w to 2, 3 and 4. These w values are the keys reOrder
                    ' sorts on, before testConditions overwrites w on the entries its chosen
                    ' patterns cover.
                    input(countLoop).w = 2
                End If

            Next

            For tempLoop = 0 To 6
                If input(countLoop).u = Mapping(5)(tempLoop) Then
                    ' Indexes 0 to 6 of row 5 become codes 11 to 17, the range that reOrder and
                    ' several conditions test for.
                    input(countLoop).pb(classifySection) = 11 + tempLoop
                    classifySection += 1
                    input(countLoop).w = 3
                End If

            Next

            For tempLoop = 0 To 3
                If input(countLoop).u = Mapping(6)(tempLoop) Then
                    input(countLoop).pb(classifySection) = 54
                    classifySection += 1
                    input(countLoop).w = 4
                End If

            Next

            For tempLoop = 0 To 2
                If input(countLoop).u = Mapping(7)(tempLoop) Then
                    ' Row 7 gives codes 21 to 23. The conditions look for 21 in pb(2) and 22 in
                    ' pb(1), so they accept those codes only from an entry that also matched two
                    ' earlier values or one earlier value, respectively.
                    input(countLoop).pb(classifySection) = 21 + tempLoop
                    classifySection += 1
                End If

                ' Like the &HEBC test, this does not depend on the row match and repeats on every
                ' pass; w = 5 is a sort key for reOrder.
                If input(countLoop).u = &HEBD Then
                    input(countLoop).w = 5
                End If
            Next

            For tempLoop = 0 To 2
                If input(countLoop).u = Mapping(8)(tempLoop) Then
                    ' Row 8 gives codes 31 to 33, which close several patterns in the condition
                    ' functions.
                    input(countLoop).pb(classifySection) = 31 + tempLoop
                    classifySection += 1


                End If

                ' w = 6 is the largest key set here, so in a run sorted by reOrder this entry ends
                ' up after entries with w 1 to 5.
                If input(countLoop).u = &HEB2 Then
                    input(countLoop).w = 6
                End If
            Next

            For tempLoop = 0 To 7
                If input(countLoop).u = Mapping(9)(tempLoop) Then
                    ' Every row-9 match gets 55; the conditions look for it only in pb(1) to
                    ' pb(3).
                    input(countLoop).pb(classifySection) = 55
                    classifySection += 1
                End If

            Next

            For tempLoop = 0 To 5
                If input(countLoop).u = Mapping(10)(tempLoop) Then
                    ' Row 10 gives 56, which the conditions take only when the next entry's pb(0)
                    ' is 43.
                    input(countLoop).pb(classifySection) = 56
                    classifySection += 1
                End If

            Next

            For tempLoop = 0 To 2
                If input(countLoop).u = Mapping(11)(tempLoop) Then
                    ' Row 11 gives 41 to 43, which the conditions take as the final trailing
                    ' entry, with weight 300.
                    input(countLoop).pb(classifySection) = 41 + tempLoop
                    classifySection += 1
                End If

            Next

        Next
    End Sub

    ''' <summary>
    ''' Builds list from the input entries whose u lies in &amp;HE81 to &amp;HEDD inclusive, keeping
    ''' their order and storing each one's input index in ps; other entries stay only in input. It
    ''' also sets b = 1 on an in-range entry that is directly followed by an out-of-range one.
    ''' Example: for input A B x y C D where only x and y are out of range, list gets A B C D with
    ''' ps 0, 1, 4, 5, and B gets b = 1 when x is reached.
    ''' </summary>
    Private Sub filterInput()
        Dim fil_countLoop As Integer
        count = 0
        ' This first pass only counts, so that list can be sized before the copy.
        For fil_countLoop = 0 To input.Length - 1
            If input(fil_countLoop).u >= &HE81 And input(fil_countLoop).u <= &HEDD Then
                count = count + 1
            End If
        Next

        ' ReDim list(count + 1) gives count + 2 entries: the copies at 0 to count - 1 and two
        ' spares. testConditions keeps its start index off the spares, and unFilterInput skips
        ' them.
        ReDim list(count + 1)


        ' Every slot, the spares included, gets a new object before later stages read it.
        For fil_countLoop = 0 To list.Length - 1
            list(fil_countLoop) = New LaoChar
        Next
        ' count now serves as the write index into list, and it ends at the same value the first
        ' pass gave.
        count = 0
        For fil_countLoop = 0 To input.Length - 1
            If input(fil_countLoop).u >= &HE81 And input(fil_countLoop).u <= &HEDD Then
                list(count).u = input(fil_countLoop).u
                list(count).w = input(fil_countLoop).w
                ' ps is the entry's index in input. bubbleSort keeps it tied to the list slot, and
                ' unFilterInput uses it to put each entry back.
                list(count).ps = fil_countLoop
                list(count).pb = input(fil_countLoop).pb

                count = count + 1
            Else
                ' count is nonzero only after an in-range entry has been copied, so fil_countLoop
                ' is at least 1 and fil_countLoop - 1 is a valid index. The flag is set on the
                ' input entry, not on its list copy.
                If count <> 0.0 Then
                    If input(fil_countLoop - 1).u >= &HE81 And input(fil_countLoop - 1).u <= &HEDD Then
                        input(fil_countLoop - 1).b = 1
                    End If
                End If
                'find words in list array
                'end word in input array

            End If
        Next


    End Sub

    ''' <summary>
    ''' Finds runs that start at an entry whose pb(0) is 52, 53, 54, 11 to 17, 23 or 31 and extend
    ''' up to the next stopper, then sorts each run by w so that these entries follow their
    ''' classifyInput keys. A stopper is an entry with a multiple-of-10 code in pb(0) to pb(3), an
    ''' entry with pb(0) in 1 to 5 or equal to 32, 33, 41, 42 or 43, or the last list entry.
    ''' Example: a run with w 5 then 3 becomes 3 then 5.
    ''' </summary>
    Private Sub reOrder()

        'special care for no c, c = c1, v
        'special care for no cv c2, lv, c, sv
        'special care for c con1, lv, c, sv
        'reorder c, con1, lv, c1, sv


        Dim reCountLoop As Integer
        Dim runStart As Integer
        For reCountLoop = 0 To list.Length - 1


            ' And binds tighter than Or in Visual Basic, so the middle terms read as pb(0) between
            ' 11 and 17.
            If list(reCountLoop).pb(0) = 52 Or list(reCountLoop).pb(0) = 53 Or _
               list(reCountLoop).pb(0) = 54 Or list(reCountLoop).pb(0) >= 11 _
                And list(reCountLoop).pb(0) <= 17 Or list(reCountLoop).pb(0) = 23 Or _
               list(reCountLoop).pb(0) = 31 Then
                runStart = reCountLoop
                ' The start entry is tested too, so a start with a multiple-of-10 code in pb(1) to
                ' pb(3) stops at once. These And operators don't short-circuit, so pb(0) to pb(3)
                ' are all read on each test, and reCountLoop < list.Length - 1 keeps the walk
                ' inside the array.
                While list(reCountLoop).pb(0) Mod 10 <> 0 And list(reCountLoop).pb(1) Mod 10 <> 0 And _
                 list(reCountLoop).pb(2) Mod 10 <> 0 And list(reCountLoop).pb(3) Mod 10 <> 0 And _
                 list(reCountLoop).pb(0) <> 32 And list(reCountLoop).pb(0) <> 33 And list(reCountLoop).pb(0) <> 41 And _
                list(reCountLoop).pb(0) <> 42 And list(reCountLoop).pb(0) <> 43 And reCountLoop < list.Length - 1 And _
                 (list(reCountLoop).pb(0) < 1 Or list(reCountLoop).pb(0) > 5)
                    reCountLoop += 1
                End While
                ' reCountLoop now points at the stopper, and Next moves past it, so the stopper is
                ' never tested as the start of a run. When the While did not advance,
                ' reCountLoop - 1 is below runStart and bubbleSort does nothing.
                bubbleSort(runStart, reCountLoop - 1)

            End If


        Next

    End Sub

    ''' <summary>
    ''' Sorts list(start) to list(last) by ascending w with adjacent swaps; a run of n entries takes
    ''' n - 1 passes of n - 1 comparisons. Only the entries move and each slot keeps its ps, so
    ''' unFilterInput writes the sorted entries to the same input positions in their new order.
    ''' </summary>
    Private Sub bubbleSort(ByVal start As Integer, ByVal last As Integer)
        Dim loopA As Integer = 0
        Dim loopB As Integer = 0
        Dim tempP As Integer = 0
        Dim tempL As New LaoChar
        If start <> last Then
            For loopA = start To last - 1
                For loopB = start To last - 1
                    ' The strict > leaves entries with equal w in their original order.
                    If list(loopB).w > list(loopB + 1).w Then
                        ' Swapping ps before the entries puts each ps back in its slot. Example:
                        ' slot 3 holds A with ps 3 and w 5, and slot 4 holds B with ps 4 and w 2;
                        ' after the swap, slot 3 holds B with ps 3 and slot 4 holds A with ps 4.
                        tempP = list(loopB).ps
                        list(loopB).ps = list(loopB + 1).ps
                        list(loopB + 1).ps = tempP
                        tempL = list(loopB)
                        list(loopB) = list(loopB + 1)
                        list(loopB + 1) = tempL
                    End If
                Next
            Next
        End If

    End Sub

    'start for c Or v1 and V = V1
    Private Function conditionOne(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Tests whether a pattern begins at list(start), moving start past each entry it takes;
        ' start changes even when the pattern fails, so the caller restores it. This condition
        ' needs a leading pb(0) of 1 to 3, then an optional 51, then a row-2 entry, after which
        ' found becomes 1. With collBit = 1, each taken entry also gets a weight in w, and each
        ' optional trailing entry taken sets oFlag to 1. Every condition function follows this
        ' contract.
        Dim found As Byte = 0

        If list(start).pb(0) = 1 Or list(start).pb(0) = 2 Or list(start).pb(0) = 3 Then
            If collBit = 1 Then
                ' A leading entry's weight is 20 plus its code, so codes 1 to 3 give 21 to 23. The
                ' same 20 + code rule gives 31 to 37 for codes 11 to 17 and 41 to 53 for codes 21
                ' to 33.
                list(start).w = 20 + list(start).pb(0)
            End If

            start += 1
            If list(start).pb(0) = 51 Then
                ' The seven listed codes are row-2 indexes 3, 7, 12, 19, 21, 22 and 23. A 51
                ' before any other entry is not taken, and the row-2 test below then runs on the
                ' 51 entry itself.
                If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then
                    If collBit = 1 Then
                        list(start).w = 1
                    End If

                    start += 1
                End If
            End If

            ' A row-2 entry is recognized by a multiple-of-10 code in pb(0) or pb(1); it gets
            ' weight 0, the lowest weight written anywhere in these conditions.
            If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then

                If collBit = 1 Then
                    list(start).w = 0
                End If

                start += 1

                    ' found is set before the optional entries, so a leading entry plus a row-2
                    ' entry, two entries in all, already counts as a match; the checks below can
                    ' only extend it.
                    found = 1

                    ' The optional entries are each checked once, in this fixed order: 52, 11 or
                    ' 12, 54, 31, 55, 56 followed by 43, then 41 to 43. An entry that comes out of
                    ' this order ends the match instead of being taken.
                    If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                        If collBit = 1 Then
                            list(start).w = 2
                        End If
                        start += 1
                        oFlag = 1
                    End If

                    If list(start).pb(0) = 11 Or list(start).pb(0) = 12 Then
                        If collBit = 1 Then
                            list(start).w = 20 + list(start).pb(0)
                        End If
                        start += 1
                        oFlag = 1
                    End If

                    If list(start).pb(0) = 54 Then
                        If collBit = 1 Then
                            list(start).w = 250
                        End If

                        start += 1
                        oFlag = 1
                    End If

                    If list(start).pb(0) = 31 Then
                        If collBit = 1 Then
                            list(start).w = 20 + list(start).pb(0)
                        End If
                        start += 1
                        oFlag = 1
                    End If

                    ' 55 is looked for only in pb(1) to pb(3), so it is taken only from an entry
                    ' that also matched an earlier row.
                    If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or list(start).pb(3) = 55 Then
                        If collBit = 1 Then
                            list(start).w = 200
                        End If

                        start += 1
                        oFlag = 1
                    End If

                    ' A 56 is taken only when the next entry's pb(0) is 43, and the check below
                    ' then takes that 43 with weight 300. Example: a 56 followed by a 43 gets
                    ' weights 200 and 300, and start moves on by two.
                    If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) And list(start + 1).pb(0) = 43 Then

                        If collBit = 1 Then
                            list(start).w = 200
                        End If

                        start += 1
                        oFlag = 1
                    End If

                    If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or list(start).pb(0) = 43 Then

                        If collBit = 1 Then
                            list(start).w = 300
                        End If
                        start += 1
                        oFlag = 1
                    End If

                End If
            End If

        Return found
    End Function

    'start for start with c1 and V equals V
    Private Function conditionTwo(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Needs, in order: pb(0) = 1, an optional 51 as in conditionOne, a row-2 entry, an
        ' optional 52, then 13 or 14, an optional 54, and an entry with 22 in pb(1); found is set
        ' only on that last entry. The 52 here does not set oFlag, so oFlag can become 1 only
        ' through the trailing 55, 56 and 41 to 43 checks.
        Dim found As Byte = 0
        If list(start).pb(0) = 1 Then
            If collBit = 1 Then
                list(start).w = 20 + list(start).pb(0)
            End If

            start += 1
            If list(start).pb(0) = 51 Then
                If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then
                    If collBit = 1 Then
                        list(start).w = 1
                    End If

                    start += 1
                End If
            End If

            If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
                If collBit = 1 Then
                    list(start).w = 0
                End If

                start += 1
                    If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                        If collBit = 1 Then
                            list(start).w = 2
                        End If
                        start += 1
                    End If


                    If list(start).pb(0) = 13 Or list(start).pb(0) = 14 Then

                        If collBit = 1 Then
                            list(start).w = 20 + list(start).pb(0)
                        End If
                        start += 1

                        If list(start).pb(0) = 54 Then

                            If collBit = 1 Then
                                list(start).w = 250
                            End If

                            start += 1
                        End If

                        ' The second code must be 22, and the weight uses pb(1): 20 + 22 = 42.
                        If list(start).pb(1) = 22 Then
                            If collBit = 1 Then
                                list(start).w = 20 + list(start).pb(1)
                            End If
                            start += 1
                            found = 1
                            If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                               list(start).pb(3) = 55 Then
                                If collBit = 1 Then
                                    list(start).w = 200
                                End If
                                start += 1
                                oFlag = 1
                            End If

                            If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                                And list(start + 1).pb(0) = 43 Then

                                If collBit = 1 Then
                                    list(start).w = 200
                                End If

                                start += 1
                                oFlag = 1
                            End If

                            If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                                list(start).pb(0) = 43 Then

                                If collBit = 1 Then
                                    list(start).w = 300
                                End If

                                start += 1
                                oFlag = 1
                            End If

                        End If

                    End If


                End If
            End If

        Return found
    End Function

    'start for start with c1 and V as V1
    Private Function conditionThree(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Needs pb(0) = 1, an optional 51, a row-2 entry, an optional 52, an optional 31, then 32;
        ' found is set only on the 32. No trailing entries are taken and oFlag is never set, so
        ' choosing this pattern leaves lastOFlag at 0 in testConditions.
        Dim found As Byte = 0

        If list(start).pb(0) = 1 Then
            If collBit = 1 Then
                list(start).w = 20 + list(start).pb(0)
            End If

            start += 1
            If list(start).pb(0) = 51 Then
                If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then

                    If collBit = 1 Then
                        list(start).w = 1
                    End If

                    start += 1
                End If
            End If

            If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
                If collBit = 1 Then
                    list(start).w = 0
                End If

                start += 1
                If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                    If collBit = 1 Then
                        list(start).w = 2
                    End If

                    start += 1
                End If

                ' 31 and 32 both come from row 8 and get weights 51 and 52.
                If list(start).pb(0) = 31 Then

                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If

                    start += 1

                End If

                If list(start).pb(0) = 32 Then

                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If

                    start += 1
                    found = 1

                End If

            End If


        End If

        Return found
    End Function

    'for start with c1 or c and v is v
    Private Function conditionFour(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Needs pb(0) = 1, an optional 51, a row-2 entry, an optional 52, then 16, an optional 54,
        ' and a 31 on which found is set. After that, 55, 56 followed by 43, and 41 to 43 may
        ' extend the match and set oFlag.
        Dim found As Byte = 0

        If list(start).pb(0) = 1 Then

            If collBit = 1 Then

                list(start).w = 20 + list(start).pb(0)

            End If

            start += 1

            If list(start).pb(0) = 51 Then

                If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then

                    If collBit = 1 Then

                        list(start).w = 1

                    End If

                    start += 1

                End If

            End If

            If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then

                If collBit = 1 Then

                    list(start).w = 0

                End If

                start += 1

                If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                    If collBit = 1 Then
                        list(start).w = 2
                    End If
                    start += 1
                End If

                ' 16 gets weight 20 + 16 = 36.
                If list(start).pb(0) = 16 Then

                    If collBit = 1 Then

                        list(start).w = 20 + list(start).pb(0)

                    End If

                    start += 1

                    If list(start).pb(0) = 54 Then

                        If collBit = 1 Then

                            list(start).w = 250

                        End If

                        start += 1

                    End If

                    If list(start).pb(0) = 31 Then


                        If collBit = 1 Then

                            list(start).w = 20 + list(start).pb(0)

                        End If

                        start += 1
                        found = 1

                        If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                            list(start).pb(3) = 55 Then

                            If collBit = 1 Then

                                list(start).w = 200

                            End If

                            start += 1
                            oFlag = 1

                        End If

                        If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                            And list(start + 1).pb(0) = 43 Then

                            If collBit = 1 Then

                                list(start).w = 200

                            End If

                            start += 1
                            oFlag = 1

                        End If

                        If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                            list(start).pb(0) = 43 Then


                            If collBit = 1 Then

                                list(start).w = 300

                            End If

                            start += 1
                            oFlag = 1

                        End If


                    End If

                End If

            End If


        End If

        Return found
    End Function

    'for start with c1 or c and is v
    Private Function conditionFive(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Needs pb(0) of 1 or 2, an optional 51, a row-2 entry, an optional 52, then 17, an
        ' optional 54, and an entry with 55 in pb(1) to pb(3); found is set on the 55. The
        ' trailing checks after it cover only 56 followed by 43, and 41 to 43.
        Dim found As Byte = 0

        If list(start).pb(0) = 1 Or list(start).pb(0) = 2 Then

            If collBit = 1 Then
                list(start).w = 20 + list(start).pb(0)
            End If

            start += 1
            If list(start).pb(0) = 51 Then


                If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then

                    If collBit = 1 Then
                        list(start).w = 1
                    End If

                    start += 1
                End If

            End If

            If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
                If collBit = 1 Then
                    list(start).w = 0
                End If

                start += 1
                If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                    If collBit = 1 Then
                        list(start).w = 2
                    End If
                    start += 1
                End If

                If list(start).pb(0) = 17 Then


                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If


                    start += 1

                    If list(start).pb(0) = 54 Then

                        If collBit = 1 Then
                            list(start).w = 250
                        End If

                        start += 1

                    End If

                    If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                        list(start).pb(3) = 55 Then
                        If collBit = 1 Then
                            list(start).w = 200
                        End If

                        start += 1
                        found = 1

                        If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                            And list(start + 1).pb(0) = 43 Then

                            If collBit = 1 Then
                                list(start).w = 200
                            End If

                            start += 1
                            oFlag = 1

                        End If

                        If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                            list(start).pb(0) = 43 Then

                            If collBit = 1 Then

                                list(start).w = 300
                            End If

                            start += 1
                            oFlag = 1

                        End If

                    End If


                End If


            End If
        End If

        Return found
    End Function

    'start with c from c1
    Private Function conditionThirteen(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Needs pb(0) = 1, an optional 51, a row-2 entry, then an optional 52, 17 and 54 in that
        ' order, and a final 23 with weight 43; found is set only on the 23, and oFlag is never
        ' set.
        Dim found As Byte = 0

        If list(start).pb(0) = 1 Then
            If collBit = 1 Then
                list(start).w = 20 + list(start).pb(0)
            End If

            start += 1
            If list(start).pb(0) = 51 Then
                If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then

                    If collBit = 1 Then
                        list(start).w = 1
                    End If

                    start += 1
                End If

            End If

            If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
                If collBit = 1 Then
                    list(start).w = 0
                End If

                start += 1

                If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                    If collBit = 1 Then
                        list(start).w = 2
                    End If
                    start += 1
                End If

                If list(start).pb(0) = 17 Then

                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If

                    start += 1
                End If

                If list(start).pb(0) = 54 Then
                    If collBit = 1 Then
                        list(start).w = 250
                    End If

                    start += 1
                End If

                If list(start).pb(0) = 23 Then

                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If

                    found = 1
                    start += 1
                End If

            End If

        End If

        Return found
    End Function

    'start with c from c1
    Private Function conditionFourteen(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Opens like conditionThirteen but with pb(0) = 3 and weight 23, and needs a 17, on which
        ' found is set. An optional 54 and an optional 55 may follow; they are taken and weighted
        ' but do not set oFlag, so testConditions never moves a break back after this pattern.
        Dim found As Byte = 0

        If list(start).pb(0) = 3 Then

            If collBit = 1 Then
                list(start).w = 20 + list(start).pb(0)
            End If

            start += 1

            If list(start).pb(0) = 51 Then
                If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                     list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                     list(start + 1).pb(0) = 230 Then

                    If collBit = 1 Then

                        list(start).w = 1

                    End If

                    start += 1

                End If
            End If

            If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then

                If collBit = 1 Then

                    list(start).w = 0

                End If

                start += 1

                If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then

                    If collBit = 1 Then

                        list(start).w = 2

                    End If

                    start += 1

                End If

                If list(start).pb(0) = 17 Then


                    If collBit = 1 Then

                        list(start).w = 20 + list(start).pb(0)

                    End If


                    start += 1
                    found = 1

                    If list(start).pb(0) = 54 Then

                        If collBit = 1 Then

                            list(start).w = 250

                        End If


                        start += 1

                    End If

                    If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                        list(start).pb(3) = 55 Then

                        If collBit = 1 Then

                            list(start).w = 200

                        End If

                        start += 1

                    End If

                End If

            End If

        End If
        Return found
    End Function

    ' start with c2 from v1
    Private Function conditionSix(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Needs pb(0) of 2 or 3, an optional 51, a row-2 entry, an optional 52, an optional 54,
        ' and a final 32; found is set only on the 32, and oFlag is never set.
        Dim found As Byte = 0


        If list(start).pb(0) = 2 Or list(start).pb(0) = 3 Then

            If collBit = 1 Then
                list(start).w = 20 + list(start).pb(0)
            End If

            start += 1
            If list(start).pb(0) = 51 Then
                If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then

                    If collBit = 1 Then

                        list(start).w = 1
                    End If

                    start += 1

                End If

            End If

            If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
                If collBit = 1 Then
                    list(start).w = 0
                End If

                start += 1

                If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then

                    If collBit = 1 Then
                        list(start).w = 2
                    End If
                    start += 1

                End If

                If list(start).pb(0) = 54 Then

                    If collBit = 1 Then
                        list(start).w = 250
                    End If

                    start += 1

                End If

                If list(start).pb(0) = 32 Then


                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If

                    start += 1
                    found = 1

                End If


            End If

        End If

        Return found
    End Function

    'start with c from C2 And leading v 1
    Private Function conditionSeven(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Needs pb(0) of 4 or 5, which no other condition accepts as its leading entry, then an
        ' optional 51 and a row-2 entry; found is set right after the row-2 entry. Here the
        ' optional 52 also sets oFlag, as do the optional 54, the 21 in pb(2), 56 followed by 43,
        ' and 41 to 43.
        Dim found As Byte = 0


        If list(start).pb(0) = 4 Or list(start).pb(0) = 5 Then

            If collBit = 1 Then
                list(start).w = 20 + list(start).pb(0)
            End If

            start += 1

            If list(start).pb(0) = 51 Then

                If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                       list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                       list(start + 1).pb(0) = 230 Then

                    If collBit = 1 Then
                        list(start).w = 1
                    End If

                    start += 1

                End If

            End If

            If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then

                If collBit = 1 Then
                    list(start).w = 0
                End If

                start += 1

                found = 1

                If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then

                    If collBit = 1 Then
                        list(start).w = 2
                    End If
                    start += 1
                    oFlag = 1

                End If

                If list(start).pb(0) = 54 Then
                    If collBit = 1 Then
                        list(start).w = 250
                    End If
                    start += 1
                    oFlag = 1
                End If

                ' Here 21 must be the entry's third code, and its weight is 20 + 21 = 41.
                If list(start).pb(2) = 21 Then
                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(2)
                    End If
                    start += 1
                    oFlag = 1
                End If


                If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                    And list(start + 1).pb(0) = 43 Then
                    If collBit = 1 Then
                        list(start).w = 200
                    End If

                    start += 1
                    oFlag = 1
                End If

                If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                    list(start).pb(0) = 43 Then

                    If collBit = 1 Then
                        list(start).w = 300
                    End If
                    start += 1
                    oFlag = 1
                End If

            End If

        End If

        Return found
    End Function

    'start with c from v1
    Private Function conditionEight(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' Has no leading row-0 entry: an optional 51, a row-2 entry, an optional 52, then a 53 on
        ' which found is set. The trailing 54, 55, 56 followed by 43, and 41 to 43 may extend the
        ' match and set oFlag.
        Dim found As Byte = 0
        If list(start).pb(0) = 51 Then
            If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then
                If collBit = 1 Then
                    list(start).w = 1
                End If

                start += 1
            End If
        End If

        If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
            If collBit = 1 Then
                list(start).w = 0
            End If

            start += 1

            If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then

                If collBit = 1 Then
                    list(start).w = 2
                End If
                start += 1

            End If

            If list(start).pb(0) = 53 Then

                If collBit = 1 Then
                    ' The weight of 53 is 53 - 27 = 26, between the weights 21 to 25 of row-0
                    ' codes and 31 for code 11.
                    list(start).w = list(start).pb(0) - 27
                End If
                start += 1
                found = 1

                If list(start).pb(0) = 54 Then
                    If collBit = 1 Then
                        list(start).w = 250
                    End If
                    start += 1
                    oFlag = 1
                End If

                If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                    list(start).pb(3) = 55 Then

                    If collBit = 1 Then
                        list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If

                If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                    And list(start + 1).pb(0) = 43 Then

                    If collBit = 1 Then
                        list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1

                End If

                If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                    list(start).pb(0) = 43 Then

                    If collBit = 1 Then
                        list(start).w = 300
                    End If

                    start += 1
                    oFlag = 1
                End If


            End If


        End If

        Return found
    End Function

    'start with c from v1
    Private Function conditionNine(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        ' An optional 51, a row-2 entry, an optional 52, then a code from 11 to 15 on which found
        ' is set. 54, 31, 55, 56 followed by 43, and 41 to 43 may follow, and each one taken sets
        ' oFlag.
        Dim found As Byte = 0

        If list(start).pb(0) = 51 Then
            If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then
                If collBit = 1 Then
                    list(start).w = 1
                End If

                start += 1
            End If
        End If


        If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
            If collBit = 1 Then
                list(start).w = 0
            End If

            start += 1

            If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                If collBit = 1 Then
                    ' In this condition a 52 gets weight 0, the same as the row-2 entry before it,
                    ' while most conditions give it 2; conditionFifteen does the same.
                    list(start).w = 0
                End If

                start += 1

            End If

            If list(start).pb(0) >= 11 And list(start).pb(0) <= 15 Then
                If collBit = 1 Then
                    list(start).w = 20 + list(start).pb(0)
                End If

                start += 1
                found = 1
                If list(start).pb(0) = 54 Then

                    If collBit = 1 Then
                        list(start).w = 250
                    End If

                    start += 1
                    oFlag = 1
                End If

                If list(start).pb(0) = 31 Then
                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If

                    start += 1
                    oFlag = 1
                End If

                If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                    list(start).pb(3) = 55 Then

                    If collBit = 1 Then
                        list(start).w = 200
                    End If

                    start += 1
                    oFlag = 1
                End If

                If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                    And list(start + 1).pb(0) = 43 Then

                    If collBit = 1 Then
                        list(start).w = 200
                    End If

                    start += 1
                    oFlag = 1
                End If

                If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                    list(start).pb(0) = 43 Then
                    If collBit = 1 Then
                        list(start).w = 300

                    End If

                    start += 1
                    oFlag = 1
                End If


            End If


        End If

        Return found
    End Function

    ''' <summary>
    ''' An optional 51, a row-2 entry, an optional 52, then 16 or 17, an optional 54, and, only
    ''' after a 17, an optional entry with 21 in pb(2). A 55 in pb(1) to pb(3) is then required, and
    ''' found is set on it. laoVowel records whether the entry was 17, so the 21 step is skipped
    ''' after a 16.
    ''' </summary>
    Private Function conditionTen(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        Dim laoVowel As Byte = 0
        Dim found As Byte = 0

        If list(start).pb(0) = 51 Then
            If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then
                If collBit = 1 Then
                    list(start).w = 1
                End If

                start += 1
            End If
        End If


        If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
            If collBit = 1 Then
                list(start).w = 0
            End If

            start += 1

            If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                If collBit = 1 Then
                    list(start).w = 2
                End If
                start += 1
            End If

            If list(start).pb(0) = 16 Or list(start).pb(0) = 17 Then

                If list(start).pb(0) = 17 Then
                    laoVowel = 1
                End If

                If collBit = 1 Then
                    list(start).w = 20 + list(start).pb(0)
                End If
                start += 1


                If list(start).pb(0) = 54 Then
                    If collBit = 1 Then
                        list(start).w = 250
                    End If
                    start += 1

                End If


                ' Example: 17, 54, 21 and 55 after the row-2 entry are all taken, with weights 37,
                ' 250, 41 and 200.
                If laoVowel = 1 AndAlso list(start).pb(2) = 21 Then
                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(2)
                    End If
                    start += 1

                End If

                If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                        list(start).pb(3) = 55 Then

                    If collBit = 1 Then

                        list(start).w = 200
                    End If

                    start += 1
                    found = 1

                    If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                        And list(start + 1).pb(0) = 43 Then

                        If collBit = 1 Then
                            list(start).w = 200
                        End If

                        start += 1
                        oFlag = 1

                    End If


                    If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                        list(start).pb(0) = 43 Then
                        If collBit = 1 Then
                            list(start).w = 300
                        End If
                        start += 1
                        oFlag = 1
                    End If

                End If


            End If


        End If

        Return found
    End Function

    ''' <summary>
    ''' An optional 51, a row-2 entry, an optional 52 with weight 0, then 16, an optional 54, an
    ''' entry with 21 in pb(2), and a 32; found is set only on the 32, and oFlag is never set.
    ''' </summary>
    Private Function conditionFifteen(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        Dim found As Byte = 0

        If list(start).pb(0) = 51 Then
            If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                           list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                           list(start + 1).pb(0) = 230 Then
                If collBit = 1 Then
                    list(start).w = 1
                End If

                start += 1
            End If
        End If

        'the last parameter implies whether you want to code collation bit or not
        If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
            If collBit = 1 Then
                list(start).w = 0
            End If

            start += 1

            If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                If collBit = 1 Then
                    list(start).w = 0
                End If
                start += 1
            End If

            If list(start).pb(0) = 16 Then
                If collBit = 1 Then
                    list(start).w = 20 + list(start).pb(0)
                End If
                start += 1

                If list(start).pb(0) = 54 Then
                    If collBit = 1 Then
                        list(start).w = 250
                    End If

                    start += 1

                End If

                If list(start).pb(2) = 21 Then
                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(2)
                    End If
                    start += 1

                    If list(start).pb(0) = 32 Then
                        If collBit = 1 Then
                            list(start).w = 20 + list(start).pb(0)
                        End If

                        found = 1
                        start += 1
                    End If


                End If

            End If

        End If

        Return found
    End Function

    ''' <summary>
    ''' An optional 51 and a row-2 entry, then an optional 52 and an optional 54, then one of two
    ''' branches. The first is an entry with 21 in pb(2), on which found is set, followed by at most
    ''' one of 31, 23 or 33. The second is an entry with 22 in pb(1) or 23 in pb(0). Both branches
    ''' then accept 55, 56 followed by 43, and 41 to 43.
    ''' </summary>
    Private Function conditionEleven(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        Dim found As Byte = 0


        If list(start).pb(0) = 51 Then
            If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                   list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                   list(start + 1).pb(0) = 230 Then
                If collBit = 1 Then
                    list(start).w = 1
                End If

                start += 1
            End If
        End If

        If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
            If collBit = 1 Then
                list(start).w = 0
            End If

            start += 1
            Dim lookAhead As Integer
            ' An entry that carries both 52 and a 21 in pb(2) could be either the optional 52 or
            ' the 21 below. It is taken as the 52 only when, after an optional 54, the next entry
            ' also has 21 in pb(2) and the entry after that holds a 55, or when the next entry is
            ' 23 or has 22 in pb(1). Otherwise start stays on it, so the 21 branch takes it. A 52
            ' entry without 21 in pb(2) is always taken.
            If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                lookAhead = start
                If list(lookAhead).pb(2) = 21 Then
                    If list(lookAhead + 1).pb(0) = 54 Then
                        lookAhead += 1
                    End If
                    If list(lookAhead + 1).pb(2) = 21 Then
                        If list(lookAhead + 2).pb(1) = 55 Or list(lookAhead + 2).pb(2) = 55 Or _
                                list(lookAhead + 2).pb(3) = 55 Then
                            If collBit = 1 Then
                                list(start).w = 2
                            End If
                            start += 1
                        End If
                    ElseIf list(lookAhead + 1).pb(0) = 23 Or list(lookAhead + 1).pb(1) = 22 Then
                        If collBit = 1 Then
                            list(start).w = 2
                        End If
                        start += 1
                    End If

                Else
                    If collBit = 1 Then
                        list(start).w = 2
                    End If
                    start += 1

                End If


            End If

            If list(start).pb(0) = 54 Then

                If collBit = 1 Then
                    list(start).w = 250
                End If
                start += 1

            End If

            If list(start).pb(2) = 21 Then

                If collBit = 1 Then
                    list(start).w = 20 + list(start).pb(2)
                End If

                start += 1
                found = 1
                If list(start).pb(0) = 31 Then

                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If

                    start += 1
                    oFlag = 1
                ElseIf list(start).pb(0) = 23 Or list(start).pb(0) = 31 Then
                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If
                    start += 1
                    oFlag = 1

                ElseIf list(start).pb(0) = 33 Then
                    ' A 33 cancels the match: found and oFlag go back to 0 and start stays on the
                    ' 33, unless that same entry also has 55 in pb(1) to pb(3). In that case it is
                    ' taken with weight 200 and found is 1 again.
                    If collBit = 1 Then
                        list(start).w = 20 + list(start).pb(0)
                    End If
                    found = 0
                    oFlag = 0
                    If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                        list(start).pb(3) = 55 Then

                        If collBit = 1 Then
                            list(start).w = 200
                        End If
                        start += 1
                        found = 1
                    End If
                End If


                ' This runs after every branch above, including the 33 case, so trailing entries
                ' can set oFlag even when found is 0; testConditions ignores oFlag when found is
                ' 0.
                If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                    list(start).pb(3) = 55 Then

                    If collBit = 1 Then
                        list(start).w = 200
                    End If

                    start += 1
                    oFlag = 1

                End If

                If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                    And list(start + 1).pb(0) = 43 Then

                    If collBit = 1 Then
                        list(start).w = 200
                    End If

                    start += 1
                    oFlag = 1

                End If

                If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                    list(start).pb(0) = 43 Then

                    If collBit = 1 Then
                        list(start).w = 300
                    End If

                    start += 1
                    oFlag = 1

                End If

            ElseIf list(start).pb(1) = 22 Or list(start).pb(0) = 23 Then
                'check the small o wo
                If collBit = 1 Then
                    ' With collBit = 1 this gives weight 42 for a 22 in pb(1) and 43 for a 23 in
                    ' pb(0).
                    If list(start).pb(2) = 21 Then
                        list(start).w = 20 + list(start).pb(2)
                    ElseIf list(start).pb(1) = 22 Then
                        list(start).w = 20 + list(start).pb(1)
                    Else
                        list(start).w = 20 + list(start).pb(0)
                    End If
                End If
                start += 1
                found = 1
                If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                    list(start).pb(3) = 55 Then

                    If collBit = 1 Then
                        list(start).w = 200
                    End If

                    start += 1
                    oFlag = 1

                End If

                If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                    And list(start + 1).pb(0) = 43 Then

                    If collBit = 1 Then
                        list(start).w = 200
                    End If

                    start += 1
                    oFlag = 1

                End If


                If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                    list(start).pb(0) = 43 Then

                    If collBit = 1 Then
                        list(start).w = 300
                    End If

                    start += 1
                    oFlag = 1

                End If
            End If

        End If
        Return found
    End Function

    ''' <summary>
    ''' An optional 51, a row-2 entry, an optional 52 and an optional 54, an optional entry with 21
    ''' in pb(2), 22 in pb(1) or 23 in pb(0), then a 32, 31 or 33 on which found is set. A 32
    ''' returns at once. A 31 may take a 55. The checks for 56 followed by 43 and for 41 to 43 then
    ''' run in the 31 and 33 cases, and also when none of the three matched.
    ''' </summary>
    Private Function conditionTwelve(ByRef start As Integer, ByRef oFlag As Integer, ByVal collBit As Byte) As Byte
        Dim found As Byte = 0

        If list(start).pb(0) = 51 Then
            If list(start + 1).pb(0) = 30 Or list(start + 1).pb(0) = 70 Or list(start + 1).pb(0) = 120 Or _
                    list(start + 1).pb(0) = 190 Or list(start + 1).pb(0) = 210 Or list(start + 1).pb(0) = 220 Or _
                    list(start + 1).pb(0) = 230 Then
                If collBit = 1 Then
                    list(start).w = 1
                End If

                start += 1
            End If
        End If

        'the last parameter implies whether you want to code collation bit or not
        If list(start).pb(0) Mod 10 = 0 Or list(start).pb(1) Mod 10 = 0 Then
            If collBit = 1 Then
                list(start).w = 0
            End If

            start += 1

            If list(start).pb(0) = 52 Or list(start).pb(1) = 52 Then
                If collBit = 1 Then
                    list(start).w = 2
                End If

                start += 1
            End If

            If list(start).pb(0) = 54 Then
                If collBit = 1 Then
                    list(start).w = 250
                End If
                start += 1
            End If

            If list(start).pb(2) = 21 Or list(start).pb(0) = 23 Or list(start).pb(1) = 22 Then
                If collBit = 1 Then
                    ' The weight prefers pb(2) = 21, then pb(1) = 22, then pb(0), so an entry
                    ' carrying both 21 and 22 gets 41.
                    If list(start).pb(2) = 21 Then
                        list(start).w = 20 + list(start).pb(2)
                    ElseIf list(start).pb(1) = 22 Then
                        list(start).w = 20 + list(start).pb(1)
                    Else
                        list(start).w = 20 + list(start).pb(0)
                    End If
                End If
                start += 1
            End If

            If list(start).pb(0) = 32 Then
                If collBit = 1 Then
                    list(start).w = 20 + list(start).pb(0)
                End If
                found = 1
                start += 1
                ' Returning here skips the trailing checks below, so a 32 always ends the match
                ' and leaves oFlag unchanged.
                Return found

            ElseIf list(start).pb(0) = 31 Then

                If collBit = 1 Then
                    list(start).w = 20 + list(start).pb(0)
                End If
                found = 1
                start += 1

                If list(start).pb(1) = 55 Or list(start).pb(2) = 55 Or _
                    list(start).pb(3) = 55 Then

                    If collBit = 1 Then
                        list(start).w = 200
                    End If
                    start += 1
                    oFlag = 1
                End If
            ElseIf list(start).pb(0) = 33 Then

                If collBit = 1 Then
                    list(start).w = 20 + list(start).pb(0)
                End If

                found = 1
                start += 1
            End If

            If (list(start).pb(0) = 56 Or list(start).pb(1) = 56) _
                And list(start + 1).pb(0) = 43 Then

                If collBit = 1 Then
                    list(start).w = 200
                End If

                start += 1
                oFlag = 1
            End If

            If list(start).pb(0) = 41 Or list(start).pb(0) = 42 Or _
                list(start).pb(0) = 43 Then

                If collBit = 1 Then
                    list(start).w = 300
                End If

                start += 1
                oFlag = 1

            End If
        End If

        Return found
    End Function



    ''' <summary>
    ''' Walks list from index 0 and at each position tries all fifteen conditions, keeping the one
    ''' whose match ends furthest; on a tie the later-numbered condition wins because the test is
    ''' &gt;=. It then sets b = 1 on the match's last entry and on the entry before its start,
    ''' reruns the chosen condition with collBit = 1 to write weights, and resumes after the match.
    ''' The conditions read only pb and write only w, so the rerun takes the same path as the test.
    ''' </summary>
    Private Sub testConditions()
        ' found here is a state, not a condition result: 0 after a match, 1 while a moved-back
        ' break is being retried, and 2 while unmatched entries are being skipped.
        Dim found As Integer
        Dim bestPattern As Integer
        Dim tempStart As Integer = 0
        Dim putAhead As Integer
        Dim putAheadFlag As Integer
        Dim start As Integer = 0
        ' Holds the oFlag of the most recently accepted match and is kept across iterations; it
        ' decides whether an unmatched entry right after that match moves the match's break back.
        Dim lastOFlag As Integer

        putAhead = 0
        putAheadFlag = 0
        found = 0
        lastOFlag = 0

        ' list.Length - 2 equals count, so start visits only the copied entries and never a spare,
        ' although the conditions may read ahead into the spares.
        While start < list.Length - 2

            ' Every condition takes at least two entries, so a match makes putAhead at least start
            ' + 1, and putAhead = 0 after all fifteen tests means none matched.
            putAhead = 0
            bestPattern = 0
            tempStart = start
            putAheadFlag = 0
            ' collBit is 0 in all fifteen tests, so they only measure matches and leave w
            ' untouched.
            If conditionOne(start, putAheadFlag, 0) = 1 Then
                ' start - 1 is the last entry the condition took, because start is left just past
                ' it. Example: a match from 4 through 7 leaves start at 8 and makes putAhead 7.
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    ' lastOFlag keeps the accepted pattern's oFlag for the move-back rule.
                    ' putAheadFlag is cleared so the next accepted pattern starts from 0.
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 1
                End If
            End If

            ' Each test advances start by reference and may set putAheadFlag, so both are reset
            ' before the next one.
            start = tempStart
            putAheadFlag = 0

            If conditionTwo(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 2
                End If
            End If

            start = tempStart
            putAheadFlag = 0


            If conditionThree(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 3
                End If
            End If

            start = tempStart
            putAheadFlag = 0

            If conditionFour(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 4
                End If
            End If


            start = tempStart
            putAheadFlag = 0

            If conditionFive(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 5
                End If
            End If

            start = tempStart
            putAheadFlag = 0


            If conditionSix(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 6
                End If
            End If

            start = tempStart
            putAheadFlag = 0


            If conditionSeven(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 7
                End If
            End If

            start = tempStart
            putAheadFlag = 0

            If conditionEight(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 8
                End If
            End If

            start = tempStart
            putAheadFlag = 0

            If conditionNine(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 9
                End If
            End If


            start = tempStart
            putAheadFlag = 0

            If conditionTen(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 10

                End If
            End If

            start = tempStart
            putAheadFlag = 0

            If conditionEleven(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 11
                End If
            End If

            start = tempStart
            putAheadFlag = 0

            If conditionTwelve(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 12
                End If
            End If

            start = tempStart
            putAheadFlag = 0

            If conditionThirteen(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 13
                End If
            End If


            start = tempStart
            putAheadFlag = 0


            If conditionFourteen(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 14
                End If
            End If

            start = tempStart
            putAheadFlag = 0

            If conditionFifteen(start, putAheadFlag, 0) = 1 Then
                If start - 1 >= putAhead Then
                    putAhead = start - 1
                    lastOFlag = putAheadFlag
                    putAheadFlag = 0
                    bestPattern = 15
                End If
            End If

            ' start goes back to the position being tested; the match branch below reruns the
            ' chosen condition from here.
            start = tempStart


            If putAhead = 0 Then

                If found = 0 Then
                    ' lastOFlag = 1 means the last syllable took trailing marks. Then an unmatched
                    ' entry moves the break back by one: the entry at start - 1 loses its break
                    ' and the one before it gets it. Matching restarts there, so the last trailing
                    ' mark becomes the start of the next attempt.
                    If lastOFlag = 1 Then
                        found = 1

                        start = start - 1
                        list(start).b = 0
                        list(start - 1).b = 1
                        tempStart = start

                    Else
                        ' No move-back happens here: the unmatched entry is skipped without a
                        ' break, and any further unmatched entries are skipped one at a time by
                        ' the found = 2 branch.
                        start = start + 1
                        found = 2
                    End If

                ElseIf found = 1 Then

                    'end word

                    list(start - 1).b = 0
                    ' The retry at the moved-back position also failed, so the break returns to
                    ' where it was: the entry before loses b and start's entry gets it again.
                    ' start then jumps two entries, past the retried entry and the unmatched one
                    ' after it. Example: the break starts on 6, the retry at 6 fails, b moves from
                    ' 5 back to 6, and testing resumes at 8.
                    list(start).b = 1
                    start = start + 2
                    found = 2

                ElseIf found = 2 Then

                    'end word

                    start = start + 1

                End If

                'for start change condition(1 to 14)
                'check for ahead flag

            Else

                'put the break here
                list(putAhead).b = 1
                ' A break also goes on the last entry before the match, so a run of unmatched
                ' entries also ends at a break; at start 0 there is no entry before it.
                If start <> 0 Then
                    list(start - 1).b = 1
                End If

                ' The rerun with collBit = 1 writes the weights; the changes it makes to start and
                ' putAheadFlag are discarded when start is set below.
                If bestPattern = 1 Then
                    conditionOne(start, putAheadFlag, 1)
                ElseIf bestPattern = 2 Then
                    conditionTwo(start, putAheadFlag, 1)
                ElseIf bestPattern = 3 Then
                    conditionThree(start, putAheadFlag, 1)
                ElseIf bestPattern = 4 Then
                    conditionFour(start, putAheadFlag, 1)
                ElseIf bestPattern = 5 Then
                    conditionFive(start, putAheadFlag, 1)
                ElseIf bestPattern = 6 Then
                    conditionSix(start, putAheadFlag, 1)
                ElseIf bestPattern = 7 Then
                    conditionSeven(start, putAheadFlag, 1)
                ElseIf bestPattern = 8 Then
                    conditionEight(start, putAheadFlag, 1)
                ElseIf bestPattern = 9 Then
                    conditionNine(start, putAheadFlag, 1)
                ElseIf bestPattern = 10 Then
                    conditionTen(start, putAheadFlag, 1)
                ElseIf bestPattern = 11 Then
                    conditionEleven(start, putAheadFlag, 1)
                ElseIf bestPattern = 12 Then
                    conditionTwelve(start, putAheadFlag, 1)
                ElseIf bestPattern = 13 Then
                    conditionThirteen(start, putAheadFlag, 1)
                ElseIf bestPattern = 14 Then
                    conditionFourteen(start, putAheadFlag, 1)
                ElseIf bestPattern = 15 Then
                    conditionFifteen(start, putAheadFlag, 1)
                End If
                ' Resumes just after the match and sets found to 0, so an unmatched entry here
                ' leads to the move-back check.
                start = putAhead + 1
                found = 0
                'end word


            End If


        End While


    End Sub

    ''' <summary>
    ''' Writes list entries 0 to count - 1 back into input at their ps slots; list.Length - 3 leaves
    ''' out the two spare entries. A b = 1 that filterInput set on a slot is kept.
    ''' </summary>
    Private Sub unFilterInput()
        Dim fill_countLoop As Integer
        For fill_countLoop = 0 To list.Length - 3
            If input(list(fill_countLoop).ps).b = 1 Then list(fill_countLoop).b = 1
            ' ps names the input position that bubbleSort left with this slot, so entries that
            ' reOrder moved are written to their new positions. Input entries outside the range
            ' keep their own values.
            input(list(fill_countLoop).ps) = list(fill_countLoop)
        Next
    End Sub
    ''' <summary>
    ''' Appends the contents of input to a fixed file path as UTF-16 little-endian text: a
    ''' byte-order mark FF FE, each entry's u as two bytes, a space after each entry with b = 1, and
    ''' CR LF at the end. The mark is written on every call, even when the file already has content.
    ''' </summary>
    Private Sub writeFile()
        Dim i As Integer
        Dim outFile As New IO.FileStream("c:\file.txt", IO.FileMode.Append, IO.FileAccess.Write)
        Dim byte1 As Byte = 0
        Dim byte2 As Byte = 0

        outFile.WriteByte(&HFF)
        outFile.WriteByte(&HFE)
        For i = 0 To input.Length - 3

            Try


                ' The low byte is written before the high byte, so u = &HE81 gives &H81 then &HE.
                ' A u that does not fit in two bytes makes the Byte assignment raise
                ' OverflowException, and the Catch below swallows it, so that entry is left out.
                byte1 = input(i).u Mod 256
                byte2 = input(i).u \ 256


                ' For a u of 0, the loop skips ahead to the next entry with u strictly between
                ' &HE81 and &HEDD, or stops once past input.Length - 3. byte1 and byte2 are not
                ' recomputed, so a 0, 0 pair is still written, and the b test then looks at the
                ' entry where the skip stopped.
                If byte1 = 0 And byte2 = 0 Then

                    i += 1
                    ' Both bounds are excluded here, unlike the inclusive range in filterInput.
                    While input(i).u <= &HE81 Or input(i).u >= &HEDD
                        i += 1
                        If i > input.Length - 3 Then

                            Exit While
                        End If

                    End While

                End If
                outFile.WriteByte(byte1)
                outFile.WriteByte(byte2)
                ' A break is written after the character as a UTF-16 space, bytes 20 00.
                If input(i).b = 1 Then

                    outFile.WriteByte(&H20)
                    outFile.WriteByte(&H0)

                End If
            Catch e As OverflowException
            End Try
        Next
        ' CR LF, each as a 16-bit little-endian unit, closes the appended record.
        outFile.WriteByte(&HD)
        outFile.WriteByte(&H0)
        outFile.WriteByte(&HA)
        outFile.WriteByte(&H0)
        outFile.Close()
    End Sub

End Class
