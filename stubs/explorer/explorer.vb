' Stands in for Windows' explorer.exe: writes what it was asked to open to its standard output and
' appends it to opened.log on the stand-in drive (the folder in SystemDrive), so a run shows it.
Module Explorer

    Sub Main(ByVal args() As String)
        Dim line As String = "explorer.exe " & String.Join(" ", args)
        Console.WriteLine(line)
        File.AppendAllText(Path.Combine(Environment.GetEnvironmentVariable("SystemDrive"), "opened.log"), Date.Now.ToString("s") & " " & line & Environment.NewLine)
    End Sub

End Module
