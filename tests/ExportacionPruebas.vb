Public Class ExportacionPruebas

    ''' <summary>
    ''' Twenty-three TAR columns; the VALUES list in Tar must supply exactly as many, in this order,
    ''' or SQLite rejects the insert.
    ''' </summary>
    Private Const ColumnasTar As String = "INSERT INTO TAR (TarNom, TarIni, TarFin, Manual, TarTipo, TarUso, TarTipoP, TarHH, TarHD, TarMP, TarPC, " &
        "TarDes, TarCom, TarCena, TarClave, Tar3p, Tar3pt, Tar4p, Tar4pt, Tar1n, Tar1nt, Tar2n, Tar2nt) VALUES "

    ''' <summary>
    ''' The hotel on 15 March 2024, its window loaded and its tariffs listed.
    ''' </summary>
    Private Function Cargar(ByVal ParamArray filas As Object()()) As FrmInicio
        ' Also drops the NoSeGraba trigger, so a trigger that one test creates does not reach the
        ' next.
        PrepararHotel()
        ' EmpAno and EmpDia give the hotel's day, 15 March 2024, as a year and an MMDD.
        Ejecutar(BaseHotel, "INSERT INTO Emp (EmpCod, EmpCom, EmpAno, EmpDia) VALUES ('XAME1', 'HOTEL MIRAMAR', '2024', '0315')")
        For Each fila As Object() In filas
            ' Element 0 is the SQL and the rest bind to @p0, @p1 and so on; a one-element row runs
            ' with no values.
            Ejecutar(BaseHotel, fila(0), fila.Skip(1).ToArray())
        Next
        Dim frm As FrmInicio = AbrirFormulario()
        ' Message boxes raised while loading are closed and their texts dropped; the tests check
        ' only what the lists then hold.
        ConMensajes(AddressOf frm.btnCarga.PerformClick)
        Return frm
    End Function

    ''' <summary>
    ''' A TAR row, as the SQL and its values: HH, HD, MP, PC, breakfast, lunch and dinner prices.
    ''' </summary>
    Private Function Tar(ByVal nombre As String, ByVal desde As String, ByVal hasta As String, ByVal manual As String, ByVal ParamArray precios() As Double) As Object()
        ' The fixed values fill TarTipo 2, TarUso 'D', TarTipoP '1', TarClave 'P' and the four
        ' extra pairs; the seven prices fill @p4 to @p10, TarHH through TarCena.
        Return New Object() {ColumnasTar & "(@p0, @p1, @p2, @p3, 2, 'D', '1', @p4, @p5, @p6, @p7, @p8, @p9, @p10, 'P', 10, 'S', 20, 'S', 5, 'N', 6, 'N')",
                             nombre, desde, hasta, manual}.Concat(precios.Cast(Of Object)()).ToArray()
    End Function

    ''' <summary>
    ''' Days of the calendar from 1 January 2024 to 31 December of next year.
    ''' </summary>
    Private ReadOnly DiasCalendario As Integer = (New Date(Today.Year + 1, 12, 31) - New Date(2024, 1, 1)).Days + 1

    <Fact>
    Public Sub Cargar_lista_las_manuales_confirmadas_y_las_normales_vigentes()
        ' The two R manuals differ in their Resc rows, '0' for 100 and '1' for 101, and only R100
        ' is expected in the list.
        Dim frm As FrmInicio = Cargar(
            Tar("VERANO", "20240601", "20240630", "", 50, 60, 70, 80, 5, 10, 15),
            Tar("VERANO", "20240701", "20240831", "", 55, 65, 75, 85, 5, 10, 15),
            Tar("VIEJA", "20230101", "20231231", "", 50, 60, 70, 80, 5, 10, 15),
            Tar("MANUAL 85,5", "20240610", "20240614", "R100", 50, 60, 70, 80, 5, 10, 15),
            Tar("MANUAL 90", "20240610", "20240614", "R101", 50, 60, 70, 80, 5, 10, 15),
            Tar("GRUPO", "20240701", "20240704", "E7", 50, 60, 70, 80, 5, 10, 15),
            {"INSERT INTO Resc VALUES (100, '0', '20240610', '20240615'), (101, '1', '20240610', '20240615')"})
        Assert.Equal({"GRUPO/E7", "MANUAL 85,5/R100"}, frm.ListBox1.Items.Cast(Of String)())
        ' VERANO appears once for its two periods, and VIEJA, which ended in 2023, does not
        ' appear.
        Assert.Equal({"VERANO"}, frm.ListBox2.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
        Assert.False(frm.btnCarga.Enabled)
    End Sub

    <Fact>
    Public Sub Exportar_tarifas_escribe_temporadas_calendario_y_precios()
        Dim frm As FrmInicio = Cargar(
            Tar("VERANO", "20240601", "20240630", "", 50, 60, 70, 80, 5, 10, 15),
            Tar("VERANO", "20240701", "20240831", "", 55, 65, 75, 85, 5, 10, 15))
        ' A one-element array checks that exactly one message box appeared.
        Assert.Equal({"Exportacion realizada correctamente"}, ConMensajes(AddressOf frm.Button1.PerformClick))
        Assert.Equal({"1|VERANO|False|"}, Leer("SELECT IdTarifa, Nombre, Iva, Manual FROM NTar"))
        ' One season per VERANO period, numbered from 1, each with its own colour value.
        Assert.Equal({"1|1|TEMP 1|65280|0", "1|2|TEMP 2|65535|0"}, Leer("SELECT * FROM NtarT ORDER BY IdTemp"))
        ' Season 0 takes every other calendar day: 30 days of June and 62 of July and August leave
        ' DiasCalendario less 92.
        Assert.Equal({"0|" & (DiasCalendario - 92) & "|20240101|" & (Today.Year + 1) & "1231", "1|30|20240601|20240630", "2|62|20240701|20240831"},
                     Leer("SELECT IdTemp, COUNT(*), MIN(Fecha), MAX(Fecha) FROM NtarC WHERE IdTarifa = 1 GROUP BY IdTemp"))
        ' Each season gets one NtarP row, and TarClave 'P' is written again before each of the
        ' four extra pairs, as in P|10|S.
        Assert.Equal({"1|1|2|D|1|50|60|70|80|5|10|15|P|10|S|P|20|S|P|5|N|P|6|N", "1|2|2|D|1|55|65|75|85|5|10|15|P|10|S|P|20|S|P|5|N|P|6|N"},
                     Leer("SELECT * FROM NtarP ORDER BY IdTemp"))
        Assert.Equal(0, frm.ListBox2.Items.Count)
        Assert.False(frm.Button1.Enabled)
    End Sub

    <Fact>
    Public Sub Exportar_manuales_pone_el_precio_del_nombre_y_sube_las_comidas()
        Dim frm As FrmInicio = Cargar(
            Tar("MANUAL 85,5", "20240610", "20240614", "R100", 50, 60, 70, 80, 12, 0, 20),
            {"INSERT INTO Resc VALUES (100, '0', '20240610', '20240615')"})
        Assert.Equal({"Exportacion realizada correctamente"}, ConMensajes(AddressOf frm.Button2.PerformClick))
        ' Manual tariffs are written with Iva True and their code in Manual.
        Assert.Equal({"1|MANUAL 85,5|True|R100"}, Leer("SELECT IdTarifa, Nombre, Iva, Manual FROM NTar"))
        Assert.Equal({"1|1|TEMP 1|65280|0"}, Leer("SELECT * FROM NtarT"))
        ' The calendar follows TAR's dates, 10 to 14 June, not the Resc row's end on the 15th.
        Assert.Equal({"1|5|20240610|20240614"}, Leer("SELECT IdTemp, COUNT(*), MIN(Fecha), MAX(Fecha) FROM NtarC WHERE IdTemp <> 0 GROUP BY IdTemp"))
        ' Room prices come from the name, 85,5 read as 85.5, and each meal is raised by a tenth:
        ' 12 to 13.2, 20 to 22, 0 stays 0.
        Assert.Equal({"85.5|85.5|85.5|85.5|13.2|0|22"}, Leer("SELECT TarHH, TarHD, TarMP, TarPC, TarDes, TarCom, TarCen FROM NtarP"))
        Assert.Equal(0, frm.ListBox1.Items.Count)
        Assert.False(frm.Button2.Enabled)
    End Sub

    <Fact>
    Public Sub Listas_vacias_avisan_y_desactivan_los_botones()
        Dim frm As FrmInicio = Cargar()
        ' Each button with an empty list shows its own message and nothing is written.
        Assert.Equal({"No hay ninguna tarifa a Exportar"}, ConMensajes(AddressOf frm.Button1.PerformClick))
        Assert.Equal({"No hay ninguna tarifa Manual para Exportar"}, ConMensajes(AddressOf frm.Button2.PerformClick))
        Assert.False(frm.Button1.Enabled)
        Assert.False(frm.Button2.Enabled)
        Assert.Empty(Leer("SELECT * FROM NTar"))
    End Sub

    <Fact>
    Public Sub Quince_periodos_se_exportan_y_dieciseis_se_avisan_y_se_saltan()
        Dim filas As New List(Of Object())
        ' LARGA gets 16 one-day April periods and QUINCE 15 in May.
        For dia As Integer = 1 To 16
            filas.Add(Tar("LARGA", "202404" & dia.ToString("00"), "202404" & dia.ToString("00"), "", 50, 60, 70, 80, 5, 10, 15))
            If dia <= 15 Then filas.Add(Tar("QUINCE", "202405" & dia.ToString("00"), "202405" & dia.ToString("00"), "", 50, 60, 70, 80, 5, 10, 15))
        Next
        Dim frm As FrmInicio = Cargar(filas.ToArray())
        ' LARGA is reported with its period count and skipped; the export still ends with the
        ' success message.
        Assert.Equal({"Ha ocurrido un error al intentar grabar la tarifa: LARGA. Tiene 16 Periodos", "Exportacion realizada correctamente"}, ConMensajes(AddressOf frm.Button1.PerformClick))
        ' QUINCE is the only tariff written, as IdTarifa 1.
        Assert.Equal({"1|QUINCE"}, Leer("SELECT IdTarifa, Nombre FROM NTar"))
        ' Seasons 14 and 15 take the colours of the last case.
        Assert.Equal({"14|65280", "15|65280"}, Leer("SELECT IdTemp, ColorLetra FROM NtarT WHERE IdTemp >= 14 ORDER BY IdTemp"))
        Assert.Equal(15, Leer("SELECT * FROM NtarP").Count)
    End Sub

    <Fact>
    Public Sub Una_tarifa_que_no_se_graba_se_avisa_y_sigue_la_siguiente()
        ' The trigger rejects the NTar insert for ROTA only; PrepararHotel drops it again before
        ' the next test.
        Dim frm As FrmInicio = Cargar(
            Tar("ROTA", "20240601", "20240630", "", 50, 60, 70, 80, 5, 10, 15),
            Tar("VERANO", "20240601", "20240630", "", 50, 60, 70, 80, 5, 10, 15),
            {"CREATE TRIGGER NoSeGraba BEFORE INSERT ON NTar WHEN NEW.Nombre = 'ROTA' BEGIN SELECT RAISE(ABORT, 'no se graba'); END"})
        Dim mensajes As List(Of String) = ConMensajes(AddressOf frm.Button1.PerformClick)
        Assert.Equal(2, mensajes.Count)
        Assert.StartsWith("Ha ocurrido un error al intentar grabar la tarifa: ROTA'. Error:", mensajes(0))
        Assert.Contains("no se graba", mensajes(0))
        ' VERANO still gets IdTarifa 1, and ROTA leaves no season rows behind.
        Assert.Equal({"1|VERANO"}, Leer("SELECT IdTarifa, Nombre FROM NTar"))
        Assert.Equal({"1|TEMP 1"}, Leer("SELECT IdTarifa, Nombre FROM NtarT"))
    End Sub

    <Fact>
    Public Sub Manual_de_estancia_en_Andorra_conserva_los_precios_de_TAR()
        Dim frm As FrmInicio = Cargar(
            Tar("MANUAL 85,5", "20240701", "20240704", "E7", 50, 60, 70, 80, 12, 0, 20),
            {"INSERT INTO Cab VALUES (7, '20240701', '20240705')"})
        ' With CheckAndorra checked, the E7 tariff keeps TAR's own prices, not the name price and
        ' raised meals seen for R100.
        frm.CheckAndorra.Checked = True
        Assert.Equal({"Exportacion realizada correctamente"}, ConMensajes(AddressOf frm.Button2.PerformClick))
        ' Four days, 1 to 4 July, matching TAR and stopping before the Cab row's 20240705.
        Assert.Equal({"1|4|20240701|20240704"}, Leer("SELECT IdTemp, COUNT(*), MIN(Fecha), MAX(Fecha) FROM NtarC WHERE IdTemp <> 0 GROUP BY IdTemp"))
        Assert.Equal({"50|60|70|80|12|0|20"}, Leer("SELECT TarHH, TarHD, TarMP, TarPC, TarDes, TarCom, TarCen FROM NtarP"))
    End Sub

    <Fact>
    Public Sub Manual_de_una_estancia_que_no_esta_se_salta()
        Dim frm As FrmInicio = Cargar(
            Tar("GRUPO", "20240701", "20240704", "E8", 50, 60, 70, 80, 5, 10, 15),
            Tar("MANUAL 85,5", "20240701", "20240704", "E7", 50, 60, 70, 80, 12, 0, 20),
            {"INSERT INTO Cab VALUES (7, '20240701', '20240705')"})
        Assert.Equal({"Exportacion realizada correctamente"}, ConMensajes(AddressOf frm.Button2.PerformClick))
        ' GRUPO, whose E8 has no Cab row, is skipped without a message, and MANUAL 85,5 takes
        ' IdTarifa 1.
        Assert.Equal({"1|MANUAL 85,5"}, Leer("SELECT IdTarifa, Nombre FROM NTar"))
    End Sub

End Class
