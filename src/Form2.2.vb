Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Auto lets the runtime pick the ANSI or Unicode export of the shell32 function.
    ''' </summary>
    Private Declare Auto Function ExtractAssociatedIcon Lib "shell32" (ByVal hInst As IntPtr, ByVal path As String, ByRef index As Integer) As IntPtr

#Region "driverslist"
    Private Sub driverslist()
        Try
            ' If loading the shell32 icon throws, rows fall back to the placeholder icon.
            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 72)
        Catch ex As Exception
            result = CType(iconnull(), Icon)
        End Try

        ' Column 0 holds the row icon and is kept; every column after it is dropped, up to 20,
        ' before the new layout is added.
        For i As Integer = 1 To 20
            If dgv2.Columns.Count = 1 Then Exit For
            dgv2.Columns.RemoveAt(1)
        Next
        tdwidth = New String() {"40", "35", "15", "10"}
        tdtitle = New String() {"DisplayName", "ImagePath", "Status", "RegistryKey"}
        ' The width and title arrays must pair up one to one, or no columns are built and the grid
        ' is left without them.
        If Not tdwidth.Length = tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If
        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString())
            ' Widths are percentages of the form width less 66 pixels, so column i lands at index
            ' i + 1 after the icon column. For a form 866 wide, 40 gives 800 / 100 * 40 = 320.
            dgv2.Columns(i + 1).Width = (Me.Width - 66) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()
        Dim mc As New ManagementClass("\\root\cimv2:Win32_SystemDriver")
        Dim moc As ManagementObjectCollection = mc.GetInstances
        For Each mo As ManagementObject In moc

            ' A driver whose properties fail to read is skipped without stopping the list.
            Try
                Dim mpc As PropertyDataCollection = mo.Properties
                ' Slot order matters below: 0 name, 1 path, 2 state, 3 service key name, 4 start
                ' mode.
                Dim info() As PropertyData = New PropertyData() {mpc("DisplayName"), mpc("PathName"), mpc("State"), mpc("Name"), mpc("StartMode")}
                dgv2.Rows.Add(
                    result,
                    info(0).Value,
                    Replace(info(1).Value, "\??\", ""),
                    (info(4).Value & "/") & info(2).Value,
                    "HKLM\SYSTEM\CurrentControlSet\services\" & info(3).Value
                )
            Catch ex As Exception

            End Try
        Next
        ' Driver rows stay in WMI order; only the selection is cleared.
        dgv2.ClearSelection()
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button03.Click
        ' The grid is rebuilt before the button is highlighted, the caption is set and the row
        ' menu is attached.
        Call driverslist()
        Dim bbutton As Button = TryCast(sender, Button)
        Call colorset(bbutton)
        Me.Text = bbutton.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub
#End Region

#Region "Autostart entries from msconfig"
    Private Sub msconfig()
        Dim icons As String
        For i = 1 To 20
            If dgv2.Columns.Count = 1 Then Exit For
            dgv2.Columns.RemoveAt(1)
        Next
        tdwidth = New String() {"30", "50", "20"}
        tdtitle = New String() {"DisplayName", "Path", "RegistryKey"}
        If Not tdwidth.Length = tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If
        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString())
            dgv2.Columns(i + 1).Width = (Me.Width - 66) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()

        Try
            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 0)
        Catch ex As Exception
            result = CType(iconnull(), Icon)
        End Try
        Dim key As Microsoft.Win32.RegistryKey
        key = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Shared Tools\MSConfig\startupreg", False)
        If Not key Is Nothing Then
            Dim subNames() As String = key.GetSubKeyNames
            For I As Integer = 0 To subNames.Length - 1
                Dim subname As String = subNames(I)
                Dim keyp As Microsoft.Win32.RegistryKey
                keyp = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Shared Tools\MSConfig\startupreg\" & subname, False)
                If Not keyp Is Nothing Then
                    ' Entries with no "command" value show "N.A" instead of failing.
                    icons = keyp.GetValue("command", "N.A")
                    dgv2.Rows.Add(result, subname, icons, "HKLM\SOFTWARE\Microsoft\Shared Tools\MSConfig\startupreg\" & subname)
                End If
            Next
        End If
        ' Rows are sorted by the display-name column once filling is done, so registry order does
        ' not show.
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        ' Clearing the selection leaves no row selected, so no entry is targeted until the user
        ' picks one.
        dgv2.ClearSelection()
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button05.Click
        Call msconfig()
        Dim bbutton As Button = TryCast(sender, Button)
        Call colorset(bbutton)
        Me.Text = bbutton.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub
#End Region

#Region "Firewall Rules"
    Private Sub FirewallRules()
        For i As Integer = 1 To 20
            If dgv2.Columns.Count = 1 Then Exit For
            dgv2.Columns.RemoveAt(1)
        Next
        tdwidth = New String() {"30", "50", "20"}
        tdtitle = New String() {"DisplayName", "FilePath", "RegistryKey||Value"}
        If Not tdwidth.Length = tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If
        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString())
            dgv2.Columns(i + 1).Width = (Me.Width - 66) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()
        Dim key As Microsoft.Win32.RegistryKey
        key = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", False)
        Dim matchApp As System.Text.RegularExpressions.Match
        Dim matchname As System.Text.RegularExpressions.Match
        Dim pathWithName As String
        Dim pathOnly As String
        Dim ruleName As String
        Dim rvalue As String
        If Not key Is Nothing Then
            Dim rvalues As String() = key.GetValueNames()
            For i As Integer = 0 To rvalues.Length - 1
                ruleName = rvalues(i)
                rvalue = key.GetValue(ruleName)
                ' Rule data is a "|"-separated list of Key=Value fields. Both App and Name must be
                ' present, or the rule is not listed.
                matchApp = System.Text.RegularExpressions.Regex.Match(rvalue, "\|App=(?<s1>[^\|]+)\|")
                matchname = System.Text.RegularExpressions.Regex.Match(rvalue, "\|Name=(?<s2>[^\|]+)\|")
                If matchApp.Success And matchname.Success Then
                    pathOnly = matchApp.Result("${s1}")
                    pathWithName = matchname.Result("${s2}")
                    ' Names starting with "@" are resource references, not readable text, and
                    ' those rules are left out.
                    If Not Strings.Left(pathWithName, 1) = "@" Then
                        ' The icon comes from the program file only when it exists. Otherwise a
                        ' placeholder is used, so a missing file never stops the row.
                        If File.Exists(pathOnly) Then
                            result = Icon.ExtractAssociatedIcon(pathOnly)
                        Else
                            result = CType(iconnull(), Icon)
                        End If
                        ' The key column joins the key path and the value name with "||", because
                        ' the rule is a value, not a subkey.
                        dgv2.Rows.Add(result, pathWithName, pathOnly, "HKLM\SYSTEM\CurrentControlSet\services\SharedAccess\Parameters\FirewallPolicy\FirewallRules||" & ruleName)
                    End If
                End If
            Next
        End If

        key = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List", False)
        If Not key Is Nothing Then
            Dim rvalues As String() = key.GetValueNames()
            For i As Integer = 0 To rvalues.Length - 1
                ruleName = rvalues(i)
                rvalue = key.GetValue(ruleName)
                ' In this list the value name is itself the program path, and the value data goes
                ' in the second column.
                If File.Exists(ruleName) Then
                    result = Icon.ExtractAssociatedIcon(ruleName)
                Else
                    result = CType(iconnull(), Icon)
                End If
                dgv2.Rows.Add(result, ruleName, rvalue, "HKLM\SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List||" & ruleName)
            Next
        End If
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub
    Private Sub Button4_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)
        Call FirewallRules()
        Dim bbutton As Button = TryCast(sender, Button)
        Call colorset(bbutton)
        Me.Text = bbutton.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub
#End Region

#Region "winsock2"
    Private Sub winsocklist()
        For i = 1 To 20
            If dgv2.Columns.Count = 1 Then Exit For
            dgv2.Columns.RemoveAt(1)
        Next
        tdwidth = New String() {"30", "30", "40"}
        tdtitle = New String() {"DisplayName", "FilePath", "RegistryKey"}
        If Not tdwidth.Length = tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If
        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString())
            dgv2.Columns(i + 1).Width = (Me.Width - 66) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()
        tdwidth = New String() {"30", "30", "40"}
        Dim winsock2 As New List(Of String)
        Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\services\WinSock2\Parameters", False)
        ' The catalog values name subkeys under Parameters, and an empty value skips that catalog.
        Dim cnscat As String = key.GetValue("Current_NameSpace_Catalog", "")
        If cnscat.Length > 0 Then listallsubkeys_hklm(winsock2, "SYSTEM\CurrentControlSet\services\WinSock2\Parameters\" & cnscat)
        cnscat = key.GetValue("Current_Protocol_Catalog", "")
        If cnscat.Length > 0 Then listallsubkeys_hklm(winsock2, "SYSTEM\CurrentControlSet\services\WinSock2\Parameters\" & cnscat)

        Dim icons As Bitmap = My.Resources.drivers
        For Each str As String In winsock2
            ' An entry that cannot be opened or parsed is skipped, and the list continues.
            Try
                Dim title As String
                Dim allPath As String
                allPath = ""
                ' Each collected entry is read as a path relative to HKLM.
                key = My.Computer.Registry.LocalMachine.OpenSubKey(str, False)
                title = key.GetValue("DisplayString", "")
                Dim match As System.Text.RegularExpressions.Match

                ' Entries with a DisplayString take their path from LibraryPath. The rest fall
                ' back to ProtocolName and the packed binary item.
                If title.Length > 0 Then
                    title = key.GetValue("DisplayString", "")
                    ' Matches indirect strings of the form "@file,-id", which are resolved to
                    ' their text before display.
                    match = System.Text.RegularExpressions.Regex.Match(title, "@.*,-\d+")
                    If match.Success Then
                        Dim st As New ResourceStringEnumeration()
                        title = st.GetResourceString(title)
                    End If
                    allPath = key.GetValue("LibraryPath", "")
                Else

                    title = key.GetValue("ProtocolName", "")
                    match = System.Text.RegularExpressions.Regex.Match(title, "@.*,-\d+")
                    If match.Success Then
                        Dim st As New ResourceStringEnumeration()
                        title = st.GetResourceString(title)
                    End If
                    Dim bval() As Byte = key.GetValue("PackedCatalogItem")
                    For i As Integer = 0 To bval.Length - 1
                        ' Each byte becomes two hex digits, padded so 0x0A gives "0A" and not "A",
                        ' before it is converted back to text.
                        allPath += HexToString(Hex(bval(i)).PadLeft(2, "0"))
                    Next
                    ' The greedy match keeps everything up to the last ".dll", dropping the
                    ' trailing data in the packed item.
                    match = System.Text.RegularExpressions.Regex.Match(allPath, "(.*\.dll)")
                    If match.Success Then
                        allPath = match.Groups(1).Value
                    End If
                End If


                ' Both variables are replaced case-insensitively with the same Windows folder, so
                ' "%SystemRoot%\x.dll" and "%windir%\x.dll" give the same path.
                allPath = System.Text.RegularExpressions.Regex.Replace(allPath, "%systemroot%", Environ("windir"), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                allPath = System.Text.RegularExpressions.Regex.Replace(allPath, "%windir%", Environ("windir"), System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                dgv2.Rows.Add(icons, title, allPath, "HKLM\" & str)
            Catch ex As Exception

            End Try
        Next
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub
#End Region

    Private Sub Button19_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Call winsocklist()
        Dim bbutton As Button = TryCast(sender, Button)
        Call colorset(bbutton)
        Me.Text = bbutton.Text
        ' Winsock rows get the blank menu, not the registry menu used by the other lists.
        dgv2.ContextMenuStrip = blank_menu
    End Sub

    Private Sub OpenWithNotepadToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If File.Exists(Environ("WINDIR") & "\system32\drivers\etc\hosts") Then
            Try
                ' The path is quoted so a Windows folder with spaces still reaches Notepad as one
                ' argument.
                Call Shell("notepad.exe """ & Environ("WINDIR") & "\system32\drivers\etc\hosts""")
            Catch ex As Exception

            End Try
        End If
        ' The ICS hosts file, when present, opens in a second Notepad window in addition to the
        ' main hosts file.
        If File.Exists(Environ("WINDIR") & "\system32\drivers\etc\hosts.ics") Then
            Try
                Call Shell("notepad.exe """ & Environ("WINDIR") & "\system32\drivers\etc\hosts.ics""")
            Catch ex As Exception

            End Try
        End If
    End Sub


#Region "ms installed activex list"
    Private Sub activexlist()
        For i = 1 To 20
            If dgv2.Columns.Count = 1 Then Exit For
            dgv2.Columns.RemoveAt(1)
        Next
        tdwidth = New String() {"30", "50", "20"}
        tdtitle = New String() {"DisplayName", "URL", "RegistryKey"}
        If Not tdwidth.Length = tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If
        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString())
            dgv2.Columns(i + 1).Width = (Me.Width - 66) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()

        Try
            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 69)
        Catch ex As Exception
            result = CType(iconnull(), Icon)
        End Try

        Dim subname As String
        Dim url As String
        Dim activex As String
        Dim tkey As Microsoft.Win32.RegistryKey
        tkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Code Store Database\Distribution Units", False)
        If Not tkey Is Nothing Then
            Dim subNames() As String = tkey.GetSubKeyNames
            For I As Integer = 0 To subNames.Length - 1
                subname = subNames(I)
                Dim keyc As Microsoft.Win32.RegistryKey
                ' Each distribution unit name is looked up as a CLSID, and units with no class key
                ' are not listed.
                keyc = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID\" & subname, False)
                If Not keyc Is Nothing Then
                    Try
                        activex = keyc.GetValue("", "")
                        Dim keype As Microsoft.Win32.RegistryKey
                        keype = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Code Store Database\Distribution Units\" & subname & "\DownloadInformation", False)
                        If Not keype Is Nothing Then
                            ' "N.A" marks download information with no CODEBASE. An empty URL
                            ' means there is no download information key at all.
                            url = keype.GetValue("CODEBASE", "N.A")
                        Else
                            url = ""
                        End If
                        dgv2.Rows.Add(result, activex, url, "HKLM\SOFTWARE\Microsoft\Code Store Database\Distribution Units\" & subname)
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If

        ' The second pass reads the 32-bit registration view under Wow6432Node. These are cleared
        ' so nothing carries over from the first pass.
        subname = ""
        url = ""
        activex = ""
        tkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Code Store Database\Distribution Units", False)
        If Not tkey Is Nothing Then
            Dim subNames() As String = tkey.GetSubKeyNames
            For I As Integer = 0 To subNames.Length - 1
                subname = subNames(I)
                Dim keyc As Microsoft.Win32.RegistryKey
                keyc = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & subname, False)
                If Not keyc Is Nothing Then
                    Try
                        activex = keyc.GetValue("", "")
                        Dim keype As Microsoft.Win32.RegistryKey
                        keype = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Code Store Database\Distribution Units\" & subname & "\DownloadInformation", False)
                        If Not keype Is Nothing Then
                            url = keype.GetValue("CODEBASE", "N.A")
                        Else
                            url = ""
                        End If
                        ' The key column names the Wow6432Node path so the row points back to the
                        ' view it came from.
                        dgv2.Rows.Add(result, activex, url, "HKLM\SOFTWARE\Wow6432Node\Microsoft\Code Store Database\Distribution Units\" & subname)
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Call activexlist()
        Dim bbutton As Button = TryCast(sender, Button)
        Call colorset(bbutton)
        Me.Text = bbutton.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub
#End Region

    Private Sub allowpopuplist()
        For i = 1 To 20
            If dgv2.Columns.Count = 1 Then Exit For
            dgv2.Columns.RemoveAt(1)
        Next
        tdwidth = New String() {"30", "70"}
        tdtitle = New String() {"Url", "RegistryKey||Value"}
        If Not tdwidth.Length = tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If
        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString())
            dgv2.Columns(i + 1).Width = (Me.Width - 66) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()
        Try
            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 13)
        Catch ex As Exception
            result = CType(iconnull(), Icon)
        End Try

        Dim mainkey As Microsoft.Win32.RegistryKey
        mainkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\New Windows\Allow", False)
        If Not mainkey Is Nothing Then
            Dim rvalues As String() = mainkey.GetValueNames()
            Dim rvalue As String
            For i As Integer = 0 To rvalues.Length - 1
                rvalue = rvalues(i)
                ' Value names are the allowed sites. The unnamed default value has an empty name
                ' and is skipped.
                If rvalue.Length > 0 Then dgv2.Rows.Add(result, rvalue, "HKCU\Software\Microsoft\Internet Explorer\New Windows\Allow||" & rvalue)
            Next
        End If
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Call allowpopuplist()
        Dim bbutton As Button = TryCast(sender, Button)
        Call colorset(bbutton)
        Me.Text = bbutton.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub
End Class
