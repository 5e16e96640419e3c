' Test helper: runs a tool of the suite in a child process through Driver.exe, which plays the
' user's part, with a stand-in Office application running on a copy of a sample document.
Imports System.IO
Imports System.Text

' The in-process tests share the stand-ins' running applications and the current directory, so
' the test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module ToolRun

    ''' <summary>The test's output folder, which holds every built tool with its data, as the install folder does.</summary>
    Friend ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>A copy of stubs/samples/name in a new temporary folder.</summary>
    Friend Function CopySample(ByVal name As String) As String
        Dim source As String = Path.Combine(Folder, "..", "..", "..", "stubs", "samples", name)
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim target As String = Path.Combine(dir, name)
        File.Copy(source, target)
        Return target
    End Function

    ''' <summary>
    ''' Runs tool (an .exe in Folder) with variable naming document ("": running with nothing open;
    ''' Nothing: no application running), doing steps on its main form; returns what it printed,
    ''' message boxes included.
    ''' </summary>
    Friend Function Run(ByVal tool As String, ByVal variable As String, ByVal document As String, ByVal ParamArray steps() As String) As String
        Dim args As New StringBuilder("Driver.exe " & Quote(tool))
        For Each s As String In steps
            args.Append(" ").Append(Quote(s))
        Next
        Dim psi As New ProcessStartInfo("mono", args.ToString()) With {
            .WorkingDirectory = Folder, .UseShellExecute = False,
            .RedirectStandardOutput = True, .RedirectStandardError = True}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        For Each v As String In {"WORD_DOCUMENT", "EXCEL_WORKBOOK", "POWERPOINT_PRESENTATION"}
            psi.EnvironmentVariables.Remove(v)
        Next
        If variable IsNot Nothing Then psi.EnvironmentVariables(variable) = document
        Using p As Process = Process.Start(psi)
            Dim errors = p.StandardError.ReadToEndAsync()
            Dim output = p.StandardOutput.ReadToEndAsync()
            If Not p.WaitForExit(120000) Then p.Kill()
            Return output.Result & errors.Result
        End Using
    End Function

    Private Function Quote(ByVal s As String) As String
        Return """" & s.Replace("""", "\""") & """"
    End Function

End Module
