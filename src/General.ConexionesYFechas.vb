' Holds shared connection settings and date-string helpers. leer_letra stores a drive letter,
' which AsignarConexiones then uses to build the Jet path to INFHSYS.mdb. It then asks sys for the
' server and database names that form conexionHotel, so leer_letra must run first. cambiar_fecha
' rearranges fixed-position date strings by format codes, and QuitarUnDiaaUnaFecha builds on it to
' step an aaaammdd date back one day.
Partial Module General
    ''' <summary>
    ''' Drive letter set by leer_letra and placed in front of ":\brirerel\INFHSYS.mdb" in
    ''' conexionHsys.
    ''' </summary>
    Public letra_servidor As String
    Public conexionHsys As String
    Public conexionHotel As String
    Public servidorH As String
    Public bdH As String
    Public Fecha_Sistema As String
    Public Sub leer_letra()
        Dim MyBrirerel As New brirerel("1")
        letra_servidor = MyBrirerel.ObtenerLetraServidor()
        MyBrirerel = Nothing
    End Sub
    ''' <summary>
    ''' Returns the RespuestaOK from sys.LeerDatosServidor. servidorH, bdH and conexionHotel change
    ''' only when its Resultado is True; otherwise they keep their previous values. Any exception
    ''' becomes Resultado False with the exception message.
    ''' </summary>
    Public Function AsignarConexiones(ByVal unidad As String) As RespuestaOK
        Dim Respuesta As RespuestaOK = New RespuestaOK
        Try
            Dim MySys As sys
            ' For example, a letter F gives Data Source=F:\brirerel\INFHSYS.mdb; an unset letter
            ' leaves the path starting with a bare colon.
            conexionHsys = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & letra_servidor & ":\brirerel\INFHSYS.mdb;"
            MySys = New sys
            Respuesta = MySys.LeerDatosServidor
            If Respuesta.Resultado Then
                servidorH = MySys.Servidor
                bdH = MySys.bd
                conexionHotel = "server=" & servidorH & ";uid=brirerel;password=YOUR_PASSWORD;database=" & bdH
            End If
            MySys = Nothing
        Catch ex As Exception
            Respuesta.Resultado = False
            Respuesta.Mensaje = ex.Message
        End Try
        Return Respuesta
    End Function
    '********************* formatos de fechas **************
    ' FORMATO_entrada...             FORMATO_salida
    '  0  :   aaaammdd                 1   #  ddmmaaaa
    '                                  2   #  dd/mm/aaaa
    '                                  3   #  dd/mm/aa
    '
    '  1  :   ddmmaaaa                 0   #  aaaammdd
    '                                  2   #  dd/mm/aaaa
    '                                  3   #  dd/mm/aa
    '
    '  2  :   dd/mm/aaaa               0   #  aaaammdd
    '                                  1   #  ddmmaaaa
    '                                  3   #  dd/mm/aa
    '
    '  3  :   dd/mm/aa                 0   #  aaaammdd
    '                                  1   #  ddmmaaaa
    '                                  2   #  dd/mm/aaaa
    '
    '  4  :   aaaa/mm/dd               0   #  aaaammdd
    '                                  2   #  dd/mm/aaaa
    '
    Public Function cambiar_fecha(ByVal wfecha As String, _
                                  ByVal formato_entrada As Integer, _
                                  ByVal formato_salida As Integer) As String
        ' Works purely by character positions, with no validation, so the input must have the
        ' exact length and separators of its format. Any pair not listed above, including the same
        ' code for input and output, leaves xfecha empty and returns an empty string.
        Dim xfecha As String = ""
        Select Case formato_entrada
            Case 0      ' formato aaaammdd
                Select Case formato_salida
                    Case 1
                        ' For example, 20240315 gives 15 + 03 + 2024 = 15032024.
                        xfecha = Microsoft.VisualBasic.Right(wfecha, 2) & wfecha.Substring(4, 2) & Microsoft.VisualBasic.Left(wfecha, 4)
                    Case 2
                        xfecha = Microsoft.VisualBasic.Right(wfecha, 2) & "/" & wfecha.Substring(4, 2) & "/" & Microsoft.VisualBasic.Left(wfecha, 4)
                    Case 3
                        ' The year is the two digits at positions 2-3, so 20240315 gives 15/03/24.
                        xfecha = Microsoft.VisualBasic.Right(wfecha, 2) & "/" & wfecha.Substring(4, 2) & "/" & wfecha.Substring(2, 2)
                End Select
            Case 1              'formato  ddmmaaaa
                Select Case formato_salida
                    Case 0
                        xfecha = Microsoft.VisualBasic.Right(wfecha, 4) & wfecha.Substring(2, 2) & Microsoft.VisualBasic.Left(wfecha, 2)
                    Case 2
                        xfecha = Microsoft.VisualBasic.Left(wfecha, 2) & "/" & wfecha.Substring(2, 2) & "/" & Microsoft.VisualBasic.Right(wfecha, 4)
                    Case 3
                        xfecha = Microsoft.VisualBasic.Left(wfecha, 2) & "/" & wfecha.Substring(2, 2) & "/" & Microsoft.VisualBasic.Right(wfecha, 2)
                End Select
            Case 2  'formato dd/mm/aaaa
                Select Case formato_salida
                    Case 0
                        xfecha = Microsoft.VisualBasic.Right(wfecha, 4) & wfecha.Substring(3, 2) & Microsoft.VisualBasic.Left(wfecha, 2)
                    Case 1
                        xfecha = Microsoft.VisualBasic.Left(wfecha, 2) & wfecha.Substring(3, 2) & Microsoft.VisualBasic.Right(wfecha, 4)
                    Case 3
                        ' Keeps "dd/mm/" and appends the two-digit year, so 15/03/2024 gives
                        ' 15/03/24.
                        xfecha = Microsoft.VisualBasic.Left(wfecha, 6) & Microsoft.VisualBasic.Right(wfecha, 2)
                End Select
            Case 3  'formato dd/mm/aa
                Select Case formato_salida
                    Case 0
                        ' The century is fixed at 20, so 15/03/24 gives 20240315 and every
                        ' two-digit year is read as 20xx.
                        xfecha = "20" & Microsoft.VisualBasic.Right(wfecha, 2) & wfecha.Substring(3, 2) & Microsoft.VisualBasic.Left(wfecha, 2)
                    Case 1
                        xfecha = Microsoft.VisualBasic.Left(wfecha, 2) & wfecha.Substring(3, 2) & "20" & Microsoft.VisualBasic.Right(wfecha, 2)
                    Case 2
                        xfecha = Microsoft.VisualBasic.Left(wfecha, 6) & "20" & Microsoft.VisualBasic.Right(wfecha, 2)
                End Select
            Case 4  'formato   aaaa/mm/dd
                Select Case formato_salida
                    Case 0
                        'cambio desde "aaaa/mm/dd" a "aaaammdd"
                        xfecha = Microsoft.VisualBasic.Left(wfecha, 4) & wfecha.Substring(5, 2) & Microsoft.VisualBasic.Right(wfecha, 2)
                    Case 2
                        xfecha = Microsoft.VisualBasic.Right(wfecha, 2) & "/" & wfecha.Substring(5, 2) & "/" & Microsoft.VisualBasic.Left(wfecha, 4)
                End Select
        End Select
        Return xfecha
    End Function
    ''' <summary>
    ''' Expects aaaammdd and returns the previous day in the same layout. For example, 20240301
    ''' gives 20240229 because Date.AddDays handles month, year and leap-year rollover.
    ''' </summary>
    Public Function QuitarUnDiaaUnaFecha(ByVal fechaAMD As String) As String
        Dim fechaDMA As Date
        'se cambia de formato para poder decrecer un número adecuado de días
        fechaDMA = cambiar_fecha(fechaAMD, 0, 2)
        fechaDMA = fechaDMA.AddDays(-1)
        ' The yyyyMMdd pattern puts the result back in the input's aaaammdd layout.
        Return fechaDMA.ToString("yyyyMMdd")
    End Function
End Module
