' Stands in for what Windows knows of its own drive: which programs run from files on it, and
' where a Windows path ("C:\...", "%SystemRoot%\...", "\SystemRoot\...") lies on this host.
' The stand-in drive is the folder in the environment variable SystemDrive.
Imports System.Runtime.InteropServices
Imports System.Text

Friend Module StandInDrive

    <DllImport("libc", SetLastError:=True)>
    Private Function readlink(ByVal path As String, ByVal buf As Byte(), ByVal size As IntPtr) As IntPtr
    End Function

    ''' <summary>The stand-in drive's folder, ending in "/".</summary>
    Public Function Root() As String
        Return Path.GetFullPath(Environment.GetEnvironmentVariable("SystemDrive")).TrimEnd("/"c) & "/"
    End Function

    ''' <summary>Running processes whose executable file lies on the stand-in drive: PID and file.</summary>
    Public Function Processes() As List(Of KeyValuePair(Of Integer, String))
        Dim found As New List(Of KeyValuePair(Of Integer, String))
        Dim drive As String = Root()
        For Each dir As String In Directory.GetDirectories("/proc")
            Dim pid As Integer
            If Not Integer.TryParse(Path.GetFileName(dir), pid) Then Continue For
            Dim buf(4095) As Byte
            Dim n As Integer = readlink(dir & "/exe", buf, New IntPtr(buf.Length)).ToInt32
            If n <= 0 Then Continue For
            Dim exe As String = Encoding.UTF8.GetString(buf, 0, n)
            If exe.StartsWith(drive, StringComparison.OrdinalIgnoreCase) AndAlso Not exe.EndsWith(" (deleted)") Then
                found.Add(New KeyValuePair(Of Integer, String)(pid, exe))
            End If
        Next
        Return found
    End Function

    ''' <summary>The file on this host that a Windows command line's program names.</summary>
    Public Function LocalFile(ByVal command As String) As String
        Dim p As String = Environment.ExpandEnvironmentVariables(command).Trim
        If p.StartsWith("""") Then
            p = p.Substring(1, p.IndexOf(""""c, 1) - 1)
        ElseIf p.ToLower.Contains(".exe") Then
            p = p.Substring(0, p.ToLower.IndexOf(".exe") + 4)
        End If
        Dim windir As String = Environment.GetEnvironmentVariable("windir")
        p = p.Replace("\??\", "")
        If p.StartsWith("\SystemRoot\", StringComparison.OrdinalIgnoreCase) Then p = windir & p.Substring(11)
        If p.StartsWith("system32\", StringComparison.OrdinalIgnoreCase) Then p = windir & "\" & p
        If p.Length > 2 AndAlso p(1) = ":"c AndAlso p(2) = "\"c Then p = Root() & p.Substring(3)
        Return p.Replace("\", "/").Replace("//", "/")
    End Function

End Module
