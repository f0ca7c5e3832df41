Imports sentCotizacion

''' <summary>
''' Builds a fresh seeded database for each test instance, then checks Cotizacion's three queries
''' against those known rows.
''' </summary>
Public Class CotizacionTest
    Dim cotizacion As New Cotizacion

    ''' <summary>
    ''' Makes a fresh database from schema.sql with rates of companies 1 and 2 and their parameter rows.
    ''' </summary>
    Public Sub New()
        ' The variable is process-wide and read by ABD.Abrir, so pointing it at a new temp file
        ' gives this instance an empty database.
        Environment.SetEnvironmentVariable("CONEXION", "Data Source=" & Path.GetTempFileName())
        Dim ser As New BD.ABD
        Dim cnn = ser.Abrir
        Call New SqlClient.SqlCommand(File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "schema.sql")), cnn).ExecuteNonQuery()
        For Each fila In {"COTIZACION,1,2,20261213,7350.5,7300", "COTIZACION,1,2,20250101,7000,6900",
                          "COTIZACION,1,2,20261215,7400.25,7390", "COTIZACION,1,3,20261215,1,1",
                          "COTIZACION,2,2,20261214,1,1", "CONPARAMETRO,1", "CONPARAMETRO,1", "CONPARAMETRO,2"}
            Dim v = fila.Split(","c)
            ' For "COTIZACION,1,2,20261213,7350.5,7300" the six fields give INSERT INTO COTIZACION
            ' VALUES (@p1, @p2, @p3, @p4, @p5), each value bound as text.
            Dim cmd As New SqlClient.SqlCommand("INSERT INTO " & v(0) & " VALUES (@p" & String.Join(", @p", Enumerable.Range(1, v.Length - 1)) & ")", cnn)
            For i = 1 To v.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, v(i))
            Next
            cmd.ExecuteNonQuery()
        Next
        ser.Cerrar(cnn)
    End Sub

    <Fact>
    Public Sub ExisteCotizacionDeHoy()
        ' Arguments run date, currency, company: 20261214 is seeded only for company 2, and
        ' currency 4 not at all.
        Assert.True(cotizacion.ExisteCotizacionDeHoy("20261215", 2, 1))
        Assert.False(cotizacion.ExisteCotizacionDeHoy("20261214", 2, 1))
        Assert.False(cotizacion.ExisteCotizacionDeHoy("20261215", 4, 1))
        Assert.False(cotizacion.ExisteCotizacionDeHoy(Nothing, 2, 1))
    End Sub

    <Fact>
    Public Sub CargarCotizacion()
        Dim filas = cotizacion.CargarCotizacion(1, 2, 2).Tables(0).Rows.Cast(Of DataRow)
        ' Rows come newest first and only for currency 2, with amounts right-aligned to ten
        ' characters at two decimals.
        Assert.Equal("15/12/2026|   7400.25|   7390.00;13/12/2026|   7350.50|   7300.00;01/01/2025|   7000.00|   6900.00",
                     String.Join(";", filas.Select(Function(r) String.Join("|", r.ItemArray))))
    End Sub

    <Fact>
    Public Sub DsRecuperarRegistro()
        ' Company 1 was seeded with two CONPARAMETRO rows, company 3 with none.
        Assert.Equal(2, cotizacion.DsRecuperarRegistro(1).Tables(0).Rows.Count)
        Assert.Equal(0, cotizacion.DsRecuperarRegistro(3).Tables(0).Rows.Count)
    End Sub
End Class
