Imports System.IO
Imports System.Management
Imports System.ServiceProcess
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports SeldaNor.ClrIEStartPage

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The log file and the .reg backup file of the current processing run.
    ''' </summary>
    Private logpath As String = ""
    ''' <summary>
    ''' Both paths are set by processing from one timestamp per run, so each log file has a backup
    ''' file of the same name; before that, plog writes to an empty path and its failure is
    ''' swallowed.
    ''' </summary>
    Private backuppath As String = ""

    ''' <summary>
    ''' Runs the whole clean-up from the button: a confirmation, a check on the number of kept
    ''' services, saving the list to SeldaNor.txt, then processing, which works from that file
    ''' rather than from the grid, and finally closing the form.
    ''' </summary>
    Private Sub startButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles startButton1.Click
        ' The message texts keep their line breaks as "|", which is turned into CRLF before they
        ' are shown.
        Dim dr As DialogResult = MessageBox.Show(Me, Replace(msg_final_1, "|", vbCrLf), "SeldaNor", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        If dr = Windows.Forms.DialogResult.Cancel Then Return
        ' Unchecked services are removed, so at least half of the listed ones must stay checked.
        Dim svcall As Integer = 0
        ' Only rows whose name cell starts with the service tag are counted, so other sections
        ' play no part in this check.
        Dim svcchecked As Integer = 0
        For Each r As DataGridViewRow In dgv.Rows
            If CStr(r.Cells(2).Value).StartsWith("[05-SERVICE]") Then
                svcall += 1
                If r.Cells(0).Value = True Then svcchecked += 1
            End If
        Next
        ' With 7 services listed, svcall / 2 is 3.5: 3 checked fails and the message asks for
        ' Math.Ceiling(3.5) = 4, while 4 checked passes. With no services, 0 < 0 is false and the
        ' run goes on.
        If svcchecked < svcall / 2 Then
            MsgBox(Replace(msg_need_service_cnt, "[%%]", Math.Ceiling(svcall / 2)))
            Return
        End If
        Try
            ' If the list can't be written, the run stops here, before anything is changed on the
            ' system.
            alktxtwrite()
        Catch ex As Exception
            MsgBox(ex.Message)
            Return
        End Try
        MsgBox(Replace(msg_final_2, "|", vbCrLf))
        ' The estimate text takes the place of "[%%]" in the message, with a space on each side.
        MsgBox(Replace(msg_final_3, "|", vbCrLf) & vbCrLf & Replace(msg_estimate_timesec, "[%%]", " " & elapsedtxt & " "))
        processing()
        MsgBox(Replace(msg_final_4, "|", vbCrLf))
        ' The form closes after every run, whatever processing logged.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes SeldaNor.txt: sectionver, then one line a grid row, error rows left out: the check
    ''' state (True or False), a tab, column 2 ("[NN-TAG]**name"), a tab, column 3.
    ''' </summary>
    Private Sub alktxtwrite()
        Dim lines As New List(Of String)
        ' The version line comes first, so processing rejects a file written for a different list
        ' layout.
        lines.Add(sectionver)
        For Each r As DataGridViewRow In dgv.Rows
            If Not CStr(r.Cells(2).Value).StartsWith("Error Section") Then
                ' CBool turns an empty check cell into False, so such a row is written as
                ' unchecked.
                lines.Add(CBool(r.Cells(0).Value).ToString & vbTab & r.Cells(2).Value & vbTab & r.Cells(3).Value)
            End If
        Next
        ' Any earlier SeldaNor.txt is overwritten, not appended to.
        File.WriteAllLines(alkTxtPath, lines)
    End Sub

    ''' <summary>
    ''' Acts on the rows of SeldaNor.txt as each listNN text says: for 00 to 37 (but 13), 65 to 69
    ''' and 80 an unchecked row acts, for 40 to 56 and 96 to 99 a checked one. A checked 96 limits
    ''' the run to section 00, a checked 97 hides the progress window, 98 runs after everything
    ''' else. Every action and its result goes to log\, every registry key or value is written to
    ''' Backup\ as .reg text before it is deleted or changed.
    ''' </summary>
    Private Sub processing()
        Dim lines() As String
        Try
            ' A missing or unreadable file ends the run without a log, since the log path isn't
            ' set yet.
            lines = File.ReadAllLines(alkTxtPath)
        Catch ex As Exception
            Return
        End Try
        ' An empty file or a version line that differs from sectionver is deleted, so the same
        ' file is not tried again.
        If lines.Length = 0 OrElse lines(0) <> sectionver Then
            MsgBox(Replace(msg_unknown_aversion, "|", vbCrLf))
            Try
                File.Delete(alkTxtPath)
            Catch ex As Exception
            End Try
            Return
        End If
        ' Fourteen digits, from the year down to the second, name both the log and the backup of
        ' this run.
        Dim stamp As String = Now.ToString("yyyyMMddHHmmss")
        Try
            ' CreateDirectory does nothing when the folder exists; a failure is ignored here, but
            ' regbackup then throws, so every registry change that needs a backup is skipped and
            ' only logged.
            Directory.CreateDirectory(Application.StartupPath & "\log")
            Directory.CreateDirectory(Application.StartupPath & "\Backup")
        Catch ex As Exception
        End Try
        logpath = Application.StartupPath & "\log\SeldaNor_" & stamp & ".txt"
        backuppath = Application.StartupPath & "\Backup\SeldaNor_" & stamp & ".reg"
        ' The first log line records the list version the run used.
        plog(sectionver)

        ' Each line is the check state, the name and the value, separated by tabs. A value may hold
        ' tabs itself, so the split stops at three parts.
        Dim rows As New List(Of String())
        Dim killonly As Boolean = False
        Dim hidebar As Boolean = False
        For i As Integer = 1 To lines.Length - 1
            ' Example: "True<tab>[02-...]**x<tab>C:\a<tab>b" gives p(2) = "C:\a<tab>b". A line
            ' with fewer than three parts is dropped.
            Dim p() As String = Split(lines(i), vbTab, 3)
            If p.Length = 3 Then
                rows.Add(p)
                ' Both flags are read from the full list before any action, so a 96 or 97 row
                ' counts wherever it stands in the file.
                If LCase(p(0)) = "true" And p(1).StartsWith("[96-") Then killonly = True
                If LCase(p(0)) = "true" And p(1).StartsWith("[97-") Then hidebar = True
            End If
        Next

        Try
            If hidebar Then
                splashForm3.Hide()
            Else
                splashForm3.Opacity = 1
                ' Started from the button, the splash screen of the start is gone, so a new one is
                ' shown. In Form1_Load it is still up.
                If Me.Visible Then
                    splashForm3.Show()
                    splashForm3.Refresh()
                End If
            End If
        Catch ex As Exception
        End Try

        ' An IntPtr is 8 bytes in a 64-bit process, so this is 64 there and 32 in a 32-bit one.
        Dim processbits As Integer = Marshal.SizeOf(GetType(IntPtr)) * 8
        Dim schtasks As String = Environ("windir") & "\System32\schtasks.exe"
        Dim lastrun As New List(Of String)
        Dim stage As String = ""
        For Each p As String() In rows
            ' "[05-SERVICE]**Spooler" gives section "05", tag "SERVICE" (exactly seven characters)
            ' and name "Spooler"; a line in any other form is skipped.
            Dim m As Match = Regex.Match(p(1), "^\[(\d\d)-(.......)\]\*\*(.*)")
            ' "[NN-NOTHING]**[PASS]" rows only stand in for a section's unchecked rows.
            If Not m.Success OrElse m.Groups(2).Value = "NOTHING" Then Continue For
            Dim sec As String = m.Groups(1).Value
            Dim name As String = m.Groups(3).Value
            Dim value As String = p(2)
            Dim checked As Boolean = LCase(p(0)) = "true"
            ' With killonly, every section but 00 is skipped, including the 98 and 99 rows.
            If killonly And sec <> "00" Then Continue For
            Dim acts As Boolean
            ' CInt("05") is 5. An unchecked 02 row acts and a checked one does not; a checked 50
            ' row acts and an unchecked one does not; a 13 row never acts.
            Select Case CInt(sec)
                Case 13
                    acts = False
                Case 40 To 56, 96 To 99
                    acts = checked
                Case Else
                    acts = Not checked
            End Select
            If Not acts Then Continue For

            ' The label and the pause change only when the tag changes, so a section with many
            ' rows pauses once.
            If stage <> m.Groups(2).Value Then
                stage = m.Groups(2).Value
                frm3labelstring = stage & "..."
                System.Threading.Thread.Sleep(lbl_timer)
            End If
            ' The row is logged before its action, so a failed action still shows which row it
            ' came from.
            plog(p(1) & " / " & value)
            ' "(Empty Name)" is how the list shows a key's default value.
            Dim vname As String = name
            ' vname is used where the name is a value name; key paths use name unchanged.
            If vname = "(Empty Name)" Then vname = ""
            ' An exception from any case is logged with the section and name, and the loop goes on
            ' to the next row.
            Try
                Select Case sec
                    Case "00"
                        ' value is the full executable path, compared case-insensitively with each
                        ' running process's path.
                        killproc(sec, Function(x) LCase(x) = LCase(value))
                    Case "01"
                        regdelvalue(sec, "HKCU\Software\Microsoft\Windows\CurrentVersion\Run", vname)
                    Case "02"
                        ' Passing value makes regdelvalue check that the data still matches the
                        ' listed one; both registry views are tried, and a view without the value
                        ' is skipped.
                        regdelvalue(sec, "HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", vname, value)
                        regdelvalue(sec, "HKLM\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run", vname, value)
                    Case "03"
                        regdelkey(sec, "HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Browser Helper Objects\" & name)
                        regdelkey(sec, "HKLM\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Explorer\Browser Helper Objects\" & name)
                    Case "04"
                        regdelvalue(sec, "HKLM\SOFTWARE\Microsoft\Internet Explorer\Toolbar", name)
                        regdelvalue(sec, "HKLM\SOFTWARE\Wow6432Node\Microsoft\Internet Explorer\Toolbar", name)
                    Case "05"
                        Try
                            ' The service is stopped first, then its key is deleted; a stop that
                            ' fails is logged and the key is still deleted.
                            Dim sc As New ServiceController(name)
                            If sc.Status <> ServiceControllerStatus.Stopped Then
                                sc.Stop()
                                plog("[05] Stop service " & name & " : OK")
                            End If
                        Catch ex As Exception
                            plog("[05] Stop service " & name & " : " & ex.Message)
                        End Try
                        regdelkey(sec, "HKLM\SYSTEM\CurrentControlSet\Services\" & name)
                    Case "06"
                        ' /F deletes the task without a prompt; waiting lets the output and exit
                        ' code reach the log.
                        runproc(sec, schtasks, "/Delete /TN """ & name & """ /F", True)
                    Case "07", "14"
                        ' For these sections value is the file or folder path itself.
                        pathdel(sec, value)
                    Case "08"
                        regdelvalue(sec, "HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run", vname, value)
                        regdelvalue(sec, "HKCU\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run", vname, value)
                    Case "15"
                        For Each k As String In {"HKCU\Software\Microsoft\Internet Explorer", "HKLM\SOFTWARE\Microsoft\Internet Explorer", "HKLM\SOFTWARE\Wow6432Node\Microsoft\Internet Explorer"}
                            Dim rk As RegistryKey = regopen(k, False)
                            ' A DownloadUI value is deleted only in the key whose data equals the
                            ' listed name.
                            If rk IsNot Nothing AndAlso CStr(rk.GetValue("DownloadUI")) = name Then regdelvalue(sec, k, "DownloadUI")
                        Next
                    Case "17"
                        regdelkey(sec, "HKCU\Software\Microsoft\Internet Explorer\MenuExt\" & name)
                    Case "18"
                        regdelkey(sec, "HKLM\SOFTWARE\Microsoft\Internet Explorer\Extensions\" & name)
                        regdelkey(sec, "HKLM\SOFTWARE\Wow6432Node\Microsoft\Internet Explorer\Extensions\" & name)
                        regdelkey(sec, "HKCU\Software\Microsoft\Internet Explorer\Extensions\" & name)
                    Case "20", "21"
                        ' Here name is itself a full key path with a hive prefix; regroot sends
                        ' anything other than HKLM\ or HKCR\ to HKCU.
                        regdelkey(sec, name)
                    Case "22"
                        ' The whole hosts file is replaced with the defaulthosts text; "OK" is
                        ' logged only if the write does not throw.
                        File.WriteAllText(Environ("windir") & "\System32\drivers\etc\hosts", defaulthosts)
                        plog("[22] Default hosts file : OK")
                    Case "25"
                        ' Each of the four script keys is deleted whole, with a backup; a missing
                        ' one is skipped.
                        For Each k As String In {"HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Group Policy\Scripts", "HKCU\Software\Microsoft\Windows\CurrentVersion\Group Policy\Scripts", "HKLM\SOFTWARE\Policies\Microsoft\Windows\System\Scripts", "HKCU\Software\Policies\Microsoft\Windows\System\Scripts"}
                            regdelkey(sec, k)
                        Next
                        If Directory.Exists(Environ("windir") & "\System32\GroupPolicy") Then
                            ' scripts.ini is looked for in every subfolder of GroupPolicy, and
                            ' each one found is deleted.
                            For Each f As String In Directory.GetFiles(Environ("windir") & "\System32\GroupPolicy", "scripts.ini", SearchOption.AllDirectories)
                                pathdel(sec, f)
                            Next
                        End If
                    Case "26"
                        regdelvalue(sec, "HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce", vname)
                    Case "27"
                        regdelvalue(sec, "HKLM\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\RunOnce", vname)
                    Case "28"
                        regdelvalue(sec, "HKCU\Software\Microsoft\Windows\CurrentVersion\RunOnce", vname)
                    Case "29"
                        ' Each subkey of Interfaces is one network interface with its own
                        ' NameServer value.
                        Dim ifs As RegistryKey = regopen("HKLM\SYSTEM\CurrentControlSet\Services\Tcpip\Parameters\Interfaces", False)
                        If ifs IsNot Nothing Then
                            For Each g As String In ifs.GetSubKeyNames
                                Dim ns As String = CStr(ifs.OpenSubKey(g, False).GetValue("NameServer", ""))
                                If ns.Contains("127.0.0.1") Or ns.Contains("8.8.8.8") Then
                                    regsetvalue(sec, "HKLM\SYSTEM\CurrentControlSet\Services\Tcpip\Parameters\Interfaces\" & g, "NameServer", "", RegistryValueKind.String)
                                End If
                            Next
                        End If
                    Case "37"
                        regdelvalue(sec, "HKLM\SYSTEM\CurrentControlSet\Control\Session Manager\AppCertDlls", vname)
                    Case "40", "41"
                        ' A 64-bit process sees the 32-bit view under Wow6432Node, so both are set.
                        Dim views As New List(Of String)
                        views.Add("HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\")
                        If processbits = 64 Then views.Add("HKLM\SOFTWARE\Wow6432Node\Microsoft\Windows NT\CurrentVersion\")
                        For Each k As String In views
                            If sec = "40" Then
                                ' Userinit is written with its trailing comma.
                                regsetvalue(sec, k & "Winlogon", "Shell", "explorer.exe", RegistryValueKind.String)
                                regsetvalue(sec, k & "Winlogon", "Userinit", Environ("windir") & "\system32\userinit.exe,", RegistryValueKind.String)
                            Else
                                regsetvalue(sec, k & "Windows", "AppInit_DLLs", "", RegistryValueKind.String)
                            End If
                        Next
                        ' The per-user Shell value is removed so the machine-wide value set above
                        ' is the one used.
                        If sec = "40" Then regdelvalue(sec, "HKCU\Software\Microsoft\Windows NT\CurrentVersion\Winlogon", "Shell")
                    Case "45"
                        ' For this section the listed name is the page address that is written.
                        regsetvalue(sec, "HKCU\Software\Microsoft\Internet Explorer\Main", "Start Page", name, RegistryValueKind.String)
                    Case "50"
                        ' Every value under each key is deleted one by one, each with its own
                        ' backup.
                        regdelvalues(sec, "HKCU\Software\Microsoft\Internet Explorer\TypedURLs")
                        regdelvalues(sec, "HKCU\Software\Microsoft\Windows\CurrentVersion\Explorer\TypedPaths")
                    Case "51"
                        Try
                            ' The returned HRESULT is logged as a number, 0 meaning success; the
                            ' flags stop the confirmation, progress UI and sound.
                            plog("[51] SHEmptyRecycleBin : " & SHEmptyRecycleBin(0, vbNullString, SHERB_NOCONFIRMATION Or SHERB_NOPROGRESSUI Or SHERB_NOSOUND))
                            SHUpdateRecycleBinIcon()
                        Catch ex As Exception
                            plog("[51] SHEmptyRecycleBin : " & ex.Message)
                        End Try
                    Case "53"
                        ' A null pointer tells SHAddToRecentDocs to clear the list of recent
                        ' documents.
                        SHAddToRecentDocs(SHARD_PATHA, 0)
                        plog("[53] SHAddToRecentDocs : OK")
                    Case "54"
                        For Each k As String In {"HKCU\Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\TrayNotify", "HKCU\Software\Microsoft\Windows\CurrentVersion\Explorer\TrayNotify"}
                            ' Both key paths are tried; a missing key or value is skipped by
                            ' regdelvalue.
                            regdelvalue(sec, k, "IconStreams")
                            regdelvalue(sec, k, "PastIconsStream")
                        Next
                    Case "55"
                        Dim domains As RegistryKey = regopen("HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains", False)
                        If domains IsNot Nothing Then
                            For Each d As String In domains.GetSubKeyNames
                                ' Each domain subkey is deleted with its own backup.
                                regdelkey(sec, "HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\" & d)
                            Next
                        End If
                    Case "56"
                        regdelvalues(sec, "HKCU\Software\Microsoft\Internet Explorer\New Windows\Allow")
                    Case "65"
                        regdelvalue(sec, "HKCU\Software\Microsoft\Internet Explorer\Main", "Secondary Start Pages")
                    Case "66"
                        Dim inet As String = "HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings"
                        Dim conn As RegistryKey = regopen(inet & "\Connections", False)
                        If conn IsNot Nothing Then
                            ' Byte 8 set to 1: no automatic detection, no script, no proxy.
                            Dim dcs() As Byte = conn.GetValue("DefaultConnectionSettings")
                            ' The length test makes sure index 8 exists before it is written.
                            If dcs IsNot Nothing AndAlso dcs.Length > 8 Then
                                dcs = dcs.Clone() ' a copy: the backup must hold the bytes as they were
                                dcs(8) = 1
                                regsetvalue(sec, inet & "\Connections", "DefaultConnectionSettings", dcs, RegistryValueKind.Binary)
                            End If
                        End If
                        ' ProxyEnable is set to 0 as a DWORD, then the automatic configuration
                        ' script and the proxy server values are removed.
                        regsetvalue(sec, inet, "ProxyEnable", 0, RegistryValueKind.DWord)
                        regdelvalue(sec, inet, "AutoConfigURL")
                        regdelvalue(sec, inet, "ProxyServer")
                    Case "67"
                        ' Each string that ClrStartPageURL returns is written to the log.
                        For Each s As String In ClrStartPageURL()
                            plog("[67] " & s)
                        Next
                    Case "68"
                        regdelvalue(sec, "HKCU\Software\Microsoft\Windows NT\CurrentVersion\Windows", "Run")
                        regdelvalue(sec, "HKCU\Software\Microsoft\Windows NT\CurrentVersion\Windows", "Load")
                    Case "69"
                        For Each k As String In {"HKLM\SOFTWARE\Policies\Google\Chrome", "HKLM\SOFTWARE\Policies\Mozilla\Firefox", "HKCU\Software\Policies\Google\Chrome", "HKCU\Software\Policies\Mozilla\Firefox"}
                            regdelkey(sec, k)
                        Next
                    Case "80"
                        ' AddressOf turns fakeexe into the Func test that killproc calls for each
                        ' running executable path.
                        killproc(sec, AddressOf fakeexe)
                    Case "98"
                        ' The command is only stored here; it runs after all other rows are done.
                        lastrun.Add(name)
                    Case "99"
                        ' The task runs value at logon with highest privileges. The inner \"
                        ' quotes keep a path with spaces whole: value C:\Tools\S.exe gives /TR
                        ' "\"C:\Tools\S.exe\"".
                        runproc(sec, schtasks, "/Create /TN ""SeldaNor"" /TR ""\""" & value & "\"""" /SC ONLOGON /RL HIGHEST /F", True)
                End Select
            Catch ex As Exception
                ' The message names the section and the row, for example "[02] name : message".
                plog("[" & sec & "] " & name & " : " & ex.Message)
            End Try
        Next

        ' A command is a program, quoted or not, and its arguments: "C:\Program Files\x\a.exe -s"
        ' runs a.exe with "-s".
        For Each c As String In lastrun
            frm3labelstring = "LASTRUN..."
            System.Threading.Thread.Sleep(1000)
            ' The lazy .+? stops at the first .exe, .com, .bat or .cmd, so group 1 is the program
            ' and group 3 the rest; a command without such an ending runs as it stands, with no
            ' arguments.
            Dim m As Match = Regex.Match(c, "^""?(.+?\.(exe|com|bat|cmd))""?\s*(.*)$", RegexOptions.IgnoreCase)
            If m.Success Then
                ' These programs are not waited for, so only "started" is logged.
                runproc("98", m.Groups(1).Value, m.Groups(3).Value, False)
            Else
                runproc("98", c, "", False)
            End If
        Next
        ' "End" marks a run that went through every row; a run that returned early has no such
        ' line.
        plog("End")
        Try
            ' The splash form is hidden at the end whether or not hidebar hid it earlier.
            splashForm3.Hide()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub plog(ByVal text As String)
        Try
            ' Each line starts with a timestamp; a failed write is swallowed so logging can never
            ' stop the run.
            File.AppendAllText(logpath, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & text & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The hive of "HKLM\...", "HKCR\..." or "HKCU\...".
    ''' </summary>
    Private Function regroot(ByVal key As String) As RegistryKey
        ' Only the first five characters count: "HKLM\SOFTWARE\x" gives LocalMachine, and any
        ' other prefix, such as "HKU\" or lower case, gives CurrentUser.
        Select Case Strings.Left(key, 5)
            Case "HKLM\"
                Return Registry.LocalMachine
            Case "HKCR\"
                Return Registry.ClassesRoot
            Case Else
                Return Registry.CurrentUser
        End Select
    End Function

    Private Function regfull(ByVal key As String) As String
        ' "HKLM\SOFTWARE\x" gives "HKEY_LOCAL_MACHINE" plus "\SOFTWARE\x", the full name a .reg
        ' file needs.
        Return regroot(key).Name & key.Substring(4)
    End Function

    Private Function regopen(ByVal key As String, ByVal writable As Boolean) As RegistryKey
        ' Substring(5) drops the "HKLM\" prefix; OpenSubKey returns Nothing for a missing key,
        ' which callers test for.
        Return regroot(key).OpenSubKey(key.Substring(5), writable)
    End Function

    ''' <summary>
    ''' Appends .reg text to this run's backup file, which starts with the regedit header. A
    ''' failure throws, so the caller deletes nothing that was not saved.
    ''' </summary>
    Private Sub regbackup(ByVal text As String)
        ' The header is added only while the file does not yet exist, so it appears once, before
        ' the first block.
        If Not File.Exists(backuppath) Then text = "Windows Registry Editor Version 5.00" & vbCrLf & vbCrLf & text
        ' regedit's 5.00 format is UTF-16 text, hence the Unicode encoding.
        File.AppendAllText(backuppath, text & vbCrLf, System.Text.Encoding.Unicode)
    End Sub

    ''' <summary>
    ''' Deletes a value ("" is the default value) after its backup. A missing key or value is
    ''' skipped, and with shown so is one whose data the list shows otherwise (quotes removed,
    ''' "N.A" when empty).
    ''' </summary>
    Private Sub regdelvalue(ByVal sec As String, ByVal key As String, ByVal name As String, Optional ByVal shown As String = Nothing)
        Try
            Dim rk As RegistryKey = regopen(key, False)
            ' GetValue("") reads the default value, so "" works like any other name here.
            If rk Is Nothing OrElse rk.GetValue(name) Is Nothing Then Return
            ' Example: registry data "C:\a.exe" /x (with quotes) and shown C:\a.exe /x match, so
            ' the value is deleted; empty data matches only "N.A".
            If shown IsNot Nothing AndAlso shown <> If(CStr(rk.GetValue(name)) = "", "N.A", Replace(CStr(rk.GetValue(name)), Chr(34), "")) Then Return
            ' The backup comes before the delete; if it throws, the catch logs it and the value
            ' stays.
            regbackup(regvalblock(rk, regfull(key), name))
            ' The key is opened a second time, writable, only for the delete.
            regopen(key, True).DeleteValue(name)
            plog("[" & sec & "] Delete value " & key & " - " & name & " : OK")
        Catch ex As Exception
            plog("[" & sec & "] Delete value " & key & " - " & name & " : " & ex.Message)
        End Try
    End Sub

    Private Sub regdelvalues(ByVal sec As String, ByVal key As String)
        Dim rk As RegistryKey = regopen(key, False)
        If rk Is Nothing Then Return
        ' GetValueNames includes "" when the key has a default value, so that one is deleted too.
        For Each n As String In rk.GetValueNames
            regdelvalue(sec, key, n)
        Next
    End Sub

    ''' <summary>
    ''' Deletes a key with its subkeys after its backup. A missing key is skipped.
    ''' </summary>
    Private Sub regdelkey(ByVal sec As String, ByVal key As String)
        Try
            Dim rk As RegistryKey = regopen(key, False)
            If rk Is Nothing Then Return
            ' The text of the whole tree is saved before any of it is deleted; a failed backup
            ' leaves the key in place.
            regbackup(regkeytext(rk, regfull(key)))
            ' The read handle is closed before the tree is deleted.
            rk.Close()
            regroot(key).DeleteSubKeyTree(key.Substring(5))
            plog("[" & sec & "] Delete key " & key & " : OK")
        Catch ex As Exception
            plog("[" & sec & "] Delete key " & key & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a value, creating its key if needed, after a backup of the value it replaces.
    ''' </summary>
    Private Sub regsetvalue(ByVal sec As String, ByVal key As String, ByVal name As String, ByVal value As Object, ByVal kind As RegistryValueKind)
        Try
            ' CreateSubKey opens the key writable, creating it and any missing parents.
            Dim rk As RegistryKey = regroot(key).CreateSubKey(key.Substring(5))
            ' A value that did not exist gets no backup, so the backup holds only data that was
            ' overwritten.
            If rk.GetValue(name) IsNot Nothing Then regbackup(regvalblock(rk, regfull(key), name))
            rk.SetValue(name, value, kind)
            plog("[" & sec & "] Set value " & key & " - " & name & " : OK")
        Catch ex As Exception
            plog("[" & sec & "] Set value " & key & " - " & name & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a file or a folder with its contents.
    ''' </summary>
    Private Sub pathdel(ByVal sec As String, ByVal target As String)
        Try
            ' A file path is tried first, then a folder, which is deleted with everything in it.
            If File.Exists(target) Then
                File.Delete(target)
            ElseIf Directory.Exists(target) Then
                Directory.Delete(target, True)
            Else
                ' A missing path is logged as "not found", not as an error.
                plog("[" & sec & "] Delete " & target & " : not found")
                Return
            End If
            plog("[" & sec & "] Delete " & target & " : OK")
        Catch ex As Exception
            plog("[" & sec & "] Delete " & target & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ends every process whose executable path passes the test, found through Win32_Process as
    ''' the scan lists them. This process itself is never ended.
    ''' </summary>
    Private Sub killproc(ByVal sec As String, ByVal test As Func(Of String, Boolean))
        Try
            ' Every process is enumerated through WMI, which gives each one's executable path.
            Dim mc As New ManagementClass("\root\cimv2:Win32_Process")
            For Each mo As ManagementObject In mc.GetInstances()
                ' ExecutablePath can be null, for example for a process whose path can't be read;
                ' such processes are skipped.
                Dim exepath As String = mo.Properties.Item("ExecutablePath").Value
                If exepath IsNot Nothing AndAlso test(exepath) Then
                    Dim pid As Integer = CInt(mo.Properties.Item("ProcessId").Value)
                    ' This program's own process is passed over even when its path passes the
                    ' test.
                    If pid = Process.GetCurrentProcess.Id Then Continue For
                    Try
                        ' Each kill has its own Try, so one process that can't be ended doesn't
                        ' stop the rest.
                        Process.GetProcessById(pid).Kill()
                        plog("[" & sec & "] Kill " & exepath & " (" & pid & ") : OK")
                    Catch ex As Exception
                        plog("[" & sec & "] Kill " & exepath & " (" & pid & ") : " & ex.Message)
                    End Try
                End If
            Next
        Catch ex As Exception
            plog("[" & sec & "] Win32_Process : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' What the scan lists and section 80 ends: a running file whose name is in fakeexear
    ''' (lower-case names) and whose folder is not windir\system32 or windir\syswow64, compared
    ''' case-insensitively.
    ''' </summary>
    Private Shared Function fakeexe(ByVal exepath As String) As Boolean
        ' Both the folder and the file name are lower-cased, so the comparisons ignore case.
        Dim folder As String = LCase(Path.GetDirectoryName(exepath))
        ' Example: a listed name in C:\Temp passes, the same name in windir\System32 does not, and
        ' an unlisted name never passes. And evaluates all three tests every time.
        Return filter_arraylist.fakeexear.Contains(LCase(Path.GetFileName(exepath))) And _
            folder <> LCase(Path.Combine(Environ("windir"), "system32")) And folder <> LCase(Path.Combine(Environ("windir"), "syswow64"))
    End Function

    ''' <summary>
    ''' Starts a program without a window. With wait, its output and exit code are logged.
    ''' </summary>
    Private Sub runproc(ByVal sec As String, ByVal program As String, ByVal args As String, ByVal wait As Boolean)
        Try
            Dim startInfo As New ProcessStartInfo(program, args)
            ' Redirecting output needs UseShellExecute off; the streams are redirected only when
            ' the caller waits.
            startInfo.UseShellExecute = False
            startInfo.CreateNoWindow = True
            startInfo.RedirectStandardOutput = wait
            startInfo.RedirectStandardError = wait
            Dim pr As Process = Process.Start(startInfo)
            If wait Then
                ' All standard output is read, then all standard error, before the exit code is
                ' taken.
                Dim outtext As String = pr.StandardOutput.ReadToEnd() & pr.StandardError.ReadToEnd()
                ' The wait is capped at 10 seconds after the output has been read.
                pr.WaitForExit(10000)
                ' Line breaks in the output are turned into spaces so each run fills one log line.
                plog("[" & sec & "] " & program & " " & args & " : " & pr.ExitCode & " " & Trim(Replace(outtext, vbCrLf, " ")))
            Else
                plog("[" & sec & "] " & program & " " & args & " : started")
            End If
        Catch ex As Exception
            ' A program that can't be started is logged with the exception message instead of an
            ' exit code.
            plog("[" & sec & "] " & program & " " & args & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The hosts file that Windows installs.
    ''' </summary>
    Private Shared defaulthosts As String = "# Copyright (c) 1993-2009 Microsoft Corp." & vbCrLf &
        "#" & vbCrLf &
        "# This is a sample HOSTS file used by Microsoft TCP/IP for Windows." & vbCrLf &
        "#" & vbCrLf &
        "# This file contains the mappings of IP addresses to host names. Each" & vbCrLf &
        "# entry should be kept on an individual line. The IP address should" & vbCrLf &
        "# be placed in the first column followed by the corresponding host name." & vbCrLf &
        "# The IP address and the host name should be separated by at least one" & vbCrLf &
        "# space." & vbCrLf &
        "#" & vbCrLf &
        "# Additionally, comments (such as these) may be inserted on individual" & vbCrLf &
        "# lines or following the machine name denoted by a '#' symbol." & vbCrLf &
        "#" & vbCrLf &
        "# For example:" & vbCrLf &
        "#" & vbCrLf &
        "#      102.54.94.97     rhino.acme.com          # source server" & vbCrLf &
        "#       38.25.63.10     x.acme.com              # x client host" & vbCrLf &
        vbCrLf &
        "# localhost name resolution is handled within DNS itself." & vbCrLf &
        "#	127.0.0.1       localhost" & vbCrLf &
        "#	::1             localhost" & vbCrLf

End Class
