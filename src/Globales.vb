Imports System.Net.Mail
Imports System.IO
Imports System.Net
Imports System.Net.Dns
Imports System.IO.Ports
Imports System.Math



Module Globales

    ''' <summary>
    ''' Fixed 11-character prefix at the start of every request body that interfase builds, ahead of
    ''' the six-character operation code. interfase also compares 11 characters of the terminal's
    ''' answer frame against it, to spot a frame that is a new request rather than an answer.
    ''' </summary>
    Private Const header As String = "60000000001"

    ''' <summary>
    ''' Win32 SetWindowPos from user32; here it is used only through SetTopMostWindow, to change a
    ''' window's z-order.
    ''' </summary>
    Public Declare Function SetWindowPos Lib "user32" _
    (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer _
    , ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, _
    ByVal wFlags As Integer) As Integer
    '    the following constants determine the
    '    placement of the window
    Public Const SWP_NOMOVE As Long = 2
    Public Const SWP_NOSIZE As Long = 1
    ''' <summary>
    ''' With both no-move and no-size set, SetWindowPos ignores the zero position and size arguments
    ''' and changes only the z-order.
    ''' </summary>
    Public Const FLAGS As Long = SWP_NOMOVE Or SWP_NOSIZE
    ''' <summary>
    ''' Special insert-after handles: -1 puts the window above all non-topmost windows, and -2
    ''' places it back among normal windows.
    ''' </summary>
    Public Const HWND_TOPMOST As Long = -1
    Public Const HWND_NOTOPMOST As Long = -2


    ''' <summary>
    ''' Returns the SetWindowPos result when making the window topmost. The Long handle is widened
    ''' to IntPtr for the API call.
    ''' </summary>
    Public Function SetTopMostWindow(ByVal hwnd As Long _
        , ByVal Topmost As Boolean) As Long
        '    this function sets the window to be on top
        If Topmost Then
            SetTopMostWindow = SetWindowPos(hwnd, HWND_TOPMOST, 0, 0, _
                    0, 0, FLAGS)
        Else
            'or not
            SetTopMostWindow = SetWindowPos(hwnd, HWND_NOTOPMOST, 0, 0, _
                    0, 0, FLAGS)
            ' On the not-topmost path the API result is discarded, so callers always receive 0 on
            ' that path.
            SetTopMostWindow = 0
        End If

    End Function

    ''' <summary>
    ''' Name/value pair for one decoded response field. campo receives the readable name from
    ''' NOM_CAMPO and valor the raw text extracted by Emf_.
    ''' </summary>
    Structure lstrespuesta
        Dim campo As String
        Dim valor As String
    End Structure

    ''' <summary>
    ''' 101 slots (indices 0 to 100). interfase blanks all of them before parsing a response, and
    ''' Emf_ fills them in call order through the shared index x.
    ''' </summary>
    Public lstrta(100) As lstrespuesta
    Public En_Proceso As Boolean
    ''' <summary>
    ''' cancelar is checked once at the start of interfase; when it is set, no serial traffic
    ''' happens and the "99" cancel text is returned.
    ''' </summary>
    Public cancelar As Boolean
    ''' <summary>
    ''' timeout is a pass counter, not a time. Input_ increments it while waiting for the byte after
    ''' ETX, and its error handler pushes it above MaxTimeOut; whenever it exceeds MaxTimeOut, the
    ''' read loops give up and return "TO".
    ''' </summary>
    Public timeout As Double
    ''' <summary>
    ''' Maxtime comes from the [SLEEP] key and sets how many iterations the busy delay loops in
    ''' Input_ and Send_ run. MaxTimeOut comes from [TIMEOUT].
    ''' </summary>
    Public Maxtime As Double
    Public MaxTimeOut As Double
    ''' <summary>
    ''' Counts bare NACK answers to a request in interfase; after three, the transaction is
    ''' abandoned.
    ''' </summary>
    Public reintentos As Byte
    ''' <summary>
    ''' Protocol control bytes: STX opens a frame, ETX closes its body and is followed by one LRC
    ''' byte, ACK/NACK acknowledge a frame, and FS starts each field.
    ''' </summary>
    Private Const STX As Integer = &H2
    Private Const ETX As Char = ChrW(&H3)
    Private Const ACK As Integer = &H6
    Private Const NACK As Integer = &H15
    Private Const FS As Char = ChrW(&H1C)

    ''' <summary>
    ''' Read from [CODIGOCAJERO]. When it equals 1, interfase adds the cashier code (field 33) to
    ''' most requests; sale and "otros aportes" requests include it only when the terminal's first
    ''' frame listed field 33.
    ''' </summary>
    Public HCodCaj As Byte
    Public puerto As String
    ''' <summary>
    ''' Serial settings text "baud,parity,databits,stopbits", split by findcom; puerto holds the COM
    ''' number only.
    ''' </summary>
    Public setcom As String
    ''' <summary>
    ''' Read from [VISIBLE]; log_serial writes the trace file only when it is greater than 2.
    ''' </summary>
    Public modoVisible As Byte
    Public fileInput As String
    Public fileOutput As String
    Public realpuerto As String
    Public nuevaconf As String
    Public puertoIP As String
    Public dirIP As String
    Public cerrando As Integer
    ''' <summary>
    ''' Field counter: reset by datos_entrada and interfase, incremented by asigna_valor and Emf_.
    ''' </summary>
    Public numcampos As Integer
    Public id_terminal As String
    Public tiempo_fuera As Date
    Public tiempo_fuera_linea As Date
    Public fueradelinea As New FrmOffline
    Public enlinea As Boolean = True
    Public mostrarCancel As Boolean = True
    Public AEntrada As String
    Public ASalida As String
    Public Confirmacion As String
    Public confirmar As Boolean
    Public data As String = ""
    Public BufferPrevio As String = ""
    Public mensaje_entrada As String
    Public mensaje_salida As String
    ''' <summary>
    ''' Operation code text taken from the first comma field of the request. interfase compares it
    ''' both with strings such as "0" and with numbers such as 0 and 16, relying on VB's implicit
    ''' conversion.
    ''' </summary>
    Public operacion As String
    ''' <summary>
    ''' Field values named with the protocol field code as suffix. Request values are written by
    ''' asigna_valor (cut to field width), and several are overwritten by Emf_ with the terminal's
    ''' answer.
    ''' </summary>
    Public Monto_40 As String
    Public iva_41 As String
    Public factura_66 As String
    Public recibo_65 As String
    Public clave_84 As String
    Public tipoaut_68 As String
    Public tipodoc_69 As String
    Public documento_70 As String
    Public Telefono_71 As String
    Public banco_73 As String
    Public cuenta_74 As String
    Public cheque_75 As String
    Public base_dev_42 As String
    Public cod_cajero_33 As String
    Public Operador_89 As String
    Public celular_93 As String
    Public clave_cel_92 As String
    Public estado As String
    Public imp_consumo_44 As String
    Public propina_43 As String
    Public trak2_93 As String
    Public cod_rta_00 As String
    Public cod_aut_01 As String
    Public cod_rrn_77 As String
    Public cod_terminal_78 As String
    Public cod_almacen_79 As String
    Public fecha_80 As String
    Public hora_81 As String
    Public valor_bono_85 As String
    Public puntos_86 As String
    Public bono_87 As String
    Public tarjeta_30 As String
    Public tipo_cta_34 As String
    Public franquicia_35 As String
    Public cuotas_67 As String
    Public WS_PHP As Boolean = False
    Public WS_ASP As Boolean = False
    Public verifico As Boolean = False
    ''' <summary>
    ''' posentrada is the number of FS-introduced fields that Input_ found in the last accepted
    ''' frame, and camposEntrada holds their two-character codes in frame order; buscarEntrada reads
    ''' them.
    ''' </summary>
    Public posentrada As Integer = 0
    Public camposEntrada(30) As String
    ''' <summary>
    ''' Parametros replaces camposParametros with the comma list configured for an operation.
    ''' posParametros is the running index into the request fields while datos_entrada consumes only
    ''' the configured ones for a sale.
    ''' </summary>
    Public posParametros As Integer = 0
    Public camposParametros(30) As String
    ''' <summary>
    ''' Shared write index into lstrta. interfase resets it to 0, and each Emf_ call uses and
    ''' advances it.
    ''' </summary>
    Public x As Integer
    Public consecutivoInterno As Long
    Public autorizado As String
    Public vencimiento As String
    Public licencia As String
    Public version As String
    Public Const llave As String = "<CLAVE_SECRET>"
    Public ultima_verificacion As Date

    ''' <summary>
    ''' Returns True if any code from index 0 through posentrada matches. Slot posentrada is one
    ''' past the last code written; after Input_ re-dimensions the array it holds Nothing, which VB
    ''' compares equal to "". Example: a frame with fields 40 and 41 gives posentrada 2, so
    ''' buscarEntrada("41") is True and buscarEntrada("66") is False.
    ''' </summary>
    Function buscarEntrada(ByVal campo As String) As Boolean
        Dim cont As Integer = 0
        buscarEntrada = False
        For cont = 0 To posentrada
            If camposEntrada(cont) = campo Then buscarEntrada = True
        Next

    End Function

    ''' <summary>
    ''' Unlike buscarEntrada, scans the whole array up to its current upper bound, which changes
    ''' whenever Parametros assigns a new Split result.
    ''' </summary>
    Function BuscarParametros(ByVal campo As String) As Boolean
        Dim cont As Integer = 0
        BuscarParametros = False
        For cont = 0 To UBound(camposParametros)
            If camposParametros(cont) = campo Then BuscarParametros = True
        Next

    End Function
    ''' <summary>
    ''' Runs one terminal transaction on the configured port and returns a comma-separated answer
    ''' whose first item is the response code, or "99, ..." text on failure. The terminal speaks
    ''' first: its first frame states which operation it selected, and that must agree with
    ''' operacion. Except for polling, a request frame is then sent with Send_ and the answer frame
    ''' is read with Input_, whose fields are extracted by Emf_. The port is closed on every return
    ''' path except the exception handler.
    ''' </summary>
    Function interfase(ByRef Com As SerialPort) As String
        Dim llamada As String = ""
        Dim ok As Boolean = False
        Dim checksum As String = ""
        Dim i As Integer = 0
        Dim mensaje As String = ""
        Dim resp As String = ""
        Dim BufferPrevio As String = ""
        Dim byteenviado As Byte
        Dim t As String = ""
        Dim q As String = ""
        Dim rta As String = ""

        Try
            If cancelar Then
                mensaje = "99, La operacion termina porque se canceló manualmente"
                interfase = mensaje

                Exit Function
            End If

            ' The port is closed at the end of each transaction, so it is normally reopened here
            ' with the settings loaded by configurar. findcom handles its own errors, so a port
            ' that fails to open is only noticed by the reads that follow.
            If Not Com.IsOpen Then
                Try
                    findcom(puerto, setcom, Com)
                Catch ex As Exception

                End Try
            End If

            Application.DoEvents()
            ' First frame from the terminal. Characters 16-17 hold the operation type: a frame is
            ' STX, two length bytes, the 11-character header, then the six-character code. For the
            ' code "002000", Mid(resp, 16, 2) therefore reads "02".
            resp = Input_(Com)

            'determinar cancelar 
            If Mid(resp, 16, 2) = "99" Then
                ' Reached when the terminal reports type "99" (cancellation). Only operations 0
                ' and 10 build a body for the reply here, with field 69 set to "00" or "99"
                ' respectively.
                If operacion = 0 Then
                    llamada = header & "000000"
                    If HCodCaj = 1 Then
                        llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                    End If
                    llamada = llamada + CAMPO("40", 12, Monto_40) + CAMPO("93", 1, "0")
                    llamada = llamada + CAMPO("69", 2, "00")
                End If

                If operacion = 10 Then
                    llamada = header & "100000"
                    If HCodCaj = 1 Then
                        llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                    End If
                    llamada = llamada + CAMPO("40", 12, Monto_40) + CAMPO("93", 1, "0")
                    llamada = llamada + CAMPO("69", 2, "99")
                End If


                ' Framing shared by every request: two BCD length bytes from bcd, the body, then
                ' ETX. The LRC is computed over all of that and appended, and STX is put in front
                ' last so it stays out of the checksum, matching the check in Input_.
                llamada = bcd(llamada) & llamada & ETX

                checksum = LRC(llamada)
                llamada = Chr(STX) & llamada & checksum


                byteenviado = Send_(llamada, Com)

                Application.DoEvents()
                'Esperamos la respuesta del datafono

                resp = Input_(Com)
                ' Builds a space-separated hex dump of the reply so that a byte pattern can be
                ' searched as text.
                For i = 1 To Len(resp)
                    q = q & Hex(Asc(Mid(resp, i, 1))) & " "
                Next
                ' Looks for a fixed hex byte pattern in the dump and reads the two hex digits that
                ' follow it after a space. "31" turns the reply into the time-out marker "TO",
                ' which is handled below.
                If Mid(q, InStr(q, "36 30 30 30 30 30 30 30 30 30 31") + Len("36 30 30 30 30 30 30 30 30 30 31") + 1, 2) = "31" Then
                    resp = "TO"
                End If
            End If

            mensaje = ""
            t = ""

            ' Maps the cashier's operation to the type code the terminal must have reported.
            ' Operations 8 and 10 both expect the sale type "00", and 16 expects "08". Any other
            ' value leaves t empty, so the check below rejects it.
            Select Case operacion
                Case "0"
                    'venta
                    t = "00"
                Case "1"
                    'anulacion
                    t = "02"
                Case "2"
                    'devolucion
                    t = "01"
                Case "3"
                    'cierre de cajero
                    t = "03"
                Case "4"
                    'cierre de datafono
                    t = "04"
                Case "5"
                    'adelantos
                    t = "05"
                Case "6"
                    'check
                    t = "06"
                Case "8"
                    'propina
                    t = "00"
                Case "9"
                    'Otros aportes
                    t = "09"
                Case "10"
                    'propina
                    t = "00"
                Case "11"
                    'BONOS
                    t = "11"
                Case "16"
                    t = "08"
            End Select

            ' Mismatch handling: "TO" (from Input_ or the cancel branch above) gets the time-out
            ' text, and anything else gets the selection error. termina_comunicacion sends four
            ' NACKs before the port is closed.
            If Mid(resp, 16, 2) <> t Then
                If resp = "TO" Then
                    mensaje = "99, La operacion termina porque se canceló manualmente o sobrepaso el tiempo de espera (Time Out)"
                Else
                    mensaje = "99, ERROR DE SELECCION EN DATAFONO. Inconsistencia en el tipo de operacion seleccionado entre la caja y el datafono"
                End If

                termina_comunicacion(Com)
                Com.Close()

                interfase = mensaje
                Exit Function
            End If


            reintentos = 0
            ' For polling (type "08") no request is sent; the terminal's first frame is itself
            ' parsed as the answer below.
            If t <> "08" Then
                ok = False
                ' The body is rebuilt on every pass. Send_ returns 0 when acknowledged, 1 after
                ' three unanswered sends (abort at once) and 2 on a bare NACK, which counts a
                ' retry; the loop stops after three NACKs.
                Do
                    Select Case operacion
                        Case "0"
                            'venta
                            t = "00"
                            llamada = header & "000000"
                            ' A sale includes only the fields that the terminal's first frame
                            ' listed, so the request mirrors what the terminal asked for; most
                            ' other operations send fixed field lists.
                            If buscarEntrada("33") Then llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            If buscarEntrada("40") Then llamada = llamada + CAMPO("40", 12, Monto_40)
                            If buscarEntrada("41") Then llamada = llamada + CAMPO("41", 12, iva_41)
                            If buscarEntrada("42") Then llamada = llamada + CAMPO("42", 12, base_dev_42)
                            If buscarEntrada("44") Then llamada = llamada + CAMPO("44", 12, imp_consumo_44)
                            If buscarEntrada("66") Then llamada = llamada + CAMPO("66", 10, factura_66)
                        Case "1"
                            'anulacion
                            t = "02"
                            llamada = header & "002000"
                            If HCodCaj = 1 Then
                                llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            End If
                            llamada = llamada + CAMPO("65", 6, recibo_65) + CAMPO("66", 10, factura_66) + CAMPO("84", 4, clave_84)
                        Case "2"
                            'devolucion
                            t = "01"
                            llamada = header & "001000"
                            If HCodCaj = 1 Then
                                llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            End If
                            llamada = llamada + CAMPO("40", 12, Monto_40) + CAMPO("66", 10, factura_66) + CAMPO("68", 1, tipoaut_68) + CAMPO("69", 1, tipodoc_69) + CAMPO("70", 12, documento_70) + CAMPO("71", 7, Telefono_71) + CAMPO("73", 2, banco_73) + CAMPO("74", 13, cuenta_74)
                            ' Val returns a number and "2" is converted for the comparison. The
                            ' cheque number is therefore added only for authorizer type 2,
                            ' matching the extra input field that datos_entrada reads in that
                            ' case.
                            If Val(tipoaut_68) = "2" Then
                                llamada = llamada + CAMPO("75", 6, cheque_75)
                            End If
                        Case "3"
                            'cierre de cajero
                            t = "03"
                            llamada = header & "103000"
                            If HCodCaj = 1 Then
                                llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            End If
                            llamada = llamada + CAMPO("84", 4, clave_84)
                        Case "4"
                            'cierre de datafono
                            t = "04"
                            llamada = header & "104000"
                            If HCodCaj = 1 Then
                                llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            End If
                            llamada = llamada + CAMPO("40", 12, Monto_40)
                        Case "5"
                            'adelantos
                            t = "05"
                            llamada = header & "105000"
                            If HCodCaj = 1 Then
                                llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            End If
                            llamada = llamada + CAMPO("70", 12, documento_70) + CAMPO("71", 14, Telefono_71) + CAMPO("84", 4, clave_84)
                        Case "6"
                            'check
                            t = "06"
                            llamada = header & "106000"
                            If HCodCaj = 1 Then
                                llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            End If
                            llamada = llamada + CAMPO("40", 12, Monto_40) + CAMPO("84", 4, clave_84)
                        Case "8"
                            'propina 
                            'se cambia a venta
                            t = "00"
                            ' Operation 8 is sent with the same code as operation 10, carrying
                            ' only the amount and the optional cashier code.
                            llamada = header & "100000"
                            If HCodCaj = 1 Then
                                llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            End If
                            llamada = llamada + CAMPO("40", 12, Monto_40)
                        Case "9"
                            'Otros aportes
                            t = "09"
                            llamada = header & "109000"

                            If buscarEntrada("33") Then llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            If buscarEntrada("40") Then llamada = llamada + CAMPO("40", 12, Monto_40)
                            If buscarEntrada("41") Then llamada = llamada + CAMPO("41", 12, iva_41)
                            If buscarEntrada("44") Then llamada = llamada + CAMPO("44", 12, imp_consumo_44)
                            If buscarEntrada("70") Then llamada = llamada + CAMPO("70", 12, documento_70)
                            If buscarEntrada("84") Then llamada = llamada + CAMPO("84", 4, clave_84)

                        Case "10"
                            'propina 
                            'se cambia a venta
                            t = "00"
                            llamada = header & "100000"
                            If HCodCaj = 1 Then
                                llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            End If
                            llamada = llamada + CAMPO("40", 12, Monto_40) + CAMPO("41", 12, iva_41) + CAMPO("42", 12, base_dev_42) + CAMPO("44", 12, imp_consumo_44) + CAMPO("66", 10, factura_66) + CAMPO("69", 2, tipodoc_69)
                        Case "11"
                            'BONOS
                            t = "11"
                            llamada = header & "011000"
                            If HCodCaj = 1 Then
                                llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                            End If
                            llamada = llamada + CAMPO("40", 12, Monto_40) + CAMPO("89", 12, Operador_89) + CAMPO("92", 12, clave_cel_92) + CAMPO("93", 10, celular_93)
                        Case "16"
                            'polling
                            t = "08"
                            llamada = header & "008000"
                            llamada = llamada + CAMPO("33", 10, cod_cajero_33)
                    End Select

                    llamada = bcd(llamada) & llamada & ETX

                    checksum = LRC(llamada)
                    llamada = Chr(STX) & llamada & checksum

                    byteenviado = Send_(llamada, Com)
                    If byteenviado = 0 Then ok = True
                    If byteenviado = 1 Then
                        Com.Close()
                        interfase = "99, Falla de comunicacion con el datafono, No responde !!"
                        Exit Function
                    End If
                    If byteenviado = 2 Then reintentos += 1
                Loop While Not ok And reintentos < 3


                ' Reached only after three NACKs; the port is closed without the closing NACK
                ' burst.
                If reintentos >= 3 Then
                    Com.Close()
                    interfase = "99, Falla de comunicacion con el datafono, No responde !!"
                    Exit Function
                End If

                '3. Recepción de la respuesta de “autorizado con congestión” o error de comunicación
                '---------------------------------------------------------------------------------
                resp = Input_(Com)

                mensaje = ""
                ' resp is the answer to the request, already ACKed and checked by Input_; it may
                ' also be "TO", or an empty string after three bad checksums. If these 11
                ' characters equal header, the terminal has sent a new request instead of
                ' answering, so the transaction is aborted.
                If Mid(resp, 3, 11) = header Then
                    termina_comunicacion(Com)
                    Com.Close()

                    interfase = "99, Error de datos de comunicacion con el datafono, se recibio una solicitud antes de resolver la anterior transaccion. El sistema cancela la operación"
                    Exit Function
                End If

            End If

            ' Clears all 101 name/value slots so nothing from an earlier transaction remains. It
            ' then resets x and numcampos so the Emf_ calls below fill the slots from 0 in call
            ' order.
            x = 0
            Do
                lstrta(x).campo = ""
                lstrta(x).valor = ""
                x = x + 1
            Loop While x <= 100
            x = 0
            numcampos = 0
            For i = 1 To Len(resp)
                q = q & Hex(Asc(Mid(resp, i, 1))) & " "
            Next

            'Mirar que es lo que hay que pasar a la caja-----------------------------
            rta = ""

            If operacion <> 16 Then
                ' Builds the answer in a fixed order (00, 01, 30, 34, 35, 40, 41, 65, 67, 77).
                ' formatoN zero-pads numbers to width and formatoA space-pads text, and each Emf_
                ' call also stores its pair in lstrta. Example: code "00", authorization "A1B2"
                ' and amount "1500" make the line start "00,A1B2  ," with the amount later
                ' appearing as "000000001500". Missing fields become blanks of the same width.
                rta = formatoN(Emf_(resp, "00"), 2) & "," & formatoA(Emf_(resp, "01"), 6) & "," & formatoA(Emf_(resp, "30"), 12) & "," & formatoA(Emf_(resp, "34"), 2) & "," & formatoA(Emf_(resp, "35"), 10) & "," & formatoN(Emf_(resp, "40"), 12) & "," & formatoN(Emf_(resp, "41"), 12)

                rta = rta + "," + formatoN(Emf_(resp, "65"), 6) + "," + formatoN(Emf_(resp, "67"), 2) + "," + formatoN(Emf_(resp, "77"), 6)
            Else
                ' Polling answers a fixed "00" plus the card field (width 12) and field 93 (width
                ' 30).
                rta = "00," + formatoA(Emf_(resp, "30"), 12) + "," + formatoA(Emf_(resp, "93"), 30)
            End If

            ' formatoN returns spaces when field 00 is absent or not numeric, so "  " means the
            ' reply carried no response code. t is "08" for polling, which converts to 8 in this
            ' comparison, so polling is exempt.
            If formatoN(Emf_(resp, "00"), 2) = "  " And Not t = 8 Then
                rta = "99, Error de datos en la comunicacion con el datafono. Por favor realice nuevamente la operacion."
                termina_comunicacion(Com)
            End If

            Com.Close()
            interfase = rta
        Catch ex As Exception
            ' Any exception is written to error.txt by control_error, and the caller gets a
            ' generic "99" text.
            control_error(ex.Message, "Interfase")

            interfase = "99, Error de datos en la comunicacion con el datafono"
        End Try

    End Function

    ''' <summary>
    ''' Reads one frame from the terminal, verifies its LRC and answers ACK or NACK, allowing up to
    ''' three bad frames. Returns the frame from STX through the LRC byte with zero bytes replaced
    ''' by "0", "TO" on time-out or error, or "" when all three frames failed the checksum. As a
    ''' side effect, it records the frame's field codes in camposEntrada/posentrada, which interfase
    ''' uses to build a sale request.
    ''' </summary>
    Public Function Input_(ByRef com As SerialPort) As String

        Dim ok As Boolean = False

        Dim bytelectura As Integer
        Dim intentos As Integer = 0
        Dim DataInput As String
        Dim j As Integer
        Dim i As Integer
        Dim n As Integer

        Dim k As Integer
        Dim l As Integer
        Dim m As Integer

        Dim mensaje As String
        Dim result As String
        Dim ErrorHandler As Boolean


        ' The handler at ControlError covers every statement below, including the serial reads and
        ' writes.
        On Error GoTo ControlError
        mensaje = ""
        result = ""

        If timeout = 0 Then
            tiempo_fuera = Now
        End If

        Do

            ' Inner wait: drains whatever has arrived, with DoEvents keeping the UI responsive. It
            ' ends when the buffer holds both STX and ETX and nothing more is pending, or when
            ' timeout exceeds MaxTimeOut; this loop does not itself increment timeout.
            Do
                ' Busy-wait delay: computing random numbers Maxtime times only spends time. It
                ' also ends early once timeout exceeds MaxTimeOut.
                For j = 1 To Maxtime
                    Randomize()
                    k = Int(j * Rnd() + 1)

                    If timeout > MaxTimeOut Then

                        Exit For
                    End If
                Next

                Application.DoEvents()

                While com.BytesToRead <> 0
                    If ErrorHandler = True Then

                        Exit While
                    End If
                    mensaje = mensaje & com.ReadExisting
                    Application.DoEvents()
                End While
            Loop While (Not (Len(mensaje) > 0 And InStr(1, mensaje, Chr(STX), vbBinaryCompare) > 0 And InStr(1, mensaje, ETX, vbBinaryCompare) > 0 And com.BytesToRead = 0 Or timeout > MaxTimeOut))

            If timeout > MaxTimeOut Then
                log_serial("I", "TimeOut")
                Return "TO"
            End If

            log_serial("I", mensaje)

            ' The LRC byte follows ETX. When ETX is the last character received, the loop below
            ' keeps reading, counting each pass in timeout, until at least one more byte arrives.
            If Len(mensaje) <= InStr(1, mensaje, ETX, vbBinaryCompare) Then

                Do

                    Application.DoEvents()
                    While com.BytesToRead <> 0
                        If ErrorHandler = True Then
                            Exit While
                        End If
                        mensaje = mensaje & com.ReadExisting
                        Application.DoEvents()
                    End While

                    log_serial("I", mensaje)
                    timeout = timeout + 1
                Loop While (Not (timeout > MaxTimeOut Or Len(mensaje) > InStr(1, mensaje, ETX, vbBinaryCompare)))

                If timeout > MaxTimeOut Then
                    log_serial("I", "TimeOut")
                    Return "TO"
                End If
            End If

            mostrarCancel = False

            ' Keeps the frame from the first STX through the byte after the first ETX, dropping
            ' any leading noise. Example: STX at 3 and ETX at 42 give Mid(mensaje, 3, 41), whose
            ' last character is the LRC.
            mensaje = Mid(mensaje, InStr(1, mensaje, Chr(STX), vbBinaryCompare), InStr(1, mensaje, ETX, vbBinaryCompare) - InStr(1, mensaje, Chr(STX), vbBinaryCompare) + 2)

            If Asc(Mid(mensaje, 1, 1)) = STX Then
                ' The checksum covers the characters after STX up to and including ETX, the same
                ' span that interfase checksums when sending.
                If Mid(mensaje, Len(mensaje), 1) = LRC(Mid(mensaje, 2, Len(mensaje) - 2)) Then
                    ok = True
                End If
            End If

            ' Bad frame: a NACK asks the terminal to resend, and the buffer is emptied so the next
            ' pass starts clean.
            If Not ok Then

                For j = 1 To Maxtime
                    Randomize()
                    k = Int(j * Rnd() + 1)

                    If timeout > MaxTimeOut Then

                        Exit For
                    End If
                Next

                com.Write(Chr(NACK))
                log_serial("O", Chr(NACK))
                For j = 1 To Maxtime
                    Randomize()
                    k = Int(j * Rnd() + 1)

                    If timeout > MaxTimeOut Then

                        Exit For
                    End If
                Next
                intentos += 1
                mensaje = ""
            Else

                For j = 1 To Maxtime
                    Randomize()
                    k = Int(j * Rnd() + 1)

                    If timeout > MaxTimeOut Then

                        Exit For
                    End If
                Next

                com.Write(Chr(ACK))
                log_serial("O", Chr(ACK))

                For j = 1 To Maxtime
                    Randomize()
                    k = Int(j * Rnd() + 1)

                    If timeout > MaxTimeOut Then

                        Exit For
                    End If
                Next

            End If

            Application.DoEvents()
        Loop While Not (ok Or intentos >= 3)

        ' Pause after the frame is accepted, twice the usual delay.
        For j = 1 To (Maxtime * 2)
            Randomize()
            k = Int(j * Rnd() + 1)
        Next

        DataInput = ""
        posentrada = 0
        ' Fresh 31-slot array. Each FS byte is followed by the field's two-character code, and the
        ' codes are stored in order.
        ReDim camposEntrada(30)
        For k = 1 To Len(mensaje)
            DataInput = DataInput & Hex(Asc(Mid(mensaje, k, 1))) & " "
            ' Hex returns uppercase digits, so the FS byte matches "1C".
            If Hex(Asc(Mid(mensaje, k, 1))) = "1C" Or Hex(Asc(Mid(mensaje, k, 1))) = "1c" Then
                camposEntrada(posentrada) = Mid(mensaje, k + 1, 2)
                posentrada = posentrada + 1
            End If
        Next
        bytelectura = 0
        ' Zero bytes become the character "0", which covers the zero byte after every field code
        ' and any zero length byte. Emf_ reads values from the fifth character of a field and
        ' measures them by delimiter distance, so it is not affected.
        For n = 1 To Len(mensaje)
            'si el dato de mensaje es vacio, se asigna 0
            bytelectura = Asc(Mid(mensaje, n, 1))
            If bytelectura > 0 Then
                result = result & Mid(mensaje, n, 1)
            Else
                result = result & "0"
            End If
        Next

        Return result

