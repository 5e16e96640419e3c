''' <summary>
''' One word of a Sentence, as Segmentation.segment finds it.
''' </summary>
Public Class LaoWord
    Public word As String
    ''' <summary>
    ''' The syllables the word is made of, as lineBreaking separates them.
    ''' </summary>
    Public syllables As New ArrayList
    Public inDictionary As Boolean
End Class
