Imports SeldaNor

Public Class ScanTests

    <Fact>
    Public Sub Scan_lists_seeded_startup_entries_with_section_checkboxes()
        TestHost.Fresh()
        ' The arguments stay part of the entry; the path cell must show the full command line,
        ' "/min" included.
        Seed("HKCU\Software\Microsoft\Windows\CurrentVersion\Run", "userapp", "C:\apps\userapp.exe /min")
        Seed("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce", "once", "C:\apps\once.exe")
        ' The BHO key is named by a CLSID and has an empty default value; the InprocServer32
        ' seeded next gives that CLSID a DLL.
        Seed("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Browser Helper Objects\{11111111-2222-3333-4444-555555555555}", "", "")
        Seed("HKCR\CLSID\{11111111-2222-3333-4444-555555555555}\InprocServer32", "", "C:\apps\bho.dll")
        ' A toolbar is a value named by a CLSID, with empty data and no CLSID key behind it; it is
        ' still expected to be listed.
        Seed("HKLM\SOFTWARE\Microsoft\Internet Explorer\Toolbar", "{66666666-2222-3333-4444-555555555555}", "")
        Seed("HKCR\Directory\shell\evilverb\command", "", "C:\apps\verb.exe ""%1""")
        ' The cmd verb is expected to be left out, while evilverb, seeded the same way, is listed.
        Seed("HKCR\Directory\shell\cmd\command", "", "cmd.exe")
        Seed("HKCU\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run", "policyapp", "C:\apps\policy.exe")
        ' A context menu handler whose InProcServer32 has no default value.
        Seed("HKCR\Directory\shellex\ContextMenuHandlers\evilmenu", "", "{77777777-2222-3333-4444-555555555555}")
        ' The handler's server key has only ThreadingModel and no default value, so its row's path
        ' cell is expected to read "N.A".
        Seed("HKCR\CLSID\{77777777-2222-3333-4444-555555555555}\InProcServer32", "ThreadingModel", "Apartment")

        Dim main As New Form1()
        Run(main, "filecreate")

        Dim names As List(Of String) = Column(main.dgv, 2)
        Assert.Contains("[01-HKCUREG]**userapp", names)
        Assert.Contains("[26-RUNONCE]**once", names)
        Assert.Contains("[03-BHOCLSD]**{11111111-2222-3333-4444-555555555555}", names)
        Assert.Contains("[04-TOOLBAR]**{66666666-2222-3333-4444-555555555555}", names)
        Assert.Contains("[20-SHELLOP]**HKCR\Directory\shell\evilverb", names)
        Assert.DoesNotContain("[20-SHELLOP]**HKCR\Directory\shell\cmd", names)
        Assert.Contains("[08-POLICYS]**policyapp", names)
        Assert.Equal("N.A", main.dgv.Rows(names.IndexOf("[21-SHELLEX]**HKCR\Directory\shellex\ContextMenuHandlers\evilmenu")).Cells(3).Value)
        Dim row As DataGridViewRow = main.dgv.Rows(names.IndexOf("[01-HKCUREG]**userapp"))
        Assert.Equal("C:\apps\userapp.exe /min", row.Cells(3).Value)
        ' Column 0 is the check box, and every scanned row starts out checked.
        Assert.True(CBool(row.Cells(0).Value))
        ' The panel holds one check box per section found, and each box's text is the two-digit
        ' section number.
        Dim boxes As List(Of String) = main.FlowLayoutPanel1.Controls.OfType(Of CheckBox).Select(Function(c) c.Text).ToList
        For Each section As String In {"01", "03", "04", "08", "20", "26"}
            Assert.Contains(section, boxes)
        Next
    End Sub

    <Fact>
    Public Sub Scan_lists_Chrome_and_Firefox_extensions_of_the_profile()
        TestHost.Fresh()
        ' The trailing backslash lets the folder names below be added straight on.
        Dim profile As String = Environ("LOCALAPPDATA") & "\Google\Chrome\User Data\Default\"
        IO.Directory.CreateDirectory(profile & "Extensions\abcd\1.0_0")
        ' In JSON, "abcd\\1.0_0" is abcd\1.0_0; the row's path is expected to be the profile's
        ' Extensions folder joined with it.
        IO.File.WriteAllText(profile & "Secure Preferences", "{""extensions"":{""settings"":{""abcd"":{""manifest"":{""name"":""Evil Ext"",""version"":""1.0""},""path"":""abcd\\1.0_0""}}}}")
        ' Firefox: profiles.ini lists two profiles; the first holds the extension.
        Dim ff As String = Environ("APPDATA") & "\Mozilla\Firefox\"
        IO.Directory.CreateDirectory(ff & "Profiles\abcd.default")
        ' Only Profile0's folder is created; Profile1's folder does not exist, and the scan must
        ' still list the first profile's add-on.
        IO.File.WriteAllText(ff & "profiles.ini", "[Profile0]" & vbCrLf & "Path=Profiles/abcd.default" & vbCrLf & "[Profile1]" & vbCrLf & "Path=Profiles/wxyz.default" & vbCrLf)
        ' The descriptor "C:\\ff\\fox.xpi" reads as C:\ff\fox.xpi, which the row's path cell must
        ' show.
        IO.File.WriteAllText(ff & "Profiles\abcd.default\extensions.json", "{""addons"":[{""name"":""Evil Fox"",""descriptor"":""C:\\ff\\fox.xpi""}]}")

        Dim main As New Form1()
        Run(main, "filecreate")

        Dim names As List(Of String) = Column(main.dgv, 2)
        Assert.Equal(profile & "Extensions\abcd\1.0_0", main.dgv.Rows(names.IndexOf("[14-CHRPLUG]**Evil Ext")).Cells(3).Value)
        ' Firefox add-ons are listed under [13-OTHPLUG], Chrome's under [14-CHRPLUG].
        Assert.Equal("C:\ff\fox.xpi", main.dgv.Rows(names.IndexOf("[13-OTHPLUG]**Evil Fox")).Cells(3).Value)
    End Sub

End Class
