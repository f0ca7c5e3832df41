' Reads exchange-rate records and company parameter rows from SQL Server, filtered by company and,
' for rates, by currency. Each public method opens a connection through ser.Abrir, runs one query
' and closes the connection through ser.Cerrar in a Finally block, so it is released even when the
' query throws. The connection, command, reader and adapter are instance fields reused by every
' call, so overlapping calls on one instance would overwrite each other's objects.
Imports System.Globalization
Public Class Cotizacion
    Dim ser As New BD.ABD
    Dim max As New Funcion.Funcion
    Dim auditoria As New SentAuditoria.Auditoria
    Dim sql As String
    Dim cmd As SqlClient.SqlCommand
    Dim ds As DataSet
    Dim dr As SqlClient.SqlDataReader
    Dim da As SqlClient.SqlDataAdapter
    Dim cnn As SqlClient.SqlConnection
    Dim strFecha As String
    Dim formato As New CultureInfo("es-PY", True)
    Dim fecha As Date
    Dim b As Date

    ''' <summary>
    ''' Returns the MAC of the first IP-enabled adapter WMI reports with a non-null address, or an
    ''' empty string if none has one.
    ''' </summary>
    Private Shared Function GetMacAddress() As String
        Dim PC As String = "SELECT * FROM Win32_NetworkAdapterConfiguration where IPEnabled = true"
        For Each objx As System.Management.ManagementObject In New System.Management.ManagementObjectSearcher(PC).Get()
            Dim id = CType(objx("MacAddress"), String)
            If id IsNot Nothing Then
                Return id
            End If
        Next
        Return ""
    End Function


    Public Function ExisteCotizacionDeHoy(ByVal fecha_movimiento As String, ByVal codigo_moneda As Integer,
                                              ByVal codigo_empresa As Integer) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        ' The CASE turns the row count into 'False' for zero and 'True' for one or more, so
        ' exactly one row always comes back; a Nothing date is sent as DBNull, which matches no
        ' row and so yields 'False'.
        sql = "select case when (SELECT count(*) as cantidad FROM cotizacion where codempresa = " & codigo_empresa & " and fechamovimiento = @fecha and codmoneda = " & codigo_moneda & ") <= 0  then 'False' when (SELECT count(*) as cantidad FROM cotizacion where codempresa = " & codigo_empresa & " and fechamovimiento = @fecha and codmoneda = " & codigo_moneda & ") > 0  then 'True' end as Existe "
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@fecha", If(fecha_movimiento, CObj(DBNull.Value)))
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                If dr("Existe") = "True" Then
                    Return True
                Else
                    Return False
                End If
            Finally
                ' Runs even after the Return, so the reader is released on every path.
                dr.Close()
            End Try
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function



    Public Function CargarCotizacion(ByVal codigo_empresa As Integer, ByVal codigo_moneda As Integer, ByVal canDecimales As Integer) As DataSet
        cnn = ser.Abrir
        ' Dates return as dd/mm/yyyy text (style 103), and factors as 10-character right-aligned
        ' strings; 7350.5 with canDecimales 2 becomes "   7350.50". Rows come newest first.
        sql =
            "SELECT CONVERT(VARCHAR(10), FECHAMOVIMIENTO, 103) AS FECHAMOVIMIENTO, STR(FACTORVENTA, 10, " & canDecimales &
            ")AS FACTORVENTA , STR(FACTORCOBRO, 10, " & canDecimales &
            ") AS FACTORCOBRO FROM COTIZACION WHERE CODEMPRESA = " & codigo_empresa & " AND CODMONEDA = " &
            codigo_moneda & " ORDER BY CAST(FECHAMOVIMIENTO AS DATETIME) DESC"

        da = New SqlClient.SqlDataAdapter(sql, cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function

    Function DsRecuperarRegistro(ByVal codigo_de_empresa As Long) As DataSet
        cnn = ser.Abrir

        ' A company with no parameter row yields an empty table, not Nothing.
        da = New SqlClient.SqlDataAdapter("SELECT * FROM CONPARAMETRO WHERE CODEMPRESA = " & codigo_de_empresa,
                                          cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
End Class
