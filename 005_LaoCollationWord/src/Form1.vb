' Sorts the paragraphs or table rows selected in a running Word document using LaoCollation. On
' load, the selection is pasted as a copy into a new paragraph at the document's end. The sort
' reads text from that copy and gets an order of positions from LaoCollation.Sort. It then pastes
' the copied paragraphs or cells back over the selection in that order. Closing the form, which
' the sort also does, deletes the copy and the added paragraph and ends the program.
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports CollationAssembly

Public Class Form1
    Private wordApp As Word.Application
    Private wordDoc As Word.Document
    Private LCollation As LaoCollation
    Private myRange As Word.Range
    Private eRange As Word.Range
    ''' <summary>
    ''' Holds positions into eRange, one per selected paragraph or row, in sorted order; they go
    ''' straight to Word's 1-based Item calls.
    ''' </summary>
    Private sortOrder() As Integer

    Public Sub New()
        InitializeComponent()
        AddHandler Load, AddressOf Form1_Load
    End Sub

    ''' <summary>
    ''' Attaches to the running Word and takes its selection as myRange; a copy of it, eRange, goes
    ''' after a new last paragraph, where the sort reads from.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer

        Try
            wordApp = GetObject(, "word.application")
            wordDoc = wordApp.ActiveDocument
        Catch ex As Exception
            MsgBox("No Active MS Word Document", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            End
        End Try

        myRange = wordApp.Selection.Range

        ' With fewer than two paragraphs, or a table selection with fewer than two rows, there is
        ' nothing to sort, so the program ends.
        If myRange.Paragraphs.Count < 2 OrElse (myRange.Tables.Count > 0 AndAlso myRange.Rows.Count < 2) Then
            MsgBox("Please select some text to sort", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            End
        End If

        myRange.Copy()
        ' The new paragraph keeps the pasted copy apart from the document's existing last
        ' paragraph, and FormClosing removes it again.
        wordDoc.Range(Missing.Value, Missing.Value).InsertParagraphAfter()
        eRange = wordDoc.Range(Missing.Value, Missing.Value).Paragraphs.Last.Range
        eRange.Paste()

        LCollation = New LaoCollation

        If myRange.Tables.Count > 0 Then
            For i = 1 To myRange.Columns.Count
                ComboBox1.Items.Add("Column " & i)
            Next
            ComboBox1.SelectedIndex = 0
        End If

        RadioButton1.Checked = True
        RadioAscending.Checked = True
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Deletes the copy made at load and then the paragraph added after the document's end; for
        ' a table, the copy's whole table is deleted.
        If myRange.Tables.Count < 1 Then
            eRange.Delete()
            wordDoc.Range(Missing.Value, Missing.Value).Paragraphs.Last.Range.Delete()
        Else
            eRange.Tables(1).Delete()
            wordDoc.Range(Missing.Value, Missing.Value).Paragraphs.Last.Range.Delete()
        End If
        End
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SortBtn.Click
        Dim i, j As Integer
        Dim theSentences(), theRows() As String

        If myRange.Tables.Count < 1 Then
            ReDim theSentences(myRange.Paragraphs.Count - 1)
            For i = 1 To theSentences.Length
                theSentences(i - 1) = myRange.Paragraphs.Item(i).Range.Text
            Next i

            If Me.RadioButton1.Checked = True Then
                sortOrder = LCollation.Sort(theSentences, LaoCollation.SortType.Combinational)
            Else
                sortOrder = LCollation.Sort(theSentences, LaoCollation.SortType.Alphabetical)
            End If

            ' Sources come from eRange, not myRange, because each paste overwrites part of the
            ' selection that a later step would otherwise read.
            If Me.RadioAscending.Checked = True Then
                For i = 0 To myRange.Paragraphs.Count - 1
                    eRange.Paragraphs.Item(sortOrder(i)).Range.Copy()
                    myRange.Paragraphs.Item(i + 1).Range.Paste()
                Next i
            Else
                ' Descending fills from the top with the sorted order reversed: with 3 paragraphs,
                ' i=2 pastes sortOrder(2) into paragraph 1, and i=0 pastes into paragraph 3.
                For i = myRange.Paragraphs.Count - 1 To 0 Step -1
                    eRange.Paragraphs.Item(sortOrder(i)).Range.Copy()
                    myRange.Paragraphs.Item(myRange.Paragraphs.Count - i).Range.Paste()
                Next i
            End If
        End If

        If myRange.Tables.Count > 0 Then
            ReDim theRows(myRange.Rows.Count - 1)
            For i = 1 To theRows.Length
                ' Only the chosen column is read as the sort key; the loops below then move the
                ' cells of every column in each row.
                theRows(i - 1) = eRange.Columns.Item(Me.ComboBox1.SelectedIndex + 1).Cells.Item(i).Range.Text
            Next i

            If Me.RadioButton1.Checked = True Then
                sortOrder = LCollation.Sort(theRows, LaoCollation.SortType.Combinational)
            Else
                sortOrder = LCollation.Sort(theRows, LaoCollation.SortType.Alphabetical)
            End If

            If Me.RadioAscending.Checked = True Then
                For i = 0 To myRange.Rows.Count - 1
                    For j = 1 To eRange.Columns.Count
                        eRange.Columns.Item(j).Cells.Item(sortOrder(i)).Range.Copy()
                        myRange.Columns.Item(j).Cells.Item(i + 1).Range.Paste()
                    Next j
                Next i
            Else
                For i = myRange.Rows.Count - 1 To 0 Step -1
                    For j = 1 To eRange.Columns.Count
                        eRange.Columns.Item(j).Cells.Item(sortOrder(i)).Range.Copy()
                        myRange.Columns.Item(j).Cells.Item(myRange.Rows.Count - i).Range.Paste()
                    Next j
                Next i
            End If
        End If
        ' Closing runs FormClosing, which removes the temporary copy.
        Me.Close()
    End Sub
End Class
