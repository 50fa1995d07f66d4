' Stand-in for the card terminal (the datafono): not the device, only its side of the serial line as
' the program's code speaks it. socat runs it on the other end of the pty that the program opens as
' COM<n>, with the line on its standard input and output. Frame: STX, body length as BCD, body, ETX,
' LRC (XOR from the length to ETX); each good frame is answered ACK, a bad one NACK.
'
'   Datafono.exe tipo saldo tarjeta cuenta franquicia [extra ...] [ruido]
'
' It announces the operation keyed on it (tipo: 00, 01, ... ; 99 cancels), listing for 00 and 09
' the fields given as extra that the till may send; for 08 (Track II) the announcement carries the
' card and the track (the first extra) and is all. It waits for the ACK of that announcement as long
' as the line is open: the till reads it only once the cashier confirms. It then takes the till's
' request, writes its fields to datafono.txt (one NN=value line each), waits a second, as a host
' would, and answers:
' 00 "00", or "51" when field 40 exceeds saldo; 01 and 77 from the counter in datafono.num; 40 and 41
' as received; 30, 34 and 35 from its arguments. To the till's cancel frame after a 99 it answers
' with "1" after the header. With ruido, the first copy of its answer comes with one bit flipped in
' the answer code, as line noise would leave it, and the copy it sends on the till's NACK is clean.
Imports System.Collections.Concurrent
Imports System.Threading

Module Datafono

    Private Const STX As Byte = 2
    Private Const ETX As Byte = 3
    Private Const ACK As Byte = 6
    Private Const NACK As Byte = &H15
    Private Const FS As Char = ChrW(&H1C)
    Private Const header As String = "60000000001"

    Private ReadOnly latin As Text.Encoding = Text.Encoding.GetEncoding(28591)
    Private ReadOnly entrada As New BlockingCollection(Of Integer)
    Private ReadOnly salida As IO.Stream = Console.OpenStandardOutput()

    Sub Main(ByVal args() As String)
        Dim ruido As Boolean = args.Contains("ruido")
        args = args.Where(Function(a) a <> "ruido").ToArray()
        Dim tipo As String = args(0)
        Dim anuncio As String = header & "0" & tipo & "000"

        Dim lector As New Thread(Sub()
                                     Dim linea As IO.Stream = Console.OpenStandardInput()
                                     Dim b As Integer
                                     Do
                                         b = linea.ReadByte()
                                         entrada.Add(b)
                                     Loop While b >= 0
                                 End Sub)
        lector.IsBackground = True
        lector.Start()

        If tipo = "08" Then
            anuncio = anuncio & CAMPO("30", args(2)) & CAMPO("93", args(5))
        ElseIf tipo = "00" Or tipo = "09" Then
            For i As Integer = 5 To args.Length - 1
                anuncio = anuncio & CAMPO(args(i), "")
            Next
        End If
        If Not Enviar(anuncio, Timeout.Infinite) Or tipo = "08" Then Exit Sub

        Dim pedido As Dictionary(Of String, String) = Recibir()
        If pedido Is Nothing Then Exit Sub
        IO.File.AppendAllLines("datafono.txt", From c In pedido Select c.Key & "=" & c.Value)

        If tipo = "99" Then
            Enviar(header & "1" & tipo & "000")
            Exit Sub
        End If

        Dim numero As Integer = 1
        If IO.File.Exists("datafono.num") Then numero = CInt(IO.File.ReadAllText("datafono.num")) + 1
        IO.File.WriteAllText("datafono.num", CStr(numero))
        Dim monto As String = If(pedido.ContainsKey("40"), pedido("40"), "0")
        Dim respuesta As String = If(Val(monto) > Val(args(1)), "51", "00")

        Thread.Sleep(1000)
        Enviar(header & "0" & tipo & "000" & CAMPO("00", respuesta) & CAMPO("01", Format(numero, "000000")) _
               & CAMPO("30", args(2)) & CAMPO("34", args(3)) & CAMPO("35", args(4)) _
               & CAMPO("40", monto) & CAMPO("41", If(pedido.ContainsKey("41"), pedido("41"), "0")) _
               & CAMPO("77", Format(numero, "000000")), ruido:=ruido)
    End Sub

    Private Function CAMPO(ByVal ncampo As String, ByVal valor As String) As String
        Return FS & ncampo & Chr(0) & ChrW(Len(valor)) & valor
    End Function

    ' Sends a frame until it is answered ACK; False after three NACKs, or when espera ms pass in silence
    ' or the line closes. With ruido the first copy has a bit of the answer code flipped.
    Private Function Enviar(ByVal cuerpo As String, Optional ByVal espera As Integer = 10000, Optional ByVal ruido As Boolean = False) As Boolean
        Dim largo As String = Format(Len(cuerpo), "0000")
        Dim trama As New List(Of Byte) From {STX, CByte(Val(Mid(largo, 1, 1)) * 16 + Val(Mid(largo, 2, 1))), CByte(Val(Mid(largo, 3, 1)) * 16 + Val(Mid(largo, 4, 1)))}
        trama.AddRange(latin.GetBytes(cuerpo))
        trama.Add(ETX)
        trama.Add(trama.Skip(1).Aggregate(Function(a, b) a Xor b))

        For intento As Integer = 1 To 3
            Dim copia As Byte() = trama.ToArray()
            If ruido And intento = 1 Then copia(25) = copia(25) Xor CByte(1)
            salida.Write(copia, 0, copia.Length)
            salida.Flush()
            Dim b As Integer
            Do
                b = Leer(espera)
                If b = ACK Then Return True
            Loop Until b = NACK Or b < 0
            If b < 0 Then Return False
        Next
        Return False
    End Function

    ' Reads the till's next frame and answers it; its fields by number, or Nothing when none comes.
    Private Function Recibir() As Dictionary(Of String, String)
        For intento As Integer = 1 To 3
            Dim b As Integer
            Do
                b = Leer(30000)
                If b < 0 Then Return Nothing
            Loop Until b = STX
            Dim alto As Integer = Leer(2000), bajo As Integer = Leer(2000)
            Dim largo As Integer = (alto >> 4) * 1000 + (alto And 15) * 100 + (bajo >> 4) * 10 + (bajo And 15)
            Dim bytes As New List(Of Byte) From {CByte(alto), CByte(bajo)}
            For i As Integer = 1 To largo + 2
                bytes.Add(CByte(Math.Max(Leer(2000), 0)))
            Next
            Dim ok As Boolean = bytes(bytes.Count - 2) = ETX And bytes.Take(bytes.Count - 1).Aggregate(Function(a, c) a Xor c) = bytes.Last()
            salida.WriteByte(If(ok, ACK, NACK))
            salida.Flush()
            If ok Then
                Dim campos As New Dictionary(Of String, String)
                For Each pieza As String In latin.GetString(bytes.ToArray(), 2, largo).Split(FS).Skip(1)
                    campos(Left(pieza, 2)) = Mid(pieza, 5)
                Next
                Return campos
            End If
        Next
        Return Nothing
    End Function

    Private Function Leer(ByVal espera As Integer) As Integer
        Dim b As Integer
        If entrada.TryTake(b, espera) Then Return b
        Return -1
    End Function

End Module
