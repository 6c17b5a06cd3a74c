' Returns a country's name from table paises by its numeric id, reading the first matching row.
Imports System.Data.SqlClient

Public Class Paises

    Function NombrePais(ByVal Idpais As Integer) As String
        Dim conexionBD As New SqlConnection(conexionHotel)
        Dim resNomPais As String

        Dim sql As String

        ' Abrimos la conexión
        conexionBD.Open()

        Try
            sql = (" SELECT * FROM paises WHERE idpais=" & Idpais)
            Dim comando As New SqlCommand(sql, conexionBD)

            ' Ejecutamos la SQL
            Dim lector As SqlDataReader = comando.ExecuteReader

            ' Mostramos el resultado
            If lector.HasRows Then
                lector.Read()
                resNomPais = lector("nombre")

            Else
                ' A missing row and a query error both give "Sin Nombre", so callers cannot tell
                ' them apart. A failed Open throws.
                resNomPais = "Sin Nombre"

            End If

        Catch ex As Exception
            resNomPais = "Sin Nombre"

        End Try

        ' Cerramos la conexión
        conexionBD.Close()
        conexionBD.Dispose()
        Return resNomPais

    End Function

End Class
