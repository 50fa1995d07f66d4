Imports System.Diagnostics

Public Class Arranque

    Private Function Xdotool(ByVal argumentos As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("xdotool", argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim texto As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return texto.Trim()
    End Function

    <Fact>
    Public Sub SinLicenciaMuestraElAvisoYTerminaSinProcesar()
        Dim carpeta As String = Preparar(Venta, "")
        Dim inicio As New ProcessStartInfo("mono", "App.exe") With {.WorkingDirectory = carpeta, .UseShellExecute = False}
        inicio.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim programa As Process = Process.Start(inicio)
        Dim ventana As String = ""
        Dim limite As Date = Now.AddSeconds(30)
        Do While ventana = "" And Now < limite And Not programa.HasExited
            Threading.Thread.Sleep(300)
            ventana = Xdotool("search --name ""^Licencia BELTETO$""")
        Loop
        Assert.NotEqual("", ventana)
        Assert.False(programa.HasExited)

        Xdotool("key --window " & Split(ventana, vbLf)(0) & " Return")
        Assert.True(programa.WaitForExit(20000))
        Assert.False(File.Exists(Path.Combine(carpeta, "OUT.TXT")))
        Assert.True(File.Exists(Path.Combine(carpeta, "IN.TXT")))
    End Sub

End Class
