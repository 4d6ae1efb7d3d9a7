' Connects a student to the remote lab computer booked for the current two-hour slot, then ends
' that session when the slot runs out. On load, WebBrowser2 opens a world-time page. Its
' DocumentCompleted handler fixes the date and slot, from that page when Completo is exactly 100
' and from the local clock otherwise. It then starts Timer1 and either opens the reservation site
' in WebBrowser1 (Metodo = 1) or checks a PIN in CompararPIN. WebBrowser1's page loads, counted by
' Completo, lead to CapturarInfo filling Datos from the clipboard and BuscarReservasRep picking
' the matching "Reservada" row, after which IniciarAny launches AnyDesk. Timer1 counts
' TiempoTermina down, and TerminarPractica kills AnyDesk and ends the process; all of this state
' lives in shared form fields, so the handlers rely on this order.
Imports System.Threading

Public Class Form1

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' Completo counts WebBrowser1 loads since WebBrowser2's handler reset it to 0, and each
        ' value below triggers its step once because the counter is bumped at the end.
        Label1.Text = Completo
        ' From the seventh counted load on, the UI thread is blocked for 4 seconds before the page
        ' is handled.
        If Completo > 5 Then Thread.Sleep(4000)
        Select Case Completo
            Case 2
                lblMensaje.Text = "1. Ingrese el usuario y contraseña" & vbCr & "2. Dé Clic en el boton Buscar"
                ' Hora is refreshed here, but the label shows the server values HoraServidor,
                ' HoraSer and MinutosSer set by WebBrowser2's handler.
                Hora = Hour(Now())
                lblFechaServidor.Text = HoraServidor & " " & HoraSer & ":" & MinutosSer
            Case 3
                ' After the login page's loads, the browser is sent straight to the reservation
                ' query page, which keeps the count moving toward step 6.
                WebBrowser1.Navigate("https://app.campus.example/ReservaPractica/reserva/consultarReserva.do")

            Case 6
                lblMensaje.Text = "3. Seleccione la dependencia: " & vbCr & vbCr & "Sección Centro Docente de Cómputos bloque 14 " & vbCr & "y dé clic en el boton Consultar"
                Hora = Hour(Now())
                ' Slots are two hours starting on even hours, so an odd hour is rounded down: 15
                ' becomes 14, giving Turno "14-16" and EstadoReserva "a"; at 9 it becomes 8,
                ' giving "08-10".
                If Hora Mod 2 = 1 Then
                    Hora = Hora - 1
                    EstadoReserva = "a"
                Else
                    EstadoReserva = "n"
                End If

                If Hora < 10 Then
                    HoraIni = "0" & CStr(Hora)
                Else
                    HoraIni = CStr(Hora)
                End If

                If Hora + 2 < 10 Then
                    HoraTerm = "0" & CStr(Hora + 2)
                Else
                    HoraTerm = CStr(Hora + 2)
                End If
                Turno = HoraIni & "-" & HoraTerm
                ' Day and month go into String fields and are padded to two digits, so Fecha comes
                ' out as dd/MM/yyyy, the same form as the date column read into Datos.
                Dia = Now.Day
                If Dia.Length = 1 Then Dia = "0" & Dia
                Mes = Now.Month
                If Mes.Length = 1 Then Mes = "0" & Mes
                Ano = Now.Year
                Fecha = Dia & "/" & Mes & "/" & Ano

                WebBrowser1.Document.Focus()
            Case 7
                If CopiaInfo Then
                Else
                End If
                ' CopiaInfo is set whatever it held; the page is then copied into Datos and
                ' searched for the current reservation.
                CopiaInfo = True
                CapturarInfo()
                BuscarReservasRep()
            Case 8
        End Select
        ' The increment is last so that the Select above sees the count of loads before this one.
        Completo = Completo + 1
    End Sub
    Private F As Integer
    Private C As Integer
    Private TextPos As Integer
    Private TextPosFin As Integer
    Private Verificado As Integer
    Private Hora As Integer  'Hora = hora actual expresada como hora redondeada
    Private ContAsistidos As Integer   'contador de asistidos
    Private ContReservados As Integer
    Private ContIngresados As Integer
    Private TextoAnt As String
    Private DatoTmp(25), Texto2, Linea As String
    Private CodCapcha As String

    Private EstadoCarga As Boolean


    ''' <summary>
    ''' ContadorTiempo is zeroed in Form1_Load and compared against TiempoTermina in Timer1_Tick.
    ''' </summary>
    Private PosAsistencia, PosReservas, ContadorTiempo As Integer
    ''' <summary>
    ''' The *Ser fields hold the date and slot from the time page (or local clock fallback), which
    ''' BuscarReservasRep matches against the reservation rows.
    ''' </summary>
    Private Dia, Mes, Ano, Fecha, EstadoReserva, DiaSer, MesSer, AnoSer, HoraSer, MinutosSer, Turno, HoraIni, HoraTerm As String 'Fecha de reserva
    Private Bloque, Sala, Equipo, PWIni, PWFin, Password, TextoHora, HoraServidor, FechaServidor As String
    Private HoraIniSer, HoraTermSer, TurnoSer As String 'Fecha de reserva
    'EstadoCarga es un parametro para saber si tiene una carga de una pagina anterior pendiente de control
    Private CopiaInfo, PrimeraVez, AnydeskIniciado As Boolean
    ''' <summary>
    ''' TiempoTermina is late-bound; Timer1_Tick decrements it once per tick and shows it split into
    ''' hours (\ 60) and minutes (Mod 60).
    ''' </summary>
    Private TiempoTermina As Object
    Private Sub Form1_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Under Mono each WebBrowser makes its window in its constructor, before it has a parent; the
        ' window joins the form when the form shows, above the Opciones group. This raises the group.
        GroupBox1.SendToBack() : GroupBox1.BringToFront()
    End Sub

    ''' <summary>
    ''' Leaving the form deletes temporary files and then End stops the whole process at once.
    ''' </summary>
    Private Sub Form1_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        EliminarTemporales()
        End
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Completo at 0 makes WebBrowser2's first completed load take its local-clock branch.
        Completo = 0
        ContadorTiempo = 0


        ' PWIni and PWFin wrap the fields CompararPIN joins before hashing, so a PIN only matches
        ' if it was made with the same prefix and suffix.
        PWIni = "<PIN_PREFIX>"
        PWFin = "<PIN_SUFFIX>"


        CopiaInfo = False
        PrimeraVez = True


        EliminarTemporales()
        AnydeskIniciado = False
        ' Everything else starts from this load: WebBrowser2's DocumentCompleted sets the slot and
        ' opens the reservation flow.
        WebBrowser2.Navigate("https://www.worldtimeserver.com/")

        WebBrowser2.ScriptErrorsSuppressed = True
    End Sub
    Sub CapturarInfo()
        ' Any failure below, such as an empty clipboard or a missing document, just moves on, so
        ' Texto can end up empty and Datos unchanged.
        On Error Resume Next
        My.Computer.Clipboard.Clear() 'clipboard borra el contenido del portapapeles
        Texto = "" 'texto es la variable que se crea en los modulos
        Dim Limite As Date = Now.AddSeconds(10)
        ' Select-all and copy are sent as keystrokes to the focused page, then the clipboard is
        ' read as HTML and as text; this retries for up to 10 seconds until the HTML is non-empty.
        Do
            WebBrowser1.Document.Focus()
            SendKeys.SendWait("^(a)") 'toma todo lo que hay en la pagina
            SendKeys.SendWait("^(c)") 'lo copia al portapapeles
            Texto = My.Computer.Clipboard.GetDataObject().GetData(DataFormats.Html) 'toma el portapapeles y lo trata como Html
            TextoHora = My.Computer.Clipboard.GetDataObject().GetData(DataFormats.Text)
            TextPos = InStr(1, TextoHora, "Hora :", CompareMethod.Text)
            HoraServidor = Trim(Mid(TextoHora, TextPos + 6, 3))
        Loop While Texto = "" And Now < Limite
        TextPos = 1 'textpos indica la posicion del dato en el HTML
        ' Rows are only parsed when the results marker is present; if not, Datos and ContAsistidos
        ' keep whatever a previous capture left.
        TextPos = InStr(1, Texto, "registros consultados:", CompareMethod.Text)
        If (TextPos = 0) Then
        Else
            F = 0
            C = 0
            While (TextPos > 0)
                ' Each cell starts with the 15-character tag "<TD class=texto"; adding 16 also
                ' skips its closing ">", so the cell text runs from there to the next "</TD>".
                TextPos = InStr(TextPos, Texto, "<TD class=texto", CompareMethod.Text)
                If TextPos > 0 Then
                    TextPos = TextPos + 16
                Else
                    Exit While
                End If
                'Se quitan los 11 caracteres de %20%20%20%20%20%20
                If C = 11 Then
                    TextPos = TextPos + 11
                Else

                End If
                TextPosFin = InStr(TextPos, Texto, "</TD>", CompareMethod.Text)
                Texto2 = Trim(Mid(Texto, TextPos, TextPosFin - TextPos))
                Datos(F, C) = Texto2

                C = C + 1

                ' A row holds nine cells, columns 0 to 8; after the ninth, the row index advances
                ' and the search jumps to the next "<TR". When no further row exists TextPos
                ' becomes 0 and the loop stops.
                If C > 8 Then
                    C = 0
                    F = F + 1
                    TextPos = InStr(TextPos, Texto, "<TR", CompareMethod.Text)

                Else

                End If

            End While
            ' ContAsistidos is the count of complete rows, and BuscarReservasRep loops from 0 to
            ' this value inclusive.
            ContAsistidos = F

        End If
        CopiaInfo = True

    End Sub

    Public Sub BuscarReservasRep()
        ' The slot is rebuilt from the local clock in the same way WebBrowser1's step 6 does it,
        ' so Turno and Fecha hold the current local values.
        Hora = Hour(Now())
        If Hora Mod 2 = 1 Then
            Hora = Hora - 1
            EstadoReserva = "a"
        Else
            EstadoReserva = "n"
        End If

        If Hora + 2 < 10 Then
            HoraTerm = "0" & CStr(Hora + 2)
        Else
            HoraTerm = CStr(Hora + 2)
        End If
        If Hora < 10 Then
            HoraIni = "0" & CStr(Hora)
        Else
            HoraIni = CStr(Hora)
        End If
        Turno = HoraIni & "-" & HoraTerm
        Dia = Now.Day
        If Dia.Length = 1 Then Dia = "0" & Dia
        Mes = Now.Month
        If Mes.Length = 1 Then Mes = "0" & Mes
        Dim Fila As Integer = 0
        Ano = Now.Year
        Fecha = Dia & "/" & Mes & "/" & Ano

        ' With no slot from the time page, the local slot is used; a server date that is already
        ' set is replaced by the local dd/MM/yyyy date.
        If TurnoSer = "" Then TurnoSer = Turno
        If FechaServidor <> "" Then FechaServidor = Fecha
        Dim IniciarReservaRemota As Boolean = False
        Dim FilaEquipoRemoto As Integer = 0
        Dim HoraMenor As Integer = CInt(HoraSer)
        Dim ValorHoraMenor As Integer = 22
        Dim ValorHoraMayor As Integer = -1
        ' Across all matching rows, column 2 ("HH-HH") gives the earliest start in ValorHoraMenor
        ' and the latest end in ValorHoraMayor; the loop below overwrites both when it finds a
        ' match.
        For Fila = 0 To ContAsistidos
            ' Columns used are 1 date, 2 slot, 3 block, 4 room, 5 computer and 7 state; only the
            ' first row on the server date and slot with state "Reservada" is taken.
            If Datos(Fila, 1) = FechaServidor And Datos(Fila, 2) = TurnoSer And Datos(Fila, 7) = "Reservada" Then
                If Val(Mid(Datos(Fila, 2), 1, 2)) < ValorHoraMenor Then ValorHoraMenor = Val(Mid(Datos(Fila, 2), 1, 2))
                If Val(Mid(Datos(Fila, 2), 4, 2)) > ValorHoraMayor Then ValorHoraMayor = Val(Mid(Datos(Fila, 2), 4, 2))
            End If
        Next

        For Fila = 0 To ContAsistidos
            If Datos(Fila, 1) = FechaServidor And Datos(Fila, 2) = TurnoSer And Datos(Fila, 7) = "Reservada" Then
                Bloque = Datos(Fila, 3)
                Sala = Datos(Fila, 4)
                Equipo = Datos(Fila, 5)

                ' The string-to-number comparison pads single digits, so computer "7" becomes
                ' "07".
                If Equipo < 10 Then Equipo = "0" & Equipo
                Dim Base As String
                ' And binds tighter than Or, so the dash form is for room 209 in block 14 or room
                ' 313 in block 10. Block 14, room 209, computer 7 gives "B14-209-07@ad", while
                ' block 11, room 201, computer 12 gives "B11_201_12@ad".
                If Sala = "209" And Bloque = "14" Or Sala = "313" And Bloque = "10" Then
                    Base = "-"
                Else
                    Base = "_"
                End If

                Equipo = "B" & Bloque & Base & Sala & Base & Equipo & "@ad"
                Password = "<ANYDESK_PASSWORD>"
                IniciarReservaRemota = True
                ValorHoraMenor = Val(Mid(Datos(Fila, 2), 1, 2))
                ValorHoraMayor = Val(Mid(Datos(Fila, 2), 4, 2))
                ' The booking is extended across following rows for the same date, block, room and
                ' computer whose end hour is two more than the current one: rows "14-16" then
                ' "16-18" give ValorHoraMayor 18. The first row that breaks the chain stops the
                ' scan.
                For FilaEquipoRemoto = Fila To ContAsistidos
                    If FilaEquipoRemoto < ContAsistidos Then
                        If Datos(FilaEquipoRemoto + 1, 1) = FechaServidor And Datos(FilaEquipoRemoto + 1, 7) = "Reservada" And Datos(FilaEquipoRemoto + 1, 3) = Bloque And Sala = Datos(FilaEquipoRemoto + 1, 4) And Datos(Fila, 5) = Datos(FilaEquipoRemoto + 1, 5) And Val(Mid(Datos(FilaEquipoRemoto, 2), 4, 2)) + 2 = Val(Mid(Datos(FilaEquipoRemoto + 1, 2), 4, 2)) Then
                            ValorHoraMayor = Val(Mid(Datos(FilaEquipoRemoto + 1, 2), 4, 2))
                        Else
                            Exit For
                        End If
                    End If
                Next
                ' HoraTerm now holds the end hour of the whole chain, and Timer1_Tick ends the
                ' session when the clock reaches that hour.
                HoraTerm = ValorHoraMayor
                Exit For
            End If
        Next
        If IniciarReservaRemota = True Then
            IniciarAny()
        Else
            MsgBox("No se encuentra la reserva" & vbCr & vbCr & "Verifique que tenga reserva a esta hora " & vbCr & vbCr & "Si es el caso reserva aqui mismo" &
                    vbCr & vbCr & "Si tienes problemas Solicta un PIN" & vbCr & vbCr & "   en el formulario que se encuentra en" & vbCr & vbCr & "   http://soporte.campus.example",
                    vbInformation, "Ingreso a Escritorio Remoto")
            ' With no matching reservation, control goes back to Ppal and this form closes.
            Ppal.Show()
            Me.Close()
            Me.Dispose()
        End If
        ' Minutes left come from the server start hour, not the slot start. With HoraSer 14, end
        ' 18 and MinutosSer 25, this gives 240 − 25 = 215.
        TiempoTermina = ((ValorHoraMayor - HoraMenor) * 60) - Val(MinutosSer)
    End Sub
    Public Sub IniciarAny()

        Password = "<ANYDESK_PASSWORD>"
        ' AnyDesk.exe must sit beside the program; without it nothing is launched, but the
        ' reconnect button still appears.
        Dim Programa = Application.StartupPath & "\AnyDesk.exe"
        If My.Computer.FileSystem.FileExists(Programa) Then
            Dim Resultado As MsgBoxResult = MsgBox("Tenga en cuenta: " & vbCr & vbCr &
                                             "- Una vez termine su práctica Cierre la ventana del escritorio remoto" & vbCr & vbCr &
                                             "- NO APAGUE EL ESCRITORIO REMOTO ASIGNADO" & vbCr & vbCr &
                                             "- La sesión se cerrará a la hora que termina su práctica" & vbCr & vbCr &
                                             "- Puede copiar y pegar archivos del escritorio de su computadora al escritorio remoto y al contrario" & vbCr & vbCr &
                                             "- Al cerrar la ventana del escritorio remoto deje el comentario con su nombre y correo" & vbCr & vbCr &
                                             "Desea Conectarse al Escritorio Remoto?", vbYesNo, "Ingreso a Escritorio Remoto")
            ' AnydeskIniciado keeps a second confirmation from launching another connection until
            ' a reconnect clears it.
            If Resultado = vbYes And AnydeskIniciado = False Then
                If Metodo = 1 Then
                    ' The address is checked against letters, digits and _@.- before it is placed
                    ' into the command line that pipes the password to AnyDesk.
                    If Equipo IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(Equipo, "^[A-Za-z0-9_@.-]+$") Then
                        RunCommandCom("echo " & Password & " | " & """" & Programa & """" & " " & Equipo & " --with-password", "", True)
                    End If
                Else
                    ' On the PIN route the address is built from PinSala and PinEquipo under block
                    ' 14 instead of from a reservation row.
                    Equipo = "b14_" & PinSala & "_" & PinEquipo & "@ad"
                    If System.Text.RegularExpressions.Regex.IsMatch(Equipo, "^[A-Za-z0-9_@.-]+$") Then
                        RunCommandCom("echo " & Password & " | " & """" & Programa & """" & " " & Equipo & " --with-password", "", True)
                    End If
                End If


                AnydeskIniciado = True
            Else

            End If
        Else
        End If

        KillCMD()

        cmbVolverConectar.Visible = True
    End Sub

    Private Sub cmdRefrescar_Click(sender As Object, e As EventArgs) Handles cmdRefrescar.Click
        WebBrowser1.Refresh()
    End Sub
    ''' <summary>
    ''' This handler has no Handles clause; cmbVolverConectar_Click_1 further down is the one wired
    ''' to the button.
    ''' </summary>
    Private Sub cmbVolverConectar_Click(sender As Object, e As EventArgs)
        AnydeskIniciado = False
        If Metodo = 1 Then
            BuscarReservasRep()
        Else
            CompararPIN()
        End If

    End Sub
    ''' <summary>
    ''' Once AnyDesk is running, later loads of the time page are ignored, and any runtime error in
    ''' parsing just moves on.
    ''' </summary>
    Private Sub WebBrowser2_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        On Error Resume Next
        If AnydeskIniciado = True Then Exit Sub
        Label1.Text = Completo
        ' From the eighth count on, the UI thread is blocked for 4 seconds before this page is
        ' handled.
        If Completo > 6 Then Thread.Sleep(4000)
        Hora = Hour(Now())
        If Hora Mod 2 = 1 Then
            Hora = Hora - 1
            EstadoReserva = "a"
        Else
            EstadoReserva = "n"
        End If

        If Hora < 10 Then
            HoraIni = "0" & CStr(Hora)
        Else
            HoraIni = CStr(Hora)
        End If
        If Hora + 2 < 10 Then
            HoraTerm = "0" & CStr(Hora + 2)
        Else
            HoraTerm = CStr(Hora + 2)
        End If
        Turno = HoraIni & "-" & HoraTerm
        Dia = Now.Day
        If Dia.Length = 1 Then Dia = "0" & Dia
        Mes = Now.Month
        If Mes.Length = 1 Then Mes = "0" & Mes

        Ano = Now.Year
        Fecha = Dia & "/" & Mes & "/" & Ano
        Select Case Completo
            ' Only an exact count of 100 reads the time page; counts above 100 do nothing, and
            ' every other count takes the local-clock branch.
            Case 100

                Hora = Hour(Now())
                If Hora Mod 2 = 1 Then
                    Hora = Hora - 1
                    EstadoReserva = "a"
                Else
                    EstadoReserva = "n"
                End If

                If Hora < 10 Then
                    HoraIni = "0" & CStr(Hora)
                Else
                    HoraIni = CStr(Hora)
                End If
                If Hora + 2 < 10 Then
                    HoraTerm = "0" & CStr(Hora + 2)
                Else
                    HoraTerm = CStr(Hora + 2)
                End If
                Turno = HoraIni & "-" & HoraTerm
                TurnoSer = HoraIni & "-" & HoraTerm
                Dia = Now.Day
                If Dia.Length = 1 Then Dia = "0" & Dia
                Mes = Now.Month
                If Mes.Length = 1 Then Mes = "0" & Mes
                Ano = Now.Year
                Fecha = Dia & "/" & Mes & "/" & Ano


                WebBrowser2.Document.Focus()
                My.Computer.Clipboard.Clear()
                Texto = ""
                Dim Limite As Date = Now.AddSeconds(10)
                Do

                    WebBrowser2.Document.Focus()
                    SendKeys.SendWait("^(a)")
                    SendKeys.SendWait("^(c)")

                    TextoHora = My.Computer.Clipboard.GetDataObject().GetData(DataFormats.Text)


                    ' The time is the 8 characters starting two before the first ":" after the
                    ' Bogotá heading, such as "14:25:10". The date is the text after the next ","
                    ' up to three characters before "Hora", parsed with DateValue.
                    TextPos = InStr(1, TextoHora, "Que hora es en Bogot", CompareMethod.Text)
                    TextPos = InStr(TextPos, TextoHora, ":", CompareMethod.Text)
                    HoraServidor = Trim(Mid(TextoHora, TextPos - 2, 8))

                    TextPos = InStr(TextPos, TextoHora, ",", CompareMethod.Text)
                    TextPosFin = InStr(TextPos, TextoHora, "Hora", CompareMethod.Text)
                    FechaServidor = Trim(Mid(TextoHora, TextPos + 1, TextPosFin - TextPos - 3))
                    FechaServidor = DateValue(FechaServidor)
                    DiaSer = DateAndTime.Day(FechaServidor)
                    MesSer = Month(FechaServidor)
                    AnoSer = Year(FechaServidor)
                    MinutosSer = Mid(HoraServidor, 4, 2)
                    HoraSer = Mid(HoraServidor, 1, 2)

                Loop While TextoHora = "" And Now < Limite

                ' HoraSer is coerced to a number and rounded down to an even slot start: "15"
                ' becomes 14, and "09" becomes 8.
                If HoraSer Mod 2 = 1 Then
                    HoraSer = HoraSer - 1
                    EstadoReserva = "a"
                Else
                    EstadoReserva = "n"
                End If


                ' After subtracting 1, HoraSer can be a single digit such as "8", which is padded
                ' to "08", so TurnoSer reads "08-10".
                If Len(HoraSer) = 1 And HoraSer < 10 Then
                    HoraIniSer = "0" & HoraSer
                Else
                    HoraIniSer = HoraSer
                End If


                If HoraSer + 2 < 10 Then
                    HoraTermSer = "0" & CStr(HoraSer + 2)
                Else
                    HoraTermSer = CStr(HoraSer + 2)
                End If
                TurnoSer = HoraIniSer & "-" & HoraTermSer
                If DiaSer.Length = 1 Then DiaSer = "0" & DiaSer
                If MesSer.Length = 1 Then MesSer = "0" & MesSer
                FechaServidor = DiaSer & "/" & MesSer & "/" & AnoSer
                ' TiempoTermina is a placeholder of 60 until BuscarReservasRep or CompararPIN sets
                ' the real remaining minutes.
                TiempoTermina = 60
                Timer1.Enabled = True
                WebBrowser2.Visible = False
                ' Resetting the counter here means WebBrowser1's loads start counting from 1 after
                ' the increment at the end.
                Completo = 0
                lblMensaje.Text = Completo
                If Metodo = 1 Then
                    WebBrowser1.Navigate("https://app.campus.example/ReservaPractica/")
                    WebBrowser1.ScriptErrorsSuppressed = True
                Else
                    CompararPIN()
                End If

            Case Is > 100


            Case Else
                ' Fallback using the local clock; HoraSer keeps the raw hour here, without the
                ' even rounding.
                FechaServidor = Now.Date
                DiaSer = DateAndTime.Day(FechaServidor)
                MesSer = Month(FechaServidor)
                AnoSer = Year(FechaServidor)
                MinutosSer = Now.Minute
                HoraSer = Now.Hour
                TiempoTermina = 60
                Timer1.Enabled = True
                MinutosSer = Now.Minute
                WebBrowser2.Visible = False
                Completo = 0
                lblMensaje.Text = Completo
                If Metodo = 1 Then
                    WebBrowser1.Navigate("https://app.campus.example/ReservaPractica/")
                    WebBrowser1.ScriptErrorsSuppressed = True
                Else
                    CompararPIN()
                End If
        End Select
        Completo = Completo + 1
    End Sub

    Public Sub CompararPIN()
        ' Once a connection has started this does nothing, so a reconnect must clear
        ' AnydeskIniciado first.
        If AnydeskIniciado = True Then Exit Sub
        'Si parametros Verdaderos cmpare calcule el Pwd
        DiaSer = Dia
        MesSer = Mes
        AnoSer = Ano
        TurnoSer = Turno


        ' The expected PIN is the hash code of prefix, local date, slot, PIN fields and suffix, so
        ' Pin must equal that number for this date.
        PinLocal = PWIni & DiaSer & MesSer & AnoSer & PinTurno & PinSala & PinEquipo & PinDocId & PinBloque & PWFin

        PinLocal = PinLocal.GetHashCode

        Dim HoraLocal As Integer = Hour(Now())

        ' HoraTerm takes the end hour from characters 4–5 of PinTurno ("14-16" gives 16).
        HoraTerm = Val(Mid(PinTurno, 4, 2))

        ' Access is granted only when the hour falls in the start-inclusive, end-exclusive window:
        ' with "14-16", hours 14 and 15 pass and 16 fails.
        If Pin = PinLocal And HoraLocal >= Val(Mid(PinTurno, 1, 2)) And HoraLocal < HoraTerm Then

            ' With end 16, local hour 15 and MinutosSer 20, this gives 60 − 20 = 40 minutes.
            TiempoTermina = (HoraTerm - HoraLocal) * 60 - Val(MinutosSer)

            IniciarAny()
        Else
            MsgBox("PIN invalido para esta fecha y hora: " & HoraServidor & " " & HoraSer & ":" & MinutosSer)
            Ppal.Show()
            Me.Close()
            Me.Dispose()
        End If
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        TiempoTermina -= 1
        lblMensaje.Text = "Termina en: " & TiempoTermina \ 60 & " Horas y " & TiempoTermina Mod 60 & " Minutos"

        ' Since ContadorTiempo stays 0 from Form1_Load, the session ends once TiempoTermina
        ' reaches 0, or earlier when the clock hour equals HoraTerm.
        If ContadorTiempo >= TiempoTermina Or HoraTerm = Hour(Now()) Then
            TerminarPractica()
            cmbVolverConectar.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' AnyDesk is killed by image name through a shell command, then End stops the process without
    ''' running further form events.
    ''' </summary>
    Sub TerminarPractica()
        RunCommandCom("taskkill /im anydesk.exe && exit", "", True)
        RunCommandCom("taskkill /im anydesk.exe && exit", "", True)
        RunCommandCom("taskkill /im anydesk.exe && exit", "", True)
        KillCMD()
        End
    End Sub
    Private Sub cmbSalir_Click(sender As Object, e As EventArgs)
        TerminarPractica()
    End Sub

    Private Sub cmbProblemas_Click(sender As Object, e As EventArgs) Handles cmbProblemas.Click

        ' Opens a PDF shipped in the program folder through Explorer, then closes the command
        ' window.
        RunCommandCom("C:\windows\explorer.exe " & Application.StartupPath & "\Eliminar_archivos_temporales_de_internet_explorer.pdf", "", True)
        KillCMD()
    End Sub

    ''' <summary>
    ''' Clearing the flag lets IniciarAny launch again, after the reservation match or the PIN check
    ''' is rerun.
    ''' </summary>
    Private Sub cmbVolverConectar_Click_1(sender As Object, e As EventArgs) Handles cmbVolverConectar.Click
        AnydeskIniciado = False
        If Metodo = 1 Then
            BuscarReservasRep()
        Else
            CompararPIN()
        End If
    End Sub

    Private Sub cmbSalir_Click_1(sender As Object, e As EventArgs) Handles cmbSalir.Click
        TerminarPractica()
    End Sub
    ''' <summary>
    ''' Reads equipos.csv from the program folder, a semicolon-delimited file whose first field is a
    ''' computer number and second a code; any further fields are ignored.
    ''' </summary>
    Public Sub BuscarNombreEquipo()
        Dim PCNumero As String
        Dim CodigoEquipo As String

        ' Create a new TextFieldParser to parse our text fields.
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(Application.StartupPath & "\equipos.csv")

            ' Initialize variables.
            Dim currentRow As String()
            Dim currentField As String
            Dim CurrentLine As Integer = 0
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.SetDelimiters(";")

            Dim Contador As Integer

            Do While Not MyReader.EndOfData

                Contador = 1

                CurrentLine += 1

                Try

                    currentRow = MyReader.ReadFields() 'Lee la línea completa del CSV

                    For Each currentField In currentRow
                        Select Case Contador

                            Case 1
                                PCNumero = Trim(currentField)
                            Case 2
                                CodigoEquipo = Trim(currentField)
                        End Select

                        Contador += 1

                    Next
                    ' On the first line whose number equals Equipo, everything after the first 10
                    ' characters of Equipo is replaced by that line's code and reading stops.
                    If Equipo = PCNumero Then
                        'Equipos escritorio remoto
                        Equipo = Mid(Equipo, 1, 10) & CodigoEquipo
                        Exit Do
                    End If

                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    ' A malformed line only shows a message and the loop carries on with the next
                    ' one.
                    MsgBox("Line " & ex.Message & "is not valid and will be skipped.")


                End Try
            Loop
        End Using
    End Sub

End Class
