' Fills the dgv2 grid with a snapshot of machine, account, security policy, Explorer, Internet,
' desktop, paging, input language and network adapter settings, read from the registry and from
' framework APIs. The method first rebuilds the grid's columns and clears its rows. It then
' appends rows in a fixed order, each holding the current icon value `result`, a label and a text
' value. One RegistryKey variable, `key`, is reused from section to section and closed before each
' reopen. A setting that is absent adds no row; recognised codes become readable text, and any
' other code becomes "Unknown".
Option Strict Off
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Management
Imports System.Net.NetworkInformation
Imports System.IO
Imports Microsoft.Win32

Partial Public Class toolForm2
    Inherits Form

    ''' <summary>
    ''' Rebuilds the grid from scratch on each call, so calling it again replaces the earlier rows
    ''' instead of adding to them.
    ''' </summary>
    Private Sub systeminfo()
        ' Removes every column after index 0, one per pass, for at most 20 passes; the loop stops
        ' early once only the first column is left, so that column and its settings survive the
        ' rebuild.
        Dim ncount As Integer = 1
        Do
            If dgv2.Columns.Count = 1 Then
                Exit Do
            Else
                dgv2.Columns.RemoveAt(1)
            End If
            ncount += 1
        Loop While ncount <= 20
        ' The widths are percentages held as strings and are converted to numbers by the implicit
        ' conversion that Option Strict Off allows; each width lines up by index with the title in
        ' tdtitle.
        Me.tdwidth = New String() {"40", "60"}
        Me.tdtitle = New String() {"Type", "Value"}
        ' A length mismatch shows a message and leaves the grid with no new columns or rows,
        ' because every later step sits in the Else branch.
        If Not tdwidth.Length = tdtitle.Length Then
            MsgBox("error column")
        Else
            For c = 0 To tdwidth.Length - 1
                ' The new columns land after the kept column 0, so title c goes into grid column c
                ' + 1; that is why the width is set on Columns(c + 1) and not Columns(c).
                dgv2.Columns.Add(c, tdtitle(c))
                ' Width is a share of the form width less 66 pixels; for a form 866 wide, the
                ' columns get 800 / 100 * 40 = 320 and 800 / 100 * 60 = 480.
                dgv2.Columns(c + 1).Width = ((Me.Width - 66) / 100 * tdwidth(c))
            Next c
            ' Rows are cleared only after the columns are rebuilt, and every Rows.Add below then
            ' supplies three cells: icon, label and value.
            dgv2.Rows.Clear()

            ' `result` is reassigned at the start of each group, and each row added afterwards
            ' puts whatever it holds in the first cell until the next reassignment.
            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 12)
            Dim value As String = Nothing
            ' With Option Strict Off, the Object returned by GetValue is assigned straight to a
            ' String, and the Nothing default means the processor row is skipped when the value is
            ' absent.
            value = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\HARDWARE\DESCRIPTION\System\CentralProcessor\0", "ProcessorNameString", Nothing)
            If Not value Is Nothing Then dgv2.Rows.Add(result, " - Processor", value)
            ' Bytes are divided twice by 1024 to give megabytes; for example, 8589934592 bytes
            ' gives 8192 and displays as "8,192.00 MB".
            dgv2.Rows.Add(result, " - Physical Memory", Format((My.Computer.Info.TotalPhysicalMemory / 1024 / 1024), "###,###,##0.00 MB"))

            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 72)

            value = Nothing
            ' A failure to read the user name (or the computer name below) is swallowed, so that
            ' one row is left out and the rest of the listing still builds.
            Try
                value = SystemInformation.UserName
                dgv2.Rows.Add(result, " - User Name", value)
            Catch ex As Exception
            End Try

            value = Nothing
            Try
                value = SystemInformation.ComputerName
                dgv2.Rows.Add(result, " - Computer Name", value)
            Catch ex As Exception
            End Try

            ' Each yes/no policy below follows the same pattern: a missing value adds no row, and
            ' a present value maps "1" and "0" to text and any other value to "Unknown". A DWORD 1
            ' compares equal to "1" because the number is converted to a string on assignment.
            value = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\services\SharedAccess\Parameters\FirewallPolicy\StandardProfile", "EnableFirewall", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Windows Firewall (Home networks)", "Enabled")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - Windows Firewall (Home networks)", "Disabled")
                Else
                    dgv2.Rows.Add(result, " - Windows Firewall (Home networks)", "Unknown")
                End If
            End If

            value = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\services\SharedAccess\Parameters\FirewallPolicy\PublicProfile", "EnableFirewall", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Windows Firewall (Public networks)", "Enabled")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - Windows Firewall (Public networks)", "Disabled")
                Else
                    dgv2.Rows.Add(result, " - Windows Firewall (Public networks)", "Unknown")
                End If
            End If

            value = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\System", "EnableLUA", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - User Account Control (UAC) EnableLUA", "Enabled")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - User Account Control (UAC) EnableLUA", "Disabled")
                Else
                    dgv2.Rows.Add(result, " - User Account Control (UAC) EnableLUA", "Unknown")
                End If
            End If

            ' The UAC notify level depends on two values read together, ConsentPromptBehaviorAdmin
            ' and PromptOnSecureDesktop.
            Dim value2 As String
            value = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\System", "ConsentPromptBehaviorAdmin", Nothing)
            value2 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\System", "PromptOnSecureDesktop", Nothing)
            ' The row is added only when both values exist; if either one is missing, the whole
            ' notify-level row is skipped.
            If Not value Is Nothing And Not value2 Is Nothing Then
                ' Four (admin, secure desktop) pairs are recognised: (0,0), (5,1), (5,0) and
                ' (2,1). Any other pair, such as (5,2), shows "Unknown".
                If value = "0" And value2 = "0" Then
                    dgv2.Rows.Add(result, " - User Account Control (UAC) Notify Level", "Never Notify")
                ElseIf value = "5" And value2 = "1" Then
                    dgv2.Rows.Add(result, " - User Account Control (UAC) Notify Level", "Notify me only when programs try to make changes to my computer")
                ElseIf value = "5" And value2 = "0" Then
                    dgv2.Rows.Add(result, " - User Account Control (UAC) Notify Level", "Notify me only when programs try to make changes to my computer (do not dim my desktop)")
                ElseIf value = "2" And value2 = "1" Then
                    dgv2.Rows.Add(result, " - User Account Control (UAC) Notify Level", "Always Notify")
                Else
                    dgv2.Rows.Add(result, " - User Account Control (UAC) Notify Level", "Unknown")
                End If
            End If

            ' In this setting, "0" is shown as "Default" rather than "False".
            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\System", "DisableTaskMgr", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Disable TaskManager", "True")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - Disable TaskManager", "Default")
                Else
                    dgv2.Rows.Add(result, " - Disable TaskManager", "Unknown")
                End If
            End If

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "DisallowRun", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Don't run specified Windows applications", "True")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - Don't run specified Windows applications", "False")
                Else
                    dgv2.Rows.Add(result, " - Don't run specified Windows applications", "Unknown")
                End If
            End If

            ' This must stay directly after the DisallowRun row is added, because it appends to
            ' whichever row is currently last in the grid; without that row it appends nothing.
            Dim key As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\DisallowRun", False)
            ' The check on `value` ties this step to the DisallowRun row above, because that row
            ' is added only when `value` was not Nothing.
            If Not key Is Nothing And Not value Is Nothing Then
                Dim list As List(Of String) = New List(Of String)
                ' Every value under the DisallowRun subkey is read, whatever its name, and each
                ' one with non-empty data is collected.
                For Each keyname In key.GetValueNames
                    value = key.GetValue(keyname)
                    If Not value Is Nothing And Not value.Length <= 0 Then
                        list.Add(value)
                    End If
                Next
                If list.Count > 0 Then
                    ' Appends the collected entries in parentheses to the value cell of the last
                    ' row; for example, "True" becomes "True (a.exe , b.exe)".
                    dgv2.Rows(dgv2.Rows.Count - 1).Cells(2).Value = dgv2.Rows(dgv2.Rows.Count - 1).Cells(2).Value & " (" & String.Join(" , ", list.ToArray) & ")"
                End If
            End If

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\System", "DisableRegistryTools", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Use the Windows registry editor", "Disabled")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - Use the Windows registry editor", "Enabled")
                Else
                    dgv2.Rows.Add(result, " - Use the Windows registry editor", "Unknown")
                End If
            End If

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Policies\Microsoft\Internet Explorer\Restrictions", "NoExtensionManagement", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Restrict users from enabling or disabling IE add-ons (HKCU)", "Yes")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - Restrict users from enabling or disabling IE add-ons (HKCU)", "No")
                Else
                    dgv2.Rows.Add(result, " - Restrict users from enabling or disabling IE add-ons (HKCU)", "Unknown")
                End If
            End If

            ' The same restriction is reported separately for the per-user hive and the machine
            ' hive, so both rows can appear with different values.
            value = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Policies\Microsoft\Internet Explorer\Restrictions", "NoExtensionManagement", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Restrict users from enabling or disabling IE add-ons (HKLM)", "Yes")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - Restrict users from enabling or disabling IE add-ons (HKLM)", "No")
                Else
                    dgv2.Rows.Add(result, " - Restrict users from enabling or disabling IE add-ons (HKLM)", "Unknown")
                End If
            End If

            value = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control", "WaitToKillServiceTimeout", Nothing)
            ' The stored number is shown as it is, with "ms" appended; for example, 5000 becomes
            ' "5000ms".
            If Not value Is Nothing Then dgv2.Rows.Add(result, " - Wait To Kill Service Timeout", value & "ms")

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced", "ShowSuperHidden", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Hide protected operating system files", "Show")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - Hide protected operating system files", "Don't show")
                Else
                    dgv2.Rows.Add(result, " - Hide protected operating system files", "Unknown")
                End If
            End If

            ' This setting uses "1" for Show and "2" for Don't show, not 1/0, so "0" falls into
            ' "Unknown".
            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced", "Hidden", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Hidden files and folders", "Show")
                ElseIf value = "2" Then
                    dgv2.Rows.Add(result, " - Hidden files and folders", "Don't show")
                Else
                    dgv2.Rows.Add(result, " - Hidden files and folders", "Unknown")
                End If
            End If

            ' The mapping is reversed here, because HideFileExt = "0" means extensions are shown.
            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced", "HideFileExt", Nothing)
            If Not value Is Nothing Then
                If value = "0" Then
                    dgv2.Rows.Add(result, " - Hide extensions for known file types", "Show")
                ElseIf value = "1" Then
                    dgv2.Rows.Add(result, " - Hide extensions for known file types", "Don't show")
                Else
                    dgv2.Rows.Add(result, " - Hide extensions for known file types", "Unknown")
                End If
            End If

            value = Nothing
            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 220)

            ' Closes the DisallowRun key before `key` is reused; the same close-then-reopen step
            ' comes before every later reassignment, so no handle is left open.
            If Not key Is Nothing Then key.Close()
            key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Internet Settings\Connections", False)
            If Not key Is Nothing Then
                ' DefaultConnectionSettings is binary; when it is not a byte array, or is absent,
                ' none of the three proxy rows are added.
                Dim connectionSettings() As Byte = key.GetValue("DefaultConnectionSettings")
                If Not connectionSettings Is Nothing Then
                    ' Hex gives uppercase digits with no leading zero. The branches treat byte 8
                    ' as flags: 8 sets auto-detect, 4 sets the configuration script, 2 sets the
                    ' proxy, and 1 is part of every recognised value. For example, "D" = 8 + 4 + 1
                    ' gives True, True, False. Any other byte value turns all three rows into
                    ' "Unknown".
                    If Hex(connectionSettings(8)) = "1" Then
                        dgv2.Rows.Add(result, " - Automatically detect settings", "False")
                        dgv2.Rows.Add(result, " - Use automatic configuration script", "False")
                        dgv2.Rows.Add(result, " - Use a proxy server for your LAN", "False")
                    ElseIf Hex(connectionSettings(8)) = "9" Then
                        dgv2.Rows.Add(result, " - Automatically detect settings", "True")
                        dgv2.Rows.Add(result, " - Use automatic configuration script", "False")
                        dgv2.Rows.Add(result, " - Use a proxy server for your LAN", "False")
                    ElseIf Hex(connectionSettings(8)) = "3" Then
                        dgv2.Rows.Add(result, " - Automatically detect settings", "False")
                        dgv2.Rows.Add(result, " - Use automatic configuration script", "False")
                        dgv2.Rows.Add(result, " - Use a proxy server for your LAN", "True")
                    ElseIf Hex(connectionSettings(8)) = "B" Then
                        dgv2.Rows.Add(result, " - Automatically detect settings", "True")
                        dgv2.Rows.Add(result, " - Use automatic configuration script", "False")
                        dgv2.Rows.Add(result, " - Use a proxy server for your LAN", "True")
                    ElseIf Hex(connectionSettings(8)) = "5" Then
                        dgv2.Rows.Add(result, " - Automatically detect settings", "False")
                        dgv2.Rows.Add(result, " - Use automatic configuration script", "True")
                        dgv2.Rows.Add(result, " - Use a proxy server for your LAN", "False")
                    ElseIf Hex(connectionSettings(8)) = "D" Then
                        dgv2.Rows.Add(result, " - Automatically detect settings", "True")
                        dgv2.Rows.Add(result, " - Use automatic configuration script", "True")
                        dgv2.Rows.Add(result, " - Use a proxy server for your LAN", "False")
                    ElseIf Hex(connectionSettings(8)) = "7" Then
                        dgv2.Rows.Add(result, " - Automatically detect settings", "False")
                        dgv2.Rows.Add(result, " - Use automatic configuration script", "True")
                        dgv2.Rows.Add(result, " - Use a proxy server for your LAN", "True")
                    ElseIf Hex(connectionSettings(8)) = "F" Then
                        dgv2.Rows.Add(result, " - Automatically detect settings", "True")
                        dgv2.Rows.Add(result, " - Use automatic configuration script", "True")
                        dgv2.Rows.Add(result, " - Use a proxy server for your LAN", "True")
                    Else
                        dgv2.Rows.Add(result, " - Automatically detect settings", "Unknown")
                        dgv2.Rows.Add(result, " - Use automatic configuration script", "Unknown")
                        dgv2.Rows.Add(result, " - Use a proxy server for your LAN", "Unknown")
                    End If
                End If
            End If

            If Not key Is Nothing Then key.Close()
            key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\Main", False)
            If Not key Is Nothing Then
                ' Secondary Start Pages is read as an array, and each entry becomes its own row,
                ' so there can be zero or many rows.
                Dim startPages() As Object = key.GetValue("Secondary Start Pages")
                If Not startPages Is Nothing Then
                    For Each startPage In startPages
                        Dim startPageUrl As String = startPage
                        dgv2.Rows.Add(result, " - Secondary Start Pages", startPageUrl)
                    Next
                End If
            End If

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Internet Settings", "AutoConfigURL", Nothing)
            If Not value Is Nothing Then dgv2.Rows.Add(result, " - Auto Configuration Script URL", value)

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Internet Settings", "ProxyServer", Nothing)
            If Not value Is Nothing Then dgv2.Rows.Add(result, " - ProxyServer", value)

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\PhishingFilter", "EnabledV8", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - SmartScreen Filter (IE 8)", "Enabled")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - SmartScreen Filter (IE 8)", "Disabled")
                Else
                    dgv2.Rows.Add(result, " - SmartScreen Filter (IE 8)", "Unknown")
                End If
            End If

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\PhishingFilter", "EnabledV9", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - SmartScreen Filter (IE 9 or Higher)", "Enabled")
                ElseIf value = "0" Then
                    dgv2.Rows.Add(result, " - SmartScreen Filter (IE 9 or Higher)", "Disabled")
                Else
                    dgv2.Rows.Add(result, " - SmartScreen Filter (IE 9 or Higher)", "Unknown")
                End If
            End If

            ' Unlike the other yes/no settings, any value other than "1" shows "No", so this row
            ' never shows "Unknown".
            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Ext", "IgnoreFrameApprovalCheck", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Ignore Add-on Notifications (HKCU)", "Yes")
                Else
                    dgv2.Rows.Add(result, " - Ignore Add-on Notifications (HKCU)", "No")
                End If
            End If

            value = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Ext", "IgnoreFrameApprovalCheck", Nothing)
            If Not value Is Nothing Then
                If value = "1" Then
                    dgv2.Rows.Add(result, " - Ignore Add-on Notifications (HKLM)", "Yes")
                Else
                    dgv2.Rows.Add(result, " - Ignore Add-on Notifications (HKLM)", "No")
                End If
            End If

            ' PopupMgr can hold a number or a word, so "1" and "yes" both count as enabled, and
            ' "0" and "no" both count as disabled.
            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\New Windows", "PopupMgr", Nothing)
            If Not value Is Nothing Then
                ' The comparisons are case-sensitive under the default Option Compare Binary, so
                ' "Yes" would show as "Unknown".
                If value = "1" Or value = "yes" Then
                    dgv2.Rows.Add(result, " - Pop-up Blocker", "Enabled")
                ElseIf value = "0" Or value = "no" Then
                    dgv2.Rows.Add(result, " - Pop-up Blocker", "Disabled")
                Else
                    dgv2.Rows.Add(result, " - Pop-up Blocker", "Unknown")
                End If
            End If

            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 21)

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\Desktop\General", "Wallpaper", Nothing)
            If Not value Is Nothing Then
                dgv2.Rows.Add(result, " - Wallpaper", value)
            End If

            value = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Control Panel\Desktop", "SCRNSAVE.EXE", Nothing)
            If Not value Is Nothing Then
                ' A path that exists on disk is passed through GetLongPath before it is shown; a
                ' path that doesn't exist is shown as stored.
                If System.IO.File.Exists(value) Then
                    dgv2.Rows.Add(result, " - Screen saver", GetLongPath(value))
                Else
                    dgv2.Rows.Add(result, " - Screen saver", value)
                End If
            End If

            value = Nothing
            If Not key Is Nothing Then key.Close()
            key = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Session Manager\Memory Management", False)
            If Not key Is Nothing Then
                ' PagingFiles is enumerated as a collection, with one row for each entry.
                Dim pagingFiles As Object = key.GetValue("PagingFiles")
                If Not pagingFiles Is Nothing Then
                    For Each pagingEntry In pagingFiles
                        Dim pagingPath As String = pagingEntry
                        ' Only the exact entry "?:\pagefile.sys" is reported as automatic sizing;
                        ' any other entry is shown as its raw string of path and sizes.
                        If pagingPath = "?:\pagefile.sys" Then
                            dgv2.Rows.Add(result, " - Paging File (Automatically Manage Paging File Size)", "True")
                        Else
                            dgv2.Rows.Add(result, " - Paging File (File Path / Initial size / Maximum size)", pagingPath)
                        End If
                    Next
                End If
            End If

            value = Nothing
            result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 133)

            'Keyboard layouts
            For Each layout As InputLanguage In InputLanguage.InstalledInputLanguages
                ' Adds one row for each installed input language, shown by its culture's English
                ' name.
                dgv2.Rows.Add(result, " - Installed Input Languages", layout.Culture.EnglishName)
            Next layout

            'nics
            Dim image As Bitmap = My.Resources.drivers
            ' Each adapter's TCP/IP settings are looked up under this path, using the adapter's Id
            ' as the subkey name.
            Dim strRegPath As String = "SYSTEM\CurrentControlSet\services\Tcpip\Parameters\Interfaces"
            Dim nics() As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces()

            ' Adapter rows use the drivers bitmap rather than `result` as their icon.
            For Each nic As NetworkInterface In nics

                Dim nicGUID, nicdesc As String
                nicdesc = ""
                nicGUID = nic.Id
                nicdesc = nic.Description

                ' Loopback adapters, and adapters with an empty description, are skipped and get
                ' no row.
                If nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                    If nicdesc.Length > 0 Then
                        If Not key Is Nothing Then key.Close()
                        ' The key is opened only to confirm that the adapter has a settings
                        ' subkey, and an adapter without one gets no row; the values themselves
                        ' are read by path through rvkvalue_hklm.
                        key = My.Computer.Registry.LocalMachine.OpenSubKey(strRegPath & "\" & nicGUID, False)
                        If Not key Is Nothing Then
                            Dim ipaddress As String = rvkvalue_hklm(strRegPath & "\" & nicGUID, "IPAddress")
                            Dim subnetmask As String = rvkvalue_hklm(strRegPath & "\" & nicGUID, "subnetmask")
                            Dim gateway As String = rvkvalue_hklm(strRegPath & "\" & nicGUID, "DefaultGateway")
                            Dim nameserver As String = rvkvalue_hklm(strRegPath & "\" & nicGUID, "NameServer")

                            ' The four settings are joined into one cell with " .. ", in the order
                            ' address, mask, gateway, name server.
                            dgv2.Rows.Add(image, "NIC # " & nicdesc, ipaddress & " .. " & subnetmask & " .. " & gateway & " .. " & nameserver)
                        End If
                    End If
                End If
            Next nic
            ' Closes whichever key was opened last, because the adapter loop leaves its final key
            ' open.
            If Not key Is Nothing Then key.Close()

            ' Clearing the selection means no row shows as selected after the grid is refilled.
            dgv2.ClearSelection()
        End If
    End Sub
End Class
