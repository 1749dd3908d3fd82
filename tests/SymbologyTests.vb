''' <summary>
''' One test for each symbology: the modules along a row near the top of the bars, above the trial
''' mark, against the standard's patterns for that input.
''' </summary>
Public Class SymbologyTests
    <Fact>
    Public Sub Code39DrawsItsMod43CheckCharacter()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.BAR39, .Code = "CODE39"}
        ' *, C, O, D, E, 3, 9, the check character W and *, a narrow space after each
        Assert.Equal(Modules(Join({"nwnnwnwnn", "wnwnnwnnn", "wnnnwnnwn", "nnnnwwnnw", "wnnnwwnnn", "wnwwnnnnn", "nnwwnnwnn", "wwwnnnnnn", "nwnnwnwnn"}, "n")), PaintRow(barcode, 12))
        ' CODE39W without a check character paints the same bars and the same text
        Dim plain As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.BAR39, .Code = "CODE39W", .BarCheckCharacter = False}
        Assert.Equal(SavedPng(plain), SavedPng(barcode))
    End Sub

    <Fact>
    Public Sub Code39FullAsciiDrawsTheBaseCharactersOfEachCharacter()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.BAR39EXT, .Code = "Code39x"}
        Dim plus As String = "nwnnnwnwn"
        ' *, C+O+D+E39+X, the check character E and *
        Assert.Equal(Modules(Join({"nwnnwnwnn", "wnwnnwnnn", plus, "wnnnwnnwn", plus, "nnnnwwnnw", plus, "wnnnwwnnn", "wnwwnnnnn", "nnwwnnwnn", plus, "nwnnwnnnw", "wnnnwwnnn", "nwnnwnwnn"}, "n")), PaintRow(barcode, 12))
        ' Both full ASCII forms skip a character from code 128 up
        For Each barType As Rbarcode1D.tbarType In {Rbarcode1D.tbarType.BAR39EXT, Rbarcode1D.tbarType.CODE93EXT}
            barcode.BarType = barType
            Assert.Equal(PaintRow(barcode, 12), PaintRow(New Rbarcode1D() With {.BarType = barType, .Code = "Code39x" & Chr(128)}, 12))
        Next
    End Sub

    <Fact>
    Public Sub Interleaved25PadsToEvenLengthWithItsCheckDigit()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.INTERLEAVED25, .Code = "1234567"}
        ' 1 to 7 and the check digit 0: bars from the first digit of each pair, spaces from the second
        Dim digits As String() = {"wnnnw", "nwnnw", "wwnnn", "nnwnw", "wnwnn", "nwwnn", "nnnww", "nnwwn"}
        Dim widths As String = "nnnn"
        For pair As Integer = 0 To 7 Step 2
            For k As Integer = 0 To 4
                widths &= digits(pair)(k) & digits(pair + 1)(k)
            Next
        Next
        Assert.Equal(Modules(widths & "wnn"), PaintRow(barcode, 12))
    End Sub

    <Fact>
    Public Sub Code11DrawsChecksCAndKBeforeTheStop()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.CODE11, .Code = "0123456789-", .Xsize = 2}
        barcode.setSize(400, 200)
        ' Start, 0 to 9, -, C = 0, K = 6 and the stop, a narrow space after each
        Assert.Equal(Modules(Join({"nnwwn", "nnnnw", "wnnnw", "nwnnw", "wwnnn", "nnwnw", "wnwnn", "nwwnn", "nnnww", "wnnwn", "wnnnn", "nnwnn", "nnnnw", "nwwnn", "nnwwn"}, "n")), PaintRow(barcode, 12))
    End Sub

    <Fact>
    Public Sub CodabarDrawsStartStopAndMod16Check()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.CODABAR, .Code = "1234", .BarCODABARStartChar = "A", .BarCODABARStopChar = "B"}
        ' A, 1, 2, 3, 4, the check character 5 and B
        Assert.Equal(Modules(Join({"nnwwnwn", "nnnnwwn", "nnnwnnw", "wwnnnnn", "nnwnnwn", "wnnnnwn", "nwnwnnw"}, "n")), PaintRow(barcode, 12))
    End Sub

    <Fact>
    Public Sub MsiDrawsItsLuhnCheckDigit()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.MSI, .Code = "1234"}
        ' The bits of 1, 2, 3, 4 and the check digit 4: a 1 is a wide bar and narrow space
        Dim widths As String = "wn"
        For Each bit As Char In "00010010001101000100"
            widths &= If(bit = "1"c, "wn", "nw")
        Next
        Assert.Equal(Modules(widths & "nwn"), PaintRow(barcode, 12))
    End Sub

    <Fact>
    Public Sub Industrial25CarriesItsDigitsInTheBars()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.IND25, .Code = "1234"}
        Dim row As String = PaintRow(barcode, 12)
        Dim bars As String = String.Concat(row.Split({"0"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(bar) If(bar = "1", "n", "w")))
        ' Start, 1, 2, 3, 4, the check digit 8 and the stop; the spaces carry nothing and are all alike
        Assert.Equal("wwn" & "wnnnw" & "nwnnw" & "wwnnn" & "nnwnw" & "wnnwn" & "wnw", bars)
        Assert.Single(row.Split({"1"c}, StringSplitOptions.RemoveEmptyEntries).Distinct())
    End Sub

    <Fact>
    Public Sub Matrix25DrawsItsDigitsBetweenStartAndStop()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.MAT25, .Code = "1234"}
        Assert.Equal(Modules(Join({"wnnnn", "wnnnw", "nwnnw", "wwnnn", "nnwnw", "wnnnn"}, "n")), PaintRow(barcode, 12))
    End Sub

    <Theory>
    <InlineData(Rbarcode1D.tbarType.CODE93, "TEST93", New Integer() {29, 14, 28, 29, 9, 3, 41, 6})>
    <InlineData(Rbarcode1D.tbarType.CODE93EXT, "Test93x", New Integer() {29, 46, 14, 46, 28, 46, 29, 9, 3, 46, 33, 39, 31})>
    <InlineData(Rbarcode1D.tbarType.CODE93EXT, "aY" & vbTab & "DEFGHIJKLMNOPQRS", New Integer() {46, 10, 34, 43, 18, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 2, 2})>
    <InlineData(Rbarcode1D.tbarType.CODE93EXT, "aBCDEFGHIJKLMN", New Integer() {46, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 33, 29})>
    Public Sub Code93DrawsItsSymbolsAndChecksCAndK(ByVal barType As Rbarcode1D.tbarType, ByVal code As String, ByVal values As Integer())
        ' values: the symbols between the start (47) and the stop (48), checks C and K last. Full
        ' ASCII draws (+)E for "e" and ($)I for a tab. The shift before "A" takes weight 20 + 1 = 1
        ' in C of the third row, and 15 + 1 = 1 in K of the last.
        Dim barcode As New Rbarcode1D() With {.BarType = barType, .Code = code}
        barcode.setSize(400, 200)
        Assert.Equal({47}.Concat(values).Concat({48}).ToArray(), SymbolValues(PaintRow(barcode, 12), code93Patterns))
    End Sub

    <Theory>
    <InlineData(Rbarcode1D.tbarType.UPCA, "03600029145", "036000291452", "036000", "LLLLLL", "291452")>
    <InlineData(Rbarcode1D.tbarType.EAN13, "400638133393", "4006381333931", "006381", "LGLLGG", "333931")>
    <InlineData(Rbarcode1D.tbarType.EAN8, "9638507", "96385074", "9638", "LLLL", "5074")>
    Public Sub UpcAAndEanAppendTheirCheckDigitToCode(ByVal barType As Rbarcode1D.tbarType, ByVal code As String, ByVal checkedCode As String, ByVal left As String, ByVal leftSets As String, ByVal right As String)
        ' EAN-13 draws its first digit in the sets of the left half, here 4's LGLLGG
        Dim barcode As New Rbarcode1D() With {.BarType = barType, .Code = code}
        Assert.Equal("101" & Ean(left, leftSets) & "01010" & Ean(right, New String("R"c, right.Length)) & "101", PaintRow(barcode, 12))
        Assert.Equal(checkedCode, barcode.Code)
    End Sub

    <Fact>
    Public Sub UpcESuppressesZerosOfTheUpcAForm()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.UPCE, .Code = "04210000526", .BarUPCESytem = Rbarcode1D.tUPCESystem.cSystem0}
        ' 425261 in the parity of number system 0 and check digit 4
        Assert.Equal("101" & Ean("425261", "GLGGLL") & "010101", PaintRow(barcode, 12))
        Assert.Equal("042100005264", barcode.Code)
    End Sub

    <Theory>
    <InlineData(Rbarcode1D.tCode128Type.code128B, "Hello128", New Integer() {104, 40, 69, 76, 76, 79, 17, 18, 24})>
    <InlineData(Rbarcode1D.tCode128Type.code128C, "1234567", New Integer() {105, 12, 34, 56, 100, 23})>
    <InlineData(Rbarcode1D.tCode128Type.code128A, "AB" & vbTab & "CD", New Integer() {103, 33, 34, 73, 35, 36})>
    <InlineData(Rbarcode1D.tCode128Type.code128B, "a|b\c""d", New Integer() {104, 65, 92, 66, 60, 67, 2, 68})>
    Public Sub Code128DrawsTheValuesOfItsSet(ByVal codeSet As Rbarcode1D.tCode128Type, ByVal code As String, ByVal values As Integer())
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.CODE128, .Code = code, .BarCode128Set = codeSet}
        Assert.Equal(WithCheck(values), SymbolValues(PaintRow(barcode, 12), code128Patterns))
    End Sub

    <Fact>
    Public Sub PostnetDrawsUprightTallAndShortBars()
        ' BarHeight puts the trial mark below the POSTNET bars, the 20 pixels under the top margin
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.POSTNET, .Code = "12345", .Xsize = 2, .BarHeight = 40}
        ' Frame bar, 1 to 5, the check digit 5 and the frame bar: a bar of one module, then two of space
        Dim bars As String = "1" & "00011" & "00101" & "00110" & "01001" & "01010" & "01010" & "1"
        Assert.Equal(String.Concat(bars.Select(Function(bar) bar & "00")).TrimEnd("0"c), PaintRow(barcode, 12))
        Assert.Equal(String.Concat(bars.Select(Function(bar) "100")).TrimEnd("0"c), PaintRow(barcode, 25))
    End Sub

    <Theory>
    <InlineData("0101234567890128", New Integer() {105, 102, 1, 1, 23, 45, 67, 89, 1, 28})>
    <InlineData("12345", New Integer() {105, 102, 12, 34, 100, 21})>
    <InlineData("10ABC123", New Integer() {105, 102, 10, 100, 33, 34, 35, 17, 18, 19})>
    <InlineData("10ABC1234", New Integer() {105, 102, 10, 100, 33, 34, 35, 99, 12, 34})>
    <InlineData("ABC12345678", New Integer() {105, 102, 100, 33, 34, 35, 99, 12, 34, 56, 78})>
    <InlineData("ab" & vbTab & "AB", New Integer() {105, 102, 100, 65, 66, 101, 73, 33, 34})>
    <InlineData(vbTab & "|" & vbTab, New Integer() {105, 102, 101, 73, 98, 92, 73})>
    Public Sub Ean128DrawsOneFnc1AndSwitchesSets(ByVal code As String, ByVal values As Integer())
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.EAN128, .Code = code}
        Assert.Equal(WithCheck(values), SymbolValues(PaintRow(barcode, 12), code128Patterns))
    End Sub

    <Fact>
    Public Sub SupplementsFollowTheMainSymbol()
        ' Row 30 lies below the supplement's text and above the trial mark
        Dim ean13 As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.EAN13, .Code = "400638133393", .BarHeight = 60}
        Dim upce As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.UPCE, .Code = "04210000526", .BarUPCESytem = Rbarcode1D.tUPCESystem.cSystem0, .BarHeight = 60}
        Dim mainRows As String() = {PaintRow(ean13, 30), PaintRow(upce, 30)}
        ean13.BarUPCEANSupplement5 = "True"
        ean13.BarSupplement = "52495"
        upce.BarUPCEANSupplement2 = "True"
        upce.BarSupplement = "12"
        ' 52495 has the check digit 1 and so the parity GLGLL; 12 mod 4 = 0 gives LL
        Assert.Equal({mainRows(0), "1011" & Ean("5", "G") & "01" & Ean("2", "L") & "01" & Ean("4", "G") & "01" & Ean("9", "L") & "01" & Ean("5", "L")}, Regex.Split(PaintRow(ean13, 30), "0{7,}"))
        Assert.Equal({mainRows(1), "1011" & Ean("1", "L") & "01" & Ean("2", "L")}, Regex.Split(PaintRow(upce, 30), "0{7,}"))
        ' A new BarSupplement prints its own digits, as on a control that never showed the old ones
        ean13.BarSupplement = "12345"
        Dim fresh As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.EAN13, .Code = "400638133393", .BarHeight = 60, .BarUPCEANSupplement5 = "True", .BarSupplement = "12345"}
        Assert.Equal(SavedPng(fresh), SavedPng(ean13))
    End Sub
End Class
