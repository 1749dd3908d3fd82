<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Reads a painted symbol back along one pixel row, and gives the standard's patterns to compare it
''' with.
''' </summary>
Friend Module BarReader
    ''' <summary>
    ''' Set L of EAN and UPC digits 0 to 9; set R is its complement and set G the reverse of R.
    ''' </summary>
    Private ReadOnly eanL As String() = Split("0001101 0011001 0010011 0111101 0100011 0110001 0101111 0111011 0110111 0001011")

    ''' <summary>
    ''' Code 128 values 0 to 106: 103 to 105 are the starts A, B and C, 106 the stop with its last bar.
    ''' </summary>
    Friend ReadOnly code128Patterns As String() = Split("212222 222122 222221 121223 121322 131222 122213 122312 132212 221213 221312 231212 112232 122132 122231 113222 123122 123221 223211 221132 221231 213212 223112 312131 311222 321122 321221 312212 322112 322211 212123 212321 232121 111323 131123 131321 112313 132113 132311 211313 231113 231311 112133 112331 132131 113123 113321 133121 313121 211331 231131 213113 213311 213131 311123 311321 331121 312113 312311 332111 314111 221411 431111 111224 111422 121124 121421 141122 141221 112214 112412 122114 122411 142112 142211 241211 221114 413111 241112 134111 111242 121142 121241 114212 124112 124211 411212 421112 421211 212141 214121 412121 111143 111341 131141 114113 114311 411113 411311 113141 114131 311141 411131 211412 211214 211232 2331112")

    ''' <summary>
    ''' Code 93 values 0 to 46, ($), (%), (/) and (+) last; 47 is the start, 48 the stop with its
    ''' last bar.
    ''' </summary>
    Friend ReadOnly code93Patterns As String() = Split("131112 111213 111312 111411 121113 121212 121311 111114 131211 141111 211113 211212 211311 221112 221211 231111 112113 112212 112311 122112 132111 111123 111222 111321 121122 131121 212112 212211 211122 211221 221121 222111 112122 112221 122121 123111 121131 311112 311211 321111 112131 113121 211131 121221 312111 311121 122211 111141 1111411")

    ''' <summary>
    ''' Paints the control into a bitmap of its size and reads row y.
    ''' </summary>
    Function PaintRow(ByVal barcode As Rbarcode1D, ByVal y As Integer) As String
        Using bmp As New Bitmap(barcode.Width, barcode.Height), g As Graphics = Graphics.FromImage(bmp)
            barcode.paintBarcode(g)
            Return ReadRow(bmp, y, barcode.Xsize)
        End Using
    End Function

    ''' <summary>
    ''' The bytes of the PNG file that saveToFile writes for the control.
    ''' </summary>
    Function SavedPng(ByVal barcode As Rbarcode1D) As Byte()
        Dim file As String = Path.GetTempFileName()
        barcode.saveToFile(file, "PNG")
        Return IO.File.ReadAllBytes(file)
    End Function

    ''' <summary>
    ''' One character for each module of moduleWidth pixels, from the first dark pixel of row y to
    ''' the last: "1" dark, "0" light, "?" where the module is not all one or the other.
    ''' </summary>
    Function ReadRow(ByVal bmp As Bitmap, ByVal y As Integer, ByVal moduleWidth As Integer) As String
        Dim pixels As String = ""
        For x As Integer = 0 To bmp.Width - 1
            pixels &= If(bmp.GetPixel(x, y).GetBrightness() < 0.5, "1", "0")
        Next
        pixels = pixels.Trim("0"c)
        Dim row As String = ""
        For x As Integer = 0 To pixels.Length - 1 Step moduleWidth
            Dim part As String = pixels.Substring(x, Math.Min(moduleWidth, pixels.Length - x))
            row &= If(part = New String(part(0), moduleWidth), part(0), "?"c)
        Next
        Return row
    End Function

    ''' <summary>
    ''' The modules of element widths given bar first: a digit, or "n" for 1 and "w" for 2.
    ''' </summary>
    Function Modules(ByVal widths As String) As String
        Dim row As String = ""
        For k As Integer = 0 To widths.Length - 1
            Dim width As Integer = If(widths(k) = "n"c, 1, If(widths(k) = "w"c, 2, CInt(Val(widths(k)))))
            row &= New String(If(k Mod 2 = 0, "1"c, "0"c), width)
        Next
        Return row
    End Function

    ''' <summary>
    ''' The modules of EAN and UPC digits, each in the set (L, G or R) at its place in sets.
    ''' </summary>
    Function Ean(ByVal digits As String, ByVal sets As String) As String
        Dim row As String = ""
        For k As Integer = 0 To digits.Length - 1
            Dim l As String = eanL(CInt(Val(digits(k))))
            Dim r As String = l.Replace("0", "x").Replace("1", "0").Replace("x", "1")
            row &= If(sets(k) = "L"c, l, If(sets(k) = "R"c, r, StrReverse(r)))
        Next
        Return row
    End Function

    ''' <summary>
    ''' The values of a row of six-element symbols that ends in a seven-element stop, as Code 128
    ''' and Code 93 have: each symbol's place in patterns.
    ''' </summary>
    Function SymbolValues(ByVal row As String, ByVal patterns As String()) As Integer()
        Dim widths As String = ""
        For Each run As Match In Regex.Matches(row, "1+|0+")
            widths &= run.Length
        Next
        Dim values As New List(Of Integer)
        Dim k As Integer = 0
        Do While k < widths.Length
            Dim size As Integer = If(widths.Length - k = 7, 7, 6)
            values.Add(Array.IndexOf(patterns, widths.Substring(k, Math.Min(size, widths.Length - k))))
            k += size
        Loop
        Return values.ToArray()
    End Function

    ''' <summary>
    ''' The values followed by the Code 128 check value (the start value plus each value times its
    ''' place, mod 103) and the stop.
    ''' </summary>
    Function WithCheck(ByVal ParamArray values As Integer()) As Integer()
        Dim sum As Integer = values(0)
        For k As Integer = 1 To values.Length - 1
            sum += k * values(k)
        Next
        Return values.Concat({sum Mod 103, 106}).ToArray()
    End Function
End Module
