''' <summary>
''' Holds one NtarP row in memory and writes it to that table through Insertar. Callers fill the
''' properties, then call Insertar. Insertar binds every private field to a named parameter of one
''' INSERT on General.conexionHotel and reports the outcome in a RespuestaOK. It does not throw for
''' errors raised after the connection opens. The fields form a block of seven Double amounts (HH,
''' HD, MP, PC, Desayuno, Almuerzo, Cena) and four discount groups of three values each, for 3Pax,
''' 4Pax, 1N and 2N. No property checks its value; every limit applies only when the row is sent.
''' </summary>
Public Class NTarP

    ''' <summary>
    ''' Declared Long but bound as SqlDbType.Int in Insertar, so only values within the 32-bit range
    ''' can be stored; a larger value makes the insert fail and its error text is returned instead.
    ''' </summary>
    Private _IdTarifa As Long
    ''' <summary>
    ''' Declared Integer but sent as SmallInt, so values outside -32768 to 32767 make the insert
    ''' fail; the same holds for _IdTipoHabitacion.
    ''' </summary>
    Private _IdTemporada As Integer
    Private _IdTipoHabitacion As Integer
    ''' <summary>
    ''' Sent as NVarChar(1), like _TipoTarifa and every Tipo and Sobre string below, so only its
    ''' first character reaches the database; leaving it as Nothing makes the insert fail, because a
    ''' parameter whose value is Nothing counts as not supplied.
    ''' </summary>
    Private _Uso As String
    Private _TipoTarifa As String
    Private _HH As Double
    Private _HD As Double
    Private _MP As Double
    Private _PC As Double
    Private _Desayuno As Double
    Private _Almuerzo As Double
    Private _Cena As Double
    ''' <summary>
    ''' The 3Pax group: the Tipo string goes to TarClave3p, the Double to Tar3p and the Sobre string
    ''' to Tar3pt; the 4Pax, 1N and 2N groups below repeat this layout with their own column names.
    ''' </summary>
    Private _TipoDto3P As String
    Private _Dto3P As Double
    Private _Dto3PSobre As String
    Private _TipoDto4P As String
    Private _Dto4P As Double
    Private _Dto4PSobre As String
    Private _TipoDto1N As String
    Private _Dto1N As Double
    Private _Dto1NSobre As String
    Private _TipoDto2N As String
    Private _Dto2N As Double
    Private _Dto2NSobre As String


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
    Property IdTipoHabitacion() As Integer
        Get
            Return Me._IdTipoHabitacion
        End Get
        Set(ByVal Value As Integer)
            Me._IdTipoHabitacion = Value
        End Set
    End Property
    Property Uso() As String
        Get
            Return Me._Uso
        End Get
        Set(ByVal Value As String)
            Me._Uso = Value
        End Set
    End Property
    Property TipoTarifa() As String
        Get
            Return Me._TipoTarifa
        End Get
        Set(ByVal Value As String)
            Me._TipoTarifa = Value
        End Set
    End Property
    Property HH() As Double
        Get
            Return Me._HH
        End Get
        Set(ByVal Value As Double)
            Me._HH = Value
        End Set
    End Property
    Property HD() As Double
        Get
            Return Me._HD
        End Get
        Set(ByVal Value As Double)
            Me._HD = Value
        End Set
    End Property
    Property MP() As Double
        Get
            Return Me._MP
        End Get
        Set(ByVal Value As Double)
            Me._MP = Value
        End Set
    End Property
    Property PC() As Double
        Get
            Return Me._PC
        End Get
        Set(ByVal Value As Double)
            Me._PC = Value
        End Set
    End Property
    Property Desayuno() As Double
        Get
            Return Me._Desayuno
        End Get
        Set(ByVal Value As Double)
            Me._Desayuno = Value
        End Set
    End Property
    Property Almuerzo() As Double
        Get
            Return Me._Almuerzo
        End Get
        Set(ByVal Value As Double)
            Me._Almuerzo = Value
        End Set
    End Property
    Property Cena() As Double
        Get
            Return Me._Cena
        End Get
        Set(ByVal Value As Double)
            Me._Cena = Value
        End Set
    End Property
    Property TipoDto3Pax() As String
        Get
            Return Me._TipoDto3P
        End Get
        Set(ByVal Value As String)
            Me._TipoDto3P = Value
        End Set
    End Property
    Property Dto3Pax() As Double
        Get
            Return Me._Dto3P
        End Get
        Set(ByVal Value As Double)
            Me._Dto3P = Value
        End Set
    End Property
    Property Dto3PaxSobre() As String
        Get
            Return Me._Dto3PSobre
        End Get
        Set(ByVal Value As String)
            Me._Dto3PSobre = Value
        End Set
    End Property
    Property TipoDto4Pax() As String
        Get
            Return Me._TipoDto4P
        End Get
        Set(ByVal Value As String)
            Me._TipoDto4P = Value
        End Set
    End Property
    Property Dto4Pax() As Double
        Get
            Return Me._Dto4P
        End Get
        Set(ByVal Value As Double)
            Me._Dto4P = Value
        End Set
    End Property
    Property Dto4PaxSobre() As String
        Get
            Return Me._Dto4PSobre
        End Get
        Set(ByVal Value As String)
            Me._Dto4PSobre = Value
        End Set
    End Property
    Property TipoDto1N() As String
        Get
            Return Me._TipoDto1N
        End Get
        Set(ByVal Value As String)
            Me._TipoDto1N = Value
        End Set
    End Property
    Property Dto1N() As Double
        Get
            Return Me._Dto1N
        End Get
        Set(ByVal Value As Double)
            Me._Dto1N = Value
        End Set
    End Property
    Property Dto1NSobre() As String
        Get
            Return Me._Dto1NSobre
        End Get
        Set(ByVal Value As String)
            Me._Dto1NSobre = Value
        End Set
    End Property
    Property TipoDto2N() As String
        Get
            Return Me._TipoDto2N
        End Get
        Set(ByVal Value As String)
            Me._TipoDto2N = Value
        End Set
    End Property
    Property Dto2N() As Double
        Get
            Return Me._Dto2N
        End Get
        Set(ByVal Value As Double)
            Me._Dto2N = Value
        End Set
    End Property
    Property Dto2NSobre() As String
        Get
            Return Me._Dto2NSobre
        End Get
        Set(ByVal Value As String)
            Me._Dto2NSobre = Value
        End Set
    End Property

    ''' <summary>
    ''' Sends the current field values as one new row and reports the outcome in the returned
    ''' RespuestaOK.
    ''' </summary>
    Public Function Insertar() As RespuestaOK
        Dim Resp As New RespuestaOK
        Dim sqlconeccion As New SqlClient.SqlConnection(General.conexionHotel)
        ' Open runs before the Try, so a connection failure reaches the caller as an exception
        ' instead of coming back in the RespuestaOK.
        sqlconeccion.Open()
        Try
            ' Column order and placeholder order must match one to one: Desayuno, Almuerzo and
            ' Cena land in Tardes, Tarcom and Tarcen, and each discount group fills its TarClave,
            ' Tar and Tar...t columns in that sequence.
            Dim sentenciaSql As String = "INSERT INTO NtarP (idTarifa, IdTemp, idtipohab, taruso, tartipoP, tarHH, tarHD, tarMP, tarPC, " & _
                " Tardes, Tarcom, Tarcen, TarClave3p, Tar3p, Tar3pt, TarClave4p, Tar4p, Tar4pt, TarClave1N, " & _
                " Tar1n, Tar1nt, TarClave2n, Tar2n, Tar2nt)" & _
                " VALUES (@ID, @IDTEMP, @IDTIPOH, @USO, @TIPOTAR, @HH, @HD, @MP, @PC, @DES, @ALM, @CENA, " & _
                "@CLAVE3P, @DTO3P, @DTO3PTIPO, @CLAVE4P, @DTO4P, @DTO4PTIPO, @CLAVE1N, @DTO1N, @DTO1NTIPO, @CLAVE2N, @DTO2N, @DTO2NTIPO )"

            Dim SqlInsertar As New SqlClient.SqlCommand(sentenciaSql, sqlconeccion)

            ' Each parameter is added with an explicit SqlDbType and size, then given its value by
            ' name; the declared type, not the field type, decides how the value is converted when
            ' the command runs.
            SqlInsertar.Parameters.Add("@ID", SqlDbType.Int)
            SqlInsertar.Parameters("@ID").Value = Me._IdTarifa
            SqlInsertar.Parameters.Add("@IDTEMP", SqlDbType.SmallInt)
            SqlInsertar.Parameters("@IDTEMP").Value = Me._IdTemporada
            SqlInsertar.Parameters.Add("@IDTIPOH", SqlDbType.SmallInt)
            SqlInsertar.Parameters("@IDTIPOH").Value = Me._IdTipoHabitacion
            ' Size 1 cuts longer text without raising an error: a Uso of "AB" is sent as "A".
            SqlInsertar.Parameters.Add("@USO", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@USO").Value = Me._Uso
            SqlInsertar.Parameters.Add("@TIPOTAR", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@TIPOTAR").Value = Me._TipoTarifa
            ' Double fields map directly to SQL float, so amounts pass without rounding; the same
            ' holds for every Float parameter below.
            SqlInsertar.Parameters.Add("@HH", SqlDbType.Float)
            SqlInsertar.Parameters("@HH").Value = Me._HH
            SqlInsertar.Parameters.Add("@HD", SqlDbType.Float)
            SqlInsertar.Parameters("@HD").Value = Me._HD
            SqlInsertar.Parameters.Add("@MP", SqlDbType.Float)
            SqlInsertar.Parameters("@MP").Value = Me._MP
            SqlInsertar.Parameters.Add("@PC", SqlDbType.Float)
            SqlInsertar.Parameters("@PC").Value = Me._PC
            SqlInsertar.Parameters.Add("@DES", SqlDbType.Float)
            SqlInsertar.Parameters("@DES").Value = Me._Desayuno
            SqlInsertar.Parameters.Add("@ALM", SqlDbType.Float)
            SqlInsertar.Parameters("@ALM").Value = Me._Almuerzo
            SqlInsertar.Parameters.Add("@CENA", SqlDbType.Float)
            SqlInsertar.Parameters("@CENA").Value = Me._Cena
            SqlInsertar.Parameters.Add("@CLAVE3P", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@CLAVE3P").Value = Me._TipoDto3P
            SqlInsertar.Parameters.Add("@DTO3P", SqlDbType.Float)
            SqlInsertar.Parameters("@DTO3P").Value = Me._Dto3P
            SqlInsertar.Parameters.Add("@DTO3PTIPO", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@DTO3PTIPO").Value = Me._Dto3PSobre
            SqlInsertar.Parameters.Add("@CLAVE4P", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@CLAVE4P").Value = Me._TipoDto4P
            SqlInsertar.Parameters.Add("@DTO4P", SqlDbType.Float)
            SqlInsertar.Parameters("@DTO4P").Value = Me._Dto4P
            SqlInsertar.Parameters.Add("@DTO4PTIPO", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@DTO4PTIPO").Value = Me._Dto4PSobre
            SqlInsertar.Parameters.Add("@CLAVE1N", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@CLAVE1N").Value = Me._TipoDto1N
            SqlInsertar.Parameters.Add("@DTO1N", SqlDbType.Float)
            SqlInsertar.Parameters("@DTO1N").Value = Me._Dto1N
            SqlInsertar.Parameters.Add("@DTO1NTIPO", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@DTO1NTIPO").Value = Me._Dto1NSobre
            SqlInsertar.Parameters.Add("@CLAVE2N", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@CLAVE2N").Value = Me._TipoDto2N
            SqlInsertar.Parameters.Add("@DTO2N", SqlDbType.Float)
            SqlInsertar.Parameters("@DTO2N").Value = Me._Dto2N
            SqlInsertar.Parameters.Add("@DTO2NTIPO", SqlDbType.NVarChar, 1)
            SqlInsertar.Parameters("@DTO2NTIPO").Value = Me._Dto2NSobre
            ' Runs the single insert; a constraint violation or any other rejection by the server
            ' throws here and becomes a failed RespuestaOK in the Catch.
            SqlInsertar.ExecuteNonQuery()
            SqlInsertar = Nothing
            Resp.Resultado = True
            ' On success the message carries IdTarifa as text, e.g. IdTarifa 15 gives Mensaje
            ' "15".
            Resp.Mensaje = Me._IdTarifa.ToString
        Catch ex As Exception
            ' Errors are not rethrown: the caller sees only Resultado False and the exception's
            ' message.
            Resp.Resultado = False
            Resp.Mensaje = ex.Message
        End Try
        ' Reached on both paths because the Catch swallows the exception, so the connection is
        ' closed after success and failure alike.
        sqlconeccion.Close()
        sqlconeccion.Dispose()
        Return Resp
    End Function
End Class
