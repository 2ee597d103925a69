' Fills the form's grid dgv2 with one of five system listings, each chosen by its own button:
' shell-extension CLSIDs from the Ext registry keys, files in the SendTo folder, netstat
' connections, KnownDlls entries and URL protocol handlers. Every builder first strips the grid
' back to its first column, rebuilds the other columns from the form-level tdwidth and tdtitle
' arrays, and clears the rows. It then adds rows whose first cell is an image, which several
' builders keep in the form field result. Each click handler runs its builder, passes the button
' to colorset, copies the button text into the window title and attaches a context menu: reg_menu
' for registry-style lists, blank_menu for connections. The Explorer menu item then works on
' whichever listing is showing by searching the selected row for a file path.
Partial Public Class toolForm2
    Inherits System.Windows.Forms.Form

#Region " Autoruns "

    ''' <summary>
    ''' Lists COM objects named under the user's Ext\Stats key and the machine's Ext\PreApproved
    ''' key, looking each CLSID up in both the native and the Wow6432Node CLSID trees, so one CLSID
    ''' can yield up to four rows before duplicates are removed.
    ''' </summary>
    Private Sub addonlist()
        Dim i As Integer = 1

        ' Removes every column after column 0, the image column that each Rows.Add fills first;
        ' with i starting at 1 the loop stops after at most 20 removals.
        Do
            If dgv2.Columns.Count = 1 Then
                Exit Do
            End If
            dgv2.Columns.RemoveAt(1)
            i = i + 1
        Loop Until i > 20

        tdwidth = {"30", "40", "30"}
        tdtitle = {"DisplayName", "FilePath", "RegistryKey"}

        ' The two literal arrays always match here; the check guards later edits that add a title
        ' without a width or the reverse.
        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        Else
            For i = 0 To tdwidth.Length - 1
                ' The column is named after the loop index, but it lands at position i + 1 because
                ' column 0 is kept, hence the Columns(i + 1) on the next line.
                dgv2.Columns.Add(i, tdtitle(i).ToString)
                ' Width is a percentage of the form width less 70 pixels; with a 1070-pixel form
                ' each percent is 10 pixels, so the "30" DisplayName column gets 300.
                dgv2.Columns(i + 1).Width = ((Me.Width - 70) / 100) * CDbl(tdwidth(i).ToString())
            Next
        End If

        dgv2.Rows.Clear()

        Dim val1 As String = ""
        Dim val2 As String = ""
        Dim val3 As String = ""
        Dim val4 As String = ""

        Dim regkey As Microsoft.Win32.RegistryKey
        Dim regkey1 As Microsoft.Win32.RegistryKey
        Dim regkey2 As Microsoft.Win32.RegistryKey

        ' https://www.hackingarticles.in/windows-persistence-winlogon-helper-dll/
        ' https://www.hackingarticles.in/windows-persistence-explorer-utilities/
        ' HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Ext\Stats
        ' HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Ext\PreApproved

        ' Software\Microsoft\Windows\CurrentVersion\Ext\Stats
        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Ext\Stats", False)
        ' Each subkey name is taken to be a CLSID. Its description is the default value of
        ' HKCR\CLSID\{id} and its DLL is the default value of the InprocServer32 subkey.
        If Not regkey Is Nothing Then
            For Each val1 In regkey.GetSubKeyNames()
                Try
                    regkey1 = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID\" & val1, False)
                    regkey2 = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID\" & val1 & "\InprocServer32", False)
                    ' If either key is missing, OpenSubKey returns Nothing and the GetValue call
                    ' throws; the empty Catch then skips the row for that tree only.
                    val2 = CType(regkey1.GetValue(""), String)
                    val3 = CType(regkey2.GetValue(""), String)
                    dgv2.Rows.Add(My.Resources.drivers, val2, val3, "HKCR\CLSID\" & val1)
                Catch ex As Exception
                End Try
                ' Both handles are closed after each lookup, whether or not the row was added,
                ' before the same variables are reused for the Wow6432Node lookup.
                If Not regkey1 Is Nothing Then regkey1.Close()
                If Not regkey2 Is Nothing Then regkey2.Close()

                Try
                    ' Repeats the lookup in the 32-bit view, so a CLSID registered for both
                    ' bitnesses gives two rows that differ in the RegistryKey column.
                    regkey1 = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & val1, False)
                    regkey2 = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & val1 & "\InprocServer32", False)
                    val2 = CType(regkey1.GetValue(""), String)
                    val3 = CType(regkey2.GetValue(""), String)
                    dgv2.Rows.Add(My.Resources.drivers, val2, val3, "HKCR\Wow6432Node\CLSID\" & val1)
                Catch ex As Exception
                End Try
                If Not regkey1 Is Nothing Then regkey1.Close()
                If Not regkey2 Is Nothing Then regkey2.Close()

            Next
            regkey.Close()
        End If

        ' LocalMachine\SOFTWARE\Microsoft\Windows\CurrentVersion\Ext
        regkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Ext\PreApproved", False)
        ' Same double lookup as above, for machine-wide pre-approved extensions; a CLSID present
        ' in both Stats and PreApproved produces identical rows, which the pass below removes.
        If Not regkey Is Nothing Then
            For Each val1 In regkey.GetSubKeyNames()
                Try
                    regkey1 = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID\" & val1, False)
                    regkey2 = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID\" & val1 & "\InprocServer32", False)
                    val2 = CType(regkey1.GetValue(""), String)
                    val3 = CType(regkey2.GetValue(""), String)
                    dgv2.Rows.Add(My.Resources.drivers, val2, val3, "HKCR\CLSID\" & val1)
                Catch ex As Exception
                End Try
                If Not regkey1 Is Nothing Then regkey1.Close()
                If Not regkey2 Is Nothing Then regkey2.Close()

                Try
                    regkey1 = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & val1, False)
                    regkey2 = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & val1 & "\InprocServer32", False)
                    val2 = CType(regkey1.GetValue(""), String)
                    val3 = CType(regkey2.GetValue(""), String)
                    dgv2.Rows.Add(My.Resources.drivers, val2, val3, "HKCR\Wow6432Node\CLSID\" & val1)
                Catch ex As Exception
                End Try
                If Not regkey1 Is Nothing Then regkey1.Close()
                If Not regkey2 Is Nothing Then regkey2.Close()

            Next
            regkey.Close()
        End If

        ' Sorting on the registry key (column 3) puts identical rows next to each other, which the
        ' duplicate pass below depends on: rows of one key are read alike, while two keys may share
        ' a name. The list is sorted by name after that pass.
        dgv2.Sort(dgv2.Columns(3), System.ComponentModel.ListSortDirection.Ascending)

        ' remove duplicate line
        Dim tmp As String = ""
        Dim tmp1 As String = ""
        ' Walks from the last row upward so that RemoveAt(i) never shifts a row that is still to
        ' be compared; row 0 has no predecessor, so the walk stops there.
        For i = dgv2.Rows.Count - 1 To 0 Step -1
            If i = 0 Then
                Exit For
            End If
            tmp = dgv2.Rows(i).Cells(1).Value & dgv2.Rows(i).Cells(2).Value & dgv2.Rows(i).Cells(3).Value
            tmp1 = dgv2.Rows(i - 1).Cells(1).Value & dgv2.Rows(i - 1).Cells(2).Value & dgv2.Rows(i - 1).Cells(3).Value
            ' The comparison ignores case. For example, "Foo"+"C:\a.dll"+"HKCR\CLSID\{x}" found
            ' once through Stats and once through PreApproved matches its neighbour, and only the
            ' lower copy is removed.
            If LCase(tmp) = LCase(tmp1) Then
                dgv2.Rows.RemoveAt(i)
            End If
        Next
        ' Re-sorts by DisplayName (column 1) for display once the adjacency the duplicate pass
        ' relied on is no longer needed.
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)

        dgv2.ClearSelection()

        ' http://www.bleepingcomputer.com/forums/t/546270/non-microsoft-autoruns-registry-questions/
        ' http://download.sysinternals.com/files/Autoruns.zip

        ' HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Ext
        ' Contains information about shell extension provider objects (CLSIDs) that Windows invokes

    End Sub
    ''' <summary>
    ''' The list is built before the title and menu change, so the window shows the new caption only
    ''' after the registry scan has finished.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        addonlist()
        Dim bt As Button = TryCast(sender, Button)
        colorset(bt)

        Me.Text = bt.Text

        ' reg_menu fits this list because every row carries its registry key in the last column.
        Me.dgv2.ContextMenuStrip = Me.reg_menu
    End Sub

