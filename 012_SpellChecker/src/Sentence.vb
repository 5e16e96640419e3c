''' <summary>
''' A candidate segmentation: its words and dictionary and unknown-word counts.
''' </summary>
Public Class Sentence
    Public lword() As LaoWord
    Public strength As Double
    Public dicNeg As Integer
    Public dicPos As Integer
End Class
