''' <summary>
''' Runs Lao-oriented line breaking over the document that is active in a running Word instance,
''' using the Spell_Checker.Line_Break component. On load the form attaches to Word and sends a
''' range to linewrap. That range is either the current selection or each paragraph in turn,
''' followed by every non-canvas shape's text frame and each section's primary header and footer.
''' linewrap cuts a range at white space and replaces each segment's text with the component's
''' output. A shared cancel flag, set by the button, is polled between paragraphs and between
''' shapes. After completion, the same button closes the application.
''' </summary>
Public Class Form1
    'Declare an instance of your line breaking component
    Dim linebreak As Spell_Checker.Line_Break
    Dim wordApp As Microsoft.Office.Interop.Word.Application
    Dim wordDoc As Microsoft.Office.Interop.Word.Document
    Dim cancel As Boolean

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Initializing your line breaking component
        linebreak = New Spell_Checker.Line_Break()

        Try
            ' GetObject with an empty path attaches to an already running Word, so if Word is not
            ' running or has no active document, the form reports it and ends the application.
            wordApp = GetObject(, "word.application")
            wordDoc = wordApp.ActiveDocument
        Catch ex As Exception
            MsgBox("No Active MS Word Document", vbCritical)
            End
        End Try

        Dim i As Integer = 1

        pBar.Minimum = 0
        pBar.Maximum = wordDoc.Paragraphs.Count
        Me.Show()

        ' A selection spanning more than one character is processed as one range, and the bar
        ' advances once. Otherwise every paragraph is processed and advances the bar by one each.
        If (wordApp.Selection.Range.End - wordApp.Selection.Range.Start) > 1 Then
            pBar.Maximum = wordApp.Selection.Range.Paragraphs.Count
            If wordApp.Selection.Range.Text <> "" Then
                If wordApp.Selection.Range.Text.Length > 1 Then
                    linewrap(wordApp.Selection.Range)
                End If
            End If
            pBar.Value += 1
        Else
            For i = 1 To wordDoc.Paragraphs.Count
                pBar.Value += 1
                linewrap(wordDoc.Paragraphs(i).Range)
                ' DoEvents lets a click on bCancel run between paragraphs, so the cancel flag can
                ' be seen here.
                Application.DoEvents()
                If cancel = True Then
                    MsgBox("Line breaking processes is canceled", vbInformation)
                    End
                End If
            Next
        End If

        wrapShape()
        wrapHeaderFooter()
        Label1.Text = "Line breaking process is completed"
        bCancel.Text = "OK"
    End Sub


    'Your method to loop through paragraphs
    Private Sub linewrap(ByRef rng As Microsoft.Office.Interop.Word.Range)
        'Used as a counter in adding new characters
        'inserted as a result of the line breaking

        Dim addedCharacters As Integer
        Dim brokenText As String
        Dim rngStart As Integer = 0
        Dim rngEnd As Integer = 0
        Dim curEnd As Integer = 0
        Dim curStart As Integer = 0
        Dim segEnd As Integer

        With rng

            If (.Text.Length > 2) Then
                rngStart = rng.Start
                rngEnd = rng.End
                ' curEnd is one before the range end, so the range's last character is never part
                ' of a segment.
                curEnd = rng.End - 1
                curStart = rng.Start

                Do
                    ' Find on rng moves rng itself onto the next white space found, which is why
                    ' its Start and End are read back as the segment end and resume point.
                    .Find.Execute(FindText:="^w", Forward:=True)

                    If rng.Find.Found Then
                        rngEnd = rng.End
                        segEnd = rng.Start

                        rng.SetRange(rngStart, segEnd)
                        rng.Select()

                        ' White space right at the segment start leaves it empty. It stays empty,
                        ' and the text after the white space is broken as the next segment.
                        If rngStart = segEnd Then
                            rngStart = rngStart + 1
                            segEnd = rngStart
                            rng.SetRange(rngStart, segEnd)
                        End If

                        If rng.Text <> "" Then
                            Dim len As Integer = rng.Text.Length()

                            ' If the span holds more than twice as many positions as its text has
                            ' characters, only the last len positions are kept. For example,
                            ' rngStart 100, segEnd 130 and a text length of 10 give rngStart 120.
                            If (segEnd - rngStart) > (len * 2) Then
                                rngStart = segEnd - len
                                rng.SetRange(rngStart, segEnd)
                                rng.Select()
                            End If
                        End If

                        If rng.Text <> "" Then
                            ' Segments of one character, or containing inline shapes, are left
                            ' unchanged.
                            If rng.Text.Length > 1 And rng.InlineShapes.Count < 1 Then
                                brokenText = linebreak.lineBreaking(rng.Text)
                                addedCharacters = brokenText.Length - rng.Text.Length
                                rng.Text = brokenText
                            End If
                        End If

                        ' The characters inserted by breaking push the resume point and limit
                        ' forward. For example, "abc" becoming a 5-character string shifts both by
                        ' 2.
                        rngEnd = rngEnd + addedCharacters
                        curEnd = curEnd + addedCharacters
                        addedCharacters = 0
                        ' Searching resumes after the white space just found. It stops once the
                        ' resume point reaches curEnd, or when Find finds nothing more.
                        rng.SetRange(rngEnd, curEnd)
                        rng.Select()
                        rngStart = rngEnd

                        If rngEnd >= curEnd Then
                            Exit Do
                        End If
                    End If

                Loop While rng.Find.Found = True

                ' The text after the last white space has no following match, so it is broken here
                ' as a final segment.
                If rngStart < curEnd Then
                    rng.SetRange(rngStart, curEnd)

                    If rng.Text.Length > 1 And rng.InlineShapes.Count < 1 Then
                        brokenText = linebreak.lineBreaking(rng.Text)
                        rng.Text = brokenText
                    End If
                End If
            End If

        End With
    End Sub

    Private Function isLao(ByVal c As Integer) As Boolean
        If (c >= 3712 And c <= 3839) Or _
        c = 8220 Or c = 8216 Or _
        c = 40 Or c = 91 Or _
        c = 123 Then
            Return True
        End If

        Return False
    End Function


    'Makes sure that Lao line breaking wraps around
    'a character shapes e.g. text boxes etc
    Public Sub wrapShape()
        Dim shp As Microsoft.Office.Interop.Word.Shape
        For Each shp In wordDoc.Shapes
            ' Canvases are skipped; every other shape goes through its text frame.
            If shp.Type <> Microsoft.Office.Core.MsoShapeType.msoCanvas Then
                GetShapeINRange(shp)
            End If

            If cancel = True Then
                MsgBox("Line breaking processes is canceled", vbInformation)
                End
            End If
        Next

    End Sub

    ''' <summary>
    ''' Line-breaks the text of a shape that holds text, as linewrap does for a range.
    ''' </summary>
    Private Sub GetShapeINRange(ByVal shp As Microsoft.Office.Interop.Word.Shape)
        If shp.TextFrame.HasText Then
            linewrap(shp.TextFrame.TextRange)
        End If
    End Sub
    'wraps Header/Footer with line breaking
    Private Sub wrapHeaderFooter()
        Dim i As Integer
        For i = 1 To wordDoc.Sections.Count
            ' Only the primary header and footer of each section are processed.
            linewrap(wordDoc.Sections(i).Headers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range)
            linewrap(wordDoc.Sections(i).Footers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range)
        Next
    End Sub

    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        ' After completion the button reads OK and closes the application; before that, a click
        ' only sets the flag polled by the loops.
        If bCancel.Text = "OK" Then
            End
        End If
        cancel = True
    End Sub
End Class
