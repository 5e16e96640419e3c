Imports System.IO

''' <summary>
''' Runs LineBreakPP.exe on a copy of LaoText.ppt and expects zero-width spaces between Lao
''' syllables on the master and on each slide, with the Arial run and Latin-only text left alone.
''' </summary>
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

End Class
