''' <summary>
''' Reads rate records from the TAR table in the hotel database. Each query method opens its own
''' connection from the conexionHotel connection string and closes it when done. The listing methods
''' return DataSets holding a table named "Tarifas"; leerTarifa instead copies one rate's columns
''' into this object's fields, so it must run before those properties hold database values. The
''' period methods turn TarIni/TarFin pairs, or a reservation's or stay's dates, into Periodo
''' arrays. Fechas carries the Desde/Hasta strings those date lookups return.
''' </summary>
Public Class Tarifas


#Region "Propiedades"
    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property


    Private _Desde As String
    Public Property Desde() As String
        Get
            Return _Desde
        End Get
        Set(ByVal value As String)
            _Desde = value
        End Set
    End Property


    Private _Hasta As String
    Public Property Hasta() As String
        Get
            Return _Hasta
        End Get
        Set(ByVal value As String)
            _Hasta = value
        End Set
    End Property


    Private _TipoH As String
    Public Property TipoHabitacion() As String
        Get
            Return _TipoH
        End Get
        Set(ByVal value As String)
            _TipoH = value
        End Set
    End Property


    Private _Uso As String
    Public Property Uso() As String
        Get
            Return _Uso
        End Get
        Set(ByVal value As String)
            _Uso = value
        End Set
    End Property


    ''' <summary>
    ''' HH, HD, MP and PC are filled by leerTarifa from TarHH, TarHD, TarMP and TarPC.
    ''' </summary>
    Private _HH As Double
    Public Property HH() As Double
        Get
            Return _HH
        End Get
        Set(ByVal value As Double)
            _HH = value
        End Set
    End Property


    Private _HD As Double
    Public Property HD() As Double
        Get
            Return _HD
        End Get
        Set(ByVal value As Double)
            _HD = value
        End Set
    End Property


    Private _MP As Double
    Public Property MP() As Double
        Get
            Return _MP
        End Get
        Set(ByVal value As Double)
            _MP = value
        End Set
    End Property


    Private _PC As Double
    Public Property PC() As Double
        Get
            Return _PC
        End Get
        Set(ByVal value As Double)
            _PC = value
        End Set
    End Property


    ''' <summary>
    ''' _TipoDto is filled from TarClave. Each of the four discounts below pairs a Double amount
    ''' with a String read from the matching column ending in "t", such as Tar3p with Tar3pt, stored
    ''' exactly as read.
    ''' </summary>
    Private _TipoDto As String
    Public Property TipoDescuento() As String
        Get
            Return _TipoDto
        End Get
        Set(ByVal value As String)
            _TipoDto = value
        End Set
    End Property


    Private _Dto3P As Double
    Public Property Descuento3Pax() As Double
        Get
            Return _Dto3P
        End Get
        Set(ByVal value As Double)
            _Dto3P = value
        End Set
    End Property


    Private _Dto3PTipo As String
    Public Property Descuento3PaxSobre() As String
        Get
            Return _Dto3PTipo
        End Get
        Set(ByVal value As String)
            _Dto3PTipo = value
        End Set
    End Property


    Private _Dto4P As Double
    Public Property Descuento4Pax() As Double
        Get
            Return _Dto4P
        End Get
        Set(ByVal value As Double)
            _Dto4P = value
        End Set
    End Property


    Private _Dto4PTipo As String
    Public Property Descuento4PaxSobre() As String
        Get
            Return _Dto4PTipo
        End Get
        Set(ByVal value As String)
            _Dto4PTipo = value
        End Set
    End Property


    Private _Dto1N As Double
    Public Property Descuento1N() As Double
        Get
            Return _Dto1N
        End Get
        Set(ByVal value As Double)
            _Dto1N = value
        End Set
    End Property


    Private _Dto1NTipo As String
    Public Property Descuento1NSobre() As String
        Get
            Return _Dto1NTipo
        End Get
        Set(ByVal value As String)
            _Dto1NTipo = value
        End Set
    End Property


    Private _Dto2N As Double
    Public Property Descuento2N() As Double
        Get
            Return _Dto2N
        End Get
        Set(ByVal value As Double)
            _Dto2N = value
        End Set
    End Property


    Private _Dto2NTipo As String
    Public Property Descuento2NSobre() As String
        Get
            Return _Dto2NTipo
        End Get
        Set(ByVal value As String)
            _Dto2NTipo = value
        End Set
    End Property


    ''' <summary>
    ''' The three meal prices come from TarDes, TarCom and TarCena in leerTarifa.
    ''' </summary>
    Private _Desayuno As Double
    Public Property Desayuno() As Double
        Get
            Return _Desayuno
        End Get
        Set(ByVal value As Double)
            _Desayuno = value
        End Set
    End Property


    Private _Almuerzo As Double
    Public Property Almuerzo() As Double
        Get
            Return _Almuerzo
        End Get
        Set(ByVal value As Double)
            _Almuerzo = value
        End Set
    End Property


    Private _Cena As Double
    Public Property Cena() As Double
        Get
            Return _Cena
        End Get
        Set(ByVal value As Double)
            _Cena = value
        End Set
    End Property


    ''' <summary>
    ''' Unlike the String Desde/Hasta, these are DateTime values, and no method in this class
    ''' assigns them.
    ''' </summary>
    Private _DataDesde As DateTime
    Public Property DataDesde() As DateTime
        Get
            Return _DataDesde
        End Get
        Set(ByVal value As DateTime)
            _DataDesde = value
        End Set
    End Property


    Private _DataHasta As DateTime
    Public Property DataHasta() As DateTime
        Get
            Return _DataHasta
        End Get
        Set(ByVal value As DateTime)
            _DataHasta = value
        End Set
    End Property



    ''' <summary>
    ''' Holds TarTipoP, the column that leertodas filters on with the values '1', '0' and '33'.
    ''' </summary>
    Private _TipoTarifa As String
    Public Property TipoTarifa() As String
        Get
            Return _TipoTarifa
        End Get
        Set(ByVal value As String)
            _TipoTarifa = value
        End Set
    End Property

    ''' <summary>
    ''' No method here assigns this field. In the table, a non-empty Manual column marks the rows
    ''' handled by leertodasManuales, DameTarifaManual and DamePeriodosManual.
    ''' </summary>
    Private _Manual As String
    Public Property Manual() As String
        Get
            Return _Manual
        End Get
        Set(ByVal value As String)
            _Manual = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Lists rate names that have a Manual value, limited to rows whose TARFIN is not before
    ''' fdesde.
    ''' </summary>
    Public Function leertodasManuales(ByVal fdesde As String) As DataSet
        Dim mconexion As New SqlClient.SqlConnection(conexionHotel)
        Dim sdata As SqlClient.SqlDataAdapter
        Dim midtset As New DataSet
        Dim sSql As String

        mconexion.Open()
        Try

            ' DISTINCT covers the name and Manual pair. Two rows with the same name and the Manual
            ' value "A" collapse into one result row, while a different Manual value for that name
            ' gives a second row.
            sSql = "SELECT DISTINCT TarNom, Manual FROM TAR " _
                   & "WHERE Manual <> '' AND TARFIN >= @fdesde" _
                   & " ORDER BY TARNOM, Manual"

            sdata = New SqlClient.SqlDataAdapter(sSql, mconexion)
            ' Nothing becomes an empty string, so the parameter always has a value to send.
            sdata.SelectCommand.Parameters.AddWithValue("@fdesde", If(fdesde, ""))
            sdata.Fill(midtset, "Tarifas")

            sdata = Nothing
        Finally
            ' The connection closes even if Fill throws, but the exception still reaches the
            ' caller because there is no Catch.
            mconexion.Close()
        End Try

        Return midtset

    End Function

    ''' <summary>
    ''' Returns only names from rows with an empty Manual, which is the complement of
    ''' leertodasManuales for the same fdesde.
    ''' </summary>
    Public Function leertodasNOManuales(ByVal fdesde As String) As DataSet
        Dim mconexion As New SqlClient.SqlConnection(conexionHotel)
        Dim sdata As SqlClient.SqlDataAdapter
        Dim midtset As New DataSet
        Dim sSql As String

        mconexion.Open()
        Try

            sSql = "SELECT DISTINCT TarNom FROM TAR " _
                   & "WHERE Manual = '' AND TARFIN >= @fdesde" _
                   & " ORDER BY TARNOM"

            sdata = New SqlClient.SqlDataAdapter(sSql, mconexion)
            sdata.SelectCommand.Parameters.AddWithValue("@fdesde", If(fdesde, ""))
            sdata.Fill(midtset, "Tarifas")

            sdata = Nothing
        Finally
            mconexion.Close()
        End Try

        Return midtset

    End Function

    ''' <summary>
    ''' Lists distinct rate names starting with cadena, filtered by rate type.
    ''' </summary>
    Public Function leertodas(ByVal cadena As String, ByVal tipo As String) As DataSet
        Dim mconexion As New SqlClient.SqlConnection(conexionHotel)
        Dim sdata As SqlClient.SqlDataAdapter
        Dim midtset As New DataSet
        Dim sSql As String

        mconexion.Open()
        Try

            sSql = "SELECT DISTINCT TarNom FROM TAR WHERE "
            ' "H" keeps TarTipoP '1' and "P" keeps '0'. Any other tipo, including Nothing, keeps
            ' every row except type '33'.
            Select Case tipo
                Case "H"
                    sSql = sSql & "TartipoP = '1' AND "
                Case "P"
                    sSql = sSql & "TartipoP = '0' AND "
                Case Else
                    sSql = sSql & "TarTipoP <> '33' AND "
            End Select
            ' The parameter is joined with '%' inside SQL, so "Ver" matches any name beginning
            ' with Ver. An empty or Nothing cadena matches every name.
            sSql = sSql & "TarNom LIKE @cadena + '%' ORDER BY TarNom"

            sdata = New SqlClient.SqlDataAdapter(sSql, mconexion)
            sdata.SelectCommand.Parameters.AddWithValue("@cadena", If(cadena, ""))
            sdata.Fill(midtset, "Tarifas")

            sdata = Nothing
        Finally
            mconexion.Close()
        End Try

        Return midtset

    End Function

    ''' <summary>
    ''' Returns every column of the rows for one rate name and one Manual value, or Nothing if the
    ''' query fails.
    ''' </summary>
    Public Function DameTarifaManual(ByVal Nombre As String, ByVal ReservaEstancia As String) As DataSet
        Dim Consulta As String
        Dim Adaptador As SqlClient.SqlDataAdapter
        Dim datos As New DataSet

        Dim mconexion As New SqlClient.SqlConnection(conexionHotel)
        mconexion.Open()

        Try
            Consulta = "SELECT * FROM TAR WHERE Tarnom = @nombre" _
                        & " AND Manual = @manual"
            Adaptador = New SqlClient.SqlDataAdapter(Consulta, mconexion)
            Adaptador.SelectCommand.Parameters.AddWithValue("@nombre", If(Nombre, ""))
            ' ReservaEstancia is matched against the Manual column, so only rows tagged with that
            ' value are returned.
            Adaptador.SelectCommand.Parameters.AddWithValue("@manual", If(ReservaEstancia, ""))

            Adaptador.Fill(datos, "Tarifas")

            Adaptador = Nothing

        Catch ex As Exception
            ' Callers must check for Nothing, because a query error is swallowed here instead of
            ' being raised.
            datos = Nothing
        End Try

        ' The close and dispose run after the Try, so they also run when the Catch has set datos
        ' to Nothing.
        mconexion.Close()
        mconexion.Dispose()

        Return datos
    End Function

    ''' <summary>
    ''' Needs an exact match on both TarIni and TarFin, so a period that only overlaps the given one
    ''' returns an empty table.
    ''' </summary>
    Public Function DameTarifaEntreFechas(ByVal Nombre As String, ByVal desde As String, ByVal hasta As String) As DataSet
        Dim Consulta As String
        Dim Adaptador As SqlClient.SqlDataAdapter
        Dim datos As New DataSet

        Dim mconexion As New SqlClient.SqlConnection(conexionHotel)
        mconexion.Open()

        Try
            Consulta = "SELECT * FROM TAR WHERE Tarnom = @nombre" _
                        & " AND TarIni = @desde AND TarFin = @hasta"
            Adaptador = New SqlClient.SqlDataAdapter(Consulta, mconexion)
            Adaptador.SelectCommand.Parameters.AddWithValue("@nombre", If(Nombre, ""))
            Adaptador.SelectCommand.Parameters.AddWithValue("@desde", If(desde, ""))
            Adaptador.SelectCommand.Parameters.AddWithValue("@hasta", If(hasta, ""))

            Adaptador.Fill(datos, "Tarifas")

            Adaptador = Nothing

        Catch ex As Exception
            datos = Nothing
        End Try

        mconexion.Close()
        mconexion.Dispose()

        Return datos
    End Function
    ''' <summary>
    ''' Loads a rate's prices, discounts, meals and type into this instance and returns True if any
    ''' row exists for the name. With no rows it returns False and leaves the fields untouched.
    ''' </summary>
    Public Function leerTarifa(ByVal Nombre As String) As Boolean
        Dim Resultado As Boolean = False
        Dim mconexion As New SqlClient.SqlConnection(conexionHotel)
        Dim mcommand As SqlClient.SqlCommand
        mconexion.Open()
        Try

            mcommand = New SqlClient.SqlCommand("SELECT * FROM Tar WHERE TarNom = @nombre" & _
                                                    " order by TarIni, TarFin", mconexion)
            mcommand.Parameters.AddWithValue("@nombre", If(Nombre, ""))
            Dim mreader As SqlClient.SqlDataReader
            mreader = mcommand.ExecuteReader

            If mreader.HasRows = True Then

                Resultado = True

                ' Each row overwrites the same fields, so after the loop they hold the last row in
                ' TarIni, TarFin order. For example, with periods starting in January and in June,
                ' the June values remain.
                While mreader.Read

                    ' Each column value is converted implicitly to the field's type, so a DBNull
                    ' in any of these columns makes the assignment throw.
                    _HH = mreader("TarHH")
                    _HD = mreader("TarHD")
                    _MP = mreader("TarMP")
                    _PC = mreader("TarPC")


                    _TipoDto = mreader("TarClave")
                    _Dto3P = mreader("Tar3p")
                    _Dto3PTipo = mreader("Tar3pt")
                    _Dto4P = mreader("Tar4p")
                    _Dto4PTipo = mreader("Tar4pt")
                    _Dto1N = mreader("Tar1n")
                    _Dto1NTipo = mreader("Tar1nt")
                    _Dto2N = mreader("Tar2n")
                    _Dto2NTipo = mreader("Tar2nt")

                    _Desayuno = mreader("TarDes")
                    _Almuerzo = mreader("TarCom")
                    _Cena = mreader("TarCena")

                    _TipoTarifa = mreader("TarTipoP")
                End While
            End If

            mreader = Nothing
        Finally
            ' Closing the connection also ends the open reader, which is never closed on its own.
            mconexion.Close()
        End Try

        Return Resultado
    End Function
    ''' <summary>
    ''' Returns the distinct TarIni/TarFin pairs of a rate that end no earlier than fdesde, sorted
    ''' by start and then end date.
    ''' </summary>
    Public Function DamePeriodos(ByVal NombreTarifa As String, ByVal fdesde As String) As Periodo()
        Dim mconexion As New SqlClient.SqlConnection(conexionHotel)
        mconexion.Open()

        Try

            Dim mdataset As New DataSet
            Dim adapter As New SqlClient.SqlDataAdapter("SELECT DISTINCT TarIni, TarFin FROM tar " _
                                                        & "WHERE TarNom = @nombre" _
                                                        & " AND TarFin >= @fdesde" _
                                                        & " ORDER BY TarIni, TarFin", mconexion)
            adapter.SelectCommand.Parameters.AddWithValue("@nombre", If(NombreTarifa, ""))
            adapter.SelectCommand.Parameters.AddWithValue("@fdesde", If(fdesde, ""))

            adapter.Fill(mdataset, "Periodos")

            If mdataset Is Nothing Then Return Nothing
            ' The upper bound is Count - 1. Three rows give indexes 0 to 2, and zero rows give an
            ' empty array rather than Nothing.
            Dim mPeriodos(mdataset.Tables(0).Rows.Count() - 1) As Periodo
            Dim mlinea As DataRow
            Dim mindice As Integer = -1


            ' mindice starts at -1 and is incremented before use, so the first row goes to index 0
            ' and the array is filled in query order.
            For Each mlinea In mdataset.Tables(0).Rows
                mindice = mindice + 1
                Dim mperiodo As New Periodo

                mperiodo.Desde = mlinea("TarIni")
                mperiodo.Hasta = mlinea("TarFin")

                mPeriodos(mindice) = mperiodo

                mperiodo = Nothing
            Next

            Return mPeriodos
        Catch ex As Exception
            ' Any error here yields Nothing, which is distinct from the empty array returned when
            ' there are no matching rows.
            Return Nothing
        Finally
            mconexion.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns one period, or Nothing when the reservation or stay has no dates. It comes from the
    ''' reservation when tipo is "R" and, for any other tipo, from the stay named by Numero.
    ''' </summary>
    Public Function DamePeriodosManualNuevo(ByVal tipo As String, ByVal Numero As String) As Periodo()
        Dim fechas As Fechas
        ' The array always has exactly one slot, because one reservation or stay has a single date
        ' range.
        Dim mPeriodos(0) As Periodo
        Dim mperiodo As New Periodo

        ' Busco las fechas de la reserva/Estancia
        If tipo = "R" Then
            Dim reservas As New Reservas
            ' CLng raises an exception for a non-numeric Numero, and this method does not catch
            ' it.
            fechas = reservas.DameFechasReserva(CLng(Numero))
            mperiodo.Desde = fechas.Desde
            mperiodo.Hasta = fechas.Hasta
        Else
            Dim estancias As New Estancias
            ' A stay is looked up with Numero as text, while a reservation needs it as a Long.
            fechas = estancias.DameFechasEstancia(Numero)

            mperiodo.Desde = fechas.Desde
            mperiodo.Hasta = fechas.Hasta
        End If

        If mperiodo.Desde Is Nothing Then Return Nothing
        mPeriodos(0) = mperiodo

        Return mPeriodos
    End Function

    ''' <summary>
    ''' Same as DamePeriodos, but the rows are chosen by the Manual value instead of an end-date
    ''' limit, so past periods are included.
    ''' </summary>
    Public Function DamePeriodosManual(ByVal NombreTarifa As String, ByVal ReservaEstancia As String) As Periodo()
        Dim mconexion As New SqlClient.SqlConnection(conexionHotel)
        mconexion.Open()

        Try

            Dim mdataset As New DataSet
            Dim adapter As New SqlClient.SqlDataAdapter("SELECT DISTINCT TarIni, TarFin FROM tar " _
                                                        & "WHERE TarNom = @nombre" _
                                                        & " AND MANUAL = @manual" _
                                                        & " ORDER BY TarIni, TarFin", mconexion)
            adapter.SelectCommand.Parameters.AddWithValue("@nombre", If(NombreTarifa, ""))
            ' A Nothing ReservaEstancia becomes an empty string, which selects the rows with no
            ' Manual value.
            adapter.SelectCommand.Parameters.AddWithValue("@manual", If(ReservaEstancia, ""))

            adapter.Fill(mdataset, "Periodos")

            If mdataset Is Nothing Then Return Nothing
            Dim mPeriodos(mdataset.Tables(0).Rows.Count() - 1) As Periodo
            Dim mlinea As DataRow
            Dim mindice As Integer = -1


            For Each mlinea In mdataset.Tables(0).Rows
                mindice = mindice + 1
                Dim mperiodo As New Periodo

                mperiodo.Desde = mlinea("TarIni")
                mperiodo.Hasta = mlinea("TarFin")

                mPeriodos(mindice) = mperiodo

                mperiodo = Nothing
            Next

            Return mPeriodos
        Catch ex As Exception
            Return Nothing
        Finally
            mconexion.Close()
        End Try
    End Function
End Class

''' <summary>
''' A date range with both ends kept as strings; the period methods fill it from TarIni and TarFin
''' or from a Fechas result.
''' </summary>
Public Class Periodo
    Private _Desde As String
    Public Property Desde() As String
        Get
            Return _Desde
        End Get
        Set(ByVal value As String)
            _Desde = value
        End Set
    End Property


    Private _Hasta As String
    Public Property Hasta() As String
        Get
            Return _Hasta
        End Get
        Set(ByVal value As String)
            _Hasta = value
        End Set
    End Property

End Class


''' <summary>
''' The date range returned by DameFechasReserva and DameFechasEstancia, which
''' DamePeriodosManualNuevo copies field by field into a Periodo.
''' </summary>
Public Class Fechas
    Private _Desde As String
    Public Property Desde() As String
        Get
            Return _Desde
        End Get
        Set(ByVal value As String)
            _Desde = value
        End Set
    End Property


    Private _Hasta As String
    Public Property Hasta() As String
        Get
            Return _Hasta
        End Get
        Set(ByVal value As String)
            _Hasta = value
        End Set
    End Property

End Class
