' Stand-in for cmd.exe, the Windows command shell, as Module1.RunCommandCom calls it: /K (the shell
' stays until it is ended) or /C, then commands joined by "&&". It runs the commands this program sends:
' taskkill /im <image>, echo <text> | "<program>" <arguments>, "<program>" <arguments>,
' C:\windows\explorer.exe <file>, exit. Mono hands the command line over split into words.
Imports System.IO

Module Cmd

    Sub Run(args As String())
        Log("cmd.exe " & String.Join(" ", args))
        Dim command As New List(Of String)
        For Each word In args.Skip(1).Concat({"&&"})
            If word <> "&&" Then
                command.Add(word)
            ElseIf command.Count > 0 Then
                If command(0).ToLowerInvariant() = "exit" Then Return
                Execute(command)
                command.Clear()
            End If
        Next
        If args.Length > 0 AndAlso args(0).ToUpperInvariant() = "/K" Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Private Sub Execute(command As List(Of String))
        Dim pipe = command.IndexOf("|")
        Dim name = Path.GetFileName(LocalPath(command(0))).ToLowerInvariant()
        If pipe > 0 AndAlso name = "echo" Then
            Start(command.Skip(pipe + 1).ToList(), String.Join(" ", command.Skip(1).Take(pipe - 1)))
        ElseIf name = "taskkill" AndAlso command.Count = 3 AndAlso command(1).ToLowerInvariant() = "/im" Then
            TaskKill(command(2))
        ElseIf name.EndsWith("explorer.exe") Then
            Dim file = LocalFile(String.Join(" ", command.Skip(1)))
            Log(If(IO.File.Exists(file), "explorer.exe opens ", "explorer.exe cannot find ") & file)
        Else
            Start(command, Nothing)
        End If
    End Sub

    ''' <summary>Starts the program without waiting for it; input, if any, goes to its standard input.</summary>
    Private Sub Start(command As List(Of String), input As String)
        Dim info As New ProcessStartInfo(LocalPath(command(0)), String.Join(" ", command.Skip(1))) With {
            .UseShellExecute = False, .RedirectStandardInput = input IsNot Nothing}
        Try
            Using started = Process.Start(info)
                Log("started " & command(0) & " as process " & started.Id)
                If input IsNot Nothing Then started.StandardInput.WriteLine(input) : started.StandardInput.Close()
            End Using
        Catch ex As ComponentModel.Win32Exception
            Log("'" & command(0) & "' is not recognized as a command: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Ends, by id, every process whose program file is the image (cmd.exe spares itself).
    ''' Windows runs a shell's commands at once; here a shell takes a moment to start, so before ending
    ''' shells this gives the ones started just before it a second to run their commands.</summary>
    Private Sub TaskKill(image As String)
        If image.ToLowerInvariant() = "cmd.exe" Then Threading.Thread.Sleep(1000)
        Dim ended = 0
        For Each folder In Directory.GetDirectories("/proc")
            Dim id As Integer
            If Not Integer.TryParse(Path.GetFileName(folder), id) OrElse id = Process.GetCurrentProcess().Id Then Continue For
            Try
                Dim words = File.ReadAllText(Path.Combine(folder, "cmdline")).Split(ChrW(0))
                If words.Take(2).Any(Function(w) String.Equals(Path.GetFileName(LocalPath(w)), image, StringComparison.OrdinalIgnoreCase)) Then
                    Process.GetProcessById(id).Kill()
                    Log("taskkill ended " & image & " process " & id)
                    ended += 1
                End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is InvalidOperationException
            End Try
        Next
        If ended = 0 Then Log("taskkill found no process " & image)
    End Sub

    ''' <summary>A file's Windows path as this machine names it. Mono drops each "\" outside quotes from
    ''' the command line, so where that path is missing, a "/" is put back where a folder's name ends.</summary>
    Private Function LocalFile(windowsPath As String) As String
        Dim local = LocalPath(windowsPath)
        If File.Exists(local) Then Return local
        Dim split = Enumerable.Range(1, Math.Max(0, local.Length - 1)).FirstOrDefault(
            Function(i) Directory.Exists(local.Substring(0, i)) AndAlso File.Exists(local.Substring(0, i) & "/" & local.Substring(i)))
        Return If(split = 0, local, local.Substring(0, split) & "/" & local.Substring(split))
    End Function

    ''' <summary>A Windows path as this machine names it: no drive letter, "/" for "\".</summary>
    Private Function LocalPath(windowsPath As String) As String
        Dim local = windowsPath.Replace("\", "/")
        Return If(local.Length > 1 AndAlso local(1) = ":"c, local.Substring(2), local)
    End Function
End Module