#End Region

#Region " Send To "

    ''' <summary>
    ''' Lists every file in the user's SendTo folder, with its associated icon and full path as the
    ''' only data column.
    ''' </summary>
    Private Sub sendto()
        Dim i As Integer = 1
        Do
            If dgv2.Columns.Count = 1 Then
                Exit Do
            End If
            dgv2.Columns.RemoveAt(1)
            i = i + 1
        Loop Until i > 20

        tdwidth = {"100"}
        tdtitle = {"FilePath"}
        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        Else
            For i = 0 To tdwidth.Length - 1
                dgv2.Columns.Add(i, tdtitle(i).ToString)
                dgv2.Columns(i + 1).Width = ((Me.Width - 70) / 100) * CDbl(tdwidth(i).ToString())
            Next
        End If

        dgv2.Rows.Clear()

        ' Without the folder the special path is "", so the user's SendTo folder is taken where
        ' Windows keeps it; a folder that does not exist lists nothing.
        Dim sendtopath As String = Environment.GetFolderPath(Environment.SpecialFolder.SendTo)
        If sendtopath = "" Then sendtopath = Environ("APPDATA") & "\Microsoft\Windows\SendTo"
        If Not System.IO.Directory.Exists(sendtopath) Then Exit Sub
        ' GetFiles with "*.*" returns only files in the folder itself; subfolders are not listed.
        For Each file As String In System.IO.Directory.GetFiles(sendtopath, "*.*")
            ' The extension is taken from the lowercased path, so ".INI" and ".ini" are both
            ' skipped, which keeps folder settings files such as desktop.ini out of the list.
            Select Case System.IO.Path.GetExtension(LCase(file))
                Case ".ini"
                Case Else
                    Try
                        ' ExtractAssociatedIcon gives the icon the shell shows for the file; if it
                        ' fails, iconnull supplies the image so the row is still added.
                        result = Drawing.Icon.ExtractAssociatedIcon(file)
                    Catch ex As Exception
                        result = iconnull()
                    End Try
                    ' result is the form-level field, so after this loop it holds the icon of the
                    ' last file listed.
                    dgv2.Rows.Add(result, file)
            End Select
        Next
        dgv2.ClearSelection()
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        sendto()
        Dim bt As Button = TryCast(sender, Button)
        colorset(bt)

        Me.Text = bt.Text

        Me.dgv2.ContextMenuStrip = Me.reg_menu
    End Sub