' On any error, timeout is set above MaxTimeOut. This call returns "TO", and the wait loops of
' later Input_ calls also end at once while timeout stays there. The user is shown a connection
' message and the error is logged.
ControlError:
        timeout = MaxTimeOut + 1
        ErrorHandler = True
        MessageBox.Show("Error al intentar conectar el datafono. Por favor verifique las conexiones.", "Error de conexiones", MessageBoxButtons.OK, MessageBoxIcon.Error)
        control_error("Error al intentar conectar el datafono. Por favor verifique las conexiones. " & Err.Description, "Input_")
        log_serial("I", "TimeOut")
        Return "TO"


    End Function


    ''' <summary>
    ''' Four NACKs in a row are the signal used to end the exchange on error; nothing is sent if the
    ''' port is already closed.
    ''' </summary>
    Public Sub termina_comunicacion(ByRef com As SerialPort)
        If com.IsOpen Then
            com.Write(Chr(NACK))
            log_serial("O", Chr(NACK))
            com.Write(Chr(NACK))
            log_serial("O", Chr(NACK))
            com.Write(Chr(NACK))
            log_serial("O", Chr(NACK))
            com.Write(Chr(NACK))
            log_serial("O", Chr(NACK))
        End If

    End Sub

    ''' <summary>
    ''' Encodes one request field as FS, the two-character code, a zero byte, a byte holding the
    ''' width, then the value. Numeric codes are zero-padded to the width through Format; empty
    ''' becomes 0, and non-numeric text makes CDbl throw. Other codes are space-padded on the right
    ''' and are not cut when longer than the width. Example: CAMPO("40", 12, "1500") gives FS "40"
    ''' 0x00 0x0C "000000001500".
    ''' </summary>
    Public Function CAMPO(ByVal ncampo As String, ByVal tamano As Long, ByVal valor As String) As String
        Dim Char_ As Long = 0
        Dim relleno As String = ""
        Dim i As Integer = 0
        If ncampo = "40" Or ncampo = "41" Or ncampo = "42" Or ncampo = "44" Or ncampo = "43" Or ncampo = "01" Or ncampo = "70" Or ncampo = "71" Or ncampo = "74" Or ncampo = "75" Or ncampo = "65" Then
            relleno = ""
            For i = 1 To tamano
                relleno = relleno & "0"
            Next
            If valor = "" Then
                valor = "0"
            End If
            Return FS & ncampo & Chr(0) & Chr(tamano) & Format(CDbl(valor), relleno)
        Else
            relleno = ""
            For i = 1 To tamano - Len(valor)
                relleno = relleno & " "
            Next
            Return FS & ncampo & Chr(0) & Chr(tamano) & valor & relleno
        End If

    End Function


    ''' <summary>
    ''' Returns the value of field CAMPO from a frame, or "" if it is absent, and also records it in
    ''' lstrta(x) and in the matching global. FS and ETX act as delimiters. campo2 collects the
    ''' characters since the previous delimiter, so when the next delimiter arrives it holds code,
    ''' zero byte, length byte and value.
    ''' </summary>
    Public Function Emf_(ByVal sChar_ As String, ByVal CAMPO As String) As String
        Dim I_ As Integer = 0
        Dim F_ As Integer = 0
        Dim Hex_ As String = ""
        Dim strTemp As String = ""
        Dim i As Integer
        Dim inicio As Integer = 0
        Dim final As Integer = 0
        Dim tam As Integer = 0
        Dim campo2 As String = ""
        Dim septable As Char

        Dim valor As String = ""

        For i = 1 To Len(sChar_)

            strTemp = strTemp & Hex(Asc(Mid(sChar_, i, 1)))

            If Chr(Asc(Mid(sChar_, i, 1))) = FS Or Chr(Asc(Mid(sChar_, i, 1))) = ETX Then
                ' The first delimiter only marks the start; the text before it (length bytes,
                ' header and operation code) is discarded.
                If inicio = 0 Then
                    inicio = i
                    campo2 = ""
                Else
                    F_ = i
                    If Mid(campo2, 1, 2) = CAMPO Then
                        Try
                            tam = Asc(Mid(campo2, 3, 1))
                            ' The value length comes from the distance between delimiters, not
                            ' from the length byte read just before. The field spans final+1 to
                            ' i-1, which is i - final - 1 characters, minus four for code, zero
                            ' and length. Example: delimiters at 20 and 37 give 12 value
                            ' characters starting at position 5 of campo2.
                            tam = i - final - 5
                            If tam > 0 Then
                                valor = Mid(campo2, 5, tam)
                            Else
                                valor = ""
                            End If

                        Catch ex As Exception
                            campo2 = ""

                            GoTo control_error_
                        End Try

                        ' After a match the loop exits without updating final. The check below
                        ' therefore repeats the same computation with the same i and yields the
                        ' same value.
                        Exit For
control_error_:
                    Else
                        campo2 = ""
                    End If
                End If
                final = i
            Else


                campo2 = campo2 & Mid(sChar_, i, 1)

            End If

        Next

        ' Also covers text after the last delimiter. After a full loop, i is Len + 1, and this
        ' trailing text is normally just the LRC byte, which does not match a code.
        If Mid(campo2, 1, 2) = CAMPO Then
            Try
                tam = Asc(Mid(campo2, 3, 1))
                tam = i - final - 5
                If tam > 0 Then
                    valor = Mid(campo2, 5, tam)
                Else
                    valor = ""
                End If

            Catch
                valor = ""
            End Try
        Else
            valor = ""

        End If
        ' Every call takes a slot, even when the field is missing, so the lstrta order follows the
        ' order of the Emf_ calls in interfase.
        lstrta(x).campo = NOM_CAMPO(CAMPO)
        lstrta(x).valor = valor

        x = x + 1
        numcampos = numcampos + 1

        ' Only these codes are copied back into globals; others are only returned and recorded in
        ' lstrta.
        Select Case CAMPO
            Case "33"
                cod_cajero_33 = valor
            Case "78"
                cod_terminal_78 = valor
            Case "79"
                cod_almacen_79 = valor
            Case "35"
                franquicia_35 = valor
            Case "30"
                tarjeta_30 = valor

            Case "65"
                recibo_65 = valor

            Case "77"
                cod_rrn_77 = valor
            Case "01"

                cod_aut_01 = valor
            Case "40"
                Monto_40 = valor
            Case "41"
                iva_41 = valor
            Case "42"
                base_dev_42 = valor
            Case "43"
                propina_43 = valor
            Case "93"
                trak2_93 = valor
        End Select

        Emf_ = valor
    End Function


    ''' <summary>
    ''' Longitudinal check character: the XOR of all character codes. Example: "AB" gives 0x41 Xor
    ''' 0x42 = 0x03. An empty string gives Chr(0).
    ''' </summary>
    Public Function LRC(ByVal sChar_ As String) As String
        Dim i As Integer = 0
        Dim Char_ As Integer = 0

        For i = 1 To Len(sChar_)
            Char_ = Char_ Xor Asc(Mid(sChar_, i, 1))
        Next i
        LRC = Chr(Char_)
    End Function


    ''' <summary>
    ''' Two-byte packed BCD length. The length is written as four decimal digits, and each pair is
    ''' packed as high digit * 16 + low digit. Example: length 123 gives "01" and "23", so the bytes
    ''' 0x01 and 0x23. The Chr then Asc round trip on each pair only turns the two digits back into
    ''' a number.
    ''' </summary>
    Public Function bcd(ByVal sChar_ As String) As String
        Dim Hex_1 As String = Chr(Mid(Format(Len(sChar_), "0000"), 1, 2))
        Dim Hex_2 As String = Chr(Mid(Format(Len(sChar_), "0000"), 3, 2))

        bcd = Chr(Val(Mid(Format(Asc(Hex_1), "00"), 1, 1)) * 16 + Val(Mid(Format(Asc(Hex_1), "00"), 2, 1))) _
            & Chr(Val(Mid(Format(Asc(Hex_2), "00"), 1, 1)) * 16 + Val(Mid(Format(Asc(Hex_2), "00"), 2, 1)))
    End Function


    ''' <summary>
    ''' Readable field names for lstrta. Unknown codes become "(xx) Desconocido" rather than raising
    ''' an error.
    ''' </summary>
    Public Function NOM_CAMPO(ByVal CAMPO As String) As String

        'Función para retornar los nombres de los campos

        Select Case CAMPO
            Case "00"
                NOM_CAMPO = "Respuesta"
            Case "01"
                NOM_CAMPO = "Autorizacion"
            Case "30"
                NOM_CAMPO = "Tarjeta"
            Case "33"
                NOM_CAMPO = "Cod. Cajero"
            Case "34"
                NOM_CAMPO = "T.Cuenta"
            Case "35"
                NOM_CAMPO = "Franquicia"
            Case "40"
                NOM_CAMPO = "Monto"
            Case "41"
                NOM_CAMPO = "Iva"
            Case "42"
                NOM_CAMPO = "Base Dev"
            Case "43"
                NOM_CAMPO = "Propina"
            Case "44"
                NOM_CAMPO = "Imp. Consumo"
            Case "45"
                NOM_CAMPO = "Otro"
            Case "65"
                NOM_CAMPO = "N° Recibo"
            Case "66"
                NOM_CAMPO = "N° Factura"
            Case "67"
                NOM_CAMPO = "Cuotas"
            Case "68"
                NOM_CAMPO = "T. Autorizador"
            Case "69"
                NOM_CAMPO = "T. Documento"
            Case "70"
                NOM_CAMPO = "N° Documento"
            Case "71"
                NOM_CAMPO = "Telefono"
            Case "73"
                NOM_CAMPO = "Cod. Banco"
            Case "74"
                NOM_CAMPO = "Cuenta"
            Case "75"
                NOM_CAMPO = "N° Cheque"
            Case "77"
                NOM_CAMPO = "RRN"
            Case "78"
                NOM_CAMPO = "Terminal"
            Case "79"
                NOM_CAMPO = "Establecimiento"
            Case "80"
                NOM_CAMPO = "Fecha"
            Case "81"
                NOM_CAMPO = "Hora"
            Case "82"
                NOM_CAMPO = "Det.Cheque Pos."
            Case "84"
                NOM_CAMPO = "Clave"
            Case "85"
                NOM_CAMPO = "Monto Hab."
            Case "86"
                NOM_CAMPO = "Monto Red."
            Case "87"
                NOM_CAMPO = "N° Bono"
            Case "88"
                NOM_CAMPO = "Ind. Lealtad"
            Case "89"
                NOM_CAMPO = "Operador"
            Case "90"
                NOM_CAMPO = "Track 2"
            Case "91"
                NOM_CAMPO = "Inf Add Pagare"
            Case "92"
                NOM_CAMPO = "Clave Oper Cel"
            Case "93"
                NOM_CAMPO = "N° Celular"
            Case "94"
                NOM_CAMPO = "Inf Add"
            Case Else
                NOM_CAMPO = "(" & CAMPO & ") Desconocido"

        End Select
    End Function

    ''' <summary>
    ''' Sends a complete frame and waits for the terminal's acknowledgement. Each send waits until
    ''' something has arrived with nothing pending, or for more than 2 seconds; a silent wait counts
    ''' an attempt and the frame is written again. Returns 1 after three silent attempts, 2 when the
    ''' reply is exactly one NACK, and 0 otherwise, including when a NACK arrives together with
    ''' other bytes. respSer accumulates across resends.
    ''' </summary>
    Public Function Send_(ByVal sChar_ As String, ByRef com As SerialPort) As Byte
        Dim respSer As String = ""
        Dim ok As Boolean = False
        Dim intentos As Byte = 0
        Dim tiempo_envio As Date

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' Busy delay of twice Maxtime before the first write.
        For i = 1 To Maxtime * 2
            Randomize()
            j = Int(i * Rnd() + 1)
        Next

        Do
            com.Write(sChar_)
            log_serial("O", sChar_)
            tiempo_envio = Now
            Do
                Application.DoEvents()
                respSer = respSer & com.ReadExisting
                For i = 1 To Maxtime
                    Randomize()
                    j = Int(i * Rnd() + 1)
                Next
            Loop While Not (Len(respSer) > 0 And com.BytesToRead = 0 Or DateDiff("s", tiempo_envio, Now) > 2)

            If DateDiff("s", tiempo_envio, Now) > 2 Then
                intentos = intentos + 1
                tiempo_envio = Now
            End If

        Loop Until InStr(1, respSer, Chr(ACK), vbBinaryCompare) Or intentos >= 3 Or InStr(1, respSer, Chr(NACK), vbBinaryCompare)

        log_serial("I", respSer)

        If intentos >= 3 Then
            log_serial("C Intentos Mayor a 3", "0")
            Return 1
        End If

        If respSer = Chr(NACK) Then
            Return 2
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Opens com on "COM" + puerto with the settings in setcom and returns the port name, or
    ''' returns "Error de puerto" after logging the error. setcom is split on commas as baud, parity
    ''' letter, data bits and stop bits. The parity letter's position in "NOEMS" minus one gives the
    ''' Parity value (N 0, O 1, E 2, M 3, S 4). Example: "9600,E,8,1" gives 9600 baud, even parity,
    ''' 8 data bits and one stop bit.
    ''' </summary>
    Public Function findcom(ByVal puerto As Integer, ByVal setcom As String, ByRef com As SerialPort) As String
        Dim mensaje As String
        Dim intentos As Integer
        Dim ok As Boolean
        Dim valor As Integer = 0

        On Error GoTo ControlError
        intentos = 0

        com.PortName = "COM" & puerto
        ' ok is set True on each pass, so the body runs once; a failed Open jumps straight to
        ' ControlError.
        Do
            ok = True

            com.BaudRate = Split(setcom, ",")(0)
            com.StopBits = Split(setcom, ",")(3)
            com.Parity = InStr("NOEMS", UCase(Split(setcom, ",")(1))) - 1
            com.DataBits = Split(setcom, ",")(2)
            ' Code page 1252 maps every byte 0-255 to one character, so binary bytes such as BCD
            ' lengths and the LRC pass through ReadExisting and Write as single characters.
            com.Encoding = System.Text.Encoding.GetEncoding(1252)

            valor = 0

            com.Open()

        Loop Until (intentos > 30 Or ok)

        Return com.PortName

ControlError:

        findcom = "Error de puerto"
        ok = False
        control_error(Err.Number & "-" & Err.Description & vbCrLf & "Puerto: " & puerto, "findcom")
        Exit Function
    End Function

    ''' <summary>
    ''' Formats text fields for the answer line: cuts the text to tamano characters or pads it on
    ''' the right with spaces, then turns zero bytes into spaces. Example: formatoA("VISA", 10)
    ''' gives "VISA" followed by six spaces.
    ''' </summary>
    Public Function formatoA(ByVal cadena As String, ByVal tamano As Integer) As String

        'Función que adecua la cadena con caracteres a la forma que se envia por el puerto serial'
        Dim i As Integer
        Dim tamaño2 As Integer
        Dim s_temp As String = ""
        Dim salida As String = ""
        tamaño2 = Len(cadena)
        tamaño2 = tamano - tamaño2

        If tamaño2 < 0 Then

            s_temp = Mid(cadena, 1, tamano)
        Else
            s_temp = s_temp & cadena
            For i = 1 To tamaño2
                s_temp = s_temp & " "
            Next i
        End If

        For i = 1 To Len(s_temp)
            If Asc(Mid(s_temp, i, 1)) = 0 Then
                salida = salida & " "
            Else

                salida = salida & Mid(s_temp, i, 1)
            End If
        Next

        Return salida

    End Function

    ''' <summary>
    ''' Formats numeric fields for the answer line. Non-numeric or empty input gives tamano spaces.
    ''' Otherwise the integer part is zero-padded on the left, and if it is too long only the
    ''' rightmost tamano digits are kept. Example: formatoN("1500", 12) gives "000000001500";
    ''' formatoN("123456", 2) starts at position 6 - 2 + 1 = 5 and gives "56".
    ''' </summary>
    Public Function formatoN(ByVal cadena As String, ByVal tamano As Integer) As String

        'Función que adecua la cadena numerica en la forma que se envia por el puerto serial'
        Dim i As Integer
        Dim tamaño2 As Integer
        Dim tamaño3 As Integer = 0
        Dim s_temp As String = ""
        Dim dato As Long

        If Not IsNumeric(cadena) Then
            For i = 1 To tamano
                s_temp = s_temp + " "
            Next
        Else

            dato = Int(Val(cadena))
            cadena = CStr(dato)
            tamaño2 = Len(cadena)
            tamaño3 = tamano - tamaño2
            If tamaño3 < 0 Then

                tamaño3 = tamaño2 - tamano + 1
                s_temp = s_temp & Mid(cadena, tamaño3, tamano)
            Else
                For i = 1 To tamaño3
                    s_temp = s_temp & "0"
                Next i
                s_temp = s_temp & cadena
            End If
        End If

        Return s_temp
    End Function


    ''' <summary>
    ''' Appends one timestamped line with the source and message to error.txt in the application
    ''' folder and returns the message unchanged. The hour uses the 12-hour "hh" pattern.
    ''' </summary>
    Public Function control_error(ByVal msj As String, ByVal fuente As String) As String

        Dim archivo As System.IO.StreamWriter
        archivo = File.AppendText(Application.StartupPath & "\error.txt")


        archivo.Write( _
            Format(Now, "dd/MM/yyyy hh:mm:ss") & _
            " Origen: " & fuente & _
            " Error: " & msj & vbCrLf)
        archivo.Close()

        Return msj
    End Function

    ''' <summary>
    ''' Entry point for one request line. datos_entrada parses it into the globals and returns the
    ''' index of its last comma field, or -1 for an unknown operation. Only a positive result runs
    ''' interfase, so a line with just an operation code and no comma is also rejected.
    ''' </summary>
    Public Function procesoppal(ByVal data As String, ByRef com As SerialPort) As String
        Dim ok As Boolean = False
        Dim resultado As String = ""

        If datos_entrada(data, HCodCaj <> 0) > 0 Then
            mostrarCancel = True
            resultado = interfase(com)
        Else
            resultado = "99,Error en tipo de operación"
        End If

        Return resultado

    End Function

    ''' <summary>
    ''' Loads CONFIG.belteto, applies defaults and opens the serial port; returns True only when
    ''' findcom opened exactly the configured port. Each line containing a bracketed key, matched
    ''' case-insensitively anywhere in the line, takes the trimmed text after its first "=", and a
    ''' later line overrides an earlier one. Numeric keys are converted on assignment and throw on
    ''' non-numeric text, and a missing file throws from OpenText.
    ''' </summary>
    Public Function configurar(ByRef com As SerialPort) As Boolean
        Dim ok As Boolean = False
        Dim dato As String

        Dim streamFile As System.IO.StreamReader
        streamFile = File.OpenText(Application.StartupPath & "\CONFIG.belteto")
        Do While Not streamFile.EndOfStream
            dato = streamFile.ReadLine
            ' A line without "=" gives InStr 0, so Mid starts at 1 and the whole line is taken.
            If InStr(UCase(dato), "[ID-TERMINAL]") > 0 Then id_terminal = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
            If InStr(UCase(dato), "[PUERTO]") > 0 Then puerto = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
            If InStr(UCase(dato), "[CONFIGURACION]") > 0 Then setcom = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
            If InStr(UCase(dato), "[SLEEP]") > 0 Then Maxtime = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
            If InStr(UCase(dato), "[TIMEOUT]") > 0 Then MaxTimeOut = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
            If InStr(UCase(dato), "[VISIBLE]") > 0 Then modoVisible = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
            If InStr(UCase(dato), "[CODIGOCAJERO]") > 0 Then HCodCaj = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
            If InStr(UCase(dato), "[ENTRADA]") > 0 Then AEntrada = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
            If InStr(UCase(dato), "[SALIDA]") > 0 Then ASalida = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
            If InStr(UCase(dato), "[CONFIRMAR]") > 0 Then Confirmacion = Trim(Mid(dato, InStr(dato, "=") + 1, Len(dato)))
        Loop
        streamFile.Close()

        If Confirmacion = "" Then Confirmacion = "SI"
        If AEntrada = "" Then AEntrada = "IN.TXT"
        If ASalida = "" Then ASalida = "OUT.TXT"
        ' Whatever [ID-TERMINAL] held is replaced by the machine's address.
        id_terminal = myIPAddres()

        realpuerto = findcom(puerto, setcom, com)

        ' On failure, realpuerto holds "Error de puerto", and that is the text the log message
        ' reports.
        If realpuerto <> "COM" & puerto Then
            ok = False
            control_error("El puerto configurado " & puerto & " no se pudo abrir, el sistema intentara por el puerto encontrado COM" & realpuerto, "configurar")
        Else
            ok = True
        End If


        Return ok
    End Function

    ''' <summary>
    ''' Resolves the host named by the first command-line argument, or else the local host name.
    ''' Returns the last address whose text is at most 15 characters, which keeps dotted IPv4 forms
    ''' and skips longer IPv6 text; returns "" when none qualifies. A resolution failure raises from
    ''' Dns.GetHostEntry.
    ''' </summary>
    Public Function myIPAddres() As String
        Dim direcciones() As IPAddress
        Dim IpE As IPHostEntry
        Dim hostname As String

        myIPAddres = ""

        'Si no recibe "ip" en parametro carga por defecto
        If System.Environment.GetCommandLineArgs.Length > 1 Then
            hostname = System.Environment.GetCommandLineArgs(1)
        Else
            hostname = Dns.GetHostName()
        End If

        IpE = Dns.GetHostEntry(hostname)
        direcciones = IpE.AddressList

        For i As Integer = 0 To direcciones.Length - 1
            If Len(direcciones(i).ToString) <= 15 Then myIPAddres = direcciones(i).ToString
        Next

    End Function

    ''' <summary>
    ''' Splits the request line on commas into cinput(0 to 99) and assigns each position to a field
    ''' through asigna_valor, according to the operation in position 0. Returns m, the index of the
    ''' last field (the number of commas), or -1 for an operation not listed. Fields missing from
    ''' the line read as "".
    ''' </summary>
    Public Function datos_entrada(ByVal cadena As String, ByVal cod_cajero As Boolean) As Integer
        Dim s As Integer
        Dim m As Integer
        Dim n As String = ""
        Dim cinput(99) As String

        Dim i As Integer
        Dim aux As String

        datos_entrada = 0
        n = ""
        s = 99

        Do
            cinput(s) = ""
            s = s - 1
        Loop While s >= 0

        m = 0
        For s = 1 To Len(cadena)
            If Mid(cadena, s, 1) = "," Then
                cinput(m) = n
                n = ""
                m = m + 1
            Else
                n = n & Mid(cadena, s, 1)
            End If
        Next
        cinput(m) = n
        n = ""

        numcampos = 0

        numcampos = numcampos + 1

        operacion = cinput(0)

        posParametros = 0

        ' For a sale the input positions are not fixed: each field configured in camposParametros
        ' consumes the next position, always in the order 40, 41, 66, 42, 44, 33. Example: with
        ' only 40 and 66 configured, "0,1500,F77" sets the amount to 1500 and the invoice to F77.
        Select Case cinput(0)

            Case "0"
                If BuscarParametros("40") Then
                    posParametros += 1
                    asigna_valor("40", cinput(posParametros))
                End If
                If BuscarParametros("41") Then
                    posParametros += 1
                    asigna_valor("41", cinput(posParametros))
                End If
                If BuscarParametros("66") Then
                    posParametros += 1
                    asigna_valor("66", cinput(posParametros))
                End If
                If BuscarParametros("42") Then
                    posParametros += 1
                    asigna_valor("42", cinput(posParametros))
                End If
                If BuscarParametros("44") Then
                    posParametros += 1
                    asigna_valor("44", cinput(posParametros))
                End If
                If BuscarParametros("33") Then
                    posParametros += 1
                    asigna_valor("33", cinput(posParametros))
                End If

            Case "1"
                asigna_valor("65", cinput(1))
                asigna_valor("66", cinput(2))
                asigna_valor("84", cinput(3))
                asigna_valor("33", cinput(4))

            Case "2"

                asigna_valor("40", cinput(1))
                asigna_valor("66", cinput(2))
                asigna_valor("68", cinput(3))
                asigna_valor("69", cinput(4))
                asigna_valor("70", cinput(5))
                asigna_valor("71", cinput(6))
                asigna_valor("73", cinput(7))
                asigna_valor("74", cinput(8))
                ' For authorizer type 2 the cheque number occupies position 9, and the cashier
                ' code moves to position 10.
                If tipoaut_68 = "2" Then
                    asigna_valor("75", cinput(9))
                    asigna_valor("33", cinput(10))
                Else
                    asigna_valor("33", cinput(9))
                End If
            Case "3"

                asigna_valor("84", cinput(1))
                asigna_valor("33", cinput(2))

            Case "4"

                asigna_valor("40", cinput(1))
                asigna_valor("33", cinput(2))

            Case "5"

                asigna_valor("84", cinput(1))
                asigna_valor("70", cinput(2))
                asigna_valor("71", cinput(3))
                asigna_valor("33", cinput(4))

            Case "6"

                asigna_valor("40", cinput(1))
                asigna_valor("84", cinput(2))
                asigna_valor("33", cinput(3))
            Case "8"

                ' Operation 8 takes only the amount and the cashier code from the line; the other
                ' sale fields get fixed values.
                asigna_valor("40", cinput(1))
                asigna_valor("41", "0")
                asigna_valor("66", "0")
                asigna_valor("42", "0")
                asigna_valor("69", "96")
                asigna_valor("33", cinput(2))
            Case "9"
                asigna_valor("40", cinput(1))
                asigna_valor("41", cinput(2))
                asigna_valor("70", cinput(3))
                asigna_valor("84", cinput(4))
                asigna_valor("44", cinput(5))
                asigna_valor("33", cinput(6))
            Case "10"
                asigna_valor("40", cinput(1))
                asigna_valor("41", cinput(2))
                asigna_valor("66", cinput(3))
                asigna_valor("42", cinput(4))
                asigna_valor("69", cinput(5))
                asigna_valor("44", cinput(6))
                asigna_valor("33", cinput(7))
            Case "11"

                asigna_valor("40", cinput(1))
                asigna_valor("89", cinput(2))
                asigna_valor("92", cinput(3))
                asigna_valor("93", cinput(4))
                asigna_valor("33", cinput(5))
            Case "16"
                asigna_valor("33", cinput(1))

            Case Else
                Return -1

        End Select

        Return m
    End Function

    ''' <summary>
    ''' Stores a request value in its global, cut to the field's width with Mid; shorter values are
    ''' kept as given. Unknown codes are only logged.
    ''' </summary>
    Public Sub asigna_valor(ByVal ncampo As String, ByVal valor As String)

        numcampos = numcampos + 1
        Select Case ncampo
            Case "00"

                ' The value received is replaced, so cod_rta_00 always ends as "00".
                cod_rta_00 = Mid(valor, 1, 2)
                cod_rta_00 = "00"
            Case "01"
                cod_aut_01 = Mid(valor, 1, 6)
            Case "30"
                tarjeta_30 = Mid(valor, 1, 12)
            Case "33"
                cod_cajero_33 = Mid(valor, 1, 10)

            Case "34"

                tipo_cta_34 = Mid(valor, 1, 2)
            Case "35"

                franquicia_35 = Mid(valor, 1, 10)
            Case "40"

                Monto_40 = Mid(valor, 1, 12)

            Case "41"

                iva_41 = Mid(valor, 1, 12)
            Case "42"
                base_dev_42 = Mid(valor, 1, 12)
            Case "44"
                ' Field 44 is kept only when the operation's configured list contains it;
                ' otherwise it is forced to "0", which also applies to operations 9 and 10.
                If BuscarParametros("44") Then
                    imp_consumo_44 = Mid(valor, 1, 12)
                Else
                    imp_consumo_44 = "0"
                End If
            Case "43"
                propina_43 = Mid(valor, 1, 12)
            Case "65"
                recibo_65 = Mid(valor, 1, 6)
            Case "66"
                factura_66 = Mid(valor, 1, 10)
            Case "67"
                cuotas_67 = Mid(valor, 1, 2)
            Case "68"
                tipoaut_68 = Mid(valor, 1, 1)
            Case "69"
                tipodoc_69 = Mid(valor, 1, 2)
            Case "70"

                documento_70 = Mid(valor, 1, 10)
            Case "71"

                Telefono_71 = Mid(valor, 1, 14)
            Case "73"

                banco_73 = Mid(valor, 1, 2)
            Case "74"

                cuenta_74 = Mid(valor, 1, 13)
            Case "75"
                cheque_75 = Mid(valor, 1, 6)
            Case "77"

                cod_rrn_77 = Mid(valor, 1, 6)
            Case "78"

                cod_terminal_78 = Mid(valor, 1, 8)
            Case "79"
                cod_almacen_79 = Mid(valor, 1, 23)
            Case "80"
                fecha_80 = Mid(valor, 1, 6)
            Case "81"
                hora_81 = Mid(valor, 1, 4)
            Case "84"
                clave_84 = Mid(valor, 1, 4)
            Case "85"
                valor_bono_85 = Mid(valor, 1, 12)
            Case "86"
                puntos_86 = Mid(valor, 1, 12)
            Case "87"
                bono_87 = Mid(valor, 1, 19)
            Case "89"
                Operador_89 = Mid(valor, 1, 4)
            Case "92"
                clave_cel_92 = Mid(valor, 1, 6)
            Case "93"
                celular_93 = Mid(valor, 1, 30)
            Case Else
                control_error("Se recibio campo desconocido para asignar valor", "asigna_valor")
        End Select
    End Sub

    ''' <summary>
    ''' Replaces apostrophes, commas, asterisks and double quotes with underscores; empty input
    ''' returns "". Errors are logged and execution resumes at the next statement.
    ''' </summary>
    Function sqltexto(ByVal cadena As String) As String
        On Error GoTo salir_
        If cadena = "" Then
            Return ""
        End If

        Dim i As Integer
        Dim sqltxt As String = ""

        For i = 1 To Len(cadena)
            If Mid(cadena, i, 1) = "'" Or Mid(cadena, i, 1) = "," Or Mid(cadena, i, 1) = "*" Or Mid(cadena, i, 1) = Chr(34) Then
                sqltxt = sqltxt & "_"
            Else
                sqltxt = sqltxt & Mid(cadena, i, 1)
            End If
        Next
        sqltexto = sqltxt
        Exit Function
