' Stand-in for the web sites that Form1 opens: the time page (www.worldtimeserver.com) and the campus
' reservation site (app.campus.example/ReservaPractica). An HttpListener on 127.0.0.1, port
' WEB_STANDIN_PORT (8089 if unset), serves https://host/path as http://127.0.0.1:port/host/path.
' The engine stand-in renders no forms, so each page says what the student does there, and the two
' actions on the site (log in and press Buscar; choose the dependency and press Consultar) are played
' by a meta refresh after a short delay. The reservations come from the file RESERVAS_FILE: a line a
' reservation, fields split by ";": fecha (dd/mm/yyyy, or "hoy"), turno, bloque, sala, equipo,
' dependencia, estado, asistencia.
Imports System.IO
Imports System.Net

Module Sitio

    Private Const Reservas = "app.campus.example/ReservaPractica/"

    Sub Main()
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("WEB_STANDIN_PORT"), "8089") & "/")
        listener.Start()
        Do
            Dim context = listener.GetContext()
            Dim page = Pagina(context.Request.Url.AbsolutePath.TrimStart("/"c) & context.Request.Url.Query)
            Dim body = Text.Encoding.UTF8.GetBytes(If(page, "<html><body>No existe la pagina</body></html>"))
            context.Response.StatusCode = If(page Is Nothing, 404, 200)
            context.Response.ContentType = "text/html; charset=utf-8"
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>The page at host/path, or Nothing.</summary>
    Function Pagina(address As String) As String
        Select Case address
            Case "www.worldtimeserver.com/"
                Return Html("", "<h1>Que hora es en Bogota</h1><p>" & Date.Now.ToString("HH:mm:ss, dd/MM/yyyy") & " - Hora de Colombia</p>")
            Case Reservas
                Return Html(Refresco(0, "login.do"), "<p>Sistema de reservas para practicas</p>")
            Case Reservas & "login.do"
                Return Html(Refresco(3, "buscar.do"), "<p>Usuario: <input name=usuario> Contrasena: <input type=password name=clave> <input type=submit value=Buscar></p>" &
                            "<p>(Simulado: en 3 segundos el estudiante ingresa y da clic en Buscar.)</p>")
            Case Reservas & "buscar.do"
                Return Html("", "<p>Bienvenido. Consulte sus reservas.</p>")
            Case Reservas & "reserva/consultarReserva.do"
                Return Html(Refresco(0, "consultarReserva.do?paso=2"), "<p>Consultar reserva</p>")
            Case Reservas & "reserva/consultarReserva.do?paso=2"
                Return Html(Refresco(0, "consultarReserva.do?paso=3"), "<p>Consultar reserva</p>")
            Case Reservas & "reserva/consultarReserva.do?paso=3"
                Return Html(Refresco(3, "consultarReserva.do?paso=resultado"), "<p>Dependencia: <select name=dependencia><option>Seccion Centro Docente de Computos bloque 14</option></select> <input type=submit value=Consultar></p>" &
                            "<p>(Simulado: en 3 segundos el estudiante elige la dependencia y da clic en Consultar.)</p>")
            Case Reservas & "reserva/consultarReserva.do?paso=resultado"
                Return Html("", Resultado())
        End Select
        Return Nothing
    End Function

    ''' <summary>The student's reservations: after "registros consultados: N", rows of nine cells.</summary>
    Function Resultado() As String
        Dim archivo = Environment.GetEnvironmentVariable("RESERVAS_FILE")
        Dim filas As New Text.StringBuilder()
        Dim cuenta = 0
        For Each linea In File.ReadAllLines(archivo).Where(Function(l) l.Trim() <> "" AndAlso Not l.StartsWith("#"))
            Dim campos = linea.Split(";"c).Select(Function(c) c.Trim()).ToArray()
            If campos(0).ToLowerInvariant() = "hoy" Then campos(0) = Date.Now.ToString("dd/MM/yyyy")
            cuenta += 1
            filas.Append("<TR>" & String.Concat({CStr(cuenta)}.Concat(campos).Select(Function(c) "<TD class=texto>" & WebUtility.HtmlEncode(c) & "</TD>")) & "</TR>" & vbLf)
        Next
        Return "<p>registros consultados: " & cuenta & "</p>" & vbLf & "<TABLE>" & vbLf &
            "<TR><TH>No.</TH><TH>Fecha</TH><TH>Turno</TH><TH>Bloque</TH><TH>Sala</TH><TH>Equipo</TH><TH>Dependencia</TH><TH>Estado</TH><TH>Asistencia</TH></TR>" & vbLf &
            filas.ToString() & "</TABLE>"
    End Function

    Function Refresco(segundos As Integer, destino As String) As String
        Return "<meta http-equiv=""refresh"" content=""" & segundos & "; url=" & destino & """>"
    End Function

    Function Html(head As String, body As String) As String
        Return "<html><head>" & head & "</head><body>" & body & "</body></html>"
    End Function
End Module
