' The start (Ppal) and Form1's Opciones buttons.
Imports System.IO
Imports System.Text.RegularExpressions
Imports tests.Run

''' <summary>
''' Exercises the program end to end: each test opens a Run in a Using block, waits for a window or
''' log line, clicks controls whose titles match a regex, then checks the window list or the run's
''' log. The first test plants a stub process under the name AnyDesk.exe and verifies that start-up
''' kills it before launching the client.
''' </summary>
Public Class StartTests

    Public Shared Sub StartEndsOldAnyDeskAndShellsThenStartsTheClient()
        ' A GUID in the folder name keeps each run's stub copy apart from other runs.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "reservaspractica-old-" & Guid.NewGuid().ToString("N"))).FullName
        ' The stub is copied under the AnyDesk.exe name so that killing by image name reaches it.
        File.Copy(Path.Combine(Root, "stubs/windows/bin/Debug/net48/windows.exe"), Path.Combine(folder, "AnyDesk.exe"))
        Dim old = Process.Start(New ProcessStartInfo("mono", Path.Combine(folder, "AnyDesk.exe")) With {.UseShellExecute = False})
        Try
            Using run As New Run("2026-12-18 10:30:00")
                WaitWindow("Escritorios Remotos")
                Dim log = run.Log
                ' Exactly three AnyDesk taskkill commands must appear; any other count fails.
                Check(Regex.Matches(log, "cmd\.exe /K taskkill /im anydesk\.exe && exit").Count = 3, "three taskkill of AnyDesk:" & vbLf & log)
                ' The stub's process id from the Start call above must appear in the log.
                Check(log.Contains("taskkill ended anydesk.exe process " & old.Id), "the old AnyDesk ended:" & vbLf & log)
                Check(log.Contains("cmd.exe /K TASKKILL /IM cmd.exe && exit"), "the shells ended:" & vbLf & log)
                ' Since ".*" does not cross a newline, the client-started message must be on the
                ' line right after the started line.
                Check(Regex.IsMatch(log, "started \S+\\AnyDesk\.exe as process \d+\n.*AnyDesk\.exe client started"), "the client started bare:" & vbLf & log)
                Check(old.HasExited, "the old AnyDesk is gone")
            End Using
        Finally
            ' Runs even when a check throws, so the stub never outlives the test and the folder
            ' can be removed recursively.
            If Not old.HasExited Then old.Kill()
            Directory.Delete(folder, True)
        End Try
    End Sub

    Public Shared Sub ClaseShowsPinAndDocumentFieldsAndPracticaHidesThem()
        Using run As New Run("2026-12-18 10:30:00")
            WaitWindow("Escritorios Remotos")
            Check(Windows("Copie y pegue su PIN").Length = 0, "no PIN field in Práctica")
            Click("^Clase")
            WaitWindow("Copie y pegue su PIN", 5)
            WaitWindow("Documento de Identidad", 5)
            ' The regex "ctica:" selects the Práctica option without spelling its accented letter.
            Click("ctica:")
            Wait(Function() Windows("Copie y pegue su PIN").Length = 0 AndAlso Windows("Documento de Identidad").Length = 0, 5, "the fields to hide")
        End Using
    End Sub

    Public Shared Sub SalirEndsAnyDeskAndTheProgram()
        Using run As New Run("2026-12-18 10:30:00")
            ' Group 1 captures the client's process id from the bracketed number, which WaitEnd
            ' then watches for up to 30.
            Dim client = run.WaitLog("\[(\d+)\] AnyDesk\.exe client started").Groups(1).Value
            Click("^Ingresar$")
            Click("^Salir$")
            run.WaitEnd(client, 30)
        End Using
    End Sub

    Public Shared Sub ProblemasOpensTheHelpDocument()
        Using run As New Run("2026-12-18 10:30:00")
            Click("^Ingresar$")
            Click("^Problemas$")
            ' Regex.Escape makes the dots in the Output path match literally.
            run.WaitLog("explorer\.exe opens " & Regex.Escape(Output & "/Eliminar_archivos_temporales_de_internet_explorer.pdf"), 10)
        End Using
    End Sub
End Class
