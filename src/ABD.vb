Namespace BD
    ''' <summary>
    ''' Opens and closes connections on the connection string held in the environment variable CONEXION.
    ''' </summary>
    Public Class ABD
        Public Function Abrir() As SqlClient.SqlConnection
            Abrir = New SqlClient.SqlConnection(Environment.GetEnvironmentVariable("CONEXION"))
            Abrir.Open()
        End Function

        Public Sub Cerrar(ByVal cnn As SqlClient.SqlConnection)
            cnn.Close()
        End Sub
    End Class
End Namespace
