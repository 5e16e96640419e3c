' Produces a converted copy of an Excel workbook by driving a running Excel instance. On load the
' form attaches to Excel and, if the active workbook has been saved, fills the source path with it
' and the target path with the same name plus "(Unicode)" before the extension. The browse buttons
' can change either path. Convert saves the source under the target path, reopens that copy,
' passes it to ConvertExcel, saves it and closes the form. The Excel fields are shared across
' handlers: Convert relies on Load having set xlApp, and the Closed handler makes Excel visible
' again and ends the process.
Imports System.Globalization
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading
Imports LaoConversionAss.LaoConversion

Public Class Form1
    ''' <summary>
    ''' Set in Load from the running instance, reassigned in Convert to the workbook being
    ''' converted, and read again in the Closed handler.
    ''' </summary>
    Dim xlApp As Excel.Application
    Dim xlBook As Excel.Workbook
    Dim xlSheet As Excel.Worksheet
    Dim path As String
    ''' <summary>
    ''' Starts as Yes and is reused for both the proceed prompt and the overwrite prompt, so it
    ''' always holds the most recent answer.
    ''' </summary>
    Dim response As MsgBoxResult = MsgBoxResult.Yes

    ''' <summary>
    ''' Created in Load before anything else; if construction fails, Load reports the error and ends
    ''' the application.
    ''' </summary>
    Public Shared ConvertToUnicode As LaoConversionAss.LaoConversion

    Dim i As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Button Events"
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            OFD.Filter = "Excel files(*.XLS)|*.XLS|" & _
           "(*.XL*)|*.XL*|" & _
          "(*.XLT)|*.XLT|" & _
          "HTML Files(*.HTML)|*.HTML|" & _
          "(*.HTM)|*.HTM|" & _
          "(*.MHT)|*.MHT|" & _
          "(*.MHTML)|*.MHTML|" & _
          "XML Files(*.XML)|*.XML|" & _
          "(*.XLA)|*.XLA|" & _
           "(*.XLM)|*.XLM|" & _
          "(*.XLC)|*.XLC|" & _
          "(*.XLW)|*.XLW|" & _
           "(*.ODC)|*.ODC|" & _
          "(*.UXDC)|*.UXDC|" & _
          "TEXT FILES(*.TXT)|*.TXT|" & _
          "(*.MDB)|*.MDB|" & _
          "(*.Mde)|*.Mde|" & _
          "(*.XLT)|*.XLT|" & _
          "(*.dBF)|*.dBF|" & _
          "(*.XLA)|*.XLA|" & _
          "(*.XLL)|*.XLL"
            ' Cancelling the dialog leaves both path boxes unchanged.
            If OFD.ShowDialog() <> DialogResult.OK OrElse OFD.FileName = "" Then
                Exit Sub
            End If
            txtBrowse.Text = OFD.FileName
            ' Inserts the suffix before the last dot, so "C:\data\book.xls" becomes
            ' "C:\data\book(Unicode).xls". A name without a dot makes LastIndexOf return -1, and
            ' Insert then throws into the Catch below.
            txtSaveAs.Text = txtBrowse.Text.Insert(txtBrowse.Text.LastIndexOf("."), "(Unicode)")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Fabrikam Labs Laos")
        End Try
    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Try
            ' Whatever the user picks here replaces the default target path built from the source
            ' name.
            SFD.Filter = "Excel Files(*.XLS)|*.XLS"
            If SFD.ShowDialog() = DialogResult.OK Then
                txtSaveAs.Text = SFD.FileName
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Fabrikam Labs Laos")
        End Try
    End Sub

    Private Sub btnConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvert.Click
        Dim xlBook2 As Excel.Workbook
        Dim openedBefore As Boolean = False
        If xlApp Is Nothing Then
            MsgBox("No Excel Sheet is opened")
            Me.Close()
        End If
        Application.DoEvents()

        Try
            If txtBrowse.Text = "" Then
                MsgBox("There is no work book to convert," & vbCrLf & "Please browse the work book to convert.", MsgBoxStyle.Exclamation, "Fabrikam Labs Laos")
                System.Windows.Forms.Application.DoEvents()
                Exit Sub
            End If
            If txtSaveAs.Text = "" Then
                MsgBox("Please select the path to save the converted workbook.", MsgBoxStyle.Exclamation, "Fabrikam Labs Laos")
                System.Windows.Forms.Application.DoEvents()
                Exit Sub
            End If
            If Not xlApp Is Nothing Then
                response = MsgBox("Excel application will not be visible during conversion process. Do you want to proceed?", MsgBoxStyle.YesNo, "Fabrikam Labs Laos")
                Application.DoEvents()
            End If
            If response = MsgBoxResult.No Then
                Application.DoEvents()
                Exit Sub
            End If

            If xlApp Is Nothing Then
                xlApp = New Excel.Application
                xlBook = xlApp.Workbooks.Open(txtBrowse.Text)
                xlSheet = xlBook.ActiveSheet
            Else
                ' Re-attaches to the running Excel instance and looks among its open workbooks for
                ' one whose full path matches the source, so an already open source is reused
                ' rather than opened twice.
                xlApp = GetObject(, "excel.application")
                ' Code to handle opened Source WorkBook
                For Each xlBook2 In xlApp.Workbooks()
                    If xlBook2.FullName = txtBrowse.Text Then
                        openedBefore = True
                        xlSheet = xlBook2.ActiveSheet
                        Exit For
                    End If
                Next
                xlBook = xlBook2
                If openedBefore = False Then
                    xlBook = xlApp.Workbooks.Open(txtBrowse.Text)
                End If
            End If

            ' Code to handle opened Target WorkBook
            For Each xlBook2 In xlApp.Workbooks()
                If xlBook2.FullName = txtSaveAs.Text Then
                    xlBook2.Close()
                    Exit For
                End If

            Next

            If System.IO.File.Exists(txtSaveAs.Text) Then
                response = MsgBox("The file [" & txtSaveAs.Text & "] is already exist" & vbCrLf & "Do you want to overwrite?", MsgBoxStyle.YesNo, "Fabrikam Labs Laos")
                If response = MsgBoxResult.No Then
                    txtSaveAs.Text = ""
                    Exit Sub
                Else
                    ' SaveCopyAs writes the file while xlBook keeps referring to the source
                    ' workbook.
                    xlBook.SaveCopyAs(txtSaveAs.Text)
                End If
            Else
                ' Alerts are switched off only around SaveAs, so Excel raises no prompt of its own
                ' during the save. After SaveAs, xlBook refers to the target file.
                xlApp.DisplayAlerts = False
                xlBook.SaveAs(txtSaveAs.Text)
                xlApp.DisplayAlerts = True
            End If

            Try
                xlApp.Visible = False
                ' Opens the target so that the conversion works on the copy and not on the source.
                xlBook = xlApp.Workbooks.Open(txtSaveAs.Text)
                xlApp.Range("A1").Activate()
            Catch ex As Exception
                ' A failed reopen leaves xlBook on the source, which must not be converted.
                If Not xlBook.FullName = txtSaveAs.Text Then Throw
            End Try
            ' ConvertExcel receives the application and the target workbook.
            Call ConvertExcel(xlApp, xlBook)
            MsgBox("Conversion is complete", MsgBoxStyle.Information, "Fabrikam Labs Laos")
            Try
                xlApp.Visible = True
                xlApp.ScreenUpdating = True
                ' The first sheet is activated before the save, so the saved copy opens on it.
                ' Closing the form afterwards runs the Closed handler.
                xlBook.Worksheets(1).Activate()
                xlBook.Save()

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Fabrikam Labs Laos")
            End Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Fabrikam Labs Laos")
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        End
    End Sub

