Imports Microsoft.Win32
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices.ComTypes

''' <summary>
''' Helpers that Form1 and toolForm2 share: icons from a file, the last write time of a
''' registry key, the grid's double buffering and opening an address in the browser.
''' </summary>
Public Module commonShared

    Private Declare Auto Function ShellExtractIcon Lib "shell32.dll" Alias "ExtractIcon" (ByVal hInst As IntPtr, ByVal lpszExeFileName As String, ByVal nIconIndex As Integer) As IntPtr
    Private Declare Auto Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' The icon at index of the file (an .exe, .dll or .ico), or Nothing where it can't be read.
    ''' </summary>
    Public Function ExtractIcon(ByVal file As String, ByVal index As Integer) As Icon
        Try
            Dim hIcon As IntPtr = ShellExtractIcon(Runtime.InteropServices.Marshal.GetHINSTANCE(GetType(commonShared).Module), file, index)
            ' 0 means no icon at that index and 1 that the file is no icon source.
            If hIcon.ToInt64 > 1 Then
                Dim ico As Icon = CType(Icon.FromHandle(hIcon).Clone, Icon)
                DestroyIcon(hIcon)
                Return ico
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The last write time of hive ("HKCR", "HKCU" or "HKLM") \ subkey as text, or an error text.
    ''' </summary>
    Public Function lastwritetime(ByVal hive As String, ByVal subkey As String) As String
        Dim hKey As Integer
        Select Case hive
            Case "HKCR"
                hKey = &H80000000
            Case "HKCU"
                hKey = &H80000001
            Case "HKLM"
                hKey = &H80000002
            Case Else
                Return "Error.."
        End Select
        Try
            Dim phkResult As IntPtr
            If toolForm2.RegOpenKeyEx(hKey, subkey, 0, toolForm2.KEY_QUERY_VALUE, phkResult) <> 0 Then Return "Error.."
            Dim ft As FILETIME
            toolForm2.RegQueryInfoKey(phkResult.ToInt32, Nothing, 0, 0, 0, 0, 0, 0, 0, 0, 0, ft)
            toolForm2.RegCloseKey(phkResult)
            Return toolForm2.FileTimeToDateTime(ft).ToString
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Sets the grid's protected DoubleBuffered, so large lists redraw without flicker.
    ''' </summary>
    <Extension()>
    Public Sub DoubleBuffered(ByVal dgv As DataGridView, ByVal setting As Boolean)
        GetType(DataGridView).GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(dgv, setting, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the address in the default web browser.
    ''' </summary>
    Public Sub process_start(ByVal url As String)
        Try
            Process.Start(url)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies a list, headed by its title, to the clipboard and saves it to
    ''' log\[title]_[time].txt next to SeldaNor.exe.
    ''' </summary>
    Public Sub savelist(ByVal title As String, ByVal lines As List(Of String))
        Dim text As String = title & vbCrLf & String.Join(vbCrLf, lines.ToArray)
        Try
            Clipboard.SetText(text)
        Catch ex As Exception
        End Try
        IO.Directory.CreateDirectory(Application.StartupPath & "\log")
        IO.File.WriteAllText(Application.StartupPath & "\log\" & common.search_str_replace(title) & "_" & Now.ToString("yyyyMMddHHmmss") & ".txt", text)
    End Sub

    ''' <summary>
    ''' One value as a line of a .reg file, e.g. "name"="text", @=dword:00000001 or
    ''' "name"=hex(2):25,00,... for an expandable string.
    ''' </summary>
    Public Function regvaltext(ByVal rk As RegistryKey, ByVal name As String) As String
        Dim v As Object = rk.GetValue(name, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames)
        Dim n As String = """" & name.Replace("\", "\\").Replace("""", "\""") & """"
        If name = "" Then n = "@"
        Dim b() As Byte
        Dim t As String
        Select Case rk.GetValueKind(name)
            Case RegistryValueKind.DWord
                Return n & "=dword:" & CInt(v).ToString("x8")
            Case RegistryValueKind.Binary
                b = v
                t = "hex:"
            Case RegistryValueKind.QWord
                b = BitConverter.GetBytes(CLng(v))
                t = "hex(b):"
            Case RegistryValueKind.ExpandString
                b = System.Text.Encoding.Unicode.GetBytes(v & vbNullChar)
                t = "hex(2):"
            Case RegistryValueKind.MultiString
                b = System.Text.Encoding.Unicode.GetBytes(String.Join(vbNullChar, CType(v, String())) & vbNullChar & vbNullChar)
                t = "hex(7):"
            Case Else
                Return n & "=""" & CStr(v).Replace("\", "\\").Replace("""", "\""") & """"
        End Select
        Return n & "=" & t & BitConverter.ToString(b).Replace("-", ",").ToLower
    End Function

    ''' <summary>
    ''' One value with its key's header line, as a block of a .reg file.
    ''' </summary>
    Public Function regvalblock(ByVal rk As RegistryKey, ByVal fullname As String, ByVal name As String) As String
        Return "[" & fullname & "]" & vbCrLf & regvaltext(rk, name) & vbCrLf
    End Function

    ''' <summary>
    ''' The key (named as "HKEY_CURRENT_USER\...") with its values and all its subkeys as .reg text.
    ''' </summary>
    Public Function regkeytext(ByVal rk As RegistryKey, ByVal fullname As String) As String
        Dim s As String = "[" & fullname & "]" & vbCrLf
        For Each n As String In rk.GetValueNames
            s &= regvaltext(rk, n) & vbCrLf
        Next
        For Each sk As String In rk.GetSubKeyNames
            s &= vbCrLf & regkeytext(rk.OpenSubKey(sk, False), fullname & "\" & sk)
        Next
        Return s
    End Function

End Module
