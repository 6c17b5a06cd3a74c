' Holds one tariff (a numeric id, a name, a VAT-included flag and a short manual text) and writes
' it as a new row of NTar. Insertar allocates the id itself: it calls Ultimo, which reads
' MAX(IdTarifa) on a second connection, and then inserts with the next number. Any id the caller
' set beforehand is overwritten. The outcome travels back in a RespuestaOK rather than by
' exception.
Imports System.Data.SqlClient
Public Class NTar


    Private _IdTarifa As Long
    Private _NombreTarifa As String
    Private _IVAIncluido As Boolean
    Private _Manual As String

    Public Sub New()
        '!-----------
    End Sub

    Public Sub New(ByVal Id As Long)
        _IdTarifa = Id

    End Sub

    ''' <summary>
    ''' Sets every field, whereas the other two constructors leave the remaining fields at Nothing
    ''' or False.
    ''' </summary>
    Public Sub New(ByVal Id As Long, ByVal Nombre As String, ByVal Iva As Boolean, ByVal manual As String)
        _IdTarifa = Id
        _NombreTarifa = Nombre
        _IVAIncluido = Iva
        _Manual = manual

    End Sub

    Public Property IdTarifa As Long
        Get
            Return _IdTarifa
        End Get
        Set(ByVal value As Long)
            _IdTarifa = value
        End Set
    End Property

    Public Property NombreTarifa As String
        Get
            Return _NombreTarifa
        End Get
        Set(ByVal value As String)
            _NombreTarifa = value
        End Set
    End Property

    Public Property IVAIncluido As Boolean
        Get
            Return _IVAIncluido
        End Get
        Set(ByVal value As Boolean)
            _IVAIncluido = value
        End Set
    End Property

    Public Property Manual As String
        Get
            Return _Manual
        End Get
        Set(ByVal value As String)
            _Manual = value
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

            ' The id is assigned before the insert runs, so the object keeps the new id even when
            ' the insert then fails. For example, MAX 7 gives 8. An exception from Ultimo lands in
            ' the Catch below.
            _IdTarifa = Ultimo() + 1

            sql = "INSERT INTO Ntar (idtarifa, nombre, iva, manual) VALUES (@ID, @NOM, @IVA, @MANUAL)"
            comando = New SqlCommand(sql, conexionBD)
            ' The Long id is sent as a 32-bit Int, so an id beyond Int32 range fails and comes
            ' back as Resultado False.
            comando.Parameters.Add("@ID", SqlDbType.Int)
            comando.Parameters("@ID").Value = _IdTarifa
            comando.Parameters.Add("@NOM", SqlDbType.NVarChar, 50)
            comando.Parameters("@NOM").Value = _NombreTarifa
            comando.Parameters.Add("@IVA", SqlDbType.Bit)
            comando.Parameters("@IVA").Value = _IVAIncluido
            comando.Parameters.Add("@MANUAL", SqlDbType.NVarChar, 10)
            comando.Parameters("@MANUAL").Value = _Manual

            comando.ExecuteNonQuery()
            comando = Nothing

            resOK.Resultado = True
            ' On success, Mensaje carries the new id as text, for example "8".
            resOK.Mensaje = _IdTarifa.ToString()

        Catch ex As Exception
            resOK.Resultado = False
            resOK.Mensaje = ex.Message

        End Try

        ' Close and Dispose run on both paths because the Catch swallows the error.
        conexionBD.Close()
        conexionBD.Dispose()
        Return resOK

    End Function


    ''' <summary>
    ''' Highest IdTarifa in NTar, or 0 when the table is empty. A failed query is thrown on, so that
    ''' Insertar reports it instead of reusing a number; a failed Open is not caught either.
    ''' </summary>
    Function Ultimo() As Long
        Dim conexionBD As New SqlConnection(conexionHotel)
        Dim ultimoN As Long

        ' Abrimos la conexión
        conexionBD.Open()
        Try
            Dim sql As String
            Dim comando As SqlCommand

            sql = "SELECT MAX(IdTarifa) AS Ultimo FROM NTar"
            comando = New SqlCommand(sql, conexionBD)

            Dim lector As SqlDataReader = comando.ExecuteReader

            If lector.HasRows Then
                lector.Read()

                ' MAX over an empty table still returns one row holding NULL, so HasRows is true
                ' and this check leaves ultimoN at 0.
                If Not IsDBNull(lector("Ultimo")) Then
                    ultimoN = lector("Ultimo")
                End If

            End If

            comando = Nothing

        Catch ex As Exception
            ' The connection is closed here before rethrowing because the Close after the Try is
            ' skipped on this path.
            conexionBD.Close()
            Throw

        End Try

        conexionBD.Close()
        conexionBD.Dispose()
        Return ultimoN

    End Function

End Class
