' Cada operacion en modo 1, de la linea de IN.TXT a la de OUT.TXT, a traves del datafono de stubs/.
Public Class Operaciones

    Private Const Aprobada As String = "00,000001,411111111111,CR,VISA      ,"

    ' Con ruido, la primera copia de la respuesta llega con la suma de control errada.
    <Theory>
    <InlineData("")>
    <InlineData(" ruido")>
    Public Sub VentaAprobada(ByVal ruido As String)
        Dim corrida As Corrida = Correr(Venta, "00 50000 " & Tarjeta & " 40 41 42 44 66" & ruido)
        Assert.Equal({"40=000000010000", "41=000000001600", "42=000000008400", "44=000000000000", "66=FAC123    "}, corrida.Recibido())
        Assert.Equal(Aprobada & "000000010000,000000001600,      ,  ,000001", corrida.Salida())
    End Sub

    <Fact>
    Public Sub VentaRechazadaPorElDatafono()
        Dim corrida As Corrida = Correr(Venta, "00 9999 " & Tarjeta & " 40 41")
        Assert.Equal({"40=000000010000", "41=000000001600"}, corrida.Recibido())
        Assert.StartsWith("51,000001,", corrida.Salida())
    End Sub

    ' Linea de la caja, tipo que teclea el datafono (con lo que anuncia), lo que recibe y lo que la
    ' caja escribe tras el codigo de respuesta y la autorizacion.
    <Theory>
 <InlineData("1,123456,FAC123,1234,CAJA01", "02", "65=123456 66=FAC123 84=1234", "000000000000,000000000000")>
 <InlineData("2,50000,FAC9,1,01,1020304050,3001234,07,1234567890123,CAJA01", "01", "40=000000050000 66=FAC9 68=1 69=01 70=001020304050 71=3001234 73=07 74=1234567890123", "000000050000,000000000000")>
 <InlineData("2,50000,FAC9,2,01,1020304050,3001234,07,1234567890123,654321,CAJA01", "01", "40=000000050000 66=FAC9 68=2 69=01 70=001020304050 71=3001234 73=07 74=1234567890123 75=654321", "000000050000,000000000000")>
 <InlineData("3,1234,CAJA01", "03", "84=1234", "000000000000,000000000000")>
 <InlineData("4,25000,CAJA01", "04", "40=000000025000", "000000025000,000000000000")>
 <InlineData("5,1234,1020304050,3001234567,CAJA01", "05", "70=001020304050 71=00003001234567 84=1234", "000000000000,000000000000")>
 <InlineData("6,20000,1234,CAJA01", "06", "40=000000020000 84=1234", "000000020000,000000000000")>
 <InlineData("8,7000,CAJA01", "00", "40=000000007000", "000000007000,000000000000")>
 <InlineData("9,15000,2400,1020304050,1234,500,CAJA01", "09 40 41 70 84", "40=000000015000 41=000000002400 70=001020304050 84=1234", "000000015000,000000002400")>
 <InlineData("10,30000,0,FAC7,0,01,0,CAJA01", "00", "40=000000030000 41=000000000000 42=000000000000 44=000000000000 66=FAC7 69=01", "000000030000,000000000000")>
 <InlineData("11,10000,CLARO,123456,3001234567,CAJA01", "11", "40=000000010000 89=CLAR 92=123456 93=3001234567", "000000010000,000000000000")>
    Public Sub OperacionPorElDatafono(ByVal entrada As String, ByVal tipo As String, ByVal recibido As String, ByVal montos As String)
        Dim corrida As Corrida = Correr(entrada, Split(tipo)(0) & " 90000 " & Tarjeta & Mid(tipo, 3))
        Assert.Equal(Split(recibido, " ").Where(Function(c) c <> ""), corrida.Recibido().Select(Function(c) c.TrimEnd()))
        Assert.Equal(Aprobada & montos & ",      ,  ,000001", corrida.Salida())
    End Sub

    <Fact>
    Public Sub ConsultaDeTrackIIConLaPrimeraTramaDelDatafono()
        Dim corrida As Corrida = Correr("16,CAJA01", "08 0 " & Tarjeta & " 4111111111111111=2812101")
        Assert.Empty(corrida.Recibido())
        Assert.Equal("00,411111111111,4111111111111111=2812101", corrida.Salida())
    End Sub

    <Fact>
    Public Sub CodigoDeOperacionDesconocido()
        Dim corrida As Corrida = Correr("7,100,CAJA01", "00 50000 " & Tarjeta & " 40")
        Assert.Empty(corrida.Recibido())
        Assert.Equal("99,Error en tipo de operación", corrida.Salida())
    End Sub

    <Fact>
    Public Sub SinArchivoDeEntradaAbreLaPantallaFueraDeLinea()
        Dim corrida As Corrida = Correr(Nothing, "00 50000 " & Tarjeta & " 40", "espera:FrmOffline.Visible=True|volcar|cerrar:FrmOffline")
        Assert.Equal("99, No se encuentra archivo de entrada", corrida.Salida())
        Assert.Equal("Operación Fuera de Línea", corrida.Pantallas()(0)("FrmOffline.Label1.Text"))
        Assert.Empty(corrida.Recibido())
    End Sub

    <Fact>
    Public Sub DatafonoEnOtraOperacion()
        Dim corrida As Corrida = Correr(Venta, "02 50000 " & Tarjeta)
        Assert.Empty(corrida.Recibido())
        Assert.StartsWith("99, ERROR DE SELECCION EN DATAFONO", corrida.Salida())
    End Sub

    <Fact>
    Public Sub DatafonoCancela()
        Dim corrida As Corrida = Correr(Venta, "99 50000 " & Tarjeta)
        Assert.Equal({"40=000000010000", "93=0", "69=00"}, corrida.Recibido())
        Assert.Equal("99, La operacion termina porque se canceló manualmente o sobrepaso el tiempo de espera (Time Out)", corrida.Salida())
    End Sub

    <Fact>
    Public Sub DatafonoQueNoResponde()
        Dim corrida As Corrida = Correr(Venta, "", ajustes:="[TIMEOUT]=3")
        Assert.Equal("99,Se supera el tiempo de espera, operacion cancelada", corrida.Salida())
    End Sub

End Class
