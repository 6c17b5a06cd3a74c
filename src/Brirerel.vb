Imports System.Data.OleDb

Public Class brirerel

    Private _IdPrograma As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal Programa As String)
        _IdPrograma = Programa

    End Sub


    ''' <summary>
    ''' Reads from the fixed file C:\brirerel.mdb through Jet 4.0, which only 32-bit processes can
    ''' load; returns "C" when no row matches.
    ''' </summary>
    Public Function ObtenerLetraServidor() As String
        Dim rutaBrirerel As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\brirerel.mdb;"

        ' Establecemos la conexión con Access mediante OLE DB
        Dim cn As New OleDbConnection(rutaBrirerel)
        cn.Open()
        Try

            Dim cm As New OleDbCommand("SELECT unidad FROM brirerel WHERE Cod = ?", cn)
            ' OLE DB binds ? parameters by position, so the name given here is ignored.
            cm.Parameters.AddWithValue("@Cod", If(_IdPrograma, ""))
            ' Ejecutamos la SQL
            Dim lector As OleDbDataReader = cm.ExecuteReader

            ' Mostramos el resultado

            If lector.HasRows Then
                lector.Read()
                ObtenerLetraServidor = lector("unidad")
            Else
                ObtenerLetraServidor = "C"
            End If

        Finally
            ' Cerramos la conexión
            cn.Close()
        End Try
    End Function

End Class
