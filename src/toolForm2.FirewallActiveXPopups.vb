' Fills the shared grid dgv2 with one of three registry-derived lists: firewall-allowed programs,
' downloaded ActiveX distribution units, and Internet Explorer sites allowed to open pop-ups. It
' also opens the hosts files in Notepad. Each list routine trims dgv2 back to its first column,
' rebuilds the remaining columns from the shared tdwidth and tdtitle arrays, clears the rows, then
' adds one row per registry entry. Each row starts with an icon, and its last cell holds the
' registry key path, joined by "||" to a value name where one applies. The list is then sorted by
' the first text column. Each button handler builds its list first, then calls colorset, copies
' the button caption into the form title and attaches reg_menu as the grid's context menu.
Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports System.IO

Partial Public Class toolForm2
    Inherits System.Windows.Forms.Form

#Region "Firewall Rules"
    Private Sub FirewallRules()
        ' Column 0 is kept, and index 1 is removed until only it remains; at most 20 extra columns
        ' are dropped.
        For i As Integer = 1 To 20
            If dgv2.Columns.Count = 1 Then Exit For
            dgv2.Columns.RemoveAt(1)
        Next
        tdwidth = New String() {"30", "50", "20"}
        tdtitle = New String() {"DisplayName", "FilePath", "RegistryKey||Value"}
        ' Both arrays must have the same length, because each width is paired with the title at
        ' the same index.
        If Not tdwidth.Length = tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If
        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString())
            ' Columns(i + 1) skips the kept column 0. The width is a percentage of the form width
            ' less 66, e.g. a form 866 wide gives (800 / 100) * 30 = 240 for the first column.
            dgv2.Columns(i + 1).Width = (Me.Width - 66) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()
        Dim key As Microsoft.Win32.RegistryKey
        key = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", False)
        Dim matchApp As System.Text.RegularExpressions.Match
        Dim matchname As System.Text.RegularExpressions.Match
        Dim displayName As String
        Dim appPath As String
        Dim ruleName As String
        Dim rvalue As String
        If Not key Is Nothing Then
            Dim rvalues As String() = key.GetValueNames()
            For i As Integer = 0 To rvalues.Length - 1
                ruleName = rvalues(i)
                rvalue = key.GetValue(ruleName)
                ' Captures the text between "|App=" and the next "|", e.g.
                ' "|Action=Allow|App=C:\a.exe|Name=A|" gives "C:\a.exe". A field with no closing
                ' "|" does not match.
                matchApp = System.Text.RegularExpressions.Regex.Match(rvalue, "\|App=(?<s1>[^\|]+)\|")
                matchname = System.Text.RegularExpressions.Regex.Match(rvalue, "\|Name=(?<s2>[^\|]+)\|")
                ' Only rules that have both an App field and a Name field get a row.
                If matchApp.Success And matchname.Success Then
                    appPath = matchApp.Result("${s1}")
                    displayName = matchname.Result("${s2}")
                    ' Display names starting with "@" are skipped, so those rules are never
                    ' listed.
                    If Not Strings.Left(displayName, 1) = "@" Then
                        ' Files that exist show their own associated icon; missing paths get the
                        ' icon from iconnull().
                        If File.Exists(appPath) Then
                            result = Icon.ExtractAssociatedIcon(appPath)
                        Else
                            result = CType(iconnull(), Icon)
                        End If
                        dgv2.Rows.Add(result, displayName, appPath, "HKLM\SYSTEM\CurrentControlSet\services\SharedAccess\Parameters\FirewallPolicy\FirewallRules||" & ruleName)
                    End If
                End If
            Next
        End If

        ' In this key each value name is a program path and its data goes in the FilePath column,
        ' so no parsing is done here.
        key = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List", False)
        If Not key Is Nothing Then
            Dim rvalues As String() = key.GetValueNames()
            For i As Integer = 0 To rvalues.Length - 1
                ruleName = rvalues(i)
                rvalue = key.GetValue(ruleName)
                If File.Exists(ruleName) Then
                    result = Icon.ExtractAssociatedIcon(ruleName)
                Else
                    result = CType(iconnull(), Icon)
                End If
                dgv2.Rows.Add(result, ruleName, rvalue, "HKLM\SYSTEM\CurrentControlSet\Services\SharedAccess\Parameters\FirewallPolicy\StandardProfile\AuthorizedApplications\List||" & ruleName)
            Next
        End If
        ' Column 1 is the first added column (DisplayName), so rows from both keys end up
        ' interleaved in name order.
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub
    Private Sub Button04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button04.Click
        Call FirewallRules()
        Dim bbutton As Button = TryCast(sender, Button)
        Call colorset(bbutton)
        Me.Text = bbutton.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub
