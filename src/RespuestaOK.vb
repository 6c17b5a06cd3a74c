''' <summary>
''' Carries the outcome of an operation: a success flag that starts False and a message that starts
''' empty. The Boolean constructor presets only the flag.
''' </summary>
Public Class RespuestaOK

    Private _Resultado As Boolean = False
    Public Property Resultado() As Boolean
        Get
            Return _Resultado
        End Get
        Set(ByVal value As Boolean)
            _Resultado = value
        End Set
    End Property


    Private _Mensaje As String = ""
    Public Property Mensaje() As String
        Get
            Return _Mensaje
        End Get
        Set(ByVal value As String)
            _Mensaje = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal valor As Boolean)
        _Resultado = valor
    End Sub

End Class