#End Region

#Region "Form Events"

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ConvertToUnicode = New LaoConversionAss.LaoConversion
            Call LoadFontList()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "Fabrikam Labs Laos")
            End
        End Try
        path = System.IO.Directory.GetCurrentDirectory()
        Try
            ' Excel interop calls from this thread then run under en-US culture, whatever the
            ' system locale is.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            ' GetObject with only a class name attaches to an already running Excel. If none is
            ' running, the Catch below reports it, closes the form and rethrows.
            If Not GetObject(, "excel.Application") Is Nothing Then
                xlApp = GetObject(, "excel.Application")
                xlBook = xlApp.ActiveWorkbook
                If Not xlBook Is Nothing Then
                    xlSheet = xlBook.ActiveSheet

                    ' A workbook that has never been saved has no folder in its FullName, so Name
                    ' equals FullName. Only saved workbooks are accepted as the source.
                    If Not xlBook.Name = xlBook.FullName Then
                        txtBrowse.Text = xlBook.FullName
                        txtSaveAs.Text = txtBrowse.Text.Insert(txtBrowse.Text.LastIndexOf(".") _
                        , "(Unicode)")


                    Else
                        MsgBox("The active work book [" & xlBook.FullName & "] is not saved." & vbCrLf & "Please save the work book before conversion.", MsgBoxStyle.Information, "Fabrikam Labs Lao")
                        System.Windows.Forms.Application.DoEvents()
                        ' Clearing xlBook keeps the unsaved workbook from being used as the
                        ' source.
                        xlBook = Nothing
                        Exit Sub
                    End If
                Else
                    MsgBox("No active Excel workbook", MsgBoxStyle.Information, "Fabrikam Labs Lao")
                    End
                End If
            Else
                MsgBox("No active Excel application", MsgBoxStyle.Information, "Fabrikam Labs Laos")
                End
            End If
        Catch ex As Exception
            MsgBox("No active Microsoft Excel application", MsgBoxStyle.Information, "Fabrikam Labs Laos ")
            Me.Close()
            Throw New System.Exception(ex.Message)
        End Try

    End Sub

    Private Sub Form1_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Try
            ' Saves xlBook only when its Name still equals its FullName.
            If Not xlBook Is Nothing AndAlso xlBook.Name = xlBook.FullName Then
                xlBook.Save()
            End If
            If Not xlApp Is Nothing Then
                xlApp.Visible = True

            End If
            xlApp = Nothing

            ' Runs after xlApp is set to Nothing, so the COM reference can be collected before End
            ' terminates the process. End also runs if the cleanup throws.
            GC.Collect()
            End
        Catch ex As Exception
            xlApp = Nothing
            End
        End Try
    End Sub
#End Region

End Class