salir_:
        control_error(Err.Description, Err.Number)
        Resume Next
    End Function



    ''' <summary>
    ''' Reversible scrambling, paired with desencripta. Input over 255 characters is refused with an
    ''' empty result. Text longer than 14 characters is cut into 14-character chunks: the first is
    ''' processed here and the others recursively, and each output chunk is 30 characters, appended
    ''' in order. When the length is an exact multiple of 14, the last chunk is empty and still adds
    ''' 30 characters that decode to nothing.
    ''' </summary>
    Public Function encripta(ByVal cadena As String, ByVal llave_seg As String) As String


        Dim alfa(14) As String
        Dim cbit(32 - 1) As String
        Dim recortar As String
        Dim mix(NACK - 1) As String
        Dim linea_temp As String
        Dim mix1 As String
        Dim maximo As Integer
        Dim clave_enc As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim a As String


        If Len(cadena) > 255 Then
            MsgBox("La funcion de encripcion solo soporta cadenas hasta de 255 bytes a la vez", MsgBoxStyle.Critical + MsgBoxStyle.MsgBoxRight, "Logindll.dll - [Error]")
            Return clave_enc
        End If
        recortar = ""
        If Len(cadena) > 14 Then
            k = Int(Len(cadena) / 14) + 1
            maximo = 1
            For i = 1 To k
                mix(i) = Mid(cadena, maximo, 14)
                maximo = maximo + 14
            Next i
            For i = 2 To k
                recortar = recortar & encripta(mix(i), llave_seg)
            Next i
            cadena = mix(1)
        End If


        If Len(llave_seg) <> 14 Then
            ' The key is forced to 14 characters with a 14-placeholder Format pattern. Each key
            ' character feeds its code Mod 10 into the matching position.
            llave_seg = Format(llave_seg, "@@@@@@@@@@@@@@")
        End If

        j = Len(cadena)
        For i = 1 To j
            alfa(i) = Mid(cadena, i, 1)
        Next i

        ' Positions after the text are filled with random characters (codes 49 to 82), so every
        ' chunk has 14 data characters.
        For i = j + 1 To 14
            Randomize()
            maximo = Int(34 * Rnd()) + 49
            alfa(i) = Chr(maximo)
        Next

        ' Each character gets a random offset. cbit(i) holds character code + offset + (key code
        ' Mod 10), redrawn until it lies between 41 and 254, and cbit(i + 14) holds the offset
        ' itself. Mod binds tighter than +, so only the key term is reduced.
        For i = 1 To 14
            Do
                Randomize()
                maximo = Int(133 * Rnd()) + 40
            Loop While Not (Asc(alfa(i)) + maximo + Asc((Mid(llave_seg, i, 1))) Mod 10 < 255 And Asc(alfa(i)) + maximo + Asc((Mid(llave_seg, i, 1))) Mod 10 > 40)
            cbit(i) = Chr((Asc(alfa(i)) + maximo + Asc((Mid(llave_seg, i, 1))) Mod 10))
            cbit(i + 14) = Chr(maximo)
        Next

        ' Hides the text length: a random slot r in 15-28 has its offset moved to slot 29 and
        ' replaced by Chr(length + 30), and slot 30 records r.
        Randomize()
        maximo = Int(14 * Rnd()) + 15


        cbit(30) = cbit(maximo)
        cbit(maximo) = Chr(j + 30)
        cbit(29) = cbit(30)
        cbit(30) = Chr(maximo)

        ' Finally, slot 30 is swapped with slot d + 14, where d is the first digit of the sum of
        ' the key's character codes, so recovering r needs the same key. Example: a key sum of 987
        ' gives d = 9 and swaps slots 30 and 23.
        maximo = 0
        For i = 1 To 14
            maximo = maximo + Asc(Mid(llave_seg, i, 1))
        Next
        cbit(31) = cbit(Val((Mid(CStr(maximo), 1, 1))) + 14)
        cbit(Val((Mid(CStr(maximo), 1, 1))) + 14) = cbit(30)
        cbit(30) = cbit(31)
        cadena = ""
        For i = 1 To 30
            cadena = cadena & cbit(i)
        Next

        clave_enc = cadena & recortar
        Return clave_enc

    End Function

    ''' <summary>
    ''' Reverses encripta for one 30-character chunk, recursing on further chunks. The key is padded
    ''' with trailing spaces or cut to 14, and the chunk is padded or cut to 30. It then undoes the
    ''' key-dependent swap of slots 30 and d + 14, reads r from slot 30, takes the length from slot
    ''' r minus 30 and restores that slot's offset from slot 29. Each character is then cbit(i) -
    ''' cbit(i + 14) - (key code Mod 10). Errors show a message and return "".
    ''' </summary>
    Public Function desencripta(ByVal cadena As String, ByVal llave_seg As String) As String


        Dim alfa(14) As String
        Dim cbit(32 - 1) As String
        Dim maximo As Integer
        Dim maximo2 As Integer
        Dim recortar As String
        Dim mix(NACK - 1) As String
        Dim linea_temp As String
        Dim mix1 As String
        Dim desenc As String = ""
        maximo = 1
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer


        On Error GoTo Errorx
        desencripta = ""
        recortar = ""
        If Len(cadena) > 255 Then
            MsgBox("La funcion de desencripcion solo soporta cadenas hasta de 255 bytes a la vez", MsgBoxStyle.Critical + MsgBoxStyle.MsgBoxRight, "Logindll.dll - [Error]")
            Exit Function
        End If

        If Len(cadena) > 30 Then
            k = Int(Len(cadena) / 30)
            maximo = 1
            For i = 1 To k
                mix(i) = Mid(cadena, maximo, 30)
                maximo = maximo + 30
            Next i
            For i = 2 To k
                recortar = recortar & desencripta(mix(i), llave_seg)
            Next i
            cadena = mix(1)
        End If

        linea_temp = ""
        If Len(llave_seg) < 14 Then
            For i = 1 To 14 - Len(llave_seg)
                linea_temp = linea_temp & " "
            Next i
            llave_seg = llave_seg & linea_temp
        End If

        If Len(llave_seg) > 14 Then
            llave_seg = Mid(llave_seg, 1, 14)
        End If

        linea_temp = ""
        If Len(cadena) < 30 Then
            For i = 1 To 30 - Len(cadena)
                linea_temp = linea_temp & " "
            Next i
            cadena = cadena & linea_temp
        End If

        If Len(cadena) > 30 Then
            cadena = Mid(cadena, 1, 30)
        End If


        If IsDBNull(cadena) Then
            cadena = ""
        End If

        For i = 1 To 30
            cbit(i) = Mid(cadena, i, 1)
        Next i
        maximo = 0
        For i = 1 To 14
            maximo = maximo + Asc(Mid(llave_seg, i, 1))
        Next
        cbit(31) = cbit(Val((Mid(CStr(maximo), 1, 1))) + 14)
        cbit(Val((Mid(CStr(maximo), 1, 1))) + 14) = cbit(30)
        cbit(30) = cbit(31)

        maximo = Asc(cbit(Asc(cbit(30)))) - 30
        cbit(Asc(cbit(30))) = cbit(29)

        cadena = ""


        For i = 1 To maximo
            cadena = cadena & Chr((Asc(cbit(i)) - Asc(cbit(i + 14)) - (Asc(Mid(llave_seg, i, 1)) Mod 10)))
        Next i

        desencripta = cadena & recortar

        Exit Function
