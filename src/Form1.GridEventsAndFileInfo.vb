' Drives a grid, dgv, whose third column holds tagged names such as "[05-SERVICE]**name", whose
' fourth holds a path, and whose first holds a check box. The search box either highlights rows by
' substring or runs quote-prefixed commands that tick or untick rows by section tag. Section check
' boxes tick or untick tagged rows and list them in RichTextBox1. Clicking the link label starts a
' timer that trims the label one character per tick, then re-enables the check-box panel and
' resorts the grid with the explorer row pinned first. The shared flag selchk stops section events
' while the grid is rewritten. The file also loads localized strings by property name, reports a
' file's version fields, size and MD5, and reads registry values as strings.
Imports System.Text.RegularExpressions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks a mode from the box text: empty resets the output, exactly `"?` adds pass rows, a
    ''' leading quote runs a section command, and anything else is a substring search.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        ' Recolors all output black first, so blue header coloring left by a section listing does
        ' not carry over into the text written below.
        RichTextBox1.Select(0, RichTextBox1.Text.Length)
        RichTextBox1.SelectionColor = Color.Black

        ' The empty case must return here, because the Substring(0, 1) test further down would
        ' throw on empty text.
        If TextBox1.Text.Length = 0 Then
            TextBox1.BackColor = Color.White
            RichTextBox1.Text = etc_sch_mod & "... " & vbCrLf
            Return
        End If

        PictureBox1.Image = My.Resources.allkillernew_big

        ' The `"?` command does nothing if any name already contains "-NOTHING", so entering it
        ' twice never adds duplicate pass rows.
        If TextBox1.Text = """?" Then
            Dim hasnothingrow as boolean
            For r as integer = 0 To dgv.Rows.Count - 1
                If dgv.Rows(r).Cells(2).Value.ToString.Contains("-NOTHING") Then
                    hasnothingrow = True
                End If
            Next
            If Not hasnothingrow Then
                Dim sect14 as boolean = False
                Dim sect20 as boolean = False
                Dim sect21 as boolean = False
                Dim lasti as integer = 0
                ' Bottom-up scan over names whose second and third characters are 14, 20 or 21;
                ' the "." skips the leading "[" of tags like "[14-...". Each hit is unticked, and
                ' lasti ends at the topmost hit.
                For r as integer = dgv.Rows.Count - 1 To 0 Step - 1
                    Dim match As System.Text.RegularExpressions.Match = _
                    System.Text.RegularExpressions.Regex.Match( _
                    CStr(dgv.Rows(r).Cells(2).Value), "^.(14|20|21)")
                    If match.Success Then
                        If match.Groups(1).Value = "14" Then
                            sect14 = True
                        End If
                        If match.Groups(1).Value = "20" Then
                            sect20 = True
                        End If
                        If match.Groups(1).Value = "21" Then
                            sect21 = True
                        End If
                        dgv.Rows(r).Cells(0).Value = False
                        lasti = r
                    End If
                Next
                ' Adds one ticked, blue-marked pass row for each section seen; its "[14-NOTHING]"
                ' name sorts in among the other "[14-..." rows once the grid is sorted.
                If sect14 Then
                    dgv.Rows.Add(true, Nothing, "[14-NOTHING]**[PASS]", "Pass 14 Section, Go to Next")
                    dgv.Rows(dgv.Rows.Count - 1).Cells(0).Style.BackColor = Color.Blue
                End If
                If sect20 Then
                    dgv.Rows.Add(true, Nothing, "[20-NOTHING]**[PASS]", "Pass 20 Section, Go to Next")
                    dgv.Rows(dgv.Rows.Count - 1).Cells(0).Style.BackColor = Color.Blue
                End If
                If sect21 Then
                    dgv.Rows.Add(true, Nothing, "[21-NOTHING]**[PASS]", "Pass 21 Section, Go to Next")
                    dgv.Rows(dgv.Rows.Count - 1).Cells(0).Style.BackColor = Color.Blue
                End If
                ' When the only hit is row 0, lasti stays 0, so neither the sort nor the scroll
                ' happens. The scroll uses the index from before the sort.
                If lasti > 0 Then
                    dgv.Sort(dgv.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
                    dgv.FirstDisplayedScrollingRowIndex = lasti
                End If
            End If
            ' Clearing the box raises TextChanged again, and that pass takes the empty branch,
            ' which resets the output text.
            TextBox1.Text = ""
            TextBox1.BackColor = Color.White
        ElseIf TextBox1.Text.Substring(0, 1) = """" Then

            ' The command reads `"<tag>on` or `"<tag>off`; group 1 backtracks to everything before
            ' the final on/off, so `"00off` gives txt "00" and group 2 "off".
            Dim match As System.Text.RegularExpressions.Match = _
            System.Text.RegularExpressions.Regex.Match(TextBox1.Text, """(.*)(on|off)")
            If match.Success Then
                Dim txt As String = match.Groups(1).Value
                Dim cellcolor As System.Drawing.Color
                Dim bool As Boolean
                If match.Groups(2).Value = "on" Then
                    bool = True
                    cellcolor = Color.Blue
                Else
                    cellcolor = Color.Red
                    bool = False
                End If
                ' Only tag "00" is acted on: matching rows are ticked with a blue mark for "on",
                ' or unticked with a red mark for "off".
                If txt = "00" Then
                    For r As Integer = 0 To dgv.Rows.Count - 1
                        Dim match2 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(CStr(dgv.Rows(r).Cells(2).Value), "\[" & txt & "-")

                        If match2.Success Then
                            dgv.Rows(r).Cells(0).Style.BackColor = cellcolor
                            dgv.Rows(r).Cells(0).Value = bool
                        End If
                    Next
                    dgv.FirstDisplayedScrollingRowIndex = 0
                End If
            End If
            ' Aqua marks command mode whether or not the command matched anything.
            TextBox1.BackColor = Color.Aqua
        Else

            Dim toprow As Integer = 0
            Dim foundcount As Integer = 0
            Dim rowtext As String = ""
            Dim matchlist As New List(Of String)
            ' Scanning bottom-up leaves toprow at the topmost matching row, which is scrolled into
            ' view. Matching is case-insensitive over the name and path columns joined by a line
            ' break.
            For r As Integer = dgv.Rows.Count - 1 To 0 Step -1
                rowtext = lcase(dgv.Rows(r).Cells(2).Value & vbcrlf & dgv.Rows(r).Cells(3).Value)
                If rowtext.Contains(lcase(TextBox1.Text)) Then

                    ' Each hit is kept as "name -/- path" so the output can list the hits sorted,
                    ' separate from their grid order.
                    matchlist.Add(dgv.Rows(r).Cells(2).Value & " -/- " & dgv.Rows(r).Cells(3).Value)

                    ' Violet marks a hit and white clears any earlier mark, so only rows matching
                    ' the current text stay highlighted.
                    dgv.Rows(r).Cells(0).Style.BackColor = Color.Violet
                    toprow = r
                    foundcount = foundcount + 1
                Else
                    dgv.Rows(r).Cells(0).Style.BackColor = Color.White
                End If
            Next
            ' Gainsboro signals no hits; otherwise the topmost hit is scrolled to the top.
            If foundcount = 0 Then
                TextBox1.BackColor = Color.Gainsboro
            Else
                TextBox1.BackColor = Color.White
                dgv.FirstDisplayedScrollingRowIndex = toprow
            End If
            ' The output has a count line, then a blank line and the sorted hits. For example, two
            ' hits give the header, an empty line, and two "name -/- path" lines.
            RichTextBox1.Text = etc_press_r & " " & etc_count_n & " : " & foundcount
            If matchlist.Count > 0 Then
                matchlist.Sort()
                RichTextBox1.Text = RichTextBox1.Text & vbCrLf & vbCrLf & String.Join(vbCrLf, matchlist.ToArray)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Acts only when exactly one row is selected. The greedy ".*\*\*" removes everything up to the
    ''' last "**", so "[00-PROCESS]**explorer C:\x.exe" becomes "explorer C:\x.exe" before it is
    ''' URL-escaped.
    ''' </summary>
    Private Sub GoogleSearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoogleSearchToolStripMenuItem.Click
        If dgv.SelectedRows.Count = 1 Then
            Dim s As String
            s = dgv.SelectedRows(0).Cells(2).Value & " " & dgv.SelectedRows(0).Cells(3).Value
            s = System.Text.RegularExpressions.Regex.Replace(s, ".*\*\*", "")
            s = Uri.EscapeDataString(s)
            ' A configured URL containing "[%%]" gets the escaped text put in its place; otherwise
            ' the default Google query URL is used.
            If cfg_search_url.Contains("[%%]") Then
                process_start(Replace(cfg_search_url, "[%%]", s))
            Else
                process_start("https://www.google.com/search?q=" & s)
            End If

            ' Marks the grid's current row, not SelectedRows(0), in DodgerBlue.
            dgv.Rows(dgv.CurrentRow.Index).Cells(0).Style.BackColor = Color.DodgerBlue
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ' Copies the selected output text, or all of it when nothing is selected.
        If RichTextBox1.SelectedText.Length = 0 Then
            Clipboard.SetText(RichTextBox1.Text)
        Else
            Clipboard.SetText(RichTextBox1.SelectedText)
        End If
    End Sub
    Private Sub dgv_keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgv.KeyPress
        ' Space flips the tick of the first selected row; any exception, such as having no
        ' selected row, is ignored.
        Try
            If e.KeyChar = " "c Then
                If dgv.SelectedRows(0).Cells(0).Value = True Then
                    dgv.SelectedRows(0).Cells(0).Value = False
                Else
                    dgv.SelectedRows(0).Cells(0).Value = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handler for the section check boxes, each of whose Text is a section tag such as "05" that
    ''' is matched as "[05-" in names. It returns at once while selchk is False.
    ''' </summary>
    Private Sub sectionCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If selchk = False Then Return
        dgv.SuspendLayout()
        Dim foundro As Integer
        Dim countfound As Integer
        RichTextBox1.Text = ""
        Try
            Dim unval As CheckBox = DirectCast(sender, CheckBox)
            Dim unvalname As String = unval.Text
            foundro = 0
            countfound = 0
            Dim matchlist As New List(Of String)
            ' Ticking sets every tagged row to ticked and blue; unticking sets them to unticked
            ' and red. Untagged rows get a white mark in both cases, and foundro ends at the
            ' topmost tagged row.
            If unval.Checked Then
                For r As Integer = dgv.Rows.Count - 1 To 0 Step -1
                    If dgv.Rows(r).Cells(2).Value.ToString.Contains("[" & unvalname & "-") Then
                        ' For tag "05", only rows whose name is drawn in red are changed or
                        ' listed; other "[05-" rows keep their tick and mark.
                        If unvalname = "05" Then
                            If dgv.Rows(r).Cells(2).Style.ForeColor = Color.Red Then
                                dgv.Rows(r).Cells(0).Value = True
                                dgv.Rows(r).Cells(0).Style.BackColor = Color.Blue
                                foundro = r
                                countfound = countfound + 1
                                matchlist.Add(dgv.Rows(r).Cells(2).Value)
                            End If
                        Else
                            dgv.Rows(r).Cells(0).Value = True
                            dgv.Rows(r).Cells(0).Style.BackColor = Color.Blue
                            foundro = r
                            countfound = countfound + 1
                            matchlist.Add(dgv.Rows(r).Cells(2).Value)
                        End If
                    Else
                        dgv.Rows(r).Cells(0).Style.BackColor = Color.White
                    End If
                Next
            Else
                For r As Integer = dgv.Rows.Count - 1 To 0 Step -1
                    If dgv.Rows(r).Cells(2).Value.ToString.Contains("[" & unvalname & "-") Then
                        If unvalname = "05" Then
                            If dgv.Rows(r).Cells(2).Style.ForeColor = Color.Red Then
                                dgv.Rows(r).Cells(0).Value = False
                                dgv.Rows(r).Cells(0).Style.BackColor = Color.Red
                                foundro = r
                                countfound = countfound + 1
                                matchlist.Add(dgv.Rows(r).Cells(2).Value)
                            End If
                        Else
                            dgv.Rows(r).Cells(0).Value = False
                            dgv.Rows(r).Cells(0).Style.BackColor = Color.Red
                            foundro = r
                            countfound = countfound + 1
                            matchlist.Add(dgv.Rows(r).Cells(2).Value)
                        End If
                    Else
                        dgv.Rows(r).Cells(0).Style.BackColor = Color.White
                    End If
                Next
            End If
            If countfound > 0 Then
                dgv.FirstDisplayedScrollingRowIndex = foundro
                matchlist.Sort()
                ' The header is the form property named after the check box control, read through
                ' CallByName, followed by the sorted tagged names one per line.
                RichTextBox1.Text = CallByName(Me, unval.Name, CallType.Get) & vbCrLf & String.Join(vbCrLf, matchlist.ToArray)
                Dim mcounter As Integer = 0
                For i As Integer = 0 To RichTextBox1.Lines.Length - 1
                    If i = 0 Then
                        RichTextBox1.Select(0, RichTextBox1.Lines(i).ToString.Length)
                        RichTextBox1.SelectionColor = Color.Blue
                    End If
                    mcounter = mcounter + RichTextBox1.Lines(i).ToString.Length + 1
                    RichTextBox1.Select(mcounter, RichTextBox1.Text.Length)
                    RichTextBox1.SelectionColor = Color.Black
                Next
                ' Puts the caret after the last character, so no colored selection stays visible.
                RichTextBox1.Select(RichTextBox1.Text.Length, RichTextBox1.Text.Length)

            End If

            dgv.ClearSelection()
            PictureBox1.Image = My.Resources.allkillernew_big

        Catch ex As Exception

        End Try
        dgv.ResumeLayout()
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Try
            ' Each tick drops one character from the label, so the countdown lasts as many ticks
            ' as the label has characters.
            LinkLabel1.Text = LinkLabel1.Text.Substring(0, LinkLabel1.Text.Length - 1)
            If LinkLabel1.Text.Length = 0 Then
                ' When the label is empty, every control in FlowLayoutPanel1 is enabled and the
                ' timer stops before the grid is rebuilt.
                For Each c As Control In FlowLayoutPanel1.Controls
                    c.Enabled = True
                Next
                Timer1.Enabled = False
                dgv.SuspendLayout()
                ' Clearing selchk makes sectionCheckBox_CheckedChanged ignore checkbox events while
                ' rows are rewritten and resorted.
                selchk = False
                ' Red "05-SERVICE" names get "zz.." after the "**" so that they sort after the
                ' other service names. For example, "[05-SERVICE]**abc" becomes
                ' "[05-SERVICE]**zz..abc".
                For i As Integer = 0 To dgv.Rows.Count - 1
                    If dgv.Rows(i).Cells(2).Value.ToString.Contains("05-SERVICE") Then
                        If dgv.Rows(i).Cells(2).Style.ForeColor = Color.Red Then
                            Dim tempchangechange As String
                            tempchangechange = System.Text.RegularExpressions.Regex.Replace(CStr(dgv.Rows(i).Cells(2).Value), ".*\*\*", "")
                            dgv.Rows(i).Cells(2).Value = "[05-SERVICE]**zz.." & tempchangechange
                        End If
                    End If
                Next
                ' Row 0's tick and icon are kept, and the row is removed before sorting. A fixed
                ' explorer row pointing at %windir%\explorer.exe is then inserted at index 0 with
                ' them, so it stays first whatever the sort order.
                Dim deletevals As Boolean = dgv.Rows(0).Cells(0).Value
                Dim deleteicons As Image = dgv.Rows(0).Cells(1).Value
                dgv.Rows.RemoveAt(0)
                dgv.Sort(dgv.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
                dgv.Rows.Insert(0, deletevals, deleteicons, "[00-PROCESS]**explorer", Environ("windir") & "\explorer.exe")
                ' Removes the marker so names show their first text again, while the sorted order
                ' is kept.
                For i As Integer = 0 To dgv.Rows.Count - 1
                    If dgv.Rows(i).Cells(2).Value.ToString.Contains("05-SERVICE") Then
                        dgv.Rows(i).Cells(2).Value = Replace(dgv.Rows(i).Cells(2).Value, "zz..", "")
                    End If
                Next
                dgv.ClearSelection()
                selchk = True
                dgv.ResumeLayout()
            End If
        Catch ex As Exception
            ' Any failure stops the timer, so the same error is not shown again on every tick.
            Timer1.Enabled = False
            MsgBox(ex.Message)
        End Try
    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Ignored while the countdown runs. The countdown starts only after OK on the warning
        ' dialog and a second notice.
        If Timer1.Enabled = True Then Return
        Dim dr as dialogresult = MessageBox.Show(Me, msg_experienced_user, "SeldaNor", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        If dr = Windows.Forms.DialogResult.Cancel Then Return
        MsgBox(msg_beginner_careful)
        Timer1.Enabled = True
    End Sub
    Private Sub language()
        ' The file is lang\<culture>.ini under the start folder, for example lang\en-US.ini.
        Dim mfn As String = Application.StartupPath & "\lang\" & System.Globalization.CultureInfo.CurrentCulture.Name & ".ini"
        If System.IO.File.Exists(mfn) Then
            Dim mreader As New System.IO.StreamReader(mfn)
            Dim c As String = mreader.ReadLine()
            Dim mgetname, mgetval, tempc() As String
            While c IsNot Nothing
                ' Each "name::value" line sets the form property of that name through CallByName.
                ' Lines that do not split into exactly two parts (including values containing
                ' "::") are skipped, and unknown names are ignored by the empty catch.
                tempc = Split(c, "::")
                If tempc.Length = 2 Then
                    Try
                        CallByName(Me, tempc(0).ToString, CallType.Set, tempc(1).ToString)
                    Catch ex As Exception

                    End Try
                End If
                c = mreader.ReadLine()
            End While
            mreader.Close()
            ' The title gets the culture file name and sectionver with everything up to its last
            ' "/" replaced by " -", so "a/b/1.2" adds " -1.2".
            Me.Text = Me.Text & " (" & System.Globalization.CultureInfo.CurrentCulture.Name & ".ini)" & Regex.Replace(sectionver, ".*/", " -")
        Else
            Me.Text = Me.Text & " - Localization Resource file not exists.(\lang\" & System.Globalization.CultureInfo.CurrentCulture.Name & ".ini)" & Regex.Replace(sectionver, ".*/", " -")
        End If
        ' titletext keeps the finished title, and the label gets etc_quick_m, which is the text
        ' Timer1_Tick trims one character at a time.
        titletext = Text
        LinkLabel1.Text = etc_quick_m
    End Sub
    ''' <summary>
    ''' Calls GetLongPathName with a 255-character buffer and returns whatever the buffer holds
    ''' after the call.
    ''' </summary>
    Private Function GetLongPath(ByVal shortPath As String) As String
        Dim lsb As New System.Text.StringBuilder(255)
        GetLongPathName(shortPath, lsb, lsb.Capacity)
        Return lsb.ToString()
    End Function
    ''' <summary>
    ''' Does nothing for paths that are not existing files. It appends a line with the path and its
    ''' MD5, then a line of version fields and size; any error appends the exception message
    ''' instead.
    ''' </summary>
    Private Sub getfileinfo(ByVal fpath As String)
        If System.IO.File.Exists(fpath) Then
            Try
                Dim myFileVersionInfo As FileVersionInfo
                myFileVersionInfo = FileVersionInfo.GetVersionInfo(fpath)
                Dim versionInfoArList As New List(Of String)
                Dim qsfileinfoDes, qsfileinfoComp, qsfileinfoProd, qsfileinfoComm, qsfileinfoCopy As String
                qsfileinfoDes = myFileVersionInfo.FileDescription
                qsfileinfoComp = myFileVersionInfo.CompanyName
                qsfileinfoProd = myFileVersionInfo.ProductName
                qsfileinfoComm = myFileVersionInfo.Comments
                qsfileinfoCopy = myFileVersionInfo.LegalCopyright
                If Not String.IsNullOrEmpty(qsfileinfoDes) AndAlso qsfileinfoDes.ToString.Length > 0 Then versionInfoArList.Add(qsfileinfoDes)
                If Not String.IsNullOrEmpty(qsfileinfoComp) AndAlso qsfileinfoComp.ToString.Length > 0 Then versionInfoArList.Add(qsfileinfoComp)
                If Not String.IsNullOrEmpty(qsfileinfoProd) AndAlso qsfileinfoProd.ToString.Length > 0 Then versionInfoArList.Add(qsfileinfoProd)
                If Not String.IsNullOrEmpty(qsfileinfoComm) AndAlso qsfileinfoComm.ToString.Length > 0 Then versionInfoArList.Add(qsfileinfoComm)
                If Not String.IsNullOrEmpty(qsfileinfoCopy) AndAlso qsfileinfoCopy.ToString.Length > 0 Then versionInfoArList.Add(qsfileinfoCopy)
                ' file_s is a String, so the comparisons and divisions below convert it to a
                ' number. For example, 1536000 bytes is 1500 K, which is not below 1024, so it is
                ' scaled by 1024 twice to about 1.46 and shown as "1.46M".
                Dim file_s As String = FileSystem.FileLen(fpath)
                Dim file_t As String = ""
                ' Sizes under 1024 stay in bytes, so 512 shows as "512.00B". A size of 1024 G or
                ' more matches no branch and keeps its byte count with an empty unit.
                If file_s < 1024 Then
                    file_s = file_s
                    file_t = "B"
                ElseIf file_s / 1024 >= 1 And file_s / 1024 < 1024 Then
                    file_s = file_s / 1024
                    file_t = "K"
                ElseIf file_s / 1024 / 1024 >= 1 And file_s / 1024 / 1024 < 1024 Then
                    file_s = file_s / 1024 / 1024
                    file_t = "M"
                ElseIf file_s / 1024 / 1024 / 1024 >= 1 And file_s / 1024 / 1024 / 1024 < 1024 Then
                    file_s = file_s / 1024 / 1024 / 1024
                    file_t = "G"
                End If
                ' Two decimals, with digit grouping on.
                file_s = FormatNumber(file_s, 2, TriState.True) & file_t
                RichTextBox1.Text = RichTextBox1.Text & Environment.NewLine & fpath & "(MD5:" & MD5CalcFile(fpath) & ")"
                If versionInfoArList.Count = 0 Then
                    RichTextBox1.Text = RichTextBox1.Text & Environment.NewLine & file_s
                Else
                    RichTextBox1.Text = RichTextBox1.Text & Environment.NewLine & String.Join(" , ", versionInfoArList.ToArray) & " - " & file_s
                End If
            Catch ex As Exception
                RichTextBox1.Text = RichTextBox1.Text & Environment.NewLine & ex.Message
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Streams the file read-only through MD5 and returns the 16-byte digest as 32 lowercase hex
    ''' characters. Open or read errors propagate to the caller, which getfileinfo catches.
    ''' </summary>
    Public Function MD5CalcFile(ByVal filepath As String) As String
        Using reader As New System.IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read)

            Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
                Dim hash() As Byte = md5.ComputeHash(reader)

                Return ByteArrayToString(hash)
            End Using
        End Using

    End Function
    Private Function ByteArrayToString(arrInput() As Byte) As String
        ' Writes two uppercase hex digits per byte and lowercases the result, so bytes 0A FF give
        ' "0aff".
        Dim sb As New System.Text.StringBuilder(arrInput.Length * 2)
        For i As Integer = 0 To arrInput.Length - 1
            sb.Append(arrInput(i).ToString("X2"))
        Next

        Return sb.ToString().ToLower
    End Function
    Private Shared Function rvkvalue_hkcu(ByVal keyname As String, ByVal valuename As String) As String
        ' Reads from HKEY_CURRENT_USER through rvkvalue.
        Return rvkvalue(Microsoft.Win32.Registry.CurrentUser, keyname, valuename)
    End Function

    ''' <summary>rvkvalue_hkcu for any hive: toolForm2's rvkvalue_hklm reads HKLM through it.</summary>
    Friend Shared Function rvkvalue(ByVal root As Microsoft.Win32.RegistryKey, ByVal keyname As String, ByVal valuename As String) As String
        ' Starts empty and stays empty when the key is missing. Any exception, such as a missing
        ' value, returns whatever has been built so far.
        Dim result As String = ""
        Try
            Dim key As Microsoft.Win32.RegistryKey = root.OpenSubKey(keyname, False)
            If Not key Is Nothing Then
                Dim getValueType As Microsoft.Win32.RegistryValueKind
                getValueType = key.GetValueKind(valuename)
                Select Case getValueType
                    ' Multi-string parts are joined with no separator, so {"a","b"} gives "ab".
                    Case Microsoft.Win32.RegistryValueKind.MultiString
                        Dim t_array() As String
                        t_array = key.GetValue(valuename)
                        For i As Integer = 0 To t_array.Length - 1
                            result = result & t_array(i)
                        Next
                    Case Microsoft.Win32.RegistryValueKind.Binary
                        Dim t_array() As Byte
                        t_array = key.GetValue(valuename)
                        ' Binary bytes become two hex digits each, so {1, 171} gives "01AB".
                        For i As Integer = 0 To t_array.Length - 1
                            result = result & Hex(t_array(i)).PadLeft(2, "0"c)
                        Next
                    Case Microsoft.Win32.RegistryValueKind.DWord
                        ' A DWORD is formatted as eight hex digits, so 255 gives "000000FF".
                        result = Format(key.GetValue(valuename), "X8")
                    Case Else
                        ' Every other kind, such as a string or expandable string, is returned
                        ' through ToString.
                        result = key.GetValue(valuename).ToString
                End Select
                key.Close()
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function
End Class
