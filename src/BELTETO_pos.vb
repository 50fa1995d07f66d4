Imports System
Imports System.Threading
Imports System.IO
Imports System.Security
Imports System.Net.Sockets

Imports System.Windows.Forms

Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports System.IO.File
Imports System.IO.Directory


''' <summary>
''' Main form. Each run handles one request from AEntrada and writes its reply to ASalida.
''' </summary>
Public Class BELTETO_pos

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    Private Sub BELTETO_InterfaseTef_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

    End Sub
    '========================================================================================
    '========================================================================================
    '================PRESENTA DATOS DE LA ENTRADA EN LA LISTA DE ENTRADA=====================
    '========================================================================================
    '========================================================================================
    ' Separa los datos que entran y presenta en la lista y devuelve el total de datos que se presentan
    Public Function presenta_datos(ByVal cadena As String) As Integer
        ' Splits a request line on commas, fills lstEntrada with one labelled row per field of the
        ' operation, and resizes the form to fit. A disabled numeric field is stored and shown as
        ' 0, a disabled text field as "".
        Dim i As Integer
        Dim tc As Integer
        Dim tt As Integer = 0
        Dim CadenaCampo As String
        Dim entrada() As String
        Dim salida() As String
        Dim nivel1 As Short
        Dim v1 As Integer
        Dim z As Integer


        ' Both arrays hold indexes 0 to 99, so a line with more than 99 commas overflows salida
        ' and throws.
        ReDim salida(99)
        ReDim entrada(99)
        CadenaCampo = ""
        nivel1 = 1
        tc = 99
        Do While tc >= 0
            entrada(tc) = ""
            salida(tc) = ""
            tc = tc - 1
        Loop

        'cargar en entrada()
        tt = 0
        ' Splits on every comma with no quoting, so a value that contains a comma shifts every
        ' later field by one. tt ends as the comma count: "0,1,2" fills salida(0) to salida(2) and
        ' leaves tt = 2.
        For i = 1 To Len(cadena)         'Ahora lee caracter x caracter
            If Mid(cadena, i, 1) = "," Then
                salida(tt) = CadenaCampo
                CadenaCampo = ""
                tt = tt + 1
            Else
                CadenaCampo = CadenaCampo & Mid(cadena, i, 1)
            End If
        Next i
        salida(tt) = CadenaCampo
        CadenaCampo = ""
        numcampos = 1

        lstEntrada.Clear()
        lstEntrada.Columns.Add("Campo", 100, HorizontalAlignment.Left)
        lstEntrada.Columns.Add("Valor", 130, HorizontalAlignment.Left)

        operacion = salida(0)
        entrada(0) = salida(0)
        ' entrada keeps a fixed slot per field for each operation whether or not the field was
        ' sent, while z walks salida only over the fields that are enabled.
        z = 1
        Select Case salida(0)
            Case "0" 'Compra
                z = 1
                ' Each optional field takes the next position in the request only when Parametros
                ' returns True for it. Positions therefore shift with the configuration. Example:
                ' with 40 off and 41 on, "0,25,..." puts 25 into entrada(2), and the next field is
                ' read from salida(2).
                If Parametros("COMPRA", "40") = True Then 'cantidad de bonos
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("COMPRA", "41") = True Then  'cantidad de puntos
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                If Parametros("COMPRA", "66") = True Then 'numero del producto
                    entrada(3) = salida(z)
                    z = z + 1
                Else
                    entrada(3) = ""
                End If
                If Parametros("COMPRA", "42") = True Then 'Valor de la Compra
                    entrada(4) = salida(z)
                    z = z + 1
                Else
                    entrada(4) = ""
                End If
                If Parametros("COMPRA", "44") = True Then   'Valor de accesorios
                    entrada(5) = salida(z)
                    z = z + 1
                Else
                    entrada(5) = ""
                End If
                If Parametros("COMPRA", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(6) = salida(z)
                    z = z + 1
                Else
                    entrada(6) = ""
                End If
                tt = 6

            Case "1" 'Anulación
                z = 1
                If Parametros("ANULACION", "65") = True Then ' modalidad
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("ANULACION", "66") = True Then ' numero autorizacion
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                If Parametros("ANULACION", "84") = True Then 'track II
                    entrada(3) = salida(z)
                    z = z + 1
                Else
                    entrada(3) = ""
                End If
                If Parametros("ANULACION", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(4) = salida(z)
                    z = z + 1
                Else
                    entrada(4) = ""
                End If

                tt = 4

            Case "2" 'Cheque Taquilla
                z = 1
                If Parametros("CHEQUE", "40") = True Then 'cantidad de bonos
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("CHEQUE", "66") = True Then
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                If Parametros("CHEQUE", "68") = True Then
                    entrada(3) = salida(z)
                    z = z + 1
                Else
                    entrada(3) = ""
                End If
                If Parametros("CHEQUE", "69") = True Then
                    entrada(4) = salida(z)
                    z = z + 1
                Else
                    entrada(4) = ""
                End If
                If Parametros("CHEQUE", "70") = True Then
                    entrada(5) = salida(z)
                    z = z + 1
                Else
                    entrada(5) = ""
                End If
                If Parametros("CHEQUE", "71") = True Then  '   Numero Referencia
                    entrada(6) = salida(z)
                    z = z + 1
                Else
                    entrada(6) = ""
                End If
                If Parametros("CHEQUE", "73") = True Then  '    Datos Entrada
                    entrada(7) = salida(z)
                    z = z + 1
                Else
                    entrada(7) = ""
                End If
                If Parametros("CHEQUE", "74") = True Then  '   Numero complementario
                    entrada(8) = salida(z)
                    z = z + 1
                Else
                    entrada(8) = ""
                End If
                If Parametros("CHEQUE", "75") = True Then  '   Comprobante Cobro
                    entrada(9) = salida(z)
                    z = z + 1
                Else
                    entrada(9) = ""
                End If

                If Parametros("CHEQUE", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(10) = salida(z)
                    z = z + 1
                Else
                    entrada(10) = ""
                End If

                tt = 10
            Case "3" 'Habilitacion Bono
                z = 1
                If Parametros("HABILITACION", "84") = True Then 'track
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If

                If Parametros("HABILITACION", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                tt = 2

            Case "4" 'Redencion Bono 
                z = 1
                If Parametros("REDENCION", "40") = True Then 'cantidad de bonos
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("REDENCION", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                tt = 2

            Case "5" 'Activa Bono 
                z = 1
                If Parametros("ACTIVA", "84") = True Then 'track II
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("ACTIVA", "70") = True Then
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                If Parametros("ACTIVA", "71") = True Then  '   Numero Referencia
                    entrada(3) = salida(z)
                    z = z + 1
                Else
                    entrada(3) = ""
                End If
                If Parametros("ACTIVA", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(4) = salida(z)
                    z = z + 1
                Else
                    entrada(4) = ""
                End If
                tt = 4

            Case "6" 'Recarga bono 
                z = 1
                If Parametros("RECARGAB", "40") = True Then 'cantidad de bonos
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("RECARGAB", "84") = True Then  'track II
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                If Parametros("RECARGAB", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(3) = salida(z)
                    z = z + 1
                Else
                    entrada(3) = ""
                End If
                tt = 3

            Case "8" 'Redencion de puntos MC - redentor
                z = 1
                If Parametros("REDIMEP", "40") = True Then 'cantidad de bonos
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("REDIMEP", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                tt = 2

            Case "9" 'Acumula Puntos 
                z = 1
                If Parametros("ACUMULA", "40") = True Then 'cantidad de bonos
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("ACUMULA", "41") = True Then  'cantidad de puntos
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                If Parametros("ACUMULA", "70") = True Then
                    entrada(3) = salida(z)
                    z = z + 1
                Else
                    entrada(3) = ""
                End If
                If Parametros("ACUMULA", "84") = True Then
                    entrada(4) = salida(z)
                    z = z + 1
                Else
                    entrada(4) = ""
                End If
                If Parametros("ACUMULA", "44") = True Then 'Valor de accesorios
                    entrada(5) = salida(z)
                    z = z + 1
                Else
                    entrada(5) = ""
                End If
                If Parametros("ACUMULA", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(6) = salida(z)
                    z = z + 1
                Else
                    entrada(6) = ""
                End If
                tt = 6

            Case "10" 'Avance Efectivo
                z = 1
                If Parametros("AVANCE", "40") = True Then 'cantidad de bonos
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("AVANCE", "41") = True Then  'cantidad de puntos
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                If Parametros("AVANCE", "66") = True Then 'numero del producto
                    entrada(3) = salida(z)
                    z = z + 1
                Else
                    entrada(3) = ""
                End If
                If Parametros("AVANCE", "42") = True Then 'Valor de la Compra
                    entrada(4) = salida(z)
                    z = z + 1
                Else
                    entrada(4) = ""
                End If
                If Parametros("AVANCE", "69") = True Then
                    entrada(5) = salida(z)
                    z = z + 1
                Else
                    entrada(5) = ""
                End If
                If Parametros("AVANCE", "44") = True Then
                    entrada(6) = salida(z)
                    z = z + 1
                Else
                    entrada(6) = ""
                End If
                If Parametros("AVANCE", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(7) = salida(z)
                    z = z + 1
                Else
                    entrada(7) = ""
                End If
                tt = 7

            Case "11" '  Recarga Efectivo
                z = 1
                If Parametros("RECARGAE", "40") = True Then 'cantidad de bonos
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                If Parametros("RECARGAE", "89") = True Then  'numero del producto
                    entrada(2) = salida(z)
                    z = z + 1
                Else
                    entrada(2) = ""
                End If
                If Parametros("RECARGAE", "92") = True Then 'codigo del vale
                    entrada(3) = salida(z)
                    z = z + 1
                Else
                    entrada(3) = ""
                End If
                If Parametros("RECARGAE", "93") = True Then 'fecha de vigencia
                    entrada(4) = salida(z)
                    z = z + 1
                Else
                    entrada(4) = ""
                End If
                If Parametros("RECARGAE", "33") = True Then 'datos Adicionales
                    entrada(5) = salida(z)
                    z = z + 1
                Else
                    entrada(5) = ""
                End If
                tt = 5

            Case "16" 'Track II

                z = 1
                If Parametros("TRACK", "33") = True Then  'Datos Adicionales del Establecimiento
                    entrada(1) = salida(z)
                    z = z + 1
                Else
                    entrada(1) = ""
                End If
                tt = 1

        End Select

        ' Rows 0 to tt are created here from lstrta and relabelled below. Every Items(n) used in
        ' the second Select must be at or below the tt set by the first one; CHEQUE sets tt = 10,
        ' which covers Items(9). For an unknown code, tt is still the comma count here, so that
        ' many rows are added before tt becomes -1.
        For v1 = 0 To tt
            lstEntrada.Items.Add(lstrta(v1).campo)
            lstEntrada.Items(v1).SubItems.Add(lstrta(v1).valor)
        Next
        Select Case entrada(0)
            Case "0" 'Compra

                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("40")
                If Parametros("COMPRA", "40") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = "0"
                    entrada(1) = 0
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("41")
                If Parametros("COMPRA", "41") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = "0"
                    entrada(2) = 0
                End If

                lstEntrada.Items(2).SubItems(0).Text = NOM_CAMPO("66")
                If Parametros("COMPRA", "66") = True Then
                    lstEntrada.Items(2).SubItems(1).Text = entrada(3)
                Else
                    lstEntrada.Items(2).SubItems(1).Text = ""
                    entrada(3) = ""
                End If

                lstEntrada.Items(3).SubItems(0).Text = NOM_CAMPO("42")
                If Parametros("COMPRA", "42") = True Then
                    lstEntrada.Items(3).SubItems(1).Text = entrada(4)
                Else
                    lstEntrada.Items(3).SubItems(1).Text = "0"
                    entrada(4) = 0
                End If

                lstEntrada.Items(4).SubItems(0).Text = NOM_CAMPO("44")
                If Parametros("COMPRA", "44") = True Then
                    lstEntrada.Items(4).SubItems(1).Text = entrada(5)
                Else
                    lstEntrada.Items(4).SubItems(1).Text = "0"
                    entrada(5) = 0
                End If

                lstEntrada.Items(5).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("COMPRA", "33") = True Then
                    lstEntrada.Items(5).SubItems(1).Text = entrada(6)
                Else
                    lstEntrada.Items(5).SubItems(1).Text = ""
                    entrada(6) = ""
                End If

            Case "1" 'Anulación
                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("65")
                If Parametros("ANULACION", "65") = True Then 'modalidad
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = ""
                    entrada(1) = ""
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("66")
                If Parametros("ANULACION", "66") = True Then 'num autorizacion
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = ""
                    entrada(2) = ""
                End If

                lstEntrada.Items(2).SubItems(0).Text = NOM_CAMPO("84")
                If Parametros("ANULACION", "84") = True Then 'track II
                    ' Only asterisks are shown for track data; entrada(3) keeps the value read
                    ' from the request.
                    lstEntrada.Items(2).SubItems(1).Text = "********"
                Else
                    lstEntrada.Items(2).SubItems(1).Text = ""
                    entrada(3) = ""
                End If


                lstEntrada.Items(3).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("ANULACION", "33") = True Then
                    lstEntrada.Items(3).SubItems(1).Text = entrada(4)
                Else
                    lstEntrada.Items(3).SubItems(1).Text = ""
                    entrada(4) = ""
                End If

                tt = 4

            Case "2" 'Cheque Taquilla

                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("40")
                If Parametros("CHEQUE", "40") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = "0"
                    entrada(1) = 0
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("66")
                If Parametros("CHEQUE", "66") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = ""
                    entrada(2) = ""
                End If

                lstEntrada.Items(2).SubItems(0).Text = NOM_CAMPO("68")
                If Parametros("CHEQUE", "68") = True Then
                    lstEntrada.Items(2).SubItems(1).Text = entrada(3)
                Else
                    ' A disabled field 68 defaults to "1", unlike the other numeric fields, which
                    ' default to "0".
                    lstEntrada.Items(2).SubItems(1).Text = "1"
                    entrada(3) = 1
                End If

                lstEntrada.Items(3).SubItems(0).Text = NOM_CAMPO("69")
                If Parametros("CHEQUE", "69") = True Then
                    lstEntrada.Items(3).SubItems(1).Text = entrada(4)
                Else
                    lstEntrada.Items(3).SubItems(1).Text = ""
                    entrada(4) = ""
                End If

                lstEntrada.Items(4).SubItems(0).Text = NOM_CAMPO("70")
                If Parametros("CHEQUE", "70") = True Then
                    lstEntrada.Items(4).SubItems(1).Text = entrada(5)
                Else
                    lstEntrada.Items(4).SubItems(1).Text = ""
                    entrada(5) = ""
                End If

                lstEntrada.Items(5).SubItems(0).Text = NOM_CAMPO("71")
                If Parametros("CHEQUE", "71") = True Then
                    lstEntrada.Items(5).SubItems(1).Text = entrada(6)
                Else
                    lstEntrada.Items(5).SubItems(1).Text = ""
                    entrada(6) = ""
                End If

                lstEntrada.Items(6).SubItems(0).Text = NOM_CAMPO("73")
                If Parametros("CHEQUE", "73") = True Then
                    lstEntrada.Items(6).SubItems(1).Text = entrada(7)
                Else
                    lstEntrada.Items(6).SubItems(1).Text = ""
                    entrada(7) = ""
                End If

                lstEntrada.Items(7).SubItems(0).Text = NOM_CAMPO("74")
                If Parametros("CHEQUE", "74") = True Then
                    lstEntrada.Items(7).SubItems(1).Text = entrada(8)
                Else
                    lstEntrada.Items(7).SubItems(1).Text = ""
                    entrada(8) = ""
                End If

                ' Field 75 is listed only when entrada(4) is "2". The branch also sets tt to 9 or
                ' 8, which sizes the group box.
                If entrada(4) = "2" Then
                    lstEntrada.Items(8).SubItems(0).Text = NOM_CAMPO("75")
                    If Parametros("CHEQUE", "75") = True Then
                        lstEntrada.Items(8).SubItems(1).Text = entrada(9)
                    Else
                        lstEntrada.Items(8).SubItems(1).Text = ""
                        entrada(9) = ""
                    End If
                    lstEntrada.Items(9).SubItems(0).Text = NOM_CAMPO("33")
                    If Parametros("CHEQUE", "33") = True Then
                        lstEntrada.Items(9).SubItems(1).Text = entrada(10)
                    Else
                        lstEntrada.Items(9).SubItems(1).Text = ""
                        entrada(10) = ""
                    End If
                    tt = 9
                Else
                    lstEntrada.Items(8).SubItems(0).Text = NOM_CAMPO("33")
                    If Parametros("CHEQUE", "33") = True Then
                        lstEntrada.Items(8).SubItems(1).Text = entrada(10)
                    Else
                        lstEntrada.Items(8).SubItems(1).Text = ""
                        entrada(10) = ""
                    End If
                    tt = 8
                End If

            Case "3" 'Habilitacion Bono
                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("84")
                If Parametros("HABILITACION", "84") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = "********"
                Else
                    lstEntrada.Items(0).SubItems(1).Text = ""
                    entrada(1) = ""
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("HABILITACION", "33") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = ""
                    entrada(2) = ""
                End If

                tt = 2

            Case "4" 'Redencion Bono
                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("40")
                If Parametros("REDENCION", "40") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = "0"
                    entrada(1) = 0
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("REDENCION", "33") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = ""
                    entrada(2) = ""
                End If

                tt = 2

            Case "5" 'Activacion Bono
                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("84")
                If Parametros("ACTIVA", "84") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = "********"
                Else
                    lstEntrada.Items(0).SubItems(1).Text = ""
                    entrada(1) = ""
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("70")
                If Parametros("ACTIVA", "70") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = ""
                    entrada(2) = ""
                End If

                lstEntrada.Items(2).SubItems(0).Text = NOM_CAMPO("71")
                If Parametros("ACTIVA", "71") = True Then
                    lstEntrada.Items(2).SubItems(1).Text = entrada(3)
                Else
                    lstEntrada.Items(2).SubItems(1).Text = ""
                    entrada(3) = ""
                End If

                lstEntrada.Items(3).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("ACTIVA", "33") = True Then
                    lstEntrada.Items(3).SubItems(1).Text = entrada(4)
                Else
                    lstEntrada.Items(3).SubItems(1).Text = ""
                    entrada(4) = ""
                End If


            Case "6" 'Recarga bono 
                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("40")
                If Parametros("RECARGAB", "40") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = "0"
                    entrada(1) = 0
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("84")
                If Parametros("RECARGAB", "84") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = "********"
                Else
                    lstEntrada.Items(1).SubItems(1).Text = ""
                    entrada(2) = ""
                End If

                lstEntrada.Items(2).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("RECARGAB", "33") = True Then
                    lstEntrada.Items(2).SubItems(1).Text = entrada(3)
                Else
                    lstEntrada.Items(2).SubItems(1).Text = ""
                    entrada(3) = ""
                End If
                tt = 3

            Case "8" 'Redencion Puntos MC
                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("40")
                If Parametros("REDIMEP", "40") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = "0"
                    entrada(1) = 0
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("REDIMEP", "33") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = ""
                    entrada(2) = ""
                End If

                tt = 2


            Case "9" 'Acumula Puntos

                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("40")
                If Parametros("ACUMULA", "40") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = "0"
                    entrada(1) = 0
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("41")
                If Parametros("ACUMULA", "41") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = "0"
                    entrada(2) = 0
                End If

                lstEntrada.Items(2).SubItems(0).Text = NOM_CAMPO("70")
                If Parametros("ACUMULA", "70") = True Then
                    lstEntrada.Items(2).SubItems(1).Text = entrada(3)
                Else
                    lstEntrada.Items(2).SubItems(1).Text = ""
                    entrada(3) = ""
                End If

                lstEntrada.Items(3).SubItems(0).Text = NOM_CAMPO("84")
                If Parametros("ACUMULA", "84") = True Then
                    ' The value is written and then replaced by asterisks, so the list shows only
                    ' the mask while entrada(4) keeps the value.
                    lstEntrada.Items(3).SubItems(1).Text = entrada(4)
                    lstEntrada.Items(3).SubItems(1).Text = "********"
                Else
                    lstEntrada.Items(3).SubItems(1).Text = ""
                    entrada(4) = ""
                End If

                lstEntrada.Items(5).SubItems(0).Text = NOM_CAMPO("44")
                If Parametros("ACUMULA", "44") = True Then
                    lstEntrada.Items(5).SubItems(1).Text = entrada(5)
                Else
                    lstEntrada.Items(5).SubItems(1).Text = "0"
                    entrada(5) = 0
                End If

                lstEntrada.Items(4).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("ACUMULA", "33") = True Then
                    lstEntrada.Items(4).SubItems(1).Text = entrada(6)
                Else
                    lstEntrada.Items(4).SubItems(1).Text = ""
                    entrada(6) = ""
                End If

                tt = 6
            Case "10" 'Avance Efectivo

                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("40")
                If Parametros("AVANCE", "40") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = "0"
                    entrada(1) = 0
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("41")
                If Parametros("AVANCE", "41") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = "0"
                    entrada(2) = 0
                End If

                lstEntrada.Items(2).SubItems(0).Text = NOM_CAMPO("66")
                If Parametros("AVANCE", "66") = True Then
                    lstEntrada.Items(2).SubItems(1).Text = entrada(3)
                Else
                    lstEntrada.Items(2).SubItems(1).Text = ""
                    entrada(3) = ""
                End If

                lstEntrada.Items(3).SubItems(0).Text = NOM_CAMPO("42")
                If Parametros("AVANCE", "42") = True Then
                    lstEntrada.Items(3).SubItems(1).Text = entrada(4)
                Else
                    lstEntrada.Items(3).SubItems(1).Text = "0"
                    entrada(4) = 0
                End If

                lstEntrada.Items(4).SubItems(0).Text = NOM_CAMPO("69")
                If Parametros("AVANCE", "69") = True Then
                    lstEntrada.Items(4).SubItems(1).Text = entrada(5)
                Else
                    lstEntrada.Items(4).SubItems(1).Text = "0"
                    entrada(5) = 0
                End If


                lstEntrada.Items(5).SubItems(0).Text = NOM_CAMPO("44")
                If Parametros("AVANCE", "44") = True Then
                    lstEntrada.Items(5).SubItems(1).Text = entrada(6)
                Else
                    lstEntrada.Items(5).SubItems(1).Text = "0"
                    entrada(6) = 0
                End If


                lstEntrada.Items(6).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("AVANCE", "33") = True Then
                    lstEntrada.Items(6).SubItems(1).Text = entrada(7)
                Else
                    lstEntrada.Items(6).SubItems(1).Text = ""
                    entrada(7) = ""
                End If

                tt = 7

            Case "11" 'Recarga Efectivo

                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("40")
                If Parametros("RECARGAE", "40") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = "0"
                    entrada(1) = 0
                End If

                lstEntrada.Items(1).SubItems(0).Text = NOM_CAMPO("89")
                If Parametros("RECARGAE", "89") = True Then
                    lstEntrada.Items(1).SubItems(1).Text = entrada(2)
                Else
                    lstEntrada.Items(1).SubItems(1).Text = ""
                    entrada(2) = ""
                End If

                lstEntrada.Items(2).SubItems(0).Text = NOM_CAMPO("92")
                If Parametros("RECARGAE", "92") = True Then
                    lstEntrada.Items(2).SubItems(1).Text = "********"
                Else
                    lstEntrada.Items(2).SubItems(1).Text = ""
                    entrada(3) = ""
                End If


                lstEntrada.Items(3).SubItems(0).Text = NOM_CAMPO("93")
                If Parametros("RECARGAE", "93") = True Then
                    lstEntrada.Items(3).SubItems(1).Text = entrada(4)
                Else
                    lstEntrada.Items(3).SubItems(1).Text = ""
                    entrada(4) = ""
                End If


                lstEntrada.Items(4).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("RECARGAE", "33") = True Then
                    lstEntrada.Items(4).SubItems(1).Text = entrada(5)
                Else
                    lstEntrada.Items(4).SubItems(1).Text = ""
                    entrada(5) = ""
                End If

                tt = 5
            Case "16" 'Lectura Track II
                lstEntrada.Items(0).SubItems(0).Text = NOM_CAMPO("33")
                If Parametros("TRACK", "33") = True Then
                    lstEntrada.Items(0).SubItems(1).Text = entrada(1)
                Else
                    lstEntrada.Items(0).SubItems(1).Text = ""
                    entrada(1) = ""
                End If

            ' Unknown codes set tt to -1, which makes the group box 44 pixels high and the
            ' function return -1.
            Case Else
                tt = -1
        End Select

        ' 16 pixels per row plus 60. Example: tt = 6 gives 156.
        GrpEntrada.Height = (tt * 16) + 60

        ' With GrpEntrada at Top 51 and Height 156, this puts GrpConfirma at 199, 8 pixels inside
        ' the entry group.
        GrpConfirma.Top = GrpEntrada.Top + GrpEntrada.Height - 8



        ' Width 830 is the admin layout set in Load, and only that layout keeps the 319 minimum
        ' height. Example: 156 + 60 + 62 + 20 = 298, which is raised to 319.
        If Me.Width <> 830 Then
            Me.Height = GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20
        Else
            If GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20 < 319 Then
                Me.Height = 319
            Else
                Me.Height = GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20
            End If
        End If


        'the pause while waiting for data to be inputted
        Application.DoEvents()
        ' Returns the last row index, or -1 for an unknown code; obtener_entrada does not use the
        ' value.
        Return tt
    End Function
    ''' <summary>
    ''' Reads the request line when no operation is pending and shows it together with its operation
    ''' name.
    ''' </summary>
    Public Function obtener_entrada() As String

        Dim tipooper As String
        tipooper = ""
        Try
            Try

                ' The window title shows the licensed name decrypted in Load.
                Me.Text = autorizado
                ' A request is read only while none is in progress, so the input file is not
                ' re-read during the confirmation wait.
                If En_Proceso = False Then
                    tipooper = LeerSolicitud()
                End If

            Catch ex As Exception
                ' A read failure marks the station offline and closes the serial port if it is
                ' open.
                tipooper = ""
                lblEstadoOper.Text = "Sin conexion "
                enlinea = False
                If Com.IsOpen Then
                    Com.Close()
                End If
                fueradelinea.ShowDialog()
            End Try

            ' An empty input file makes ReadLine return Nothing, which compares equal to "" here,
            ' so nothing is shown or sent.
            If tipooper = "" Then
                tipooper = ""
                If enlinea Then lblEstadoOper.Text = "Leyendo ..."
            Else
                lblEntrada.Text = tipooper
                lblSalida.Text = ""
                lblEstadoOper.Text = "Procesando ..."

                'presenta en el grid de entrada los datos
                presenta_datos(tipooper)

                ' Single-digit codes include their comma and two-digit codes do not: "0,..." gives
                ' "0," and "10,..." gives "10". Codes with no Case leave lblTipoOper unchanged.
                Select Case Mid(tipooper, 1, 2)
                    Case "0,"
                        lblTipoOper.Text = "Compra"
                    Case "1,"
                        lblTipoOper.Text = "Anulación"
                    Case "2,"
                        lblTipoOper.Text = "Cheque"
                    Case "3,"
                        lblTipoOper.Text = "Habilitación Bono"
                    Case "4,"
                        lblTipoOper.Text = "Redención Bono"
                    Case "5,"
                        lblTipoOper.Text = "Activa Tarjeta"
                    Case "6,"
                        lblTipoOper.Text = "Recarga Bono"
                    Case "8,"
                        lblTipoOper.Text = "Redención Puntos"
                    Case "9,"
                        lblTipoOper.Text = "Acumula Puntos"
                    Case "10"
                        lblTipoOper.Text = "Avance en Efectivo"
                    Case "11"
                        lblTipoOper.Text = "Recarga en Efectivo"
                    Case "16"
                        lblTipoOper.Text = "Consulta de Track II"

                End Select

            End If

            ' Returns the raw request line, or "" when nothing was read or any step failed.
            obtener_entrada = tipooper

        Catch ex As Exception
            obtener_entrada = ""
        End Try

    End Function
    ''' <summary>
    ''' Returns the first line of AEntrada in the application folder, or "" on failure.
    ''' </summary>
    Public Function LeerSolicitud() As String
        LeerSolicitud = ""

        Try

            ' Removes any earlier response before reading, so a reply to an earlier request is
            ' gone before this one is handled.
            If System.IO.File.Exists(Application.StartupPath & "\" & ASalida) Then
                Kill(Application.StartupPath & "\" & ASalida)
            End If

            Dim objStream As StreamReader

            objStream = File.OpenText(Application.StartupPath & "\" & AEntrada)
            ' Only the first line of AEntrada is the request; any further lines are ignored.
            LeerSolicitud = objStream.ReadLine()


            objStream.Close()

        Catch ex As Exception
            ' Any failure, including a missing input file, writes a 99 response. EscribeRespuesta
            ' also deletes AEntrada, and the next call deletes this response again at the top.
            EscribeRespuesta("99, No se encuentra archivo de entrada")
            LeerSolicitud = ""
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Reads one request, shows it, waits for confirmation within MaxTimeOut, and sends it through
    ''' procesoppal, writing the reply to ASalida. Afterwards it either ends the process or shows
    ''' the result panel, depending on modoVisible.
    ''' </summary>
    Private Sub proceso_unico()

        Dim x As Long
        Dim rta As Integer
        Dim chequeo As Boolean
        Dim w2 As Integer
        Dim retorno As String = ""
        chequeo = False

        Dim ii As Integer = 0
        Dim w4 As Integer = 0
        Dim w1 As Integer


        ' Same countdown as Timer1_Tick, clamped to MaxTimeOut + 1. Example: with MaxTimeOut 30
        ' and 12 seconds elapsed, the label shows "12/30" and the bar sits at 18.
        If En_Proceso Then
            'verificar si la operacion ha sobrepasado el tiempo de espera
            If DateDiff("s", tiempo_fuera, Now) > MaxTimeOut Then
                timeout = MaxTimeOut + 1
                cancelar = False
            Else
                timeout = DateDiff("s", tiempo_fuera, Now)
            End If


            lblactual.Text = timeout & "/" & MaxTimeOut

            If timeout >= MaxTimeOut Then
                Pbar1.Value = 0
            Else
                Pbar1.Value = MaxTimeOut - timeout
            End If

        End If
        If En_Proceso = False Then
            If File.Exists(Application.StartupPath & "\" & ASalida) Then
                Kill(Application.StartupPath & "\" & ASalida)
            End If

            Application.DoEvents()

            timeout = 0
            data = obtener_entrada()

            If data <> "" Then
                lstCampo.Clear()
                timeout = 0
                ' tiempo_fuera marks the start of the confirmation window; both this method and
                ' Timer1_Tick count seconds from it.
                tiempo_fuera = Now
                cancelar = False
                En_Proceso = True
                btnOk.Enabled = True


                ' Modes follow cmbVisible: 1 Invisible, 2 Impresión, 3 Visible, 4 Admin. Only
                ' modes above 1 show the fields and wait for confirmation.
                If modoVisible > 1 Then
                    Me.Visible = True
                    Application.DoEvents()
                    btnOk.Visible = True
                    lblpuertoserie.Text = puerto
                    lblmaxtime.Text = Maxtime
                    lblmaxtimeout.Text = MaxTimeOut
                    lblconfiguracion.Text = setcom
                    txtVisible.Text = modoVisible
                    txtidterminal.Text = id_terminal
                    chkcodigocajero.Checked = IIf(HCodCaj = 1, True, False)

                    Pbar1.Maximum = MaxTimeOut
                    Pbar1.Value = MaxTimeOut

                    Me.Width = 248

                    ' Mode 2 stays fully transparent yet still goes through the confirmation wait.
                    ' Load sets confirmar to True in that mode, so the wait ends at once.
                    If modoVisible < 3 Then
                        Me.Opacity = 0
                    Else
                        Me.Opacity = 100
                        x = SetTopMostWindow(Me.Handle, True)
                    End If
                    If modoVisible = 4 Then
                        Me.Width = 834
                        btnadmin.Text = "<"
                    End If
                    If modoVisible = 3 Then
                        Me.Width = 214
                        btnadmin.Text = ">"
                    End If
                    'Chequear que sea un formato permitido
                    rta = datos_entrada(data, CBool(HCodCaj))

                    If rta > 0 Then

                        ' With Confirmacion "NO", the request is confirmed without the cashier
                        ' pressing the button.
                        If Confirmacion = "NO" Then
                            btnconfirmar()
                        End If

                        ' This is a busy wait. DoEvents lets btnOk, btncancelar and Timer1 run in
                        ' between. The exit test runs on every inner pass, so Maxtime only sets
                        ' how many passes make up one outer round.
                        Do
                            For w2 = 1 To Maxtime
                                Randomize()
                                w1 = Int(w2 * Rnd() + 1)
                                If timeout > MaxTimeOut Or confirmar = True Or cancelar Then
                                    GoTo seguir
                                End If
                                Application.DoEvents()
                            Next
seguir:
                        Loop Until confirmar = True Or timeout > MaxTimeOut Or cancelar

                        ' A request is sent only when it is confirmed, and not cancelled, before
                        ' MaxTimeOut. A timeout equal to MaxTimeOut counts as expired.
                        If timeout < MaxTimeOut And Not cancelar Then

                            ' Com is passed to procesoppal, and its return string is what goes to
                            ' ASalida.
                            retorno = procesoppal(data, Com)
                            escribir_salida1(retorno)

                            'acá se cambia y se presentan todas las respuestas


                            lstCampo.Clear()
                            lstCampo.Columns.Add("Respuesta", 100, HorizontalAlignment.Left)
                            lstCampo.Columns.Add("Valor", 130, HorizontalAlignment.Left)

                            ii = 0
                            w4 = 0


                            ' Shows the non-empty entries of lstrta from 0 to 100, so lstrta must
                            ' have at least 101 elements.
                            Do
                                If lstrta(ii).valor <> "" Then
                                    ' A "Respuesta" entry of "00" is shown as APROBADA, any other
                                    ' value as RECHAZADA.
                                    If lstrta(ii).campo = "Respuesta" Then
                                        If lstrta(ii).valor = "00" Then
                                            lblTipoOper.Text = "APROBADA"
                                        Else
                                            lblTipoOper.Text = "RECHAZADA"
                                        End If
                                    End If
                                    lstCampo.Items.Add(lstrta(ii).campo)
                                    lstCampo.Items(w4).SubItems.Add(lstrta(ii).valor)
                                    w4 = w4 + 1
                                End If
                                ii += 1
                            Loop Until ii > 100
                            btnOk.Visible = True
                            btnOk.Enabled = False

                        Else
                            ' On cancel or expiry, this message goes through procesoppal in place
                            ' of the request, and its result becomes the response.
                            retorno = procesoppal("99, La operacion termina porque se canceló manualmente o sobrepaso el tiempo de espera (Time Out)", Com)
                            escribir_salida1(retorno)
                            lstCampo.Clear()
                            lstCampo.Columns.Add("Respuesta", 100, HorizontalAlignment.Left)
                            lstCampo.Columns.Add("Valor", 130, HorizontalAlignment.Left)

                            ii = 0
                            w4 = 0


                            Do
                                If lstrta(ii).valor <> "" Then
                                    lstCampo.Items.Add(lstrta(ii).campo)
                                    lstCampo.Items(w4).SubItems.Add(lstrta(ii).valor)
                                    w4 = w4 + 1
                                End If
                                ii += 1

                            Loop Until ii > 100
                            cancelar = True
                            btnOk.Visible = True
                            btnOk.Enabled = False
                        End If
                    Else 'Error en la entrada
                        ' An rta of zero or less rejects the request without calling procesoppal.
                        ' The message quotes the first two characters of the line.
                        retorno = "99,Error en tipo de operación. El tipo de operación " & Mid(data, 1, 2) & ", es incorrecto"
                        EscribeRespuesta(retorno)
                    End If

                Else
                    ' Mode 1 asks for no confirmation and sends the request at once.
                    btnOk.Visible = False
                    confirmar = True
                    cancelar = False
                    retorno = procesoppal(data, Com)
                    escribir_salida1(retorno)


                    'acá se cambia y se presentan todas las respuestas


                    lstCampo.Clear()
                    lstCampo.Columns.Add("Respuesta", 100, HorizontalAlignment.Left)
                    lstCampo.Columns.Add("Valor", 130, HorizontalAlignment.Left)

                    ii = 0
                    w4 = 0


                    Do
                        If lstrta(ii).valor <> "" Then
                            lstCampo.Items.Add(lstrta(ii).campo)
                            lstCampo.Items(w4).SubItems.Add(lstrta(ii).valor)
                            w4 = w4 + 1
                        End If
                        ii += 1

                    Loop Until ii > 100
                    btnOk.Visible = True
                    btnOk.Enabled = False


                End If
                ' Clearing the flag stops Timer1_Tick from counting down.
                En_Proceso = False
            End If
        End If



        Application.DoEvents()

        ' Modes 1 and 2 end the process after one request. Modes 3 and 4 stay open to show the
        ' result until a Cerrar button is pressed.
        If modoVisible < 3 Then
            End
        Else
            ' An empty request, or one starting with "99", shows the file error text. A response
            ' starting with "99" shows that response; anything else shows the response list.
            If Mid(data, 1, 2) = "99" Or Trim(data) = "" Then
                Me.GrpError.Top = 84
                Me.GrpError.Left = 3
                ' Example: picLogo 62 + GrpError 220 + 50 gives 332.
                Me.Height = picLogo.Height + GrpError.Height + 50
                lblerror.Text = "Error en proceso, por favor consulte el archivo de salida " & ASalida & " y el archivo Error.txt"
                Me.Width = 216
                GrpError.Visible = True
            ElseIf Mid(retorno, 1, 2) = "99" Then
                Me.GrpError.Top = 84
                Me.GrpError.Left = 3
                Me.Height = picLogo.Height + GrpError.Height + 50
                lblerror.Text = retorno
                GrpError.Visible = True
            Else
                Me.GrpRespuesta.Top = 84
                Me.GrpRespuesta.Left = 3
                Me.Height = picLogo.Height + GrpRespuesta.Height + 50
            End If
        End If

    End Sub
    '=============================================================================
    '=========================================================
    '=========================================================
    Public Function SLRC(ByVal sChar_ As String) As String
        ' XOR of every character code in the string, returned as one character. Example: "AB"
        ' gives 65 Xor 66 = 3, so Chr(3); an empty string gives Chr(0).
        Dim lrc As Integer = 0
        Dim z As Integer
        For z = 1 To Len(sChar_)
            lrc = lrc Xor Asc(Mid(sChar_, z, 1))
        Next z
        Return Chr(lrc)
    End Function

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        btnconfirmar()
    End Sub

    ''' <summary>
    ''' Also called directly when Confirmacion is "NO". Setting confirmar ends the wait loop in
    ''' proceso_unico.
    ''' </summary>
    Public Sub btnconfirmar()
        btnOk.Visible = False
        confirmar = True
        cancelar = False
    End Sub
    Private Sub btncancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btncancelar.Click
        ' Pushing timeout past MaxTimeOut and setting cancelar make the wait loop exit into the
        ' cancel branch, even when Timer1_Tick recomputes timeout from elapsed time first.
        timeout = MaxTimeOut + 1
        lblactual.Text = timeout
        Pbar1.Value = 0
        confirmar = False
        cancelar = True
        lblEstadoOper.Text = "Cancelada"
        btnOk.Visible = True
    End Sub

    Public Sub escribir_salida1(ByVal data As String)
        lblEstadoOper.Text = "Respondiendo ..."

        Try

            EscribeRespuesta(data)
            lblSalida.Text = data
            lblEstadoOper.Text = ""
            lblTipoOper.Text = ""
        Catch ex As Exception
            lblEstadoOper.Text = "Sin conexion ASP ..."
        End Try
    End Sub

    ''' <summary>
    ''' Both files are deleted first. Removing AEntrada stops the same request from being read
    ''' again. Removing ASalida leaves only this line in it, because AppendText would otherwise add
    ''' to the old content. Delete errors are ignored, so a file that cannot be deleted keeps its
    ''' old lines.
    ''' </summary>
    Public Sub EscribeRespuesta(ByVal data As String)
        Try

            If System.IO.File.Exists(Application.StartupPath & "\" & ASalida) Then
                Kill(Application.StartupPath & "\" & ASalida)
            End If

            If System.IO.File.Exists(Application.StartupPath & "\" & AEntrada) Then
                Kill(Application.StartupPath & "\" & AEntrada)
            End If

        Catch ex As Exception

        End Try


        Try
            Dim objStream As StreamWriter
            objStream = File.AppendText(Application.StartupPath & "\" & ASalida)
            objStream.WriteLine(data)
            objStream.Close()
        Catch ex As Exception
            ' Write failures go to control_error under "Escribe Rta" and are not rethrown.
            control_error(ex.Message, "Escribe Rta")
        End Try


    End Sub

    ''' <summary>
    ''' Applies the edited settings and saves them to CONFIG.belteto.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim objStream As StreamWriter
        Try

            ' All conversions run before the file is written. A non-numeric entry, or a mode above
            ' 255 for CByte, throws; the Catch below logs it to error.txt and CONFIG.belteto is
            ' not written. Values assigned before the failing line stay changed in memory.
            modoVisible = CByte(txtVisible.Text)
            HCodCaj = IIf(chkcodigocajero.Checked = True, 1, 0)
            MaxTimeOut = CDbl(lblmaxtimeout.Text)
            Pbar1.Maximum = MaxTimeOut
            Maxtime = CDbl(lblmaxtime.Text)
            setcom = lblconfiguracion.Text
            puerto = lblpuertoserie.Text
            id_terminal = txtidterminal.Text


            lblactual.Text = "0/" & MaxTimeOut
            ' A MaxTimeOut of 0 makes this -1, below the bar minimum. That throws, and the save is
            ' skipped the same way.
            Pbar1.Value = (MaxTimeOut - 1)

            ' The admin button is hidden here and shown again only by Case Else, meaning any mode
            ' other than 1 to 3.
            btnadmin.Visible = False

            ' Moves the response group off screen.
            GrpRespuesta.Top = 1000


            ' Same mode layouts as Load; modes 1 and 2 hide the window and preset confirmar.
            Select Case modoVisible

                Case 1     'modoVisible = invisible
                    Me.Opacity = 0

                    confirmar = True

                Case 2     'modoVisible = Impresion
                    Me.Opacity = 0

                    confirmar = True

                Case 3
                    'modoVisible = Visible pero sin configuracion
                    Me.Opacity = 100
                    Me.Width = 214
                    Me.Height = GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20

                    btnadmin.Text = ">"

                Case Else ' Visible y administrador
                    btnadmin.Visible = True
                    Me.Opacity = 100
                    Me.Width = 834
                    btnadmin.Text = "<"

                    If GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20 < 319 Then
                        Me.Height = 319
                    Else
                        Me.Height = GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20
                    End If
            End Select

            ' The file is rewritten in full, one [KEY]=value line per setting. AEntrada, ASalida
            ' and Confirmacion are written back unchanged, since the form has no fields for them.
            objStream = New StreamWriter(Application.StartupPath & "\CONFIG.belteto")
            objStream.WriteLine("[ID-TERMINAL]=" & id_terminal)
            objStream.WriteLine("[PUERTO]=" & puerto)
            objStream.WriteLine("[CONFIGURACION]=" & setcom)
            objStream.WriteLine("[SLEEP]=" & Maxtime)
            objStream.WriteLine("[TIMEOUT]=" & MaxTimeOut)
            objStream.WriteLine("[VISIBLE]=" & modoVisible)
            objStream.WriteLine("[CODIGOCAJERO]=" & HCodCaj)
            objStream.WriteLine("[ENTRADA]=" & AEntrada)
            objStream.WriteLine("[SALIDA]=" & ASalida)
            objStream.WriteLine("[CONFIRMAR]=" & Confirmacion)
            objStream.Close()

        Catch ex As Exception
            control_error(ex.Message, "Guardar configuracion")

        End Try

    End Sub



    Private Sub btnadmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnadmin.Click
        ' Width 834 means the admin panel is open; any other width opens it. Both states keep a
        ' height of at least 319.
        If Me.Width = 834 Then
            'esconder el panel
            Me.Width = 214
            If GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20 < 319 Then
                Me.Height = 319
            Else
                Me.Height = GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20
            End If
            btnadmin.Text = ">"
        Else
            'mostra el panel
            Me.Width = 834
            If GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20 < 319 Then
                Me.Height = 319
            Else
                Me.Height = GrpEntrada.Height + GrpConfirma.Height + picLogo.Height + 20
            End If
            btnadmin.Text = "<"
        End If
    End Sub

    Private Sub BELTETO_pos_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing from the window is always cancelled here. The program only exits through the End
        ' statements in the Cerrar buttons, Timer1_Tick, proceso_unico and the license check.
        e.Cancel = True
    End Sub


    Private Sub BELTETO_pos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Logo As New Splash
        ultima_verificacion = Now

        Try

            Try

                ' The log and error files are removed at each start, so they hold only this run.
                If System.IO.File.Exists(Application.StartupPath & "\logserial.dat") Then
                    Kill(Application.StartupPath & "\logserial.dat")
                End If
                If System.IO.File.Exists(Application.StartupPath & "\error.txt") Then
                    Kill(Application.StartupPath & "\error.txt")
                End If

            Catch ex As Exception
            End Try

            Dim objStream As StreamReader
            ' Four lines are read in order into autorizado, vencimiento, licencia and version, and
            ' each is passed to desencripta. Any exception here, such as a missing file, shows the
            ' message and ends the program.
            objStream = File.OpenText(Application.StartupPath & "\licencia.belteto")
            autorizado = objStream.ReadLine()
            vencimiento = objStream.ReadLine()
            licencia = objStream.ReadLine()
            version = objStream.ReadLine()
            objStream.Close()

            autorizado = desencripta(autorizado, "CLAVE_LICENCIA")
            vencimiento = desencripta(vencimiento, "CLAVE_LICENCIA")
            licencia = desencripta(licencia, "CLAVE_LICENCIA")
            version = desencripta(version, "CLAVE_LICENCIA")


            Logo.Lblcliente.Text = autorizado
            Logo.lblLicencia.Text = licencia
            Logo.LblVersion.Text = version

            Application.DoEvents()

        Catch ex As Exception

            MessageBox.Show("Problemas con la verificacion de la licencia, por favor solicite una licencia valida", "Licencia BELTETO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End

        End Try

        iniciar(Logo)
    End Sub

    ''' <summary>
    ''' Lo que Load hace una vez verificada la licencia.
    ''' </summary>
    Private Sub iniciar(ByVal Logo As Splash)
        Dim respuesta As Boolean

        ' On False, the error panel is shown, a 99 response is written, Timer1 stays off and no
        ' request is processed.
        respuesta = configurar(Com)

        If respuesta = True Then
            lblTipoOper.Text = realpuerto
            lblpuertoserie.Text = puerto
            lblmaxtime.Text = Maxtime
            lblmaxtimeout.Text = MaxTimeOut
            lblconfiguracion.Text = setcom
            txtVisible.Text = modoVisible
            ' A modoVisible above 4 makes SelectedIndex throw, since the combo has four items.
            ' Setting the index raises cmbVisible_SelectedIndexChanged, which writes the same mode
            ' back into txtVisible.
            cmbVisible.SelectedIndex = (modoVisible - 1)
            txtidterminal.Text = id_terminal
            chkcodigocajero.Checked = IIf(HCodCaj = 1, True, False)
            Pbar1.Maximum = MaxTimeOut
            Pbar1.Value = MaxTimeOut

            ' Modes 1 and 2 hide the window and preset confirmar, so no confirmation is waited
            ' for.
            Select Case modoVisible


                Case 1  ' invisible
                    Me.Opacity = 0
                    confirmar = True

                Case 2 ' impresion
                    Me.Opacity = 0
                    confirmar = True

                Case 3
                    Me.Opacity = 100
                    Me.Width = 214


                Case Else
                    Me.Opacity = 100
                    Me.Width = 830

            End Select

            ' Timer1 starts before proceso_unico, so its one-second ticks run the countdown during
            ' the wait loop's DoEvents calls.
            Timer1.Enabled = True

            Lblcliente.Text = "Pagos Ejemplo"

            lblLicencia.Text = licencia
            LblVersion.Text = version

            Logo.Close()
            Logo.Dispose()
            ' One request is processed per start; proceso_unico is called only here.
            BeginInvoke(New MethodInvoker(AddressOf proceso_unico))

        Else
            GrpError.Top = 84
            GrpError.Left = 3
            GrpError.Visible = True
            Me.Height = picLogo.Height + GrpError.Height + 50
            lblerror.Text = "Error en la configuracion del Puerto Serial"
            EscribeRespuesta("99, Error en la configuracion del Puerto Serial")

        End If
        TopMost = True
    End Sub


    Private Sub cmbVisible_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbVisible.SelectedIndexChanged
        ' Combo index 0 to 3 maps to modes 1 to 4. btnSave reads the mode from txtVisible, not
        ' from the combo.
        txtVisible.Text = cmbVisible.SelectedIndex + 1
    End Sub



    ''' <summary>
    ''' Runs every second while Timer1 is enabled and acts only while a request is pending.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If En_Proceso Then
            'vverifica si ha sobrepasado el tiempo de espera
            If DateDiff("s", tiempo_fuera, Now) > MaxTimeOut Then
                timeout = MaxTimeOut + 1
                cancelar = False
            Else
                timeout = DateDiff("s", tiempo_fuera, Now)
            End If


            lblactual.Text = timeout & "/" & MaxTimeOut
            ' Reaching MaxTimeOut writes a 99 response and ends the process. A plain timeout
            ' therefore never returns to the wait loop in proceso_unico; only btncancelar leads to
            ' its cancel branch.
            If timeout >= MaxTimeOut Then
                Pbar1.Value = 0
                EscribeRespuesta("99,Se supera el tiempo de espera, operacion cancelada")
                En_Proceso = False
                Application.DoEvents()
                End
            Else
                Pbar1.Value = MaxTimeOut - timeout
            End If
        End If
    End Sub

    ''' <summary>
    ''' End terminates at once; every other way of closing is cancelled in FormClosing.
    ''' </summary>
    Private Sub btnCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrar.Click
        End
    End Sub

    Private Sub btncerrar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncerrar1.Click
        End
    End Sub


End Class
