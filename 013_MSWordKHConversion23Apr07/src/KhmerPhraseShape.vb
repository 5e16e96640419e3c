Partial Public Class KhmerPhrase
    ''' <summary>
    ''' A group passes each of its shapes on in turn. WordArt is matched by the first character of
    ''' its TextEffect text, as inline shapes are. Any other shape that holds text has its text
    ''' frame scanned as "SHAPE", so shapes inside it are not looked for again.
    ''' </summary>
    Public Sub GetShapeINRange(ByVal Shape As Microsoft.Office.Interop.Word.Shape, ByVal PType As KhmerPhrase.PhraseType)
        Dim GroupItem As Microsoft.Office.Interop.Word.Shape
        Dim intshape As Integer
        Select Case Shape.Type
            Case Microsoft.Office.Core.MsoShapeType.msoGroup
                For Each GroupItem In Shape.GroupItems
                    GetShapeINRange(GroupItem, PType)
                Next
            Case Microsoft.Office.Core.MsoShapeType.msoTextEffect
                intshape = AscW(Shape.TextEffect.Text)
                Select Case PType
                    Case PhraseType.KhmerUnicode
                        If intshape.ToString.Length = 4 Then
                            varPhraseText = Shape.TextEffect.Text
                            varPhraseFontName = Shape.TextEffect.FontName
                            RaiseEvent PhraseChange()
                            If Trim(varReplaceText) <> "" Then
                                Shape.TextEffect.Text = varReplaceText
                            End If
                        End If
                    Case PhraseType.KhmerASCII
                        If intshape.ToString.Length < 4 And HSFontList.ContainsKey(Shape.TextEffect.FontName) Then
                            varPhraseText = Shape.TextEffect.Text
                            varPhraseFontName = Shape.TextEffect.FontName
                            varFontGroup = HSFontList.Item(varPhraseFontName).group
                            RaiseEvent PhraseChange()
                            If Trim(varReplaceText) <> "" Then
                                Shape.TextEffect.Text = varReplaceText
                                Shape.TextEffect.FontSize = Shape.TextEffect.FontSize * HSFontList.Item(varPhraseFontName).sizefactor
                                Shape.TextEffect.FontName = HSFontList.Item(varPhraseFontName).name
                            End If
                        End If
                End Select
            Case Else
                If Shape.TextFrame.HasText Then
                    GetKhmerPhrase(Shape.TextFrame.TextRange, PType, "SHAPE")
                End If
        End Select
    End Sub
End Class
