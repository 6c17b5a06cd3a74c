''' <summary>
''' Checks FrmInicio's load against the hotel database and the reservation counter kept in Emp. Each
''' test calls PrepararHotel and then inserts the Emp rows it needs before opening the form. With a
''' XAME1 row the label shows the hotel name. With no such row it shows a fallback text. A missing
''' server record in INFHSYS only raises a message.
''' </summary>
Public Class InicioPruebas

    <Fact>
    Public Sub Load_muestra_el_hotel_y_la_fecha_del_sistema()
        PrepararHotel()
        Ejecutar(BaseHotel, "INSERT INTO Emp (EmpCod, EmpCom, EmpAno, EmpDia) VALUES ('XAME1', 'HOTEL MIRAMAR', '2024', '0315')")
        Dim frm As FrmInicio = AbrirFormulario()
        Assert.Equal("HOTEL MIRAMAR", frm.Label1.Text)
        ' Fecha_Sistema is EmpAno followed by EmpDia, so '2024' and '0315' give 20240315.
        Assert.Equal("20240315", Fecha_Sistema)
    End Sub

    <Fact>
    Public Sub Load_sin_Emp_XAME1()
        PrepararHotel()
        Ejecutar(BaseHotel, "INSERT INTO Emp (EmpCod, EmpCom, EmpAno, EmpDia) VALUES ('XAME2', 'OTRO', '2024', '0315')")
        Assert.Equal("No hay Registro Emp", AbrirFormulario().Label1.Text)
    End Sub

    <Fact>
    Public Sub Load_sin_servidor_en_INFHSYS_lo_avisa()
        PrepararHotel()
        PrepararAccess("D", Nothing, Nothing)
        Dim frm As New FrmInicio
        Assert.Equal({"No existe registro en el INFHSYS"}, ConMensajes(AddressOf frm.Show))
        ' After the message the label still holds its designer text.
        Assert.Equal("Label1", frm.Label1.Text)
    End Sub

    <Fact>
    Public Sub Numeros_de_reserva_pedidos_a_la_vez_no_se_repiten()
        PrepararHotel()
        Ejecutar(BaseHotel, "INSERT INTO Emp (EmpCod, EmpCom, EmpAno, EmpDia, EmpRes) VALUES ('XAME1', 'HOTEL MIRAMAR', '2024', '0315', 1500)")
        AbrirFormulario()
        Dim numeros As New Concurrent.ConcurrentBag(Of String)
        Parallel.For(0, 200, Sub(i) numeros.Add(New Emp("XAME1").DameNumerodeReserva()))
        Dim dados As List(Of String) = numeros.Where(Function(n) IsNumeric(n)).ToList()
        Assert.Equal(dados.Count, dados.Distinct().Count())
        ' EmpRes must rise by one for each numeric number handed out, so 200 such numbers leave it
        ' at 1700.
        Assert.Equal({CStr(1500 + dados.Count)}, Leer("SELECT EmpRes FROM Emp"))
    End Sub

End Class
