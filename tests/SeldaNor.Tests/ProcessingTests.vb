Imports System.IO
Imports System.Reflection
Imports SeldaNor

''' <summary>
''' What the start button and the silent start run: SeldaNor.txt written from the grid, and
''' processing() acting on it. (A wrong first line shows msg_unknown_aversion in a MsgBox, which
''' would block, so that path has no test.)
''' </summary>
Public Class ProcessingTests

    ''' <summary>
    ''' The short HKCU form that Seed takes; the expected log line in the registry test uses this
    ''' same spelling of the key.
    ''' </summary>
    Private Const Run01 As String = "HKCU\Software\Microsoft\Windows\CurrentVersion\Run"

    ''' <summary>Writes SeldaNor.txt as the start button does: sectionver, then the rows.</summary>
    Private Sub WriteTxt(ByVal main As Form1, ParamArray rows() As String)
        ' The header is read from this very form instance, through reflection on its private
        ' field, so the file always starts with what processing compares against.
        Dim ver As String = CStr(GetType(Form1).GetField("sectionver", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main))
        ' Rows are written "checked|name|path" for reading ease, and each "|" becomes the tab that
        ' alktxtwrite puts between fields: "False|[01-HKCUREG]**bad|C:\apps\bad.exe" becomes
        ' "False", tab, the name, tab, the path.
        File.WriteAllLines(Form1.alkTxtPath, {ver}.Concat(rows.Select(Function(r) r.Replace("|", vbTab))).ToArray)
    End Sub

    ''' <summary>The file named by a private field of the form (logpath, backuppath).</summary>
    Private Function Written(ByVal main As Form1, ByVal field As String) As String
        ' CStr of a field that was never set gives "", which Clean relies on to skip a log or
        ' backup that this run did not write.
        Return CStr(GetType(Form1).GetField(field, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main))
    End Function

    ''' <summary>Deletes SeldaNor.txt and this run's log and backup (tests of other branches may share the folder).</summary>
    Private Sub Clean(ByVal main As Form1)
        For Each f As String In {Form1.alkTxtPath, Written(main, "logpath"), Written(main, "backuppath")}
            ' File.Delete does nothing for a missing file but throws on an empty path, hence the
            ' check.
            If f <> "" Then File.Delete(f)
        Next
    End Sub

    <Fact>
    Public Sub Start_button_writes_SeldaNor_txt_from_the_scanned_grid()
        TestHost.Fresh()
        Seed(Run01, "userapp", "C:\apps\userapp.exe")
        Seed(Run01, "keepapp", "C:\apps\keep.exe")
        Dim main As New Form1()
        Run(main, "filecreate")
        Dim names As List(Of String) = Column(main.dgv, 2)
        ' Unchecking userapp's box shows that the check state is written as "False", next to
        ' keepapp, which stays "True".
        main.dgv.Rows(names.IndexOf("[01-HKCUREG]**userapp")).Cells(0).Value = False
        Try
            Run(main, "alktxtwrite")
            Dim lines() As String = File.ReadAllLines(Form1.alkTxtPath)
            Assert.Equal(GetType(Form1).GetField("sectionver", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), lines(0))
            Assert.Contains("False" & vbTab & "[01-HKCUREG]**userapp" & vbTab & "C:\apps\userapp.exe", lines)
            Assert.Contains("True" & vbTab & "[01-HKCUREG]**keepapp" & vbTab & "C:\apps\keep.exe", lines)
            ' One line a row, error rows left out.
            Assert.Equal(names.Where(Function(n) Not n.StartsWith("Error Section")).Count + 1, lines.Length)
            Assert.DoesNotContain(lines, Function(l) l.Contains("Error Section"))
        Finally
            Clean(main)
        End Try
    End Sub

    <Fact>
    Public Sub Processing_removes_unchecked_registry_rows_with_backup_and_log_and_keeps_checked_ones()
        TestHost.Fresh()
        Seed(Run01, "bad", "C:\apps\bad.exe")
        ' An empty value name is the key's default value; its row calls it "(Empty Name)", and the
        ' backup writes it as "@=".
        Seed(Run01, "", "C:\apps\default.exe")
        Seed(Run01, "good", "C:\apps\good.exe")
        Seed("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "bad2", "C:\apps\bad2.exe")
        ' The same value under Wow6432Node: a single [02] row is expected to remove both copies.
        Seed("HKLM\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run", "bad2", "C:\apps\bad2.exe")
        ' The row names the verb key, not its command subkey, and the check further down expects
        ' the whole evilverb key gone.
        Seed("HKCR\Directory\shell\evilverb\command", "", "C:\apps\verb.exe")
        Dim main As New Form1()
        WriteTxt(main, "False|[01-HKCUREG]**bad|C:\apps\bad.exe", "False|[01-HKCUREG]**(Empty Name)|C:\apps\default.exe",
                 "True|[01-HKCUREG]**good|C:\apps\good.exe", "False|[02-HKLMREG]**bad2|C:\apps\bad2.exe",
                 "False|[20-SHELLOP]**HKCR\Directory\shell\evilverb|C:\apps\verb.exe")
        Try
            Run(main, "processing")
            Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            Assert.Null(key.GetValue("bad"))
            Assert.Null(key.GetValue(""))
            Assert.Equal("C:\apps\good.exe", key.GetValue("good"))
            Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run").GetValue("bad2"))
            Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run").GetValue("bad2"))
            Assert.Null(Registry.ClassesRoot.OpenSubKey("Directory\shell\evilverb"))
            Dim reg As String = File.ReadAllText(Written(main, "backuppath"))
            ' The backup is a .reg file, which must start with this header line.
            Assert.StartsWith("Windows Registry Editor Version 5.00", reg)
            ' Backslashes are doubled inside .reg strings: C:\apps\bad.exe is written as
            ' "C:\\apps\\bad.exe".
            Assert.Contains("""bad""=""C:\\apps\\bad.exe""", reg)
            Assert.Contains("@=""C:\\apps\\default.exe""", reg)
            Assert.Contains("[HKEY_CLASSES_ROOT\Directory\shell\evilverb\command]" & vbCrLf & "@=""C:\\apps\\verb.exe""", reg)
            ' Checked rows are neither removed nor backed up, so "good" must not appear anywhere
            ' in the backup.
            Assert.DoesNotContain("good", reg)
            ' Each log line reads "[section] action key - name : result".
            Assert.Contains("[01] Delete value " & Run01 & " - bad : OK", File.ReadAllText(Written(main, "logpath")))
        Finally
            Clean(main)
        End Try
    End Sub

    <Fact>
    Public Sub Processing_deletes_unchecked_startup_files_and_writes_the_default_hosts_file()
        TestHost.Fresh()
        ' Environ returns the APPDATA folder that Fresh set, inside the drive folder.
        Dim folder As String = Environ("APPDATA") & "\Microsoft\Windows\Start Menu\Programs\Startup"
        Directory.CreateDirectory(folder)
        File.WriteAllText(folder & "\evil.lnk", "evil")
        File.WriteAllText(folder & "\keep.lnk", "keep")
        Dim hosts As String = Environ("windir") & "\System32\drivers\etc\hosts"
        File.WriteAllText(hosts, "adserver bank.example")
        Dim main As New Form1()
        ' The unchecked [22] row carries Form1.list22 as its path; the test expects the hosts file
        ' rewritten to a default that has "localhost" but not the seeded entry.
        WriteTxt(main, "False|[07-STARTUP]**evil|" & folder & "\evil.lnk", "True|[07-STARTUP]**keep|" & folder & "\keep.lnk",
                 "False|[22-RMHOSTS]**[#127.0.0.1 blah.blah.com]|" & Form1.list22)
        Try
            Run(main, "processing")
            Assert.False(File.Exists(folder & "\evil.lnk"))
            Assert.True(File.Exists(folder & "\keep.lnk"))
            Dim text As String = File.ReadAllText(hosts)
            Assert.DoesNotContain("bank.example", text)
            Assert.Contains("localhost", text)
        Finally
            Clean(main)
        End Try
    End Sub

    <Fact>
    Public Sub Reset_sections_act_checked_from_40_and_unchecked_from_65()
        TestHost.Fresh()
        Dim winlogon As String = "HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
        ' Shell holds explorer.exe followed by an extra program; a checked [40] row is expected to
        ' cut it back to "explorer.exe".
        Seed(winlogon, "Shell", "explorer.exe evil.exe")
        Seed(winlogon, "Userinit", "C:\apps\evil.exe")
        Seed("HKCU\Software\Microsoft\Windows NT\CurrentVersion\Winlogon", "Shell", "evil.exe")
        Seed("HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows", "AppInit_DLLs", "evil.dll")
        ' A String array is stored as a multi-string value; the backup writes it as hex(7) in
        ' UTF-16, so "ht" becomes 68,00,74,00.
        Seed("HKCU\Software\Microsoft\Internet Explorer\Main", "Secondary Start Pages", New String() {"http://start.example"})
        Dim main As New Form1()
        ' [40] and [41] rows act only when checked, and [65] only when unchecked: [41] is
        ' unchecked, so AppInit_DLLs must stay as it was.
        WriteTxt(main, "True|[40-WNLOGON]**[DEFAULT]|Shell : explorer.exe evil.exe", "False|[41-APPINIT]**[DEFAULT]|AppInit_DLLs : evil.dll",
                 "False|[65-SECHOME]**[EMPTY]|http://start.example", "True|[97-PROCBAR]**[HIDE]|" & Form1.list97)
        Try
            Run(main, "processing")
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon")
            Assert.Equal("explorer.exe", key.GetValue("Shell"))
            ' Userinit is expected to be rewritten from windir with lower-case system32 and a
            ' trailing comma, whatever it held before.
            Assert.Equal(Environ("windir") & "\system32\userinit.exe,", key.GetValue("Userinit"))
            ' The HKCU Shell value is deleted, not reset.
            Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows NT\CurrentVersion\Winlogon").GetValue("Shell"))
            Assert.Equal("evil.dll", Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows").GetValue("AppInit_DLLs"))
            Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\Main").GetValue("Secondary Start Pages"))
            Dim reg As String = File.ReadAllText(Written(main, "backuppath"))
            Assert.Contains("""Shell""=""explorer.exe evil.exe""", reg)
            Assert.Contains("""Secondary Start Pages""=hex(7):68,00,74,00", reg)
        Finally
            Clean(main)
        End Try
    End Sub

    <Fact>
    Public Sub Checked_96_limits_the_run_to_processes()
        TestHost.Fresh()
        Seed(Run01, "bad", "C:\apps\bad.exe")
        Dim main As New Form1()
        ' ghost.exe is never started, yet the [00] row is still expected in the log, while the
        ' unchecked [01] row must be neither run nor logged.
        WriteTxt(main, "False|[00-PROCESS]**ghost|" & TestHost.Drive & "\ghost.exe", "False|[01-HKCUREG]**bad|C:\apps\bad.exe",
                 "True|[96-KILLPRO]**[DEFAULT]|" & Form1.list96)
        Try
            Run(main, "processing")
            ' The Run value is still there, because the checked [96] row limits processing to the
            ' process rows.
            Assert.Equal("C:\apps\bad.exe", Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run").GetValue("bad"))
            Dim text As String = File.ReadAllText(Written(main, "logpath"))
            Assert.Contains("[00-PROCESS]**ghost", text)
            Assert.DoesNotContain("[01-HKCUREG]", text)
        Finally
            Clean(main)
        End Try
    End Sub

    <Fact>
    Public Sub Processing_ends_a_program_and_removes_a_service_and_a_task_of_the_host()
        TestHost.Fresh()
        Dim exe As String = Path.Combine(Drive, "Program Files", "evil", "evil.exe")
        Seed("HKLM\SYSTEM\CurrentControlSet\Services\evilsvc", "Type", 16)
        Seed("HKLM\SYSTEM\CurrentControlSet\Services\evilsvc", "ImagePath", exe)
        Dim task As String = Path.Combine(Drive, "Windows", "System32", "Tasks", "eviltask")
        File.WriteAllText(task, "<Task><Actions><Exec><Command>C:\evil\task.exe</Command></Exec></Actions></Task>")
        Dim main As New Form1()
        ' All three rows are unchecked, and all three point at things the host really has: the
        ' program started below, the seeded service and the task file.
        WriteTxt(main, "False|[00-PROCESS]**evil|" & exe, "False|[05-SERVICE]**evilsvc|" & exe, "False|[06-TASKLST]**eviltask|C:\evil\task.exe")
        Using evil As Process = StartOnDrive("Program Files/evil/evil.exe")
            Try
                Run(main, "processing")
                ' WaitForExit(5000) is True only if the program ended within five seconds of
                ' processing.
                Assert.True(evil.WaitForExit(5000))
                Assert.Null(Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\evilsvc"))
                Assert.False(File.Exists(task))
            Finally
                ' Kill throws on a process that has already exited, so the kill only happens while
                ' it still runs.
                If Not evil.HasExited Then evil.Kill()
                Clean(main)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Section_08_deletes_only_the_value_whose_data_the_row_shows()
        TestHost.Fresh()
        ' The same value name is seeded in HKLM and in HKCU; the HKLM data carries quotes that the
        ' row's path leaves out, and only that value must go.
        Seed("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run", "dup", """C:\apps\evil.exe"" /s")
        Seed("HKCU\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run", "dup", "C:\apps\good.exe")
        Dim main As New Form1()
        ' Both rows share the name "dup", so the path column alone tells the unchecked row from
        ' the checked one.
        WriteTxt(main, "False|[08-POLICYS]**dup|C:\apps\evil.exe /s", "True|[08-POLICYS]**dup|C:\apps\good.exe")
        Try
            Run(main, "processing")
            Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run").GetValue("dup"))
            Assert.Equal("C:\apps\good.exe", Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run").GetValue("dup"))
        Finally
            Clean(main)
        End Try
    End Sub

    <Fact>
    Public Sub Section_66_backs_up_the_proxy_bytes_as_they_were()
        TestHost.Fresh()
        Dim conn As String = "HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\Connections"
        ' The test expects processing to change only the ninth byte, from 11 to 1, and the backup
        ' to keep the bytes as they were: 70 is hex 46 and 11 is hex 0b.
        Seed(conn, "DefaultConnectionSettings", New Byte() {70, 0, 0, 0, 5, 0, 0, 0, 11, 0})
        Dim main As New Form1()
        WriteTxt(main, "False|[66-LANCONN]**[DEFAULT]|" & Form1.list66)
        Try
            Run(main, "processing")
            ' Substring(5) drops "HKCU\" (five characters), leaving the subkey path under
            ' CurrentUser.
            Assert.Equal(New Byte() {70, 0, 0, 0, 5, 0, 0, 0, 1, 0}, Registry.CurrentUser.OpenSubKey(conn.Substring(5)).GetValue("DefaultConnectionSettings"))
            Assert.Contains("""DefaultConnectionSettings""=hex:46,00,00,00,05,00,00,00,0b,00", File.ReadAllText(Written(main, "backuppath")))
        Finally
            Clean(main)
        End Try
    End Sub

    <Fact>
    Public Sub Section_80_ends_a_system_file_name_running_outside_System32_only()
        TestHost.Fresh()
        Dim main As New Form1()
        WriteTxt(main, "False|[80-FAKEEXE]**[REMOVE]|" & Form1.list80)
        ' Two copies of one program, both named svchost.exe: one under Program Files\fake and one
        ' under Windows\System32.
        Using fakeproc As Process = StartOnDrive("Program Files/fake/svchost.exe"), realproc As Process = StartOnDrive("Windows/System32/svchost.exe")
            Try
                Run(main, "processing")
                Assert.True(fakeproc.WaitForExit(5000))
                ' Checked straight after processing: the copy in System32 must still be running.
                Assert.False(realproc.HasExited)
            Finally
                ' Kills whichever copy is left, so no sleeper outlives the test.
                For Each p As Process In {fakeproc, realproc}
                    If Not p.HasExited Then p.Kill()
                Next
                Clean(main)
            End Try
        End Using
    End Sub

End Class
