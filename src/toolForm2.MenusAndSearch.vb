Imports Microsoft.Win32
Imports System.Text

Partial Public Class toolForm2
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------
    Private Sub Button01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button01.Click
        uninstalllist()
        Dim btn As System.Windows.Forms.Button = TryCast(sender, System.Windows.Forms.Button)
        colorset(btn)
        Text = btn.Text
        dgv2.ContextMenuStrip = reg_menu
    End Sub

    '-----------------------------------------------
    Private Sub Button21_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button21.Click
        systeminfo()
        Dim btn As System.Windows.Forms.Button = TryCast(sender, System.Windows.Forms.Button)
        colorset(btn)
        Text = btn.Text
        ' System Information has no registry key column.
        dgv2.ContextMenuStrip = blank_menu
    End Sub

    ''' <summary>
    ''' The lists put Icons in the image column. Windows' grid converts an Icon to its bitmap to
    ''' paint it, Mono's cannot, so the conversion is done here.
    ''' </summary>
    Private Sub dgv2_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgv2.CellFormatting
        If TypeOf e.Value Is Icon Then e.Value = CType(e.Value, Icon).ToBitmap
    End Sub

    Private Sub CopyToClipboardAndSaveLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToClipboardAndSaveLogToolStripMenuItem.Click, CopyToClipboardAndSaveLogToolStripMenuItem1.Click, CopyToClipboardAndSaveLogToolStripMenuItem2.Click
        savelog()
    End Sub

    '-----------------------------------------------
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If TextBox1.Text.Length = 0 Then
            TextBox1.BackColor = Color.White
            Return
        End If

        Dim toprow As Integer = 0
        Dim foundcount As Integer = 0
        Dim rowtext As String = ""
        ' As Form1's search: scanning bottom-up leaves toprow at the topmost matching row, which is
        ' scrolled into view. Matching is case-insensitive over every text column of the row.
        For r As Integer = dgv2.Rows.Count - 1 To 0 Step -1
            rowtext = ""
            For c As Integer = 1 To dgv2.ColumnCount - 1
                rowtext = rowtext & dgv2.Rows(r).Cells(c).Value & vbCrLf
            Next
            If LCase(rowtext).Contains(LCase(TextBox1.Text)) Then
                dgv2.Rows(r).Cells(0).Style.BackColor = Color.Violet
                toprow = r
                foundcount = foundcount + 1
            Else
                dgv2.Rows(r).Cells(0).Style.BackColor = Color.White
            End If
        Next
        If foundcount = 0 Then
            TextBox1.BackColor = Color.Gainsboro
        Else
            TextBox1.BackColor = Color.White
            dgv2.FirstDisplayedScrollingRowIndex = toprow
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Enter clears the search box.
        If e.KeyChar = ChrW(Keys.Enter) Then
            TextBox1.Text = ""
            e.Handled = True
        End If
    End Sub

    '-----------------------------------------------
    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Dim dr As DialogResult = MessageBox.Show(Me, Form1.msg_clr_all_eventlog, "SeldaNor", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        If dr = Windows.Forms.DialogResult.Cancel Then Return
        clearalleventlog()
    End Sub

    ''' <summary>
    ''' Clears every event log of this machine. A log that cannot be cleared is skipped.
    ''' </summary>
    Private Sub clearalleventlog()
        For Each elog As EventLog In EventLog.GetEventLogs()
            Try
                elog.Clear()
            Catch ex As Exception
            End Try
        Next
    End Sub

    '-----------------------------------------------
    Private Sub RemoveFromRegistryToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveFromRegistryToolStripMenuItem.Click
        If Me.dgv2.SelectedRows.Count = 1 Then
            ' The last column holds the registry key, or the key and value name joined by "||".
            Dim regcol As String = CStr(dgv2.SelectedRows(0).Cells(dgv2.ColumnCount - 1).Value)
            Dim dr As DialogResult = MessageBox.Show(Me, Form1.msg_delete__registry & vbCrLf & vbCrLf & regcol, "SeldaNor", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
            If dr = Windows.Forms.DialogResult.Cancel Then Return
            removeregistry(dgv2.SelectedRows(0).Index)
        End If
    End Sub

    ''' <summary>
    ''' Deletes what the row's registry column names: "key||value" deletes that value, a plain key
    ''' deletes the key with its subkeys. A hive root is never deleted. What is deleted is first
    ''' saved as .reg text under Backup, and the row then leaves the list.
    ''' </summary>
    Private Sub removeregistry(ByVal rowindex As Integer)
        Dim regcol As String = CStr(dgv2.Rows(rowindex).Cells(dgv2.ColumnCount - 1).Value)
        Dim keyname As String = regcol
        Dim valuename As String = Nothing
        If regcol.Contains("||") Then
            keyname = Strings.Left(regcol, regcol.IndexOf("||"))
            valuename = Mid(regcol, regcol.IndexOf("||") + 3)
        ElseIf isabasekey(keyname) Then
            Exit Sub
        End If
        ' "HKLM\SOFTWARE\X" splits into the hive "HKLM" and the subkey "SOFTWARE\X".
        Dim hive As String = Split(keyname, "\")(0)
        Dim subkey As String = Mid(keyname, hive.Length + 2)
        Try
            Dim regkey As RegistryKey = hivekey(hive).OpenSubKey(subkey, False)
            Dim regtext As String = "Windows Registry Editor Version 5.00" & vbCrLf & vbCrLf
            If regkey Is Nothing Then
            ElseIf valuename Is Nothing Then
                regtext &= regkeytext(regkey, hivekey(hive).Name & "\" & subkey) & vbCrLf
            ElseIf regkey.GetValue(valuename) IsNot Nothing Then
                regtext &= regvalblock(regkey, hivekey(hive).Name & "\" & subkey, valuename) & vbCrLf
            End If
            IO.File.WriteAllText(Application.StartupPath & "\Backup\" & common.search_str_replace(regcol) & "_" & Now.ToString("yyyyMMddHHmmss") & ".reg", regtext, Encoding.Unicode)

            If valuename Is Nothing Then
                hivekey(hive).DeleteSubKeyTree(subkey, False)
            Else
                deleteregvalue(keyname, valuename)
            End If
            dgv2.Rows.RemoveAt(rowindex)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
