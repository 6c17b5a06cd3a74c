''' <summary>
''' Tests how the connection strings are set up: PrepararAccess lays the Access files, leer_letra
''' reads the drive letter, and AsignarConexiones then builds conexionHotel from that drive's
''' INFHSYS.mdb.
''' </summary>
Public Class ConexionesPruebas

    <Fact>
    Public Sub La_letra_y_la_conexion_salen_de_los_ficheros()
        PrepararAccess("D", "127.0.0.1,14330", "HOTEL")
        leer_letra()
        Assert.Equal("D", letra_servidor)
        Dim respuesta As RespuestaOK = AsignarConexiones(letra_servidor)
        Assert.True(respuesta.Resultado)
        Assert.Equal("server=127.0.0.1,14330;uid=brirerel;password=YOUR_PASSWORD;database=HOTEL", conexionHotel)
    End Sub

    <Fact>
    Public Sub Sin_filas_la_letra_es_C_y_con_vacia_da_error()
        PrepararAccess(Nothing, Nothing, Nothing)
        ' A marker value, so the last assertion shows that a failed read leaves conexionHotel
        ' untouched.
        conexionHotel = "anterior"
        leer_letra()
        Assert.Equal("C", letra_servidor)
        Dim respuesta As RespuestaOK = AsignarConexiones(letra_servidor)
        Assert.False(respuesta.Resultado)
        Assert.Equal("No existe registro en el INFHSYS", respuesta.Mensaje)
        Assert.Equal("anterior", conexionHotel)
    End Sub

End Class
