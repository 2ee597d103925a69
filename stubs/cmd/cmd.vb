' Stands in for Windows' cmd.exe. Only "cmd /c program args": runs the program with its
' arguments, passes its output through and returns its exit code.
Module Cmd

    Function Main(ByVal args() As String) As Integer
        Dim i As Integer = Array.FindIndex(args, Function(a) a.ToLower = "/c")
        If i < 0 OrElse i = args.Length - 1 Then Return 0
        Dim program As String = Resolve(args(i + 1))
        Dim rest As String = String.Join(" ", args.Skip(i + 2).Select(AddressOf Quote))
        Try
            Using p As Process = Process.Start(New ProcessStartInfo(program, rest) With {.UseShellExecute = False})
                p.WaitForExit()
                Return p.ExitCode
            End Using
        Catch ex As ComponentModel.Win32Exception
            Console.Error.WriteLine("'" & args(i + 1) & "' is not recognized as an internal or external command," & vbCrLf & "operable program or batch file.")
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Mono splits the arguments of a started program by shell rules, where an unquoted "\" escapes
    ''' the next character and is dropped: "/d/Windows\system32\x.exe" arrives here as
    ''' "/d/Windowssystem32x.exe". This finds the file again, folder by folder, ignoring case.
    ''' </summary>
    Private Function Resolve(ByVal program As String) As String
        If File.Exists(program) OrElse Not program.StartsWith("/") Then Return program
        Dim dir As String = program.Substring(0, program.LastIndexOf("/"c))
        While dir.Length > 0 AndAlso Not Directory.Exists(dir)
            dir = dir.Substring(0, dir.LastIndexOf("/"c))
        End While
        Return If(Find(If(dir.Length = 0, "/", dir), program.Substring(dir.Length).TrimStart("/"c)), program)
    End Function

    Private Function Find(ByVal dir As String, ByVal rest As String) As String
        For Each entry As String In Directory.GetFileSystemEntries(dir)
            Dim name As String = Path.GetFileName(entry)
            If Not rest.StartsWith(name, StringComparison.OrdinalIgnoreCase) Then Continue For
            If rest.Length = name.Length AndAlso File.Exists(entry) Then Return entry
            If Directory.Exists(entry) Then
                Dim found As String = Find(entry, rest.Substring(name.Length))
                If found IsNot Nothing Then Return found
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Quotes an argument so that the program started gets it as this one got it (Mono's shell rules).</summary>
    Private Function Quote(ByVal a As String) As String
        If a.Length > 0 AndAlso a.IndexOfAny(" \""'$`".ToCharArray) < 0 AndAlso a.IndexOf(ControlChars.Tab) < 0 Then Return a
        Return """" & a.Replace("\", "\\").Replace("""", "\""").Replace("$", "\$").Replace("`", "\`") & """"
    End Function

End Module
