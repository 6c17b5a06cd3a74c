''' <summary>
''' Loads a server name and a catalog name from the con table over the OleDb connection in
''' General.conexionHsys. It keeps them in fields read through Servidor and bd. Until
''' LeerDatosServidor succeeds, bd returns Nothing, and so does Servidor unless it was set directly.
''' </summary>
Public Class sys
    Private _CadenaConexion As String
    Private _Servidor As String
    Private _catalogo As String

    Public Property Servidor() As String
        Get
            Return Me._Servidor
        End Get
        Set(ByVal Value As String)
            Me._Servidor = Value
        End Set
    End Property

    Public Property bd() As String
        Get
            Return Me._catalogo
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Function LeerDatosServidor() As RespuestaOK
        Dim Resp As New RespuestaOK
        Dim conexionBD As New OleDb.OleDbConnection(General.conexionHsys)

        conexionBD.Open()
        Try
            Dim SqlBuscarTabla As New OleDb.OleDbCommand("SELECT ConServer, catalogo FROM con", conexionBD)
            Dim sr As OleDb.OleDbDataReader = SqlBuscarTabla.ExecuteReader()
            ' Only the first row of con is read; an empty table gives Resultado False with a fixed
            ' message, and a null in either column makes CStr throw, which the Catch reports as
            ' Resultado False.
            If sr.HasRows Then
                sr.Read()
                Me._Servidor = CStr(sr("ConServer"))
                Me._catalogo = CStr(sr("catalogo"))
                Resp.Resultado = True
                Resp.Mensaje = ""
            Else
                Resp.Resultado = False
                Resp.Mensaje = "No existe registro en el INFHSYS"
            End If
            sr = Nothing
            SqlBuscarTabla = Nothing
        Catch ex As Exception
            Resp.Resultado = False
            Resp.Mensaje = ex.Message
        End Try
        conexionBD.Close()
        conexionBD.Dispose()
        Return Resp

    End Function

End Class
