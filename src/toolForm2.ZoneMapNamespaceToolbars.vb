' Fills the shared grid dgv2 with one of five lists: zone-map domain entries, desktop and
' control-panel namespace keys, SharedDLLs value names, loaded modules grouped by process, and
' CLSIDs registered under one implemented category. Each list routine keeps only column 0,
' rebuilds the other columns from the parallel tdwidth and tdtitle arrays, and clears the rows. It
' then adds rows whose first cell is the icon held in the shared field result. All routines except
' loaddll then sort on column 1. Each button handler runs its list routine first, then calls
' colorset, copies the button text to the caption and attaches reg_menu.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.Win32
Imports System.Management
Imports System.ServiceProcess
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.Collections.Generic

Partial Public Class toolForm2
	Inherits System.Windows.Forms.Form

	Private Sub zonemaplist()
		' Column 1 is removed repeatedly so that later columns shift down into it, until only the
		' icon column 0 is left; at most 20 columns are removed per call.
		For i As Integer = 1 To 20
			If dgv2.Columns.Count = 1 Then Exit For
			dgv2.Columns.RemoveAt(1)
		Next
		tdwidth = {"30", "20", "10", "40"}
		tdtitle = {"Domain", "SubDomain", "Type", "RegistryKey"}
		If tdwidth.Length <> tdtitle.Length Then
			MsgBox("error column")
		Else
			For c As Integer = 0 To tdwidth.Length - 1
				' The new column goes in at index c+1 because column 0 is kept, so the width line
				' below addresses c+1.
				dgv2.Columns.Add(c, tdtitle(c).ToString)
				' Width is a percentage of the form width less 66, with tdwidth converted from
				' string; for a form 866 wide, 800 / 100 * 30 gives 240 for Domain.
				dgv2.Columns(c + 1).Width = (Me.Width - 66) / 100 * tdwidth(c).ToString
			Next
			dgv2.Rows.Clear()
			Dim zoneType As String = ""
			Dim lst As New List(Of String)
			' Only leaf keys are collected, as full paths relative to HKCU, so a domain key that
			' has subdomain subkeys shows up only through those subkeys.
			listallsubkeys(lst, "Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains")
			Dim s1 As String = ""
			Dim s2 As String = ""
			Dim rval As Object
			For Each s As String In lst
				' Strips the fixed prefix, leaving "domain" or "domain\subdomain" for splitting
				' and for the registry lookups below.
				s = Replace(s, "Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\", "")
				' Lookup order is http, then https, then *; the first non-empty value decides the
				' zone, and a missing value yields the default "".
				rval = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\" & s, "http", "")
				If rval.ToString.Length = 0 Then
					rval = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\" & s, "https", "")
					If rval.ToString.Length = 0 Then
						rval = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\" & s, "*", "")
					End If
				End If
				' Only 2 and 4 are given a label and an icon here; other zones get none.
				If rval = "2" Then
					zoneType = "Trust"
					result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 13)
				ElseIf rval = "4" Then
					zoneType = "Deny"
					result = iconnull()
				Else
					zoneType = ""
					result = iconnull()
				End If
				' Rows without any of the three values are still listed, marked "(Empty)", so that
				' every leaf key found appears in the grid.
				If rval.ToString.Length > 0 Then
					' s1 keeps the text before the first backslash; for "example.com\www" it is
					' "example.com".
					s1 = Regex.Replace(s, "\\.*", "")
					' Reversing, cutting at the first backslash and reversing back keeps the text
					' after the last backslash, so "example.com\www" gives "www".
					s2 = StrReverse(s)
					s2 = Regex.Replace(s2, "\\.*", "")
					s2 = StrReverse(s2)
					' With no backslash, s1 and s2 both equal the whole name, so the subdomain is
					' blanked rather than repeating the domain.
					If s1 = s2 Then s2 = ""
					dgv2.Rows.Add(result, s1, s2, zoneType, "HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\" & s)
				Else
					result = iconnull()
					dgv2.Rows.Add(result, "(Empty)", "(Empty)", "(Empty)", "HKCU\Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains\" & s)
				End If
			Next
			dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
			dgv2.ClearSelection()
		End If
	End Sub
	''' <summary>
	''' Appends to lst every leaf key below regpath in HKCU and returns nothing; the caller supplies
	''' the list.
	''' </summary>
	Private Sub listallsubkeys(ByVal lst As List(Of String), ByVal regpath As String)
		Dim sublist As New List(Of String)
		Try
			' A key that cannot be opened or read is skipped silently, and so is its whole branch,
			' because the outer Catch leaves sublist empty.
			Dim adKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(regpath, False)
			If Not adKey Is Nothing Then
				Dim subkeyNames() As String = adKey.GetSubKeyNames()
				adKey.Close()

				For Each subKey As String In subkeyNames
					Try
						adKey = My.Computer.Registry.CurrentUser.OpenSubKey(regpath & "\" & subKey, False)
						' If the subkey cannot be opened, adKey is Nothing, SubKeyCount throws,
						' and the inner Catch skips only that subkey.
						If adKey.SubKeyCount = 0 Then
							lst.Add(regpath & "\" & subKey)
						Else
							sublist.Add(regpath & "\" & subKey)
						End If
						adKey.Close()
					Catch ex As Exception
					End Try
				Next
			End If
		Catch ex As Exception
		End Try
		' Recursion starts only after the parent key is closed, so leaves of this level are added
		' before those of deeper levels in each branch.
		For Each item In sublist
			listallsubkeys(lst, item)
		Next
	End Sub
	Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
		' The grid is filled before the button colour and form title change. Sender must be a
		' Button, or btn.Text fails.
		zonemaplist()
		Dim btn As Button = TryCast(sender, Button)
		colorset(btn)
		Me.Text = btn.Text
		dgv2.ContextMenuStrip = reg_menu
	End Sub

	''' <summary>
	''' Lists each subkey name and its default value under three HKLM namespace roots, one after the
	''' other, all rows sharing a single icon.
	''' </summary>
	Private Sub namespacelist()
		For i As Integer = 1 To 20
			If dgv2.Columns.Count = 1 Then Exit For
			dgv2.Columns.RemoveAt(1)
		Next
		tdwidth = {"40", "50", "10"}
		tdtitle = {"KeyName", "Value", "RegistryKey"}
		If tdwidth.Length <> tdtitle.Length Then
			MsgBox("error column")
		Else
			For c As Integer = 0 To tdwidth.Length - 1
				dgv2.Columns.Add(c, tdtitle(c).ToString)
				dgv2.Columns(c + 1).Width = (Me.Width - 66) / 100 * tdwidth(c).ToString
			Next
			dgv2.Rows.Clear()
			Try
				' The fallback icon from iconnull is used if extraction throws.
				result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 34)
			Catch ex As Exception
				result = iconnull()
			End Try
			Dim regpath As String = ""
			Dim regkey As RegistryKey
			Dim sk As RegistryKey
			Dim keyname As String
			Dim v As String
			regpath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Desktop\NameSpace"
			regkey = My.Computer.Registry.LocalMachine.OpenSubKey(regpath, False)
			If Not regkey Is Nothing Then
				Dim lst() As String = regkey.GetSubKeyNames()
				For Each keyname In lst
					sk = My.Computer.Registry.LocalMachine.OpenSubKey(regpath & "\" & keyname, False)
					Try
						' A subkey that fails to open leaves sk as Nothing, so GetValue throws and
						' that row is skipped.
						v = sk.GetValue("", "")
						dgv2.Rows.Add(result, keyname, v, "HKLM\" & regpath & "\" & keyname)
					Catch ex As Exception
					End Try
					If Not sk Is Nothing Then sk.Close()
				Next
				regkey.Close()
			End If
			keyname = ""
			v = ""
			' Same walk as above, for the Wow6432Node copy of the desktop namespace.
			regpath = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Explorer\Desktop\NameSpace"
			regkey = My.Computer.Registry.LocalMachine.OpenSubKey(regpath, False)
			If Not regkey Is Nothing Then
				Dim lst() As String = regkey.GetSubKeyNames()
				For Each keyname In lst
					sk = My.Computer.Registry.LocalMachine.OpenSubKey(regpath & "\" & keyname, False)
					Try
						v = sk.GetValue("", "")
						dgv2.Rows.Add(result, keyname, v, "HKLM\" & regpath & "\" & keyname)
					Catch ex As Exception
					End Try
					If Not sk Is Nothing Then sk.Close()
				Next
				regkey.Close()
			End If
			' Same walk again, for the control-panel namespace.
			regpath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\ControlPanel\NameSpace"
			regkey = My.Computer.Registry.LocalMachine.OpenSubKey(regpath, False)
			If Not regkey Is Nothing Then
				Dim lst() As String = regkey.GetSubKeyNames()
				For Each keyname In lst
					sk = My.Computer.Registry.LocalMachine.OpenSubKey(regpath & "\" & keyname, False)
					Try
						v = sk.GetValue("", "")
						dgv2.Rows.Add(result, keyname, v, "HKLM\" & regpath & "\" & keyname)
					Catch ex As Exception
					End Try
					If Not sk Is Nothing Then sk.Close()
				Next
				regkey.Close()
			End If
			dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
			dgv2.ClearSelection()
		End If
	End Sub

	Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
		namespacelist()
		Dim btn As Button = TryCast(sender, Button)
		colorset(btn)
		Me.Text = btn.Text
		dgv2.ContextMenuStrip = reg_menu
	End Sub

	''' <summary>
	''' Lists the value names under both SharedDLLs keys, Wow6432Node first, then the native one.
	''' </summary>
	Private Sub sharedllslist()
		For i As Integer = 1 To 20
			If dgv2.Columns.Count = 1 Then Exit For
			dgv2.Columns.RemoveAt(1)
		Next
		tdwidth = {"80", "20"}
		tdtitle = {"FileName", "RegistryKey||Value"}
		If tdwidth.Length <> tdtitle.Length Then
			MsgBox("error column")
		Else
			For c As Integer = 0 To tdwidth.Length - 1
				dgv2.Columns.Add(c, tdtitle(c).ToString)
				dgv2.Columns(c + 1).Width = (Me.Width - 66) / 100 * tdwidth(c).ToString
			Next
			dgv2.Rows.Clear()

			result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 72)

			Dim regkey As RegistryKey
			regkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\SharedDLLs", False)
			Dim n As String
			If Not regkey Is Nothing Then
				Dim lst() As String = regkey.GetValueNames()
				For Each n In lst
					Try
						' The last column joins the key path and the value name with "||",
						' matching the title "RegistryKey||Value".
						dgv2.Rows.Add(result, n, "HKLM\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\SharedDLLs||" & n)
					Catch ex As Exception
					End Try
				Next
			End If
			regkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDLLs", False)
			If Not regkey Is Nothing Then
				Dim lst() As String = regkey.GetValueNames()
				For Each n In lst
					Try
						dgv2.Rows.Add(result, n, "HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDLLs||" & n)
					Catch ex As Exception
					End Try
				Next
			End If
			dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
			dgv2.ClearSelection()
		End If
	End Sub

	Private Sub Button07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		sharedllslist()
		Dim btn As Button = TryCast(sender, Button)
		colorset(btn)
		Me.Text = btn.Text
		dgv2.ContextMenuStrip = reg_menu
	End Sub

	''' <summary>
	''' Builds one header row per process, holding its main module path and PID, followed by one " -
	''' path" row for each module it has loaded.
	''' </summary>
	Private Sub loaddll()
		Try
			' The icon is loaded before the columns are rebuilt; module rows keep this icon.
			result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 49)
		Catch ex As Exception
			result = iconnull()
		End Try
		For i As Integer = 1 To 20
			If dgv2.Columns.Count = 1 Then Exit For
			dgv2.Columns.RemoveAt(1)
		Next
		tdwidth = {"100"}
		tdtitle = {"ProcessName(PID) - DLL Loaded"}
		If tdwidth.Length <> tdtitle.Length Then
			MsgBox("error column")
		Else
			For c As Integer = 0 To tdwidth.Length - 1
				dgv2.Columns.Add(c, tdtitle(c).ToString)
				dgv2.Columns(c + 1).Width = (Me.Width - 66) / 100 * tdwidth(c).ToString
			Next
			dgv2.Rows.Clear()

			Dim piall As Array = System.Diagnostics.Process.GetProcesses
			Dim pmm As ProcessModuleCollection
			For Each psingle As Process In piall
				' A process whose MainModule cannot be read adds no rows at all. If Modules fails
				' after the header is added, the header stays and its module rows are cut short.
				Try
					dgv2.Rows.Add(result, psingle.MainModule.FileName & "(PID:" & psingle.Id & ")")
					' The new header row is the last one, so colouring index Count - 1 marks the
					' process line.
					dgv2.Rows(dgv2.Rows.Count - 1).DefaultCellStyle.BackColor = Color.Aqua
					pmm = psingle.Modules
					For Each pm As ProcessModule In pmm
						dgv2.Rows.Add(result, " - " & pm.FileName)
					Next
				Catch ex As Exception
				End Try
			Next
			Dim exePath As String = ""
			' Second pass: for each row, remove the "(PID:...)" suffix and, if the remaining text
			' is an existing file, use that file's associated icon. For example,
			' "C:\app.exe(PID:42)" becomes "C:\app.exe".
			For i As Integer = 0 To dgv2.Rows.Count - 1
				exePath = dgv2.Rows(i).Cells(1).Value
				exePath = Regex.Replace(exePath, "\(PID:.*\)", "")
				Try
					If System.IO.File.Exists(exePath) Then
						result = System.Drawing.Icon.ExtractAssociatedIcon(exePath)
						dgv2.Rows(i).Cells(0).Value = result
					End If
				Catch ex As Exception
				End Try
			Next
			' No sort here, because sorting would separate module rows from their process header.
			dgv2.ClearSelection()
		End If
	End Sub


	Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		loaddll()
		Dim btn As Button = TryCast(sender, Button)
		colorset(btn)
		Me.Text = btn.Text
		dgv2.ContextMenuStrip = reg_menu
	End Sub

	''' <summary>
	''' Scans every CLSID under HKCR and keeps those that have the listed Implemented Categories
	''' subkey. Each kept CLSID shows its default value as name and its InprocServer32 default as
	''' path, or "N.A" when that key is absent.
	''' </summary>
	Private Sub taskbartoolbar()
		For i As Integer = 1 To 20
			If dgv2.Columns.Count = 1 Then Exit For
			dgv2.Columns.RemoveAt(1)
		Next
		tdwidth = {"30", "50", "20"}
		tdtitle = {"DisplayName", "FilePath", "RegistryKey"}
		If tdwidth.Length <> tdtitle.Length Then
			MsgBox("error column")
		Else
			For c As Integer = 0 To tdwidth.Length - 1
				dgv2.Columns.Add(c, tdtitle(c).ToString)
				dgv2.Columns(c + 1).Width = (Me.Width - 66) / 100 * tdwidth(c).ToString
			Next
			dgv2.Rows.Clear()

			result = ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 39)

			Dim regkey0, regkey1, regkey2, regkey3 As RegistryKey
			regkey0 = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID", False)
			If Not regkey0 Is Nothing Then
				Dim lst() As String = regkey0.GetSubKeyNames()
				For Each item As String In lst
					regkey1 = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID" & "\" & item & "\Implemented Categories\{00021492-0000-0000-C000-000000000046}", False)
					If Not regkey1 Is Nothing Then
						' The CLSID key is reopened to read its default value, which becomes the
						' display name.
						regkey2 = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID" & "\" & item, False)
						Dim toolbarname As String = regkey2.GetValue("")
						regkey3 = My.Computer.Registry.ClassesRoot.OpenSubKey("CLSID" & "\" & item & "\InprocServer32", False)
						Dim toolbarpath As String = "N.A"
						If Not regkey3 Is Nothing Then toolbarpath = regkey3.GetValue("")
						dgv2.Rows.Add(result, toolbarname, toolbarpath, "HKCR\CLSID\" & item)
						regkey1.Close()
						regkey2.Close()
						If Not regkey3 Is Nothing Then regkey3.Close()
					End If
				Next
				regkey0.Close()
			End If
			dgv2.Sort(dgv2.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
			dgv2.ClearSelection()
		End If
	End Sub

	''' <summary>
	''' Runs the same sequence as the other buttons: fill the grid, then colorset, caption and
	''' reg_menu.
	''' </summary>
	Private Sub Button06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button06.Click
		taskbartoolbar()
		Dim btn As Button = TryCast(sender, Button)
		colorset(btn)
		Me.Text = btn.Text
		dgv2.ContextMenuStrip = reg_menu
	End Sub

End Class
