Imports Microsoft.Office.Interop
Imports System.IO

''' <summary>
''' The font list and the workbook conversion that Form1 and RangeModule call, as 010's Component
''' module does for PowerPoint.
''' </summary>
Module ShapeModule

    ''' <summary>
    ''' Keys are trimmed legacy font names and values are FontProperties. LoadFontList must fill it
    ''' before any lookup.
    ''' </summary>
    Friend HSFontList As Hashtable

    ''' <summary>
    ''' Each line reads legacy=target=sizefactor=group. The path is relative to the current
    ''' directory.
    ''' </summary>
    Public Sub LoadFontList()
        Dim reader As New StreamReader("mapping\FontType.dat")
        Dim strLine As String
        Dim arr(3) As String
        Dim fp As FontProperties
        HSFontList = New Hashtable
        Do While reader.Peek >= 0
            strLine = reader.ReadLine
            arr = strLine.Split("=")
            If arr(0).Trim.Length > 0 Then
                ' Lines starting with #, ; or ' are comments and are skipped; when a legacy name
                ' appears twice, the first line wins.
                If arr(0).Trim.Chars(0) <> "#" And arr(0).Trim.Chars(0) <> ";" And arr(0).Trim.Chars(0) <> "'" Then
                    If HSFontList.ContainsKey(arr(0).Trim()) = False Then
                        fp.name = arr(1).Trim
                        fp.sizefactor = arr(2).Trim
                        fp.group = arr(3).Trim
                        HSFontList.Add(arr(0).Trim, fp)
                        fp = New FontProperties
                    End If
                End If
            End If
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' Tells whether the font is a listed legacy font.
    ''' </summary>
    Public Function IsKhmerFont(ByVal parFontName As String) As Boolean
        Return HSFontList.ContainsKey(parFontName.Trim())
    End Function

    ''' <summary>
    ''' Returns (0) the text converted in the font's group, (1) the target font name and (2) the
    ''' target size.
    ''' </summary>
    Public Function getConvertedString(ByVal parText As String, ByVal parFontName As String, ByVal parSize As Double) As String()
        Dim converted As String = Form1.ConvertToUnicode.Convert2Unicode(parText, HSFontList(parFontName.Trim()).group)
        Return New String() {converted, GenerateFontName(parFontName), GenerateSize(parFontName, parSize)}
    End Function

    ''' <summary>
    ''' Converts every worksheet of the workbook through ConvertRange, with Form1's progress bar
    ''' running over the cells of their used ranges.
    ''' </summary>
    Public Sub ConvertExcel(ByVal xlApp As Excel.Application, ByVal xlBook As Excel.Workbook)
        Dim sheet As Excel.Worksheet
        xlApp.ScreenUpdating = False
        Form1.progBar.Value = 0
        Form1.progBar.Maximum = 0
        For Each sheet In xlBook.Worksheets
            Form1.progBar.Maximum += sheet.UsedRange.Count
        Next
        For Each sheet In xlBook.Worksheets
            ConvertRange(sheet)
        Next
    End Sub

    ''' <summary>
    ''' Holds the target font name, the size multiplier and the group number passed to
    ''' Convert2Unicode.
    ''' </summary>
    Private Structure FontProperties
        Dim name As String
        Dim sizefactor As Double
        Dim group As Integer
    End Structure

End Module
