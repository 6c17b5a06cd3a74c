' Stand-in for the hotel's SQL Server: a TDS 7.4 listener on 127.0.0.1 that speaks just the part of
' the protocol that Mono's SqlClient uses with this program (PRELOGIN without encryption, LOGIN7
' letting any user in, SQLBatch, RPC sp_executesql, ATTENTION), and hands each statement with its
' parameters to SQLite, which does the work on one database file.
' Start: mono ServidorSql.exe <port> <database file>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Mono.Data.Sqlite

Public Module ServidorSql

    Private Base As SqliteConnection
    Private ReadOnly Cerrojo As New Object
    ' Latin1_General_CI_AS
    Private ReadOnly Intercalacion As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub Main(ByVal args() As String)
        Base = New SqliteConnection("Data Source=" & args(1))
        Base.Open()
        ' The export writes one calendar row per day: no disk sync after each one.
        Using pragma As New SqliteCommand("PRAGMA synchronous = OFF", Base)
            pragma.ExecuteNonQuery()
        End Using
        Dim escucha As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        escucha.Start()
        Console.WriteLine("ServidorSql en 127.0.0.1," & args(0) & " sobre " & args(1))
        Do
            Dim cliente As TcpClient = escucha.AcceptTcpClient()
            Dim hilo As New Threading.Thread(Sub() Atender(cliente)) With {.IsBackground = True}
            hilo.Start()
        Loop
    End Sub

    ''' <summary>
    ''' Answers one connection's messages until the client goes away.
    ''' </summary>
    Private Sub Atender(ByVal cliente As TcpClient)
        cliente.NoDelay = True
        Using cliente
            Dim flujo As NetworkStream = cliente.GetStream()
            Try
                Do
                    Dim tipo As Byte
                    Dim mensaje As Byte() = LeerMensaje(flujo, tipo)
                    If mensaje Is Nothing Then Exit Do
                    Dim respuesta As New MemoryStream
                    Select Case tipo
                        Case &H12 ' PRELOGIN: VERSION, ENCRYPTION 2 (not supported), INSTOPT, THREADID, MARS
                            respuesta.Write({0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF,
                                             15, 0, 7, &HD0, 0, 0, 2, 0, 0}, 0, 35)
                        Case &H10 ' LOGIN7: any user is let in, to the database it asks for
                            Dim bd As String = Encoding.Unicode.GetString(mensaje, BitConverter.ToUInt16(mensaje, 68), 2 * BitConverter.ToUInt16(mensaje, 70))
                            Login(respuesta, bd)
                        Case &H1 ' SQLBatch: ALL_HEADERS, then the text
                            Dim cabeceras As Integer = BitConverter.ToInt32(mensaje, 0)
                            Ejecutar(respuesta, Encoding.Unicode.GetString(mensaje, cabeceras, mensaje.Length - cabeceras), New List(Of SqliteParameter))
                        Case &H3 ' RPC
                            Rpc(respuesta, mensaje)
                        Case &H6 ' ATTENTION
                            Done(respuesta, &H20, 0)
                        Case Else
                            Exit Do
                    End Select
                    Enviar(flujo, respuesta.ToArray())
                Loop
            Catch ex As Exception
                ' The client went away, or sent what this stand-in does not speak: the connection ends.
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads the packets of one message and returns their data joined, or Nothing at the end of
    ''' the stream.
    ''' </summary>
    Private Function LeerMensaje(ByVal flujo As Stream, ByRef tipo As Byte) As Byte()
        Dim datos As New MemoryStream
        Dim cabecera(7) As Byte
        Do
            If Not LeerExacto(flujo, cabecera, 8) Then Return Nothing
            tipo = cabecera(0)
            Dim paquete(cabecera(2) * 256 + cabecera(3) - 9) As Byte
            If Not LeerExacto(flujo, paquete, paquete.Length) Then Return Nothing
            datos.Write(paquete, 0, paquete.Length)
        Loop Until (cabecera(1) And 1) = 1
        Return datos.ToArray()
    End Function

    Private Function LeerExacto(ByVal flujo As Stream, ByVal bufer As Byte(), ByVal cuantos As Integer) As Boolean
        Dim leidos As Integer = 0
        While leidos < cuantos
            Dim n As Integer = flujo.Read(bufer, leidos, cuantos - leidos)
            If n = 0 Then Return False
            leidos += n
        End While
        Return True
    End Function

    ''' <summary>
    ''' Sends a reply as packets of type 4 of at most 8000 bytes, the last one with status 1.
    ''' </summary>
    Private Sub Enviar(ByVal flujo As Stream, ByVal datos As Byte())
        Dim desde As Integer = 0
        Dim numero As Byte = 1
        Do
            Dim cuantos As Integer = Math.Min(7992, datos.Length - desde)
            Dim ultimo As Boolean = desde + cuantos = datos.Length
            Dim largo As Integer = cuantos + 8
            flujo.Write({4, If(ultimo, 1, 0), CByte(largo >> 8), CByte(largo And &HFF), 0, 0, numero, 0}, 0, 8)
            flujo.Write(datos, desde, cuantos)
            desde += cuantos
            numero = CByte((numero + 1) And &HFF)
            If ultimo Then Exit Do
        Loop
    End Sub

    Private Sub Login(ByVal s As MemoryStream, ByVal bd As String)
        ' ENVCHANGE 1: database, new and old
        Dim nombre As Byte() = BVarChar(bd)
        s.WriteByte(&HE3) : Escribir(s, CUShort(2 + nombre.Length)) : s.WriteByte(1) : s.Write(nombre, 0, nombre.Length) : s.WriteByte(0)
        ' ENVCHANGE 7: collation
        s.WriteByte(&HE3) : Escribir(s, CUShort(8)) : s.WriteByte(7) : s.WriteByte(5) : s.Write(Intercalacion, 0, 5) : s.WriteByte(0)
        ' LOGINACK: interface 1, TDS 7.4, program name, version
        Dim programa As Byte() = BVarChar("ServidorSql")
        s.WriteByte(&HAD) : Escribir(s, CUShort(9 + programa.Length)) : s.WriteByte(1)
        s.Write({&H74, 0, 0, 4}, 0, 4) : s.Write(programa, 0, programa.Length) : s.Write({15, 0, 7, &HD0}, 0, 4)
        Done(s, 0, 0)
    End Sub

    ''' <summary>
    ''' sp_executesql: the statement, its declarations, then each value under its @name.
    ''' </summary>
    Private Sub Rpc(ByVal s As MemoryStream, ByVal m As Byte())
        Dim p As Integer = BitConverter.ToInt32(m, 0)
        If BitConverter.ToUInt16(m, p) <> &HFFFF OrElse BitConverter.ToUInt16(m, p + 2) <> 10 Then
            ErrorSql(s, "Sólo se admite sp_executesql")
            Return
        End If
        p += 6
        Dim valores As New List(Of SqliteParameter)
        While p < m.Length
            Dim nombre As String = Encoding.Unicode.GetString(m, p + 1, 2 * m(p))
            p += 1 + 2 * m(p) + 1
            valores.Add(New SqliteParameter(nombre, LeerValor(m, p)))
        End While
        Dim sql As String = valores(0).Value
        valores.RemoveRange(0, 2)
        Ejecutar(s, sql, valores)
    End Sub

    ''' <summary>
    ''' Reads one parameter's TYPE_INFO and value: NVARCHAR, INTN, FLTN or BITN; a NULL gives
    ''' DBNull.
    ''' </summary>
    Private Function LeerValor(ByVal m As Byte(), ByRef p As Integer) As Object
        Dim tipo As Byte = m(p)
        Select Case tipo
            Case &HE7
                Dim largo As Integer = BitConverter.ToUInt16(m, p + 8)
                p += 10
                If largo = &HFFFF Then Return DBNull.Value
                p += largo
                Return Encoding.Unicode.GetString(m, p - largo, largo)
            Case &H26, &H6D, &H68
                Dim largo As Integer = m(p + 2)
                p += 3 + largo
                Select Case largo
                    Case 0 : Return DBNull.Value
                    Case 1 : Return CLng(m(p - 1))
                    Case 2 : Return CLng(BitConverter.ToInt16(m, p - 2))
                    Case 4 : Return If(tipo = &H6D, CDbl(BitConverter.ToSingle(m, p - 4)), CLng(BitConverter.ToInt32(m, p - 4)))
                    Case Else : Return If(tipo = &H6D, BitConverter.ToDouble(m, p - 8), BitConverter.ToInt64(m, p - 8))
                End Select
        End Select
        Throw New NotSupportedException("Tipo TDS no admitido: 0x" & tipo.ToString("X2"))
    End Function

    ''' <summary>
    ''' Runs the statement on SQLite and writes its result (COLMETADATA, ROWs, DONE), its row count,
    ''' or its error.
    ''' </summary>
    Private Sub Ejecutar(ByVal s As MemoryStream, ByVal sql As String, ByVal valores As List(Of SqliteParameter))
        Dim nombres As New List(Of String)
        Dim filas As New List(Of Object())
        Dim afectadas As Integer
        Try
            SyncLock Cerrojo
                Using comando As New SqliteCommand(sql, Base)
                    comando.Parameters.AddRange(valores.ToArray())
                    Using lector As SqliteDataReader = comando.ExecuteReader()
                        For i As Integer = 0 To lector.FieldCount - 1
                            nombres.Add(lector.GetName(i))
                        Next
                        While lector.Read()
                            Dim fila(lector.FieldCount - 1) As Object
                            lector.GetValues(fila)
                            filas.Add(fila)
                        End While
                        lector.Close()
                        afectadas = lector.RecordsAffected
                    End Using
                End Using
            End SyncLock
        Catch ex As Exception
            ErrorSql(s, ex.Message)
            Return
        End Try
        If nombres.Count = 0 Then
            Done(s, &H10, afectadas)
            Return
        End If
        ' Each column's type is that of its first value that is not NULL: 1, 2, 4 or 8 for INTN,
        ' -1 for FLTN, 0 for NVARCHAR.
        Dim anchos(nombres.Count - 1) As Integer
        s.WriteByte(&H81) : Escribir(s, CUShort(nombres.Count))
        For i As Integer = 0 To nombres.Count - 1
            Dim columna As Integer = i
            Dim primero As Object = filas.Select(Function(f) f(columna)).FirstOrDefault(Function(v) Not IsDBNull(v))
            anchos(i) = Ancho(primero)
            s.Write({0, 0, 0, 0, 1, 0}, 0, 6)
            Select Case anchos(i)
                Case 0 : s.WriteByte(&HE7) : Escribir(s, CUShort(8000)) : s.Write(Intercalacion, 0, 5)
                Case -1 : s.WriteByte(&H6D) : s.WriteByte(8)
                Case Else : s.WriteByte(&H26) : s.WriteByte(CByte(anchos(i)))
            End Select
            Dim nombre As Byte() = BVarChar(nombres(i))
            s.Write(nombre, 0, nombre.Length)
        Next
        For Each fila As Object() In filas
            s.WriteByte(&HD1)
            For i As Integer = 0 To fila.Length - 1
                Dim v As Object = fila(i)
                If IsDBNull(v) Then
                    If anchos(i) = 0 Then Escribir(s, CUShort(&HFFFF)) Else s.WriteByte(0)
                ElseIf anchos(i) = 0 Then
                    Dim texto As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                    Escribir(s, CUShort(texto.Length)) : s.Write(texto, 0, texto.Length)
                ElseIf anchos(i) = -1 Then
                    s.WriteByte(8) : s.Write(BitConverter.GetBytes(Convert.ToDouble(v)), 0, 8)
                Else
                    s.WriteByte(CByte(anchos(i))) : s.Write(BitConverter.GetBytes(Convert.ToInt64(v)), 0, anchos(i))
                End If
            Next
        Next
        Done(s, &H10, filas.Count)
    End Sub

    Private Function Ancho(ByVal v As Object) As Integer
        If v Is Nothing Then Return 0
        Select Case Type.GetTypeCode(v.GetType())
            Case TypeCode.Boolean, TypeCode.Byte : Return 1
            Case TypeCode.Int16 : Return 2
            Case TypeCode.Int32 : Return 4
            Case TypeCode.Int64 : Return 8
            Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal : Return -1
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' ERROR (class 16) then DONE with the error bit, which SqlClient raises as SqlException.
    ''' </summary>
    Private Sub ErrorSql(ByVal s As MemoryStream, ByVal mensaje As String)
        Dim texto As Byte() = Encoding.Unicode.GetBytes(mensaje)
        Dim servidor As Byte() = BVarChar("ServidorSql")
        s.WriteByte(&HAA) : Escribir(s, CUShort(4 + 1 + 1 + 2 + texto.Length + servidor.Length + 1 + 4))
        s.Write(BitConverter.GetBytes(50000), 0, 4) : s.WriteByte(1) : s.WriteByte(16)
        Escribir(s, CUShort(mensaje.Length)) : s.Write(texto, 0, texto.Length)
        s.Write(servidor, 0, servidor.Length) : s.WriteByte(0) : s.Write(BitConverter.GetBytes(1), 0, 4)
        Done(s, &H2, 0)
    End Sub

    Private Sub Done(ByVal s As MemoryStream, ByVal estado As UShort, ByVal filas As Long)
        s.WriteByte(&HFD) : Escribir(s, estado) : Escribir(s, CUShort(0)) : s.Write(BitConverter.GetBytes(filas), 0, 8)
    End Sub

    Private Sub Escribir(ByVal s As MemoryStream, ByVal valor As UShort)
        s.Write(BitConverter.GetBytes(valor), 0, 2)
    End Sub

    Private Function BVarChar(ByVal texto As String) As Byte()
        Return New Byte() {CByte(texto.Length)}.Concat(Encoding.Unicode.GetBytes(texto)).ToArray()
    End Function

End Module
