' La pantalla fuera de linea (FrmOffline), que se abre cuando no hay solicitud que leer.
Public Class FueraDeLinea

    Private Function Digitar(ByVal tarjeta As String, ByVal valor As String, ByVal iva As String, ByVal base As String) As String
        Return "espera:FrmOffline.Visible=True|fija:FrmOffline.txttarjeta.Text=" & tarjeta & "|fija:FrmOffline.txtvalor.Text=" & valor &
               "|fija:FrmOffline.txtIva.Text=" & iva & "|fija:FrmOffline.txtfactura.Text=F77|fija:FrmOffline.txtBaseDevolucion.Text=" & base & "|clic:FrmOffline.btnprocesar"
    End Function

    <Fact>
    Public Sub VentaAprobada()
        Dim corrida As Corrida = Correr(Nothing, "00 50000 " & Tarjeta & " 40 41 42 66", Digitar("123", "20000", "3200", "16800") & "|espera:FrmOffline.gpaprobada.Visible=True|volcar|clic:FrmOffline.btnok2")
        Assert.Equal({"40=000000020000", "41=000000003200", "42=000000016800", "66=F77"}, corrida.Recibido().Select(Function(c) c.TrimEnd()))
        Dim pantalla As Dictionary(Of String, String) = corrida.Pantallas()(0)
        Assert.Equal({"Respuesta|00", "Monto|000000020000"}, {pantalla("FrmOffline.lstCampo(0)"), pantalla("FrmOffline.lstCampo(5)")})
        Assert.Equal("False", pantalla("FrmOffline.gprechazada.Visible"))
    End Sub

    <Theory>
    <InlineData("00 100 " & Tarjeta & " 40")>
    <InlineData("")>
    Public Sub VentaRechazadaOCancelada(ByVal datafono As String)
        Dim cancelar As String = If(datafono = "", "|clic:FrmOffline.btncancel", "")
        Dim corrida As Corrida = Correr(Nothing, datafono, Digitar("123", "20000", "3200", "16800") & cancelar & "|espera:FrmOffline.gprechazada.Visible=True|volcar|clic:FrmOffline.btnok1")
        Assert.Equal("False", corrida.Pantallas()(0)("FrmOffline.gpaprobada.Visible"))
    End Sub

    <Fact>
    Public Sub RevisaLosCamposUnoPorUno()
        Dim revisar As String = "|espera:MessageBoxForm.Visible=True|volcar|cerrar:MessageBoxForm|"
        Dim corrida As Corrida = Correr(Nothing, "00 50000 " & Tarjeta & " 40",
            Digitar("abc", "x", "x", "x") & revisar & Digitar("123", "x", "x", "x") & revisar & Digitar("123", "20000", "x", "x") & revisar &
            Digitar("123", "20000", "3200", "x") & revisar & Digitar("123", "20000", "20001", "0") & revisar & Digitar("123", "20000", "0", "20001") & revisar &
            Digitar("123", "-20000", "3200", "16800") & revisar & Digitar("123", "20000", "3200.5", "16800") & revisar & Digitar("123", "20000", "3200", "16,800") & revisar &
            "cerrar:FrmOffline")
        Assert.Equal({"txttarjeta: Por favor ingrese una referencia de pago",
                      "txtvalor: Por favor ingrese un monto válido, sin signos, sin decimales y sin formato.",
                      "txtIva: Por favor ingrese un valor de IVA válido, sin signos, sin decimales y sin formato.",
                      "txtBaseDevolucion: Por favor ingrese un valor Base de Devolución válido, sin signos, sin decimales y sin formato.",
                      "txtIva: El valor del IVA no puede ser mayor al valor de la venta.",
                      "txtBaseDevolucion: El valor de la Base de Devolución no puede ser mayor al valor de la venta.",
                      "txtvalor: Por favor ingrese un monto válido, sin signos, sin decimales y sin formato.",
                      "txtIva: Por favor ingrese un valor de IVA válido, sin signos, sin decimales y sin formato.",
                      "txtBaseDevolucion: Por favor ingrese un valor Base de Devolución válido, sin signos, sin decimales y sin formato."},
                     corrida.Pantallas().Select(Function(p) p("FrmOffline.Activo") & ": " & p("MessageBoxForm.msgbox_text")))
        Assert.Empty(corrida.Recibido())
    End Sub

End Class
