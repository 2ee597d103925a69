' Stands in for Windows' schtasks.exe. Tasks are kept as Windows keeps them, one XML file per task
' under %windir%\System32\Tasks (a subfolder per task folder). Only:
'   schtasks /Query /xml one        prints every task, a "<!-- \name -->" line before each <Task>
'   schtasks /Create /TN name /TR command /SC ONLOGON|ONSTART [/RL HIGHEST|LIMITED] [/F]
'   schtasks /Delete /TN name [/F]
Imports System.Security
Imports System.Text

Module Schtasks

    Private ReadOnly Tasks As String = Path.Combine(Environment.GetEnvironmentVariable("windir"), "System32", "Tasks")

    Function Main(ByVal args() As String) As Integer
        Dim opt As Func(Of String, String) = Function(name)
                                                 Dim i As Integer = Array.FindIndex(args, Function(a) a.Equals(name, StringComparison.OrdinalIgnoreCase))
                                                 If i < 0 Then Return Nothing
                                                 Return If(i + 1 < args.Length, args(i + 1), "")
                                             End Function
        Dim taskName As String = opt("/TN")
        Dim file As String = If(taskName Is Nothing, Nothing, Path.Combine(Tasks, taskName.TrimStart("\"c).Replace("\", "/")))
        If opt("/Query") IsNot Nothing AndAlso opt("/xml") IsNot Nothing Then
            Console.Write("<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & "<Tasks>" & vbCrLf)
            If Directory.Exists(Tasks) Then
                For Each f As String In Directory.GetFiles(Tasks, "*", SearchOption.AllDirectories).OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
                    Dim xml As String = IO.File.ReadAllText(f)
                    If xml.StartsWith("<?xml") Then xml = xml.Substring(xml.IndexOf("?>") + 2).TrimStart
                    Console.Write("  <!-- \" & f.Substring(Tasks.Length + 1).Replace("/", "\") & " -->" & vbCrLf & xml.TrimEnd.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf) & vbCrLf)
                Next
            End If
            Console.Write("</Tasks>" & vbCrLf)
            Return 0
        ElseIf opt("/Create") IsNot Nothing AndAlso file IsNot Nothing Then
            ' An existing task without /F fails here with exit code 1, where Windows' schtasks
            ' asks whether to replace it.
            If IO.File.Exists(file) AndAlso opt("/F") Is Nothing Then
                Console.Error.WriteLine("ERROR: Cannot create a file when that file already exists.")
                Return 1
            End If
            ' Any /SC other than ONSTART, including a missing or unknown one, becomes a logon
            ' trigger here; Windows' schtasks rejects a value it does not know.
            Dim trigger As String = If(UCase(opt("/SC")) = "ONSTART", "BootTrigger", "LogonTrigger")
            Dim level As String = If(UCase(opt("/RL")) = "HIGHEST", "HighestAvailable", "LeastPrivilege")
            ' Like Windows, /TR is split into the program (quoted, or up to the first space) and its arguments.
            Dim tr As String = If(opt("/TR"), "").Trim
            Dim cut As Integer = If(tr.StartsWith(""""), tr.IndexOf(""""c, 1) + 1, tr.IndexOf(" "c))
            If cut <= 0 Then cut = tr.Length
            Dim command As String = tr.Substring(0, cut).Trim(""""c)
            Dim arguments As String = tr.Substring(cut).Trim
            Dim xml As New StringBuilder
            xml.Append("<?xml version=""1.0"" encoding=""UTF-16""?>" & vbCrLf)
            xml.Append("<Task version=""1.2"" xmlns=""http://schemas.microsoft.com/windows/2004/02/mit/task"">" & vbCrLf)
            xml.Append("  <RegistrationInfo>" & vbCrLf & "    <Date>" & Date.Now.ToString("s") & "</Date>" & vbCrLf)
            xml.Append("    <Author>" & SecurityElement.Escape(Environment.UserName) & "</Author>" & vbCrLf)
            xml.Append("    <URI>\" & SecurityElement.Escape(taskName.TrimStart("\"c)) & "</URI>" & vbCrLf & "  </RegistrationInfo>" & vbCrLf)
            xml.Append("  <Triggers>" & vbCrLf & "    <" & trigger & ">" & vbCrLf & "      <Enabled>true</Enabled>" & vbCrLf & "    </" & trigger & ">" & vbCrLf & "  </Triggers>" & vbCrLf)
            xml.Append("  <Principals>" & vbCrLf & "    <Principal id=""Author"">" & vbCrLf & "      <RunLevel>" & level & "</RunLevel>" & vbCrLf & "    </Principal>" & vbCrLf & "  </Principals>" & vbCrLf)
            xml.Append("  <Actions Context=""Author"">" & vbCrLf & "    <Exec>" & vbCrLf & "      <Command>" & SecurityElement.Escape(command) & "</Command>" & vbCrLf)
            If arguments.Length > 0 Then xml.Append("      <Arguments>" & SecurityElement.Escape(arguments) & "</Arguments>" & vbCrLf)
            xml.Append("    </Exec>" & vbCrLf & "  </Actions>" & vbCrLf & "</Task>" & vbCrLf)
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            IO.File.WriteAllText(file, xml.ToString, Encoding.Unicode)
            Console.WriteLine("SUCCESS: The scheduled task """ & taskName & """ has successfully been created.")
            Return 0
        ElseIf opt("/Delete") IsNot Nothing AndAlso file IsNot Nothing Then
            ' Deletion never asks for confirmation and /F is ignored, whereas Windows' schtasks
            ' asks before deleting unless /F is given.
            If Not IO.File.Exists(file) Then
                Console.Error.WriteLine("ERROR: The system cannot find the file specified.")
                Return 1
            End If
            IO.File.Delete(file)
            Console.WriteLine("SUCCESS: The scheduled task """ & taskName & """ was successfully deleted.")
            Return 0
        End If
        Console.Error.WriteLine("ERROR: Invalid argument/option.")
        Return 1
    End Function

End Module
