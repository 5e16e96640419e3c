Imports System.IO

''' <summary>
''' Runs PowerPointConversion.exe on copies of LegacyFonts.ppt in four cases: a normal conversion
''' into name(Unicode).ppt beside the source, an empty target path, a target in a missing folder,
''' and no PowerPoint at all. Messages are read from the tool's printed output.
''' </summary>
Public Class PowerPointConversionTests

    <Fact>
    Public Sub ConvertsLegacyFontsIntoTheUnicodeCopy()
        Dim source As String = ToolRun.CopySample("LegacyFonts.ppt")
        Dim original As String = File.ReadAllText(source)
        Dim output As String = ToolRun.Run("PowerPointConversion.exe", "POWERPOINT_PRESENTATION", source, "!btnConvert_Click")
        Assert.Contains("successfully completed", output)
        ' Lao Classic is group 1 (size x1), Lao Keyboard group 2 (size x1.2); Arial stays.
        Assert.Equal(New String() {
            "# master", "{Phetsarath OT:24}ສະບາຍດີ",
            "# slide", "{Phetsarath OT:18}ລາວ {Arial:18}Laos", "{Phetsarath OT:12}ສະບາຍດີ",
            "# notes", "ລາວ",
            "# slide", "{Arial:24}Latin text only"},
            File.ReadAllLines(Path.Combine(Path.GetDirectoryName(source), "LegacyFonts(Unicode).ppt")))
        ' The source presentation is only read, and notes pages are converted along with the
        ' master and the slides.
        Assert.Equal(original, File.ReadAllText(source))
    End Sub

    <Fact>
    Public Sub WaitsForATargetPathWhenItIsEmpty()
        Dim source As String = ToolRun.CopySample("LegacyFonts.ppt")
        Dim target As String = Path.Combine(Path.GetDirectoryName(source), "Chosen.ppt")
        ' The first click is refused for the empty path. Setting a path and clicking again must
        ' then succeed, so the form stays usable after the refusal and writes where it is asked
        ' to.
        Dim output As String = ToolRun.Run("PowerPointConversion.exe", "POWERPOINT_PRESENTATION", source,
            "txtSaveAs.Text=", "!btnConvert_Click", "txtSaveAs.Text=" & target, "!btnConvert_Click")
        Assert.Contains("Please select the path", output)
        Assert.Contains("successfully completed", output)
        Assert.True(File.Exists(target))
    End Sub

    <Fact>
    Public Sub ReportsATargetThatCannotBeWritten()
        Dim source As String = ToolRun.CopySample("LegacyFonts.ppt")
        Dim target As String = Path.Combine(Path.GetDirectoryName(source), "missing", "LegacyFonts.ppt")
        Dim output As String = ToolRun.Run("PowerPointConversion.exe", "POWERPOINT_PRESENTATION", source,
            "txtSaveAs.Text=" & target, "!btnConvert_Click")
        ' This only checks that some message box was shown; its wording is not pinned.
        Assert.Contains("MSG:", output)
    End Sub

    <Fact>
    Public Sub StaysOpenWithoutPowerPointForAFileToBeBrowsed()
        ' Passing Nothing leaves all three document variables unset, so no Office application
        ' runs. The tool must report that, ask for a file and still be open for the close step.
        Dim output As String = ToolRun.Run("PowerPointConversion.exe", Nothing, Nothing, "!btnConvert_Click", "close")
        Assert.Contains("No active Powerpoint application", output)
        Assert.Contains("Please select a file", output)
    End Sub

End Class
