' Finds runs of Khmer text in a Word document and lets a listener replace each one. In Unicode
' mode a run is matched by the code of its first character; in ASCII mode it is matched by whether
' its font is listed in a font table. The constructor loads that table from a file, mapping each
' listed font name to a target font, a size factor and a group. GetKhmerPhrase walks a range word
' by word, recursing one level into attached comments, footnotes and endnotes, and hands shapes,
' inline shapes and hyperlinks to helper methods; AccessShape and AccessHeaderFooter start the
' same search from floating shapes and from the first section's header and footer. For each match
' the Phrase* properties are filled and PhraseChange is raised, and a handler that sets
' ReplaceText during that event has its text written back, with the font renamed and resized from
' the table when the source font is listed.
Imports System.IO

Partial Public Class KhmerPhrase
    ''' <summary>
    ''' Raised synchronously once per match, after PhraseText, PhraseFontName, FontGroup and the
    ''' range properties are set. A handler that sets ReplaceText before returning has that text
    ''' written over the match, because varReplaceText is checked right after RaiseEvent.
    ''' </summary>
    Public Event PhraseChange()
    ''' <summary>
    ''' Character span in document coordinates, passed to SetRange, so the end position is
    ''' exclusive.
    ''' </summary>
    Private Structure Range
        Dim StartRange As Integer
        Dim Endrange As Integer
    End Structure
    ''' <summary>
    ''' A collected phrase: its text, its span, and the font name and size read from its first
    ''' character.
    ''' </summary>
    Private Structure StStringRange
        Dim Text As String
        Dim Range As Range
        Dim FontName As String
        Dim FontSize As Integer
    End Structure
    ''' <summary>
    ''' One font table entry, stored in HSFontList under the source font name: the font to switch
    ''' to, the multiplier for the point size, and a group number exposed through FontGroup.
    ''' </summary>
    Private Structure FontProperties
        Dim name As String
        Dim sizefactor As Double
        Dim group As Integer
    End Structure
    Enum PhraseType
        KhmerUnicode = 1
        KhmerASCII = 2
    End Enum

    ''' <summary>
    ''' Replacement requested by a PhraseChange handler; GetKhmerPhrase clears it after each match
    ''' and after each hyperlink, so a value set for one match is not applied to the next.
    ''' </summary>
    Private varReplaceText As String
    ''' <summary>
    ''' Start and end of the most recent match from GetKhmerPhrase, used by the ReplaceText
    ''' overloads that take a document object or a range.
    ''' </summary>
    Private varStartRng As Integer
    Private varEndRng As String
    Private varPhraseText As String
    Private varPhraseFontName As String
    ''' <summary>
    ''' Group of the latest match's font taken from the table; GetKhmerPhrase sets it to 0 when the
    ''' font is not listed.
    ''' </summary>
    Private varFontGroup As Integer
    Private varwdoc As Microsoft.Office.Interop.Word.Document
    ''' <summary>
    ''' Filled by LoadFontList in the constructor; every ASCII-mode test and every font remap looks
    ''' names up here.
    ''' </summary>
    Private HSFontList As System.Collections.Hashtable

    ''' <summary>
    ''' Plain setter meant for a PhraseChange handler; the value is picked up as soon as the handler
    ''' returns.
    ''' </summary>
    WriteOnly Property ReplaceText() As String
        Set(ByVal Value As String)
            varReplaceText = Value
        End Set
    End Property
    ''' <summary>
    ''' Late-bound: Obj only needs a Range(Start, End) member, such as a Word document. Writes the
    ''' value over the last match's span straight away, but only when that span still has text.
    ''' </summary>
    WriteOnly Property ReplaceText(ByVal Obj) As String
        Set(ByVal Value As String)
            If Obj.Range(varStartRng, varEndRng).Text <> Nothing Then
                varReplaceText = Value
                Obj.Range(varStartRng, varEndRng).Select()
                Obj.Range(varStartRng, varEndRng).Text = varReplaceText
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like the late-bound overload, but first moves the caller's own Range object to the
    ''' last match's span, so the caller's range is changed as a side effect.
    ''' </summary>
    WriteOnly Property ReplaceText(ByVal MyRange As Microsoft.Office.Interop.Word.Range) As String
        Set(ByVal Value As String)
            MyRange.SetRange(varStartRng, varEndRng)
            If MyRange.Text <> Nothing Then
                varReplaceText = Value
                MyRange.Select()
                MyRange.Text = varReplaceText
            End If
        End Set
    End Property
    ReadOnly Property StartRng() As Integer
        Get
            Return varStartRng
        End Get
    End Property
    ReadOnly Property EndRng() As Integer
        Get
            Return varEndRng
        End Get
    End Property
    ReadOnly Property PhraseText() As String
        Get
            Return varPhraseText
        End Get
    End Property
    ReadOnly Property FontGroup() As Integer
        Get
            Return varFontGroup
        End Get
    End Property
    ReadOnly Property PhraseFontName() As String
        Get
            Return varPhraseFontName
        End Get
    End Property
    ''' <summary>
    ''' Scans Rng one word at a time, building a phrase in Str from each word whose first character
    ''' (Unicode) or font (ASCII) qualifies. Because CheckPhrase returns True, a qualifying word is
    ''' reported through PhraseChange in the same pass, and Str is then cleared. OrgType names where
    ''' Rng came from: nested comments, footnotes, endnotes and shapes are searched only when it is
    ''' none of the five source tags, so recursion goes one level deep. Replacements shift the rest
    ''' of the scan by the change in text length, and errors are logged and rethrown.
    ''' </summary>
    Public Sub GetKhmerPhrase(ByVal Rng As Microsoft.Office.Interop.Word.Range, _
                              ByVal PType As PhraseType, _
                              Optional ByVal OrgType As String = "")
        Dim Str As StStringRange
        Try
            Dim MyRange As Microsoft.Office.Interop.Word.Range
            Dim TRng As Range
            Dim [cStr] As StStringRange
            Dim frindex As Integer
            Dim fnIndex As Integer
            Dim enIndex As Integer
            Dim ch As Char
            Dim MyWdComment As Microsoft.Office.Interop.Word.Comment
            Dim MyWdShape As Microsoft.Office.Interop.Word.Shape
            Dim MyWdInLineShape As Microsoft.Office.Interop.Word.InlineShape
            Dim MyWdHyperLink As Microsoft.Office.Interop.Word.Hyperlink
            Dim lenDiff As Integer


            ' Runs before the bounds are copied into TRng, so those numbers already include any
            ' spaces it inserts around hyperlinks; it runs again on every recursive call.
            DocumentNormalization()
            'Copy orgrange and local value
            MyRange = Rng
            ' TRng holds the scan cursor and the scan end as plain numbers; the end is moved
            ' whenever a replacement changes the text length.
            TRng.StartRange = Rng.Start
            TRng.Endrange = Rng.End

            'Reset local struct
            Str = New StStringRange()
            ' Each pass handles the word at TRng.StartRange and ends by moving the cursor past
            ' that word or past the replaced text.
            While TRng.StartRange < TRng.Endrange


                ' For a one-character range, the Words collection yields the word containing that
                ' character.
                MyRange.SetRange(TRng.StartRange, TRng.StartRange + 1)
                If MyRange.Words.Count > 0 Then
                    [cStr].Text = ""
                    [cStr].Range.StartRange = MyRange.Words.Item(1).Start
                    ' When the cursor sits at the word's start, the whole word is taken; when it
                    ' lands inside a word that starts earlier, only the single character under the
                    ' cursor is taken.
                    If MyRange.Words.Item(1).Start >= TRng.StartRange Then
                        For frindex = 1 To MyRange.Words.Count
                            [cStr].Text = [cStr].Text + MyRange.Words.Item(frindex).Text
                            If frindex > 1 And [cStr].Range.Endrange = MyRange.Words.Item(MyRange.Words.Count).End Then
                                [cStr].Range.Endrange += 1
                            Else
                                [cStr].Range.Endrange = MyRange.Words.Item(MyRange.Words.Count).End
                            End If
                        Next
                    Else
                        [cStr].Text = MyRange.Text
                        [cStr].Range.StartRange = TRng.StartRange
                        [cStr].Range.Endrange = [cStr].Range.StartRange + 1
                    End If
                    ' Read while MyRange still spans one character, so the phrase takes the font
                    ' of its first character.
                    [cStr].FontName = MyRange.Font.Name
                    [cStr].FontSize = MyRange.Font.Size

                    ' Selecting moves the visible cursor through the text as the scan goes;
                    ' comment ranges are never selected.
                    If OrgType <> "COMMENT" Then
                        With Rng
                            .SetRange([cStr].Range.StartRange, [cStr].Range.Endrange)
                            .Select()
                        End With
                    End If

                    ' Control characters such as paragraph and cell marks end the current phrase
                    ' instead of joining it.
                    ch = (MyRange.Words.Item(1).Text.Chars(0))
                    If Char.IsControl(ch) = False Then
                        If Str.Text = Nothing Then
                            ' Blank words never start a phrase.
                            If [cStr].Text.Trim.Length > 0 Then

                                Select Case PType
                                    Case PhraseType.KhmerUnicode
                                        ' AscW of a string returns the code of its first
                                        ' character, so only the word's first character is tested
                                        ' against 6016 to 6137.
                                        If AscW([cStr].Text) >= 6016 And AscW([cStr].Text) <= 6137 Then
                                            Str.Text = [cStr].Text
                                            Str.FontName = [cStr].FontName
                                            Str.FontSize = [cStr].FontSize
                                            Str.Range.StartRange = [cStr].Range.StartRange
                                            Str.Range.Endrange = [cStr].Range.Endrange
                                        End If
                                    Case PhraseType.KhmerASCII
                                        ' ASCII mode ignores character codes and accepts any word
                                        ' whose first character's font is in the table.
                                        If HSFontList.ContainsKey([cStr].FontName) Then
                                            Str.Text = [cStr].Text
                                            Str.FontName = [cStr].FontName
                                            Str.FontSize = [cStr].FontSize
                                            Str.Range.StartRange = [cStr].Range.StartRange
                                            Str.Range.Endrange = [cStr].Range.Endrange
                                        End If
                                End Select
                            End If
                        Else
                            Str.Text = Str.Text + [cStr].Text
                            Str.Range.Endrange = [cStr].Range.Endrange
                        End If
                    Else
                        ' A control character adds one space to a phrase already in progress and
                        ' nothing to an empty one, and the phrase end is extended over it.
                        Str.Text = Str.Text & IIf(Str.Text <> Nothing, " ", Nothing)
                        Str.Range.Endrange = [cStr].Range.Endrange
                    End If


                    'Start check find in object
                    MyRange.SetRange([cStr].Range.StartRange, [cStr].Range.Endrange)


                    '-------------------------Start Check Comments-------------------------
                    If (OrgType <> "COMMENT" And _
                        OrgType <> "SHAPE" And _
                        OrgType <> "FOOTNOTE" And _
                        OrgType <> "ENDNOTE" And _
                        OrgType <> "HEADERFOOTER") Then
                        ' The document-wide count is checked first, so the per-word query is
                        ' skipped in documents that have none.
                        If varwdoc.Comments.Count > 0 Then
                            If MyRange.Comments.Count > 0 Then
                                For Each MyWdComment In MyRange.Comments
                                    ' Each comment's own range is scanned with the COMMENT tag,
                                    ' which also turns off selection inside it.
                                    GetKhmerPhrase(MyWdComment.Range, PType, "COMMENT")
                                Next
                            End If
                        End If
                    End If
                    '-------------------------End Check Comments-------------------------

                    '-------------------------Start Check Shape-------------------------
                    If (OrgType <> "SHAPE" And _
                        OrgType <> "FOOTNOTE" And _
                        OrgType <> "ENDNOTE" And _
                        OrgType <> "COMMENT" And _
                        OrgType <> "HEADERFOOTER") Then
                        If varwdoc.Shapes.Count > 0 Then
                            ' ShapeRange lists floating shapes anchored in this word, and each is
                            ' passed to GetShapeINRange.
                            If MyRange.ShapeRange.Count > 0 Then
                                For Each MyWdShape In MyRange.ShapeRange
                                    GetShapeINRange(MyWdShape, PType)
                                Next
                            End If
                        End If
                    End If

                    '-------------------------End Check Shape-------------------------

                    '-------------------------Start Check INLineShape-------------------------
                    If MyRange.InlineShapes.Count > 0 Then
                        ' No source tag guards this block, so inline shapes are checked at every
                        ' nesting level.
                        For Each MyWdInLineShape In MyRange.InlineShapes
                            GetInLShapeINRange(MyWdInLineShape, PType)
                        Next

                    End If
                    '-------------------------End Check INLineShape-------------------------

                    '-------------------------Start Check HyperlinkShape-------------------------
                    If MyRange.Hyperlinks.Count > 0 Then
                        ' Link display text is handled by GetHyperlinkINRange rather than by the
                        ' word scan, and the cursor then jumps past the link.
                        For Each MyWdHyperLink In MyRange.Hyperlinks
                            If MyWdHyperLink.TextToDisplay.Length > 0 Then
                                If Not IsNothing(Str.Text) Then
                                    ' Example: a collected phrase of 10 characters and display
                                    ' text of 7 gives lenDiff = 3, which pushes the scan past the
                                    ' hyperlink by 3.
                                    lenDiff = Math.Abs(Str.Text.Length - MyWdHyperLink.TextToDisplay.Length)
                                Else
                                    ' With no phrase collected, the link end is used unchanged.
                                    lenDiff = 0
                                End If
                                ' The display text is kept before the handler may replace it, so
                                ' the scan end below moves by the change in its length.
                                Str.Text = MyWdHyperLink.TextToDisplay
                                GetHyperlinkINRange(MyWdHyperLink, PType)
                                MyRange.SetRange(MyWdHyperLink.Range.Start, MyWdHyperLink.Range.End + lenDiff)
                                TRng.StartRange = MyWdHyperLink.Range.End + lenDiff
                                ' Example: display text of 5 characters that the handler replaces
                                ' with 8 moves the scan end 3 positions later.
                                TRng.Endrange = TRng.Endrange + (MyWdHyperLink.TextToDisplay.Length - Str.Text.Length)
                                ' Clearing Str makes the phrase block below skip this word, so the
                                ' link text is not reported twice; clearing varReplaceText keeps
                                ' the link's replacement from being applied to the next match.
                                Str = Nothing
                                varReplaceText = Nothing
                            End If
                        Next
                    End If
                    '-------------------------End Check HyperlinkShape-------------------------


                    '-------------------------Start Check Footnotes-------------------------
                    If (OrgType <> "FOOTNOTE" And _
                        OrgType <> "ENDNOTE" And _
                        OrgType <> "COMMENT" And _
                        OrgType <> "SHAPE" And _
                        OrgType <> "HEADERFOOTER") Then
                        If varwdoc.Footnotes.Count > 0 Then
                            If MyRange.Footnotes.Count > 0 Then
                                For fnIndex = 1 To MyRange.Footnotes.Count
                                    ' Each footnote referenced inside this word has its own text
                                    ' scanned with the FOOTNOTE tag, which stops any deeper
                                    ' recursion.
                                    GetKhmerPhrase(MyRange.Footnotes.Item(fnIndex).Range, PType, "FOOTNOTE")
                                Next
                            End If
                        End If
                    End If
                    '-------------------------End Check Footnotes-------------------------


                    '-------------------------Start Check EndNotes-------------------------
                    If (OrgType <> "ENDNOTE" And _
                        OrgType <> "FOOTNOTE" And _
                        OrgType <> "COMMENT" And _
                        OrgType <> "SHAPE" And _
                        OrgType <> "HEADERFOOTER") Then
                        If varwdoc.Endnotes.Count > 0 Then
                            If MyRange.Endnotes.Count > 0 Then
                                For enIndex = 1 To MyRange.Endnotes.Count
                                    ' Each endnote referenced inside this word is scanned the same
                                    ' way, with the ENDNOTE tag.
                                    GetKhmerPhrase(MyRange.Endnotes.Item(enIndex).Range, PType, "ENDNOTE")
                                Next
                            End If
                        End If
                    End If
                    '-------------------------End Check EndNotes-------------------------


                    If Str.Text <> Nothing Then
                        ' CheckPhrase always returns True, so every non-empty collected phrase is
                        ' reported here.
                        If Me.CheckPhrase(Str, TRng, PType) Then

                            Dim FoundFLag As Boolean = False

                            FoundFLag = True
                            If FoundFLag = True Then
                                varPhraseText = Str.Text.Trim
                                varStartRng = Str.Range.StartRange
                                ' Word includes trailing spaces in a word, so the end is
                                ' recomputed from the trimmed length. For example, "abc " starting
                                ' at 20 is reported as "abc" spanning 20 to 23.
                                Str.Range.Endrange = Str.Range.StartRange + Str.Text.Trim.Length
                                varEndRng = Str.Range.Endrange
                                varPhraseFontName = Str.FontName
                                ' In Unicode mode the font need not be in the table; it then has
                                ' no group.
                                If HSFontList.ContainsKey(Str.FontName) Then varFontGroup = HSFontList.Item(Str.FontName).group Else varFontGroup = 0

                                RaiseEvent PhraseChange()

                                ' An empty string compares equal to Nothing, so setting
                                ' ReplaceText to "" does not delete the phrase.
                                If varReplaceText <> Nothing Then
                                    MyRange.SetRange(varStartRng, varEndRng)
                                    If MyRange.Text <> Nothing Then
                                        If OrgType <> "COMMENT" Then MyRange.Select()
                                        MyRange.Text = varReplaceText
                                        ' Only fonts listed in the table are remapped. Lookups use
                                        ' the original name saved in Str, so setting
                                        ' MyRange.Font.Name does not affect them, and both the
                                        ' normal and the complex-script (Bi) properties are set.
                                        If HSFontList.ContainsKey(Str.FontName) Then
                                            'font size
                                            MyRange.Font.Size = CInt(Str.FontSize * HSFontList.Item(Str.FontName).sizefactor)
                                            MyRange.Font.Name = HSFontList.Item(Str.FontName).name
                                            MyRange.Font.SizeBi = CInt(Str.FontSize * HSFontList.Item(Str.FontName).sizefactor)
                                            MyRange.Font.NameBi = HSFontList.Item(Str.FontName).name
                                            varFontGroup = HSFontList.Item(Str.FontName).group

                                        End If
                                        ' Keeping the replacement in Str lets the cursor
                                        ' arithmetic below measure the change in length.
                                        Str.Text = varReplaceText
                                    End If
                                End If
                                ' Example: "abcd" spanning 10 to 14, replaced by six characters,
                                ' gives a cursor of 14 + (6 - 4) = 16 and moves the scan end 2
                                ' later; with no replacement the difference is 0.
                                TRng.StartRange = Str.Range.Endrange + (Str.Text.Trim.Length - varPhraseText.Length)
                                TRng.Endrange = TRng.Endrange + (Str.Text.Trim.Length - varPhraseText.Length)
                            Else
                                TRng.StartRange = Str.Range.Endrange
                            End If


                            ' Clearing both lets the next word start a new phrase and drops the
                            ' handler's replacement.
                            Str = Nothing
                            varReplaceText = Nothing

                        Else
                            TRng.StartRange = Str.Range.Endrange
                        End If
                    Else
                        ' With no phrase, the cursor moves to the end of the word just examined,
                        ' and it never moves backwards.
                        If TRng.StartRange < MyRange.End Then
                            TRng.StartRange = MyRange.End
                        End If
                    End If
                End If
            End While
        Catch exc As Exception
            Dim ErrStr As String
            ' The log entry names the phrase being built, or NOTHING, plus the source tag; the
            ' exception then propagates, so a failure in a recursive call also ends the outer
            ' scan.
            If Str.Text <> Nothing Then
                ErrStr = Str.Text + vbTab + " IN:" + OrgType
            Else
                ErrStr = "NOTHING" + vbTab + " IN:" + OrgType
            End If
            SaveError(exc.Message, ErrStr)
            Throw exc
        End Try
    End Sub

    ''' <summary>
    ''' WordArt-style inline shapes, and floating WordArt shapes (GetShapeINRange), are matched by
    ''' the first character of their TextEffect text.
    ''' </summary>
    Public Sub GetInLShapeINRange(ByVal Shape As Object, ByVal PType As KhmerPhrase.PhraseType)
        ' A failing member access, such as on a shape without a TextEffect, does not stop the
        ' scan; execution continues with the next statement.
        On Error Resume Next
        Dim intshape As Integer
        Select Case PType
            Case PhraseType.KhmerUnicode
                intshape = AscW(Shape.TextEffect.Text)
                ' The test counts decimal digits: four digits means a first-character code from
                ' 1000 to 9999, such as 6016, while "A" (65) has only two.
                If intshape.ToString.Length = 4 Then
                    varPhraseText = Shape.TextEffect.Text
                    varPhraseFontName = Shape.TextEffect.FontName
                    RaiseEvent PhraseChange()
                    ' Replacements that are only whitespace are ignored here.
                    If Trim(varReplaceText) <> "" Then
                        Shape.TextEffect.Text = varReplaceText
                    End If
                End If
            Case PhraseType.KhmerASCII
                intshape = AscW(Shape.TextEffect.Text)
                ' Fewer than four digits means a first-character code below 1000; the shape's font
                ' must also be listed in the table.
                If intshape.ToString.Length < 4 Then
                    If HSFontList.ContainsKey(Shape.TextEffect.FontName) Then
                        varPhraseText = Shape.TextEffect.Text
                        varPhraseFontName = Shape.TextEffect.FontName
                        varFontGroup = HSFontList.Item(Shape.TextEffect.FontName).group
                        RaiseEvent PhraseChange()
                        If Trim(varReplaceText) <> "" Then
                            Shape.TextEffect.Text = varReplaceText
                            ' The size is scaled before the font is renamed, because both lookups
                            ' are keyed by the shape's current font name.
                            Shape.TextEffect.FontSize = Shape.TextEffect.FontSize * HSFontList.Item(Shape.TextEffect.FontName).sizefactor
                            Shape.TextEffect.FontName = HSFontList.Item(Shape.TextEffect.FontName).name
                        End If
                    End If
                End If

        End Select
    End Sub


    ''' <summary>
    ''' Trims every non-blank hyperlink display text and makes sure a space separates each such link
    ''' from the character before it and after it, except at the very start and end of the document.
    ''' Once the spaces exist, repeated calls only re-trim.
    ''' </summary>
    Private Sub DocumentNormalization()
        Try
            Dim myhyper As Microsoft.Office.Interop.Word.Hyperlink
            If varwdoc.Hyperlinks.Count > 0 Then
                For Each myhyper In varwdoc.Hyperlinks
                    If myhyper.TextToDisplay.Trim.Length > 0 Then
                        myhyper.TextToDisplay = myhyper.TextToDisplay.Trim
                        'Set space before hyperlink if missing
                        If myhyper.Range.Start > 0 Then
                            If varwdoc.Range(myhyper.Range.Start - 1, myhyper.Range.Start).Text <> " " Then
                                varwdoc.Range(myhyper.Range.Start, myhyper.Range.Start).Text = " "
                            End If
                        End If

                        'Set space after hyperlink if missing
                        If myhyper.Range.End < varwdoc.Range.End Then
                            If varwdoc.Range(myhyper.Range.End, myhyper.Range.End + 1).Text <> " " Then
                                varwdoc.Range(myhyper.Range.End, myhyper.Range.End).Text = " "
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the link type: inline-shape and shape links go to the shape helpers with the
    ''' link's shape, and text links get the same digit-count tests on the first character of their
    ''' display text. Exceptions are rethrown to GetKhmerPhrase, which logs them.
    ''' </summary>
    Private Sub GetHyperlinkINRange(ByVal Hyper As Microsoft.Office.Interop.Word.Hyperlink, ByVal PType As PhraseType)
        Dim fontname As String
        Dim fontsz As Single
        Dim hyperRange As Microsoft.Office.Interop.Word.Range
        Try
            Select Case Hyper.Type
                Case Microsoft.Office.Core.MsoHyperlinkType.msoHyperlinkInlineShape
                    GetInLShapeINRange(Hyper.Shape, PType)
                Case Microsoft.Office.Core.MsoHyperlinkType.msoHyperlinkRange
                    If Hyper.TextToDisplay.Length > 0 Then
                        Dim intstr As Integer
                        Select Case PType
                            Case PhraseType.KhmerUnicode
                                intstr = AscW(Hyper.TextToDisplay)
                                If intstr.ToString.Length = 4 Then
                                    varPhraseText = Hyper.TextToDisplay
                                    varPhraseFontName = Hyper.Range.Font.Name
                                    RaiseEvent PhraseChange()
                                    ' In Unicode mode only the display text changes; no font is
                                    ' remapped.
                                    If varReplaceText <> Nothing Then
                                        Hyper.TextToDisplay = varReplaceText
                                    End If
                                End If

                            Case PhraseType.KhmerASCII
                                intstr = AscW(Hyper.TextToDisplay)
                                If intstr.ToString.Length < 4 Then
                                    If HSFontList.ContainsKey(Hyper.Range.Font.Name) Then
                                        varPhraseText = Hyper.TextToDisplay
                                        varPhraseFontName = Hyper.Range.Font.Name
                                        varFontGroup = HSFontList.Item(varPhraseFontName).group
                                        RaiseEvent PhraseChange()
                                        If varReplaceText <> Nothing Then
                                            ' Size and font name are read from the link's first
                                            ' character before the display text is replaced, and
                                            ' the table lookups below use that saved name, so
                                            ' renaming the font does not change later lookups.
                                            hyperRange = Hyper.Range
                                            hyperRange.SetRange(Hyper.Range.Start, Hyper.Range.Start + 1)
                                            fontsz = hyperRange.Font.Size
                                            fontname = hyperRange.Font.Name
                                            Hyper.TextToDisplay = varReplaceText
                                            Hyper.Range.Font.Size = fontsz * HSFontList.Item(fontname).sizefactor
                                            Hyper.Range.Font.SizeBi = fontsz * HSFontList.Item(fontname).sizefactor

                                            Hyper.Range.Font.Name = HSFontList.Item(fontname).name
                                            Hyper.Range.Font.NameAscii = HSFontList.Item(fontname).name
                                            Hyper.Range.Font.NameBi = HSFontList.Item(fontname).name
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                Case Microsoft.Office.Core.MsoHyperlinkType.msoHyperlinkShape
                    GetShapeINRange(Hyper.Shape, PType)
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Sends every floating shape in the document except drawing canvases to GetShapeINRange.
    ''' </summary>
    Public Sub AccessShape(ByVal PType As KhmerPhrase.PhraseType)
        Dim shape As Microsoft.Office.Interop.Word.Shape
        For Each shape In varwdoc.Shapes
            If shape.Type <> Microsoft.Office.Core.MsoShapeType.msoCanvas Then GetShapeINRange(shape, PType)
        Next
    End Sub

    ''' <summary>
    ''' Covers only the primary header and footer of the first section; the HEADERFOOTER tag keeps
    ''' the scan from descending into comments, shapes, footnotes or endnotes.
    ''' </summary>
    Public Sub AccessHeaderFooter(ByVal PType As PhraseType)
        GetKhmerPhrase(varwdoc.Sections(1).Headers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range, PType, "HEADERFOOTER")
        GetKhmerPhrase(varwdoc.Sections(1).Footers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range, PType, "HEADERFOOTER")
    End Sub
    ''' <summary>
    ''' The font table must be loaded before any scan, since both modes look fonts up in it.
    ''' </summary>
    Public Sub New(ByVal Wdoc As Microsoft.Office.Interop.Word.Document)
        varwdoc = Wdoc
        LoadFontList()
    End Sub
    ''' <summary>
    ''' Accepts every phrase; none of its arguments are read.
    ''' </summary>
    Private Function CheckPhrase(ByVal strRange As StStringRange, _
                                 ByVal BaseRange As Range, _
                                 ByVal PType As PhraseType) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' True for first-character codes 33 to 126, 161 to 254 and 8216 to 8217. Nothing and the empty
    ''' string compare equal in VB, so both give -1 and return False.
    ''' </summary>
    Private Function CheckChar(ByVal KhChar As String) As Boolean
        Dim AscCode As Integer
        AscCode = (IIf(KhChar <> Nothing, AscW(KhChar), -1))
        If (AscCode >= 33 And AscCode <= 126) Or (AscCode >= 161 And AscCode <= 254) Or (AscCode >= 8216 And AscCode <= 8217) Then
            CheckChar = True
            Exit Function
        End If
        CheckChar = False
    End Function

    ''' <summary>
    ''' True when the first character's code has fewer than four decimal digits, that is, below
    ''' 1000. Nothing or "" gives -1, whose text "-1" has two characters, so these also return True.
    ''' </summary>
    Private Function CheckUnicodeChar(ByVal KhChar As String) As Boolean
        Dim AscCode As Integer
        AscCode = (IIf(KhChar <> Nothing, AscW(KhChar), -1))
        If AscCode.ToString.Length < 4 Then
            CheckUnicodeChar = True
            Exit Function
        End If
        CheckUnicodeChar = False
    End Function

    ''' <summary>
    ''' Like the one-argument CheckChar, but it uses Asc, which reads the code in the system ANSI
    ''' code page. It also starts the first range at 32, so a space qualifies, and it requires
    ''' FontName to be in the table.
    ''' </summary>
    Private Function CheckChar(ByVal FontName As String, ByVal KhChar As String) As Boolean
        Dim AscCode As Integer
        AscCode = (IIf(KhChar <> Nothing, Asc(KhChar), -1))
        If HSFontList.ContainsKey(FontName) And ((AscCode >= 32 And AscCode <= 126) Or (AscCode >= 161 And AscCode <= 254) Or (AscCode >= 8216 And AscCode <= 8217)) Then
            CheckChar = True
            Exit Function
        End If
        CheckChar = False
    End Function

    ''' <summary>
    ''' Reads the table from mapping\FontType.dat, resolved against the current working directory.
    ''' Each line is key=target font=size factor=group; for example, fields FontA, FontB, 1.5 and 2
    ''' map FontA to FontB at one and a half times the size, in group 2.
    ''' </summary>
    Private Sub LoadFontList()
        Dim ReadFontText As StreamReader
        Dim MyFontPro As FontProperties

        ReadFontText = New StreamReader("mapping\FontType.dat")

        Dim arrStr() As String
        ReDim arrStr(3)

        HSFontList = New System.Collections.Hashtable()

        Dim i As Integer = 0
        Try
            While ReadFontText.Peek >= 0
                Dim txtline As String
                txtline = ReadFontText.ReadLine
                arrStr = txtline.Split("=")
                If Not IsNothing(arrStr) Then
                    ' Blank lines and lines whose first non-space character is #, ; or ' are
                    ' skipped.
                    If arrStr(0).Trim.Length > 0 Then
                        If (arrStr(0).Trim.Chars(0) <> "#" And _
                            arrStr(0).Trim.Chars(0) <> ";" And _
                            arrStr(0).Trim.Chars(0) <> "'") Then
                            ' When a key appears more than once, the first line wins.
                            If HSFontList.ContainsKey(arrStr(0).Trim) = False Then
                                ' A line with fewer than four fields raises an exception here; the
                                ' Finally closes the file, and the exception leaves the
                                ' constructor.
                                MyFontPro.name = arrStr(1).Trim
                                ' CDbl parses with the current culture, so the decimal separator
                                ' in the file must match that culture.
                                MyFontPro.sizefactor = CDbl(arrStr(2).Trim)
                                MyFontPro.group = CInt(arrStr(3).Trim)
                                HSFontList.Add(arrStr(0).Trim, MyFontPro)
                                ' The hashtable holds a boxed copy of the structure, so resetting
                                ' the local does not touch the stored entry.
                                MyFontPro = Nothing
                            End If
                        End If
                    End If
                End If
            End While
        Finally
            ReadFontText.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Appends an entry with the time, document name, context and message to data/PANERROR.txt,
    ''' relative to the working directory. Under On Error Resume Next a failure while logging is
    ''' skipped, so the caller still receives the exception that GetKhmerPhrase rethrows.
    ''' </summary>
    Private Sub SaveError(ByVal exStr As String, Optional ByVal OrgString As String = "")
        On Error Resume Next
        Dim sw As StreamWriter
        sw = New StreamWriter("data/PANERROR.txt", True)
        sw.WriteLine("=============================================")
        sw.WriteLine("DATE: " + DateTime.Now)
        sw.WriteLine("Document Name: " + varwdoc.Name)
        sw.WriteLine("Error String: " + OrgString)
        sw.WriteLine("Error message: " + exStr)
        sw.WriteLine("=============================================")
        sw.Close()
    End Sub

End Class
