''' <summary>
''' Arguments: empresa moneda fecha decimales, on the database that CONEXION names.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim cotizacion As New sentCotizacion.Cotizacion
        Console.WriteLine(cotizacion.ExisteCotizacionDeHoy(args(2), args(1), args(0)))
        cotizacion.CargarCotizacion(args(0), args(1), args(3)).WriteXml(Console.Out)
        cotizacion.DsRecuperarRegistro(args(0)).WriteXml(Console.Out)
    End Sub
End Module
