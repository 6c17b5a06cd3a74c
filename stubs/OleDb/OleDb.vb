' Stand-in for the Jet/Access engine behind System.Data.OleDb, which Mono does not implement: it is
' compiled into the program only where the platform's OleDb is missing (see the .vbproj), and VB
' binds the program's OleDb names to these classes. Each .mdb is an SQLite file: Data Source
' "X:\dir\file.mdb" is X/dir/file.mdb under the folder that the environment variable UNIDADES_JET
' names. Only the members that the program calls are here.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Sqlite As SqliteConnection

        Public Sub New(ByVal cadenaConexion As String)
            Dim origen As String = Text.RegularExpressions.Regex.Match(cadenaConexion, "Data Source=([^;]*)").Groups(1).Value
            Dim ruta As String = IO.Path.Combine(Environment.GetEnvironmentVariable("UNIDADES_JET"), origen.Replace(":", "").Replace("\", "/"))
            Sqlite = New SqliteConnection("Data Source=" & ruta & ";FailIfMissing=True")
        End Sub

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        Public Sub Dispose()
            Sqlite.Dispose()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Valores As New List(Of Object)

        ' OLE DB binds ? parameters in the order they were added; the name is not used.
        Public Sub AddWithValue(ByVal nombre As String, ByVal valor As Object)
            Valores.Add(valor)
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly _Sql As String
        Private ReadOnly _Conexion As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New(ByVal sql As String, ByVal conexion As OleDbConnection)
            _Sql = sql
            _Conexion = conexion
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Dim comando As New SqliteCommand(_Sql, _Conexion.Sqlite)
            For Each valor As Object In Parameters.Valores
                comando.Parameters.Add(New SqliteParameter With {.Value = valor})
            Next
            Return New OleDbDataReader(comando.ExecuteReader())
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly _Lector As SqliteDataReader

        Friend Sub New(ByVal lector As SqliteDataReader)
            _Lector = lector
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return _Lector.HasRows
            End Get
        End Property

        Public Function Read() As Boolean
            Return _Lector.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal nombre As String) As Object
            Get
                Return _Lector(nombre)
            End Get
        End Property
    End Class

End Namespace
