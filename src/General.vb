' Holds program-wide state as module members: many String fields named fichero_…, server and
' database strings, shared Paises and Tarifas objects, and an OleDb connection. It also holds two
' month helpers for dates kept as strings. A module's public fields are shared, so any code that
' sets one changes it for every later reader. The date helpers turn the text into a Date with
' cambiar_fecha(…, 0, 2) and back with cambiar_fecha(…, 2, 0), so their input and output follow
' whatever format that pair uses.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Odbc

Partial Module General



    ''' <summary>
    ''' Every fichero String starts as Nothing, so code that reads one must run after the code that
    ''' assigns it.
    ''' </summary>
    Public ficheroTarifa As String
    Public ficheroNombreTarifa As String
    Public fichero_HastaMes As String
    Public fichero_temporadas As String
    Public fichero_ReservasSimultaneas As String
    Public fichero_ConfiguracionNocheSemanas As String
    Public fichero_Precio As String
    Public fichero_suplementos As String
    Public ficheroConfiguracion As String

    Public ficheroMmprecio As String



    Public VstrServidor As String
    ''' <summary>
    ''' Single Paises and Tarifas instances shared through the module, which stay Nothing until
    ''' assigned.
    ''' </summary>
    Public grstPai As Paises

    Public GrstTar As Tarifas

    'Objeto Nº DeInformes




    Public VstrSer As String
    Public vstrBdLoad As String


    ''' <summary>
    ''' Dim in a module is Private, so gDs is visible only inside General.
    ''' </summary>
    Dim gDs As DataSet


    Private _aDir_Base As String
    Private _aDir_Trabajo As String






    Public gVstrLoadDB As String



    ''' <summary>
    ''' One OleDbConnection shared by any code that uses it, so its open or closed state is shared
    ''' as well.
    ''' </summary>
    Public Conexion As System.Data.OleDb.OleDbConnection




    ''Fichero

    Public fichero_Acuerdo As String
    Public fichero_Paquetes As String
    Public fichero_PaquetesDup As String
    Public fichero_Paquetest As String
    Public fichero_NTart As String
    Public fichero_cgru As String
    Public fichero_priht As String
    Public fichero_Descuentos As String
    Public fichero_Mnt As String
    Public fichero_Parametros As String
    Public fichero_DescuentosDet As String
    Public fichero_DescuentosSuplementos As String
    Public fichero_tipoSuplemento As String
    Public fichero_tipoSuplemento2 As String

    Public fichero_InformacionSuplementos As String
    Public fichero_correspondenciaSuplementos As String
    Public fichero_tipoSuplementoCorrespondencia As String


    Public fichero_CVn As String
    Public fichero_freserva As String
    Public fichero_dsmasdup As String
    Public fichero_dsmas As String

    Public fichero_RegimenAlojamiento As String
    Public fichero_Rsegmentosdup As String
    Public fichero_Rsegmentos As String

    Public fichero_cgrupdir As String
    Public fichero_cgrupdircrs As String
    Public fichero_cgruttk As String

    Public fichero_cgrusupup As String
    Public fichero_cgrusup As String

    Public fichero_tmpAcuerdoCorrespondencia As String


    'tmp
    Public fichero_tmpDescuentosPrincipal As String
    Public fichero_tmpDescuentosDetalle As String
    Public fichero_tmpPaquetesCorrespondencia As String
    Public fichero_tmpPaquetes As String
    Public fichero_tmpAcuerdo As String

    'Margenes

    Public tblMargenes As String

    ''' <summary>
    ''' Gives the last day of the previous month. For example, 15 March 2024 goes back to 15
    ''' February 2024 and then to that month's last day, 29 February 2024, because DaysInMonth
    ''' counts leap years. Only the year and month of the input matter, so 1 March and 31 March give
    ''' the same result.
    ''' </summary>
    Public Function QuitarUnMesaUnaFecha(ByVal fechaString As String) As String
        Dim primerDia, ultimoMesAnterior As Date
        primerDia = cambiar_fecha(fechaString, 0, 2)
        ultimoMesAnterior = DateAdd(DateInterval.Month, -1, primerDia)
        ultimoMesAnterior = New Date(ultimoMesAnterior.Year, ultimoMesAnterior.Month, DateTime.DaysInMonth(ultimoMesAnterior.Year, ultimoMesAnterior.Month))
        QuitarUnMesaUnaFecha = cambiar_fecha(ultimoMesAnterior, 2, 0)
    End Function

    ''' <summary>
    ''' Returns the first day of the month, e.g. 15 March 2024 gives 1 March 2024.
    ''' </summary>
    Public Function PrimeraFechaMes(ByVal fechaString As String) As String
        Dim primerDia As Date
        ' Uses the same string-to-Date and Date-to-string pair as QuitarUnMesaUnaFecha, so both
        ' helpers accept and return the same format.
        primerDia = cambiar_fecha(fechaString, 0, 2)
        primerDia = New Date(primerDia.Year, primerDia.Month, 1)
        PrimeraFechaMes = cambiar_fecha(primerDia, 2, 0)
    End Function

End Module
