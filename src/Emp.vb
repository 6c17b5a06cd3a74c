Imports System.Data.SqlClient

''' <summary>
''' Reads and updates the Emp row whose EmpCod equals Clave; a Nothing Clave is sent as an empty
''' string.
''' </summary>
Public Class Emp

    Private _Clave As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal clave As String)
        _Clave = clave
    End Sub
    Public Property Clave() As String
        Get
            Return _Clave
        End Get
        Set(ByVal Value As String)
            _Clave = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns EmpCom of the first matching row, "No hay Registro Emp" when none matches, or the
    ''' exception text on failure, all as plain strings.
    ''' </summary>
    Public Function DameNombreHotel() As String
        Dim conexionBD As New SqlConnection(conexionHotel)
        Dim resNomHotel As String

        Dim sql As String
        resNomHotel = ""

        ' Abrimos la conexión
        conexionBD.Open()
        Try
            sql = ("SELECT * FROM Emp WHERE EmpCod = @COD")
            Dim comando As New SqlCommand(sql, conexionBD)
            comando.Parameters.AddWithValue("@COD", If(_Clave, ""))

            ' Ejecutamos la SQL
            Dim lector As SqlDataReader = comando.ExecuteReader

            ' Mostramos el resultado
            If lector.HasRows Then
                lector.Read()
                resNomHotel = lector("EmpCom")

            Else
                resNomHotel = "No hay Registro Emp"

            End If

        Catch ex As Exception
            resNomHotel = ex.Message


        End Try

        conexionBD.Close()
        conexionBD.Dispose()
        Return resNomHotel

    End Function

    Public Function DameFechaSistema() As String
        Dim conexionBD As New SqlConnection(conexionHotel)
        Dim resfecha As String

        Dim sql As String
        resfecha = ""

        ' Abrimos la conexión
        conexionBD.Open()
        Try
            sql = ("SELECT * FROM Emp WHERE EmpCod = @COD")
            Dim comando As New SqlCommand(sql, conexionBD)
            comando.Parameters.AddWithValue("@COD", If(_Clave, ""))

            ' Ejecutamos la SQL
            Dim lector As SqlDataReader = comando.ExecuteReader

            ' Mostramos el resultado
            If lector.HasRows Then
                lector.Read()
                ' Joins EmpAno and EmpDia as text with no separator between them.
                resfecha = lector("EmpAno") & lector("EmpDia")

            Else
                resfecha = "No hay Registro Emp"

            End If

        Catch ex As Exception
            resfecha = ex.Message


        End Try

        conexionBD.Close()
        conexionBD.Dispose()
        Return resfecha

    End Function

    ''' <summary>
    ''' Adds one to EmpRes, stores it back and returns it, e.g. EmpRes 1500 returns and saves
    ''' "1501". If another caller changed EmpRes in between, nothing is saved and a message is
    ''' returned instead.
    ''' </summary>
    Public Function DameNumerodeReserva() As String
        Dim conexionBD As New SqlConnection(conexionHotel)
        Dim resNumero As String

        Dim sql, sql2 As String
        resNumero = ""

        ' Abrimos la conexión
        conexionBD.Open()
        Try
            sql = ("SELECT EmpRes FROM Emp WHERE EmpCod = @COD")
            Dim comando As New SqlCommand(sql, conexionBD)
            comando.Parameters.AddWithValue("@COD", If(_Clave, ""))

            ' Ejecutamos la SQL
            Dim lector As SqlDataReader = comando.ExecuteReader
            Dim resNu As Long

            ' Mostramos el resultado
            If lector.HasRows Then
                lector.Read()
                ' A null EmpRes makes CLng throw, so the exception text is returned and nothing is
                ' updated.
                resNu = CLng(lector("EmpRes")) + 1


                ' The reader must be closed before the UPDATE, because a SqlConnection allows one
                ' open reader at a time by default.
                lector.Close()
                lector = Nothing
                comando.Dispose()
                resNumero = resNu


                ' The update only takes if EmpRes still holds the number read, so two callers
                ' never get the same number.
                sql2 = "UPDATE Emp SET EmpRes = '" & resNumero & "' WHERE EmpCod = @COD AND EmpRes = @ANT"
                Dim comando2 As New SqlCommand(sql2, conexionBD)
                comando2.Parameters.AddWithValue("@COD", If(_Clave, ""))
                comando2.Parameters.AddWithValue("@ANT", resNu - 1)

                ' Ejecutamos la SQL
                If comando2.ExecuteNonQuery() = 0 Then resNumero = "Numero de reserva ya asignado"

            Else
                resNumero = "No hay Registro Emp"

            End If

        Catch ex As Exception
            resNumero = ex.Message

        End Try

        conexionBD.Close()
        conexionBD.Dispose()
        Return resNumero

    End Function

End Class
