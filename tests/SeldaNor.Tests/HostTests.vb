Imports System.IO
Imports SeldaNor

''' <summary>The jobs that the stand-ins for the Windows host (stubs/) let run here.</summary>
Public Class HostTests

    <Fact>
    Public Sub Scan_lists_a_running_program_a_service_and_a_task_of_the_host()
        ' Fresh empties the three registry roots and lays out a new drive folder, so no value or
        ' file from an earlier test reaches this scan.
        TestHost.Fresh()
        Dim svc As String = "HKLM\SYSTEM\CurrentControlSet\Services\evilsvc"
        Seed(svc, "Type", 16)
        Seed(svc, "Start", 2)
        ' The image path is the same file StartOnDrive copies and launches below, so the service
        ' row names a program that is running; this is what the MediumVioletRed path cell checked
        ' further down rests on.
        Seed(svc, "ImagePath", Drive & "\Program Files\evil\evil.exe")
        ' A task is a file with no extension under System32\Tasks; the test expects the text
        ' inside Command to land in the row's path cell.
        File.WriteAllText(Path.Combine(Drive, "Windows", "System32", "Tasks", "eviltask"),
            "<?xml version=""1.0"" encoding=""UTF-16""?>" & vbCrLf & "<Task><Actions><Exec><Command>C:\evil\task.exe</Command></Exec></Actions></Task>")
        ' The launched program sleeps for 60 seconds, so the Finally kills it whether or not an
        ' assert fails.
        Using evil As Process = StartOnDrive("Program Files/evil/evil.exe")
            Try
                Dim main As New Form1()
                Run(main, "filecreate")

                Dim names As List(Of String) = Column(main.dgv, 2)
                Assert.Contains("[00-PROCESS]**evil", names)
                Dim service As DataGridViewRow = main.dgv.Rows(names.IndexOf("[05-SERVICE]**evilsvc"))
                Assert.Equal(Color.Red, service.Cells(2).Style.ForeColor)
                ' The next test seeds a service with no running program and expects any colour but
                ' this one in the path cell.
                Assert.Equal(Color.MediumVioletRed, service.Cells(3).Style.ForeColor)
                Assert.Equal("C:\evil\task.exe", main.dgv.Rows(names.IndexOf("[06-TASKLST]**eviltask")).Cells(3).Value)
                ' A section whose scan fails shows up as an "Error Section : [nn]" row in the name
                ' column; none of the three host-backed sections may do so.
                For Each section As String In {"[00]", "[05]", "[06]"}
                    Assert.DoesNotContain("Error Section : " & section, names)
                Next
            Finally
                evil.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Scan_leaves_out_drivers_and_Microsoft_tasks_and_colours_only_running_services()
        TestHost.Fresh()
        ' Type 32 with no Start value and no process behind it: the service is still listed, but
        ' its path cell must stay uncoloured.
        Seed("HKLM\SYSTEM\CurrentControlSet\Services\idlesvc", "Type", 32)
        Seed("HKLM\SYSTEM\CurrentControlSet\Services\idlesvc", "ImagePath", Drive & "\Program Files\idle\idle.exe")
        ' Type 1 is the kernel-driver service type. With no image path at all, it must still be
        ' left out of the [05] rows.
        Seed("HKLM\SYSTEM\CurrentControlSet\Services\somedrv", "Type", 1)
        Dim folder As String = Path.Combine(Drive, "Windows", "System32", "Tasks", "Microsoft", "Windows")
        Directory.CreateDirectory(folder)
        ' Defrag is the only task seeded, and it sits under Microsoft\Windows, so a scan that
        ' skips that folder leaves no [06-TASKLST] row at all.
        File.WriteAllText(Path.Combine(folder, "Defrag"), "<Task><Actions><Exec><Command>defrag.exe</Command></Exec></Actions></Task>")

        Dim main As New Form1()
        Run(main, "filecreate")

        Dim names As List(Of String) = Column(main.dgv, 2)
        Dim idle As DataGridViewRow = main.dgv.Rows(names.IndexOf("[05-SERVICE]**idlesvc"))
        Assert.NotEqual(Color.MediumVioletRed, idle.Cells(3).Style.ForeColor)
        Assert.DoesNotContain("[05-SERVICE]**somedrv", names)
        Assert.DoesNotContain(names, Function(n) n.StartsWith("[06-TASKLST]"))
    End Sub

    <Fact>
    Public Sub Drivers_list_shows_a_driver_of_the_host()
        TestHost.Fresh()
        Dim drv As String = "HKLM\SYSTEM\CurrentControlSet\Services\evildrv"
        Seed(drv, "Type", 1)
        Seed(drv, "Start", 1)
        Seed(drv, "DisplayName", "Evil Driver")
        ' The path is in the \SystemRoot form; the row checked below expects it rewritten onto
        ' windir, giving windir & "\System32\drivers\evil.sys".
        Seed(drv, "ImagePath", "\SystemRoot\System32\drivers\evil.sys")

        Dim tool As New toolForm2()
        Run(tool, "driverslist")

        ' Single throws if no row, or more than one, carries this display name, so a duplicated
        ' driver fails the test too.
        Dim row As DataGridViewRow = tool.dgv2.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value) = "Evil Driver")
        Assert.Equal(Environ("windir") & "\System32\drivers\evil.sys", row.Cells(2).Value)
        ' A Start value of 1 shows as "System", and a driver that is not loaded shows as
        ' "Stopped".
        Assert.Equal("System/Stopped", row.Cells(3).Value)
    End Sub

    <Fact>
    Public Sub Tcp_list_shows_the_connections_and_udp_endpoints_of_this_process()
        TestHost.Fresh()
        Dim tool As New toolForm2()
        ' Port 0 lets the system pick a free UDP port; the port is read back from the socket
        ' below.
        Dim udp As New Net.Sockets.UdpClient(0)
        Run(tool, "tcpconnections")

        ' The test host talks to the test runner over a local TCP connection of its own.
        Dim me1 As Process = Process.GetCurrentProcess()
        ' Each process column entry reads "name(id)", for example "mono(4321)" for a process named
        ' mono with id 4321.
        Assert.Contains(me1.ProcessName & "(" & me1.Id & ")", Column(tool.dgv2, 1))
        Dim port As String = CType(udp.Client.LocalEndPoint, Net.IPEndPoint).Port.ToString
        ' Column 3 holds the local port as text and column 7 the protocol.
        Assert.Contains(tool.dgv2.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells(3).Value) = port AndAlso CStr(r.Cells(7).Value) = "UDP")
        udp.Close()
    End Sub

End Class
