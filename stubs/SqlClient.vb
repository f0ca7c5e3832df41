' Stands in for SQL Server and its client: the work is handed on to SQLite.
Namespace System.Data.SqlClient
    ''' <summary>
    ''' Wraps SQLite under SqlClient names; unlike SQL Server, its CONVERT ignores the style
    ''' argument, and its STR never replaces a number too long for the length with asterisks.
    ''' </summary>
    Public Class SqlConnection
        Inherits SqliteConnection

        Public Sub New(ByVal cadena As String)
            MyBase.New(cadena)
        End Sub

        ''' <summary>
        ''' Opens the database and registers the T-SQL functions that the queries use; dates are yyyymmdd.
        ''' </summary>
        Public Overrides Sub Open()
            MyBase.Open()
            CreateFunction("VARCHAR", Function(largo As Long) largo)
            CreateFunction("CONVERT", Function(tipo As Long, fecha As String, estilo As Long) _
                Date.ParseExact(fecha, "yyyyMMdd", CultureInfo.InvariantCulture).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture))
            CreateFunction("STR", Function(valor As Double, largo As Integer, decimales As Integer) _
                valor.ToString("F" & decimales, CultureInfo.InvariantCulture).PadLeft(largo))
        End Sub
    End Class

    Public Class SqlCommand
        Inherits SqliteCommand

        Public Sub New(ByVal sql As String, ByVal cnn As SqlConnection)
            MyBase.New(sql, cnn)
        End Sub

        Public Shadows Function ExecuteReader() As SqlDataReader
            Return New SqlDataReader(MyBase.ExecuteReader())
        End Function
    End Class

    Public Class SqlDataReader
        Private ReadOnly lector As SqliteDataReader

        Friend Sub New(ByVal lector As SqliteDataReader)
            Me.lector = lector
        End Sub

        Public Function Read() As Boolean
            Return lector.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal nombre As String) As Object
            Get
                Return lector(nombre)
            End Get
        End Property

        Public Sub Close()
            lector.Close()
        End Sub
    End Class

    Public Class SqlDataAdapter
        Inherits Common.DbDataAdapter

        Public Sub New(ByVal sql As String, ByVal cnn As SqlConnection)
            SelectCommand = New SqlCommand(sql, cnn)
        End Sub
    End Class
End Namespace
