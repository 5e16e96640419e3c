''' <summary>
''' Numbers the Lao letters, consonants then vowels, from 0 to Size, for the gram tables of
''' SpellChecker. Any other character, such as a tone mark, a digit or a Latin letter, is no letter.
''' </summary>
Public Class LaoAlpha
    Private Const letters As String = "ກຂຄງຈຊຍດຕຖທນບປຜຝພຟມຢຣລວສຫອຮໜໝ" & "ະັາຳິີຶືຸູົຼຽເແໂໃໄໍ"

    ''' <summary>
    ''' The highest letter index.
    ''' </summary>
    Public ReadOnly Property Size() As Integer
        Get
            Return letters.Length - 1
        End Get
    End Property

    ''' <summary>
    ''' The letter's index from 0 to Size, or -1 for a character that is no letter.
    ''' </summary>
    Public Function charNo(ByVal c As Char) As Integer
        Return letters.IndexOf(c)
    End Function
End Class
