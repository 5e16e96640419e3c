Imports System.IO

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
        Assert.Equal(original, File.ReadAllText(source))
    End Sub

End Class
