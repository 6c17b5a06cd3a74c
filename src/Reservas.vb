''' <summary>
''' Answers two read-only questions about the Resc row found by RescNum: whether its RescEst is "0",
''' and what its start and end dates are. Each method opens its own connection and closes it before
''' returning.
''' </summary>
Public Class Reservas

    Public Function ReservaConfirmada(ByVal IdReserva As Long) As Boolean
        Dim Resp As Boolean = False
        Dim conexionBD As New SqlClient.SqlConnection(General.conexionHotel)
        conexionBD.Open()
        Try
            Dim SqlBuscar As New SqlClient.SqlCommand("SELECT RescEst FROM Resc WHERE " & _
                                             "RescNum = @NUM", conexionBD)
            SqlBuscar.Parameters.AddWithValue("@NUM", IdReserva)
            Dim Sr As SqlClient.SqlDataReader = SqlBuscar.ExecuteReader
            ' No matching row, a null RescEst or any error leaves the result False; only a RescEst
            ' equal to "0" yields True.
            If Sr.HasRows Then
                Sr.Read()
                If Not IsDBNull(Sr("RescEst")) Then
                    If Sr("RescEst") = "0" Then
                        Resp = True
                    End If
                End If
            End If
        Catch ex As Exception
            Resp = False
        End Try
        conexionBD.Close()
        Return Resp
    End Function

    Public Function DameFechasReserva(ByVal IdReserva As Long) As Fechas
        Dim Resp As Fechas
        ' Created before the query, so a missing reservation returns an empty Fechas while an
        ' error returns Nothing; callers must handle both.
        Resp = New Fechas
        Dim conexionBD As New SqlClient.SqlConnection(General.conexionHotel)
        conexionBD.Open()
        Try
            Dim SqlBuscar As New SqlClient.SqlCommand("SELECT RescIni, RescFin FROM Resc WHERE " & _
                                             "RescNum = @NUM", conexionBD)
            SqlBuscar.Parameters.AddWithValue("@NUM", IdReserva)
            Dim Sr As SqlClient.SqlDataReader = SqlBuscar.ExecuteReader
            If Sr.HasRows Then
                Sr.Read()
                If Not IsDBNull(Sr("RescIni")) Then
                    Resp.Desde = CStr(Sr("RescIni"))
                    ' Hasta is RescFin passed through General.QuitarUnDiaaUnaFecha; RescFin is not
                    ' checked for null, so a null there throws and the method returns Nothing.
                    Resp.Hasta = General.QuitarUnDiaaUnaFecha(CStr(Sr("RescFin")))
                End If
            End If
        Catch ex As Exception
            Resp = Nothing
        End Try
        conexionBD.Close()
        Return Resp
    End Function

End Class
