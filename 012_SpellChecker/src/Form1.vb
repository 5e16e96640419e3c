''' <summary>
''' Checks the Lao spelling of the running Word's selection, or of the whole document where nothing
''' is selected, paragraph by paragraph: each word that is not in the dictionary is shown with its
''' suggestions, and Change puts the chosen one in its place in the document.
''' </summary>
Public Class Form1
    Private wordApp As Microsoft.Office.Interop.Word.Application
    Private wordDoc As Microsoft.Office.Interop.Word.Document
    Private paras As Microsoft.Office.Interop.Word.Paragraphs
    Private seg As Segmentation
    Private checker As SpellChecker
    Private suggestions As New ArrayList
    ''' <summary>
    ''' The paragraph being checked (from 1), its start in the document, its text without the
    ''' paragraph mark, and its words as segment gives them.
    ''' </summary>
    Private paraNo As Integer
    Private paraStart As Integer
    Private paraText As String
    Private words() As LaoWord
    Private wordNo As Integer
    ''' <summary>
    ''' The word shown, where it starts in paraText, and where the search for the next word starts.
    ''' </summary>
    Private wrongWord As String
    Private wordPos As Integer
    Private searchPos As Integer

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            wordApp = GetObject(, "word.application")
            wordDoc = wordApp.ActiveDocument
        Catch ex As Exception
            MsgBox("No Active MS Word Document", vbCritical)
            End
        End Try

        seg = New Segmentation(Me)
        checker = New SpellChecker
        If wordApp.Selection.Range.End > wordApp.Selection.Range.Start Then
            paras = wordApp.Selection.Range.Paragraphs
        Else
            paras = wordDoc.Paragraphs
        End If
        nextWord()
    End Sub

    ''' <summary>
    ''' Shows the next word that is not in the dictionary and has a place in the paragraph's text,
    ''' segmenting the next paragraph when the words of this one are done.
    ''' </summary>
    Private Sub nextWord()
        lstSuggestions.Items.Clear()
        Do
            While words Is Nothing OrElse wordNo >= words.Length
                paraNo += 1
                If paraNo > paras.Count Then
                    Label1.Text = "Spell checking is completed"
                    bChange.Enabled = False
                    bIgnore.Enabled = False
                    Return
                End If
                paraStart = paras(paraNo).Range.Start
                paraText = paras(paraNo).Range.Text.TrimEnd(vbCr)
                words = seg.segment(paraText).lword
                wordNo = 0
                searchPos = 0
            End While

            wrongWord = words(wordNo).word
            wordPos = paraText.IndexOf(wrongWord, searchPos)
            If wordPos > -1 Then
                searchPos = wordPos + wrongWord.Length
                If Not words(wordNo).inDictionary AndAlso checker.SpellCheck(wrongWord, suggestions) Then
                    Exit Do
                End If
            End If
            wordNo += 1
        Loop
        wordNo += 1

        Label1.Text = "Not in dictionary: " & wrongWord
        lstSuggestions.Items.AddRange(suggestions.ToArray())
        If lstSuggestions.Items.Count > 0 Then lstSuggestions.SelectedIndex = 0
    End Sub

    Private Sub bChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bChange.Click
        If lstSuggestions.SelectedIndex > -1 Then
            Dim newWord As String = lstSuggestions.SelectedItem
            wordDoc.Range(paraStart + wordPos, paraStart + wordPos + wrongWord.Length).Text = newWord
            paraText = paraText.Substring(0, wordPos) & newWord & paraText.Substring(wordPos + wrongWord.Length)
            searchPos = wordPos + newWord.Length
        End If
        nextWord()
    End Sub

    Private Sub bIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bIgnore.Click
        nextWord()
    End Sub
End Class
