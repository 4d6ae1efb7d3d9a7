' Stand-in for AnyDesk.exe, the remote desktop client that ships beside the program's exe.
' Bare, it waits as the client; with "<address> --with-password" it reads the password from its
' standard input and logs the connection. It stays until it is ended.
Module AnyDesk

    Sub Run(args As String())
        If args.Length >= 2 AndAlso args(1) = "--with-password" Then
            Log("AnyDesk.exe connected to " & args(0) & " with password " & Console.In.ReadLine().Trim())
        Else
            Log("AnyDesk.exe client started")
        End If
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
