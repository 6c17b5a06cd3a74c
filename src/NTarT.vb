''' <summary>
''' Holds one NtarT row (IdTarifa, IdTemporada, a name and two color values) and inserts it with
''' Insertar. Insertar follows the same open, bind, execute and report steps as NTarP.Insertar and
''' returns its outcome in a RespuestaOK. Fields can be set through the five-argument constructor or
''' one by one after the empty one.
''' </summary>
Public Class NtarT

    Private _IdTarifa As Long
    Private _IdTemporada As Integer
    Private _Nombre As String
    ''' <summary>
    ''' Long like _ColorLetra, but both are sent as SqlDbType.Int, so a value beyond the 32-bit
    ''' range makes the insert fail.
    ''' </summary>
    Private _ColorFondo As Long
    Private _ColorLetra As Long

    Sub New()

    End Sub

    Sub New(ByVal IdTar As Long, ByVal IdTemp As Integer, ByVal NombreTemp As String, ByVal ColordeFondo As Long, ByVal ColordeLetra As Long)
        Me._IdTarifa = IdTar
        Me._IdTemporada = IdTemp
        Me._Nombre = NombreTemp
        Me._ColorFondo = ColordeFondo
        Me._ColorLetra = ColordeLetra
    End Sub


    Property IdTarifa() As Long
        Get
            Return Me._IdTarifa
        End Get
        Set(ByVal Value As Long)
            Me._IdTarifa = Value
        End Set
    End Property
    Property IdTemporada() As Integer
        Get
            Return Me._IdTemporada
        End Get
        Set(ByVal Value As Integer)
            Me._IdTemporada = Value
        End Set
    End Property
    Property Nombre() As String
        Get
            Return Me._Nombre
        End Get
        Set(ByVal Value As String)
            Me._Nombre = Value
        End Set
    End Property
    Property ColorFondo() As Long
        Get
            Return Me._ColorFondo
        End Get
        Set(ByVal Value As Long)
            Me._ColorFondo = Value
        End Set
    End Property
    Property ColorLetra() As Long
        Get
            Return Me._ColorLetra
        End Get
        Set(ByVal Value As Long)
            Me._ColorLetra = Value
        End Set
    End Property

    Public Function Insertar() As RespuestaOK
        Dim Resp As New RespuestaOK
        Dim sqlconeccion As New SqlClient.SqlConnection(General.conexionHotel)
        ' Opened outside the Try, so a connection failure reaches the caller as an exception.
        sqlconeccion.Open()
        Try
            Dim sentenciaSql As String = "INSERT INTO NtarT (idtarifa, idtemp, nombre, ColorFondo, ColorLetra) VALUES (@ID, @IDT, @NOM, @COLORF, @COLORL)"

            Dim SqlInsertar As New SqlClient.SqlCommand(sentenciaSql, sqlconeccion)

            SqlInsertar.Parameters.Add("@ID", SqlDbType.Int)
            SqlInsertar.Parameters("@ID").Value = Me._IdTarifa
            SqlInsertar.Parameters.Add("@IDT", SqlDbType.SmallInt)
            SqlInsertar.Parameters("@IDT").Value = Me._IdTemporada
            ' Names longer than 50 characters are cut to 50 when sent.
            SqlInsertar.Parameters.Add("@NOM", SqlDbType.NVarChar, 50)
            SqlInsertar.Parameters("@NOM").Value = Me._Nombre
            SqlInsertar.Parameters.Add("@COLORF", SqlDbType.Int)
            SqlInsertar.Parameters("@COLORF").Value = Me._ColorFondo
            SqlInsertar.Parameters.Add("@COLORL", SqlDbType.Int)
            SqlInsertar.Parameters("@COLORL").Value = Me._ColorLetra
            SqlInsertar.ExecuteNonQuery()
            SqlInsertar = Nothing
            Resp.Resultado = True
            ' Success returns IdTarifa as text, e.g. 7 gives "7"; failure returns the exception
            ' message with Resultado False.
            Resp.Mensaje = Me._IdTarifa.ToString
        Catch ex As Exception
            Resp.Resultado = False
            Resp.Mensaje = ex.Message
        End Try
        sqlconeccion.Close()
        sqlconeccion.Dispose()
        Return Resp
    End Function
End Class
