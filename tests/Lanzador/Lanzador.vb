' Lanzador de las pruebas. Se copia junto a App.exe (Application.StartupPath es su carpeta), crea
' BELTETO_pos, le quita su Load, que verifica la licencia, y en su lugar llama a iniciar, lo que Load
' hace una vez verificada. Luego sigue, uno por vez, los pasos de la variable ACCIONES (separados
' por "|"), como lo haria un cajero:
'   espera:Forma.Control.Propiedad=patron  hasta que la pantalla lo muestre (patron de Like)
'   fija:Forma.Control.Propiedad=valor     escribe en el control
'   clic:Forma.Control                     oprime el boton cuando esta visible y habilitado
'   cerrar:Forma                           cierra la forma (un MessageBox) y espera que se vaya
'   volcar                                 agrega lo que muestra la pantalla a pantalla.txt
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

Module Lanzador

    Private pasos() As String
    Private paso As Integer

    Sub Main()
        Dim forma As New BELTETO_pos
        RemoveHandler forma.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), forma, "BELTETO_pos_Load"), EventHandler)
        AddHandler forma.Load, Sub() GetType(BELTETO_pos).GetMethod("iniciar", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(forma, New Object() {New Splash})
        pasos = Split(Environment.GetEnvironmentVariable("ACCIONES") & "", "|")
        Dim reloj As New Timer With {.Interval = 200}
        AddHandler reloj.Tick, AddressOf Avanzar
        reloj.Start()
        Application.Run(forma)
    End Sub

    Private Sub Avanzar(ByVal sender As Object, ByVal e As EventArgs)
        If paso > UBound(pasos) OrElse pasos(paso) = "" Then Exit Sub
        Dim verbo As String = Split(pasos(paso), ":")(0)
        Dim resto As String = Mid(pasos(paso), Len(verbo) + 2)
        Dim clave As String = Split(resto, "=")(0)
        Dim valor As String = Mid(resto, Len(clave) + 2)
        Dim partes() As String = Split(clave, ".")
        Dim foto As Dictionary(Of String, String) = Fotografiar()
        Dim control As Control = Nothing
        If partes.Length > 1 Then control = Formas().Where(Function(f) NombreDe(f) = partes(0)).SelectMany(Function(f) f.Controls.Find(partes(1), True)).FirstOrDefault()

        Select Case verbo
            Case "espera"
                If Not foto.ContainsKey(clave) OrElse Not foto(clave) Like valor Then Exit Sub
            Case "fija"
                If control Is Nothing Then Exit Sub
            Case "clic"
                If control Is Nothing OrElse Not control.Visible OrElse Not control.Enabled Then Exit Sub
            Case "cerrar"
                ' Sigue cuando la forma ya no esta.
                Dim abierta As Form = Formas().FirstOrDefault(Function(f) NombreDe(f) = clave AndAlso f.Visible)
                If abierta IsNot Nothing Then
                    abierta.Close()
                    Exit Sub
                End If
        End Select
        paso += 1

        Select Case verbo
            Case "fija"
                Dim propiedad As PropertyInfo = control.GetType().GetProperty(partes(2))
                propiedad.SetValue(control, Convert.ChangeType(valor, propiedad.PropertyType))
            Case "clic"
                ' Fuera del Tick: mientras corre, Mono no vuelve a disparar este reloj.
                Dim boton As Button = CType(control, Button)
                boton.BeginInvoke(New MethodInvoker(AddressOf boton.PerformClick))
            Case "volcar"
                File.AppendAllLines(Application.StartupPath & "/pantalla.txt", foto.Select(Function(kv) kv.Key & "=" & kv.Value).Concat({"--"}))
        End Select
    End Sub

    Private Function Formas() As Form()
        Return Application.OpenForms.Cast(Of Form).ToArray()
    End Function

    Private Function NombreDe(ByVal f As Form) As String
        Return If(f.Name = "", f.GetType().Name, f.Name)
    End Function

    ' Forma.Control.Propiedad=valor de cada forma abierta y sus controles; las filas de una lista como
    ' Forma.Lista(i)=campo|valor; el texto de un MessageBox como MessageBoxForm.msgbox_text.
    Private Function Fotografiar() As Dictionary(Of String, String)
        Dim foto As New Dictionary(Of String, String)
        For Each f As Form In Formas()
            Registrar(foto, NombreDe(f), f)
            foto(NombreDe(f) & ".Activo") = If(f.ActiveControl Is Nothing, "", f.ActiveControl.Name)
            For Each campo As FieldInfo In f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                If campo.FieldType Is GetType(String) Then foto(NombreDe(f) & "." & campo.Name) = CStr(campo.GetValue(f))
            Next
            Dim pendientes As New Queue(Of Control)(f.Controls.Cast(Of Control))
            Do While pendientes.Count > 0
                Dim c As Control = pendientes.Dequeue()
                Registrar(foto, NombreDe(f) & "." & c.Name, c)
                For Each hijo As Control In c.Controls
                    pendientes.Enqueue(hijo)
                Next
            Loop
        Next
        Return foto
    End Function

    Private Sub Registrar(ByVal foto As Dictionary(Of String, String), ByVal clave As String, ByVal c As Control)
        For Each nombre As String In {"Text", "Visible", "Enabled", "Top", "Width", "Opacity", "Checked", "SelectedIndex"}
            Dim propiedad As PropertyInfo = c.GetType().GetProperty(nombre)
            If propiedad IsNot Nothing Then foto(clave & "." & nombre) = Convert.ToString(propiedad.GetValue(c))
        Next
        If TypeOf c Is ListView Then
            For Each fila As ListViewItem In CType(c, ListView).Items
                foto(clave & "(" & fila.Index & ")") = String.Join("|", fila.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
            Next
        End If
    End Sub

End Module
