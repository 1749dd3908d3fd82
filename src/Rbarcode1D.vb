' Draws one-dimensional barcodes as a Windows Forms control, either on its own paint surface or
' into a bitmap written to a file. paintBarcode is the single drawing entry. It clears the
' background, calls paintCodesLens to derive bar widths, symbol length and bar height, then
' dispatches on BarType to one encoder per tbarType member. Each encoder walks the value, looks up
' bar patterns in split string tables, and hands color/width letters to paintBars, which calls
' paintBlack to draw lines and advance the shared xpos cursor. Encoders leave guard, supplement
' and text positions in fields, and paintBarcode reads them afterwards to place the human-readable
' text. Because this state lives in fields, paintCodesLens must run before any encoder, and every
' paint resets the cursor and the text fields first.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.ComponentModel

#Region " Class definition "
''' <summary>
''' All drawing goes through paintBarcode, which OnPaint and saveToFile call with their own
''' Graphics. Properties only store values; they do not invalidate the control, so a change shows on
''' the next paint.
''' </summary>
Public Class Rbarcode1D
    Inherits System.Windows.Forms.Control

#Region " Variable definitions "
    'Flags
    Private firstPaint As Boolean
    ''' <summary>
    ''' While True, paintBarcode always draws the red "Demo" label instead of drawing it only when
    ''' the random value exceeds 0.5.
    ''' </summary>
    Private paintRefresh As Boolean 'Set while the barcode is painted into an image file
    Private paintSubWhite As Boolean
    Private paintBlackFlag As Boolean

    'Current painting position
    Private xpos As Integer ' X position of current bar
    ''' <summary>
    ''' Top of the bars during encoding. After encoding, paintBarcode overwrites it with the y just
    ''' below the text.
    ''' </summary>
    Private ypos As Integer ' Y position of current bar

    'Bar sizes
    Private narrowBar As Integer
    ''' <summary>
    ''' moduleWidth * wideFactor. With the defaults 1 and 2 a wide element is 2 pixels.
    ''' </summary>
    Private wideBar As Integer
    ''' <summary>
    ''' Either BarHeight when nonzero, or codeLength * barHeightSize. For example, a codeLength of
    ''' 77 with factor 0.45 gives CInt(34.65) = 35.
    ''' </summary>
    Private barHeightPixels As Integer
    ''' <summary>
    ''' Zero means the bar height is derived from the symbol length; any other value is used
    ''' directly as the pixel height.
    ''' </summary>
    Private symbolHeight As Integer

    ''' <summary>
    ''' UPC-A, EAN-13, EAN-8 and UPC-E encoders append their check digit to this field itself. Later
    ''' paints therefore see the longer value and do not append again.
    ''' </summary>
    Private wText As String 'Value to be encoded
    ''' <summary>
    ''' Reset to empty on each paint. Encoders that add check characters fill it; otherwise
    ''' paintBarcode falls back to wText.
    ''' </summary>
    Private sText As String 'Text painted below the code

    Private topMargin As Integer
    Private leftMargin As Integer

    Private mbarColor As System.Drawing.Color = System.Drawing.Color.Black
    Private mbackColor As System.Drawing.Color = System.Drawing.Color.White
    Private mfontColor As System.Drawing.Color = System.Drawing.Color.Black
    Private mfont As New System.Drawing.Font(New System.Drawing.FontFamily("Arial"), 8)

    'Barcode variables
    Private showBarTextOnTop As Boolean
    Private showBarText As Boolean
    Private myBarType As tbarType
    ''' <summary>
    ''' Supplement digits actually used for the text over the supplement. Set only when empty, so
    ''' the first sup call per paint wins.
    ''' </summary>
    Private suppText As String
    Private checksumAdd As Boolean

    ''' <summary>
    ''' Height of full-height PostNet bars; short bars are bottom-aligned to it.
    ''' </summary>
    Private tallBarHeight As Integer
    Private shortBarHeight As Integer

    'Positions of the guard bars and supplement
    Private xstartLeft As Integer
    Private xendLeft As Integer
    Private xstartRight As Integer
    Private xEndRight As Integer
    ''' <summary>
    ''' Right edge of the main symbol before any supplement. paintBarcode sets it from xpos when an
    ''' encoder leaves it at 0.
    ''' </summary>
    Private xEndCode As Integer
    Private xstartSup As Integer
    Private xEndSup As Integer
    ''' <summary>
    ''' Y offset of supplement bars computed by paintSup2/paintSup5; paintBarcode uses it to place
    ''' the supplement text.
    ''' </summary>
    Private supTop As Integer

    ''' <summary>
    ''' When non-empty, replaces the digits taken from the code as the supplement content in
    ''' paintSup2 and paintSup5.
    ''' </summary>
    Private cSupplement As String
    Private guardBars As Boolean
    ''' <summary>
    ''' Extra pixels added to each drawn line by paintBlack. It is nonzero only for the duration of
    ''' a paintGuardBars call.
    ''' </summary>
    Private cHeightAdd As Integer
    Private guardExtraHeight As Integer
    ''' <summary>
    ''' Holds "0" or "1" as text. paintCodeUPCE compares it with 1 to pick the parity table.
    ''' </summary>
    Private cUPCESystem As String
    ''' <summary>
    ''' Codabar start and stop keys. They must be keys of encCodabar, and both also count in the
    ''' Codabar check sum.
    ''' </summary>
    Private cstartChar As String
    Private cstopChar As String

    Private showSup2 As Boolean
    Private showSup5 As Boolean

    ''' <summary>
    ''' Chosen Code 128 set. paintCodeEAN128 overwrites it with code128C, so after an EAN-128 paint
    ''' BarCode128Set reports set C.
    ''' </summary>
    Private CodeSet As tCode128Type

    ''' <summary>
    ''' Narrow element width in pixels; every width in paintCodesLens scales with it.
    ''' </summary>
    Private moduleWidth As Integer
    Private wideFactor As Integer
    ''' <summary>
    ''' Gap between Code 39 characters in modules; paintCode39 and paintCode39Ext use at least 1
    ''' pixel even when this is 0.
    ''' </summary>
    Private intraspace As Integer
    Private barHeightSize As Double
    ''' <summary>
    ''' Estimated symbol width from paintCodesLens; it only feeds the derived bar height.
    ''' </summary>
    Private codeLength As Integer
    Private supSeparation As Integer
    Private supHeight As Integer

    'Symbol tables
    Private enc25() As String '2 of 5 codes
    Private encMSI() As String 'MSI codes
    Private enc93() As String 'Code 93 codes
    Private encPostNet() As String 'Postnet codes
    ''' <summary>
    ''' One module-width pattern per symbol value, indexed directly by the value found in Code128A,
    ''' Code128B or Code128C.
    ''' </summary>
    Private code128Bars() As String 'Code 128 bar patterns
    ''' <summary>
    ''' Single-entry tables whose position is the Code 128 symbol value. Entries from "_95" up are
    ''' function tokens, the form translateFNC produces.
    ''' </summary>
    Private Code128A() As String 'Code 128 set A
    Private Code128B() As String 'Code 128 set B
    Private Code128C() As String 'Code 128 set C
    ''' <summary>
    ''' Parity strings indexed by a digit value rather than searched. Each letter tells which table
    ''' encodes the digit at that position.
    ''' </summary>
    Private ean13Parity() As String
    Private eanRight() As String
    Private eanEven() As String
    Private eanOdd() As String
    Private upceParity1() As String
    Private upceParity0() As String
    ''' <summary>
    ''' Indexed by character code 0 to 127. Each entry is the one or two base characters (three text
    ''' characters for a Code 93 shift key plus letter) that replace that character.
    ''' </summary>
    Private ext93() As String 'Extended code 93 chars
    Private ext39() As String 'Extended code 39 chars
    Private upcRight() As String
    Private upcLeft() As String
    Private enc39() As String 'Code 39 codes
    Private encCodabar() As String 'Codabar codes
    Private enc11() As String 'Code 11 codes
    Private supOdd() As String
    Private supEven() As String
    Private sup5Parity() As String

    ''' <summary>
    ''' Number of pairs or entries each lookup scans. findPair scans count pairs, so the table must
    ''' hold 2 * count items.
    ''' </summary>
    Private count39 As Integer
    Private count25 As Integer
    Private countMSI As Integer
    Private count11 As Integer
    Private countCodabar As Integer
    Private count93 As Integer
    Private countUPCLeft As Integer
    Private nPostNet As Integer
    Private count128Bars As Integer
    Private count128A As Integer
    Private count128B As Integer
    Private count128C As Integer
    Private countEAN13Parity As Integer
    Private countEANRight As Integer
    Private countEANEven As Integer
    Private countEANOdd As Integer
    Private countParity1 As Integer
    Private countParity0 As Integer
    Private countSupOdd As Integer
    Private countSupEven As Integer
    Private countExt93 As Integer
    Private countExt39 As Integer
    Private countUPCRight As Integer
#End Region

    ''' <summary>
    ''' Values match the Code 128 start values 103, 104 and 105 minus 103, but the encoders test the
    ''' members instead of using the numbers.
    ''' </summary>
    Public Enum tCode128Type As Integer
        code128A = 0
        code128B = 1
        code128C = 2
    End Enum
    Public Enum tUPCESystem As Integer
        cSystem0 = 0
        cSystem1 = 1
    End Enum
    ''' <summary>
    ''' paintBarcode and paintCodesLens each branch on every one of these seventeen members.
    ''' </summary>
    Public Enum tbarType As Integer
        BAR39 = 0
        BAR39EXT = 1
        INTERLEAVED25 = 2
        CODE11 = 3
        CODABAR = 4
        MSI = 5
        UPCA = 6
        IND25 = 7
        MAT25 = 8
        CODE93 = 9
        EAN13 = 10
        EAN8 = 11
        UPCE = 12
        CODE128 = 13
        CODE93EXT = 14
        POSTNET = 15
        EAN128 = 16
    End Enum

    ''' <summary>
    ''' All tables and defaults are built in InitializeComponents, so a new control immediately
    ''' paints Code 39 of "123456789012".
    ''' </summary>
    Public Sub New()
        Call InitializeComponents()
    End Sub

    ''' <summary>
    ''' Searches only the even (key) slots and returns the pair number, boxed as Object, or -1 when
    ''' absent. For example, findPair(enc25, 10, "3") returns 3, and the pattern is enc25(7).
    ''' Callers that index with the result assume the key exists.
    ''' </summary>
    Private Function findPair(ByVal e As String(), ByVal f As Integer, ByVal code As String) As Object
        Dim j As Integer

        For j = 0 To f - 1
            If e(j * 2) = code Then
                Return j
            End If
        Next j
        Return -1
    End Function

    ''' <summary>
    ''' Linear search over single-entry tables. The result is both the position and, for the Code
    ''' 128 tables, the symbol value.
    ''' </summary>
    Private Function findIndex(ByVal e As String(), ByVal f As Integer, ByVal code As String) As Integer
        Dim j As Integer

        For j = 0 To f - 1
            If e(j) = code Then
                Return j
            End If
        Next j
        Return -1
    End Function

    ''' <summary>
    ''' Returns the first position at or after init holding a character below space, or 9999 when
    ''' there is none. With findLowerCase also returning 9999, a "control before lowercase" test is
    ''' False when neither occurs.
    ''' </summary>
    Private Function findControlChar(ByVal e As String, ByVal init As Integer) As Integer
        Dim i As Integer

        For i = init To Len(e) - 1
            If subStr(e, i, 1) < " " Then
                Return i
            End If
        Next i
        Return 9999
    End Function

    ''' <summary>
    ''' Weights the rightmost digit by 3 and alternates leftward. Example "03600029145": the digits
    ''' weighted 3 sum to 14 and the others to 16, 14*3+16 = 58, 58 mod 10 = 8, so the result is
    ''' "2".
    ''' </summary>
    Private Function eanChecksum(ByVal e As String) As String
        'MOD 10 checksum for UPC/EAN codes
        Dim i, j As Integer
        Dim even As Boolean = True
        Dim sum As Integer = 0
        Dim sum2 As Integer = 0
        For j = Len(e) - 1 To 0 Step -1
            If even Then
                sum = sum + Asc(subStr(e, j, 1)) - Asc("0")
            Else
                sum2 = sum2 + Asc(subStr(e, j, 1)) - Asc("0")
            End If

            even = Not even

        Next
        sum2 = sum * 3 + sum2
        i = sum2 Mod 10

        If i <> 0 Then
            ' A remainder of 0 stays 0 instead of becoming 10, keeping the result one digit.
            i = 10 - i
        End If

        eanChecksum = "" & i

    End Function

    Public Sub InitializeComponents()
        Me.Size = New Size(200, 200)
        paintSubWhite = False
        paintBlackFlag = False

        enc39 = Split("0ünnnwwnwnnü1üwnnwnnnnwü2ünnwwnnnnwü3üwnwwnnnnnü4ünnnwwnnnwü5üwnnwwnnnnü6ünnwwwnnnnü7ünnnwnnwnwü8üwnnwnnwnnü9ünnwwnnwnnüAüwnnnnwnnwüBünnwnnwnnwüCüwnwnnwnnnüDünnnnwwnnwüEüwnnnwwnnnüFünnwnwwnnnüGünnnnnwwnwüHüwnnnnwwnnüIünnwnnwwnnüJünnnnwwwnnüKüwnnnnnnwwüLünnwnnnnwwüMüwnwnnnnwnüNünnnnwnnwwüOüwnnnwnnwnüPünnwnwnnwnüQünnnnnnwwwüRüwnnnnnwwnüSünnwnnnwwnüTünnnnwnwwnüUüwwnnnnnnwüVünwwnnnnnwüWüwwwnnnnnnüXünwnnwnnnwüYüwwnnwnnnnüZünwwnwnnnnü-ünwnnnnwnwü.üwwnnnnwnnü ünwwnnnwnnü$ünwnwnwnnnü/ünwnwnnnwnü+ünwnnnwnwnü%ünnnwnwnwnü*ünwnnwnwnn", "ü")
        count39 = 44

        enc25 = Split("0ünnwwnü1üwnnnwü2ünwnnwü3üwwnnnü4ünnwnwü5üwnwnnü6ünwwnnü7ünnnwwü8üwnnwnü9ünwnwn", "ü")
        count25 = 10

        encMSI = Split("0ünwnwnwnwü1ünwnwnwwnü2ünwnwwnnwü3ünwnwwnwnü4ünwwnnwnwü5ünwwnnwwnü6ünwwnwnnwü7ünwwnwnwnü8üwnnwnwnwü9üwnnwnwwn", "ü")
        countMSI = 10

        enc11 = Split("0ünnnnwü1üwnnnwü2ünwnnwü3üwwnnnü4ünnwnwü5üwnwnnü6ünwwnnü7ünnnwwü8üwnnwnü9üwnnnnü-ünnwnn", "ü")
        count11 = 11

        encCodabar = Split("0ünnnnnwwü1ünnnnwwnü2ünnnwnnwü3üwwnnnnnü4ünnwnnwnü5üwnnnnwnü6ünwnnnnwü7ünwnnwnnü8ünwwnnnnü9üwnnwnnnü-ünnnwwnnü$ünnwwnnnü:üwnnnwnwü/üwnwnnnwü.üwnwnwnnü+ünnwnwnwüAünnwwnwnüBünwnwnnwüCünnnwnwwüDünnnwwwn", "ü")
        countCodabar = 20

        enc93 = Split("0ü131112ü1ü111213ü2ü111312ü3ü111411ü4ü121113ü5ü121212ü6ü121311ü7ü111114ü8ü131211ü9ü141111üAü211113üBü211212üCü211311üDü221112üEü221211üFü231111üGü112113üHü112212üIü112311üJü122112üKü132111üLü111123üMü111222üNü111321üOü121122üPü131121üQü212112üRü212211üSü211122üTü211221üUü221121üVü222111üWü112122üXü112221üYü122121üZü123111ü-ü121131ü.ü311112ü ü311211ü$ü321111ü/ü112131ü+ü113121ü%ü211131ü_1ü121221ü_2ü312111ü_3ü311121ü_4ü122211", "ü")
        count93 = 47

        upcLeft = Split("0ü3211ü1ü2221ü2ü2122ü3ü1411ü4ü1132ü5ü1231ü6ü1114ü7ü1312ü8ü1213ü9ü3112", "ü")
        countUPCLeft = 10

        upcRight = Split("0ü3211ü1ü2221ü2ü2122ü3ü1411ü4ü1132ü5ü1231ü6ü1114ü7ü1312ü8ü1213ü9ü3112", "ü")
        countUPCRight = 10

        supOdd = Split("0ü3211ü1ü2221ü2ü2122ü3ü1411ü4ü1132ü5ü1231ü6ü1114ü7ü1312ü8ü1213ü9ü3112", "ü")
        countSupOdd = 10

        supEven = Split("0ü1123ü1ü1222ü2ü2212ü3ü1141ü4ü2311ü5ü1321ü6ü4111ü7ü2131ü8ü3121ü9ü2113", "ü")
        countSupEven = 10

        ext39 = Split("%Uü$Aü$Bü$Cü$Dü$Eü$Fü$Gü$Hü$Iü$Jü$Kü$Lü$Mü$Nü$Oü$Pü$Qü$Rü$Sü$Tü$Uü$Vü$Wü$Xü$Yü$Zü%Aü%Bü%Cü%Dü%Eü ü/Aü/Bü/Cü/Dü/Eü/Fü/Gü/Hü/Iü/Jü/Kü/Lü-ü.ü/Oü0ü1ü2ü3ü4ü5ü6ü7ü8ü9ü/Zü%Fü%Gü%Hü%Iü%Jü%VüAüBüCüDüEüFüGüHüIüJüKüLüMüNüOüPüQüRüSüTüUüVüWüXüYüZü%Kü%Lü%Mü%Nü%Oü%Wü+Aü+Bü+Cü+Dü+Eü+Fü+Gü+Hü+Iü+Jü+Kü+Lü+Mü+Nü+Oü+Pü+Qü+Rü+Sü+Tü+Uü+Vü+Wü+Xü+Yü+Zü%Pü%Qü%Rü%Sü%T", "ü")
        countExt39 = 128

        ext93 = Split("_2Uü_1Aü_1Bü_1Cü_1Dü_1Eü_1Fü_1Gü_1Hü_1Iü_1Jü_1Kü_1Lü_1Mü_1Nü_1Oü_1Pü_1Qü_1Rü_1Sü_1Tü_1Uü_1Vü_1Wü_1Xü_1Yü_1Zü_2Aü_2Bü_2Cü_2Dü_2Eü ü_3Aü_3Bü_3Cü_3Dü_3Eü_3Fü_3Gü_3Hü_3Iü_3Jü_3Kü_3Lü-ü.ü_3Oü0ü1ü2ü3ü4ü5ü6ü7ü8ü9ü_3Zü_2Fü_2Gü_2Hü_2Iü_2Jü_2VüAüBüCüDüEüFüGüHüIüJüKüLüMüNüOüPüQüRüSüTüUüVüWüXüYüZü_2Kü_2Lü_2Mü_2Nü_2Oü_2Wü_4Aü_4Bü_4Cü_4Dü_4Eü_4Fü_4Gü_4Hü_4Iü_4Jü_4Kü_4Lü_4Mü_4Nü_4Oü_4Pü_4Qü_4Rü_4Sü_4Tü_4Uü_4Vü_4Wü_4Xü_4Yü_4Zü_2Pü_2Qü_2Rü_2Sü_2T", "ü")
        countExt93 = 128

        upceParity0 = Split("EEEOOOüEEOEOOüEEOOEOüEEOOOEüEOEEOOüEOOEEOüEOOOEEüEOEOEOüEOEOOEüEOOEOE", "ü")
        countParity0 = 10

        upceParity1 = Split("OOOEEEüOOEOEEüOOEEOEüOOEEEOüOEOOEEüOEEOOEüOEEEOOüOEOEOEüOEOEEOüOEEOEO", "ü")
        countParity1 = 10

        eanOdd = Split("0ü3211ü1ü2221ü2ü2122ü3ü1411ü4ü1132ü5ü1231ü6ü1114ü7ü1312ü8ü1213ü9ü3112", "ü")
        countEANOdd = 10

        eanEven = Split("0ü1123ü1ü1222ü2ü2212ü3ü1141ü4ü2311ü5ü1321ü6ü4111ü7ü2131ü8ü3121ü9ü2113", "ü")
        countEANEven = 10

        eanRight = Split("0ü3211ü1ü2221ü2ü2122ü3ü1411ü4ü1132ü5ü1231ü6ü1114ü7ü1312ü8ü1213ü9ü3112", "ü")
        countEANRight = 10

        ean13Parity = Split("AAAAAüABABBüABBABüABBBAüBAABBüBBAABüBBBAAüBABABüBABBAüBBABA", "ü")
        countEAN13Parity = 10

        sup5Parity = Split("EEOOOüEOEOOüEOOEOüEOOOEüOEEOOüOOEEOüOOOEEüOEOEOüOEOOEüOOEOE", "ü")

        'Code 128 tables
        code128Bars = Split("212222ü222122ü222221ü121223ü121322ü131222ü122213ü122312ü132212ü221213ü221312ü231212ü112232ü122132ü122231ü113222ü123122ü123221ü223211ü221132ü221231ü213212ü223112ü312131ü311222ü321122ü321221ü312212ü322112ü322211ü212123ü212321ü232121ü111323ü131123ü131321ü112313ü132113ü132311ü211313ü231113ü231311ü112133ü112331ü132131ü113123ü113321ü133121ü313121ü211331ü231131ü213113ü213311ü213131ü311123ü311321ü331121ü312113ü312311ü332111ü314111ü221411ü431111ü111224ü111422ü121124ü121421ü141122ü141221ü112214ü112412ü122114ü122411ü142112ü142211ü241211ü221114ü413111ü241112ü134111ü111242ü121142ü121241ü114212ü124112ü124211ü411212ü421112ü421211ü212141ü214121ü412121ü111143ü111341ü131141ü114113ü114311ü411113ü411311ü113141ü114131ü311141ü411131", "ü")
        count128Bars = 103

        Code128A = Split(" ü!ü""ü#ü$ü%ü&ü'ü(ü)ü*ü+ü,ü-ü.ü/ü0ü1ü2ü3ü4ü5ü6ü7ü8ü9ü:ü;ü<ü=ü>ü?ü@üAüBüCüDüEüFüGüHüIüJüKüLüMüNüOüPüQüRüSüTüUüVüWüXüYüZü[ü\ü]ü^ü_ü" & _
                         Chr(0) & "ü" & Chr(1) & "ü" & Chr(2) & "ü" & Chr(3) & "ü" & Chr(4) & "ü" & Chr(5) & "ü" & Chr(6) & "ü" & Chr(7) & "ü" & _
                         Chr(8) & "ü" & Chr(9) & "ü" & Chr(10) & "ü" & Chr(11) & "ü" & Chr(12) & "ü" & Chr(13) & "ü" & Chr(14) & "ü" & Chr(15) & "ü" & _
                         Chr(16) & "ü" & Chr(17) & "ü" & Chr(18) & "ü" & Chr(19) & "ü" & Chr(20) & "ü" & Chr(21) & "ü" & Chr(22) & "ü" & Chr(23) & "ü" & _
                         Chr(24) & "ü" & Chr(25) & "ü" & Chr(26) & "ü" & Chr(27) & "ü" & Chr(28) & "ü" & Chr(29) & "ü" & Chr(30) & "ü" & Chr(31) & "ü" & _
                         "_96ü_97ü_98ü_99ü_100ü_101ü_102", "ü")
        count128A = 103

        Code128B = Split(" ü!ü""ü#ü$ü%ü&ü'ü(ü)ü*ü+ü,ü-ü.ü/ü0ü1ü2ü3ü4ü5ü6ü7ü8ü9ü:ü;ü<ü=ü>ü?ü@üAüBüCüDüEüFüGüHüIüJüKüLüMüNüOüPüQüRüSüTüUüVüWüXüYüZü[ü\ü]ü^ü_ü`üaübücüdüeüfügühüiüjükülümünüoüpüqürüsütüuüvüwüxüyüzü{ü|ü}ü~ü_95ü_96ü_97ü_98ü_99ü_100ü_101ü_102", "ü")
        count128B = 103

        Code128C = Split("00ü01ü02ü03ü04ü05ü06ü07ü08ü09ü10ü11ü12ü13ü14ü15ü16ü17ü18ü19ü20ü21ü22ü23ü24ü25ü26ü27ü28ü29ü30ü31ü32ü33ü34ü35ü36ü37ü38ü39ü40ü41ü42ü43ü44ü45ü46ü47ü48ü49ü50ü51ü52ü53ü54ü55ü56ü57ü58ü59ü60ü61ü62ü63ü64ü65ü66ü67ü68ü69ü70ü71ü72ü73ü74ü75ü76ü77ü78ü79ü80ü81ü82ü83ü84ü85ü86ü87ü88ü89ü90ü91ü92ü93ü94ü95ü96ü97ü98ü99ü_100ü_101ü_102", "ü")
        count128C = 103

        encPostNet = Split("0ü11000ü1ü00011ü2ü00101ü3ü00110ü4ü01001ü5ü01010ü6ü01100ü7ü10001ü8ü10010ü9ü10100", "ü")
        nPostNet = 10


        'Default values
        '--------------------------------------------
        firstPaint = True
        paintRefresh = False
        narrowBar = 1

        xpos = 0
        ypos = 0

        leftMargin = 10
        topMargin = 10

        myBarType = tbarType.BAR39

        tallBarHeight = 20
        shortBarHeight = 10

        guardBars = True
        cUPCESystem = "1"
        cstartChar = "A"
        cstopChar = "B"

        showSup2 = False
        showSup5 = False

        CodeSet = tCode128Type.code128B
        checksumAdd = True
        moduleWidth = 1
        wideFactor = 2
        intraspace = 1
        barHeightSize = 0.45
        codeLength = 0
        supSeparation = 10
        supHeight = 1
        guardExtraHeight = 10

        Randomize()

        wText = "123456789012"

        showBarText = True
    End Sub

    ''' <summary>
    ''' Draws w adjacent one-pixel vertical lines when paint is True, but always advances xpos by w,
    ''' so spaces cost width without drawing. For example, w = 2 at xpos 10 draws x = 10 and 11 and
    ''' leaves xpos at 12.
    ''' </summary>
    Private Sub paintBlack(ByVal g As Graphics, ByVal w As Integer, ByVal paint As Boolean, ByVal top As Integer)
        Dim myPen As Pen
        Dim startPt, endpt As PointF
        Dim i As Integer

        If paint Then
            myPen = New Pen(mbarColor, 1)
            For i = 0 To w - 1
                startPt = New PointF(xpos + i, top)
                ' Both end points are inclusive, so "- 1" keeps each line exactly barHeightPixels
                ' + cHeightAdd pixels tall.
                endpt = New PointF(xpos + i, top + barHeightPixels - 1 + cHeightAdd)
                g.DrawLine(myPen, startPt, endpt)
            Next
            myPen.Dispose()
        End If

        xpos += w

    End Sub

    Public Sub setSize(ByVal w As Integer, ByVal h As Integer)
        Me.Height = h
        Me.Width = w
    End Sub

    ''' <summary>
    ''' Renders into a bitmap the size of the control and writes it in the format named by fformat.
    ''' Only the exact texts "JPEG", "GIF" and "PNG" save anything. The return value stays 0 on
    ''' success and is Err.Number when any step after the bitmap is created fails.
    ''' </summary>
    Public Function saveToFile(ByVal filename As String, ByVal fformat As String) As Integer
        Dim bmpGraphics As Graphics
        Dim bmp As Bitmap
        bmp = New Bitmap(Me.Size.Width, Me.Size.Height)

        bmpGraphics = Graphics.FromImage(bmp)
        On Error GoTo oops
        ' Setting paintRefresh before painting makes the file image always carry the "Demo" label;
        ' it is cleared again once the save succeeds.
        firstPaint = False
        paintRefresh = True

        Me.paintBarcode(bmpGraphics)
        If fformat = "JPEG" Then bmp.Save(filename, ImageFormat.Jpeg)
        If fformat = "GIF" Then bmp.Save(filename, ImageFormat.Gif)
        If fformat = "PNG" Then bmp.Save(filename, ImageFormat.Png)
        paintRefresh = False
        bmpGraphics.Dispose()
        bmp.Dispose()
OOPSend:
        Exit Function
oops:
        saveToFile = Err.Number
        bmpGraphics.Dispose()
        bmp.Dispose()

        ' Resume clears the error state and jumps to the common exit, so the function returns the
        ' stored error number.
        Resume OOPSend

    End Function

    ''' <summary>
    ''' Treats each character of e as one PostNet bar. "1" draws a tall bar from top; "0" draws a
    ''' short bar pushed down by the height difference so both share a baseline. Every character,
    ''' even an unknown one, moves the cursor by narrowBar + wideBar, for example 3 pixels with the
    ''' defaults.
    ''' </summary>
    Private Sub paintPostNetBars(ByVal g As Graphics, ByVal e As String, ByVal top As Integer)
        Dim i As Integer
        Dim c As String
        Dim barBrush As New SolidBrush(mbarColor)
        For i = 1 To Len(e)
            c = subStr(e, i - 1, 1)
            If c = "0" Then
                g.FillRectangle(barBrush, xpos, top + (tallBarHeight - shortBarHeight), narrowBar, shortBarHeight)
            End If
            If c = "1" Then
                g.FillRectangle(barBrush, xpos, top, narrowBar, tallBarHeight)
            End If

            xpos += narrowBar
            xpos += wideBar
        Next
        barBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a tall frame bar, each digit's five-bar pattern, an optional check digit and a closing
    ''' frame bar. The check is the complement to a multiple of 10 of the digit sum. For "12345" the
    ''' sum is 15, the remainder 5, and the check 5.
    ''' </summary>
    Private Sub paintPostNet(ByVal g As Graphics)
        Dim temp As String
        Dim check As Integer
        Dim txt As String
        Dim i As Integer
        Dim j As Integer = 0
        Dim sum As Integer = 0
        txt = wText

        ' Frame bar
        paintPostNetBars(g, "1", ypos)

        For i = Len(wText) - 1 To 0 Step -1
            temp = subStr(wText, i, 1)
            ' Relies on encPostNet listing the keys "0" to "9" in order, so the pair number equals
            ' the digit's value.
            sum = sum + findPair(encPostNet, nPostNet, temp)
        Next i
        check = sum Mod 10
        If check <> 0 Then
            check = 10 - check
        End If
        If checksumAdd Then
            txt &= check
        End If

        For i = 0 To Len(txt) - 1
            temp = subStr(txt, i, 1)
            j = findPair(encPostNet, nPostNet, temp)
            paintPostNetBars(g, encPostNet(j * 2 + 1), ypos)
        Next i

        ' Frame bar
        paintPostNetBars(g, "1", ypos)
    End Sub

    ''' <summary>
    ''' Encodes digits in pairs, the first digit of a pair as bars and the second as the following
    ''' spaces. A leading "0" is added when needed so the digit count, including any check digit, is
    ''' even. Example "1234" with a checksum: txt becomes "01234", the weighted sum is 6*3+4 = 22,
    ''' the check is 8, and "012348" is drawn as three pairs.
    ''' </summary>
    Private Sub paintInterleaved(ByVal g As Graphics)
        Dim c1, c2 As String
        Dim check As Integer
        Dim txt As String
        Dim odd As Boolean
        Dim i, k As Integer
        Dim j1 As Integer = 0
        Dim j2 As Integer = 0
        c1 = ""
        c2 = ""
        txt = wText

        ' Start character
        paintBars(g, "bwbw", "nnnn")

        ' With a check digit an even input would give an odd total, and without one an odd input
        ' is odd; both cases get the pad.
        If Len(wText) Mod 2 = 0 And checksumAdd Then
            txt = "0" & wText
        End If
        If Len(wText) Mod 2 = 1 And Not checksumAdd Then
            txt = "0" & wText
        End If

        Dim sumOdd As Integer = 0
        Dim sumEven As Integer = 0
        odd = True
        ' Walks from the rightmost digit, weighting it and every second digit leftward by 3, the
        ' same scheme as eanChecksum.
        For i = Len(txt) - 1 To 0 Step -1
            c1 = subStr(txt, i, 1)
            If odd Then
                sumOdd = sumOdd + findPair(enc25, count25, c1)
            Else
                sumEven = sumEven + findPair(enc25, count25, c1)
            End If
            odd = Not odd
        Next
        check = sumOdd * 3 + sumEven
        check = check Mod 10
        If check <> 0 Then
            check = 10 - check
        End If
        If checksumAdd Then
            txt &= check
        End If

        ' Pairs of digits: bars from the first, spaces from the second
        For i = 0 To Len(txt) - 1 Step 2
            c1 = subStr(txt, i, 1)
            c2 = subStr(txt, i + 1, 1)
            j1 = findPair(enc25, count25, c1)
            j2 = findPair(enc25, count25, c2)
            ' Each enc25 pattern has five n/w letters, and alternating bar and space draws one
            ' element of each digit per step.
            For k = 0 To 4
                paintBars(g, "b", subStr(enc25(j1 * 2 + 1), k, 1))
                paintBars(g, "w", subStr(enc25(j2 * 2 + 1), k, 1))
            Next
        Next

        ' Stop character
        paintBars(g, "bwb", "wnn")
        ' The text shown under the symbol includes the padding zero and the check digit.
        sText = txt
    End Sub

    ''' <summary>
    ''' Each digit's five n/w letters become bars, each followed by a wide space, so only the bars
    ''' carry information. The check digit uses the same 3/1 weighting as paintInterleaved.
    ''' </summary>
    Private Sub paintIndustrial(ByVal g As Graphics)
        Dim c As String
        Dim check As Integer
        Dim txt As String
        Dim odd As Boolean
        Dim i, k As Integer
        Dim j As Integer = 0
        txt = wText

        ' Start character
        paintBars(g, "bwbwbw", "wwwwnw")

        Dim sumOdd As Integer = 0
        Dim sumEven As Integer = 0
        odd = True
        For i = Len(txt) - 1 To 0 Step -1
            c = subStr(txt, i, 1)
            If odd Then
                ' For a digit the boxed pair number prints as that digit, so Asc of it minus
                ' Asc("0") gives back the digit's value.
                sumOdd = sumOdd + Asc(findPair(enc25, count25, c)) - Asc("0")
            Else
                sumEven = sumEven + Asc(findPair(enc25, count25, c)) - Asc("0")
            End If
            odd = Not odd
        Next
        check = sumOdd * 3 + sumEven
        check = check Mod 10
        If check <> 0 Then
            check = 10 - check
        End If
        If checksumAdd Then
            txt &= check
        End If

        For i = 0 To Len(txt) - 1
            c = subStr(txt, i, 1)
            j = findPair(enc25, count25, c)
            ' Characters that are not digits are skipped while drawing, so they leave no gap.
            If j >= 0 Then
                For k = 0 To Len(enc25(j * 2 + 1)) - 1
                    paintBars(g, "b", subStr(enc25(j * 2 + 1), k, 1))
                    paintBars(g, "w", "w")
                Next
            End If
        Next

        ' Stop character
        paintBars(g, "bwbwb", "wwnww")
    End Sub

    ''' <summary>
    ''' Appends the check digit to wText itself when exactly 11 digits are given. It then draws the
    ''' start guard, six digits with the space-first form, the center guard, the remaining digits
    ''' with the bar-first form, and the end guard. Guard bars come out longer through
    ''' paintGuardBars.
    ''' </summary>
    Private Sub paintCodeUPCA(ByVal g As Graphics)
        Dim c As String
        Dim i As Integer
        Dim j As Integer = 0

        If Len(wText) = 11 And checksumAdd Then
            wText &= eanChecksum(wText)
        End If

        paintGuardBars(g, "bwb", "nnn", 0)
        xstartLeft = xpos
        For i = 0 To Len(wText) - 1
            c = subStr(wText, i, 1)
            j = -1
            If i <= 5 Then
                j = findPair(upcLeft, countUPCLeft, c)
                ' upcLeft and upcRight hold the same widths; starting with a space on the left and
                ' a bar on the right produces the two mirrored forms.
                paintBars(g, "wbwb", upcLeft(j * 2 + 1))
            Else
                j = findPair(upcRight, countUPCRight, c)
                paintBars(g, "bwbw", upcRight(j * 2 + 1))
            End If

            ' Recording positions around the center guard lets paintBarcode center each five-digit
            ' group under its own half.
            If i = 5 Then
                xendLeft = xpos
                paintGuardBars(g, "wbwbw", "nnnnn", 0)
                xstartRight = xpos
            End If
        Next
        xEndRight = xpos
        paintGuardBars(g, "bwb", "nnn", 0)
        xEndCode = xpos

        ' The supplement follows the end guard after BarSupSeparation pixels; it takes digits from
        ' the code unless BarSupplement is set.
        If showSup2 Then
            paintSup2(g, subStr(wText, 1, 2))
        ElseIf showSup5 Then
            paintSup5(g, subStr(wText, 1, 5))
        End If
    End Sub

    ''' <summary>
    ''' The first digit is never drawn as bars; it selects an ean13Parity row instead. Digit 1
    ''' always uses the odd table, and digits 2 to 6 follow the row's letters. For example, a first
    ''' digit 4 gives "BAABB", so digit 2 uses the even table, digits 3 and 4 the odd table, and
    ''' digits 5 and 6 the even table.
    ''' </summary>
    Private Sub paintCodeEAN13(ByVal g As Graphics)
        Dim c As String
        Dim i As Integer
        Dim table As String()
        Dim j As Integer = 0
        Dim parity As String

        If Len(wText) = 12 And checksumAdd Then
            wText &= eanChecksum(wText)
        End If
        ' With fewer than 13 digits nothing is drawn, and paintBarcode later takes xEndCode from
        ' the unmoved cursor.
        If Len(wText) < 13 Then
            Exit Sub
        End If

        paintGuardBars(g, "bwb", "nnn", 0)
        xstartLeft = xpos

        ' The first digit selects the parity of the left half
        parity = ean13Parity(CInt(Val(subStr(wText, 0, 1))))
        j = findPair(eanOdd, countEANOdd, subStr(wText, 1, 1))
        paintBars(g, "wbwb", eanOdd(j * 2 + 1))

        For i = 2 To 11
            c = subStr(wText, i, 1)
            j = -1
            If i <= 6 Then
                table = eanOdd
                If subStr(parity, i - 2, 1) = "B" Then
                    table = eanEven
                End If
                ' The odd and even tables both have ten pairs, so the even-table count serves
                ' either choice.
                j = findPair(table, countEANEven, c)
                paintBars(g, "wbwb", table(j * 2 + 1))
            Else
                j = findPair(eanRight, countEANRight, c)
                paintBars(g, "bwbw", eanRight(j * 2 + 1))
            End If

            If i = 6 Then
                xendLeft = xpos
                paintGuardBars(g, "wbwbw", "nnnnn", 0)
                xstartRight = xpos
            End If
        Next
        ' The last digit (the check digit when appended) is drawn after the loop as the sixth
        ' digit of the right half.
        j = findPair(eanRight, countEANRight, subStr(wText, 12, 1))
        paintBars(g, "bwbw", eanRight(j * 2 + 1))

        xEndRight = xpos
        paintGuardBars(g, "bwb", "nnn", 0)
        xEndCode = xpos

        If showSup2 Then
            paintSup2(g, subStr(wText, 2, 2))
        ElseIf showSup5 Then
            paintSup5(g, subStr(wText, 2, 5))
        End If
    End Sub

    ''' <summary>
    ''' Encodes the whole value in the single set chosen by BarCode128Set. The check starts at the
    ''' start value (103, 104 or 105) and adds each symbol value times its position, then takes the
    ''' total mod 103. Set B "AB": 104 + 33*1 + 34*2 = 205, and 205 mod 103 = 102 selects
    ''' code128Bars(102).
    ''' </summary>
    Private Sub paintCode128(ByVal g As Graphics)
        Dim c As String
        Dim check, i As Integer
        Dim j As Integer = 0
        check = 0
        Dim pair As String
        Dim table As String() = Code128A
        If CodeSet = tCode128Type.code128B Then
            table = Code128B
        End If
        Dim sum As Integer = 103
        If CodeSet = tCode128Type.code128B Then
            table = Code128B
            sum = 104
        End If
        If CodeSet = tCode128Type.code128C Then
            table = Code128C
            sum = 105
        End If

        ' Start character
        If CodeSet = tCode128Type.code128B Then
            paintBars(g, "bwbwbw", "211214")
        End If
        If CodeSet = tCode128Type.code128C Then
            paintBars(g, "bwbwbw", "211232")
        End If
        If Not (CodeSet = tCode128Type.code128B) And Not (CodeSet = tCode128Type.code128C) Then
            paintBars(g, "bwbwbw", "211412")
        End If

        Dim weight As Integer = 1
        Dim tableCount As Integer
        For i = 0 To Len(wText) - 1
            c = subStr(wText, i, 1)
            ' Set C consumes two digits per symbol by advancing i inside the loop; the For step
            ' then moves past the pair.
            If CodeSet = tCode128Type.code128C Then
                pair = c
                i = i + 1
                If i < Len(wText) Then
                    pair = pair + subStr(wText, i, 1)
                Else
                    ' Odd number of digits: last one goes in set B
                    j = findIndex(Code128C, count128C, "_100")
                    sum = sum + j * weight
                    weight += 1
                    paintBars(g, "bwbwbw", code128Bars(j))
                    ' A lone digit d becomes the text of d + 16, for example "7" becomes "23". Its
                    ' set B value equals d + 16, so looking that text up in Code128C yields the
                    ' same symbol after the code-B switch.
                    pair = "" & (Val(pair) + 16)
                End If
                j = findIndex(Code128C, count128C, pair)
                If j >= 0 Then
                    paintBars(g, "bwbwbw", code128Bars(j))
                    sum = sum + j * weight
                End If
            Else
                tableCount = count128A
                If CodeSet = tCode128Type.code128B Then
                    tableCount = count128B
                End If
                j = findIndex(table, tableCount, c)
                ' Characters missing from the chosen set are skipped but still consume a weight,
                ' because weight is incremented after the If.
                If j >= 0 Then
                    paintBars(g, "bwbwbw", code128Bars(j))
                    sum = sum + j * weight
                End If
            End If
            weight += 1
        Next

        If checksumAdd Then
            check = sum Mod count128Bars
            paintBars(g, "bwbwbw", code128Bars(check))
        End If

        ' Stop character
        paintBars(g, "bwbwbwb", "2331112")
    End Sub

    ''' <summary>
    ''' Returns the first position at or after init holding a through z, or 9999 when none,
    ''' mirroring findControlChar so the two positions can be compared.
    ''' </summary>
    Private Function findLowerCase(ByVal e As String, ByVal init As Integer) As Integer
        Dim i As Integer

        For i = init To Len(e) - 1
            If subStr(e, i, 1) >= "a" And subStr(e, i, 1) <= "z" Then
                Return i
            End If
        Next i
        Return 9999
    End Function

    ''' <summary>
    ''' Chooses set C when four digits start at init. Otherwise it chooses set A when a control
    ''' character appears before any lowercase letter, and set B in every other case. For "AB",
    ''' neither exists, both searches return 9999, and B is chosen.
    ''' </summary>
    Private Function selectCode128Set(ByVal e As String, ByVal init As Integer) As tCode128Type
        ' AndAlso stops the digit tests when fewer than four characters remain.
        If Len(e) >= init + 4 AndAlso (isDigitChar(subStr(e, init, 1)) And isDigitChar(subStr(e, init + 1, 1)) And isDigitChar(subStr(e, init + 2, 1)) And isDigitChar(subStr(e, init + 3, 1))) Then
            Return tCode128Type.code128C
        ElseIf findControlChar(e, init) < findLowerCase(e, init) Then
            Return tCode128Type.code128A
        Else
            Return tCode128Type.code128B
        End If
    End Function

    ''' <summary>
    ''' Maps five specific single characters to the function tokens "_96", "_97", "_100", "_101" and
    ''' "_102" so they can be found in the Code 128 tables. Any other input is returned unchanged.
    ''' </summary>
    Private Function translateFNC(ByVal e As String) As String
        Dim char102 As String = "" & Chr(202)
        Dim char97 As String = "" & Chr(197)
        Dim char96 As String = "" & Chr(196)
        Dim char101 As String = "" & Chr(201)
        Dim char100 As String = "" & Chr(200)
        If e = char102 Then
            e = "_102"
        End If
        If e = char101 Then
            e = "_101"
        End If
        If e = char100 Then
            e = "_100"
        End If
        If e = char97 Then
            e = "_97"
        End If
        If e = char96 Then
            e = "_96"
        End If
        Return e
    End Function

    ''' <summary>
    ''' Callers pass a single character; an empty string sorts before "0" and gives False.
    ''' </summary>
    Private Function isDigitChar(ByVal e As String) As Boolean
        Return e >= "0" And e <= "9"
    End Function

    ''' <summary>
    ''' Builds a Code 128 symbol that always starts in set C and is followed by the "_102" symbol
    ''' before the data. It then switches sets as the data demands. Two digits become one set C
    ''' symbol. A lone digit switches to B or A and uses the +16 trick. Four digits ahead switch
    ''' back to C with "_99". Characters missing from A or B trigger a shift or a set change. Every
    ''' emitted symbol, switch codes included, adds value times weight to the mod-103 check.
    ''' </summary>
    Private Sub paintCodeEAN128(ByVal g As Graphics)
        Dim c As String
        Dim check As Integer
        Dim currentSet As tCode128Type
        Dim done As Boolean
        Dim i As Integer
        Dim j As Integer = 0
        check = 0
        ' Forcing the field means the start-character branches below always pick the set C start,
        ' and later reads of BarCode128Set see C.
        CodeSet = tCode128Type.code128C
        Dim shiftCode As Integer
        Dim pair As String
        Dim table As String() = Code128A
        If CodeSet = tCode128Type.code128B Then
            table = Code128B
        End If
        Dim sum As Integer = 103
        If CodeSet = tCode128Type.code128B Then
            table = Code128B
            sum = 104
        End If
        If CodeSet = tCode128Type.code128C Then
            table = Code128C
            sum = 105
        End If

        ' Start character
        If CodeSet = tCode128Type.code128B Then
            paintBars(g, "bwbwbw", "211214")
        End If
        If CodeSet = tCode128Type.code128C Then
            paintBars(g, "bwbwbw", "211232")
        End If
        If Not (CodeSet = tCode128Type.code128B) And Not (CodeSet = tCode128Type.code128C) Then
            paintBars(g, "bwbwbw", "211412")
        End If

        currentSet = CodeSet
        Dim weight As Integer = 1
        Dim tableCount As Integer
        For i = 0 To Len(wText) - 1
            table = Code128A
            If currentSet = tCode128Type.code128B Then
                table = Code128B
            End If
            If currentSet = tCode128Type.code128C Then
                table = Code128C
            End If
            c = subStr(wText, i, 1)
            c = translateFNC(c)

            ' FNC1 after the start character
            If weight = 1 Then
                j = findIndex(Code128C, count128C, "_102")
                paintBars(g, "bwbwbw", code128Bars(j))
                sum = sum + j * weight
                weight += 1
            End If

            If currentSet = tCode128Type.code128C Then
                done = False
                pair = c
                ' Two digits in a row form one set C symbol, for example "12" becomes value 12. i
                ' is advanced so the second digit is not handled again.
                If i < Len(wText) - 1 AndAlso (isDigitChar(pair) And isDigitChar(subStr(wText, i + 1, 1))) Then
                    pair = pair & subStr(wText, i + 1, 1)
                    j = findIndex(Code128C, count128C, pair)
                    If j >= 0 Then
                        paintBars(g, "bwbwbw", code128Bars(j))
                        sum = sum + j * weight
                    End If
                    done = True
                    i = i + 1
                End If
                ' Non-digit tokens that exist in set C, such as a translated "_102", are drawn
                ' without leaving set C.
                If Not done And Not isDigitChar(pair) Then
                    j = findIndex(Code128C, count128C, c)
                    If j >= 0 Then
                        paintBars(g, "bwbwbw", code128Bars(j))
                        sum = sum + j * weight
                        done = True
                    End If
                End If
                If Not done And isDigitChar(pair) Then
                    ' Single digit: change to set A or B
                    currentSet = tCode128Type.code128B
                    ' The following text decides whether the lone digit switches to set A or set
                    ' B. For "123A", "12" is drawn in C, "3" switches to B with value 100, and
                    ' "19" is looked up, giving the set B symbol for "3".
                    If i < Len(wText) - 1 AndAlso findControlChar(wText, i + 1) < findLowerCase(wText, i + 1) Then
                        currentSet = tCode128Type.code128A
                    End If
                    j = findIndex(Code128C, count128C, "_100")
                    If currentSet = tCode128Type.code128A Then
                        j = findIndex(Code128C, count128C, "_101")
                    End If
                    sum = sum + j * weight
                    weight += 1
                    paintBars(g, "bwbwbw", code128Bars(j))
                    ' Same d + 16 mapping as in paintCode128: the digit's value in sets A and B is
                    ' its set C two-digit value plus 16.
                    c = CStr(Val(c) + 16)
                    j = findIndex(Code128C, count128C, c)
                    If j >= 0 Then
                        paintBars(g, "bwbwbw", code128Bars(j))
                        sum = sum + j * weight
                    End If
                    done = True
                End If
                ' Any other character leaves set C: the set is chosen again, its Code A or Code B
                ' character is drawn and i is stepped back, so the same character is handled in
                ' that set on the next pass.
                If Not done And Not isDigitChar(pair) Then
                    currentSet = selectCode128Set(wText, i)
                    j = findIndex(Code128C, count128C, IIf(currentSet = tCode128Type.code128A, "_101", "_100"))
                    paintBars(g, "bwbwbw", code128Bars(j))
                    sum = sum + j * weight
                    i = i - 1
                End If
            ElseIf selectCode128Set(wText, i) = tCode128Type.code128C Then
                currentSet = tCode128Type.code128C
                j = findIndex(Code128B, count128B, "_99")
                paintBars(g, "bwbwbw", code128Bars(j))
                sum = sum + j * weight
                i = i - 1
            Else
                tableCount = count128A
                If currentSet = tCode128Type.code128B Then
                    tableCount = count128B
                End If
                If currentSet = tCode128Type.code128C Then
                    tableCount = count128C
                End If
                j = findIndex(table, tableCount, c)
                ' A character missing from set A but present in set B causes either a
                ' one-character "_98" shift or a latch to B with "_100". The choice depends on
                ' whether a control character occurs before the next lowercase letter from i.
                If currentSet = tCode128Type.code128A And j = -1 AndAlso findIndex(Code128B, count128B, c) >= 0 Then
                    shiftCode = 0
                    If findControlChar(wText, i) < findLowerCase(wText, i) Then
                        shiftCode = findIndex(table, tableCount, "_98")
                    Else
                        shiftCode = findIndex(table, tableCount, "_100")
                        currentSet = tCode128Type.code128B
                    End If
                    paintBars(g, "bwbwbw", code128Bars(shiftCode))
                    sum = sum + shiftCode * weight
                    weight += 1
                    ' After the shift or latch, the character is looked up in set B whether or not
                    ' currentSet changed.
                    table = Code128B
                    tableCount = count128B
                End If
                j = findIndex(table, tableCount, c)
                ' The mirror case: in set B, a character found only in set A gets either the "_98"
                ' shift or a latch to A with "_101".
                If currentSet = tCode128Type.code128B And j = -1 AndAlso findIndex(Code128A, count128A, c) >= 0 Then
                    shiftCode = 0
                    If findControlChar(wText, i) > findLowerCase(wText, i) Then
                        shiftCode = findIndex(table, tableCount, "_98")
                    Else
                        shiftCode = findIndex(table, tableCount, "_101")
                        currentSet = tCode128Type.code128A
                    End If
                    paintBars(g, "bwbwbw", code128Bars(shiftCode))
                    sum = sum + shiftCode * weight
                    weight += 1
                    table = Code128A
                    tableCount = count128A
                End If
                j = findIndex(table, tableCount, c)
                If j >= 0 Then
                    paintBars(g, "bwbwbw", code128Bars(j))
                    sum = sum + j * weight
                End If
            End If
            weight += 1
        Next

        If checksumAdd Then
            check = sum Mod count128Bars
            paintBars(g, "bwbwbw", code128Bars(check))
        End If

        ' Stop character
        paintBars(g, "bwbwbwb", "2331112")
    End Sub

    ''' <summary>
    ''' Like paintCodeUPCA but with four odd-table digits on the left and four right-hand digits.
    ''' Example "1234567" gives 16*3 + 12 = 60, check 0, and "12345670" is drawn.
    ''' </summary>
    Private Sub paintCodeEAN8(ByVal g As Graphics)
        Dim c As String
        Dim i As Integer
        Dim j As Integer = 0

        If Len(wText) = 7 And checksumAdd Then
            wText &= eanChecksum(wText)
        End If
        ' Stopping here draws nothing; xEndCode then comes from the unmoved cursor in
        ' paintBarcode.
        If Len(wText) < 8 Then
            Exit Sub
        End If

        paintGuardBars(g, "bwb", "nnn", 0)
        xstartLeft = xpos
        For i = 0 To 7
            c = subStr(wText, i, 1)
            j = -1
            If i <= 3 Then
                j = findPair(eanOdd, countEANOdd, c)
                paintBars(g, "wbwb", eanOdd(j * 2 + 1))
            Else
                j = findPair(eanRight, countEANRight, c)
                paintBars(g, "bwbw", eanRight(j * 2 + 1))
            End If

            If i = 3 Then
                xendLeft = xpos
                paintGuardBars(g, "wbwbw", "nnnnn", 0)
                xstartRight = xpos
            End If
        Next
        xEndRight = xpos
        paintGuardBars(g, "bwb", "nnn", 0)
        xEndCode = xpos

        If showSup2 Then
            paintSup2(g, subStr(wText, 2, 2))
        ElseIf showSup5 Then
            paintSup5(g, subStr(wText, 2, 5))
        End If
    End Sub

    ''' <summary>
    ''' Compresses a 12-digit UPC-A value (the check is appended when 11 digits are given) into six
    ''' digits by zero suppression and draws them between a normal start guard and a six-element end
    ''' guard. The check digit selects the parity row from upceParity0 or upceParity1 by number
    ''' system. Example "012000003455": digits 3 to 5 are "000", so the six digits are "12" + "345"
    ''' + "0" = "123450", and the row is entry 5.
    ''' </summary>
    Private Sub paintCodeUPCE(ByVal g As Graphics)
        Dim c As String
        Dim check As Integer
        Dim upceText As String
        Dim i As Integer
        Dim j As Integer = 0
        Dim table As String()
        check = 0
        upceText = ""

        If Len(wText) = 11 And checksumAdd Then
            wText &= eanChecksum(wText)
        End If
        If Len(wText) < 12 Then
            Exit Sub
        End If

        ' The check digit is not drawn as bars; it only selects a parity pattern.
        check = CInt(Val(subStr(wText, 11, 1)))

        ' Zero suppression of the UPC-A value
        If subStr(wText, 3, 3) = "000" Or subStr(wText, 3, 3) = "100" Or subStr(wText, 3, 3) = "200" Then
            upceText = subStr(wText, 1, 2) & subStr(wText, 8, 3) & subStr(wText, 3, 1)
        End If
        If subStr(wText, 3, 3) = "300" Or subStr(wText, 3, 3) = "400" Or subStr(wText, 3, 3) = "500" Or subStr(wText, 3, 3) = "600" Or subStr(wText, 3, 3) = "700" Or subStr(wText, 3, 3) = "800" Or subStr(wText, 3, 3) = "900" Then
            upceText = subStr(wText, 1, 3) & subStr(wText, 9, 2) & "3"
        End If
        If subStr(wText, 4, 2) = "10" Or subStr(wText, 4, 2) = "20" Or subStr(wText, 4, 2) = "30" Or subStr(wText, 4, 2) = "40" Or subStr(wText, 4, 2) = "50" Or subStr(wText, 4, 2) = "60" Or subStr(wText, 4, 2) = "70" Or subStr(wText, 4, 2) = "80" Or subStr(wText, 4, 2) = "90" Then
            upceText = subStr(wText, 1, 4) & subStr(wText, 10, 1) & "4"
        End If
        If subStr(wText, 5, 1) <> "0" Then
            upceText = subStr(wText, 1, 5) & subStr(wText, 10, 1)
        End If
        sText = upceText

        paintGuardBars(g, "bwb", "nnn", 0)
        xstartLeft = xpos

        Dim parity As String = upceParity0(check)
        ' String "1" and the number 1 compare numerically here, so the stored text "1" picks the
        ' system 1 parities.
        If cUPCESystem = 1 Then
            parity = upceParity1(check)
        End If

        For i = 0 To Len(upceText) - 1
            c = subStr(upceText, i, 1)
            j = -1
            table = supOdd
            If subStr(parity, i, 1) = "E" Then
                table = supEven
            End If
            ' supOdd and supEven share the left-hand odd and even widths, and both hold ten pairs.
            j = findPair(table, countSupEven, c)
            paintBars(g, "wbwb", table(j * 2 + 1))
        Next
        xEndRight = xpos
        ' There is no center guard and no right half; the end guard's six elements close the
        ' symbol, and xstartRight is not updated.
        paintGuardBars(g, "wbwbwb", "nnnnnn", 0)
        xEndCode = xpos

        If showSup2 Then
            paintSup2(g, subStr(upceText, 0, 2))
        ElseIf showSup5 Then
            paintSup5(g, subStr(upceText, 0, 5))
        End If
    End Sub

    ''' <summary>
    ''' Draws a two-digit add-on after the main symbol. Its parity comes from the value mod 4: 0
    ''' gives OO, 1 gives OE, 2 gives EO and 3 gives EE. For "34", 34 mod 4 = 2 gives EO, so the
    ''' first digit uses the even table and the second the odd table. Any length other than 2 draws
    ''' nothing.
    ''' </summary>
    Public Sub paintSup2(ByVal g As Graphics, ByVal chars As String)
        If Len(cSupplement) > 0 Then
            chars = cSupplement
        End If
        ' Integer assignment of barHeightPixels * (1 - supHeight): 1 gives 0, and 0 gives the full
        ' bar height.
        supTop = barHeightPixels * (1 - supHeight)
        If Len(suppText) = 0 Then
            suppText = chars
        End If
        If Len(chars) <> 2 Then
            Exit Sub
        End If

        xpos += supSeparation
        xstartSup = xpos

        Dim value As Integer = CInt(Val(chars))
        Dim parity As String = "OO"
        If value Mod 4 = 1 Then
            parity = "OE"
        End If
        If value Mod 4 = 2 Then
            parity = "EO"
        End If
        If value Mod 4 = 3 Then
            parity = "EE"
        End If

        ' The add-on start guard "112" and the "11" separator between digits are drawn through
        ' paintGuardBars, so they get the extra guard height.
        paintGuardBars(g, "bwb", "112", supTop)

        Dim j As Integer
        Dim table As String() = supOdd
        If subStr(parity, 0, 1) = "E" Then
            table = supEven
        End If
        j = findPair(table, countSupEven, subStr(chars, 0, 1))
        paintGuardBars(g, "wbwb", table(j * 2 + 1), supTop)

        paintGuardBars(g, "wb", "11", supTop)

        table = supOdd
        If subStr(parity, 1, 1) = "E" Then
            table = supEven
        End If
        j = findPair(table, countSupEven, subStr(chars, 1, 1))
        paintGuardBars(g, "wbwb", table(j * 2 + 1), supTop)

        xEndSup = xpos
    End Sub

    ''' <summary>
    ''' Draws a five-digit add-on whose parity comes from a weighted sum. Digits in odd positions
    ''' from the right are weighted 3 and the others 9, and the last digit of the total indexes
    ''' sup5Parity. For "52495" the total is 14*3 + 11*9 = 141, the last digit is 1, and the parity
    ''' is "EOEOO".
    ''' </summary>
    Public Sub paintSup5(ByVal g As Graphics, ByVal chars As String)
        If Len(cSupplement) > 0 Then
            chars = cSupplement
        End If
        supTop = barHeightPixels * (1 - supHeight)
        If Len(suppText) = 0 Then
            suppText = chars
        End If
        If Len(chars) <> 5 Then
            Exit Sub
        End If

        Dim check, i, k As Integer
        Dim odd As Boolean = True
        Dim parity As String
        Dim j As Integer
        Dim table As String()
        Dim sumEven As Integer
        Dim sumOdd As Integer = 0
        sumEven = 0
        check = 0
        For i = Len(chars) - 1 To 0 Step -1
            If odd Then
                sumOdd = CInt(sumOdd + Val(subStr(chars, i, 1)))
            Else
                sumEven = CInt(sumEven + Val(subStr(chars, i, 1)))
            End If
            odd = Not odd
        Next
        Dim total As Integer = sumOdd * 3 + sumEven * 9
        Dim totalText As String = "" & total
        ' The last character of the decimal text of total is the total mod 10 for non-negative
        ' totals.
        check = CInt(Val(subStr(totalText, Len(totalText) - 1, 1)))
        parity = sup5Parity(check)

        xpos += supSeparation
        xstartSup = xpos

        paintGuardBars(g, "bwb", "112", supTop)

        For k = 0 To 4
            table = supOdd
            If subStr(parity, k, 1) = "E" Then
                table = supEven
            End If
            j = findPair(table, countSupEven, subStr(chars, k, 1))
            paintGuardBars(g, "wbwb", table(j * 2 + 1), supTop)
            ' A separator follows every digit except the fifth.
            If k < 4 Then
                paintGuardBars(g, "wb", "11", supTop)
            End If
        Next

        xEndSup = xpos
    End Sub

    ''' <summary>
    ''' Appends a narrow space to each five-letter enc25 pattern, making three bars and three spaces
    ''' per digit between a start and stop of the same pattern. No check digit is drawn here.
    ''' </summary>
    Private Sub paintMatrix(ByVal g As Graphics)
        Dim c As String
        Dim i As Integer
        Dim j As Integer = 0

        ' Start character
        paintBars(g, "bwbwbw", "wnnnnn")

        For i = 0 To Len(wText) - 1
            c = subStr(wText, i, 1)
            j = findPair(enc25, count25, c)
            If j >= 0 Then
                paintBars(g, "bwbwbw", enc25(j * 2 + 1) & "n")
            End If
        Next

        ' Stop character
        paintBars(g, "bwbwbw", "wnnnnn")
    End Sub

    ''' <summary>
    ''' Draws the start "*", each known character followed by the gap, an optional mod-43 check and
    ''' a closing "*". Pair numbers equal Code 39 character values (digits 0 to 9, A to Z from 10).
    ''' Example "AB1": 10 + 11 + 1 = 22, and pair 22 is "M", so the text is "AB1M".
    ''' </summary>
    Private Sub paintCode39(ByVal g As Graphics)
        Dim c As String
        Dim i, gap As Integer
        Dim j As Integer = 0
        Dim sum As Integer = 0

        ' Start character
        paintBars(g, "bwbwbwbwb", enc39(findPair(enc39, count39, "*") * 2 + 1))
        ' The inter-character gap is intraspace modules wide, raised to 1 pixel when the product
        ' is 0 so characters never touch.
        gap = intraspace * moduleWidth
        If gap = 0 Then
            gap = 1
        End If
        xpos += gap

        For i = 0 To Len(wText) - 1
            c = subStr(wText, i, 1)
            j = findPair(enc39, count39, c)
            ' Characters absent from enc39 are skipped entirely, in both the bars and the check
            ' sum.
            If j > -1 Then
                sum = sum + j
                paintBars(g, "bwbwbwbwb", enc39(j * 2 + 1))
                xpos += gap
            End If
        Next i

        If checksumAdd Then
            j = sum Mod 43
            paintBars(g, "bwbwbwbwb", enc39(j * 2 + 1))
            xpos += gap
            sText = wText & enc39(j * 2)
        End If

        ' Stop character
        paintBars(g, "bwbwbwbwb", enc39(findPair(enc39, count39, "*") * 2 + 1))
    End Sub

    ''' <summary>
    ''' Computes a C check with weights 1 to 10 cycling from the rightmost character, and a K check
    ''' whose sum starts with C at weight 1 and continues at weight 2 with weights wrapping after 9.
    ''' K is drawn only for values longer than 10 characters. Example "123": 3*1 + 2*2 + 1*3 = 10,
    ''' and pair 10 is "-", so the text is "123-".
    ''' </summary>
    Private Sub paintCode11(ByVal g As Graphics)
        Dim c As String
        Dim checkC, checkK, i As Integer
        Dim j As Integer = 0
        Dim sum As Integer = 0

        ' Start character
        paintBars(g, "bwbwbw", "nnwwnn")

        Dim weight As Integer = 1
        sum = 0
        For i = Len(wText) - 1 To 0 Step -1
            sum = sum + findPair(enc11, count11, subStr(wText, i, 1)) * weight
            weight += 1
            If weight = 11 Then
                weight = 1
            End If
        Next
        checkC = sum Mod 11

        weight = 2
        sum = checkC
        For i = Len(wText) - 1 To 0 Step -1
            sum = sum + findPair(enc11, count11, subStr(wText, i, 1)) * weight
            weight += 1
            If weight = 10 Then
                weight = 1
            End If
        Next
        checkK = sum Mod 11

        For i = 0 To Len(wText) - 1
            c = subStr(wText, i, 1)
            j = findPair(enc11, count11, c)
            If j > -1 Then
                ' The extra "n" supplies the narrow space that separates consecutive characters.
                paintBars(g, "bwbwbw", enc11(j * 2 + 1) & "n")
            End If
        Next i

        If checksumAdd Then
            paintBars(g, "bwbwbw", enc11(checkC * 2 + 1) & "n")
            sText = wText & enc11(checkC * 2)
            If Len(wText) > 10 Then
                paintBars(g, "bwbwbw", enc11(checkK * 2 + 1) & "n")
                sText &= enc11(checkK * 2)
            End If
        End If

        ' Stop character
        paintBars(g, "bwbwb", "nnwwn")
    End Sub

    ''' <summary>
    ''' The check is the complement to 16 of the sum of pair numbers for the start, stop and data
    ''' characters. With start "A" (16), stop "B" (17) and "12", the sum is 36, 36 mod 16 = 4, and
    ''' the check is 12, drawn as ":".
    ''' </summary>
    Private Sub paintCodeCodabar(ByVal g As Graphics)
        Dim c As String
        Dim check, i As Integer
        Dim j As Integer = 0
        Dim sum As Integer = 0

        ' Start character
        paintBars(g, "bwbwbwbw", encCodabar(findPair(encCodabar, countCodabar, cstartChar) * 2 + 1) & "n")

        sum = findPair(encCodabar, countCodabar, cstartChar) + findPair(encCodabar, countCodabar, cstopChar)
        For i = Len(wText) - 1 To 0 Step -1
            sum = sum + findPair(encCodabar, countCodabar, subStr(wText, i, 1))
        Next
        check = sum Mod 16
        If check <> 0 Then
            check = 16 - check
        End If

        For i = 0 To Len(wText) - 1
            c = subStr(wText, i, 1)
            j = findPair(encCodabar, countCodabar, c)
            If j > -1 Then
                paintBars(g, "bwbwbwbw", encCodabar(j * 2 + 1) & "n")
            End If
        Next i

        If checksumAdd Then
            sText = wText & encCodabar(check * 2)
            paintBars(g, "bwbwbwbw", encCodabar(check * 2 + 1) & "n")
        End If

        ' Stop character
        paintBars(g, "bwbwbwb", encCodabar(findPair(encCodabar, countCodabar, cstopChar) * 2 + 1))
    End Sub

    ''' <summary>
    ''' Builds a mod-10 check. The digits at odd positions from the right form a number, which is
    ''' doubled, and the doubled number's digits are added to the other digits. Example "1234": the
    ''' odd digits form "24", doubled to 48 for 4 + 8 = 12, plus 3 + 1 gives 16, and the check is 4.
    ''' </summary>
    Private Sub paintCodeMSI(ByVal g As Graphics)
        Dim c As String
        Dim check, i As Integer
        Dim odd As Boolean
        Dim oddDigits As String
        Dim j As Integer = 0
        Dim sum As Integer = 0

        ' Start character
        paintBars(g, "bw", "wn")

        sum = 0
        oddDigits = ""
        odd = True
        For i = Len(wText) - 1 To 0 Step -1
            If Not odd Then
                ' As in paintIndustrial, Asc of the printed pair number minus Asc("0") yields the
                ' digit's value for the keys 0 to 9.
                sum = sum + Asc(findPair(encMSI, countMSI, subStr(wText, i, 1))) - Asc("0")
            End If
            If odd Then
                oddDigits = findPair(encMSI, countMSI, subStr(wText, i, 1)) & oddDigits
            End If
            odd = Not odd
        Next
        ' Val turns the concatenated digits into a number so doubling can carry into extra digits,
        ' for example 24 * 2 = 48.
        oddDigits = "" & (Val(oddDigits) * 2)
        For i = Len(oddDigits) - 1 To 0 Step -1
            sum = sum + Asc(findPair(encMSI, countMSI, subStr(oddDigits, i, 1))) - Asc("0")
        Next
        check = sum Mod 10
        If check <> 0 Then
            check = 10 - check
        End If

        For i = 0 To Len(wText) - 1
            c = subStr(wText, i, 1)
            j = findPair(encMSI, countMSI, c)
            If j > -1 Then
                paintBars(g, "bwbwbwbw", encMSI(j * 2 + 1))
            End If
        Next i

        If checksumAdd Then
            paintBars(g, "bwbwbwbw", encMSI(check * 2 + 1))
            sText = wText & encMSI(check * 2)
        End If

        ' Stop character
        paintBars(g, "bwb", "nwn")
    End Sub

    ''' <summary>
    ''' Full-ASCII Code 39: each character is replaced by its ext39 entry, and every resulting base
    ''' character is drawn and summed as in paintCode39. Example "a": code 97 maps to "+A", 41 + 10
    ''' = 51, 51 mod 43 = 8, and the text is "a8".
    ''' </summary>
    Private Sub paintCode39Ext(ByVal g As Graphics)
        Dim code As Integer
        Dim c, ext As String
        Dim i, gap, k As Integer
        Dim j As Integer = 0
        Dim sum As Integer = 0

        ' Start character
        paintBars(g, "bwbwbwbwb", enc39(findPair(enc39, count39, "*") * 2 + 1))
        gap = intraspace * moduleWidth
        If gap = 0 Then
            gap = 1
        End If
        xpos += gap

        For i = 0 To Len(wText) - 1
            code = Asc(subStr(wText, i, 1))
            ' Character codes index ext39, whose entries are one or two base Code 39 characters.
            ' Each base character is drawn and counted in the check sum separately. Codes from
            ' 128 up are skipped.
            If code < countExt39 Then
                ext = ext39(code)
                For k = 0 To Len(ext) - 1
                    c = subStr(ext, k, 1)
                    j = findPair(enc39, count39, c)
                    If j > -1 Then
                        sum = sum + j
                        paintBars(g, "bwbwbwbwb", enc39(j * 2 + 1))
                        xpos += gap
                    End If
                Next
            End If
        Next i

        If checksumAdd Then
            j = sum Mod 43
            paintBars(g, "bwbwbwbwb", enc39(j * 2 + 1))
            xpos += gap
            sText = wText & enc39(j * 2)
        End If

        ' Stop character
        paintBars(g, "bwbwbwbwb", enc39(findPair(enc39, count39, "*") * 2 + 1))
    End Sub

    ''' <summary>
    ''' Code 93 with two check characters. C uses weights 1 to 20 from the right, and K starts its
    ''' sum with C at weight 1 and weights the data from 2, wrapping after 15; both are taken mod
    ''' 47. Example "AB": C = 11*1 + 10*2 = 31, which is "V"; K = 31 + 11*2 + 10*3 = 83, 83 mod 47 =
    ''' 36, which is "-". The text becomes "ABV-".
    ''' </summary>
    Private Sub paintCode93(ByVal g As Graphics)
        Dim c As String
        Dim checkC, checkK, i As Integer
        Dim j As Integer = 0
        Dim sum As Integer = 0

        ' Start character
        paintBars(g, "bwbwbw", "111141")

        Dim weight As Integer
        For i = 0 To Len(wText)
            c = subStr(wText, i, 1)
            j = findPair(enc93, count93, c)
            If j > -1 Then
                sum = sum + j
                paintBars(g, "bwbwbw", enc93(j * 2 + 1))
            End If
        Next i

        weight = 1
        sum = 0
        For i = Len(wText) - 1 To 0 Step -1
            sum = sum + findPair(enc93, count93, subStr(wText, i, 1)) * weight
            weight += 1
            If weight = 21 Then
                weight = 1
            End If
        Next
        checkC = sum Mod count93

        weight = 2
        sum = checkC
        For i = Len(wText) - 1 To 0 Step -1
            sum = sum + findPair(enc93, count93, subStr(wText, i, 1)) * weight
            weight += 1
            If weight = 16 Then
                weight = 1
            End If
        Next
        checkK = sum Mod count93

        ' Check characters
        If checksumAdd Then
            paintBars(g, "bwbwbw", enc93(checkC * 2 + 1))
            paintBars(g, "bwbwbw", enc93(checkK * 2 + 1))
            ' Only the first character of each key goes into the text, so a shift key check shows
            ' as "_".
            sText = wText & subStr(enc93(checkC * 2), 0, 1) & subStr(enc93(checkK * 2), 0, 1)
        End If

        ' Stop character
        paintBars(g, "bwbwbwb", "1111411")
    End Sub

    ''' <summary>
    ''' Full-ASCII Code 93. An ext93 entry is either one base character or a three-character "_n"
    ''' shift key plus letter. The shift key and the letter are drawn as two symbols, and both enter
    ''' the C and K checks at successive weights.
    ''' </summary>
    Private Sub paintCode93Ext(ByVal g As Graphics)
        Dim code As Byte
        Dim c As String
        Dim checkC, checkK As Integer
        Dim ext As String
        Dim i As Integer
        Dim j As Integer = 0
        Dim sum As Integer = 0

        ' Start character
        paintBars(g, "bwbwbw", "111141")

        Dim weight As Integer
        For i = 0 To Len(wText) - 1
            code = Asc(subStr(wText, i, 1))
            If code < countExt93 Then
                ext = ext93(code)
                If Len(ext) = 3 Then
                    ' The first two characters form the shift key text, such as "_1", which is
                    ' itself a key of enc93.
                    c = subStr(ext, 0, 1) + subStr(ext, 1, 1)
                    j = findPair(enc93, count93, c)
                    paintBars(g, "bwbwbw", enc93(j * 2 + 1))
                    c = subStr(ext, 2, 1)
                Else
                    c = subStr(ext, 0, 1)
                End If
                j = findPair(enc93, count93, c)
                sum = sum + j
                paintBars(g, "bwbwbw", enc93(j * 2 + 1))
            End If
        Next

        weight = 1
        sum = 0
        For i = Len(wText) - 1 To 0 Step -1
            code = Asc(subStr(wText, i, 1))
            If code < countExt93 Then
                ext = ext93(code)
                If Len(ext) = 3 Then
                    c = subStr(ext, 0, 1) + subStr(ext, 1, 1)
                    j = findPair(enc93, count93, c)
                    ' The shift key sits left of its base character, so it takes the next
                    ' weight of the cycle, and the weight advances twice for such a character.
                    sum = sum + j * (weight Mod 20 + 1)
                    c = subStr(ext, 2, 1)
                    j = findPair(enc93, count93, c)
                    sum = sum + j * weight
                    weight += 1
                    If weight = 21 Then
                        weight = 1
                    End If
                    weight += 1
                    If weight = 21 Then
                        weight = 1
                    End If
                Else
                    c = subStr(ext, 0, 1)
                    j = findPair(enc93, count93, c)
                    sum = sum + j * weight
                    weight += 1
                    If weight = 21 Then
                        weight = 1
                    End If
                End If
            End If
        Next
        checkC = sum Mod count93

        weight = 2
        sum = checkC
        For i = Len(wText) - 1 To 0 Step -1
            code = Asc(subStr(wText, i, 1))
            If code < countExt93 Then
                ext = ext93(code)
                If Len(ext) = 3 Then
                    c = subStr(ext, 0, 1) + subStr(ext, 1, 1)
                    j = findPair(enc93, count93, c)
                    ' Same shift handling as the C loop above, on the 15-weight cycle of the K
                    ' check.
                    sum = sum + j * (weight Mod 15 + 1)
                    c = subStr(ext, 2, 1)
                    j = findPair(enc93, count93, c)
                    sum = sum + j * weight
                    weight += 1
                    If weight = 16 Then
                        weight = 1
                    End If
                    weight += 1
                    If weight = 16 Then
                        weight = 1
                    End If
                Else
                    c = subStr(ext, 0, 1)
                    j = findPair(enc93, count93, c)
                    sum = sum + j * weight
                    weight += 1
                    If weight = 16 Then
                        weight = 1
                    End If
                End If
            End If
        Next
        checkK = sum Mod count93

        ' Check characters
        If checksumAdd Then
            paintBars(g, "bwbwbw", enc93(checkC * 2 + 1))
            paintBars(g, "bwbwbw", enc93(checkK * 2 + 1))
            sText = wText & subStr(enc93(checkC * 2), 0, 1) & subStr(enc93(checkK * 2), 0, 1)
        End If

        ' Stop character
        paintBars(g, "bwbwbwb", "1111411")
    End Sub

    ''' <summary>
    ''' Convenience overload that draws at the current ypos.
    ''' </summary>
    Private Sub paintBars(ByVal g As Graphics, ByVal colors As String, ByVal widths As String)
        paintBars(g, colors, widths, ypos)
    End Sub

    ''' <summary>
    ''' Walks colors and widths in step. "b" draws and any other color letter only advances. Widths
    ''' "n" and "1" are narrow, "w" is wide, and "2" to "4" are multiples of narrow. Example "bwb"
    ''' with "wnn" at defaults: a 2-pixel bar, a 1-pixel space and a 1-pixel bar, so xpos moves 4.
    ''' An unrecognised width letter neither draws nor advances.
    ''' </summary>
    Private Sub paintBars(ByVal g As Graphics, ByVal colors As String, ByVal widths As String, ByVal top As Integer)
        Dim J As Integer
        Dim c As String
        Dim widthChar As String
        For J = 0 To Len(colors) - 1

            c = subStr(colors, J, 1)

            widthChar = subStr(widths, J, 1)

            If widthChar = "n" Then paintBlack(g, narrowBar, c = "b", top)
            If widthChar = "w" Then paintBlack(g, wideBar, c = "b", top)
            If widthChar = "1" Then paintBlack(g, narrowBar, c = "b", top)
            If widthChar = "2" Then paintBlack(g, narrowBar * 2, c = "b", top)
            If widthChar = "3" Then paintBlack(g, narrowBar * 3, c = "b", top)
            If widthChar = "4" Then paintBlack(g, narrowBar * 4, c = "b", top)

        Next
    End Sub

    ''' <summary>
    ''' Zero-based wrapper over Mid. A start past the end yields "", and a length running past the
    ''' end is cut short rather than raising an error.
    ''' </summary>
    Private Function subStr(ByVal e As String, ByVal start As Integer, ByVal length As Integer) As String
        Return Mid(e, start + 1, length)
    End Function

    ''' <summary>
    ''' Lengthens every line drawn in this call by guardExtraHeight and resets it afterwards, so
    ''' only guards and add-on elements grow downward past the data bars.
    ''' </summary>
    Private Sub paintGuardBars(ByVal g As Graphics, ByVal colors As String, ByVal widths As String, ByVal top As Integer)
        cHeightAdd = guardExtraHeight
        paintBars(g, colors, widths, ypos)
        cHeightAdd = 0
    End Sub

    ''' <summary>
    ''' Estimates the symbol width in pixels for the chosen type, mainly so the bar height can be a
    ''' fraction of it. Example Code 39 "ABC" with a check at defaults: n = 4, (4+2)*12 + 5*1 = 77,
    ''' giving a height of CInt(34.65) = 35.
    ''' </summary>
    Private Sub paintCodesLens()
        Dim j As Integer
        Dim n As Integer = Len(wText)

        narrowBar = moduleWidth
        wideBar = moduleWidth * wideFactor

        If BarType = tbarType.INTERLEAVED25 Then

            ' Mirrors the padding in paintInterleaved. For "1234" with a check the count goes 4,
            ' 5, 6, and the width is 6/2*7 + 7 = 28.
            If n Mod 2 = 0 And checksumAdd Then
                n = n + 1
            End If

            If n Mod 2 = 1 And Not checksumAdd Then
                n = n + 1
            End If

            If checksumAdd Then
                n = n + 1
            End If

            'Calculate symbol length
            codeLength = CInt(n / 2 * (3 + 2 * wideFactor) * moduleWidth + 7 * moduleWidth)

        End If
        If BarType = tbarType.UPCA Then
            If checksumAdd Then
                n = n + 1
            End If
            codeLength = (n * 7 * moduleWidth) + (11 * moduleWidth)
        End If

        If BarType = tbarType.EAN13 Then
            codeLength = (n * 7 * moduleWidth) + (11 * moduleWidth)
        End If

        If BarType = tbarType.EAN8 Then
            codeLength = (n * 7 * moduleWidth) + (11 * moduleWidth)
        End If
        If BarType = tbarType.CODE128 Then
            If checksumAdd Then
                n = n + 1
            End If
            If CodeSet = tCode128Type.code128C Then
                ' Set C packs two digits per symbol, hence 5.5 modules per input character instead
                ' of 11.
                codeLength = CInt((5.5 * n + 35) * moduleWidth)
            Else
                codeLength = (11 * n + 35) * moduleWidth
            End If
        End If
        If BarType = tbarType.EAN128 Then
            If checksumAdd Then n = n + 1
            codeLength = (11 * n + 35) * moduleWidth
        End If
        If BarType = tbarType.UPCE Then
            codeLength = (6 * 7 * moduleWidth) + (9 * moduleWidth)
        End If
        If BarType = tbarType.IND25 Then
            If checksumAdd Then
                n = n + 1
            End If

            codeLength = (n * (3 + 2 * wideFactor) * moduleWidth) + (7 * moduleWidth)

        End If
        If BarType = tbarType.MAT25 Then
            If checksumAdd Then
                n = n + 1
            End If

            codeLength = (n * (3 + 2 * wideFactor) * moduleWidth) + (7 * moduleWidth)

        End If
        If BarType = tbarType.MSI Then
            If checksumAdd Then
                n = n + 1
            End If
            codeLength = n * (4 + 4 * wideFactor) * moduleWidth + (1 + wideFactor) * moduleWidth + (2 + wideFactor) * moduleWidth
        End If
        If BarType = tbarType.CODABAR Then
            If checksumAdd Then
                n = n + 1
            End If
            codeLength = (n + 2) * (4 + 3 * wideFactor) * moduleWidth
        End If
        If BarType = tbarType.CODE11 Then
            If checksumAdd Or Len(wText) > 10 Then
                n = n + 1
            End If
            codeLength = (n + 2 + 1) * (3 + 2 * wideFactor) * moduleWidth
        End If
        If BarType = tbarType.POSTNET Then
            If checksumAdd Then
                n = n + 1
            End If
            ' PostNet is fixed at ten modules here; with the default factor the derived height is
            ' CInt(4.5) = 4, while PostNet bars use tallBarHeight anyway.
            codeLength = moduleWidth * 10
        End If

        'Calculate length of BAR39
        If BarType = tbarType.BAR39 Then
            If checksumAdd Then
                n = n + 1
            End If

            codeLength = (n + 2) * ((3 * wideFactor) + 6) * moduleWidth + ((n + 1) * intraspace * moduleWidth)
        End If

        Dim i As Integer
        If BarType = tbarType.BAR39EXT Then
            n = 0

            If checksumAdd Then
                n = n + 1
            End If
            ' Each character contributes the length of its ext39 entry, one or two base
            ' characters, matching what paintCode39Ext draws.
            For i = 0 To Len(wText) - 1
                j = Asc(subStr(wText, i, 1))
                If j < countExt39 Then
                    n = n + Len(ext39(j))
                End If
            Next i

            codeLength = (n + 2) * ((3 * wideFactor) + 6) * moduleWidth + ((n + 1) * intraspace * moduleWidth)
        End If

        If BarType = tbarType.CODE93 Or BarType = tbarType.CODE93EXT Then
            n = 0

            If checksumAdd Then
                n = n + 1
            End If
            For i = 0 To Len(wText) - 1
                j = Asc(subStr(wText, i, 1))
                ' Both Code 93 variants count one symbol for a single-character ext39 entry and
                ' two otherwise.
                If j < countExt39 Then
                    If Len(ext39(j)) = 1 Then
                        n = n + 1
                    Else
                        n = n + 2
                    End If
                End If
            Next i

            codeLength = (n + 2) * (9 * moduleWidth) + ((n + 1) * intraspace * moduleWidth)
        End If
        If symbolHeight = 0 Then
            barHeightPixels = CInt(codeLength * barHeightSize)
        Else
            barHeightPixels = symbolHeight
        End If

    End Sub

    ''' <summary>
    ''' Resets the text fields and cursor, sizes the symbol, runs the one encoder that matches
    ''' BarType, then draws the optional "Demo" label and the human-readable text. EAN and UPC types
    ''' with guard bars get split text under each half; PostNet and all other types get one centred
    ''' line. Afterwards ypos holds the y just below the text.
    ''' </summary>
    Public Sub paintBarcode(ByVal g As Graphics)
        Dim randomValue As Object
        Dim textBrush As New SolidBrush(mfontColor)

        firstPaint = False
        ' Clearing first also covers areas the previous symbol used, since encoders only draw
        ' bars.
        g.Clear(mbackColor)

        sText = ""
        suppText = ""
        'Calculate length and widths
        paintCodesLens()

        xpos = leftMargin
        ypos = topMargin

        xEndCode = 0

        If BarType = tbarType.CODE11 Then
            paintCode11(g)
        End If
        If BarType = tbarType.MSI Then
            paintCodeMSI(g)
        End If
        If BarType = tbarType.CODABAR Then
            paintCodeCodabar(g)
        End If
        If BarType = tbarType.BAR39 Then
            paintCode39(g)
        End If
        If BarType = tbarType.BAR39EXT Then
            paintCode39Ext(g)
        End If
        If BarType = tbarType.INTERLEAVED25 Then
            paintInterleaved(g)
        End If
        If BarType = tbarType.CODE93 Then
            paintCode93(g)
        End If
        If BarType = tbarType.EAN8 Then
            paintCodeEAN8(g)
        End If
        If BarType = tbarType.EAN13 Then
            paintCodeEAN13(g)
        End If
        If BarType = tbarType.UPCA Then
            paintCodeUPCA(g)
        End If
        If BarType = tbarType.UPCE Then
            paintCodeUPCE(g)
        End If
        If BarType = tbarType.CODE128 Then
            paintCode128(g)
        End If
        If BarType = tbarType.EAN128 Then
            paintCodeEAN128(g)
        End If
        If BarType = tbarType.CODE93EXT Then
            paintCode93Ext(g)
        End If
        If BarType = tbarType.IND25 Then
            paintIndustrial(g)
        End If
        If BarType = tbarType.MAT25 Then
            paintMatrix(g)
        End If
        If BarType = tbarType.POSTNET Then
            paintPostNet(g)
        End If

        ' An encoder that exits early or does not record xEndCode leaves 0 here, so the cursor
        ' position stands in for the symbol's right edge.
        If xEndCode = 0 Then
            xEndCode = xpos
        End If

        If Len(sText) = 0 Then
            sText = wText
        End If

        ' From here ypos marks the line below the bars, and it is updated again once text is
        ' placed.
        ypos = barHeightPixels + topMargin

        randomValue = Rnd()

        Dim demoFont As Font
        Dim charWidthVal As Long
        Dim textOffset As Integer
        Dim charHeightVal As Long
        Dim xText As Integer

        ' Draws the red "Demo" label over a white box at mid-height when writing a file, or on
        ' roughly half of the screen paints.
        If paintRefresh Or randomValue > 0.5 Then
            demoFont = New System.Drawing.Font(New System.Drawing.FontFamily("Arial"), 10)
            g.FillRectangle(New SolidBrush(System.Drawing.Color.White), New Rectangle(leftMargin, CInt(topMargin + barHeightPixels / 2), CInt(g.MeasureString("Demo", demoFont).Width), CInt(g.MeasureString("Demo", demoFont).Height)))
            g.DrawString("Demo", demoFont, New SolidBrush(Color.Red), New PointF(leftMargin, topMargin + barHeightPixels / 2))
        End If

        If showBarText Then

            charHeightVal = CLng(g.MeasureString("X", mfont).Height)
            ' Errors from the width measurement are ignored; a width of 0 then falls back to the
            ' character height.
            On Error Resume Next
            charWidthVal = CLng(g.MeasureString("X", mfont).Width)
            On Error GoTo 0

            If charWidthVal = 0 Then
                charWidthVal = charHeightVal
            End If

            If showSup2 Or showSup5 Then
                If BarType = tbarType.EAN8 Or BarType = tbarType.UPCA Or BarType = tbarType.UPCE Or BarType = tbarType.EAN13 Then
                    ' Centers the supplement text over the add-on. For example, a 40-pixel add-on
                    ' and two 7-pixel characters give an offset of 13, clamped at 0 for narrow
                    ' add-ons.
                    textOffset = CInt((xEndSup - xstartSup - Len(suppText) * charWidthVal) / 2)
                    If textOffset < 0 Then textOffset = 0
                    g.DrawString(suppText, mfont, textBrush, New PointF(xstartSup + textOffset, topMargin + supTop - 2))
                End If
            End If
            If BarType = tbarType.POSTNET Then
                xText = CInt((xEndCode - leftMargin - Len(sText) * charWidthVal) / 2)
                If xText < 0 Then xText = 0

                ' PostNet text goes below the tall bars rather than below barHeightPixels, and the
                ' method exits so no second line is drawn.
                g.DrawString(sText, mfont, textBrush, New PointF(leftMargin + xText, tallBarHeight + charHeightVal + 1 + topMargin))
                ypos = CInt(BarHeight + charHeightVal + 1 + topMargin)
                Exit Sub
            End If
            ' EAN-13 text puts the first digit left of the start guard, then centers digits 1 to 6
            ' and 7 to 12 between the recorded half edges.
            If BarType = tbarType.EAN13 And guardBars And Len(sText) >= 13 Then
                g.DrawString(subStr(sText, 0, 1), mfont, textBrush, New PointF(leftMargin - charWidthVal - 2, barHeightPixels + 4 + topMargin))
                textOffset = CInt((xendLeft - xstartLeft - g.MeasureString(subStr(sText, 1, 6), mfont).Width) / 2)
                If textOffset < 0 Then textOffset = 0
                g.DrawString(subStr(sText, 1, 6), mfont, textBrush, New PointF(xstartLeft + textOffset, barHeightPixels + 4 + topMargin))
                textOffset = CInt((xEndRight - xstartRight - g.MeasureString(subStr(sText, 7, 6), mfont).Width) / 2)
                If textOffset < 0 Then textOffset = 0
                g.DrawString(subStr(sText, 7, 6), mfont, textBrush, New PointF(xstartRight + textOffset, barHeightPixels + 4 + topMargin))

                ypos = CInt(barHeightPixels + charHeightVal + 1 + topMargin)
                Exit Sub

            End If
            ' UPC-A puts the first digit left of the symbol, centers five digits under each half
            ' and prints the remaining digits right of the end guard.
            If BarType = tbarType.UPCA And guardBars And Len(sText) >= 12 Then
                g.DrawString(subStr(sText, 0, 1), mfont, textBrush, New PointF(leftMargin - charWidthVal, barHeightPixels + 4 + topMargin))
                textOffset = CInt((xendLeft - xstartLeft - g.MeasureString(subStr(sText, 1, 5), mfont).Width) / 2)
                If textOffset < 0 Then textOffset = 0
                g.DrawString(subStr(sText, 1, 5), mfont, textBrush, New PointF(xstartLeft + textOffset, barHeightPixels + 4 + topMargin))
                textOffset = CInt((xEndRight - xstartRight - g.MeasureString(subStr(sText, 6, 5), mfont).Width) / 2)
                If textOffset < 0 Then textOffset = 0
                g.DrawString(subStr(sText, 6, 5), mfont, textBrush, New PointF(xstartRight + textOffset, barHeightPixels + 4 + topMargin))
                g.DrawString(subStr(sText, 11, 2), mfont, textBrush, New PointF(xEndCode + 3, barHeightPixels + 4 + topMargin))
                ypos = CInt(barHeightPixels + charHeightVal + 1 + topMargin)
                Exit Sub
            End If
            If BarType = tbarType.EAN8 And guardBars And Len(sText) >= 8 Then
                textOffset = CInt((xendLeft - xstartLeft - g.MeasureString(subStr(sText, 0, 4), mfont).Width) / 2)
                If textOffset < 0 Then textOffset = 0
                g.DrawString(subStr(wText, 0, 4), mfont, textBrush, New PointF(xstartLeft + textOffset, barHeightPixels + 4 + topMargin))
                textOffset = CInt((xEndRight - xstartRight - g.MeasureString(subStr(sText, 4, 4), mfont).Width) / 2)
                If textOffset < 0 Then textOffset = 0
                g.DrawString(subStr(wText, 4, 4), mfont, textBrush, New PointF(xstartRight + textOffset, barHeightPixels + 4 + topMargin))

                ypos = CInt(barHeightPixels + charHeightVal + 1 + topMargin)
                Exit Sub

            End If

            ' UPC-E shows the number-system digit to the left and centers the six compressed
            ' digits between the start and end guards.
            If BarType = tbarType.UPCE And guardBars Then
                g.DrawString(subStr(wText, 0, 1), mfont, textBrush, New PointF(leftMargin - charWidthVal - 2, barHeightPixels + 4 + topMargin))

                textOffset = CInt((xEndRight - xstartLeft - g.MeasureString(sText, mfont).Width) / 2)
                If textOffset < 0 Then textOffset = 0
                g.DrawString(sText, mfont, textBrush, New PointF(xstartLeft + textOffset, barHeightPixels + 4 + topMargin))
                ypos = CInt(barHeightPixels + charHeightVal + 1 + topMargin)
                Exit Sub
            End If
            ' Default text is centred on the symbol width. Negative offsets clamp to 0, so text
            ' wider than the symbol starts at the left margin.
            xText = CInt((xEndCode - leftMargin - g.MeasureString(sText, mfont).Width) / 2)
            If xText < 0 Then xText = 0
            If Not showBarTextOnTop Then
                g.DrawString(sText, mfont, textBrush, New PointF(leftMargin + xText, barHeightPixels + topMargin + 4))
            Else
                ' Text on top is drawn at y = 4 regardless of topMargin.
                g.DrawString(sText, mfont, textBrush, New PointF(leftMargin + xText, 4))
            End If

            ypos = CInt(barHeightPixels + charHeightVal + 1 + topMargin)

        End If

    End Sub


    <Category("Appearance"), Description("Background color of the barcode")> _
    Public Property BarBackColor() As Color
        Get
            Return Me.mbackColor
        End Get
        Set(ByVal Value As Color)
            Me.mbackColor = Value
        End Set
    End Property
    <Category("Appearance"), Description("Color of the modules (bars)")> _
    Public Property BarForeColor() As Color
        Get
            Return Me.mbarColor
        End Get
        Set(ByVal Value As Color)
            Me.mbarColor = Value
        End Set
    End Property

    <Category("Format"), Description("Top margin (in pixels)")> _
    Public Property BartopMargin() As Integer
        Get
            Return Me.topMargin
        End Get
        Set(ByVal Value As Integer)
            Me.topMargin = Value
        End Set
    End Property
    <Category("Format"), Description("Left margin (in pixels)")> _
      Public Property BarleftMargin() As Integer
        Get
            Return Me.leftMargin
        End Get
        Set(ByVal Value As Integer)
            Me.leftMargin = Value
        End Set
    End Property


    <Category("Data"), Description("Value to be encoded")> _
    Public Property Code() As String
        Get
            Return Me.wText
        End Get
        Set(ByVal Value As String)
            Me.wText = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero lets paintCodesLens derive the height from the symbol length times Hsize.
    ''' </summary>
    <Category("Format"), Description("Height of the modules (bars) in pixels")> _
    Public Property BarHeight() As Integer
        Get
            Return Me.symbolHeight
        End Get
        Set(ByVal Value As Integer)
            Me.symbolHeight = Value
        End Set
    End Property


    <Category("Format"), Description("Barcoding symbology to use")> _
    Public Property BarType() As tbarType
        Get
            Return Me.myBarType
        End Get
        Set(ByVal Value As tbarType)
            Me.myBarType = Value
        End Set
    End Property


    <Category("Format"), Description("Height of Tall bars in Postnet symbols")> _
    Public Property BarPostnetHeightTallBar() As Integer
        Get
            Return Me.tallBarHeight
        End Get
        Set(ByVal Value As Integer)
            Me.tallBarHeight = Value
        End Set
    End Property
    <Category("Format"), Description("Height of short bars in Postnet symbols")> _
   Public Property BarPostnetHeightShortBar() As Integer
        Get
            Return Me.shortBarHeight
        End Get
        Set(ByVal Value As Integer)
            Me.shortBarHeight = Value
        End Set
    End Property

    <Category("Format"), Description("Additional length (in pixels) of the bar guards in EAN codes")> _
       Public Property BarExtraHeight() As Integer
        Get
            Return Me.guardExtraHeight
        End Get
        Set(ByVal Value As Integer)
            Me.guardExtraHeight = Value
        End Set
    End Property

    <Category("Format"), Description("Size of modules (bar's width) in pixels")> _
     Public Property Xsize() As Integer
        Get
            Return Me.moduleWidth
        End Get
        Set(ByVal Value As Integer)
            Me.moduleWidth = Value
        End Set
    End Property
    ''' <summary>
    ''' Only used when BarHeight is 0: the bar height is CInt of the symbol width times this factor.
    ''' </summary>
    <Category("Format"), Description("Height of modules (bars) as multiplier of the length of the code")> _
    Public Property Hsize() As Double
        Get
            Return Me.barHeightSize
        End Get
        Set(ByVal Value As Double)
            Me.barHeightSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by the Code 39 encoders as the inter-character gap and by paintCodesLens for Code 39
    ''' and Code 93 widths.
    ''' </summary>
    <Category("Format"), Description("Space between modules (bars) as multiplier of Isize")> _
      Public Property Isize() As Integer
        Get
            Return Me.intraspace
        End Get
        Set(ByVal Value As Integer)
            Me.intraspace = Value
        End Set
    End Property


    <Category("Format"), Description("Width of wide modules (bars), as multiplier of Isize")> _
       Public Property Nsize() As Integer
        Get
            Return Me.wideFactor
        End Get
        Set(ByVal Value As Integer)
            Me.wideFactor = Value
        End Set
    End Property

    <Category("Format"), Description("Distance between main code and the supplement")> _
    Public Property BarSupSeparation() As Integer
        Get
            Return Me.supSeparation
        End Get
        Set(ByVal Value As Integer)
            Me.supSeparation = Value
        End Set
    End Property
    ''' <summary>
    ''' Feeds supTop as barHeightPixels * (1 - value), and its integer type limits the offset to
    ''' whole multiples of the bar height.
    ''' </summary>
    <Category("Format"), Description("Height the supplement")> _
       Public Property BarSupHeight() As Integer
        Get
            Return Me.supHeight
        End Get
        Set(ByVal Value As Integer)
            Me.supHeight = Value
        End Set
    End Property
    <Category("Format"), Description("Code 128 character set")> _
    Public Property BarCode128Set() As tCode128Type
        Get
            Return Me.CodeSet
        End Get
        Set(ByVal Value As tCode128Type)
            Me.CodeSet = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored as a Boolean, so the text must convert with CBool, for example "True" or "False";
    ''' other text raises a conversion error.
    ''' </summary>
    <Category("Format"), Description("A 2 digits supplement for EAN codes")> _
    Public Property BarUPCEANSupplement2() As String
        Get
            Return CStr(Me.showSup2)
        End Get
        Set(ByVal Value As String)
            Me.showSup2 = CBool(Value)
        End Set
    End Property
    <Category("Format"), Description("A 5 digits supplement for EAN codes")> _
 Public Property BarUPCEANSupplement5() As String
        Get
            Return CStr(Me.showSup5)
        End Get
        Set(ByVal Value As String)
            Me.showSup5 = CBool(Value)
        End Set
    End Property

    <Category("Format"), Description("Stop character of codabar symbols")> _
    Public Property BarCODABARStopChar() As String
        Get
            Return Me.cstopChar
        End Get
        Set(ByVal Value As String)
            Me.cstopChar = Value
        End Set
    End Property
    <Category("Format"), Description("Start character of codabar symbols")> _
    Public Property BarCODABARStartChar() As String
        Get
            Return Me.cstartChar
        End Get
        Set(ByVal Value As String)
            Me.cstartChar = Value
        End Set
    End Property
    ''' <summary>
    ''' The system is stored as text and converted both ways.
    ''' </summary>
    <Category("Format"), Description("UPC System")> _
    Public Property BarUPCESytem() As tUPCESystem
        Get
            Return CType(CInt(Me.cUPCESystem), tUPCESystem)
        End Get
        Set(ByVal Value As tUPCESystem)
            Me.cUPCESystem = CStr(CInt(Value))
        End Set
    End Property
    <Category("Format"), Description("Supplement")> _
   Public Property BarSupplement() As String
        Get
            Return Me.cSupplement
        End Get
        Set(ByVal Value As String)
            Me.cSupplement = Value
        End Set
    End Property
    <Category("Appearance"), Description("Paint value on the top of the barcode?")> _
     Public Property BarTextOnTop() As Boolean
        Get
            Return Me.showBarTextOnTop
        End Get
        Set(ByVal Value As Boolean)
            Me.showBarTextOnTop = Value
        End Set
    End Property

    <Category("Appearance"), Description("Paint value as text?")> _
     Public Property BarDrawText() As Boolean
        Get
            Return Me.showBarText
        End Get
        Set(ByVal Value As Boolean)
            Me.showBarText = Value
        End Set
    End Property

    <Category("Appearance"), Description("Color of the text")> _
       Public Property BarFontColor() As Color
        Get
            Return Me.mfontColor
        End Get
        Set(ByVal Value As Color)
            Me.mfontColor = Value
        End Set
    End Property
    <Category("Appearance"), Description("Font of the text")> _
      Public Property BarFont() As Font
        Get
            Return Me.mfont
        End Get
        Set(ByVal Value As Font)
            Me.mfont = Value
        End Set
    End Property

    <Category("Format"), Description("Add checksum character?")> _
       Public Property BarCheckCharacter() As Boolean
        Get
            Return Me.checksumAdd
        End Get
        Set(ByVal Value As Boolean)
            Me.checksumAdd = Value
        End Set
    End Property
    <Category("Format"), Description("Add guard bars?")> _
      Public Property BarguardBars() As Boolean
        Get
            Return Me.guardBars
        End Get
        Set(ByVal Value As Boolean)
            Me.guardBars = Value
        End Set
    End Property
    ''' <summary>
    ''' Each paint re-encodes the value from scratch onto the control surface after the base class
    ''' handles the event.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)
        Me.paintBarcode(pe.Graphics)
    End Sub
    ''' <summary>
    ''' The background fill from the base class is covered anyway, because paintBarcode clears with
    ''' BarBackColor.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(pevent)
    End Sub

End Class
#End Region
