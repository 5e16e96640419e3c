Imports Microsoft.Office.Core
Imports Word = Microsoft.Office.Interop.Word
Imports System.Windows.Forms
Imports System.Diagnostics

Module Module1
    ''' <summary>
    ''' WithEvents is required for the Handles clause below.
    ''' </summary>
    Dim WithEvents obj As MSWordKHConversion_23Apr07_.KhmerPhrase
    Dim wapp As Word.Application
    Dim wrng As Word.Range
    'Define text file to write out message
    Dim sw As New System.IO.StreamWriter("Phase.txt")

    Sub main()
        Try
            ' Attaches to a Word instance that is already running; if Word is not open, this call
            ' throws.
            wapp = CType(GetObject(, "word.application"), Word.Application)

            obj = New MSWordKHConversion_23Apr07_.KhmerPhrase(wapp.ActiveDocument)
            'This is for debug, check number of paragraph in that document
            Dim i As Integer = 1
            Dim start As Date = Now
            Dim p As Word.Paragraph

            wrng = wapp.ActiveDocument.Range
            obj.AccessHeaderFooter(KhmerPhrase.PhraseType.KhmerASCII)
            obj.AccessShape(KhmerPhrase.PhraseType.KhmerASCII)

            For Each p In wapp.ActiveDocument.Paragraphs
                'Write out message or open a txt file to hold messages
                Console.WriteLine("Paragraph " & CStr(i))
                sw.WriteLine("Paragraph " & CStr(i))

                ' I have to define this variable, every time start
                'This line of code will make my function work so many millisec,
                ' If i do not define this Vrange,(This is just a combo point)
                ' It seem to start from the last position.

                wrng = p.Range
                obj.GetKhmerPhrase(p.Range, KhmerPhrase.PhraseType.KhmerASCII, "")
                sw.WriteLine("+++++++++++++++++++++")
                i += 1
            Next
            MsgBox(DateDiff(DateInterval.Second, start, Now))
        Finally
            ' Closing flushes the log, and it happens only after the message box is dismissed, or
            ' when a call above throws.
            sw.Close()
        End Try
        obj = Nothing
        wapp = Nothing
    End Sub

    ''' <summary>
    ''' Runs for each phrase found, including during the header, footer and shape passes, so those
    ''' log lines come before "Paragraph 1".
    ''' </summary>
    Private Sub obj_PhraseChange() Handles obj.PhraseChange
        obj.ReplaceText = "(*" & obj.PhraseText & "*)"
        sw.WriteLine(">>" & obj.PhraseText & vbTab & obj.PhraseFontName)
    End Sub
End Module
