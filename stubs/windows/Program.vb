' Starts the Windows stand-in that this copy's file name names (cmd.exe, rundll32.exe, AnyDesk.exe),
' and writes the log that people and tests read: the file STUBS_LOG, else stubs.log in the temp folder.
Imports System.IO

Module Program

    Sub Main(args As String())
        Select Case Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location).ToLowerInvariant()
            Case "cmd.exe" : Cmd.Run(args)
            Case "rundll32.exe" : Log("rundll32.exe " & String.Join(" ", args))
            Case "anydesk.exe" : AnyDesk.Run(args)
        End Select
    End Sub

    Public Sub Log(text As String)
        Dim file = If(Environment.GetEnvironmentVariable("STUBS_LOG"), Path.Combine(Path.GetTempPath(), "stubs.log"))
        Dim line = String.Format("{0:HH:mm:ss} [{1}] {2}{3}", Date.Now, Process.GetCurrentProcess().Id, text, vbLf)
        For attempt = 1 To 20
            Try
                Using stream As New FileStream(file, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
                    stream.Lock(0, Long.MaxValue) ' the stand-ins write at the same time
                    stream.Seek(0, SeekOrigin.End)
                    Dim bytes = System.Text.Encoding.UTF8.GetBytes(line)
                    stream.Write(bytes, 0, bytes.Length)
                End Using
                Exit For
            Catch ex As IOException
                Threading.Thread.Sleep(50)
            End Try
        Next
    End Sub
End Module
