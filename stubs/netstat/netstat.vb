' Stands in for Windows' netstat.exe. Only "netstat -nao": this machine's TCP connections and
' UDP endpoints, read from /proc/net/tcp, tcp6, udp and udp6, with the PID that owns each socket,
' in Windows' column layout (a UDP line has "*:*" and no state) and with Windows' line ends (CRLF).
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text

Module Netstat

    <DllImport("libc", SetLastError:=True)>
    Private Function readlink(ByVal path As String, ByVal buf As Byte(), ByVal size As IntPtr) As IntPtr
    End Function

    ' /proc/net/tcp state numbers, 1 to 11, by Windows' names.
    Private ReadOnly States() As String = {"", "ESTABLISHED", "SYN_SENT", "SYN_RECEIVED", "FIN_WAIT_1", "FIN_WAIT_2", "TIME_WAIT", "CLOSED", "CLOSE_WAIT", "LAST_ACK", "LISTENING", "CLOSING"}

    Sub Main()
        ' Which process holds each socket: /proc/<pid>/fd/<n> links to "socket:[inode]".
        Dim owner As New Dictionary(Of String, Integer)
        For Each dir As String In Directory.GetDirectories("/proc")
            Dim pid As Integer
            If Not Integer.TryParse(Path.GetFileName(dir), pid) Then Continue For
            Try
                For Each fd As String In Directory.GetFiles(dir & "/fd")
                    Dim buf(255) As Byte
                    Dim n As Integer = readlink(fd, buf, New IntPtr(buf.Length)).ToInt32
                    Dim target As String = If(n > 0, Encoding.ASCII.GetString(buf, 0, n), "")
                    If target.StartsWith("socket:[") Then owner(target.Substring(8).TrimEnd("]"c)) = pid
                Next
            Catch ex As Exception
            End Try
        Next
        Dim out As New StringBuilder
        out.Append(vbCrLf & "Active Connections" & vbCrLf & vbCrLf & "  Proto  Local Address          Foreign Address        State           PID" & vbCrLf)
        For Each table As String In {"/proc/net/tcp", "/proc/net/tcp6", "/proc/net/udp", "/proc/net/udp6"}
            If Not File.Exists(table) Then Continue For
            Dim udp As Boolean = table.Contains("udp")
            For Each line As String In File.ReadAllLines(table).Skip(1)
                Dim f() As String = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim pid As Integer = 0
                owner.TryGetValue(f(9), pid)
                If udp Then
                    out.Append(String.Format("  {0,-7}{1,-23}{2,-39}{3}", "UDP", Endpoint(f(1)), "*:*", pid) & vbCrLf)
                Else
                    out.Append(String.Format("  {0,-7}{1,-23}{2,-23}{3,-16}{4}", "TCP", Endpoint(f(1)), Endpoint(f(2)), States(Convert.ToInt32(f(3), 16)), pid) & vbCrLf)
                End If
            Next
        Next
        Console.Write(out.ToString)
    End Sub

    ''' <summary>"0100007F:1388" gives "127.0.0.1:5000"; an IPv6 address is shown in brackets.</summary>
    Private Function Endpoint(ByVal hex As String) As String
        Dim parts() As String = hex.Split(":"c)
        ' The kernel writes the address as 32-bit words in this machine's byte order.
        Dim bytes(parts(0).Length \ 2 - 1) As Byte
        For w As Integer = 0 To bytes.Length \ 4 - 1
            Dim word As Byte() = BitConverter.GetBytes(Convert.ToUInt32(parts(0).Substring(w * 8, 8), 16))
            Array.Copy(word, 0, bytes, w * 4, 4)
        Next
        Dim address As New IPAddress(bytes)
        Dim port As Integer = Convert.ToInt32(parts(1), 16)
        Return If(bytes.Length = 4, address.ToString, "[" & address.ToString & "]") & ":" & port
    End Function

End Module
