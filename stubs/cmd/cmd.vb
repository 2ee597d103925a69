' Stands in for Windows' cmd.exe. Only "cmd /c program args": runs the program with its
' arguments, passes its output through and returns its exit code.
Module Cmd

    Function Main(ByVal args() As String) As Integer
        Dim i As Integer = Array.FindIndex(args, Function(a) a.ToLower = "/c")
        If i < 0 OrElse i = args.Length - 1 Then Return 0
        Dim rest As String = String.Join(" ", args.Skip(i + 2).Select(AddressOf Quote))
        Try
            Using p As Process = Process.Start(New ProcessStartInfo(args(i + 1), rest) With {.UseShellExecute = False})
                p.WaitForExit()
                Return p.ExitCode
            End Using
        Catch ex As ComponentModel.Win32Exception
            Console.Error.WriteLine("'" & args(i + 1) & "' is not recognized as an internal or external command," & vbCrLf & "operable program or batch file.")
            Return 1
        End Try
    End Function

    ''' <summary>Quotes an argument so that the program started gets it as this one got it.</summary>
    Private Function Quote(ByVal a As String) As String
        If a.Length > 0 AndAlso a.IndexOfAny({" "c, ControlChars.Tab, """"c}) < 0 Then Return a
        Return """" & a.Replace("""", "\""") & """"
    End Function

End Module
