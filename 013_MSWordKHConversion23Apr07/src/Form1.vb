' Provides a Windows Forms front end that converts the text of a Word document to Unicode through
' Word automation. On load it attaches to a running Word instance and, if a document is open,
' wraps it in a KhmerPhrase object; otherwise Process opens the chosen file in a new Word
' instance. Process either converts the current selection, or saves the document under the output
' name and runs the header/footer pass, the shape pass and every paragraph. KhmerPhrase reports
' each phrase through its PhraseChange event, and the handler here writes back the LaoConversion
' result through ReplaceText. Process ends the application on every path except an unsaved
' document.
Imports Microsoft.Office.Interop
Imports MSWordKHConversion_23Apr07_.KhmerPhrase
Imports LaoConversionAss
Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variables and RO Properties"
    Private varWApp As Word.Application
    Private varDoc As Word.Document
    ''' <summary>
    ''' True once Load has found an active document in a running Word, which tells Process not to
    ''' start its own Word instance.
    ''' </summary>
    Private varWordExist As Boolean
    Private varFileName As String
#End Region
    ''' <summary>
    ''' Declared WithEvents so that objWord_PhraseChange receives each phrase found while
    ''' GetKhmerPhrase walks a range.
    ''' </summary>
    Private WithEvents objWord As KhmerPhrase
    Dim cc As New LaoConversion
    <STAThread()> _
    Public Shared Sub Main()
        ' Runs the form's default instance as the application's main form.
        System.Windows.Forms.Application.Run(Form1)

    End Sub

    Public Sub New()
        MyBase.New()

        ' Visual styles are enabled before InitializeComponent creates the controls.
        System.Windows.Forms.Application.EnableVisualStyles()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        End
    End Sub
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim strFileName As String
        Dim strCurrentDirectory As String
        Try
            ' The working directory is saved here and restored after the dialog, because a file
            ' dialog may change it.
            strCurrentDirectory = Environment.CurrentDirectory
            OFD.Filter = "Word Document(*.doc)|*.doc|All Word Document(*.doc;*.dot;*.html;*.htm;*.url;*.rtf;*.mht;*.mhtml;*.xml)|*.doc;*.dot;*.html;*.htm;*.url;*.rtf;*.mht;*.mhtml;*.xml"

            OFD.ShowDialog()

            strFileName = OFD.FileName
            If strFileName.Length > 0 Then
                ' Setting this text fires txtFileName_TextChanged, which proposes the output file
                ' name.
                txtFileName.Text = strFileName
                btnProcess.Enabled = True
            End If
            Environment.CurrentDirectory = strCurrentDirectory
        Catch Ex As Exception
            ' TopMost is cleared while the message box shows and set again afterwards; any error
            ' here ends the application.
            TopMost = False
            MsgBox(Ex.Message, MsgBoxStyle.Information, "Lao Unicode Project")
            TopMost = True
            End
        End Try

    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strCurrentDirectory As String
        Try
            strCurrentDirectory = Environment.CurrentDirectory
            SFD.Filter = "Word Document(*.doc)|*.doc|All Word Document(*.doc;*.dot;*.html;*.htm;*.url;*.rtf;*.mht;*.mhtml;*.xml)|*.doc;*.dot;*.html;*.htm;*.url;*.rtf;*.mht;*.mhtml;*.xml"
            SFD.ShowDialog()
            ' Only records the output path; the file itself is written later by SaveAs in
            ' btnProcess_Click.
            If SFD.FileName.Length > 0 Then
                txtUniFileName.Text = SFD.FileName

            End If
            Environment.CurrentDirectory = strCurrentDirectory
        Catch Ex As Exception
            TopMost = False
            MsgBox(Ex.Message, MsgBoxStyle.Information, "Lao Unicode Project")
            TopMost = True
            End
        End Try
    End Sub
    Private Sub btnProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProcess.Click
        Dim varViewType As Word.WdViewType
        Dim varPara As Integer
        Try
            ' Without a document found at load, the file named in txtFileName is opened in a new,
            ' visible Word instance.
            If varWordExist = False Then
                varWApp = New Word.ApplicationClass
                varWApp.Documents.Open(txtFileName.Text.Trim)
                varWApp.Visible = True
                varDoc = varWApp.ActiveDocument
                objWord = New KhmerPhrase(varDoc)
            End If
            btnProcess.Enabled = False
            btnBrowse.Enabled = False
            btnSave.Enabled = False
            ' A selection of nonzero length means only the selected range is converted, and
            ' nothing is saved.
            If varWApp.Selection.Range.End - varWApp.Selection.Range.Start > 0 Then
                pbar.Visible = False
                lbltime.Visible = True
                ' The timer only ticks while strconvert calls Application.DoEvents, since the
                ' conversion runs on the UI thread.
                Protime.Interval = 10
                Protime.Start()
                objWord.GetKhmerPhrase(varWApp.Selection.Range, PhraseType.KhmerASCII, "")
                Protime.Stop()
                lbltime.Visible = False
                pbar.Visible = True
            Else
                ' Whole-document conversion needs a document with no unsaved changes, so the file
                ' on disk keeps the text as it was before conversion.
                If varDoc.Saved = True Then
                    If System.IO.File.Exists(txtUniFileName.Text.Trim) = True Then
                        ' Answering No ends the application without converting anything.
                        If MsgBox("This file is already exist. Do you want to over write it?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                            End
                        End If

                    End If
                    ' After SaveAs the open document is the output file, so the Save at the end
                    ' writes the converted text there and not to the source file.
                    varDoc.SaveAs(txtUniFileName.Text.Trim)
                    varDoc = varWApp.ActiveDocument
                    pbar.Maximum = varDoc.Paragraphs.Count
                    pbar.Minimum = 0
                    ' The view type recorded here is restored after the header/footer and shape
                    ' passes and again after the paragraph loop.
                    varViewType = varWApp.ActiveWindow.View.Type
                    objWord.AccessHeaderFooter(PhraseType.KhmerASCII)
                    objWord.AccessShape(PhraseType.KhmerASCII)
                    varWApp.ActiveWindow.View.Type = varViewType
                    ' The upper bound is evaluated once, so the loop covers the paragraph count
                    ' taken before conversion; Word paragraphs are numbered from 1.
                    For varPara = 1 To varDoc.Paragraphs.Count
                        ' The value rises before each paragraph, so with 3 paragraphs it goes 1,
                        ' 2, 3 and reaches the Maximum set above.
                        pbar.Value += 1
                        objWord.GetKhmerPhrase(varDoc.Paragraphs(varPara).Range, PhraseType.KhmerASCII, "")
                        ' Lets the progress bar repaint and the window respond between paragraphs.
                        Application.DoEvents()
                    Next varPara
                    varWApp.ActiveWindow.View.Type = varViewType
                    ' Lowering Maximum to 0 also brings Value down to 0, which empties the bar.
                    pbar.Maximum = 0
                    pbar.Minimum = 0
                    varDoc.Save()

                    TopMost = False
                    MsgBox("Conversion process is completed", MsgBoxStyle.Information, "Lao Unicode Project")
                    TopMost = True
                    Close()
                Else
                    MsgBox("Please save file before conversion", MsgBoxStyle.Exclamation, "Lao Unicode Project")
                    ' The form stays open, so that the document can be saved and Process pressed again.
                    btnProcess.Enabled = True : btnBrowse.Enabled = True : btnSave.Enabled = True
                    Exit Sub
                End If
            End If
            ' Reached after a selection conversion, and after Close on the whole-document path;
            ' the End that follows terminates the application.
            Me.Height = 200
            btnProcess.Enabled = True
            btnBrowse.Enabled = True
            btnSave.Enabled = True
            End
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Information, "Lao Unicode Project")
            End
        End Try
    End Sub
    Private Sub drawInterface()
        Try
            Me.Label3.Height = 40 : Me.Label3.Top = 8 : Me.Label3.Left = 8
            Me.txtFileName.Height = 20 : Me.txtFileName.Top = 56 : Me.txtFileName.Left = 16 : Me.txtFileName.Width = 312
            Me.txtUniFileName.Height = 20 : Me.txtUniFileName.Top = 88 : Me.txtUniFileName.Left = 16 : Me.txtUniFileName.Width = 312
            Me.btnBrowse.Height = 23 : Me.btnBrowse.Top = 56 : Me.btnBrowse.Left = 312
            ' Each button is placed at the right edge of its text box.
            Me.btnBrowse.Left = Me.txtFileName.Left + Me.txtFileName.Width
            Me.btnCancel.Height = 23 : Me.btnCancel.Top = 144 : Me.btnCancel.Left = 312
            Me.btnCancel.Left = Me.txtUniFileName.Left + Me.txtUniFileName.Width

            Me.btnProcess.Height = 23 : Me.btnProcess.Top = 144 : Me.btnProcess.Left = 16 : Me.btnProcess.Width = Me.txtUniFileName.Width
            Me.btnSave.Height = 23 : Me.btnSave.Top = 88 : Me.btnSave.Left = 312
            Me.btnSave.Left = Me.txtUniFileName.Left + Me.txtUniFileName.Width
            Me.pbar.Height = 16 : Me.pbar.Top = 120 : Me.pbar.Left = 16
            Me.pbar.Width = Me.txtUniFileName.Width + Me.btnSave.Width
            ' The time label sits where the progress bar is; btnProcess_Click shows only one of
            ' them at a time.
            Me.lbltime.Height = 16 : Me.lbltime.Top = 120 : Me.lbltime.Left = 16
            Me.Height = 200
            ' The form is sized to end 25 pixels past the Browse button.
            Me.Width = Me.btnBrowse.Left + Me.btnBrowse.Width + 25
        Catch Ex As Exception
            TopMost = False
            MsgBox(Ex.Message, MsgBoxStyle.Information, "Lao Unicode Project")
            TopMost = True
            End
        End Try
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            drawInterface()

            If txtFileName.Text.Trim.Length < 0 Or txtUniFileName.Text.Trim.Length < 0 Then

                ' Both branches leave Process disabled; it is enabled later by Browse or when
                ' txtFileName receives a name with an extension.
                btnProcess.Enabled = False
            Else

                btnProcess.Enabled = False
            End If
        Catch Ex As Exception
            TopMost = False
            MsgBox(Ex.Message, MsgBoxStyle.Information, "Lao Unicode Project")
            TopMost = True
            End
        End Try
        Try
            ' GetObject with no path attaches to an already running Word; if none is running the
            ' application ends.
            varWApp = GetObject(, "word.application")
        Catch Ex As Exception
            TopMost = False
            MsgBox("No active Microsoft Word application...", MsgBoxStyle.Information, "Lao Unicode Project")
            TopMost = True
            End
        End Try
        Try
            ' varWordExist goes back to False when Word has no active document, which then makes
            ' Process open the file itself.
            Me.Show()
            varWordExist = True
            ' Fires txtFileName_TextChanged, so the output name is proposed from the active
            ' document's full name.
            txtFileName.Text = varWApp.ActiveDocument.FullName
            varDoc = varWApp.ActiveDocument
            objWord = New KhmerPhrase(varDoc)
        Catch Ex As Exception
            varWordExist = False
        End Try
    End Sub

    Private Sub txtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        Dim strfilename As String
        Dim strArrayFileName(1) As String
        Try
            strfilename = txtFileName.Text.Trim
            ' Only the part after the last backslash or slash is split, so dots in folder names
            ' are ignored.
            strArrayFileName = strfilename.Substring(strfilename.LastIndexOfAny("\/".ToCharArray) + 1).Split(".")
            If strArrayFileName.Length > 1 Then
                btnProcess.Enabled = True
                txtUniFileName.Text = ""
                ' The output name inserts "(Unicode)" before the last extension. For example,
                ' "C:\docs\a.b\report.doc" splits on "." and keeps "doc", giving
                ' "C:\docs\a.b\report(Unicode).doc". File names without a dot (dots in the folder
                ' names do not count) leave the output box and the Process button as they were.
                txtUniFileName.Text = strfilename.Substring(0, strfilename.Length - (strArrayFileName(strArrayFileName.Length - 1).Length + 1)) & "(Unicode)." & strArrayFileName(strArrayFileName.Length - 1)

            End If
        Catch Ex As Exception
            TopMost = False
            MsgBox(Ex.Message, MsgBoxStyle.Information, "Lao Unicode Project")
            TopMost = True
            End
        End Try
    End Sub
    Public ReadOnly Property FileName() As String
        Get
            Return varFileName
        End Get
    End Property
    Public ReadOnly Property MSWordExist() As Boolean
        Get
            Return varWordExist
        End Get
    End Property
    Public Sub StartProcess()


    End Sub
    Public Function strconvert(ByVal str As String, ByVal fontname As String, ByVal fontgroup As Integer) As String
        Try
            Application.DoEvents()
            ' The conversion uses only the phrase text and its font group; DoEvents lets timer
            ' ticks and repaints through between phrases.
            Return cc.Convert2Unicode(str, fontgroup)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Private Sub Protime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Protime.Tick
        ' Fields are not padded, so 9 hours, 5 minutes, 3 seconds and 42 ms shows as "9:5:3:42".
        lbltime.Text = "(Time bar): " & Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second & ":" & Date.Now.Millisecond
    End Sub

    Private Sub objWord_PhraseChange() Handles objWord.PhraseChange
        Try
            ' The converted phrase is assigned to ReplaceText for the KhmerPhrase object to write
            ' back; any failure is rethrown with its message only.
            Me.objWord.ReplaceText = strconvert(objWord.PhraseText, objWord.PhraseFontName, objWord.FontGroup)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

End Class
