Imports System.IO
Imports Microsoft.Office.Core

''' <summary>
''' Checks that the add-in puts a host-specific set of buttons on each host's Standard command bar
''' and takes them off again at shutdown, and that clicking a button starts its tool. Connect calls
''' OnConnection as a host does at startup, and Captions reads the Standard bar's captions in order,
''' joined by ", ". In the first test each host gets two add-in instances, yet one set of captions
''' is expected, so a second connection must not add buttons again. Shutting down the second
''' instance must then leave the bar empty.
''' </summary>
Public Class AddinTests

    ''' <summary>A host that is neither Word, Excel nor PowerPoint, with a Standard bar of its own.</summary>
    Private Class OtherHost
        Public ReadOnly Property CommandBars As New CommandBars
    End Class

    Private Shared Function Captions(ByVal app As Object) As String
        ' The host is typed as Object, so CommandBars is reached late-bound, and OtherHost only
        ' needs a property with that name.
        Dim bar As CommandBar = app.CommandBars("Standard")
        Dim list As New List(Of String)
        For i As Integer = 1 To bar.Controls.Count
            list.Add(bar.Controls(i).Caption)
        Next
        Return String.Join(", ", list)
    End Function

    Private Shared Sub Connect(ByVal addIn As KhmerConversion.Connect, ByVal app As Object)
        addIn.OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, addIn, New Object() {})
    End Sub

    <Fact>
    Public Sub EachHostGetsItsOwnButtonsOnceUntilShutdown()
        Dim hosts As New Dictionary(Of Object, String) From {
            {New Microsoft.Office.Interop.Word.ApplicationClass, "Lao Unicode Conversion, Lao Line Break, Lao Spelling Check, Lao Sorting, Lao Dictionary"},
            {New Microsoft.Office.Interop.Excel.Application, "Lao Unicode Conversion, Lao Sorting, Lao Dictionary"},
            {New Microsoft.Office.Interop.PowerPoint.Application, "Lao Unicode Conversion, Lao Line Break, Lao Dictionary"},
            {New OtherHost, ""}}
        For Each host In hosts
            Connect(New KhmerConversion.Connect, host.Key)
            Dim addIn As New KhmerConversion.Connect
            ' Only this second instance is shut down; the first, connected just above, still holds
            ' its connection.
            Connect(addIn, host.Key)
            Assert.Equal(host.Value, Captions(host.Key))
            addIn.OnBeginShutdown(New Object() {})
            Assert.Equal("", Captions(host.Key))
        Next
    End Sub

    <Fact>
    Public Sub ClickStartsItsToolFromTheInstallFolder()
        Dim workbook As String = ToolRun.CopySample("excel-collation.txt")
        Dim app As New Microsoft.Office.Interop.Excel.Application
        Connect(New KhmerConversion.Connect, app)
        Dim bar As CommandBar = app.CommandBars("Standard")
        ' The tool gets the workbook path by inheriting this variable, so it must be set before
        ' the click. Finally clears it even if Execute throws.
        Environment.SetEnvironmentVariable("EXCEL_WORKBOOK", workbook)
        Try
            CType(bar.Controls(2), CommandBarButton).Execute() ' Lao Sorting
        Finally
            Environment.SetEnvironmentVariable("EXCEL_WORKBOOK", Nothing)
        End Try
        ' The started tool is found by its command line and the variable it inherited.
        Dim tool As Integer = 0
        ' Polls up to 50 times, 200 ms apart, which gives the tool about 10 seconds to appear.
        For tries As Integer = 1 To 50
            For Each dir As String In Directory.GetDirectories("/proc")
                ' A process may exit or deny access while its files are read, so such errors are
                ' skipped.
                Try
                    Dim cmd As String = File.ReadAllText(Path.Combine(dir, "cmdline")).Replace(vbNullChar, " ")
                    Dim env As String = File.ReadAllText(Path.Combine(dir, "environ"))
                    ' Environment entries end in a NUL, so appending vbNullChar matches the whole
                    ' path rather than a prefix of a longer one.
                    If cmd.Contains("/Program Files/Lao Standardization/ExcelCollation.exe") AndAlso env.Contains("EXCEL_WORKBOOK=" & workbook & vbNullChar) Then tool = CInt(Path.GetFileName(dir))
                Catch ex As Exception
                End Try
            Next
            If tool <> 0 Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Assert.NotEqual(0, tool)
        Process.GetProcessById(tool).Kill()
    End Sub

End Class