Errorx:
        MsgBox("Error en la desencripcion. Verifique las llaves de encripcion", MsgBoxStyle.Critical, "Logindll")
    End Function

    ''' <summary>
    ''' Writes a hex dump of trama to logserial.dat, prefixed with a timestamp and tipo ("I" for
    ''' received and "O" for sent in this module), only when modoVisible is greater than 2. Every
    ''' statement is inside the Try, so a logging error is swallowed and the serial exchange
    ''' continues.
    ''' </summary>
    Public Sub log_serial(ByVal tipo As String, ByVal trama As String)
        Dim respuesta As String = ""
        Dim i As Integer = 0
        Dim archivo As System.IO.StreamWriter

        Try
            For i = 1 To Len(trama)
                respuesta = respuesta & Hex(Asc(Mid(trama, i, 1))) & " "
            Next

            If modoVisible > 2 Then
                archivo = File.AppendText(Application.StartupPath & "\logserial.dat")
                archivo.WriteLine(Format(Now, "dd/MM/yyyy hh:mm:ss") & " - " & tipo & "-" & respuesta)
                archivo.Close()
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads EMF.belteto and keeps the value after "=" on the last line containing "[" &amp;
    ''' Operacion &amp; "]". The line is upper-cased before the search, so the tag matches only when
    ''' Operacion is digits or upper case. If nothing is found, returns False and leaves
    ''' camposParametros untouched.
    ''' </summary>
    Public Function Parametros(ByVal Operacion As String, ByVal Campo As String) As Boolean
        Dim streamFile As System.IO.StreamReader
        Parametros = False
        Dim conf As String = ""
        streamFile = File.OpenText(Application.StartupPath & "\EMF.belteto")
        Do While Not streamFile.EndOfStream
            Dim configLine As String = streamFile.ReadLine
            If InStr(UCase(configLine), "[" & Operacion & "]") > 0 Then conf = Trim(Mid(configLine, InStr(configLine, "=") + 1, Len(configLine)))
        Loop
        streamFile.Close()

        If Not Trim(conf) = "" Then
            ' Campo is matched as a substring of the whole list, so "4" would match "40". The list
            ' is split on commas without trimming, so an entry written as " 41" keeps its space
            ' when BuscarParametros compares it.
            If InStr(conf, Campo) > 0 Then Parametros = True Else Parametros = False
            camposParametros = Split(conf, ",")
        End If
    End Function


End Module
