''' <summary>
''' Connects to the server when the form loads, shows the hotel name and reads the system date, then
''' loads tariffs into two lists and exports them into new tariff structures. btnCarga fills
''' ListBox1 with manual tariffs as "name/code" and ListBox2 with non-manual tariff names, both for
''' Fecha_Sistema. Button2 exports ListBox1 and Button1 exports ListBox2: each inserts an NTar
''' header per tariff and passes the new id to crear_temporadas, which writes seasons, a calendar,
''' per-season date ranges and price rows. Fecha_Sistema is set in Leer_nombre_hotel, so loading and
''' non-manual export depend on the load having connected first.
''' </summary>
Public Class FrmInicio

    ''' <summary>
    ''' End stops the whole application after disposing, so closing this form ends the program
    ''' rather than returning to another form.
    ''' </summary>
    Private Sub FrmInicio_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
        End
    End Sub


    ''' <summary>
    ''' leer_letra must run first because letra_servidor feeds AsignarConexiones; the hotel name and
    ''' Fecha_Sistema are read only when the connections succeed, otherwise the error is shown and
    ''' Fecha_Sistema keeps whatever value it already had.
    ''' </summary>
    Private Sub FrmInicio_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Call leer_letra()
        ' Starting unchecked means manual tariffs are priced from the number in their name unless
        ' the user ticks the box before exporting.
        CheckAndorra.Checked = False
        Dim Respuesta As RespuestaOK = AsignarConexiones(letra_servidor)

        If Respuesta.Resultado Then
            Call Leer_nombre_hotel()

        Else
            MessageBox.Show(Respuesta.Mensaje, "Error Conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub
    ''' <summary>
    ''' Sets the shared Fecha_Sistema that btnCarga and Button1 hand to Tarifas as the reference
    ''' date.
    ''' </summary>
    Sub Leer_nombre_hotel()
        Dim empresas As New Emp("XAME1")
        Label1.Text = empresas.DameNombreHotel
        Fecha_Sistema = empresas.DameFechaSistema
        empresas = Nothing
    End Sub

   
    Private Sub btnCarga_Click(sender As System.Object, e As System.EventArgs) Handles btnCarga.Click
        Dim New_ds As DataSet
        Dim new_dr As DataRow
        Dim new_dr2 As DataRow
        Dim Tar As New Tarifas
        New_ds = Tar.leertodasManuales(Fecha_Sistema)
        ListBox1.Items.Clear()

        For Each new_dr In New_ds.Tables(0).Rows

            ' The first character of the manual code decides inclusion: codes starting with "E"
            ' are always listed; for any other code the remaining characters are taken as a
            ' reservation number and listed only if that reservation is confirmed, so "R1234"
            ' checks reservation "1234". An empty code makes Substring throw.
            If new_dr("Manual").ToString.Substring(0, 1) = "E" Then
                ListBox1.Items.Add(new_dr("TarNom") & "/" & new_dr("Manual")) 'a LOS MANUAL ESTANCIA SIEMPRE LO CARGO
            Else
                Dim reserva As String = new_dr("Manual").ToString.Substring(1, new_dr("Manual").ToString.Length - 1)
                Dim NReserva As New Reservas
                If NReserva.ReservaConfirmada(reserva) Then
                    ' The "TarNom/Manual" format is what Button2 later splits on the first slash.
                    ListBox1.Items.Add(new_dr("TarNom") & "/" & new_dr("Manual"))
                End If
            End If

        Next

        New_ds = Tar.leertodasNOManuales(Fecha_Sistema)
        ListBox2.Items.Clear()
        For Each new_dr2 In New_ds.Tables(0).Rows
            ListBox2.Items.Add(new_dr2("TarNom"))
        Next

        ' Disabling the button allows only one load per form session.
        btnCarga.Enabled = False
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Dim Respuesta As RespuestaOK
        Dim nombretarifa As String = ""
        Dim reserva As String = ""
        Dim valor As Integer = 0
        Dim contador As Integer
        contador = ListBox1.Items.Count
        ' An empty list disables the button so the warning is not repeated.
        If contador = 0 Then
            Button2.Enabled = False
            MessageBox.Show("No hay ninguna tarifa Manual para Exportar", "Exportar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Dim p As Integer
        For p = 0 To ListBox1.Items.Count - 1
            nombretarifa = ListBox1.Items.Item(p).ToString
            ' InStr is 1-based, so valor is one past the slash's 0-based index: Substring(valor)
            ' starts right after the slash and Substring(0, valor - 1) stops right before it. For
            ' "MANUAL 55.00/E12", valor is 13, reserva becomes "E12" and nombretarifa becomes
            ' "MANUAL 55.00".
            valor = InStr(1, nombretarifa, "/")
            reserva = nombretarifa.Substring(valor, nombretarifa.Length - valor)
            nombretarifa = nombretarifa.Substring(0, valor - 1)
            Dim Tar As New Tarifas
            Dim varperiodos() As Periodo
            ' The code is split again into its type letter and the remaining number; a Nothing
            ' result skips the tariff without any message.
            varperiodos = Tar.DamePeriodosManualNuevo(reserva.Substring(0, 1), reserva.Substring(1, reserva.Length - 1)) 'uso este para codificar la reserva.
            'en periodos tengo los periodos que abarca la tarifa.
            If Not varperiodos Is Nothing Then
                ' The header carries the manual flag and the code; on success Respuesta.Mensaje
                ' holds the new header id.
                Dim NTar As New NTar(0, nombretarifa, True, reserva)
                Respuesta = NTar.Insertar()
                If Not Respuesta.Resultado Then
                    MessageBox.Show("Ha ocurrido un error al intentar grabar la tarifa: " & nombretarifa & "'. Error:" & Respuesta.Mensaje, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    ' Mensaje is converted implicitly to Long, so non-numeric text here would
                    ' throw.
                    Dim IdTar As Long = Respuesta.Mensaje
                    crear_temporadas(nombretarifa, IdTar, varperiodos, reserva)
                End If

            End If

        Next

        ' The success message appears even when some inserts failed, because each failure was
        ' reported and the loop moved on.
        Cursor = Cursors.Default
        MessageBox.Show("Exportacion realizada correctamente")
        ListBox1.Items.Clear()
        Button2.Enabled = False

    End Sub


    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim nombretarifa As String = ""
        Dim reserva As String = ""
        Dim Respuesta As RespuestaOK

        Dim contador As Integer
        contador = ListBox2.Items.Count
        If contador = 0 Then
            Button1.Enabled = False
            MessageBox.Show("No hay ninguna tarifa a Exportar", "Exportar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        Dim p As Integer
        ' Each listed non-manual tariff is exported independently; a failure on one does not stop
        ' the others.
        For p = 0 To ListBox2.Items.Count - 1
            nombretarifa = ListBox2.Items.Item(p).ToString
            Dim Tar As New Tarifas
            Dim varperiodos() As Periodo
            ' A Nothing result skips the tariff without any message.
            varperiodos = Tar.DamePeriodos(nombretarifa, Fecha_Sistema)
            'en periodos tengo los periodos que abarca la tarifa.
            If Not varperiodos Is Nothing Then
                ' More than 15 periods makes the tariff be reported and skipped before any header
                ' is inserted.
                If varperiodos.Length > 15 Then
                    MessageBox.Show("Ha ocurrido un error al intentar grabar la tarifa: " & nombretarifa & ". Tiene " & varperiodos.Length & " Periodos", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue For
                End If
                ' The empty code makes crear_temporadas look up prices by date range rather than
                ' by manual code.
                Dim NTar As New NTar(0, nombretarifa, False, "")
                Respuesta = NTar.Insertar()
                If Not Respuesta.Resultado Then
                    MessageBox.Show("Ha ocurrido un error al intentar grabar la tarifa: " & nombretarifa & "'. Error:" & Respuesta.Mensaje, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Dim IdTar As Long = Respuesta.Mensaje
                    crear_temporadas(nombretarifa, IdTar, varperiodos, "")
                End If

            End If

        Next

        Cursor = Cursors.Default
        MessageBox.Show("Exportacion realizada correctamente")
        ListBox2.Items.Clear()
        Button1.Enabled = False

    End Sub
    ''' <summary>
    ''' Builds everything under one header id in a fixed order: one season per period, numbered from
    ''' 1 and named "TEMP n" with colours chosen by zero-based index; then the calendar between two
    ''' dates; then each period's range marked with its season number; then price rows per season.
    ''' The number I + 1 is what links NtarT, ActualizarTemporada and NTarP.IdTemporada, so period
    ''' order determines season numbering.
    ''' </summary>
    Sub crear_temporadas(ByVal NombreTar As String, ByVal IdTar As Long, ByVal periodos() As Periodo, ByVal ReservaEstancia As String)
        Dim fechadesde As String = ""
        Dim fechahasta As String = ""
        ''Vamos a crear la temporada
        For I = 0 To periodos.Length - 1
            ' The first period's Desde and the last period's Hasta are kept; with one period both
            ' come from element 0.
            If I = 0 Then
                fechadesde = periodos(I).Desde
            End If
            If I = periodos.Length - 1 Then
                fechahasta = periodos(I).Hasta
            End If

            Dim NTemporada As New NtarT(IdTar, I + 1, "TEMP " & (I + 1), DameColorFondo(I), DameColorLetra(I))
            Dim Respuesta As RespuestaOK = NTemporada.Insertar()
            ' A failed season is reported but the remaining seasons are still inserted.
            If Not Respuesta.Resultado Then
                MessageBox.Show("Ha ocurrido un error al intentar grabar la tarifa: " & NombreTar & "'. Error:" & Respuesta.Mensaje, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Next

        ' A tariff whose name holds MANUAL has one season, and its calendar spans just that
        ' period. For the others the first four characters of the first period's Desde are taken
        ' as the year, and the calendar runs from 1 January of that year to 31 December of the
        ' year after the current one.
        If NombreTar.Length < 6 Then
            ' Names shorter than six characters cannot contain "MANUAL", so they always take the
            ' year-span calendar.
            fechadesde = fechadesde.Substring(0, 4) & "0101"
            fechahasta = (Today.Year + 1).ToString & "1231"
        Else

            ' This test finds "MANUAL" anywhere in the name, while the pricing test further down
            ' only accepts it as a prefix.
            If InStr(NombreTar, "MANUAL") <> 0 Then
                'las manuales siempre tienen una temporada.
                fechadesde = periodos(0).Desde
                fechahasta = periodos(0).Hasta
            Else
                fechadesde = fechadesde.Substring(0, 4) & "0101"
                fechahasta = (Today.Year + 1).ToString & "1231"
            End If
        End If

        Dim NTarC As New NTarC
        ' The calendar must be created before the loop below, because ActualizarTemporada assigns
        ' season numbers within it.
        NTarC.CrearEntreFechas(fechadesde, fechahasta, IdTar)

        For I = 0 To periodos.Length - 1
            Dim NTemp As New NTarC
            NTemp.ActualizarTemporada(periodos(I).Desde, periodos(I).Hasta, IdTar, I + 1)
        Next

        For I = 0 To periodos.Length - 1
            Dim Tar As New Tarifas
            Dim new_ds As DataSet
            ' With an empty code prices are read per name and period range; with a code
            ' DameTarifaManual is called with the same arguments on each pass, so every season
            ' receives the same rows.
            If ReservaEstancia = "" Then
                new_ds = Tar.DameTarifaEntreFechas(NombreTar, periodos(I).Desde, periodos(I).Hasta)
            Else
                new_ds = Tar.DameTarifaManual(NombreTar, ReservaEstancia)
            End If
           
            If Not new_ds Is Nothing Then
                For Each new_dr As DataRow In new_ds.Tables(0).Rows
                    Dim NTp As New NTarP
                    With NTp
                        .IdTarifa = IdTar
                        .IdTemporada = I + 1 'Seria la columna TARIFAS>OPCIONES
                        .IdTipoHabitacion = new_dr("TarTipo")

                        .Uso = new_dr("TarUso")
                        .TipoTarifa = new_dr("TarTipoP")
                        Dim desayuno As Double
                        Dim almuerzo As Double
                        Dim cena As Double

                        If NombreTar.Length > 6 Then
                            ' Only names longer than six characters that start with "MANUAL" and
                            ' with the Andorra box unchecked reach this branch. The price is the
                            ' text after the seventh character: "MANUAL 55.00" gives "55.00", CDbl
                            ' reads it in the current culture, Format rounds to two decimals and
                            ' the result is assigned to all four board rates.
                            If NombreTar.Substring(0, 6) = "MANUAL" And CheckAndorra.Checked = False Then

                                Dim preciomanual As Double = Format(CDbl(NombreTar.Substring(7, NombreTar.Length - 7)), "#0.00")
                                .HH = preciomanual
                                .HD = preciomanual
                                .MP = preciomanual
                                .PC = preciomanual
                                If new_dr("TarDes") <> 0 Then
                                    ' Each meal supplement is raised by 10 percent and rounded to
                                    ' two decimals, so 8 becomes 8.8; a zero supplement stays 0.
                                    desayuno = Math.Round(new_dr("TarDes") + ((new_dr("TarDes") * 10) / 100), 2)
                                    .Desayuno = desayuno
                                Else
                                    .Desayuno = 0
                                End If

                                If new_dr("TarCom") <> 0 Then
                                    almuerzo = Math.Round(new_dr("TarCom") + ((new_dr("TarCom") * 10) / 100), 2)
                                    .Almuerzo = almuerzo
                                Else
                                    .Almuerzo = 0
                                End If

                                If new_dr("TarCena") <> 0 Then
                                    cena = Math.Round(new_dr("TarCena") + ((new_dr("TarCena") * 10) / 100), 2)
                                    .Cena = cena
                                Else
                                    .Cena = 0
                                End If

                            Else ' Es un manual de Andorra
                                ' With the box checked, every rate is copied from the row
                                ' unchanged.
                                .HH = new_dr("TarHH")
                                .HD = new_dr("TarHD")
                                .MP = new_dr("TarMP")
                                .PC = new_dr("TarPC")
                                .Desayuno = new_dr("TarDes")
                                .Almuerzo = new_dr("TarCom")
                                .Cena = new_dr("TarCena")
                            End If

                        Else 'No es Manual
                            ' Non-manual tariffs, and names of six or fewer characters, copy every
                            ' rate as stored.
                            .HH = new_dr("TarHH")
                            .HD = new_dr("TarHD")
                            .MP = new_dr("TarMP")
                            .PC = new_dr("TarPC")
                            .Desayuno = new_dr("TarDes")
                            .Almuerzo = new_dr("TarCom")
                            .Cena = new_dr("TarCena")
                        End If


                        ' The same TarClave value is used as the type for all four discount kinds.
                        .TipoDto3Pax = new_dr("TarClave")
                        .TipoDto4Pax = new_dr("TarClave")
                        .TipoDto1N = new_dr("TarClave")
                        .TipoDto2N = new_dr("TarClave")
                        .Dto3Pax = new_dr("Tar3p")
                        .Dto3PaxSobre = new_dr("Tar3pt")
                        .Dto4Pax = new_dr("Tar4p")
                        .Dto4PaxSobre = new_dr("Tar4pt")
                        .Dto1N = new_dr("Tar1n")
                        .Dto1NSobre = new_dr("Tar1nt")
                        .Dto2N = new_dr("Tar2n")
                        .Dto2NSobre = new_dr("Tar2nt")
                        ' Each price row is inserted on its own; a failure is reported and the
                        ' remaining rows continue.
                        Dim Respuesta As RespuestaOK = .Insertar()
                        If Not Respuesta.Resultado Then
                            MessageBox.Show("Ha ocurrido un error al intentar grabar la tarifa: " & NombreTar & "'. Error:" & Respuesta.Mensaje, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End With
                Next
            End If
        Next


    End Sub
    ''' <summary>
    ''' Returns a fixed background value for season indexes 0 to 12, with some indexes sharing a
    ''' value; any other index, including those beyond 12 for tariffs with many periods, gets the
    ''' Case Else value.
    ''' </summary>
    Public Function DameColorFondo(ByVal indice As Integer) As Long
        Select Case indice
            Case 0
                Return &HFF00
            Case 1
                Return &HFFFF
            Case 2
                Return &H0

            Case 3
                Return &HFFFFFF
            Case 4
                Return &HFF
            Case 5
                Return &HFF0000
            Case 6
                Return &HFFFF00
            Case 7
                Return &HFF00FF
            Case 8
                Return &HFFFFFF
            Case 9
                Return &HFFFF
            Case 10
                Return &H0
            Case 11
                Return &H0
            Case 12
                Return &H0

            Case Else
                Return &HFFFFFF

        End Select
    End Function

    ''' <summary>
    ''' Returns the text colour paired with DameColorFondo for the same zero-based index; indexes
    ''' outside 0 to 12 fall to the Case Else value.
    ''' </summary>
    Public Function DameColorLetra(ByVal indice As Integer) As Long
        Select Case indice
            Case 0
                Return 0
            Case 1
                Return 0
            Case 2
                Return &HFFFFFF

            Case 3
                Return &HFF0000
            Case 4
                Return &HFFFFFF
            Case 5
                Return &HFFFFFF
            Case 6
                Return &HFFFFFF
            Case 7
                Return 0
            Case 8
                Return &HFF
            Case 9
                Return &HFF0000 'Rojo
            Case 10
                Return &HFFFF
            Case 11
                Return &HFF00FF 'Violeta
            Case 12
                Return &HFF00 'intensoverde
            Case Else

                Return &HFF00
            End Select
    End Function
End Class
