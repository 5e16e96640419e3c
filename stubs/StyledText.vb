' Stand-in helper (not part of Office): the text of the stand-in document files, where
' {Font name} or {Font name:size} switches the font for the text after it.
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>One character of a stand-in document with its font.</summary>
Friend Class StyledChar
    Public Ch As Char
    Public FontName As String
    Public FontSize As Single

    Public Sub New(ByVal ch As Char, ByVal fontName As String, ByVal fontSize As Single)
        Me.Ch = ch
        Me.FontName = fontName
        Me.FontSize = fontSize
    End Sub

    ''' <summary>A new character with the same font, as a clipboard holds it.</summary>
    Public Function Copy() As StyledChar
        Return New StyledChar(Ch, FontName, FontSize)
    End Function
End Class

''' <summary>Reads and writes the font tokens; the current font carries on from one call to the next.</summary>
Friend Class FontTokens
    Public Const DefaultName As String = "Times New Roman"
    Public Const DefaultSize As Single = 12
    Private Shared ReadOnly Token As New Regex("\{([^{}:]+)(?::([0-9.]+))?\}")

    Public FontName As String = DefaultName
    Public FontSize As Single = DefaultSize

    ''' <summary>The characters of one line of a file, each with the font in force there.</summary>
    Public Function Parse(ByVal line As String) As List(Of StyledChar)
        Dim result As New List(Of StyledChar)
        Dim pos As Integer = 0
        For Each m As Match In Token.Matches(line)
            For i As Integer = pos To m.Index - 1
                result.Add(New StyledChar(line(i), FontName, FontSize))
            Next
            FontName = m.Groups(1).Value
            FontSize = If(m.Groups(2).Success, Single.Parse(m.Groups(2).Value, Globalization.CultureInfo.InvariantCulture), DefaultSize)
            pos = m.Index + m.Length
        Next
        For i As Integer = pos To line.Length - 1
            result.Add(New StyledChar(line(i), FontName, FontSize))
        Next
        Return result
    End Function

    ''' <summary>One line of a file, with a token wherever the font or size changes.</summary>
    Public Function Format(ByVal chars As IEnumerable(Of StyledChar)) As String
        Dim sb As New StringBuilder
        For Each c As StyledChar In chars
            If c.FontName <> FontName OrElse c.FontSize <> FontSize Then
                FontName = c.FontName
                FontSize = c.FontSize
                sb.Append("{" & FontName & ":" & FontSize.ToString(Globalization.CultureInfo.InvariantCulture) & "}")
            End If
            sb.Append(c.Ch)
        Next
        Return sb.ToString()
    End Function
End Class
