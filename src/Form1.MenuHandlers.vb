Imports System.ServiceProcess
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub dgv_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgv.CellMouseDown
        Try
            ' A right click first moves the current cell under the mouse, so the context menu acts
            ' on that row.
            If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
                Me.dgv.CurrentCell = Me.dgv(e.ColumnIndex, e.RowIndex)
            End If
        Catch ex As Exception
        End Try
        ' The worker reads the selected row after a short wait and fills the details; a click while
        ' it is busy starts nothing new.
        If BackgroundWorker1.IsBusy = False Then
            dotTimer2.Enabled = True
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        If dgv.SelectedRows.Count = 1 Then
            BrowseThisToolStripMenuItem.Enabled = True
            GoogleSearchToolStripMenuItem.Enabled = True
            DisableThisServiceToolStripMenuItem.Enabled = dgv.SelectedRows(0).Cells(2).Value.ToString.Contains("[05-SERVICE]")
        Else
            BrowseThisToolStripMenuItem.Enabled = False
            GoogleSearchToolStripMenuItem.Enabled = False
            DisableThisServiceToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub BrowseThisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseThisToolStripMenuItem.Click
        If dgv.SelectedRows.Count = 1 Then
            Dim fpath As String = dgv.SelectedRows(0).Cells(3).Value.ToString
            Try
                ' A path with arguments, e.g. "C:\App\app.exe /run", gives C:\App\app.exe.
                If Not System.IO.File.Exists(fpath) Then
                    Dim fp As Match = Regex.Match(fpath, "([a-zA-Z]:\\[^:|^/]*\....)", RegexOptions.IgnoreCase)
                    If fp.Success Then fpath = fp.Groups(1).Value
                End If
                If System.IO.File.Exists(fpath) Then
                    Dim fname As String = System.IO.Path.GetFileName(fpath)
                    Dim pname As String = System.IO.Path.GetDirectoryName(fpath)
                    System.Diagnostics.Process.Start("explorer.exe", String.Format("/select,{0}", System.IO.Path.Combine(pname, fname)))
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    Private Sub DisableThisServiceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableThisServiceToolStripMenuItem.Click
        If dgv.SelectedRows.Count = 1 Then
            Dim svcname As String = Regex.Replace(dgv.SelectedRows(0).Cells(2).Value.ToString, ".*\*\*", "")
            Dim dspname As String = ""
            Try
                dspname = New ServiceController(svcname).DisplayName
            Catch ex As Exception
            End Try
            Dim dr As DialogResult = MessageBox.Show(Me, msg_disabled_service & vbCrLf & vbCrLf & msg_service_svc_name & " : " & svcname & vbCrLf & msg_service_dsp_name & " : " & dspname, "SeldaNor", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
            If dr = Windows.Forms.DialogResult.Cancel Then Return
            disableservice(svcname, dgv.SelectedRows(0).Index)
        End If
    End Sub

    ''' <summary>
    ''' Stops the service and sets its Start value to 4 (disabled); the row's name cell takes the
    ''' colour that filecreate gives a disabled service.
    ''' </summary>
    Private Sub disableservice(ByVal svcname As String, ByVal rowindex As Integer)
        ' A service that is not running throws on Stop; it is disabled all the same.
        Try
            Dim sc As New ServiceController(svcname)
            sc.Stop()
        Catch ex As Exception
        End Try
        Try
            Dim rgKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\" & svcname, True)
            rgKey.SetValue("Start", 4, RegistryValueKind.DWord)
            rgKey.Close()
            dgv.Rows(rowindex).Cells(2).Style.BackColor = Color.WhiteSmoke
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ExtensionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtensionToolStripMenuItem.Click
        toolForm2.Show()
    End Sub

    ''' <summary>
    ''' Copies every row, one tab-separated line a row (check state, name, path), to the clipboard
    ''' and saves it to log\[title]_[time].txt, as toolForm2's savelog does for its lists.
    ''' </summary>
    Private Sub GetClipboardAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetClipboardAllToolStripMenuItem.Click
        Dim lines As New List(Of String)
        For Each row As DataGridViewRow In dgv.Rows
            lines.Add(CStr(row.Cells(0).Value) & vbTab & CStr(row.Cells(2).Value) & vbTab & CStr(row.Cells(3).Value))
        Next
        savelist(Me.Text, lines)
    End Sub

    Private Sub OpenSeldaNorcomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenSeldaNorcomToolStripMenuItem.Click
        process_start("https://toolhome.example/")
    End Sub

    Private Sub DonateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DonateToolStripMenuItem.Click
        process_start("https://www.paypal.com/donate/")
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Enter clears the search box (etc_press_r); TextChanged then shows the search mode text.
        If e.KeyChar = Chr(13) Then
            TextBox1.Text = ""
        End If
    End Sub

End Class
