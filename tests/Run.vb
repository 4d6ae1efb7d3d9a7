' One run of the program as a student starts it: run.sh under faketime, with the stand-ins' log and
' the web stand-in's reservations in a folder of its own. Disposing it ends what it started.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class Run
    Implements IDisposable

    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
    Public Shared ReadOnly Output As String = Path.Combine(Root, "src/bin/Debug/net48")
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "reservaspractica-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Started As Process

    ''' <summary>Starts the program at the time given (it then runs on); reservations are lines of the
    ''' web stand-in's data file.</summary>
    Public Sub New(time As String, ParamArray reservations As String())
        Directory.CreateDirectory(Folder)
        File.WriteAllLines(Path.Combine(Folder, "reservas.txt"), reservations)
        Dim info As New ProcessStartInfo("setsid", "faketime -f ""@" & time & """ bash " & Path.Combine(Root, "run.sh")) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        info.EnvironmentVariables("STUBS_LOG") = Path.Combine(Folder, "stubs.log")
        info.EnvironmentVariables("RESERVAS_FILE") = Path.Combine(Folder, "reservas.txt")
        Started = Process.Start(info)
        Started.BeginOutputReadLine() ' what Mono prints about X is read and left aside
        Started.BeginErrorReadLine()
    End Sub

    Public ReadOnly Property Log As String
        Get
            Dim file = Path.Combine(Folder, "stubs.log")
            Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
        End Get
    End Property

    ''' <summary>Waits until the log matches the pattern; returns the match.</summary>
    Public Function WaitLog(pattern As String, Optional seconds As Integer = 60) As Match
        Dim found As Match = Nothing
        Wait(Function()
                 found = Regex.Match(Log, pattern)
                 Return found.Success
             End Function, seconds, "the log to show " & pattern & vbLf & Log)
        Return found
    End Function

    ''' <summary>The ids of the shown windows whose name matches the pattern.</summary>
    Public Shared Function Windows(pattern As String) As String()
        Return Command("xdotool", "search --onlyvisible --name """ & pattern & """").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Public Shared Function WaitWindow(pattern As String, Optional seconds As Integer = 60) As String
        Dim found As String() = {}
        Wait(Function()
                 found = Windows(pattern)
                 Return found.Length > 0
             End Function, seconds, "a window " & pattern)
        Return found(0)
    End Function

    ''' <summary>Clicks the window (a button, a label) at x, y from its corner.</summary>
    Public Shared Sub Click(pattern As String, Optional x As Integer = 5, Optional y As Integer = 5, Optional seconds As Integer = 60)
        Command("xdotool", "mousemove --window " & WaitWindow(pattern, seconds) & " " & x & " " & y & " click 1")
        Threading.Thread.Sleep(700)
    End Sub

    Public Shared Sub Type(text As String)
        Command("xdotool", "type --delay 60 """ & text & """")
    End Sub

    ''' <summary>Waits for the program to end, and for the AnyDesk with that id to be ended.</summary>
    Public Sub WaitEnd(anyDesk As String, seconds As Integer)
        Wait(Function() Started.HasExited, seconds, "the program to end")
        WaitLog("taskkill ended anydesk.exe process " & anyDesk & "\n", 10)
    End Sub

    ''' <summary>Waits for Ppal to show again and Form1 to close, with no AnyDesk connected.</summary>
    Public Sub WaitPpalWithoutConnection()
        WaitWindow("Escritorios Remotos", 10)
        Wait(Function() Windows("^Ingreso a Escritorio Remoto$").Length = 0, 10, "Form1 to close")
        Check(Not Log.Contains("connected to"), "no connection:" & vbLf & Log)
    End Sub

    Public Shared Sub Wait(condition As Func(Of Boolean), seconds As Integer, what As String)
        Dim limit = Date.UtcNow.AddSeconds(seconds)
        Do Until condition()
            If Date.UtcNow > limit Then Throw New Exception("waited " & seconds & " s for " & what)
            Threading.Thread.Sleep(300)
        Loop
    End Sub

    Public Shared Sub Check(condition As Boolean, what As String)
        If Not condition Then Throw New Exception(what)
    End Sub

    Public Shared Function Command(program As String, arguments As String) As String
        Using started = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            started.BeginErrorReadLine() ' xdotool's word when a window closes while it searches
            Dim text = started.StandardOutput.ReadToEnd()
            started.WaitForExit()
            Return text
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Command("kill", "-KILL -- -" & Started.Id)
        Directory.Delete(Folder, True)
    End Sub
End Class