#End Region

#Region " Active Connections "

    ''' <summary>
    ''' Shows current network endpoints by running netstat -nao and parsing its text output, adding
    ''' one row per TCP or UDP line with the owning process name and icon.
    ''' </summary>
    Private Sub tcpconnections()
        Dim i As Integer = 1
        Do
            If dgv2.Columns.Count = 1 Then
                Exit Do
            End If
            dgv2.Columns.RemoveAt(1)
            i = i + 1
        Loop Until i > 20

        tdwidth = {"20", "15", "10", "15", "10", "20", "10"}
        tdtitle = {"Process", "LocalIP", "LocalPort", "RemoteIP", "RemotePort", "Status", "Type"}

        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        Else
            For i = 0 To tdwidth.Length - 1
                dgv2.Columns.Add(i, tdtitle(i).ToString)
                dgv2.Columns(i + 1).Width = ((Me.Width - 70) / 100) * CDbl(tdwidth(i).ToString())
            Next
        End If

        dgv2.Rows.Clear()

        ' https://msdn.microsoft.com/en-us/library/system.net.networkinformation.networkinterface.getallnetworkinterfaces(v=vs.110).aspx
        ' https://msdn.microsoft.com/en-us/library/windows/desktop/aa365928(v=vs.85).aspx

        Dim icon1 As Bitmap = My.Resources.drivers
        Try
            Dim app As String
            ' netstat is started through cmd /c with both paths built from %windir%, so the
            ' command does not depend on the search path.
            app = Environ("windir") & "\System32\cmd.exe"

            Dim cmd As String
            cmd = "/c " & Environ("windir") & "\system32\netstat.exe -nao"

            Dim si As ProcessStartInfo
            si = New ProcessStartInfo(app, cmd)
            ' UseShellExecute must be False for the output streams to be redirected, and
            ' CreateNoWindow keeps a console from flashing up.
            si.UseShellExecute = False
            si.RedirectStandardError = True
            si.RedirectStandardOutput = True
            si.CreateNoWindow = True

            Dim p As Process
            p = New Process()
            p.StartInfo = si
            p.Start()
            ' The error stream is drained in the background, so it cannot stall netstat.
            p.BeginErrorReadLine()

            Dim output As String
            ' ReadToEnd runs before WaitForExit; the other order could block if netstat filled the
            ' output pipe while nothing was reading it.
            output = p.StandardOutput.ReadToEnd()
            ' After ReadToEnd the process has normally closed its output, so this wait only bounds
            ' the rare case where it lingers.
            p.WaitForExit(20000) ' wait 20 seconds
            p.Close()
            If output.Length > 0 Then
                Dim proc1 As Process = Nothing

                For Each line As String In Split(output, vbCrLf)
                    Dim tline As String = line
                    ' Runs of spaces are collapsed to one so that the match pattern below can use
                    ' single spaces between fields.
                    tline = System.Text.RegularExpressions.Regex.Replace(tline, " {2,}", " ")

                    ' Groups: 1 is the protocol, 2 and 3 are the local address and port, 4 and 5
                    ' the remote address and port, 6 the state (empty on a UDP line, which has none)
                    ' and 7 the PID. The greedy address groups split at the last colon of each
                    ' field, so an IPv6 address keeps its inner colons.
                    Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(tline, "(..P) (.*):(.*) (.*):(.*?) (.*?) ?(\d+)")

                    If m.Success Then
                        Dim stprocess As String
                        Try
                            ' If the process has exited since netstat ran, GetProcessById throws;
                            ' the row then shows the bare PID and proc1 stays Nothing.
                            proc1 = Process.GetProcessById(CInt(m.Groups(7).Value))
                            stprocess = proc1.ProcessName & "(" & m.Groups(7).Value & ")"
                        Catch ex As Exception
                            proc1 = Nothing
                            stprocess = m.Groups(7).Value
                        End Try
                        Dim stfile As String
                        Try
                            ' With proc1 Nothing, or when the module of a protected or
                            ' other-bitness process cannot be read, this throws and iconnull
                            ' supplies the image.
                            stfile = proc1.MainModule.FileName
                            If System.IO.File.Exists(stfile) Then
                                result = commonShared.ExtractIcon(stfile, 0)
                            Else
                                result = iconnull()
                            End If
                        Catch ex As Exception
                            result = iconnull()
                        End Try
                        ' Each Process object is closed once its name and icon have been read,
                        ' because a new one is fetched for every line.
                        If Not proc1 Is Nothing Then proc1.Close()
                        ' The cell order follows tdtitle, so the protocol from group 1 goes last,
                        ' into the Type column.
                        dgv2.Rows.Add(result, stprocess, m.Groups(2).Value, m.Groups(3).Value, m.Groups(4).Value, m.Groups(5).Value, m.Groups(6).Value, m.Groups(1).Value)

                    End If

                Next

            End If
        Catch ex As Exception
        End Try

        ' Any failure in starting netstat or parsing its output is swallowed above; the rows added
        ' so far are still sorted by the Process column.
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        tcpconnections()

        Dim bt As Button = TryCast(sender, Button)
        colorset(bt)
        Me.Text = bt.Text

        ' blank_menu is used here instead of reg_menu because these rows have no registry key
        ' column.
        Me.dgv2.ContextMenuStrip = Me.blank_menu
    End Sub

