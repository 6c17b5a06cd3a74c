Imports Mono.Data.Sqlite

''' <summary>
''' Lays the files that the program reads, as SQLite files under a temporary folder that the Jet
''' stand-in takes as the root of the drives (UNIDADES_JET).
''' </summary>
Module Entorno

    Public ReadOnly Raiz As String = CrearRaiz()
    Public ReadOnly BaseHotel As String = IO.Path.Combine(Raiz, "hotel.db")
    Private ReadOnly Puerto As Integer = IniciarServidor()

    Private Function CrearRaiz() As String
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "pruebas-tarifas-" & Process.GetCurrentProcess().Id)
        IO.Directory.CreateDirectory(carpeta)
        Environment.SetEnvironmentVariable("UNIDADES_JET", carpeta)
        Return carpeta
    End Function

    ''' <summary>
    ''' Starts the SQL Server stand-in on a free loopback port, over a new hotel database.
    ''' </summary>
    Private Function IniciarServidor() As Integer
        CrearBase(BaseHotel, "BaseDatosHotel.sql")
        Dim libre As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        libre.Start()
        Dim numero As Integer = CType(libre.LocalEndpoint, Net.IPEndPoint).Port
        libre.Stop()
        Dim hilo As New Threading.Thread(Sub() ServidorSql.ServidorSql.Main({numero.ToString(), BaseHotel})) With {.IsBackground = True}
        hilo.Start()
        Threading.Thread.Sleep(500)
        Return numero
    End Function

    ''' <summary>
    ''' Points the Access files at the stand-in and empties the hotel's tables.
    ''' </summary>
    Public Sub PrepararHotel()
        PrepararAccess("D", "127.0.0.1," & Puerto, "HOTEL")
        Ejecutar(BaseHotel, "DROP TRIGGER IF EXISTS NoSeGraba; DELETE FROM Emp; DELETE FROM TAR; DELETE FROM Resc; DELETE FROM Cab; " &
                 "DELETE FROM NTar; DELETE FROM NtarT; DELETE FROM NtarC; DELETE FROM NtarP")
    End Sub

    ''' <summary>
    ''' Shows a new FrmInicio, whose Load reads the files and the database. It is never closed:
    ''' closing it ends the process.
    ''' </summary>
    Public Function AbrirFormulario() As FrmInicio
        Dim frm As New FrmInicio
        frm.Show()
        Return frm
    End Function

    ''' <summary>
    ''' Runs the action (a click, a Show) while a timer closes each message box that it shows, and
    ''' returns their texts.
    ''' </summary>
    Public Function ConMensajes(ByVal accion As Action) As List(Of String)
        Dim textos As New List(Of String)
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   For Each mensaje As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is FrmInicio).ToList()
                                       textos.Add(mensaje.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(mensaje))
                                       mensaje.Close()
                                   Next
                               End Sub
        reloj.Start()
        accion()
        reloj.Stop()
        Return textos
    End Function

    ''' <summary>
    ''' The rows of a query on the hotel database, each as its values joined by "|".
    ''' </summary>
    Public Function Leer(ByVal sql As String) As List(Of String)
        Dim filas As New List(Of String)
        Using cn As New SqliteConnection("Data Source=" & BaseHotel)
            cn.Open()
            Using lector As SqliteDataReader = New SqliteCommand(sql, cn).ExecuteReader()
                While lector.Read()
                    Dim valores(lector.FieldCount - 1) As Object
                    lector.GetValues(valores)
                    filas.Add(String.Join("|", valores.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return filas
    End Function

    ''' <summary>
    ''' Creates the file anew from one of the program's scripts (copied beside the tests).
    ''' </summary>
    Public Function CrearBase(ByVal ruta As String, ByVal script As String) As String
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ruta))
        IO.File.Delete(ruta)
        Ejecutar(ruta, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, script)))
        Return ruta
    End Function

    ''' <summary>
    ''' Runs the SQL on the file, with the values bound to @p0, @p1 ...
    ''' </summary>
    Public Sub Ejecutar(ByVal ruta As String, ByVal sql As String, ParamArray valores() As Object)
        Using cn As New SqliteConnection("Data Source=" & ruta)
            cn.Open()
            Using comando As New SqliteCommand(sql, cn)
                For i As Integer = 0 To valores.Length - 1
                    comando.Parameters.AddWithValue("@p" & i, valores(i))
                Next
                comando.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Lays C:\brirerel.mdb with Cod '1' on the drive (none when letra is Nothing), and that
    ''' drive's INFHSYS.mdb with the server and catalog (none when servidor is Nothing).
    ''' </summary>
    Public Sub PrepararAccess(ByVal letra As String, ByVal servidor As String, ByVal catalogo As String)
        Dim brirerel As String = CrearBase(IO.Path.Combine(Raiz, "C", "brirerel.mdb"), "brirerel.sql")
        If letra IsNot Nothing Then Ejecutar(brirerel, "INSERT INTO brirerel VALUES ('1', @p0)", letra)
        Dim infhsys As String = CrearBase(IO.Path.Combine(Raiz, If(letra, "C"), "brirerel", "INFHSYS.mdb"), "INFHSYS.sql")
        If servidor IsNot Nothing Then Ejecutar(infhsys, "INSERT INTO con VALUES (@p0, @p1)", servidor, catalogo)
    End Sub

End Module
