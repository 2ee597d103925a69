' Fills a details pane for the single selected row of dgv. BackgroundWorker1_DoWork reads a
' two-character code and a search name from the row's description cell, starts RichTextBox1 with
' the text of the matching list property, and then appends facts chosen by that code: registry
' default values, service state, a scheduled task description, hosts file lines, or the value
' commonShared.lastwritetime gives. It then passes each file path found in the row's value cell to
' getfileinfo, colors the finished lines and shows the row's icon in PictureBox1. dotTimer2
' animates dots in the window title until the worker completes and turns it off.
Imports System.Threading
Imports System.Management
Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports System.ServiceProcess

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Everything runs in one pass that rebuilds RichTextBox1 from scratch, so the branches below
    ''' only append to the base text set from the list property.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The details are read from and written to the form's controls, so the work runs on the
        ' window's thread while the worker waits for it.
        If InvokeRequired Then
            Invoke(New System.ComponentModel.DoWorkEventHandler(AddressOf BackgroundWorker1_DoWork), sender, e)
            ' Without this exit the body would run a second time on the worker thread after the
            ' marshalled call returns.
            Exit Sub
        End If
        ' A TextBox1 value that begins with a double quote is cleared before the details are
        ' built.
        If TextBox1.Text.StartsWith("""") Then
            TextBox1.Text = ""
        End If

        ' The pane shows one row, so no selection or a multi-row selection leaves the previous
        ' details in place.
        If dgv.SelectedRows.Count <> 1 Then Exit Sub
        Thread.Sleep(10)
        ' Splits the description cell, for example "[05-ABCDEFG]**Spooler", into the code "05"
        ' (group 1) and the search name "Spooler" (group 2); the seven characters after the hyphen
        ' are not used.
        Dim mri As System.Text.RegularExpressions.Match = Regex.Match(dgv.Rows(dgv.SelectedRows(0).Index).Cells(2).Value.ToString(), "\[(..)\-.......\]\*\*(.*)")
        Dim tosearch As String = mri.Groups(2).Value
        Dim fulldesc As String = dgv.Rows(dgv.SelectedRows(0).Index).Cells(2).Value.ToString
        Dim defaultval As String = dgv.Rows(dgv.SelectedRows(0).Index).Cells(3).Value.ToString
        Dim reglastwrite As String = "Error.."

        Dim listx As String = mri.Groups(1).Value

        ' The code picks a property by name, so "05" reads list05 and its text becomes the first
        ' line of the pane.
        RichTextBox1.Text = CallByName(Me, "list" & listx, CallType.Get)
        If listx = "03" Or listx = "04" Then
            Try
                ' The default value is read from both the Wow6432Node view and the plain CLSID key
                ' and shown as "value32 / value64"; a missing key gives an empty side.
                Dim rgValue32 As String = CStr(Registry.GetValue("HKEY_CLASSES_ROOT\Wow6432Node\CLSID\" + tosearch, "", Nothing))
                Dim rgValue64 As String = CStr(Registry.GetValue("HKEY_CLASSES_ROOT\CLSID\" + tosearch, "", Nothing))
                RichTextBox1.Text &= vbCrLf & rgValue32 & " / " & rgValue64
                Dim rgKey As Microsoft.Win32.RegistryKey = _
                        Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" + tosearch, False)
                ' The Wow6432Node key is preferred for the write time, and the plain CLSID key is
                ' tried only when it does not exist; if neither exists the text stays "Error..".
                If rgKey IsNot Nothing Then
                    reglastwrite = commonShared.lastwritetime("HKCR", "Wow6432Node\CLSID\" + tosearch)
                Else
                    rgKey = _
                        Registry.ClassesRoot.OpenSubKey("CLSID\" + tosearch, False)
                    If rgKey IsNot Nothing Then
                        reglastwrite = commonShared.lastwritetime("HKCR", "CLSID\" + tosearch)
                    End If
                End If
                RichTextBox1.Text &= vbCrLf & etc_write_d & " : " & reglastwrite
                If rgKey IsNot Nothing Then rgKey.Close()

            Catch ex As Exception

            End Try

        ElseIf listx = "05" Then
            Dim starttype As String = ""
            Try
                Dim scservice As New ServiceController(tosearch)
                Dim rgKey As Microsoft.Win32.RegistryKey = _
                        Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\" + tosearch, False)
                Dim srvstart As String
                If rgKey IsNot Nothing Then
                    srvstart = CStr(rgKey.GetValue("Start", ""))
                    ' Start values 0, 1 and 2 all show as Auto, 3 as Manual, and anything else,
                    ' including a missing value read as an empty string, as Disabled.
                    If srvstart = "0" Or srvstart = "1" Or srvstart = "2" Then
                        srvstart = "Auto"
                    ElseIf srvstart = "3" Then
                        srvstart = "Manual"
                    Else
                        srvstart = "Disabled"
                    End If
                Else
                    srvstart = "Unknown"
                End If
                ' When the service key is missing, rgKey is Nothing here, so this call throws and
                ' control passes to the Catch, which retries without the registry key object or
                ' the description.
                Dim sdesc As String = CStr(rgKey.GetValue("Description", ""))

                ' A description of the form "@somefile,-123" is passed to
                ' ResourceStringEnumeration, and the string it returns replaces it.
                Dim mrx As System.Text.RegularExpressions.Match = Regex.Match(sdesc, "@.*,-\d+")
                If mrx.Success Then
                    Dim rs As New ResourceStringEnumeration
                    sdesc = rs.GetResourceString(sdesc)
                End If
                RichTextBox1.Text &= " (" & scservice.DisplayName & "/" & srvstart & "/" & scservice.Status.ToString() & ")" & vbCrLf _
                & sdesc
                scservice.Close()
                rgKey.Close()
            Catch ex As Exception
                Try
                    Dim scservice As New ServiceController(tosearch)
                    ' Registry.GetValue gives Nothing for a missing key or value, which CStr turns
                    ' into an empty string, so that case falls through to Disabled.
                    starttype = CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\" + tosearch, "Start", Nothing))
                    If starttype = "0" Or starttype = "1" Or starttype = "2" Then
                        starttype = "Auto"
                    ElseIf starttype = "3" Then
                        starttype = "Manual"
                    Else
                        starttype = "Disabled"
                    End If
                    RichTextBox1.Text &= " (" & scservice.DisplayName & "/" & starttype & "/" & scservice.Status.ToString() & ")"
                    scservice.Close()
                Catch ex2 As Exception
                End Try
            End Try
            ' This line sits outside both Try blocks, so it runs whichever service branch
            ' succeeded, or if both failed.
            RichTextBox1.Text &= vbCrLf & etc_write_d & " : " & commonShared.lastwritetime("HKLM", "SYSTEM\CurrentControlSet\Services\" + tosearch)
        ElseIf listx = "06" Then
            Try
                If cmdoutputstr.Length > 0 Then
                    Dim splittask() As String
                    ' Splitting on the closing task tag leaves one piece per task, and the piece
                    ' holding the comment "<!-- \name -->" is the one for this row.
                    splittask = Split(Me.cmdoutputstr, "</Task>")
                    For Each i As String In splittask
                        If i.Contains("<!-- \" & tosearch & " -->") Then
                            ' Without Singleline the dot stops at a line break, so a Description
                            ' that spans lines is not found; the loop stops at the first piece
                            ' with a match.
                            Dim m As System.Text.RegularExpressions.Match = Regex.Match(i, "\<Description\>(.*)\<\/Description\>")
                            If m.Success Then
                                RichTextBox1.Text &= vbCrLf & m.Groups(1).Value
                                Exit For
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                RichTextBox1.Text &= vbCrLf & ex.Message
            End Try
            Try
                Dim rgsubtask As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tree\" + tosearch, False)
                If rgsubtask IsNot Nothing Then
                    reglastwrite = commonShared.lastwritetime("HKLM", "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Schedule\TaskCache\Tree\" + tosearch)
                    RichTextBox1.Text &= vbCrLf & etc_write_d & " : " & reglastwrite
                    rgsubtask.Close()
                End If
            Catch ex As Exception

            End Try
        ElseIf listx = "14" Then
            RichTextBox1.Text &= vbCrLf & defaultval
            Try
                If System.IO.Directory.Exists(defaultval) Then
                    Dim starttype = System.IO.Directory.GetLastWriteTime(defaultval)
                    RichTextBox1.Text &= vbCrLf & etc_write_d & " : " & starttype
                End If
            Catch ex As Exception
            End Try
        ElseIf listx = "17" Then
            reglastwrite = commonShared.lastwritetime("HKCU", "Software\Microsoft\Internet Explorer\MenuExt\" + tosearch)
            RichTextBox1.Text &= vbCrLf & etc_write_d & " : " & reglastwrite
        ElseIf fulldesc.Contains("[18-EXTRABT]") Then
            RichTextBox1.Text &= vbCrLf & tosearch & vbCrLf & defaultval
        ElseIf listx = "20" Or listx = "21" Then
            'policy runs
            RichTextBox1.Text &= vbCrLf & etc_write_d & " : " & commonShared.lastwritetime("HKCR", Regex.Replace(tosearch, "^HKCR\\", ""))
        ElseIf listx = "37" Then
            RichTextBox1.Text &= vbCrLf & etc_write_d & " : " & commonShared.lastwritetime("HKLM", "SYSTEM\CurrentControlSet\Control\Session Manager\AppCertDlls")
        ElseIf listx = "22" Then
            ' Only lines longer than one character that do not start with "#" are shown, so
            ' comments and blank or one-character lines are skipped.
            If System.IO.File.Exists(Environ("windir") & "\system32\drivers\etc\hosts") Then
                Try
                    Dim count As Int32 = 0
                    Dim readtextfile As New System.IO.StreamReader(Environ("windir") & "\system32\drivers\etc\hosts")
                    Dim myline As String = readtextfile.ReadLine()

                    While Not myline Is Nothing
                        If myline.Length > 1 Then
                            If Not Strings.Left(myline, 1) = "#" Then
                                RichTextBox1.Text = RichTextBox1.Text & vbCrLf & myline
                                count += 1
                                ' Output stops at 100 shown lines, followed by three dot lines and
                                ' "more lines...".
                                If count = 100 Then
                                    RichTextBox1.Text &= vbCrLf & "." & vbCrLf & "." & vbCrLf & "." & vbCrLf & "more lines..."
                                    Exit While
                                End If
                            End If
                        End If
                        myline = readtextfile.ReadLine()
                    End While
                    readtextfile.Close()
                Catch ex As Exception

                End Try
            End If

        ElseIf listx = "50" Then
            ' list50 is also the property that supplied the first line, so the value is appended
            ' only when it differs from that text; the next three branches repeat this for their
            ' own list property.
            If defaultval <> list50 Then
                RichTextBox1.Text = RichTextBox1.Text & vbCrLf & defaultval
            End If
        ElseIf listx = "55" Then
            If defaultval <> list55 Then
                RichTextBox1.Text = RichTextBox1.Text & vbCrLf & defaultval
            End If
        ElseIf listx = "56" Then
            If defaultval <> list56 Then
                RichTextBox1.Text = RichTextBox1.Text & vbCrLf & defaultval
            End If
        ElseIf listx = "65" Then
            If defaultval <> list65 Then
                RichTextBox1.Text = RichTextBox1.Text & vbCrLf & defaultval
            End If

        ElseIf listx = "80" Then
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & String.Join(" , ", filter_arraylist.fakeexear.ToArray)

        ElseIf "66,68,40,13".Contains(listx) Then
                RichTextBox1.Text = RichTextBox1.Text & vbCrLf & defaultval
        ElseIf "98,45".Contains(listx) Then
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & fulldesc
        End If

        ' Finds drive paths that end in a dot and three letters. For "C:\a.exe D:\b.dll", the
        ' greedy run stops before the colon of "D:" and backs up to ".exe", giving "C:\a.exe";
        ' NextMatch then gives "D:\b.dll".
        mri = Regex.Match(defaultval, "([a-z]:\\.[^\<|\>|""|\*|\?|:|\/]*\.[a-z]{3})", RegexOptions.IgnoreCase)
        Dim readdfilepath As New List(Of String)
  
        While mri.Success
            ' For a shortcut, the target it points to is passed to getfileinfo first, and then the
            ' .lnk path itself.
            If mri.Value.ToString.ToLower.EndsWith(".lnk") Then
                Dim wShell As Object = CreateObject("WScript.Shell")
                Dim shortcut As Object
                shortcut = wShell.CreateShortcut(mri.Value)
                getfileinfo(shortcut.targetpath)
            End If

            getfileinfo(mri.Value)
            mri = mri.NextMatch
        End While

        Dim index As Integer = 0

        ' index holds the character offset where line i starts. Each step adds that line's length
        ' plus one for the line break, so on the second line the offset is the first line's length
        ' plus one.
        For i = 0 To RichTextBox1.Lines.Length - 1
            ' The first line is blue, but the checks below run on it as well, so a match there
            ' paints over the blue.
            If i = 0 Then
                RichTextBox1.Select(0, RichTextBox1.Lines(i).ToString.Length)
                RichTextBox1.SelectionColor = Color.Blue
            End If
            mri = Regex.Match(RichTextBox1.Lines(i).ToString, "[a-zA-Z]:\\.*\(MD5:.*\)")
            If mri.Success Then
                RichTextBox1.Select(index, RichTextBox1.Lines(i).ToString.Length)
                RichTextBox1.SelectionColor = Color.Brown
            End If

            mri = Regex.Match(RichTextBox1.Lines(i).ToString, "^" & etc_write_d & " : .*")
            If mri.Success Then
                RichTextBox1.Select(index, RichTextBox1.Lines(i).ToString.Length)
                RichTextBox1.SelectionColor = Color.Crimson
            End If

            index = index + RichTextBox1.Lines(i).ToString.Length + 1
            ' Everything from the start of the next line to the end is reset to black, so each
            ' line starts uncolored before its own checks.
            RichTextBox1.Select(index, RichTextBox1.Text.Length)
            RichTextBox1.SelectionColor = Color.Black
        Next
        Try
            ' Cell 1 may hold an Icon, which is converted to a bitmap; if the cast or conversion
            ' fails, the cell value is assigned to the picture box as it is.
            Dim ico As System.Drawing.Icon = dgv.SelectedRows(0).Cells(1).Value
            Dim bmp As Bitmap = ico.ToBitmap
            PictureBox1.Image = bmp
        Catch ex As Exception
            PictureBox1.Image = dgv.SelectedRows(0).Cells(1).Value
        End Try


    End Sub

    ''' <summary>
    ''' Appends 1 to 40 dots to titletext, one more on each tick; after 40 the count wraps back to
    ''' 1.
    ''' </summary>
    Private Sub dotTimer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dotTimer2.Tick
        dotint = dotint + 1
        If dotint > 40 Then dotint = 1
        Text = titletext & " " & StrDup(dotint, ".")
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' Stopping the timer leaves the title with whatever number of dots it had on the last
        ' tick.
        dotTimer2.Enabled = False
    End Sub
End Class
