Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test starts from: an empty registry (tests/run.sh points Mono's registry at a
''' folder of its own) and a new stand-in drive laid out like C:\, with the environment that the
''' start command sets, in the spellings the code asks for.
''' </summary>
Public Module TestHost

    Public Drive As String

    Public Sub Fresh()
        For Each root As RegistryKey In {Registry.CurrentUser, Registry.LocalMachine, Registry.ClassesRoot}
            For Each name As String In root.GetSubKeyNames()
                root.DeleteSubKeyTree(name, False)
            Next
        Next
        Drive = Path.Combine(Path.GetTempPath(), "seldanor-test-" & Guid.NewGuid.ToString("N"))
        Dim user As String = Path.Combine(Drive, "Users", "tester")
        Dim env As New Dictionary(Of String, String) From {
            {"SystemDrive", Drive}, {"windir", Path.Combine(Drive, "Windows")}, {"SystemRoot", Path.Combine(Drive, "Windows")},
            {"ALLUSERSPROFILE", Path.Combine(Drive, "ProgramData")}, {"PROGRAMFILES", Path.Combine(Drive, "Program Files")},
            {"USERPROFILE", user}, {"APPDATA", Path.Combine(user, "AppData", "Roaming")}, {"LOCALAPPDATA", Path.Combine(user, "AppData", "Local")},
            {"WINDIR", Path.Combine(Drive, "Windows")}, {"systemroot", Path.Combine(Drive, "Windows")}, {"appdata", Path.Combine(user, "AppData", "Roaming")}, {"localappdata", Path.Combine(user, "AppData", "Local")}}
        For Each kv In env
            Environment.SetEnvironmentVariable(kv.Key, kv.Value)
            Directory.CreateDirectory(kv.Value)
        Next
        Directory.CreateDirectory(Path.Combine(Drive, "Windows", "System32", "drivers", "etc"))
        Directory.CreateDirectory(Path.Combine(Drive, "Windows", "System32", "Tasks"))
        ' The stand-in programs the code starts, and the lower-case system32 link the start command makes.
        For Each program As String In {"cmd.exe", "schtasks.exe", "netstat.exe"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program), Path.Combine(Drive, "Windows", "System32", program))
        Next
        Process.Start(New ProcessStartInfo("ln", "-s System32 """ & Path.Combine(Drive, "Windows", "system32") & """") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    ''' <summary>Starts a copy of /bin/sleep from the stand-in drive, as a Windows program would run.</summary>
    Public Function StartOnDrive(ByVal relative As String) As Process
        Dim exe As String = Path.Combine(Drive, relative)
        Directory.CreateDirectory(Path.GetDirectoryName(exe))
        File.Copy("/bin/sleep", exe)
        Return Process.Start(New ProcessStartInfo(exe, "60") With {.UseShellExecute = False})
    End Function

    ''' <summary>Sets a value under HKCU, HKLM or HKCR ("HKLM\SOFTWARE\...").</summary>
    Public Sub Seed(ByVal key As String, ByVal name As String, ByVal value As Object)
        Registry.SetValue(key.Replace("HKLM\", "HKEY_LOCAL_MACHINE\").Replace("HKCU\", "HKEY_CURRENT_USER\").Replace("HKCR\", "HKEY_CLASSES_ROOT\"), name, value)
    End Sub

    ''' <summary>Calls a private method of the program, as its own event would.</summary>
    Public Function Run(ByVal target As Object, ByVal method As String, ParamArray args() As Object) As Object
        Return target.GetType.GetMethod(method, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, args.Select(Function(a) a.GetType).ToArray, Nothing).Invoke(target, args)
    End Function

    ''' <summary>The texts of one column of a grid, row by row.</summary>
    Public Function Column(ByVal grid As DataGridView, ByVal index As Integer) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(index).Value)).ToList
    End Function

End Module
