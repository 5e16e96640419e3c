Imports System.IO

Public Class LineBreakPPTests

    <Fact>
    Public Sub BreaksLaoTextOfSlidesAndMaster()
        Dim doc As String = ToolRun.CopySample("LaoText.ppt")
        ToolRun.Run("LineBreakPP.exe", "POWERPOINT_PRESENTATION", doc, "!Button1_Click")
        Dim z As String = ChrW(&H200B)
        Assert.Equal(New String() {
            "# master", "{Phetsarath OT:20}ສະ" & z & "ບາຍ" & z & "ດີ",
            "# slide", "{Phetsarath OT:18}ພາ" & z & "ສາ" & z & "ລາວ {Arial:18}Lao language", "Latin text only",
            "# slide", "{Phetsarath OT:18}ສະ" & z & "ບາຍ" & z & "ດີ"},
            File.ReadAllLines(doc))
    End Sub

    <Fact>
    Public Sub BreaksTheMasterOnceForAllSlides()
        Dim doc As String = ToolRun.CopySample("LaoText.ppt")
        File.WriteAllText(doc, File.ReadAllText(doc).Replace("{Phetsarath OT:20}ສະບາຍດີ", "{Phetsarath OT:20}ດີໆ"))
        ToolRun.Run("LineBreakPP.exe", "POWERPOINT_PRESENTATION", doc, "!Button1_Click")
        ' A second pass over the master's text would break before ໆ once more.
        Dim z As String = ChrW(&H200B)
        Assert.Equal("{Phetsarath OT:20}ດີ" & z & "ໆ", File.ReadAllLines(doc)(1))
    End Sub

End Class
