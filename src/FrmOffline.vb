''' <summary>
''' Validates an offline sale entered on the form (reference, amount, tax, refund base, invoice),
''' packs it into the shared comma-separated string data, and sends it through procesocompra to
''' procesoppal, whose reply escribir_salida shows as a rejected or approved panel. The form talks
''' to the rest of the program only through shared state: data, timeout, tiempo_fuera, confirmar,
''' cancelar, the lstrta result table and the counter x. FrmOffline_Load must clear lstrta before
''' the first request, because escribir_salida lists entries until it meets an empty one.
''' </summary>
Public Class FrmOffline

    ''' <summary>
    ''' Reset to False at the start of each btnprocesar click and set to True by whichever check
    ''' fails first.
    ''' </summary>
    Dim hayerrores As Boolean

    Private Sub btnprocesar_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles btnprocesar.Click
        Dim tipoid As String = "CC"

        hayerrores = False

        ' The reference only has to pass IsNumeric, so values such as "1.5" or "-3" are accepted
        ' here, unlike the amount fields below.
        If Not IsNumeric(txttarjeta.Text) Then
            hayerrores = True
            txttarjeta.Focus()
            MessageBox.Show("Por favor ingrese una referencia de pago", "Datos Incompletos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' IsNumeric rejects an empty box, and the Like pattern rejects any character that is not a
        ' digit, so "1.500", "-5" and " 10" all fail while "150000" passes.
        If Not IsNumeric(txtvalor.Text) Or txtvalor.Text Like "*[!0-9]*" Then
            hayerrores = True
            txtvalor.Focus()
            MessageBox.Show("Por favor ingrese un monto válido, sin signos, sin decimales y sin formato.", "Datos Incorrectos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If Not IsNumeric(txtIva.Text) Or txtIva.Text Like "*[!0-9]*" Then
            hayerrores = True
            txtIva.Focus()
            MessageBox.Show("Por favor ingrese un valor de IVA válido, sin signos, sin decimales y sin formato.", "Datos Incorrectos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If Not IsNumeric(txtBaseDevolucion.Text) Or txtBaseDevolucion.Text Like "*[!0-9]*" Then
            hayerrores = True
            txtBaseDevolucion.Focus()
            MessageBox.Show("Por favor ingrese un valor Base de Devolución válido, sin signos, sin decimales y sin formato.", "Datos Incorrectos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If Not hayerrores Then
            ' Val compares the numbers rather than the text, so IVA "9" against a sale of "10"
            ' passes, where a string comparison would put "9" after "10".
            If Val(txtIva.Text) > Val(txtvalor.Text) Then
                hayerrores = True
                txtIva.Focus()
                MessageBox.Show("El valor del IVA no puede ser mayor al valor de la venta.", "Datos Incorrectos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If Val(txtBaseDevolucion.Text) > Val(txtvalor.Text) Then
                hayerrores = True
                txtBaseDevolucion.Focus()
                MessageBox.Show("El valor de la Base de Devolución no puede ser mayor al valor de la venta.", "Datos Incorrectos", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If


        ' Starts a new wait for the reply by stamping the start time and putting timeout back to
        ' 0; escribir_salida and btncancel end the wait by pushing timeout past MaxTimeOut.
        tiempo_fuera = Now
        timeout = 0

        ' Disabling the button stops a second submission while the request is running, and cancel
        ' becomes available for that time.
        btnprocesar.Enabled = False
        btncancel.Enabled = True

        ' Lets the form repaint the button states before procesocompra blocks the UI thread.
        Application.DoEvents()

        If Not hayerrores Then
            Try
                ' Field order is fixed: "0", amount, IVA, invoice, base; for example amount
                ' 100000, IVA 19000, invoice 123 and base 81000 give "0,100000,19000,123,81000",
                ' and ",0000" is appended when HCodCaj is non-zero.
                data = "0," + txtvalor.Text + "," + txtIva.Text + "," + txtfactura.Text + "," + txtBaseDevolucion.Text
                If HCodCaj <> 0 Then
                    data = data + ",0000"
                End If
                procesocompra()
            Catch ex As Exception
                control_error(ex.Message, "Procesando soicitud fuera de linea")
                ' Re-enabling the button lets the user correct the data and send it again after a
                ' failure.
                btnprocesar.Enabled = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets the shared flags and calls Parametros before procesoppal, which takes the shared data
    ''' string and Com; its reply string goes straight to escribir_salida.
    ''' </summary>
    Sub procesocompra()
        confirmar = True
        cancelar = False
        Parametros("COMPRA", "40")

        escribir_salida(procesoppal(data, Com))
    End Sub



    ''' <summary>
    ''' Selecting the whole text on focus means typing replaces the old value; the other GotFocus
    ''' handlers below do the same for their boxes.
    ''' </summary>
    Private Sub txttarjeta_GotFocus(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles txttarjeta.GotFocus

        txttarjeta.SelectionStart = 0
        txttarjeta.SelectionLength = Len(txttarjeta.Text)
    End Sub

    Private Sub txtid_GotFocus(ByVal sender As Object, _
                               ByVal e As System.EventArgs) _
                               Handles txtid.GotFocus

        txtid.SelectionStart = 0
        txtid.SelectionLength = Len(txtid.Text)
    End Sub

    Private Sub txtnombres_GotFocus(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles txtnombres.GotFocus

        txtnombres.SelectionStart = 0
        txtnombres.SelectionLength = Len(txtnombres.Text)
    End Sub

    Private Sub txtvalor_GotFocus(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles txtvalor.GotFocus

        txtvalor.SelectAll()
    End Sub

    Private Sub txtIva_GotFocus(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles txtIva.GotFocus

        txtIva.SelectionStart = 0
        txtIva.SelectionLength = Len(txtIva.Text)
    End Sub

    Private Sub txtfactura_GotFocus(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles txtfactura.GotFocus

        txtfactura.SelectionStart = 0
        txtfactura.SelectionLength = Len(txtfactura.Text)
    End Sub

    Private Sub txtBaseDevolucion_GotFocus(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles txtBaseDevolucion.GotFocus

        txtBaseDevolucion.SelectionStart = 0
        txtBaseDevolucion.SelectionLength = Len(txtBaseDevolucion.Text)
    End Sub


    Sub escribir_salida(ByVal data As String)
        'Detenemos el control del tiempo de espera
        timeout = MaxTimeOut + 1

        Try
            'Pintamos la salida de acuerdo a los resultados

            If Mid(data, 1, 2) <> "00" Then
                gprechazada.Top = 0
                gprechazada.Left = 0
                gprechazada.Visible = True
            Else
                gpaprobada.Top = 0
                gpaprobada.Left = 0
                ' Clear removes both the columns and the rows, so the two columns are added again
                ' on each call without duplicating.
                lstCampo.Clear()
                lstCampo.Columns.Add("Respuesta", 100, HorizontalAlignment.Left)
                lstCampo.Columns.Add("Valor", 130, HorizontalAlignment.Left)

                x = 0

                ' Rows are filled in lstrta order until the first entry whose valor is empty, so
                ' anything after a gap is not shown; Items(x) matches the row just added because
                ' the list was emptied first.
                While lstrta(x).valor <> ""
                    lstCampo.Items.Add(lstrta(x).campo)
                    lstCampo.Items(x).SubItems.Add(lstrta(x).valor)
                    x = x + 1
                End While

                gpaprobada.Visible = True
            End If
        Catch ex As Exception
            control_error(ex.Message, "Presentado resultados en pantalla")
        End Try
    End Sub


    Private Sub FrmOffline_Load(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles MyBase.Load
        Dim cnn As String

        cnn = Application.StartupPath + "\db\BELTETOCln.mdb"

        Try
            ' Empties entries 0 to 100 so that the stop-at-empty loop in escribir_salida never
            ' lists results left from an earlier request, then puts the shared counter back to 0.
            For x = 0 To 100
                lstrta(x).campo = ""
                lstrta(x).valor = ""
            Next
            x = 0
        Catch ex As Exception
            control_error(ex.Message, "Conectando DB Sistema Fuera de Linea")
        End Try

    End Sub

    Private Sub btnok1_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) _
                             Handles btnok1.Click
        Me.Close()
    End Sub

    Private Sub btnok2_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) _
                             Handles btnok2.Click
        Dispose()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the shared timeout is changed here; the Procesar and Cancelar buttons keep their
    ''' current state.
    ''' </summary>
    Private Sub btncancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles btncancel.Click

        'Detenemos el control del tiempo de espera
        timeout = MaxTimeOut + 1

    End Sub

End Class
