' Keeps a per-day calendar for a tariff in table NtarC: one row per date, stored as yyyyMMdd text,
' with the temporada id assigned to that day. CrearEntreFechas creates the rows for a date range
' with temporada 0, and ActualizarTemporada later rewrites the temporada over a range. Both walk
' the range day by day, load this object's fields and call Insertar or Actualizar, each of which
' opens its own connection. As a result, the object's fields end up holding the last day
' processed.
Imports System.Data
Imports System.Data.SqlClient

Public Class NTarC

    Private _IdTarifa As Long
    Private _Fecha As String
    Private _IdTemporada As Integer

    Public Sub New()
        '!-----------
    End Sub

    Public Property IdTarifa As Long
        Get
            Return _IdTarifa
        End Get
        Set(ByVal value As Long)
            _IdTarifa = value
        End Set
    End Property


    Public Property Fecha As String
        Get
            Return _Fecha
        End Get
        Set(ByVal value As String)
            _Fecha = value
        End Set
    End Property

    Public Property IdTemporada As Integer
        Get
            Return _IdTemporada
        End Get
        Set(ByVal value As Integer)
            _IdTemporada = value
        End Set
    End Property


    Public Function Insertar() As RespuestaOK

        Dim conexionBD As New SqlConnection(conexionHotel)
        Dim resOK As New RespuestaOK

        ' Abrimos la conexión
        conexionBD.Open()
        Dim sql As String
        Dim comando As SqlCommand


        Try

            sql = "INSERT INTO NtarC (idTarifa, Fecha, IdTemp ) VALUES (@ID, @FEC, @IDTEMP)"
            comando = New SqlCommand(sql, conexionBD)
            comando.Parameters.Add("@ID", SqlDbType.Int)
            comando.Parameters("@ID").Value = _IdTarifa
            ' Size 8 fits the yyyyMMdd text that the range methods build.
            comando.Parameters.Add("@FEC", SqlDbType.NVarChar, 8)
            comando.Parameters("@FEC").Value = _Fecha
            ' SmallInt, so IdTemporada must lie between -32768 and 32767.
            comando.Parameters.Add("@IDTEMP", SqlDbType.SmallInt)
            comando.Parameters("@IDTEMP").Value = _IdTemporada

            comando.ExecuteNonQuery()
            comando = Nothing


            resOK.Resultado = True
            ' Mensaje echoes the tariff id, not the date.
            resOK.Mensaje = _IdTarifa.ToString()

        Catch ex As Exception

            resOK.Resultado = False
            resOK.Mensaje = ex.Message

        End Try

        conexionBD.Close()
        conexionBD.Dispose()
        Return resOK

    End Function


    Public Function Actualizar() As RespuestaOK

        Dim conexionBD As New SqlConnection(conexionHotel)
        Dim resOK As New RespuestaOK

        ' Abrimos la conexión
        conexionBD.Open()
        Dim sql As String
        Dim comando As SqlCommand


        Try

            ' Matches by tariff and day. When no row exists for that day nothing changes, yet
            ' Resultado is still True because the affected row count is not checked.
            sql = "UPDATE NtarC SET IdTemp = @IDTEMP WHERE IdTarifa =" & _IdTarifa & " AND Fecha = @FEC"

            comando = New SqlCommand(sql, conexionBD)
            comando.Parameters.Add("@IDTEMP", SqlDbType.SmallInt)
            comando.Parameters("@IDTEMP").Value = _IdTemporada
            comando.Parameters.AddWithValue("@FEC", If(_Fecha, ""))

            comando.ExecuteNonQuery()
            comando = Nothing


            resOK.Resultado = True
            resOK.Mensaje = _IdTarifa.ToString()

        Catch ex As Exception

            resOK.Resultado = False
            resOK.Mensaje = ex.Message

        End Try

        conexionBD.Close()
        conexionBD.Dispose()
        Return resOK

    End Function


    ''' <summary>
    ''' The range is inclusive: 1 to 3 June gives three rows, 20240601, 20240602 and 20240603. If
    ''' desde is later than hasta, the loop never runs. Each Insertar returns its own RespuestaOK,
    ''' which is not checked, so a failed day does not stop the remaining days.
    ''' </summary>
    Public Sub CrearEntreFechas(ByVal desde As String, ByVal hasta As String, ByVal IdTar As Long)

        Dim d As New DateTime
        Dim fechaF As New DateTime
        d = cambiar_fecha(desde, 0, 2)
        fechaF = cambiar_fecha(hasta, 0, 2)

        While d <= fechaF


            _IdTarifa = IdTar
            _Fecha = d.ToString("yyyyMMdd")
            _IdTemporada = 0

            Insertar()

            d = DateAdd(DateInterval.Day, 1, d)

        End While

    End Sub


    ''' <summary>
    ''' Same day-by-day walk as CrearEntreFechas, but it updates existing rows, and days that have
    ''' no row pass without any change or report.
    ''' </summary>
    Public Sub ActualizarTemporada(ByVal desde As String, ByVal hasta As String, ByVal IdTar As Long, ByVal IdTemp As Integer)

        Dim d As New DateTime
        Dim fechaF As New DateTime
        d = cambiar_fecha(desde, 0, 2)
        fechaF = cambiar_fecha(hasta, 0, 2)

        While d <= fechaF


            _IdTarifa = IdTar
            _IdTemporada = IdTemp
            _Fecha = d.ToString("yyyyMMdd")

            Actualizar()

            d = DateAdd(DateInterval.Day, 1, d)

        End While

    End Sub
End Class