#End Region

#Region " Known Dlls list "

    ''' <summary>
    ''' Lists the values under the KnownDlls key. The value name goes to Name, and its data is
    ''' treated as a file name under %windir%\system32 whose version resource supplies company and
    ''' description.
    ''' </summary>
    Private Sub knowndllslist()
        Dim i As Integer = 1
        Do
            If dgv2.Columns.Count = 1 Then
                Exit Do
            End If
            dgv2.Columns.RemoveAt(1)
            i = i + 1
        Loop Until i > 20

        tdwidth = {"15", "30", "15", "25", "15"}
        tdtitle = {"Name", "Value", "Company", "Description", "RegistryKey||Value"}

        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        Else
            For i = 0 To tdwidth.Length - 1
                dgv2.Columns.Add(i, tdtitle(i).ToString)
                dgv2.Columns(i + 1).Width = ((Me.Width - 70) / 100) * CDbl(tdwidth(i).ToString())
            Next
        End If

        dgv2.Rows.Clear()

        Dim val1 As String = ""
        ' One icon, index 72 of shell32.dll, is extracted once and shared by every row.
        result = commonShared.ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 72)
        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = My.Computer.Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Control\Session Manager\KnownDlls", False)
        Dim dllpath As String = ""
        Dim val2 As String = ""
        If regkey IsNot Nothing Then
            ' Values are enumerated by name rather than subkey; each value's data holds a DLL file
            ' name.
            For Each val1 In regkey.GetValueNames()
                Try
                    val2 = CType(regkey.GetValue(val1), String)
                Catch ex As Exception
                End Try
                ' Values whose data is an empty string add no row.
                If val2.Length > 0 Then
                    ' The DLL is looked up only in system32, so data that is already a full path
                    ' or names a file elsewhere falls through to the Else branch.
                    dllpath = Environ("windir") & "\system32\" & val2
                    If IO.File.Exists(dllpath) Then
                        ' FileVersionInfo reads the version resource; a DLL without one yields
                        ' empty description and company rather than an error.
                        Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(dllpath)
                        Dim desp As String
                        Dim com As String
                        Try
                            desp = fvi.FileDescription
                            com = fvi.CompanyName
                        Catch ex As Exception
                            desp = ""
                            com = ""
                        End Try
                        ' The last cell joins the key path and the value name with "||", matching
                        ' the "RegistryKey||Value" column title.
                        dgv2.Rows.Add(result, val1, dllpath, com, desp, "HKLM\System\CurrentControlSet\Control\Session Manager\KnownDlls||" & val1)
                    Else
                        ' When no file is found, the raw value data is shown instead of a path,
                        ' and the company and description cells stay blank.
                        dgv2.Rows.Add(result, val1, val2, "", "", "HKLM\System\CurrentControlSet\Control\Session Manager\KnownDlls||" & val1)
                    End If
                End If
            Next
        End If

        dgv2.ClearSelection()
    End Sub

    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        knowndllslist()
        Dim bt As Button = TryCast(sender, Button)
        colorset(bt)
        Me.Text = bt.Text

        Me.dgv2.ContextMenuStrip = Me.reg_menu
    End Sub

#End Region

#Region " Handler List "

    ''' <summary>
    ''' Lists URL protocol handlers from HKCR\PROTOCOLS\Handler and its Wow6432Node twin, resolving
    ''' each handler's CLSID to its in-process server DLL and description.
    ''' </summary>
    Private Sub handlerlist()
        Dim i As Integer = 1
        Do
            If dgv2.Columns.Count = 1 Then
                Exit Do
            End If
            dgv2.Columns.RemoveAt(1)
            i = i + 1
        Loop Until i > 20

        tdwidth = {"10", "30", "20", "25", "15"}
        tdtitle = {"KeyName", "CLSID", "Filename", "Description", "RegistryKey"}

        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        Else
            For i = 0 To tdwidth.Length - 1
                dgv2.Columns.Add(i, tdtitle(i).ToString)
                dgv2.Columns(i + 1).Width = ((Me.Width - 70) / 100) * CDbl(tdwidth(i).ToString())
            Next
        End If

        dgv2.Rows.Clear()

        result = commonShared.ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 72)

        Dim protocol As String = ""

        result = commonShared.ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 72)

        ' https://www.sevenforums.com/general-discussion/225103-remove-paint-net-right-click-open-add-program.html
        ' https://blogs.msdn.microsoft.com/asiatech/2015/10/16-how-to-check-32-bit-and-64-bit-in-registry/
        ' HKCR\PROTOCOLS\Handler
        ' Registers IDs that can be used as URL protocol prefixes, such as http://. Also provides information on tools to use for those protocols. If an incorrect key value appears in your browser address bar, such as c3://, the malware responsible may have modified this registry key.
        ' HKCR\Wow6432Node\PROTOCOLS\Handler

        Dim regkey As Microsoft.Win32.RegistryKey
        Dim regkey1 As Microsoft.Win32.RegistryKey
        Dim regkey2 As Microsoft.Win32.RegistryKey
        Dim description As String
        Dim clsid As String
        Dim serverpath As String

        Try
            regkey = My.Computer.Registry.ClassesRoot.OpenSubKey("PROTOCOLS\Handler", False)
            If regkey IsNot Nothing Then
                ' Each subkey is a protocol prefix; its CLSID value links it to the COM object
                ' that handles the protocol.
                For Each protocol In regkey.GetSubKeyNames()
                    regkey1 = My.Computer.Registry.ClassesRoot.OpenSubKey("PROTOCOLS\Handler\" & protocol, False)
                    clsid = CType(regkey1.GetValue("CLSID"), String)
                    ' Protocols without a CLSID value add no row.
                    If Not clsid Is Nothing Then
                        regkey2 = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid & "\InProcServer32", False)

                        ' A CLSID with no InProcServer32 subkey is also skipped, so only handlers
                        ' backed by a DLL are listed.
                        If Not regkey2 Is Nothing Then
                            Dim regkey3 As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid, False)
                            description = CType(regkey3.GetValue(""), String)
                            serverpath = CType(regkey2.GetValue(""), String)
                            dgv2.Rows.Add(result, protocol, clsid, serverpath, description, "HKCR\PROTOCOLS\Handler\" & protocol)
                            regkey3.Close()
                            regkey2.Close()
                        End If

                    End If
                    regkey1.Close()
                    ' The three strings are reset after each protocol so that nothing from one
                    ' entry can show up in the next row.
                    description = Nothing
                    serverpath = Nothing
                    clsid = Nothing
                Next
                regkey.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' The 32-bit view is read in its own Try block, so an error in the native view does not
        ' stop this one; each error is reported with a message box.
        Try
            regkey = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\PROTOCOLS\Handler", False)
            If regkey IsNot Nothing Then
                For Each protocol In regkey.GetSubKeyNames()
                    regkey1 = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\PROTOCOLS\Handler\" & protocol, False)
                    clsid = CType(regkey1.GetValue("CLSID"), String)
                    If Not clsid Is Nothing Then
                        regkey2 = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & clsid & "\InProcServer32", False)

                        If Not regkey2 Is Nothing Then
                            Dim regkey3 As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & clsid, False)
                            description = CType(regkey3.GetValue(""), String)
                            serverpath = CType(regkey2.GetValue(""), String)
                            dgv2.Rows.Add(result, protocol, clsid, serverpath, description, "HKCR\Wow6432Node\PROTOCOLS\Handler\" & protocol)
                            regkey3.Close()
                            regkey2.Close()
                        End If

                    End If
                    regkey1.Close()
                    description = Nothing
                    serverpath = Nothing
                    clsid = Nothing
                Next
                regkey.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        dgv2.ClearSelection()

    End Sub

    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        handlerlist()
        Dim bt As Button = TryCast(sender, Button)
        colorset(bt)
        Me.Text = bt.Text

        Me.dgv2.ContextMenuStrip = Me.reg_menu
    End Sub

#End Region

#Region " Ext right click all "

    ''' <summary>
    ''' The menu item only delegates to savelog.
    ''' </summary>
    Private Sub CopyToClipboardAndSaveLogToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles CopyToClipboardAndSaveLogToolStripMenuItem4.Click
        savelog()
    End Sub

    Private Sub BrowseThisFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BrowseThisFileToolStripMenuItem.Click
        ' Verifies that a row is selected.
        If Me.dgv2.SelectedRows.Count = 1 Then
            ' Cells are scanned left to right from column 1, since column 0 holds the image; the
            ' first cell that yields an existing file decides which file is shown.
            For i As Integer = 1 To Me.dgv2.ColumnCount - 1 Step 1
                Dim fpath As String = Me.dgv2.Rows(dgv2.SelectedRows(0).Index).Cells(i).Value
                ' A cell that is already a plain path to an existing file is used as it is.
                If System.IO.File.Exists(fpath) Then
                    Dim fname As String = System.IO.Path.GetFileName(fpath)
                    Dim pname As String = System.IO.Path.GetDirectoryName(fpath)
                    ' Explorer's /select switch opens the containing folder with the file
                    ' highlighted.
                    System.Diagnostics.Process.Start("explorer.exe", String.Format("/select,{0}", System.IO.Path.Combine(pname, fname)))
                    Exit Sub
                Else
                    Try
                        ' Otherwise a drive-letter path ending in a dot and three characters is
                        ' cut out of the text. The greedy run backtracks to the last such ending,
                        ' so "rundll32.exe C:\Windows\x.dll,Entry" yields "C:\Windows\x.dll".
                        Dim fp As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(fpath, "([a-zA-Z]:\\[^:|^/]*\....)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                        If fp.Success Then
                            fpath = fp.Groups(1).Value
                            If System.IO.File.Exists(fpath) Then
                                Dim fname As String = System.IO.Path.GetFileName(fpath)
                                Dim pname As String = System.IO.Path.GetDirectoryName(fpath)
                                System.Diagnostics.Process.Start("explorer.exe", String.Format("/select,{0}", System.IO.Path.Combine(pname, fname)))
                                Exit Sub
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
            Next
        End If
    End Sub

#End Region


End Class
