''' <summary>
''' What Line_Break keeps per character: u is its code, b the break flag (1 on the last character of
''' a syllable), w its weight (the reOrder sort key until a matched pattern writes the collation
''' weight), ps its index in input and pb the class codes, one per table the character is found in,
''' in table order.
''' </summary>
Public Class LaoChar
    Public u As Integer
    Public b As Byte
    ''' <summary>
    ''' Starts above every reorder key and weight, so an entry that no table keyed keeps its place in
    ''' reOrder; the spare entries at the end of list stay behind the marks sorted before them.
    ''' </summary>
    Public w As Integer = Integer.MaxValue
    Public ps As Integer
    ''' <summary>
    ''' A slot that no table filled holds -1, which is no class code: 0 and every multiple of 10 read
    ''' as consonants.
    ''' </summary>
    Public pb() As Integer = {-1, -1, -1, -1}
End Class
