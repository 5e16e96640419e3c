' Walks every non-empty cell in a worksheet's used range and, for each run of characters whose
' font passes IsKhmerFont, replaces the run with the text from getConvertedString and applies the
' returned font name and size. SLength finds where a run ends, writeToCells writes it, and
' getFormatCells then re-applies the styling. getFormatCells sizes its ranges from the shared
' arrconverted field, so it only works after ConvertRange has stored the converted array there.
' The module field i is the character cursor for the cell being converted. Each visited cell
' advances Form1.progBar by one.
Option Strict Off
Option Explicit On

Imports WordAutomation.Form1
Imports WordAutomation.ShapeModule
Imports System.Linq
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Module RangeModule

    ''' <summary>
    ''' Holds the latest getConvertedString result: index 0 is the new text, 1 the font name and 2
    ''' the font size.
    ''' </summary>
    Private arrconverted() As String


    ''' <summary>
    ''' Returns the number of used-range cells counted, so a caller can match it against the
    ''' progress bar's range.
    ''' </summary>
    Function ConvertRange(ByRef sheet As Excel.Worksheet) As Integer

        Dim intCount As Integer = 0

      
        '--- Actual Searching of String ---

        Dim col As Excel.Range
        Dim rangeString As String ' First Cell Address

        Try
            ' The "*" wildcard with whole-cell matching finds any non-empty cell, searched column
            ' by column. FindNext later walks the same order until it returns to the first
            ' address.
            col = sheet.Range(sheet.UsedRange.Address).Find("*", , Excel.XlFindLookIn.xlFormulas, Excel.XlLookAt.xlWhole, _
                                Excel.XlSearchOrder.xlByColumns, Excel.XlSearchDirection.xlNext, False, , True)

            If Not col Is Nothing Then
                rangeString = col.Address
                Do
                    ' A cell whose Text is Nothing skips conversion but is still counted toward
                    ' the progress bar.
                    If col.Text Is Nothing Then
                        GoTo NextColIteration
                    End If

                    ' Cells holding a single space, formula cells and numeric values are left
                    ' unchanged.
                    If col.Text <> " " AndAlso col.HasFormula = False Then

                        If Not IsNumeric(col.Value()) Then
                            Try

                                ' The end value is read again on every pass, as a rewritten run
                                ' can make the cell shorter or longer.
                                i = 1
                                Do While i <= col.Characters.Count

                                    Dim ordVal As String = AscW(col.Characters(i, 1).Text)

                                    ' If the run is converted, i jumps past the rewritten text.
                                    ' For example, a 3-character run at i = 1 that becomes 5
                                    ' characters gives i = 1 + 5 - 1 = 5, and the i += 1 below
                                    ' moves to 6, the first character after the new text.
                                    If IsKhmerFont(col.Characters(i, 1).Font.Name) Then

                                        System.Windows.Forms.Application.DoEvents()

                                        ' The run covers the characters from i that share font and
                                        ' style, so each call converts one uniformly formatted
                                        ' piece.
                                        Dim length = SLength(col, i)

                                        arrconverted = getConvertedString(col.Characters(i, length).Text, _
                                        col.Characters(i, length).Font.Name, col.Characters(i, length).Font.Size)

                                        Try
                                            writeToCells(col, arrconverted, i, length)
                                        Catch ex As Exception
                                        End Try

                                        ' As the number of unicode letter(s) per one khmer letter may vary, 
                                        ' the loop will need to increment i based upon this
                                        ' this new letter is a single letter, but may occupy more than one unicode

                                        i = i + arrconverted(0).Length - 1

                                    End If
                                    i += 1
                                Loop
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                        End If

                    End If

                    col = sheet.Range(sheet.UsedRange.Address).FindNext(col)
