''' <summary>
''' Checks the date helpers on YYYYMMDD strings across month, leap-year and year boundaries, and
''' checks DameColorLetra beyond its twelfth entry.
''' </summary>
Public Class ReglasPruebas

    <Fact>
    Public Sub QuitarUnDiaaUnaFecha_cruza_mes_y_ano()
        Assert.Equal("20240229", QuitarUnDiaaUnaFecha("20240301"))
        Assert.Equal("20231231", QuitarUnDiaaUnaFecha("20240101"))
    End Sub

    <Fact>
    Public Sub Primer_dia_del_mes_y_ultimo_del_mes_anterior()
        Assert.Equal("20240301", PrimeraFechaMes("20240315"))
        ' Goes back from 15 March to the last day of February, which is the 29th in the leap year
        ' 2024.
        Assert.Equal("20240229", QuitarUnMesaUnaFecha("20240315"))
    End Sub

    <Fact>
    Public Sub Cambiar_fecha_0_a_2_se_lee_como_fecha()
        ' NTarC turns this text into a Date under the Spanish regional settings.
        Dim d As Date = cambiar_fecha("20240315", 0, 2)
        Assert.Equal(New Date(2024, 3, 15), d)
    End Sub

    <Fact>
    Public Sub DameColorLetra_mas_alla_de_12()
        Dim frm As New FrmInicio
        ' Index 13 lies past 12 and must still yield &HFF00.
        Assert.Equal(CLng(&HFF00), frm.DameColorLetra(13))
    End Sub

End Class
