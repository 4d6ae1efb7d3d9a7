' Clase: the teacher's PIN, the session's countdown and end, and Conectar de Nuevo.
Imports System.Text.RegularExpressions
Imports tests.Run

Public Class ClaseTests

    Private Const DocId = "31511"

    ''' <summary>A PIN of the teacher's for the day, turno and computer (such as B14-209-05): its code is
    ''' built the way Form1.CompararPIN builds it, here under Mono like the program.</summary>
    Private Shared Function Pin(day As String, turno As String, computer As String, docId As String) As String
        Dim code = "<PIN_PREFIX>" & day & turno & computer.Substring(4, 3) & computer.Substring(8, 2) & docId & computer.Substring(1, 2) & "<PIN_SUFFIX>"
        Return turno & "_" & code.GetHashCode() & "_" & computer
    End Function

    ''' <summary>Types the document ID and the PIN in Ppal's Clase fields and presses Ingresar.</summary>
    Private Shared Sub Enter(pin As String)
        Click("^Clase", 3, 8)
        Click("^Documento de Identidad$", 10, 32)
        Type(DocId)
        Click("^Copie y pegue su PIN", 10, 32)
        Type(pin)
        Click("^Ingresar$")
    End Sub

    ''' <summary>Enters a PIN valid for turno 10-12 on B14-209-05 and answers Yes; returns the id of the
    ''' AnyDesk that connects.</summary>
    Private Shared Function Connect(run As Run) As String
        Enter(Pin("18122026", "10-12", "B14-209-05", DocId))
        Click("^Yes$")
        Return run.WaitLog("\[(\d+)\] AnyDesk\.exe connected to b14_209_05@ad with password <ANYDESK_PASSWORD>", 20).Groups(1).Value
    End Function

    Public Shared Sub ValidPinConnectsToTheComputer()
        Using run As New Run("2026-12-18 10:30:00")
            Connect(run)
            WaitWindow("^Conectar de Nuevo$", 10)
        End Using
    End Sub

    Public Shared Sub WrongCodeTurnoOrMalformedPinReturnsToPpal()
        For Each wrong In {"10-12_12345_B14-209-05", Pin("18122026", "08-10", "B14-209-05", DocId), "123456"}
            Using run As New Run("2026-12-18 10:30:00")
                Enter(wrong)
                Click("^OK$")
                run.WaitPpalWithoutConnection()
            End Using
        Next
    End Sub

    Public Shared Sub SessionCountsDownAndEndsWithTheTurno()
        Using run As New Run("2026-12-18 11:58:00")
            Dim client = Connect(run)
            WaitWindow("^Termina en: 0 Horas y 1 Minutos$", 75)
            run.WaitEnd(client, 75)
        End Using
    End Sub

    Public Shared Sub ConectarDeNuevoConnectsAgain()
        Using run As New Run("2026-12-18 10:30:00")
            Connect(run)
            Click("^Conectar de Nuevo$")
            Click("^Yes$")
            Wait(Function() Regex.Matches(run.Log, "connected to b14_209_05@ad").Count = 2, 20, "a second connection:" & vbLf & run.Log)
        End Using
    End Sub
End Class
