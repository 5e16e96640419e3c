Imports System.Reflection
Imports Microsoft.Office.Interop

''' <summary>
''' Drives the dictionary form without showing it. LoadedForm sets the working folder, creates an
''' Excel application, may open a copied sample workbook, and runs Form1_Load. Translate puts a word
''' in the SB control and runs GoB_Click, and Shown reads transText. Control and Invoke reach the
''' form's non-public properties and handlers by reflection. The tests cover the translation shown
''' at load, lookups both ways, a word with no entry, and an unreadable database.
''' </summary>
Public Class DictionaryTests

    ''' <summary>
    ''' The dictionary's form, loaded as Form1_Load does on a running Excel whose selected cell
    ''' holds ສະບາຍດີ (Nothing: no workbook open); Dictionary\Lao.mdb is read from the test folder.
    ''' </summary>
    Private Shared Function LoadedForm(Optional ByVal workbook As String = "excel-dictionary.txt") As Lao_Dictionary.Form1
        ' The dictionary path is relative, so the working folder must be the test folder before
        ' Form1_Load runs.
        Environment.CurrentDirectory = ToolRun.Folder
        Dim app As New Excel.Application
        If workbook IsNot Nothing Then app.Workbooks.Open(ToolRun.CopySample(workbook))
        Dim form As New Lao_Dictionary.Form1
        Invoke(form, "Form1_Load")
        Return form
    End Function

    ''' <summary>Types the word in the box and presses the button; returns the translation shown.</summary>
    Private Shared Function Translate(ByVal form As Lao_Dictionary.Form1, ByVal word As String) As String
        Control(form, "SB").Text = word
        Invoke(form, "GoB_Click")
        Return Shown(form)
    End Function

    Private Shared Function Shown(ByVal form As Lao_Dictionary.Form1) As String
        ' Carriage returns are dropped, so the expected strings use vbLf alone.
        Return Control(form, "transText").Text.Replace(vbCr, "")
    End Function

    Private Shared Function Control(ByVal form As Form, ByVal name As String) As Control
        Return CType(GetType(Lao_Dictionary.Form1).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form), Control)
    End Function

    Private Shared Sub Invoke(ByVal form As Form, ByVal handler As String)
        ' Handlers take the form as sender and EventArgs.Empty, as a click or load event would.
        GetType(Lao_Dictionary.Form1).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {form, EventArgs.Empty})
    End Sub

    Private Const Line As String = "----------------------------------" & vbLf

    <Fact>
    Public Sub TranslatesLaoAndEnglishWords()
        Using form As Lao_Dictionary.Form1 = LoadedForm()
            ' Nothing is typed yet, so this text comes from the workbook's selected cell at load.
            Assert.Equal("1. hello" & vbLf & "Type: interjection" & vbLf & "Pronunciation: sa-baai-dii" & vbLf & Line, Shown(form))
            Assert.Equal("1. good" & vbLf & "Type: adjective" & vbLf & Line & "2. well" & vbLf & "Pronunciation: dii" & vbLf & Line, Translate(form, "ດີ"))
            ' The spaces and capitals around " House " are expected not to stop the match.
            Assert.Equal("1. ເຮືອນ" & vbLf & Line, Translate(form, " House "))
        End Using
    End Sub

    <Fact>
    Public Sub StartsEmptyWhenExcelHasNoWorkbookOpen()
        Using form As Lao_Dictionary.Form1 = LoadedForm(Nothing)
            Assert.Equal("", Control(form, "SB").Text & Shown(form))
            Assert.Equal("1. ເຮືອນ" & vbLf & Line, Translate(form, "house"))
        End Using
    End Sub

    <Fact>
    Public Sub SaysWhenAWordHasNoEntry()
        Using form As Lao_Dictionary.Form1 = LoadedForm()
            Assert.Equal("Could not find", Translate(form, "book"))
        End Using
    End Sub

    <Fact>
    Public Sub SaysWhenTheDictionaryCannotBeRead()
        Using form As Lao_Dictionary.Form1 = LoadedForm(Nothing)
            ' From another working folder, .\Dictionary\Lao.mdb is not there.
            Environment.CurrentDirectory = IO.Path.GetTempPath()
            Dim messages As Integer = 0
            ' The failed read shows a modal message box that would block Translate, so this timer
            ' closes each one and counts it.
            Using closer As New Windows.Forms.Timer With {.Interval = 200}
                AddHandler closer.Tick, Sub()
                                            For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                                                messages += 1
                                                box.Close()
                                            Next
                                        End Sub
                closer.Start()
                Translate(form, "house")
            End Using
            ' The folder is restored before asserting so that later tests still find the
            ' dictionary.
            Environment.CurrentDirectory = ToolRun.Folder
            ' Exactly one message box is expected, not one per failed step.
            Assert.Equal(1, messages)
        End Using
    End Sub

End Class