#End Region

    Private Sub OpenWithNotepadToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenWithNotepadToolStripMenuItem.Click
        ' The hosts and hosts.ics files are checked separately, and each one that exists opens in
        ' its own Notepad window. A Shell failure is ignored, so the handler never raises.
        If File.Exists(Environ("WINDIR") & "\system32\drivers\etc\hosts") Then
            Try
                Call Shell("notepad.exe """ & Environ("WINDIR") & "\system32\drivers\etc\hosts""")
            Catch ex As Exception

            End Try
        End If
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
            ' One icon is extracted here and reused for every row. If extraction throws, the
            ' iconnull() icon is used instead.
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
            ' Each subkey name is used as a CLSID. Units with no matching key under CLSID in
            ' HKEY_CLASSES_ROOT are skipped without a row.
            For I As Integer = 0 To subNames.Length - 1
                subname = subNames(I)
                Dim clsidKey As Microsoft.Win32.RegistryKey
                clsidKey = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID\" & subname, False)
                If Not clsidKey Is Nothing Then
                    Try
                        ' The CLSID key's default value gives the display name, or an empty string
                        ' when that value is absent.
                        activex = clsidKey.GetValue("", "")
                        Dim downloadKey As Microsoft.Win32.RegistryKey
                        downloadKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Code Store Database\Distribution Units\" & subname & "\DownloadInformation", False)
                        If Not downloadKey Is Nothing Then
                            ' CODEBASE is read as the URL and shows "N.A" when that value is
                            ' missing. It is blank when the DownloadInformation key itself is
                            ' missing.
                            url = downloadKey.GetValue("CODEBASE", "N.A")
                        Else
                            url = ""
                        End If
                        dgv2.Rows.Add(result, activex, url, "HKLM\SOFTWARE\Microsoft\Code Store Database\Distribution Units\" & subname)
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If

        ' Resets the working variables before the same scan runs over the Wow6432Node view of both
        ' the distribution units and CLSID keys.
        subname = ""
        url = ""
        activex = ""
        tkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Code Store Database\Distribution Units", False)
        If Not tkey Is Nothing Then
            Dim subNames() As String = tkey.GetSubKeyNames
            For I As Integer = 0 To subNames.Length - 1
                subname = subNames(I)
                Dim clsidKey As Microsoft.Win32.RegistryKey
                clsidKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & subname, False)
                If Not clsidKey Is Nothing Then
                    Try
                        activex = clsidKey.GetValue("", "")
                        Dim downloadKey As Microsoft.Win32.RegistryKey
                        downloadKey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Code Store Database\Distribution Units\" & subname & "\DownloadInformation", False)
                        If Not downloadKey Is Nothing Then
                            url = downloadKey.GetValue("CODEBASE", "N.A")
                        Else
                            url = ""
                        End If
                        ' The key path recorded here names the Wow6432Node branch, so each row
                        ' points back to the key it came from.
                        dgv2.Rows.Add(result, activex, url, "HKLM\SOFTWARE\Wow6432Node\Microsoft\Code Store Database\Distribution Units\" & subname)
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub
    Private Sub Button09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button09.Click
        Call activexlist()
        Dim bbutton As Button = TryCast(sender, Button)
        Call colorset(bbutton)
        Me.Text = bbutton.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub
#End Region

    ''' <summary>
    ''' Lists the value names under the current user's Internet Explorer New Windows\Allow key as
    ''' site entries, each with the same icon.
    ''' </summary>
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
            ' Like the ActiveX list, one shell32.dll icon is shared by all rows, with iconnull()
            ' as the fallback.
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
                ' A value name of zero length is the key's default value, so it is skipped rather
                ' than shown as an empty site.
                If rvalue.Length > 0 Then dgv2.Rows.Add(result, rvalue, "HKCU\Software\Microsoft\Internet Explorer\New Windows\Allow||" & rvalue)
            Next
        End If
        ' With only two text columns here, this sorts by the Url column.
        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub
    ''' <summary>
    ''' The list is rebuilt before the title and context menu change. TryCast gives Nothing for a
    ''' sender that is not a Button.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click
        Call allowpopuplist()
        Dim bbutton As Button = TryCast(sender, Button)
        Call colorset(bbutton)
        Me.Text = bbutton.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub
End Class
