' Runs the tests one at a time on a display of their own (Xvfb with openbox) and ends with the line
' "N passed, N failed".
Imports System.IO
Imports System.Reflection

Module Program

    ''' <summary>Arguments, if any, pick the tests whose names hold one of them.</summary>
    Function Main(args As String()) As Integer
        Dim number = Enumerable.Range(90, 10).First(Function(n) Not File.Exists("/tmp/.X" & n & "-lock"))
        Environment.SetEnvironmentVariable("DISPLAY", ":" & number)
        Dim xvfb = Process.Start("Xvfb", ":" & number & " -screen 0 1280x1024x24")
        Threading.Thread.Sleep(1500)
        Dim openbox = Process.Start("openbox")
        Threading.Thread.Sleep(1000)
        Dim passed = 0, failed = 0
        Try
            For Each test In GetType(Program).Assembly.GetTypes().Where(Function(t) t.Name.EndsWith("Tests")).SelectMany(Function(t) t.GetMethods(BindingFlags.Public Or BindingFlags.Static))
                If args.Length > 0 AndAlso Not args.Any(Function(a) test.Name.Contains(a)) Then Continue For
                Try
                    test.Invoke(Nothing, Nothing)
                    passed += 1
                    Console.WriteLine("PASS " & test.DeclaringType.Name & "." & test.Name)
                Catch ex As TargetInvocationException
                    failed += 1
                    Console.WriteLine("FAIL " & test.DeclaringType.Name & "." & test.Name & ": " & ex.InnerException.Message)
                End Try
            Next
        Finally
            openbox.Kill()
            Run.Command("kill", CStr(xvfb.Id)) ' ended so, Xvfb frees its display
            xvfb.WaitForExit()
        End Try
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0, 0, 1)
    End Function
End Module
