''' <summary>
''' The control as a caller uses it: saved into image files, and shown on a form.
''' </summary>
Public Class ControlTests
    <Fact>
    Public Sub SaveToFileWritesPngJpegAndGifOnly()
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.EAN13, .Code = "400638133393"}
        ' A random folder keeps files from other runs apart; each file is named by its format,
        ' e.g. "Png", which the later Bitmap reopens.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        For Each format As ImageFormat In {ImageFormat.Png, ImageFormat.Jpeg, ImageFormat.Gif}
            Dim file As String = Path.Combine(folder, format.ToString())
            ' saveToFile takes the upper-case name, e.g. "PNG", and returns 0 on success;
            ' RawFormat then confirms the file really is that format.
            Assert.Equal(0, barcode.saveToFile(file, format.ToString().ToUpper()))
            Using saved As Image = Image.FromFile(file)
                Assert.Equal(format, saved.RawFormat)
            End Using
        Next
        Using saved As New Bitmap(Path.Combine(folder, "Png"))
            Assert.Equal(PaintRow(barcode, 12), ReadRow(saved, 12, 1))
        End Using

        ' BMP is not among the accepted formats, so only the absence of a file is checked, not the
        ' return value.
        barcode.saveToFile(Path.Combine(folder, "Bmp"), "BMP")
        Assert.False(File.Exists(Path.Combine(folder, "Bmp")))
        ' The "missing" folder is never created, so the write fails and a non-zero result is
        ' expected.
        Assert.NotEqual(0, barcode.saveToFile(Path.Combine(folder, "missing", "Png"), "PNG"))
    End Sub

    <Fact>
    Public Sub ShownControlPaintsTheBarsOfItsSavedFile()
        ' Left margin 20 and top margin 30 put pixel (20, 32) on the first bar and (10, 32) on the
        ' background, as checked below.
        Dim barcode As New Rbarcode1D() With {.BarType = Rbarcode1D.tbarType.EAN13, .Code = "400638133393", .Xsize = 2, .BarHeight = 60, .BartopMargin = 30, .BarleftMargin = 20, .BarForeColor = Color.DarkBlue, .BarBackColor = Color.LightYellow, .BarTextOnTop = True, .BarFont = New Font("Arial", 10)}
        barcode.setSize(300, 130)
        Using form As New Form()
            form.ClientSize = barcode.Size
            form.Controls.Add(barcode)
            form.Show()
            ' DoEvents lets the shown form paint before the screen is captured.
            Application.DoEvents()
            barcode.Refresh()
            Using screen As New Bitmap(barcode.Width, barcode.Height), g As Graphics = Graphics.FromImage(screen)
                g.CopyFromScreen(barcode.PointToScreen(Point.Empty), Point.Empty, barcode.Size)
                Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
                Assert.Equal(0, barcode.saveToFile(file, "PNG"))
                Using saved As New Bitmap(file)
                    ' Module width 2 matches Xsize, so the shown and saved rows compare module by
                    ' module.
                    Assert.Equal(ReadRow(saved, 32, 2), ReadRow(screen, 32, 2))
                End Using
                Assert.Equal(Color.DarkBlue.ToArgb(), screen.GetPixel(20, 32).ToArgb())
                Assert.Equal(Color.LightYellow.ToArgb(), screen.GetPixel(10, 32).ToArgb())
            End Using
        End Using
    End Sub
End Class
