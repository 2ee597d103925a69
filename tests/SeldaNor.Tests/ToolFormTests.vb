Imports System.IO
Imports SeldaNor

''' <summary>
''' The Extension Tools window (toolForm2) as the program builds it: its category buttons, search
''' box and Remove from Registry, on a seeded registry.
''' </summary>
Public Class ToolFormTests

    ''' <summary>
    ''' Kept without a hive prefix so it works both after "HKCU\" when seeding and directly with
    ''' Registry.CurrentUser.OpenSubKey, which takes a path under that hive.
    ''' </summary>
    Const Uninstall As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall"
    ''' <summary>
    ''' Carries the five-character "HKCU\" prefix, which is why the Remove test opens it with
    ''' Allow.Substring(5).
    ''' </summary>
    Const Allow As String = "HKCU\Software\Microsoft\Internet Explorer\New Windows\Allow"

    ''' <summary>Seeds what each list reads, then shows the window (its Load lists Uninstall).</summary>
    Private Shared Function Shown() As toolForm2
        TestHost.Fresh()
        ' Alpha has both a DisplayName and an UninstallString, so its row shows the uninstaller
        ' path; "hidden" below has no DisplayName and gives no row.
        Seed("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\alpha", "DisplayName", "Alpha App")
        Seed("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\alpha", "UninstallString", "C:\apps\alpha\uninst.exe")
        Seed("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\hidden", "UninstallString", "C:\apps\hidden.exe")
        ' Beta has no UninstallString, so its row shows "N.A".
        Seed("HKCU\" & Uninstall & "\beta", "DisplayName", "Beta App")
        ' The nested key lets the Remove test check that the backup and the delete cover subkeys
        ' too.
        Seed("HKCU\" & Uninstall & "\beta\sub", "Note", "kept with beta")
        ' R1's Name gives the row "Fw App" and its App gives the path, while the rule's value name
        ' {R1} ends the row.
        Seed("HKLM\SYSTEM\CurrentControlSet\services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", "{R1}", "v2.10|Action=Allow|App=C:\apps\fw.exe|Name=Fw App|")
        ' R2's Name begins with "@", so Button04 lists one rule, not two.
        Seed("HKLM\SYSTEM\CurrentControlSet\services\SharedAccess\Parameters\FirewallPolicy\FirewallRules", "{R2}", "v2.10|App=C:\apps\sys.exe|Name=@fw.dll,-1|")
        ' The startupreg subkey name "starter" becomes the row's first cell, and its command
        ' becomes the second.
        Seed("HKLM\SOFTWARE\Microsoft\Shared Tools\MSConfig\startupreg\starter", "command", "C:\apps\starter.exe /s")
        Seed("HKCR\CLSID\{t1}", "", "Bar Toolbar")
        ' Only {t1} has an InprocServer32 default, so {t1} shows the dll and {t2} shows "N.A";
        ' both carry the same category subkey.
        Seed("HKCR\CLSID\{t1}\InprocServer32", "", "C:\apps\bar.dll")
        Seed("HKCR\CLSID\{t1}\Implemented Categories\{00021492-0000-0000-C000-000000000046}", "", "")
        Seed("HKCR\CLSID\{t2}", "", "No Path Bar")
        Seed("HKCR\CLSID\{t2}\Implemented Categories\{00021492-0000-0000-C000-000000000046}", "", "")
        Seed("HKCR\CLSID\{a1}", "", "Ax Control")
        ' The CODEBASE URL becomes the ActiveX row's second cell, and the row names the
        ' Distribution Units key rather than the CLSID.
        Seed("HKLM\SOFTWARE\Microsoft\Code Store Database\Distribution Units\{a1}\DownloadInformation", "CODEBASE", "http://ax.example/ax.cab")
        ' A two-byte binary value, later expected as hex:00,01 in the .reg backup.
        Seed(Allow, "popup.example", New Byte() {0, 1})
        ' An integer value that stays after popup.example is removed.
        Seed(Allow, "other.example", 7)
        ' Zone 2 is shown as "Trust" in the zone.example row.
        Seed("HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\zone.example\www", "http", 2)
        ' A top-level key is listed before a nested one: the intranet zone (1) follows a trusted one.
        Seed("HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\trusted.example", "http", 2)
        Seed("HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\intranet.example\www", "http", 1)
        Seed("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Desktop\NameSpace\{n1}", "", "My Namespace")
        Seed("HKLM\HARDWARE\DESCRIPTION\System\CentralProcessor\0", "ProcessorNameString", "Test CPU 3000")
        ' The single hosts line is listed whole as Button02's row.
        File.WriteAllText(Path.Combine(Drive, "Windows", "System32", "drivers", "etc", "hosts"), "127.0.0.1 blocked.example" & vbCrLf)
        Dim t As New toolForm2
        ' Show runs Load, so the Uninstall list is already filled before any button is clicked.
        t.Show()
        Return t
    End Function

    ''' <summary>Each row's text cells joined by "|".</summary>
    Private Shared Function Rows(ByVal t As toolForm2) As List(Of String)
        ' Column 0 is skipped, and a Nothing cell joins as empty; the row added as (Nothing,
        ' "root", "", "HKCU") reads "root||HKCU".
        Return t.dgv2.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", Enumerable.Range(1, t.dgv2.ColumnCount - 1).Select(Function(c) CStr(r.Cells(c).Value)))).ToList
    End Function

    ''' <summary>
    ''' Each case gives a button name and one row that must appear after clicking it.
    ''' </summary>
    <Theory>
    <InlineData("Button01", "Alpha App|C:\apps\alpha\uninst.exe|HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\alpha")>
    <InlineData("Button01", "Beta App|N.A|HKCU\Software\Microsoft\Windows\CurrentVersion\Uninstall\beta")>
    <InlineData("Button02", "127.0.0.1 blocked.example")>
    <InlineData("Button04", "Fw App|C:\apps\fw.exe|HKLM\SYSTEM\CurrentControlSet\services\SharedAccess\Parameters\FirewallPolicy\FirewallRules||{R1}")>
    <InlineData("Button05", "starter|C:\apps\starter.exe /s|HKLM\SOFTWARE\Microsoft\Shared Tools\MSConfig\startupreg\starter")>
    <InlineData("Button06", "Bar Toolbar|C:\apps\bar.dll|HKCR\CLSID\{t1}")>
    <InlineData("Button06", "No Path Bar|N.A|HKCR\CLSID\{t2}")>
    <InlineData("Button09", "Ax Control|http://ax.example/ax.cab|HKLM\SOFTWARE\Microsoft\Code Store Database\Distribution Units\{a1}")>
    <InlineData("Button10", "popup.example|HKCU\Software\Microsoft\Internet Explorer\New Windows\Allow||popup.example")>
    <InlineData("Button11", "zone.example|www|Trust|HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\zone.example\www")>
    <InlineData("Button11", "intranet.example|www||HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\intranet.example\www")>
    <InlineData("Button12", "{n1}|My Namespace|HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Desktop\NameSpace\{n1}")>
    <InlineData("Button21", " - Processor|Test CPU 3000")>
    Public Sub Each_button_fills_its_list_from_what_it_reads_and_marks_itself(ByVal button As String, ByVal row As String)
        Dim t As toolForm2 = Shown()
        ' Button10 is clicked first, so every button under test is clicked while another list is
        ' shown, and Button01's rows come from its own click, not from Load.
        t.Button10.PerformClick()
        ' The string indexer finds the control by name.
        Dim b As Button = CType(t.FlowLayoutPanel1.Controls(button), Button)
        b.PerformClick()
        Assert.Contains(row, Rows(t))
        ' The clicked button turns LightCyan, and its caption becomes the window title.
        Assert.Equal(Color.LightCyan, b.BackColor)
        Assert.Equal(b.Text, t.Text)
        t.Dispose()
    End Sub

    <Fact>
    Public Sub Lists_leave_out_what_they_cannot_name()
        Dim t As toolForm2 = Shown()
        ' No click is made here, so these are the rows Load lists.
        Assert.Equal(2, t.dgv2.Rows.Count) ' Uninstall: the key with no DisplayName is hidden
        t.Button04.PerformClick()
        Assert.Equal(1, t.dgv2.Rows.Count) ' Firewall: a "@" resource name is not listed
        t.Dispose()
    End Sub

    <Fact>
    Public Sub Search_marks_matching_rows_greys_on_no_match_and_Enter_clears_it()
        Dim t As toolForm2 = Shown()
        ' Setting Text runs the search at once; "APP" matches "Alpha App" and "Beta App" despite
        ' the case.
        t.TextBox1.Text = "APP"
        Assert.Equal({Color.Violet, Color.Violet}, t.dgv2.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Style.BackColor))
        Assert.Equal(Color.White, t.TextBox1.BackColor)
        t.TextBox1.Text = "alpha\uninst"
        Assert.Equal({Color.Violet, Color.White}, t.dgv2.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Style.BackColor))
        t.TextBox1.Text = "nowhere"
        Assert.Equal(Color.Gainsboro, t.TextBox1.BackColor)
        ' Passing ChrW(13), the Enter key, to the KeyPress handler empties the box.
        Run(t, "TextBox1_KeyPress", t.TextBox1, New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("", t.TextBox1.Text)
        t.Dispose()
    End Sub

    <Fact>
    Public Sub Remove_deletes_the_value_or_key_the_row_names_after_a_reg_backup_and_never_a_hive_root()
        Dim t As toolForm2 = Shown()
        Dim backup As String = Path.Combine(Application.StartupPath, "Backup")
        ' Old backups are removed so that each .Single below finds only the file written by one
        ' removal.
        For Each f As String In Directory.GetFiles(backup, "*.reg")
            File.Delete(f)
        Next

        t.Button10.PerformClick()
        ' A value row removes just that value from the Allow key and drops the row from the list.
        Run(t, "removeregistry", Rows(t).IndexOf("popup.example|" & Allow & "||popup.example"))
        Dim allowKey As RegistryKey = Registry.CurrentUser.OpenSubKey(Allow.Substring(5))
        Assert.Equal({"other.example"}, allowKey.GetValueNames())
        Assert.Equal({"other.example|" & Allow & "||other.example"}, Rows(t))
        Dim reg As String = File.ReadAllText(Directory.GetFiles(backup, "*.reg").Single)
        ' Carriage returns are stripped so the check holds whatever line ending the file uses.
        Assert.Equal("Windows Registry Editor Version 5.00" & vbLf & vbLf & "[HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\New Windows\Allow]" & vbLf & """popup.example""=hex:00,01" & vbLf & vbLf, reg.Replace(vbCr, ""))
        File.Delete(Directory.GetFiles(backup, "*.reg").Single)

        t.Button01.PerformClick()
        ' A row naming a key removes the whole key, sub included.
        Run(t, "removeregistry", Rows(t).IndexOf("Beta App|N.A|HKCU\" & Uninstall & "\beta"))
        Assert.Null(Registry.CurrentUser.OpenSubKey(Uninstall & "\beta"))
        ' Only the Alpha row remains.
        Assert.Equal(1, t.dgv2.Rows.Count)
        reg = File.ReadAllText(Directory.GetFiles(backup, "*.reg").Single)
        ' Both the key and its subkey are written to the backup before the delete.
        Assert.Contains("[HKEY_CURRENT_USER\" & Uninstall & "\beta]" & vbCrLf & """DisplayName""=""Beta App""", reg)
        Assert.Contains("[HKEY_CURRENT_USER\" & Uninstall & "\beta\sub]" & vbCrLf & """Note""=""kept with beta""", reg)
        File.Delete(Directory.GetFiles(backup, "*.reg").Single)

        ' A row naming only the hive root is added as index 1, after Alpha.
        t.dgv2.Rows.Add(Nothing, "root", "", "HKCU")
        Run(t, "removeregistry", 1)
        ' The row stays, the hive keeps its keys, and no backup file is written.
        Assert.Equal(2, t.dgv2.Rows.Count)
        Assert.NotNull(Registry.CurrentUser.OpenSubKey(Uninstall))
        Assert.Empty(Directory.GetFiles(backup, "*.reg"))
        t.Dispose()
    End Sub

    <Fact>
    Public Sub Send_To_lists_the_files_of_the_users_SendTo_folder_but_desktop_ini()
        Dim t As toolForm2 = Shown()
        Dim folder As String = Path.Combine(Environ("APPDATA"), "Microsoft", "Windows", "SendTo")
        Directory.CreateDirectory(folder)
        ' The .lnk is plain text, not a real shortcut.
        File.WriteAllText(Path.Combine(folder, "Mail.lnk"), "TargetPath=C:\mail.exe")
        File.WriteAllText(Path.Combine(folder, "desktop.ini"), "")
        t.Button14.PerformClick()
        ' The last path part of the joined row must be Mail.lnk, and desktop.ini gives no row.
        Assert.Equal({"Mail.lnk"}, Rows(t).Select(Function(r) Path.GetFileName(r.Replace("\", "/"))))
        ' Drawing the grid runs the cell painting for the row's icon, and the test passes as long
        ' as this does not throw.
        t.dgv2.DrawToBitmap(New Bitmap(t.dgv2.Width, t.dgv2.Height), t.dgv2.ClientRectangle) ' paints the row's icon
        t.Dispose()
    End Sub

End Class
