' Práctica: the reservation read from the campus site (its stand-in) opens the reserved computer.
Imports tests.Run

Public Class PracticaTests

    Private Const Now = "2026-12-18 10:30:00"

    Private Shared Function Reserva(fecha As String, turno As String, bloque As String, sala As String, equipo As String, estado As String) As String
        Return String.Join(";", fecha, turno, bloque, sala, equipo, "Seccion Centro Docente de Computos", estado, "No")
    End Function

    ''' <summary>Starts, presses Ingresar in Práctica and answers the question that a reservation brings.</summary>
    Private Shared Sub Connect(run As Run, answer As String)
        Click("^Ingresar$")
        Click(answer, seconds:=120)
    End Sub

    Public Shared Sub ReservationNowConnectsToItsComputer()
        Using run As New Run(Now, Reserva("18/12/2026", "10-12", "14", "209", "5", "Reservada"))
            Connect(run, "^Yes$")
            run.WaitLog("AnyDesk\.exe connected to B14-209-05@ad with password <ANYDESK_PASSWORD>", 20)
            WaitWindow("^Conectar de Nuevo$", 10)
        End Using
    End Sub

    Public Shared Sub AddressTakesDashOnlyForSala313Of10AndSala209Of14()
        ' Each pair is bloque, sala and equipo, then the AnyDesk address expected. The equipo is
        ' padded to two digits, and dashes appear only for sala 313 of bloque 10; sala 210 of
        ' bloque 14 takes underscores.
        For Each computer In {({"10", "313", "3"}, "B10-313-03"), ({"14", "210", "12"}, "B14_210_12")}
            Using run As New Run(Now, Reserva("18/12/2026", "10-12", computer.Item1(0), computer.Item1(1), computer.Item1(2), "Reservada"))
                Connect(run, "^Yes$")
                run.WaitLog("AnyDesk\.exe connected to " & computer.Item2 & "@ad", 20)
            End Using
        Next
    End Sub

    Public Shared Sub OtherTurnoDayOrStateIsNotFoundAndReturnsToPpal()
        ' Each reservation differs from the current one in a single field (turno 12-14, the day
        ' before, estado Cancelada), so none matches and only an OK message comes.
        Using run As New Run(Now, Reserva("18/12/2026", "12-14", "14", "209", "5", "Reservada"),
                             Reserva("17/12/2026", "10-12", "14", "209", "5", "Reservada"),
                             Reserva("18/12/2026", "10-12", "14", "209", "5", "Cancelada"))
            Connect(run, "^OK$")
            run.WaitPpalWithoutConnection()
        End Using
    End Sub

    Public Shared Sub PageNotCopiedWhileMinimizedIsNotFoundAndReturnsToPpal()
        Using run As New Run(Now, Reserva("18/12/2026", "10-12", "14", "209", "5", "Reservada"))
            Click("^Ingresar$")
            WaitWindow("^3\. Seleccione la dependencia", 60)
            ' Minimizes Form1 at the dependency step, so the result page is never copied and
            ' nothing is found.
            Command("xdotool", "windowminimize " & WaitWindow("^Ingreso a Escritorio Remoto$"))
            Click("^OK$")
            run.WaitPpalWithoutConnection()
        End Using
    End Sub

    Public Shared Sub ConsecutiveReservationsKeepTheSessionPastTheFirstTurno()
        ' Starts 90 seconds before 12:00. A countdown of 2 hours shows that the second turno
        ' carried the session to 14:00.
        Using run As New Run("2026-12-18 11:58:30", Reserva("18/12/2026", "10-12", "14", "209", "5", "Reservada"),
                             Reserva("18/12/2026", "12-14", "14", "209", "5", "Reservada"))
            Connect(run, "^Yes$")
            WaitWindow("^Termina en: 2 Horas y 0 Minutos$", 120)
            Threading.Thread.Sleep(3000)
            Check(Not run.Started.HasExited, "the session to go on after 12:00")
        End Using
    End Sub

    Public Shared Sub AnsweringNoConnectsNothing()
        Using run As New Run(Now, Reserva("18/12/2026", "10-12", "14", "209", "5", "Reservada"))
            Connect(run, "^No$")
            WaitWindow("^Conectar de Nuevo$", 10)
            ' Gives a late connection time to reach the log before the check.
            Threading.Thread.Sleep(2000)
            Check(Not run.Log.Contains("connected to"), "no connection:" & vbLf & run.Log)
        End Using
    End Sub
End Class