NextColIteration:

                    intCount += 1
                    Form1.progBar.Value += 1
                Loop While Not col Is Nothing AndAlso Not col.Address = rangeString

                arrconverted = Nothing
            End If

            ' Cells the search never reached are still added to the progress bar. For example, if
            ' the used range has 20 cells and 12 were visited, the bar gains 8 and the function
            ' returns 20.
            Dim lastUn As Integer = sheet.UsedRange.Count - intCount

            If lastUn > 0 Then
                intCount = sheet.UsedRange.Count()
                Form1.progBar.Value += lastUn
            End If

            col = Nothing
            ConvertRange = intCount

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Replaces length characters starting at i with arr(0), so the cell's text can grow or shrink.
    ''' </summary>
    Private Sub writeToCells(ByRef r As Excel.Range, ByRef arr() As String, Optional ByRef i As Integer = 0, Optional ByRef length As Integer = 1)

        Try

            System.Windows.Forms.Application.DoEvents()

            r.Characters(i, length).Text = arr(0)

            ' An empty result deletes the run, and no font is applied because there are no
            ' characters left to format.
            If Not arr(0) = "" Then
                r.Characters(i, arr(0).Length).Font.Name = arr(1)
                r.Characters(i, arr(0).Length).Font.Size = arr(2)
                getFormatCells(r, arr, i, length)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Private i As Integer

    ''' <summary>
    ''' Reads each style of the new text and writes it back when it is set, turning a single
    ''' underline into True. The color index is re-applied only when it is positive.
    ''' </summary>
    Private Sub getFormatCells(ByRef r As Excel.Range, ByRef arr() As String, Optional ByVal i As Integer = 0, Optional ByVal length As Integer = 1)

        Try

            Dim intColor As Integer

            intColor = r.Characters(i, arrconverted(0).Length).Font.ColorIndex

            If r.Characters(i, arrconverted(0).Length).Font.Bold = True Then
                r.Characters(i, arrconverted(0).Length).Font.Bold = True
            End If

            If r.Characters(i, arrconverted(0).Length).Font.Italic = True Then
                r.Characters(i, arrconverted(0).Length).Font.Italic = True
            End If

            If r.Characters(i, arrconverted(0).Length).Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleSingle Then
                r.Characters(i, arrconverted(0).Length).Font.Underline = True
            End If

            If intColor > 0 Then
                r.Characters(i, arrconverted(0).Length).Font.ColorIndex = intColor
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Trims the name and returns the HSFontList entry's name when the trimmed name is a key;
    ''' otherwise it returns the trimmed name itself.
    ''' </summary>
    Function GenerateFontName(ByVal parFontName As String) As String

        parFontName = parFontName.Trim()

        System.Windows.Forms.Application.DoEvents()

        Try

            If HSFontList.ContainsKey(parFontName) Then
                GenerateFontName = HSFontList(parFontName).name
            Else
                GenerateFontName = parFontName
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Scales the size by the entry's sizefactor, so size 10 with a factor of 1.5 gives 15. The
    ''' name is not trimmed here, unlike in GenerateFontName.
    ''' </summary>
    Function GenerateSize(ByVal parFontName As String, ByVal parSize As Double) As Double

        System.Windows.Forms.Application.DoEvents()
        Try
            If HSFontList.ContainsKey(parFontName) Then
                GenerateSize = parSize * HSFontList(parFontName).sizefactor
            Else
                GenerateSize = parSize
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns how many characters from parIndexFrom share the first character's mapped font name,
    ''' raw font name, color, bold, italic and underline.
    ''' </summary>
    Public Function SLength(ByVal parCell As Excel.Range, ByVal parIndexFrom As Integer) As Integer
        Dim cIdx As Integer
        Dim cLen As Integer
        Dim cOrigColor As Integer
        Dim cOrigStyle(5) As Microsoft.Office.Core.MsoTriState

        Dim FontName As String
        Dim cFontName As String
        Dim ch As Excel.Characters

        '---------------------------------------------------------------------
        ' This parameter function Begin initiating with From Index

        Try

            cOrigColor = CInt(parCell.Characters(parIndexFrom, 1).Font.Color)
            cOrigStyle(0) = CInt(parCell.Characters(parIndexFrom, 1).Font.Bold)
            cOrigStyle(1) = CInt(parCell.Characters(parIndexFrom, 1).Font.Italic)
            cOrigStyle(2) = CInt(parCell.Characters(parIndexFrom, 1).Font.Underline)

            cIdx = parIndexFrom

            ' A start on the cell's last character is a run of exactly 1.
            If (cIdx = parCell.Characters.Count) Then
                cLen = 1
                GoTo Rtn
            End If

            ch = parCell.Characters(cIdx, 1)

            FontName = ch.Font.Name

            Try

                cFontName = GenerateFontName(ch.Font.Name)

                cIdx += 1

                Do While cIdx <= parCell.Characters.Count

                    System.Windows.Forms.Application.DoEvents()

                    ch = parCell.Characters(cIdx, 1)

                    If Not cFontName = GenerateFontName(ch.Font.Name) Then
                        ' The run stops just before the first differing character. Starting at 2
                        ' and differing at 5 gives 5 - 2 = 3.
                        cLen = cIdx - parIndexFrom
                        GoTo Rtn
                    End If

                    If cOrigColor <> ch.Font.Color _
                    Or cOrigStyle(0) <> ch.Font.Bold _
                    Or cOrigStyle(1) <> ch.Font.Italic _
                    Or cOrigStyle(2) <> ch.Font.Underline Then
                        cLen = cIdx - parIndexFrom
                        GoTo Rtn
                    End If

                    If Not (ch.Font.Name = FontName) Then
                        cLen = cIdx - parIndexFrom
                        GoTo Rtn
                    End If

                    cIdx += 1

                Loop


            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            ' If no character differs, the run reaches the end of the cell. Starting at 2 in a
            ' 6-character cell gives 6 - 2 + 1 = 5.
            cLen = parCell.Characters.Count - parIndexFrom + 1

            '---------------------------------------------------------------------

Rtn:
            Return cLen
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Module
