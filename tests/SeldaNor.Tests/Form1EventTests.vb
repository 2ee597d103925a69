Imports System.ComponentModel
Imports System.IO
Imports SeldaNor

Public Class Form1EventTests

    Private Declare Function link Lib "libc" (ByVal oldpath As String, ByVal newpath As String) As Integer

    ''' <summary>The main window after its scan of one seeded HKCU Run value.</summary>
    Private Function Scanned(ByVal value As String) As Form1
        TestHost.Fresh()
        Seed("HKCU\Software\Microsoft\Windows\CurrentVersion\Run", "userapp", value)
        Dim f As New Form1()
        Run(f, "filecreate")
        Return f
    End Function

    Private Function SelectRow(ByVal f As Form1, ByVal name As String) As DataGridViewRow
        Dim row As DataGridViewRow = f.dgv.Rows(Column(f.dgv, 2).IndexOf(name))
        f.dgv.ClearSelection()
        row.Selected = True
        Return row
    End Function

    <Fact>
    Public Sub Click_on_a_row_shows_its_heading_and_file_md5_then_stops_the_dots()
        ' The details' file pattern wants a drive letter. Mono's File.Exists reads "C:\apps\evil.exe"
        ' as a file of that very name in the current folder (here the stand-in drive), while its
        ' writer and reader take C:/apps/evil.exe: the first is made a hard link to the second.
        Dim cwd As String = Directory.GetCurrentDirectory
        Dim f As Form1 = Scanned("C:\apps\evil.exe /min")
        Directory.SetCurrentDirectory(TestHost.Drive)
        Directory.CreateDirectory(Path.Combine(TestHost.Drive, "C:", "apps"))
        File.WriteAllText("C:\apps\evil.exe", "MZ")
        link(Path.Combine(TestHost.Drive, "C:", "apps", "evil.exe"), "C:\apps\evil.exe")
        Dim row As DataGridViewRow = SelectRow(f, "[01-HKCUREG]**userapp")
        Dim click As New DataGridViewCellMouseEventArgs(2, row.Index, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        ' The details are filled from the window's thread: once the window and its details box have
        ' their handles, as when shown, a control touched from the worker's thread throws.
        Assert.True(f.Handle <> IntPtr.Zero AndAlso f.RichTextBox1.Handle <> IntPtr.Zero)
        Control.CheckForIllegalCrossThreadCalls = True
        Run(f, "dgv_CellMouseDown", f.dgv, click)
        Assert.True(f.dotTimer2.Enabled)
        ' A second click while the worker is busy must start nothing (RunWorkerAsync would throw).
        Run(f, "dgv_CellMouseDown", f.dgv, click)
        Dim until As Date = Now.AddSeconds(10)
        While f.BackgroundWorker1.IsBusy AndAlso Now < until
            Application.DoEvents()
        End While
        Control.CheckForIllegalCrossThreadCalls = False
        Directory.SetCurrentDirectory(cwd)
        Assert.False(f.dotTimer2.Enabled)
        Assert.Equal(Form1.list01, f.RichTextBox1.Lines(0))
        Assert.Contains("C:\apps\evil.exe(MD5:ac6ad5d9b99757c3a878f2d275ace198)", f.RichTextBox1.Text)
    End Sub

    <Fact>
    Public Sub Font_dialog_keeps_the_bold_style_of_the_window()
        TestHost.Fresh()
        Dim main As Form1 = SeldaNor.My.MyProject.Forms.Form1
        main.Font = New Font(FontFamily.GenericSansSerif, 9, FontStyle.Bold)
        Dim dialog As New Form4()
        dialog.Show()
        Assert.True(dialog.CheckBox1.Checked)
        Assert.True(main.Font.Bold)
        dialog.Dispose()
        main.Dispose()
    End Sub

    <Fact>
    Public Sub Disabling_a_service_sets_its_start_to_4_and_greys_its_name()
        Dim f As Form1 = Scanned("C:\apps\a.exe")
        Seed("HKLM\SYSTEM\CurrentControlSet\Services\evilsvc", "Type", 16)
        Seed("HKLM\SYSTEM\CurrentControlSet\Services\evilsvc", "Start", 2)
        Seed("HKLM\SYSTEM\CurrentControlSet\Services\evilsvc", "ImagePath", "C:\apps\evilsvc.exe")
        ' The row as filecreate lists a service (built here where the scan cannot list services).
        Dim i As Integer = f.dgv.Rows.Add(True, Nothing, "[05-SERVICE]**evilsvc", "C:\apps\evilsvc.exe")
        Run(f, "disableservice", "evilsvc", i)
        Assert.Equal(4, Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\evilsvc", "Start", Nothing))
        Assert.Equal(Color.WhiteSmoke, f.dgv.Rows(i).Cells(2).Style.BackColor)
    End Sub

    <Fact>
    Public Sub Copy_list_writes_every_row_to_a_file_in_the_log_folder()
        Dim f As Form1 = Scanned("C:\apps\userapp.exe")
        ' The log folder is the test host's own (Application.StartupPath): only the new file is read
        ' and removed.
        Dim log As String = Path.Combine(Application.StartupPath, "log")
        Dim before As String() = If(Directory.Exists(log), Directory.GetFiles(log), {})
        Run(f, "GetClipboardAllToolStripMenuItem_Click", f, EventArgs.Empty)
        Dim saved As String = Directory.GetFiles(log, common.search_str_replace(f.Text) & "_*.txt").Except(before).Single
        Dim text As String = File.ReadAllText(saved)
        File.Delete(saved)
        For Each row As DataGridViewRow In f.dgv.Rows
            Assert.Contains(row.Cells(0).Value & vbTab & row.Cells(2).Value & vbTab & row.Cells(3).Value & vbCrLf, text & vbCrLf)
        Next
    End Sub

    <Fact>
    Public Sub Enter_clears_the_search_box_and_other_keys_do_not()
        Dim f As Form1 = Scanned("C:\apps\userapp.exe")
        f.TextBox1.Text = "userapp"
        Run(f, "TextBox1_KeyPress", f.TextBox1, New KeyPressEventArgs("a"c))
        Assert.Equal("userapp", f.TextBox1.Text)
        Run(f, "TextBox1_KeyPress", f.TextBox1, New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("", f.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub Opening_enables_disable_service_only_for_a_service_row()
        Dim f As Form1 = Scanned("C:\apps\userapp.exe")
        f.dgv.Rows.Add(True, Nothing, "[05-SERVICE]**evilsvc", "C:\apps\evilsvc.exe")
        SelectRow(f, "[05-SERVICE]**evilsvc")
        Run(f, "ContextMenuStrip1_Opening", f.ContextMenuStrip1, New CancelEventArgs)
        Assert.True(f.DisableThisServiceToolStripMenuItem.Enabled)
        SelectRow(f, "[01-HKCUREG]**userapp")
        Run(f, "ContextMenuStrip1_Opening", f.ContextMenuStrip1, New CancelEventArgs)
        Assert.False(f.DisableThisServiceToolStripMenuItem.Enabled)
        Assert.True(f.BrowseThisToolStripMenuItem.Enabled)
        f.dgv.ClearSelection()
        Run(f, "ContextMenuStrip1_Opening", f.ContextMenuStrip1, New CancelEventArgs)
        Assert.False(f.BrowseThisToolStripMenuItem.Enabled)
        Assert.False(f.GoogleSearchToolStripMenuItem.Enabled)
    End Sub

End Class
