' Los modos de [VISIBLE], la confirmacion, la cancelacion, el tiempo de espera, el panel de
' administracion, el puerto que no abre y los registros, oprimiendo los botones del formulario.
Public Class Ventana

    <Theory>
    <InlineData("90000", "APROBADA", "00")>
    <InlineData("100", "RECHAZADA", "51")>
    Public Sub Modo3MuestraLaSolicitudYEsperaElOk(ByVal saldo As String, ByVal estado As String, ByVal codigo As String)
        Dim corrida As Corrida = Correr("6,20000,1234,CAJA01", "06 " & saldo & " " & Tarjeta, "espera:BELTETO_pos.lblactual.Text=1[2-9]/30|volcar|clic:BELTETO_pos.btnOk|espera:BELTETO_pos.GrpRespuesta.Top=84|volcar|clic:BELTETO_pos.btnCerrar", "[VISIBLE]=3")
        Dim espera As Dictionary(Of String, String) = corrida.Pantallas()(0), respuesta As Dictionary(Of String, String) = corrida.Pantallas()(1)
        Assert.Equal({"Monto|20000", "Clave|********", "Cod. Cajero|CAJA01"}, {espera("BELTETO_pos.lstEntrada(0)"), espera("BELTETO_pos.lstEntrada(1)"), espera("BELTETO_pos.lstEntrada(2)")})
        Assert.Equal("1", espera("BELTETO_pos.Opacity"))
        Assert.Equal({"40=000000020000", "84=1234"}, corrida.Recibido())
        Assert.Equal(estado, respuesta("BELTETO_pos.lblTipoOper.Text"))
        Assert.Equal("Respuesta|" & codigo, respuesta("BELTETO_pos.lstCampo(0)"))
        Assert.StartsWith(codigo & ",000001,411111111111,", corrida.Salida())
        Dim registro As String = File.ReadAllText(Path.Combine(corrida.Carpeta, "logserial.dat"))
        Assert.Contains(" - I-2 0 ", registro)
        Assert.Contains(" - O-2 0 ", registro)
        Assert.Contains(" - O-6 ", registro)
    End Sub

    ' Una linea en blanco tras [CONFIRMAR] no lo vuelve a SI.
    <Fact>
    Public Sub SinConfirmarEnvioSinOk()
        Dim corrida As Corrida = Correr(Venta, "00 50000 " & Tarjeta & " 40", "espera:BELTETO_pos.GrpRespuesta.Top=84|clic:BELTETO_pos.btnCerrar", "[VISIBLE]=3;[CONFIRMAR]=NO" & vbLf)
        Assert.Equal({"40=000000010000"}, corrida.Recibido())
        Assert.StartsWith("00,000001,", corrida.Salida())
    End Sub

    <Fact>
    Public Sub Modo2OcultoYTermina()
        Dim corrida As Corrida = Correr(Venta, "00 50000 " & Tarjeta & " 40", "espera:BELTETO_pos.lblTipoOper.Text=Compra|volcar", "[VISIBLE]=2")
        Assert.Equal("0", corrida.Pantallas()(0)("BELTETO_pos.Opacity"))
        Assert.StartsWith("00,000001,", corrida.Salida())
        Assert.False(File.Exists(Path.Combine(corrida.Carpeta, "logserial.dat")))
    End Sub

    <Fact>
    Public Sub CancelarDuranteLaEspera()
        Dim corrida As Corrida = Correr(Venta, "00 50000 " & Tarjeta & " 40", "espera:BELTETO_pos.lblTipoOper.Text=Compra|clic:BELTETO_pos.btncancelar|espera:BELTETO_pos.GrpError.Visible=True|volcar|clic:BELTETO_pos.btncerrar1", "[VISIBLE]=3")
        Assert.Empty(corrida.Recibido())
        Assert.Equal("99,Error en tipo de operación", corrida.Salida())
        Assert.Equal(corrida.Salida(), corrida.Pantallas()(0)("BELTETO_pos.lblerror.Text"))
    End Sub

    <Fact>
    Public Sub SinConfirmacionSeVenceElTiempo()
        Dim corrida As Corrida = Correr(Venta, "00 50000 " & Tarjeta & " 40", ajustes:="[VISIBLE]=3;[TIMEOUT]=3")
        Assert.Empty(corrida.Recibido())
        Assert.Equal("99,Se supera el tiempo de espera, operacion cancelada", corrida.Salida())
    End Sub

    <Fact>
    Public Sub Modo4PanelDeAdministracion()
        Dim corrida As Corrida = Correr(Venta, "00 50000 " & Tarjeta & " 40",
            "espera:BELTETO_pos.lblTipoOper.Text=Compra|volcar|clic:BELTETO_pos.btnadmin|volcar|clic:BELTETO_pos.btnadmin|volcar" &
            "|fija:BELTETO_pos.cmbVisible.SelectedIndex=2|fija:BELTETO_pos.lblmaxtimeout.Text=45|fija:BELTETO_pos.txtidterminal.Text=CAJA7|clic:BELTETO_pos.btnSave" &
            "|fija:BELTETO_pos.lblmaxtimeout.Text=60|fija:BELTETO_pos.lblmaxtime.Text=x|clic:BELTETO_pos.btnSave|volcar" &
            "|clic:BELTETO_pos.btncancelar|espera:BELTETO_pos.GrpError.Visible=True|clic:BELTETO_pos.btncerrar1", "[VISIBLE]=4")
        Dim pantallas As List(Of Dictionary(Of String, String)) = corrida.Pantallas()
        Assert.Equal({"1", "100", "30", "9600,N,8,1", "4", "3"}, {"lblpuertoserie.Text", "lblmaxtime.Text", "lblmaxtimeout.Text", "lblconfiguracion.Text", "txtVisible.Text", "cmbVisible.SelectedIndex"}.Select(Function(c) pantallas(0)("BELTETO_pos." & c)))
        Assert.Equal({"834", "214", "834"}, pantallas.Take(3).Select(Function(p) p("BELTETO_pos.Width")))
        Assert.Equal("3", pantallas(3)("BELTETO_pos.txtVisible.Text"))
        Assert.Equal({"[ID-TERMINAL]=CAJA7", "[PUERTO]=1", "[CONFIGURACION]=9600,N,8,1", "[SLEEP]=100", "[TIMEOUT]=45", "[VISIBLE]=3", "[CODIGOCAJERO]=0", "[ENTRADA]=IN.TXT", "[SALIDA]=OUT.TXT", "[CONFIRMAR]=SI"},
                     File.ReadAllLines(Path.Combine(corrida.Carpeta, "CONFIG.belteto")))
    End Sub

    <Fact>
    Public Sub PuertoSerialQueNoAbre()
        Dim corrida As Corrida = Correr(Venta, Nothing, "espera:BELTETO_pos.GrpError.Visible=True|volcar|clic:BELTETO_pos.btncerrar1")
        Assert.Equal("Error en la configuracion del Puerto Serial", corrida.Pantallas()(0)("BELTETO_pos.lblerror.Text"))
        Assert.Equal("99, Error en la configuracion del Puerto Serial", corrida.Salida())
        Assert.Contains("Origen: findcom", File.ReadAllText(Path.Combine(corrida.Carpeta, "error.txt")))
    End Sub

End Class
