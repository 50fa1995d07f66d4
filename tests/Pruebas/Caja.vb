' Corre el programa como lo hace la caja: una carpeta con App.exe, sus ajustes y la solicitud en
' IN.TXT; la linea serie (socat) con el datafono de stubs/ al otro lado; y el lanzador, que arranca
' el formulario detras de la verificacion de la licencia. Los procesos terminan con End, por eso
' cada corrida es un proceso aparte y lo que deja se lee de su carpeta.
Imports System.Diagnostics

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Corrida
    Public ReadOnly Carpeta As String

    Public Sub New(ByVal carpeta As String)
        Me.Carpeta = carpeta
    End Sub

    ' Lo que el programa escribio en OUT.TXT, o Nothing.
    Public Function Salida() As String
        Return If(File.Exists(Path.Combine(Carpeta, "OUT.TXT")), File.ReadAllText(Path.Combine(Carpeta, "OUT.TXT")).TrimEnd(), Nothing)
    End Function

    ' Los campos que el datafono recibio de la caja, NN=valor.
    Public Function Recibido() As String()
        Return If(File.Exists(Path.Combine(Carpeta, "datafono.txt")), File.ReadAllLines(Path.Combine(Carpeta, "datafono.txt")), {})
    End Function

    ' Cada volcado del lanzador, Forma.Control.Propiedad -> valor.
    Public Function Pantallas() As List(Of Dictionary(Of String, String))
        Dim lista As New List(Of Dictionary(Of String, String))
        Dim actual As New Dictionary(Of String, String)
        For Each linea As String In File.ReadAllLines(Path.Combine(Carpeta, "pantalla.txt"))
            If linea = "--" Then
                lista.Add(actual)
                actual = New Dictionary(Of String, String)
            Else
                actual(Split(linea, "=")(0)) = Mid(linea, InStr(linea, "=") + 1)
            End If
        Next
        Return lista
    End Function
End Class

Public Module Caja

    Public ReadOnly Binarios As String = AppDomain.CurrentDomain.BaseDirectory
    Public Const Venta As String = "0,10000,1600,FAC123,8400,0,CAJA01"
    Public Const Tarjeta As String = "4111111111111111 CR VISA"

    ' Una carpeta nueva con el programa, CONFIG.belteto con los ajustes dados ("[CLAVE]=valor;...")
    ' y, si la hay, la solicitud en IN.TXT.
    Public Function Preparar(ByVal entrada As String, ByVal ajustes As String) As String
        Dim carpeta As String = Path.Combine(Binarios, "cajas", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(carpeta)
        For Each archivo As String In Directory.GetFiles(Binarios)
            If Path.GetFileName(archivo) Like "App.*" Or Path.GetFileName(archivo) Like "Lanzador.*" Or Path.GetFileName(archivo) Like "System.*.dll" Or archivo.EndsWith(".belteto") Then
                File.Copy(archivo, Path.Combine(carpeta, Path.GetFileName(archivo)))
            End If
        Next
        Dim config As String() = File.ReadAllLines(Path.Combine(carpeta, "CONFIG.belteto"))
        For Each ajuste As String In Split(ajustes, ";").Where(Function(a) a <> "")
            config = config.Select(Function(l) If(Split(l, "=")(0) = Split(ajuste, "=")(0), ajuste, l)).ToArray()
        Next
        File.WriteAllLines(Path.Combine(carpeta, "CONFIG.belteto"), config)
        If entrada IsNot Nothing Then File.WriteAllText(Path.Combine(carpeta, "IN.TXT"), entrada & vbLf)
        Return carpeta
    End Function

    ' datafono: Nothing, ningun puerto COM1; "", una linea sin nadie al otro lado; si no, los
    ' argumentos del datafono de stubs/.
    Public Function Correr(ByVal entrada As String, ByVal datafono As String, Optional ByVal acciones As String = "", Optional ByVal ajustes As String = "") As Corrida
        Dim carpeta As String = Preparar(entrada, ajustes)
        Dim linea As Process = Nothing
        If datafono IsNot Nothing Then
            Dim otroLado As String = If(datafono = "", "pty,raw,echo=0", """EXEC:mono " & Path.Combine(Binarios, "Datafono.exe") & " " & datafono & """")
            linea = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=COM1 " & otroLado) With {.WorkingDirectory = carpeta, .UseShellExecute = False})
            Dim limite As Date = Now.AddSeconds(10)
            Do Until File.Exists(Path.Combine(carpeta, "COM1")) Or Now > limite
                Threading.Thread.Sleep(100)
            Loop
        End If

        Dim inicio As New ProcessStartInfo("mono", "Lanzador.exe") With {.WorkingDirectory = carpeta, .UseShellExecute = False}
        inicio.EnvironmentVariables("MONO_IOMAP") = "all"
        inicio.EnvironmentVariables("LD_PRELOAD") = Path.Combine(Binarios, "ptyioctl.so")
        inicio.EnvironmentVariables("ACCIONES") = acciones
        Dim programa As Process = Process.Start(inicio)
        Dim termino As Boolean = programa.WaitForExit(90000)
        If Not termino Then programa.Kill()
        If linea IsNot Nothing AndAlso Not linea.HasExited Then linea.Kill()
        Assert.True(termino, "el programa no termino: " & carpeta)
        Return New Corrida(carpeta)
    End Function

End Module
