' Plain data holder for one individual reservation's share of a tariff: the tariff id, the
' temporada id, the number of beds taken and the reservation id, exposed through read/write
' properties. No code in this class reaches a database.
Imports system.data.OleDb

Public Class temp

    'Datos de una tarifas en numeros de camas ocupadas por reserva individual

    Private _idtarifa As Long
    Private _IdTemporada As Integer
    Private _ncamas As Integer
    Private _idreserva As Long

    Public Sub New()
        '!-----------
    End Sub

    ''' <summary>
    ''' Arguments come in the order tariff, temporada, beds, reservation, while the assignments
    ''' below run in a different order. Arguments bind by position, so New(3, 1, 2, 900) records two
    ''' beds for reservation 900.
    ''' </summary>
    Public Sub New(ByVal IdTarifa As Long, ByVal tempo As Integer, ByVal camas As Integer, ByVal IdReserva As Long)
        _idtarifa = IdTarifa
        _IdTemporada = tempo
        _idreserva = IdReserva
        _ncamas = camas

    End Sub

    Public Property IdTarifa As Long
        Get
            Return _idtarifa
        End Get
        Set(ByVal value As Long)
            _idtarifa = value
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

    Public Property NCamas As Integer
        Get
            Return _ncamas
        End Get
        Set(ByVal value As Integer)
            _ncamas = value
        End Set
    End Property

    Public Property IdReserva As Long
        Get
            Return _idreserva
        End Get
        Set(ByVal value As Long)
            _idreserva = value
        End Set
    End Property






End Class
