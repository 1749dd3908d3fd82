''' <summary>
''' Example: Example SYMBOLOGY CODE [FILE FORMAT]. Shows the symbol on a form, or saves it to FILE
''' as PNG, JPEG or GIF and prints what saveToFile returns.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim barcode As New Rbarcode1D()
        barcode.BarType = CType([Enum].Parse(GetType(Rbarcode1D.tbarType), args(0)), Rbarcode1D.tbarType)
        barcode.Code = args(1)
        If args.Length >= 4 Then
            Console.WriteLine(barcode.saveToFile(args(2), args(3)))
            Return
        End If
        Dim form As New Form()
        barcode.Dock = DockStyle.Fill
        form.Controls.Add(barcode)
        Application.Run(form)
    End Sub
End Module
