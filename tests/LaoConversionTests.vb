Imports LaoConversionAss

''' <summary>
''' Calls LaoConversion.Convert2Unicode in process with a font group number, checking mapped,
''' unmapped and two-character results.
''' </summary>
Public Class LaoConversionTests

    Private Shared Function Converter() As LaoConversion
        ' The converter is built with the current directory set to the output folder, where the
        ' tool's data lies next to the built tools.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Return New LaoConversion()
    End Function

    <Fact>
    Public Sub ConvertsTextInEachKindOfMap()
        Dim conv As LaoConversion = Converter()
        ' group 1 is laoclassic.map (array), group 2 laokeys.map (hash)
        Assert.Equal("ສະບາຍດີ", conv.Convert2Unicode(ChrW(&HB8) & ChrW(&HC1) & ChrW(&HAD) & ChrW(&HC3) & ChrW(&HA7) & ChrW(&HA8) & ChrW(&HC6), 1))
        Assert.Equal("ສະບາຍດີ", conv.Convert2Unicode("lt[kpfu", 2))
    End Sub

    <Fact>
    Public Sub PassesUnmappedCharactersAndSplitsDoubleCodes()
        Dim conv As LaoConversion = Converter()
        ' Latin A and the space pass unchanged, ¡ maps to ກ and U+2018 maps to the tone mark
        ' U+0EC8.
        Assert.Equal("A ກ" & ChrW(&HEC8), conv.Convert2Unicode("A " & ChrW(&HA1) & ChrW(&H2018), 1))
        Assert.Equal("ຫນ~", conv.Convert2Unicode("N~", 2))
        Assert.Equal("ຫມ", conv.Convert2Unicode(ChrW(&HFF), 1))
        ' Codes beyond the array map's rows: Lao itself (U+0E81) and U+25CF.
        Assert.Equal("ກ" & ChrW(&H25CF), conv.Convert2Unicode("ກ" & ChrW(&H25CF), 1))
    End Sub

End Class
