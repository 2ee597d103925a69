Imports Microsoft.Win32

Partial Public Class toolForm2
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------
    Private Sub uninstalllist()

        For n As Integer = 1 To 20
            If dgv2.Columns.Count = 1 Then
                Exit For
            Else
                dgv2.Columns.RemoveAt(1)
            End If
        Next

        tdwidth = New String() {"30", "50", "20"}
        tdtitle = New String() {"DisplayName", "UninstallString", "RegistryKey"}
        If tdwidth.Length <> tdtitle.Length Then
            MsgBox("error column")
            Exit Sub
        End If

        For i As Integer = 0 To tdwidth.Length - 1
            dgv2.Columns.Add(i, tdtitle(i).ToString)
            dgv2.Columns(i + 1).Width = (Width - 70) / 100 * tdwidth(i).ToString
        Next
        dgv2.Rows.Clear()

        result = commonShared.ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 162)
        ' The same list as Programs and Features: 64-bit, 32-bit and per-user installs. Keys with
        ' no DisplayName are hidden there and left out here.
        For Each regpath As String In New String() {"HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", "HKLM\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall", "HKCU\Software\Microsoft\Windows\CurrentVersion\Uninstall"}
            Dim regkey As RegistryKey = hivekey(Strings.Left(regpath, 4)).OpenSubKey(Mid(regpath, 6), False)
            If regkey IsNot Nothing Then
                For Each sk As String In regkey.GetSubKeyNames()
                    Dim subregkey As RegistryKey = regkey.OpenSubKey(sk, False)
                    If subregkey IsNot Nothing Then
                        Dim displayname As String = CStr(subregkey.GetValue("DisplayName", ""))
                        If displayname.Length > 0 Then
                            dgv2.Rows.Add(result, displayname, subregkey.GetValue("UninstallString", "N.A"), regpath & "\" & sk)
                        End If
                    End If
                Next
            End If
        Next

        dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        dgv2.ClearSelection()
    End Sub

    ''' <summary>
    ''' The root key of a short or long hive name.
    ''' </summary>
    Private Function hivekey(ByVal hive As String) As RegistryKey
        Select Case hivehandle(hive)
            Case &H80000000
                Return Registry.ClassesRoot
            Case &H80000001
                Return Registry.CurrentUser
            Case &H80000003
                Return Registry.Users
            Case Else
                Return Registry.LocalMachine
        End Select
    End Function

    ''' <summary>
    ''' Adds the paths (relative to hive) of every key below regpath that has no subkeys; with
    ''' withparents, the keys that have subkeys are added too.
    ''' </summary>
    Private Sub listallsubkeys(ByVal lst As List(Of String), ByVal hive As String, ByVal regpath As String, ByVal withparents As Boolean)
        Try
            Dim adKey As RegistryKey = hivekey(hive).OpenSubKey(regpath, False)
            If adKey IsNot Nothing Then
                For Each subKey As String In adKey.GetSubKeyNames()
                    Dim child As RegistryKey = adKey.OpenSubKey(subKey, False)
                    If child Is Nothing OrElse child.SubKeyCount = 0 Then
                        lst.Add(regpath & "\" & subKey)
                    Else
                        If withparents Then lst.Add(regpath & "\" & subKey)
                        listallsubkeys(lst, hive, regpath & "\" & subKey, withparents)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Two hex digits to the character they code, e.g. "41" gives "A".
    ''' </summary>
    Private Function HexToString(ByVal hexpair As String) As String
        Return ChrW(Convert.ToInt32(hexpair, 16))
    End Function

    Private Function GetLongPath(ByVal shortPath As String) As String
        Dim lsb As New System.Text.StringBuilder(255)
        GetLongPathName(shortPath, lsb, lsb.Capacity)
        Return lsb.ToString()
    End Function

    ''' <summary>
    ''' Returns "" when the key is missing or reading throws, as Form1's rvkvalue_hkcu does.
    ''' </summary>
    Private Shared Function rvkvalue_hklm(ByVal keyname As String, ByVal valuename As String) As String
        Return Form1.rvkvalue(Registry.LocalMachine, keyname, valuename)
    End Function

    ''' <summary>
    ''' Copies the current list, one tab-separated line a row, to the clipboard and saves it to
    ''' log\[list name]_[time].txt.
    ''' </summary>
    Private Sub savelog()
        Dim lines As New List(Of String)
        For Each row As DataGridViewRow In dgv2.Rows
            Dim cells As New List(Of String)
            For i As Integer = 1 To dgv2.ColumnCount - 1
                cells.Add(CStr(row.Cells(i).Value))
            Next
            lines.Add(String.Join(vbTab, cells.ToArray))
        Next
        savelist(Me.Text, lines)
    End Sub

End Class
