' Fills the shared grid dgv2 with one of four system listings: hosts file lines, device driver
' services, MSConfig startup registry entries, or Winsock catalog providers. Each listing has its
' own routine, run when the matching button is clicked. Every routine first strips all columns
' except column 0, rebuilds the rest from the form fields tdwidth and tdtitle, clears the rows,
' then adds rows whose first cell holds a resource object or the icon in result. Each click
' handler runs its routine, calls colorset with the clicked button, copies the button text into
' the form title and swaps in a context menu. deleteregvalue removes one registry value given a
' key path in long or short hive form, such as the short HKLM paths the listings put in their
' RegistryKey column.
Imports System.IO
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Text.RegularExpressions

Partial Public Class toolForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Full hive names are turned into their short form so one prefix test covers both spellings,
    ''' e.g. "HKEY_LOCAL_MACHINE\SOFTWARE\X" becomes "HKLM\SOFTWARE\X". The subkey is then opened
    ''' under the matching root with write access and the value deleted. A missing key makes
    ''' OpenSubKey return Nothing, so the next call throws and the Catch turns the call into a
    ''' silent no-op. Passing False to DeleteValue keeps an absent value from raising, and any other
    ''' prefix falls through every branch.
    ''' </summary>
    Private Sub deleteregvalue(ByVal keyname As String, ByVal valuename As String)
        keyname = Regex.Replace(keyname, "^HKEY_CLASSES_ROOT\\", "HKCR\")
        keyname = Regex.Replace(keyname, "^HKEY_LOCAL_MACHINE\\", "HKLM\")
        keyname = Regex.Replace(keyname, "^HKEY_CURRENT_USER\\", "HKCU\")
        keyname = Regex.Replace(keyname, "^HKEY_USERS\\", "HKU\")
        keyname = Regex.Replace(keyname, "^HKEY_CURRENT_CONFIG\\", "HKCC\")

        Dim RegistryKey As RegistryKey
        If Strings.Left(keyname, 4) = "HKCR" Then
            keyname = Regex.Replace(keyname, "^HKCR\\", "")
            Try
                RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(keyname, True)
                RegistryKey.DeleteValue(valuename, False)
                RegistryKey.Close()
            Catch ex As Exception
            End Try
        ElseIf Strings.Left(keyname, 4) = "HKCU" Then
            keyname = Regex.Replace(keyname, "^HKCU\\", "")
            Try
                RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyname, True)
                RegistryKey.DeleteValue(valuename, False)
                RegistryKey.Close()
            Catch ex As Exception
            End Try
        ElseIf Strings.Left(keyname, 4) = "HKLM" Then
            keyname = Regex.Replace(keyname, "^HKLM\\", "")
            Try
                RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(keyname, True)
                RegistryKey.DeleteValue(valuename, False)
                RegistryKey.Close()
            Catch ex As Exception
            End Try
        ElseIf Strings.Left(keyname, 3) = "HKU" Then
            keyname = Regex.Replace(keyname, "^HKU\\", "")
            Try
                RegistryKey = Microsoft.Win32.Registry.Users.OpenSubKey(keyname, True)
                RegistryKey.DeleteValue(valuename, False)
                RegistryKey.Close()
            Catch ex As Exception
            End Try
        ElseIf Strings.Left(keyname, 4) = "HKCC" Then
            keyname = Regex.Replace(keyname, "^HKCC\\", "")
            Try
                RegistryKey = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(keyname, True)
                RegistryKey.DeleteValue(valuename, False)
                RegistryKey.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub

    '-----------------------------------------------
    Private Sub hostsread()

        Dim path As String

        ' Column 0 is kept across listings; removing index 1 repeatedly drops the rest, up to 20
        ' columns, stopping once only column 0 remains.
        For n As Integer = 1 To 20
            If dgv2.Columns.Count = 1 Then
                Exit For
            Else
                dgv2.Columns.RemoveAt(1)
            End If
        Next

        tdwidth = New String() {"100"}
        tdtitle = New String() {"String"}
        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If


        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString)
            ' Each width is a percentage of the form width minus 70, applied at i+1 because column
            ' 0 sits before the new columns; a form 1070 wide with a "100" entry gives
            ' 1000/100*100 = 1000. The string entry is converted implicitly for the
            ' multiplication.
            dgv2.Columns(i + 1).Width = (Width - 70) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()

        path = Environment.GetEnvironmentVariable("windir") & "\System32\drivers\etc\hosts"
        If System.IO.File.Exists(path) Then
            ' The file path goes in as an aqua header row so these lines can be told apart from
            ' the hosts.ics block, whose header is pink.
            dgv2.Rows.Add(My.Resources.hosts, path)
            dgv2.Rows(dgv2.Rows.Count - 1).DefaultCellStyle.BackColor = Color.Aqua
            Dim linecount As Integer = 0
            Dim sr As New StreamReader(path)

            '如果hosts檔案有太多內容則只列1000行
            Dim line = sr.ReadLine
            While line IsNot Nothing
                dgv2.Rows.Add(My.Resources.hosts, line)
                linecount += 1
                ' Each file is capped at 1000 lines plus three marker rows; a 1500-line file
                ' yields 1 header, 1000 lines and 3 markers, 1004 rows in all, while an empty file
                ' shows the header alone.
                If linecount = 1000 Then
                    dgv2.Rows.Add(My.Resources.hosts, ".")
                    dgv2.Rows.Add(My.Resources.hosts, ".")
                    dgv2.Rows.Add(My.Resources.hosts, "more lines....")
                    Exit While
                End If
                line = sr.ReadLine
            End While
            sr.Close()
        End If

        ' Same reading and 1000-line cap as above, for hosts.ics, appended after the hosts rows.
        path = Environment.GetEnvironmentVariable("windir") & "\System32\drivers\etc\hosts.ics"
        If System.IO.File.Exists(path) Then
            dgv2.Rows.Add(My.Resources.hosts, path)
            dgv2.Rows(dgv2.Rows.Count - 1).DefaultCellStyle.BackColor = Color.LightPink
            Dim linecount As Integer = 0
            Dim sr As New StreamReader(path)
            Dim line = sr.ReadLine
            While line IsNot Nothing
                dgv2.Rows.Add(My.Resources.hosts, line)
                linecount += 1
                If linecount = 1000 Then
                    dgv2.Rows.Add(My.Resources.hosts, ".")
                    dgv2.Rows.Add(My.Resources.hosts, ".")
                    dgv2.Rows.Add(My.Resources.hosts, "more lines....")
                    Exit While
                End If
                line = sr.ReadLine
            End While
            sr.Close()
        End If

        dgv2.ClearSelection()
    End Sub


    '-----------------------------------------------
    Private Sub Button02_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button02.Click
        hostsread()
        Dim btn As System.Windows.Forms.Button = TryCast(sender, System.Windows.Forms.Button)
        colorset(btn)
        Text = btn.Text
        ' The hosts listing gets hosts_menu, while the driver and startup listings share reg_menu.
        dgv2.ContextMenuStrip = hosts_menu
    End Sub


    '-----------------------------------------------
    Private Sub driverslist()

        For n As Integer = 1 To 20
            If dgv2.Columns.Count = 1 Then
                Exit For
            Else
                dgv2.Columns.RemoveAt(1)
            End If
        Next

        tdwidth = New String() {"40", "35", "15", "10"}
        tdtitle = New String() {"DisplayName", "ImagePath", "Status", "RegistryKey"}
        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If

        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString)
            dgv2.Columns(i + 1).Width = (Width - 70) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()

        '--------------------------------------------------------------
        Dim SerDev() As ServiceController = ServiceController.GetDevices
        Dim imgpath, start As String
        imgpath = ""
        start = ""
        For Each x As ServiceController In SerDev
            Try
                ' Registry.GetValue returns the "N.A" default when the value is absent.
                imgpath = CStr(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" & x.ServiceName, "ImagePath", "N.A"))
                ' Strips the "\??\" prefix, so "\??\C:\dir\a.sys" becomes "C:\dir\a.sys". The
                ' anchored patterns below rewrite only the start:
                ' "\SystemRoot\System32\drivers\a.sys" becomes the windir value followed by
                ' "\System32\drivers\a.sys", and "system32\drivers\a.sys" gets windir prefixed.
                imgpath = Replace(imgpath, "\??\", "")

                imgpath = Regex.Replace(imgpath, "^system32", Environ("windir") & "\system32", RegexOptions.IgnoreCase)
                imgpath = Regex.Replace(imgpath, "^syswow64", Environ("windir") & "\syswow64", RegexOptions.IgnoreCase)
                imgpath = Regex.Replace(imgpath, "^\\systemroot", Environ("windir"), RegexOptions.IgnoreCase)

                start = CStr(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" & x.ServiceName, "Start", "N.A"))
                ' Start codes 0 to 4 become names, and any other text, including "N.A", is shown
                ' unchanged. The result is joined with the live status, so "3" with Stopped gives
                ' "Manual/Stopped".
                If start = "0" Then
                    start = "Boot"
                ElseIf start = "1" Then
                    start = "System"
                ElseIf start = "2" Then
                    start = "Auto"
                ElseIf start = "3" Then
                    start = "Manual"
                ElseIf start = "4" Then
                    start = "Disabled"
                End If
                dgv2.Rows.Add(My.Resources.drivers, x.DisplayName, imgpath, start & "/" & x.Status.ToString, "HKLM\SYSTEM\CurrentControlSet\services\" & x.ServiceName)
            Catch ex As Exception
                ' A driver whose details fail to read is still listed with blank path and status,
                ' keeping one row per device service.
                dgv2.Rows.Add(My.Resources.drivers, x.DisplayName, "", "", "HKLM\SYSTEM\CurrentControlSet\services\" & x.ServiceName)
            End Try
        Next

        dgv2.ClearSelection()
    End Sub


    '-----------------------------------------------
    Private Sub Button03_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button03.Click
        driverslist()
        Dim btn As System.Windows.Forms.Button = TryCast(sender, System.Windows.Forms.Button)
        colorset(btn)
        Text = btn.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub


    '-----------------------------------------------
    Private Sub msconfig()

        For n As Integer = 1 To 20
            If dgv2.Columns.Count = 1 Then
                Exit For
            Else
                dgv2.Columns.RemoveAt(1)
            End If
        Next

        tdwidth = New String() {"30", "50", "20"}
        tdtitle = New String() {"DisplayName", "Path", "RegistryKey"}
        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If

        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString)
            dgv2.Columns(i + 1).Width = (Width - 70) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()

        '-----------------------------------------------
        Try
            ' result is a form-level value reused as the icon of every startup row; if extraction
            ' throws, iconnull() supplies it instead.
            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 0)
        Catch ex As Exception
            result = iconnull()
        End Try

        Dim regkey As Microsoft.Win32.RegistryKey
        Dim subregkey As Microsoft.Win32.RegistryKey
        Dim command As String

        regkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Shared Tools\MSConfig\startupreg", False)

        ' A missing startupreg key leaves the grid empty. Otherwise each subkey name becomes the
        ' display name and its command value, or "N.A", the path.
        If Not regkey Is Nothing Then
            For Each sk As String In regkey.GetSubKeyNames()
                subregkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Shared Tools\MSConfig\startupreg\" & sk, False)
                If Not subregkey Is Nothing Then
                    command = subregkey.GetValue("command", "N.A")
                    dgv2.Rows.Add(result, sk, command, "HKLM\SOFTWARE\Microsoft\Shared Tools\MSConfig\startupreg\" & sk)
                    subregkey.Close()
                End If
            Next
            regkey.Close()
        End If

        ' Sorting on column 1 orders rows by DisplayName, since column 0 holds the icon.
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub


    '-----------------------------------------------
    Private Sub Button05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button05.Click
        msconfig()
        Dim btn As System.Windows.Forms.Button = TryCast(sender, System.Windows.Forms.Button)
        colorset(btn)
        Text = btn.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub


    '-----------------------------------------------
    '-----------------------------------------------
    '-----------------------------------------------
    Private Sub winsocklist()

        For n As Integer = 1 To 20
            If dgv2.Columns.Count = 1 Then
                Exit For
            Else
                dgv2.Columns.RemoveAt(1)
            End If
        Next

        tdwidth = New String() {"30", "30", "40"}
        tdtitle = New String() {"DisplayName", "FilePath", "RegistryKey"}

        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If
        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString)
            dgv2.Columns(i + 1).Width = (Width - 70) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()

        Dim winsock_widths As String() = New String() {"30", "30", "40"}
        tdwidth = winsock_widths
        '--------------------------------------------------------------
        Dim sublist As New List(Of String)
        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\services\WinSock2\Parameters", False)

        Dim CurrentItem As String

        ' The two Current_ values name catalog subkeys beneath Parameters, and an empty value
        ' skips that catalog. listallsubkeys fills sublist with key paths that are later opened
        ' under LocalMachine and shown with an "HKLM\" prefix.
        CurrentItem = CStr(regkey.GetValue("Current_NameSpace_Catalog", ""))
        If CurrentItem.Length > 0 Then
            listallsubkeys(sublist, "HKLM", "SYSTEM\CurrentControlSet\services\WinSock2\Parameters\" & CurrentItem, False)
        End If

        CurrentItem = CStr(regkey.GetValue("Current_Protocol_Catalog", ""))
        If CurrentItem.Length > 0 Then
            listallsubkeys(sublist, "HKLM", "SYSTEM\CurrentControlSet\services\WinSock2\Parameters\" & CurrentItem, False)
        End If

        For Each lk In sublist
            ' An exception for one entry, such as a missing PackedCatalogItem leaving dat2
            ' Nothing, drops that entry without a row and moves on to the next.
            Try
                ' Need to dig to find the value of LibraryPath key in some of the following
                '   Catalog_Entries\<EntryNum>\PackedCatalogItem
                '   Protocol_Catalog9\Catalog_Entries\<EntryNum>\PackedCatalogItem
                '   Protocol_Catalog9\Catalog_Entries64\<EntryNum>\PackedCatalogItem
                '   NameSpace_Catalog5\Catalog_Entries\<EntryNum>\PackedCatalogItem
                '   NameSpace_Catalog5\Catalog_Entries64\<EntryNum>\PackedCatalogItem
                Dim libpath As String = ""
                regkey = My.Computer.Registry.LocalMachine.OpenSubKey(lk, False)
                Dim displayname As String = CStr(regkey.GetValue("DisplayString", ""))
                ' Entries with a DisplayString carry LibraryPath as its own value. Entries without
                ' one are named by ProtocolName, and their path must be pulled out of the
                ' PackedCatalogItem bytes.
                If displayname.Length > 0 Then
                    displayname = CStr(regkey.GetValue("DisplayString", ""))
                    ' A string like "@some.dll,-100" matches "@.*,-\d+" and is replaced by the
                    ' result of ResourceStringEnumeration.GetResourceString; plain text is kept as
                    ' is.
                    Dim match As Match = Regex.Match(displayname, "@.*,-\d+")
                    If match.Success Then
                        Dim rs As New ResourceStringEnumeration
                        displayname = rs.GetResourceString(displayname)
                    End If
                    libpath = CStr(regkey.GetValue("LibraryPath", ""))
                Else
                    displayname = CStr(regkey.GetValue("ProtocolName", ""))
                    Dim match As Match = Regex.Match(displayname, "@.*,-\d+")
                    If match.Success Then
                        Dim rs As New ResourceStringEnumeration
                        displayname = rs.GetResourceString(displayname)
                    End If

                    Dim dat2() As Byte = DirectCast(regkey.GetValue("PackedCatalogItem"), Byte())
                    For cnt = 0 To dat2.Length - 1
                        ' Each byte becomes two hex digits, e.g. 5 gives "5" padded to "05", and
                        ' HexToString's result for that pair is appended to libpath, so the whole
                        ' blob is walked byte by byte.
                        libpath &= HexToString(Hex(dat2(cnt)).PadLeft(2, "0"c))
                    Next
                    ' keep everything up to the last ".dll"
                    Dim match1 As Match = Regex.Match(libpath, "(.*\.dll)")
                    ' "." does not match a line break, so the match cannot run past one;
                    ' "ab.dllxx.dllzz" becomes "ab.dllxx.dll".
                    If match1.Success Then
                        libpath = match1.Groups(1).Value
                    End If
                End If

                ' numerous cases of non-upper case %windir% and %SystemRoot%
                libpath = Regex.Replace(libpath, "%systemroot%", Environ("windir"), RegexOptions.IgnoreCase)
                ' Both variables expand to the windir value, so "%SystemRoot%\system32\a.dll"
                ' becomes that directory followed by "\system32\a.dll".
                libpath = Regex.Replace(libpath, "%windir%", Environ("windir"), RegexOptions.IgnoreCase)
                dgv2.Rows.Add(My.Resources.drivers, displayname, libpath, "HKLM\" & lk)
                regkey.Close()
            Catch ex As Exception
            End Try
        Next

        ' Rows from both catalogs are merged into one list ordered by DisplayName in column 1.
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub

    '-----------------------------------------------
    Private Sub Button19_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button19.Click
        winsocklist()

        Dim btn As System.Windows.Forms.Button = TryCast(sender, System.Windows.Forms.Button)
        colorset(btn)
        Text = btn.Text
        ' The Winsock listing gets blank_menu rather than the registry menu used by the driver and
        ' startup listings.
        dgv2.ContextMenuStrip = blank_menu
    End Sub


End Class
