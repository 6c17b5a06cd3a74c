' Looks up the dates of one stay in table Cab, reading CabIni and CabFin from the first matching
' row into a new Fechas object. Desde takes CabIni as read. Hasta takes CabFin after it passes
' through QuitarUnDiaaUnaFecha.
Imports System.Data.SqlClient

Public Class Estancias

    Public Function DameFechasEstancia(ByVal IdEstancia As String) As Fechas
        Dim ObtFechas As New Fechas
        Dim conexionBD As New SqlConnection(conexionHotel)
        Dim sql As String

        ' Abrimos la conexión
        conexionBD.Open()
        Try
            sql = ("SELECT CabIni, CabFin FROM Cab WHERE CabEst = @EST")
            Dim comando As New SqlCommand(sql, conexionBD)
            comando.Parameters.AddWithValue("@EST", If(IdEstancia, ""))

            ' Ejecutamos la SQL
            Dim lector As SqlDataReader = comando.ExecuteReader

            ' Mostramos el resultado
            If lector.HasRows Then
                lector.Read()

                ' Only CabIni is checked for NULL, and when it is NULL both dates stay unset.
                If Not IsDBNull(lector("CabIni")) Then
                    ObtFechas.Desde = lector("CabIni")
                    ObtFechas.Hasta = QuitarUnDiaaUnaFecha(lector("CabFin"))
                End If


            End If

        Catch ex As Exception
            ' A failed query returns Nothing, but a missing row returns an empty Fechas. A failed
            ' Open above the Try throws to the caller.
            ObtFechas = Nothing

        End Try

        conexionBD.Close()
        Return ObtFechas

    End Function

End Class
