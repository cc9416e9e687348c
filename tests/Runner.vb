' Runs every Public Sub Test… of the test classes, each in its own Mono process and in a fresh
' copy of the program's folder (the program keeps its state in module globals).
Option Strict On
Imports System.Diagnostics
Imports System.Reflection

Public Module Runner

    Public Function Main(ByVal args() As String) As Integer
        ' "--one Class.Method" is the child mode that runs a single test in this process.
        If args.Length = 2 AndAlso args(0) = "--one" Then Return RunOne(args(1))
        ' The filter is a substring of "Class.Method"; with no argument, "" matches every test.
        Dim filter As String = If(args.Length > 0, args(0), "")
        Dim names As New List(Of String)
        For Each t As Type In GetType(Runner).Assembly.GetTypes()
            If Not t.IsClass OrElse Not t.IsPublic Then Continue For
            For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                Dim name As String = t.Name & "." & m.Name
                ' Only parameterless public methods declared by the class itself whose names start
                ' with Test are taken.
                If m.Name.StartsWith("Test") AndAlso m.GetParameters.Length = 0 AndAlso name.Contains(filter) Then names.Add(name)
            Next
        Next
        ' Sorted so the run order is the same every time.
        names.Sort()
        Dim passed, failed As Integer
        Dim baseDir As String = AppDomain.CurrentDomain.BaseDirectory
        For Each name As String In names
            Dim dir As String = Path.Combine(Path.GetTempPath(), "sk5103-test-" & Guid.NewGuid.ToString("N").Substring(0, 8))
            ' Each test gets its own copy of the whole folder, so files a test writes don't reach
            ' the next one.
            CopyDir(baseDir, dir)
            ' --debug gives file and line numbers in the stack trace the child prints on failure.
            Dim psi As New ProcessStartInfo("mono", "--debug """ & Path.Combine(dir, "SK5103.Tests.exe") & """ --one " & name)
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            ' MONO_IOMAP=all lets Mono ignore case and backslashes in the paths the program uses.
            psi.EnvironmentVariables("MONO_IOMAP") = "all"
            Dim started As Date = Now
            Dim p As Process = Process.Start(psi)
            ' Both streams are read while the child runs, so a full pipe can't stall it before
            ' WaitForExit.
            Dim outTask = p.StandardOutput.ReadToEndAsync()
            Dim errTask = p.StandardError.ReadToEndAsync()
            ' After 120 s the child is killed and then waited for, so ExitCode can be read.
            If Not p.WaitForExit(120000) Then p.Kill() : p.WaitForExit()
            Dim log As String = outTask.Result & errTask.Result
            ' Exit code 0 alone is not enough: the child must also have printed #TEST-OK from
            ' RunOne.
            If p.ExitCode = 0 AndAlso log.Contains("#TEST-OK") Then
                passed += 1
                Console.WriteLine("PASS {0} ({1:0.0} s)", name, (Now - started).TotalSeconds)
                ' Only a passed test's folder is removed, and errors on removal are ignored; a
                ' failed test's folder is kept and its path printed.
                Try : Directory.Delete(dir, True) : Catch : End Try
            Else
                failed += 1
                Console.WriteLine("FAIL {0} (exit {1}, folder {2})", name, p.ExitCode, dir)
                Console.WriteLine(log)
            End If
        Next
        Console.WriteLine("{0} passed, {1} failed", passed, failed)
        ' Exit 0 needs at least one pass, so a filter that matches nothing fails.
        Return If(failed = 0 AndAlso passed > 0, 0, 1)
    End Function

    Private Sub CopyDir(ByVal src As String, ByVal dst As String)
        Directory.CreateDirectory(dst)
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(dst, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(src)
            CopyDir(d, Path.Combine(dst, Path.GetFileName(d)))
        Next
    End Sub

    Private Function RunOne(ByVal name As String) As Integer
        Dim parts() As String = name.Split("."c)
        ' The class is found by its simple name; First throws if there is none.
        Dim t As Type = GetType(Runner).Assembly.GetTypes().First(Function(x) x.Name = parts(0))
        Dim m As MethodInfo = t.GetMethod(parts(1))
        Try
            ' A new instance per test, so the class's constructor and field setup run first.
            m.Invoke(If(m.IsStatic, Nothing, Activator.CreateInstance(t)), Nothing)
        Catch ex As TargetInvocationException
            ' Reflection wraps the test's exception; the inner one is what the parent prints.
            Console.WriteLine(ex.InnerException.ToString())
            Return 1
        End Try
        Console.WriteLine("#TEST-OK")
        Return 0
    End Function

End Module
