' Copies a PowerPoint presentation to a new path and runs Convert over the copy, taking the source
' either from a running PowerPoint instance or from a file the user picks. On load, the form
' creates the converter object, fills the font list, sets the dialog filters and tries to attach
' to a running PowerPoint. The browse and save-as buttons fill the two path boxes. The convert
' button is a two-state toggle keyed on its caption, starting a run or stopping one. The fields
' myApp, myPresent, hasActiveApplication, hasActivePresentation and terminator carry state between
' the handlers, and Closed saves the working copy if a run is cut short.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Powerpoint
Partial Public Class Automation

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The single-threaded apartment is needed for the COM calls into PowerPoint and for the common
    ''' file dialogs.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub main()
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.Run(New Automation())
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            Browse_Status = True
            OFD.ShowDialog()
            ' An empty name clears both flags. A chosen file sets both, so the convert handler
            ' proceeds even without a running PowerPoint and later decides between an already open
            ' presentation and opening the file from disk.
            If OFD.FileName.Trim <> "" Then
                txtBrowse.Text = OFD.FileName.ToString
                ' The suffix goes before the last dot, so C:\docs\deck.ppt becomes
                ' C:\docs\deck(Unicode).ppt. A name with no dot makes LastIndexOf return -1, so
                ' Insert throws and the Catch below shows the message and ends the program.
                txtSaveAs.Text = txtBrowse.Text.ToString.Insert(txtBrowse.Text.ToString.LastIndexOf("."), "(Unicode)")
                btnConvert.Select()
                hasActiveApplication = True
                hasActivePresentation = True
            Else
                hasActiveApplication = False
                hasActivePresentation = False
            End If
        Catch ex As Exception
            ' End stops the process at once, so a failure here closes the whole tool.
            MsgBox(ex.Message & vbNewLine & "Exception Source: " & ex.Source, MsgBoxStyle.Information, "PAN Localization Laos")
            End
        End Try
    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Try
            SFD.ShowDialog()
            If SFD.FileName.Trim <> "" Then
                txtSaveAs.Text = SFD.FileName.ToString
                btnConvert.Select()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & "Exception Source: " & ex.Source, MsgBoxStyle.Information, "PAN Localization Laos")
            End
        End Try
    End Sub
    Private Sub Automation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ConvertToUnicode = New LaoConversionAss.LaoConversion
        Catch ex As Exception
            ' Without the converter object nothing can run, so a failure here ends the program.
            MsgBox(ex.Message & vbNewLine & "Exception Source : " & ex.Source, MsgBoxStyle.Critical, "PAN Localization Laos")
            End
        End Try
        LoadFontList()
        'Set Filters
        OFD.Filter = "Power Point Presentations(*.ppt, *.pps, *.pot)|*.ppt;*.pps;*.pot"
        SFD.Filter = "Power Point Presentations(*.ppt)|*.ppt"
        Browse_Status = False
        Try
            ' GetObject with no path attaches to a running PowerPoint and throws if none exists,
            ' leaving both flags unset. If PowerPoint runs with no presentation open,
            ' ActivePresentation throws after hasActiveApplication is already True.
            myApp = CType(GetObject(, "PowerPoint.Application"), Microsoft.Office.Interop.PowerPoint.Application)
            hasActiveApplication = True
            myPresent = myApp.ActivePresentation
            hasActivePresentation = True
        Catch ex As Exception
            MsgBox("No active Powerpoint application", vbInformation, "PAN Localization Laos")
            btnBrowse.Select()
        End Try

        If hasActiveApplication Then
            Try
                ' When myPresent is still Nothing, this line throws and the empty Catch below
                ' swallows it, so the boxes stay empty. An unsaved presentation has no file path
                ' to copy from, so the user is sent back to Browse.
                If myPresent.Saved = MsoTriState.msoFalse Then
                    MsgBox("The active presentation [" & myPresent.FullName & "]" & vbNewLine & "Is not saved." & _
                        vbNewLine & "Please save your presentation before converting.", MsgBoxStyle.Information, "PAN Localization Laos")
                    txtBrowse.Text = ""
                    txtSaveAs.Text = ""
                    btnBrowse.Select()
                    Exit Sub
                Else
                    txtBrowse.Text = myApp.ActivePresentation.FullName
                    txtSaveAs.Text = txtBrowse.Text.ToString.Insert(txtBrowse.Text.ToString.LastIndexOf("."), "(Unicode)")
                    myPresent = myApp.ActivePresentation
                    hasActivePresentation = True
                    hasActiveApplication = True
                    btnConvert.Select()
                    Exit Sub
                End If

            Catch ex As Exception

            End Try

        End If

    End Sub

    Private Sub btnConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvert.Click
        ' The branch is chosen by the exact caption text, ampersand included, so any caption
        ' change must be matched in both Case labels.
        Select Case btnConvert.Text
            Case "To &Unicode"
                btnConvert.Text = "&Stop Process"
                ' Cleared before each run. The stop branch below and the Closed handler set it True.
                terminator = False
                btnBrowse.Enabled = False
                btnSaveAs.Enabled = False
                Try
                    ' The attach is retried here. On failure a new PowerPoint instance is started,
                    ' and the flags keep whatever Load or Browse set.
                    myApp = CType(GetObject(, "PowerPoint.Application"), Microsoft.Office.Interop.PowerPoint.Application)
                    hasActiveApplication = True
                    myPresent = myApp.ActivePresentation
                    hasActivePresentation = True
                Catch ex As Exception
                    myApp = New Microsoft.Office.Interop.PowerPoint.Application
                    txtBrowse.Select()
                End Try
                If txtBrowse.Text.Trim = "" Then
                    MsgBox("File does not exist." & vbNewLine & "Please select a file and try again!", MsgBoxStyle.Information, "PAN Localization Laos")
                    btnBrowse.Select()
                    btnConvert.Text = "To &Unicode"
                    btnBrowse.Enabled = True
                    btnSaveAs.Enabled = True
                    Exit Sub
                Else
                    If hasActiveApplication Then
                        If txtSaveAs.Text.Trim = "" Then
                            MsgBox("Please select the path to Save the converted document.", MsgBoxStyle.Information, "PAN Localization Laos")
                            btnSaveAs.Select()
                            btnConvert.Text = "To &Unicode"
                            btnBrowse.Enabled = True
                            btnSaveAs.Enabled = True
                            Exit Sub
                        Else
                            If hasActivePresentation Then
                                ' If the source is already open in this instance, that open
                                ' presentation is used. Otherwise the Else branch opens it from
                                ' disk, editable and with a window.
                                If ExistsPresentation(txtBrowse.Text.ToString) Then
                                    Try
                                        myPresent = myApp.Presentations.Item(GetIndexOf(txtBrowse.Text.ToString()))
                                        If IO.File.Exists(txtSaveAs.Text.ToString) Then
                                            If MsgBox("The file [" & txtSaveAs.Text.ToString & "] already exists," & vbNewLine & "Do you want to over wirte this file?", MsgBoxStyle.YesNo, "PAN Localization Laos") = MsgBoxResult.No Then
                                                btnConvert.Text = "To &Unicode"
                                                btnBrowse.Enabled = True
                                                btnSaveAs.Enabled = True
                                                txtSaveAs.Text = ""
                                                btnSaveAs.Select()
                                                Exit Sub
                                            End If
                                        End If
                                        ' Any presentation already open at the target path is
                                        ' closed first, so SaveAs does not collide with a file
                                        ' this instance holds.
                                        If ExistsPresentation(txtSaveAs.Text.ToString) Then
                                            myApp.Presentations.Item(GetIndexOf(txtSaveAs.Text.ToString)).Close()
                                        End If
                                        ' After SaveAs, myPresent refers to the new file. Convert
                                        ' therefore changes the copy, and Save writes it there,
                                        ' leaving the source file untouched.
                                        myPresent.SaveAs(txtSaveAs.Text.ToString, PpSaveAsFileType.ppSaveAsDefault, MsoTriState.msoTriStateMixed)
                                        PBar.Value = 10
                                        Convert(Me)
                                        myPresent.Save()
                                        txtBrowse.Text = txtSaveAs.Text
                                        Me.Close()
                                    Catch ex As Exception
                                        ' Once a stop or a close has set terminator, errors raised
                                        ' by the interrupted run are not reported.
                                        If terminator = False Then MsgBox(ex.Message & vbNewLine & "Exception Source: " & ex.Source, MsgBoxStyle.Critical, "PAN Localization Laos")
                                    End Try
                                Else

                                    Try
                                        myApp.Visible = MsoTriState.msoCTrue
                                        ' The arguments are file name, read-only off, untitled
                                        ' off, and with window on.
                                        myPresent = myApp.Presentations.Open(txtBrowse.Text.ToString, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue)
                                        If IO.File.Exists(txtSaveAs.Text.ToString) Then
                                            If MsgBox("The file [" & txtSaveAs.Text.ToString & "] already exists," & vbNewLine & "Do you want to over wirte this file?", MsgBoxStyle.YesNo, "PAN Localization Laos") = MsgBoxResult.No Then
                                                System.Windows.Forms.Application.DoEvents()
                                                btnConvert.Text = "To &Unicode"
                                                btnBrowse.Enabled = True
                                                btnSaveAs.Enabled = True
                                                txtSaveAs.Text = ""
                                                btnSaveAs.Select()
                                                Exit Sub
                                            End If
                                        End If
                                        If ExistsPresentation(txtSaveAs.Text.ToString) Then
                                            myApp.Presentations.Item(GetIndexOf(txtSaveAs.Text.ToString)).Close()
                                        End If
                                        myPresent.SaveAs(txtSaveAs.Text.ToString, PpSaveAsFileType.ppSaveAsDefault, MsoTriState.msoTriStateMixed)
                                        PBar.Value = 10
                                        Convert(Me)
                                        myPresent.Save()
                                    Catch ex As Exception
                                        If terminator = False Then MsgBox(ex.Message & vbNewLine & "Exception Source: " & ex.Source, MsgBoxStyle.Critical, "PAN Localization Laos")
                                    End Try
                                End If
                            End If
                        End If

                    End If

                End If
                ' Both branches fall through to here after success or a failure, so every run ends
                ' by closing the form, which ends the application.
                PBar.Value = 0
                btnConvert.Text = "To &Unicode"
                Me.Close()
            ' This case can only be reached while a run is in progress, when the button is clicked
            ' again during Convert. It keeps the partly converted copy by saving it.
            Case "&Stop Process"
                Try
                    Dim savedFile As String = txtSaveAs.Text.ToString
                    ' If myPresent is Nothing or the save fails, the empty Catch leaves the form
                    ' open and shows nothing.
                    myPresent.Save()
                    PBar.Value = 0
                    terminator = True
                    MsgBox("The process has been aborted.", MsgBoxStyle.Exclamation, "PAN Localization Laos")
                    Me.Close()
                Catch ex As Exception

                End Try
        End Select
    End Sub

    Private Sub Automation_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' The run counts as unfinished while the progress bar is below 1000 and the caption still
        ' reads Stop Process. In that case the copy is saved and closed, and terminator silences
        ' the error message of the interrupted handler.
        If PBar.Value < 1000 And btnConvert.Text.ToString = "&Stop Process" Then
            Try
                terminator = True
                myPresent.Save()
                myPresent.Close()
            Catch ex As Exception
            End Try
        End If
        ' Dropping the reference and forcing a collection lets the runtime release its COM hold on
        ' PowerPoint.
        myApp = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' End exits immediately without raising Closed, so an unfinished copy is not saved here.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        End
    End Sub

End Class
