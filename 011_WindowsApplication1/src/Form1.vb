''' <summary>
''' Attaches to a running PowerPoint instance on load and rewrites Lao text in its active
''' presentation, visiting every slide shape and then the slide master shapes. Form1_Load drives the
''' walk, and BreakRecus descends into grouped shapes. BreakInShape finds qualifying runs in text
''' frames, table cells, text effects and diagram nodes, using SLength to measure each run and the
''' shared Line_Break object to produce replacement text. The terminator flag is set by Button1 and
''' polled after Application.DoEvents calls, so a click during processing stops the work. Once
''' processing finishes, the same button closes the application.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Set once in Form1_Load from the running PowerPoint process, and every later shape access
    ''' goes through ppPres.
    ''' </summary>
    Dim ppApp As Microsoft.Office.Interop.PowerPoint.Application
    Dim ppPres As Microsoft.Office.Interop.PowerPoint.Presentation

    ''' <summary>
    ''' Created in Form1_Load before any shape is visited. Callers re-measure the text after each
    ''' lineBreaking call rather than assuming the output keeps the input's length.
    ''' </summary>
    Private linebreak As Spell_Checker.Line_Break
    ''' <summary>
    ''' Written only by Button1_Click and checked after DoEvents calls. When it is True, most checks
    ''' show a cancel message and End the process.
    ''' </summary>
    Private terminator As Boolean = False

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        linebreak = New Spell_Checker.Line_Break
        Dim pshape As Microsoft.Office.Interop.PowerPoint.Shape
        Dim i, j As Integer

        Try

            ' GetObject with an empty path attaches to an already running PowerPoint rather than
            ' starting one. If that or reading the active presentation fails, the Catch ends the
            ' application, so the rest of the method can rely on ppPres being set.
            ppApp = GetObject(, "PowerPoint.Application")
            ppPres = ppApp.ActivePresentation

        Catch err As Exception
            MsgBox("No active MS PowerPoint presentation", MsgBoxStyle.Critical)
            End
        End Try

        pBar.Minimum = 0
        ' The bar moves by one per slide, after that slide is done.
        pBar.Maximum = ppPres.Slides.Count

        ' Load runs before the form is first displayed, so the form is shown here. Without this,
        ' the progress bar and cancel button would not be visible during the long loop below.
        Me.Show()

        Try

            For j = 1 To ppPres.Slides.Count
                ' Shapes are indexed from 1. Group shapes go to BreakRecus so that nested shapes
                ' are reached, and all other shapes go straight to BreakInShape, which picks its
                ' own branch by shape kind.
                For i = 1 To ppPres.Slides(j).Shapes.Count
                    pshape = ppPres.Slides(j).Shapes(i)

                    If pshape.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                        BreakRecus(pshape.GroupItems)
                    Else
                        BreakInShape(pshape)
                    End If
                    ' DoEvents lets a pending Button1 click run and set terminator, and the check
                    ' right after turns that into a cancel message and process exit.
                    System.Windows.Forms.Application.DoEvents()
                    If terminator Then
                        MsgBox("Line breaking process is canceled", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                        End
                    End If
                Next
                pBar.Value += 1
            Next

            ' The master shapes are done once, after all the slides.
            For i = 1 To ppPres.SlideMaster.Shapes.Count

                pshape = ppPres.SlideMaster.Shapes(i)

                ' Master shapes are filtered before the call. Embedded OLE objects are skipped,
                ' and only shapes with a text frame, a table, a text effect or a diagram node are
                ' passed on.
                If pshape.Type = Microsoft.Office.Core.MsoShapeType.msoEmbeddedOLEObject Then
                    'Do nothing
                Else
                    If pshape.HasTextFrame = Microsoft.Office.Core.MsoTriState.msoTrue Then
                        BreakInShape(pshape)
                    ElseIf pshape.HasTable = Microsoft.Office.Core.MsoTriState.msoTrue Then
                        BreakInShape(pshape)
                    ElseIf pshape.Type = Microsoft.Office.Core.MsoShapeType.msoTextEffect Then
                        BreakInShape(pshape)
                    Else
                        Try
                            ' If reading HasDiagramNode raises, the empty Catch skips that shape
                            ' and moves on to the next master shape.
                            If pshape.HasDiagramNode = Microsoft.Office.Core.MsoTriState.msoTrue Then
                                BreakInShape(pshape)
                            End If
                        Catch err As Exception

                        End Try
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
                If terminator Then
                    MsgBox("Line breaking process is canceled", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    End
                End If
            Next

        Catch er As Exception
            ' An error that escapes BreakInShape leaves both loops at that shape, so the remaining
            ' slides and master shapes are not processed.
            MsgBox(er.Message, MsgBoxStyle.Critical)
        End Try
        ' This is also reached after an error message from the loops above.
        Label1.Text = "Line breaking process is completed"
        ' The "OK" caption switches Button1_Click from cancelling to closing the application.
        Button1.Text = "OK"
    End Sub

    ''' <summary>
    ''' Each branch scans its text one character at a time. On a character accepted by isLao, it
    ''' replaces the run measured by SLength with linebreak.lineBreaking's output. Any error outside
    ''' the inner diagram Try shows a closed-presentation message and ends the application unless
    ''' cancellation is already set.
    ''' </summary>
    Public Sub BreakInShape(ByRef pshape As Microsoft.Office.Interop.PowerPoint.Shape)
        If terminator Then
            MsgBox("Line breaking process is canceled", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
            End
        End If
        Dim pTRg As Microsoft.Office.Interop.PowerPoint.TextRange, length, i, k, index, j As Integer
        Dim isStylisted As Boolean = False
        Dim result As String
        Try

            If pshape.Type = Microsoft.Office.Core.MsoShapeType.msoEmbeddedOLEObject Then
                'Do nothing
            ElseIf pshape.Type = Microsoft.Office.Core.MsoShapeType.msoTextEffect Then
                ' Text effects are rewritten as a whole, without the per-run scan used for text
                ' frames.
                pshape.TextEffect.Text = linebreak.lineBreaking(pshape.TextEffect.Text)
            ElseIf pshape.HasTextFrame Then
                i = 1
                length = pshape.TextFrame.TextRange.Length
                While i <= length
                    ' Characters is 1-based, and length is re-read after each rewrite, so the loop
                    ' bound follows the current text rather than the original.
                    pTRg = pshape.TextFrame.TextRange.Characters(i, 1)

                    If isLao(AscW(pTRg.Text.Chars(0))) Then
                        isStylisted = True
                        ' j is the run length from i, so Characters(i, j) covers the qualifying
                        ' character and the following characters with identical formatting, up to
                        ' a space, tab or line break.
                        j = SLength(pshape.TextFrame.TextRange, i)

                        Dim runRange As Microsoft.Office.Interop.PowerPoint.TextRange
                        runRange = pshape.TextFrame.TextRange.Characters(i, j)
                        result = linebreak.lineBreaking(runRange.Text)
                        runRange.Text = result

                        ' Moves i to the last inserted character so that the i + 1 below lands
                        ' just past the rewritten text. For example, i = 3 with a 5-character run
                        ' rewritten to 7 characters gives i = 9, then 10.
                        i = i + result.Length - 1
                        length = pshape.TextFrame.TextRange.Length
                    End If

                    i = i + 1
                    System.Windows.Forms.Application.DoEvents()
                        If terminator Then
                            MsgBox("Line breaking process is canceled", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                            End
                        End If
                End While

                ' In a text frame, isStylisted is never reset. Once any run has been rewritten,
                ' 1.5 line spacing is applied to the whole frame.
                If isStylisted Then
                    pshape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1.5
                End If
            ElseIf pshape.HasTable Then
                ' Each cell gets the same scan as a text frame, and rows and columns are 1-based.
                For i = 1 To pshape.Table.Rows.Count
                    For k = 1 To pshape.Table.Columns.Count
                        index = 1
                        length = pshape.Table.Cell(i, k).Shape.TextFrame.TextRange.Length
                        While index <= length
                            pTRg = pshape.Table.Cell(i, k).Shape.TextFrame.TextRange.Characters(index, 1)
                            If isLao(AscW(pTRg.Text.Chars(0))) Then
                                isStylisted = True

                                j = SLength(pshape.Table.Cell(i, k).Shape.TextFrame.TextRange, index)

                                Dim runRange As Microsoft.Office.Interop.PowerPoint.TextRange
                                runRange = pshape.Table.Cell(i, k).Shape.TextFrame.TextRange.Characters(index, j)
                                result = linebreak.lineBreaking(runRange.Text)
                                runRange.Text = result
                                index = index + result.Length - 1
                                length = pshape.Table.Cell(i, k).Shape.TextFrame.TextRange.Length
                            End If
                            index = index + 1

                            System.Windows.Forms.Application.DoEvents()
                            If terminator Then
                                MsgBox("Line breaking process is canceled", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                                End
                            End If
                        End While
                        ' Here the flag is reset for each cell, so the 1.5 spacing goes only on
                        ' cells where a run was rewritten.
                        If isStylisted Then
                            pshape.Table.Cell(i, k).Shape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1.5
                            isStylisted = False
                        End If
                    Next
                Next
            Else
                Try
                    If pshape.HasDiagram Then
                        ' Venn and target diagrams are read through each node's TextShape, and
                        ' other diagram types through its Shape. Otherwise, both loops follow the
                        ' text-frame scan.
                        If pshape.Diagram.Type = Microsoft.Office.Core.MsoDiagramType.msoDiagramVenn Or pshape.Diagram.Type = Microsoft.Office.Core.MsoDiagramType.msoDiagramTarget Then
                            For k = 1 To pshape.Diagram.Nodes.Count
                                index = 1
                                length = pshape.Diagram.Nodes(k).TextShape.TextFrame.TextRange.Length
                                While index <= length
                                    pTRg = pshape.Diagram.Nodes(k).TextShape.TextFrame.TextRange.Characters(index, 1)
                                    If isLao(AscW(pTRg.Text.Chars(0))) Then
                                        isStylisted = True

                                        j = SLength(pshape.Diagram.Nodes(k).TextShape.TextFrame.TextRange, index)

                                        Dim runRange As Microsoft.Office.Interop.PowerPoint.TextRange
                                        runRange = pshape.Diagram.Nodes(k).TextShape.TextFrame.TextRange.Characters(index, j)
                                        result = linebreak.lineBreaking(runRange.Text)
                                        runRange.Text = result
                                        index = index + result.Length - 1
                                        length = pshape.Diagram.Nodes(k).TextShape.TextFrame.TextRange.Length

                                    End If
                                    index = index + 1

                                    System.Windows.Forms.Application.DoEvents()
                                    If terminator Then
                                        MsgBox("Line breaking process is canceled", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                                        End
                                    End If
                                End While
                                If isStylisted Then
                                    pshape.Diagram.Nodes(k).TextShape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1.5
                                    isStylisted = False
                                End If
                            Next
                        Else
                            For k = 1 To pshape.Diagram.Nodes.Count
                                index = 1
                                length = pshape.Diagram.Nodes(k).Shape.TextFrame.TextRange.Length
                                While index <= length
                                    pTRg = pshape.Diagram.Nodes(k).Shape.TextFrame.TextRange.Characters(index, 1)
                                    If isLao(AscW(pTRg.Text.Chars(0))) Then
                                        isStylisted = True
                                        j = SLength(pshape.Diagram.Nodes(k).Shape.TextFrame.TextRange, index)

                                        Dim runRange As Microsoft.Office.Interop.PowerPoint.TextRange
                                        runRange = pshape.Diagram.Nodes(k).Shape.TextFrame.TextRange.Characters(index, j)
                                        result = linebreak.lineBreaking(runRange.Text)
                                        runRange.Text = result
                                        index = index + result.Length - 1
                                        length = pshape.Diagram.Nodes(k).Shape.TextFrame.TextRange.Length
                                    End If
                                    index = index + 1

                                    System.Windows.Forms.Application.DoEvents()
                                    If terminator Then
                                        MsgBox("Line breaking process is canceled", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                                        End
                                    End If
                                End While
                                If isStylisted Then
                                    pshape.Diagram.Nodes(k).Shape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1.5
                                    isStylisted = False
                                End If
                            Next
                        End If
                    End If
                Catch err As Exception

                End Try
            End If

        Catch er As Exception
            ' When terminator is already set, the error is ignored and control returns to the
            ' caller.
            If terminator = False Then
                MsgBox("Active presentation is closed or corupted," & vbCrLf & "Please try again.", MsgBoxStyle.Critical, "Power Point Lao Standardization")
                End
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns how many characters from pIndexFrom share the first character's color, bold, italic,
    ''' underline, superscript and subscript settings, stopping before the first space, tab or line
    ''' break. Every return path gives at least 1 when pIndexFrom is within the text, so the
    ''' caller's range always includes the starting character.
    ''' </summary>
    Function SLength(ByVal pTextRange As Microsoft.Office.Interop.PowerPoint.TextRange, ByVal pIndexFrom As Integer) As Integer
        If terminator Then
            MsgBox("Line breaking process is canceled", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
            End
        End If
        ' A line break or tab at the start counts as a one-character run by itself.
        If pTextRange.Characters(pIndexFrom, 1).Text = vbCrLf Or pTextRange.Characters(pIndexFrom, 1).Text = vbTab Then
            Return 1
        End If
        Dim iRgColor, i As Integer
        Dim fontFlags(5) As Microsoft.Office.Core.MsoTriState
        Dim fontName As String = pTextRange.Characters(pIndexFrom, 1).Font.Name

        ' The starting character's formatting is the reference that each later character is
        ' compared against.
        iRgColor = pTextRange.Characters(pIndexFrom, 1).Font.Color.RGB
        fontFlags(0) = pTextRange.Characters(pIndexFrom, 1).Font.Bold
        fontFlags(1) = pTextRange.Characters(pIndexFrom, 1).Font.Italic
        fontFlags(2) = pTextRange.Characters(pIndexFrom, 1).Font.Underline
        fontFlags(3) = pTextRange.Characters(pIndexFrom, 1).Font.Superscript
        fontFlags(4) = pTextRange.Characters(pIndexFrom, 1).Font.Subscript
        Dim pTrg As Microsoft.Office.Interop.PowerPoint.TextRange
        i = pIndexFrom
        ' A start on the last character cannot extend any further, so the run is 1.
        If pIndexFrom = pTextRange.Length Then
            Return 1
        End If
        i = pIndexFrom + 1
        While i <= pTextRange.Length
            pTrg = pTextRange.Characters(i, 1)
            ' The stopping character is excluded. For "ab c" starting at 1, position 3 is a space
            ' and the result is 3 - 1 = 2.
            If pTrg.Text = vbCrLf Or pTrg.Text = vbTab Or pTrg.Text = " " Then Return (i - pIndexFrom)
            If Not pTrg.Font.Color.RGB = iRgColor Or _
            Not pTrg.Font.Bold = fontFlags(0) Or _
            Not pTrg.Font.Italic = fontFlags(1) Or _
            Not pTrg.Font.Underline = fontFlags(2) Or _
            Not pTrg.Font.Superscript = fontFlags(3) Or _
            Not pTrg.Font.Subscript = fontFlags(4) Then
                Return (i - pIndexFrom)
            End If
            i = i + 1
            System.Windows.Forms.Application.DoEvents()
            If terminator Then
                MsgBox("Line breaking process is canceled", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                End
            End If
        End While
        ' No break was found, so the run reaches the end of the text. With Length 10 and
        ' pIndexFrom 7, this returns 4, covering positions 7 to 10.
        Return (pTextRange.Length - pIndexFrom) + 1
    End Function

    ''' <summary>
    ''' Walks the group's members in order and recurses for nested groups, so every non-group member
    ''' reaches BreakInShape. It exits quietly if cancellation is already set.
    ''' </summary>
    Public Sub BreakRecus(ByRef pGroupItem As Microsoft.Office.Interop.PowerPoint.GroupShapes)
        If terminator Then Exit Sub
        Dim i As Integer
        For i = 1 To pGroupItem.Count
            If pGroupItem.Item(i).Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                BreakRecus(pGroupItem.Item(i).GroupItems)
            Else
                BreakInShape(pGroupItem.Item(i))
            End If
        Next
    End Sub

    Private Function isLao(ByVal c As Integer) As Boolean
        ' Accepts code points 3712 to 3839 (U+0E80 to U+0EFF, the Lao block), plus (, [, { and the
        ' left single and double quotation marks. A run that starts with an opening bracket or
        ' quote is therefore rewritten too.
        If (c >= 3712 And c <= 3839) Or c = 8220 Or c = 8216 Or c = 40 Or c = 91 Or c = 123 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The flag is set before the caption check. A click during processing is caught at the
        ' next poll and ends with a cancel message, while a click after completion, when the
        ' caption reads "OK", ends the application at once.
        terminator = True
        If Button1.Text = "OK" Then
            End
        End If
    End Sub

End Class
