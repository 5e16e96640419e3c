' Looks up a word in an Access dictionary and shows its translations, starting from the text
' selected in a running Excel instance. On load the form creates the database connection, attaches
' to Excel and copies the selection into the search box before calling searchWord. Later searches
' come from the button or the Enter key. searchWord puts the SQL and the word in the shared strSQL
' and wordParam fields, and selectQuery reads both to fill a fresh DataSet.
Imports System.Data.OleDb
Imports System.Data
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic

Public Class Form1

    Public dataAdapter As OleDbDataAdapter
    Public dataSet As DataSet
    Public strSQL As String
    Public dRow As DataRow

    Dim oledbCon As OleDbConnection

    Dim xlApp As Microsoft.Office.Interop.Excel.Application

    ''' <summary>
    ''' This value is bound to the single ? placeholder by selectQuery, which resets it to Nothing
    ''' afterwards, so it must be set just before each call.
    ''' </summary>
    Private wordParam As String

    Private Sub GoB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoB.Click

        transText.Text = ""

        If SB.Text <> "" Then
            searchWord()
        End If
    End Sub

    Private Sub SB_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SB.KeyDown
        If e.KeyValue = Keys.Enter Then
            searchWord()
        ElseIf e.KeyValue = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub searchWord()
        Dim word As String
        ' Every U+200B character is removed before trimming, because the stored words are compared
        ' for exact equality.
        word = SB.Text.Replace(ChrW(&H200B), "")
        word = word.Trim()
        Dim i As Integer
        Dim rowCount As Integer
        If word <> "" Then
            ' Writing the cleaned word back raises SB_TextChanged, which relabels the button.
            SB.Text = word

            transText.Text = ""
            Try
                ' Only the first character picks the table. A word whose first code is 3776
                ' queries LaoEng. One starting with "c" (99) queries EngLao, whatever the later
                ' characters are.
                If isLao(AscW(word(0))) Then

                    strSQL = "select * from LaoEng where LaoWord=?"
                    wordParam = word
                    dataSet = selectQuery("LaoEng")

                    rowCount = dataSet.Tables(0).Rows.Count

                    i = 1
                    For Each dRow In dataSet.Tables(0).Rows

                        ' Each row becomes a numbered block, and the Type and Pronunciation lines
                        ' are added only when those columns are not DBNull. Two rows give blocks 1
                        ' and 2, each closed by a dashed line.
                        transText.Text += i & ". " & dRow.Item("English") & vbCrLf
                        If (Not (dRow.Item("Type") Is DBNull.Value)) Then

                            transText.Text += "Type: " & dRow.Item("Type") & vbCrLf

                        End If

                        If (Not (dRow.Item("Pronunciation") Is DBNull.Value)) Then

                            transText.Text += "Pronunciation: " & dRow.Item("Pronunciation") & vbCrLf

                        End If
                        transText.Text += "----------------------------------" + vbCrLf
                        i += 1

                    Next
                Else
                    strSQL = "select * from EngLao where EngWord=?"
                    wordParam = word
                    dataSet = selectQuery("EngLao")

                    rowCount = dataSet.Tables(0).Rows.Count

                    i = 1
                    For Each dRow In dataSet.Tables(0).Rows

                        transText.Text += i & ". " & dRow.Item("Lao") & vbCrLf
                        If (Not (dRow.Item("Type") Is DBNull.Value)) Then

                            transText.Text += "Type: " & dRow.Item("Type") & vbCrLf

                        End If

                        If (Not (dRow.Item("Pronunciation") Is DBNull.Value)) Then

                            transText.Text += "Pronunciation: " & dRow.Item("Pronunciation") & vbCrLf

                        End If
                        transText.Text += "----------------------------------" + vbCrLf
                        i += 1

                    Next
                End If


                ' With no rows from the query just run, the message replaces the output.
                If rowCount = 0 Then
                    transText.Text = "Could not find"
                End If
            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strCon As String
        Dim xlCells As Range

        strCon = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=.\Dictionary\Lao.mdb;Persist Security Info=False;"
        Try
            oledbCon = New OleDbConnection(strCon)
        Catch ex As System.Exception
            MsgBox("Can not Load Dictionary", MsgBoxStyle.Critical)
        End Try

        Try
            ' With no path, GetObject attaches to an already running Excel. If that fails, End
            ' stops the program, so the code below can rely on xlApp being set.
            xlApp = GetObject(, "excel.application")

        Catch ex As System.Exception

            MsgBox("No Active MS Excel WorkBook", MsgBoxStyle.Critical)
            End
        End Try

        xlCells = TryCast(xlApp.Selection, Range)

        Try


            If (Not xlCells Is Nothing) Then

                ' If the selection has any characters, it is searched as a whole and Load returns.
                ' Otherwise the top-left cell's text is tried.
                If (xlCells.Characters().Count > 0) Then

                    SB.Text = xlCells.Text
                    searchWord()
                    Exit Sub
                End If
            End If

            If (Not xlCells Is Nothing) Then

                If (xlCells.Cells(1, 1).Text <> "") Then

                    SB.Text = xlCells.Cells(1, 1).Text

                    searchWord()
                End If
            End If

        Catch ex As System.Exception
            ' When reading the selection throws, the box is cleared. searchWord then returns
            ' without querying, because the trimmed word is empty.
            SB.Text = ""
            searchWord()

        End Try

    End Sub
    Function selectQuery(ByVal table As String) As DataSet
        ' Fill opens the connection if it is closed and closes it again afterwards, so it is never
        ' opened explicitly.
        Dim cmd As New OleDbCommand(strSQL, oledbCon)
        If wordParam IsNot Nothing Then
            ' OleDb binds parameters by position, so the name is ignored. Clearing wordParam keeps
            ' the value out of any later call.
            cmd.Parameters.AddWithValue("?", wordParam)
            wordParam = Nothing
        End If


        dataAdapter = New OleDbDataAdapter(cmd)

        dataSet = New DataSet

        dataAdapter.Fill(dataSet, table)

        Return dataSet
    End Function
    Private Function isLao(ByVal u As Integer) As Boolean
        ' This is an inclusive range check: 3712 and 3805 return True, while 3711 and 3806 return
        ' False.
        If (u >= 3712) And (u <= 3805) Then
            Return True
        End If
        Return False
    End Function

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        oledbCon.Close()
    End Sub

    Private Sub SB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SB.TextChanged
        If SB.Text <> "" Then
            ' This is the same first-character test as searchWord, but on untrimmed text, so a
            ' leading space (32) gives "Translate to Lao".
            If isLao(AscW(SB.Text(0))) Then
                GoB.Text = "Translate to English"
            Else
                GoB.Text = "Translate to Lao"
            End If

        Else
            GoB.Text = "Search"
        End If

    End Sub
End Class
