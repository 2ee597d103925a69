' Builds the startup-scan grid. It gathers running processes, autostart registry values, browser
' add-ons, services, scheduled tasks, startup folders, shell menu entries, browser profile
' extensions and several configuration values into rows of dgv. Every row has the same layout:
' cell 0 is a Boolean tick, cell 1 is an icon, cell 2 is a label of the form "[NN-TAG]**name", and
' cell 3 is a path or value. Many sections write into the row added just before them, so the order
' of steps matters. After collecting, the method sorts by label, drops duplicates, assigns icons
' and colours, and appends error rows. It then builds one checkbox per section number and a
' per-section count summary in RichTextBox1.
Imports System.Text.RegularExpressions
Imports System.Management
Imports Microsoft.Win32
Imports System.IO
Imports System.Security
Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits Form

#Region "collected_info"

    ''' <summary>
    ''' Runs the whole scan in one pass. Each section catches its own failures and adds them to
    ''' errorlist, so one unreadable key does not stop later sections. The sections all share dgv,
    ''' list20_arrayoutput, regRun_key and regkey_current/local/local6432. The status text in
    ''' frm3labelstring changes before each phase, and the thread then sleeps for lbl_timer
    ''' milliseconds.
    ''' </summary>
    Private Sub filecreate()
        ' Gives the pointer width of the running process in bits. An IntPtr of 4 bytes gives 4 * 8
        ' = 32, and one of 8 bytes gives 64. Only the value 64 enables the extra Wow6432Node reads
        ' in the Winlogon and AppInit sections.
        Dim processbits As Integer = Marshal.SizeOf(GetType(IntPtr)) * 8
        ' Scratch list reused by many sections: startup folder paths, shell key paths, typed URLs,
        ' zone names and finally the duplicate keys. Each user clears it first, because leftovers
        ' from an earlier section would leak into the next join.
        Dim list20_arrayoutput As New List(Of String)
        ' Collects the executable paths of running processes for which fakeexe returned True. They
        ' are written into the [80-FAKEEXE] row near the end of the scan.
        Dim aq As New List(Of String)
        ' Each entry starts with a bracketed two-character section code followed by " - ", for
        ' example "[05] - message". The error-row loop at the end splits entries on exactly that
        ' shape, and entries in any other shape are not shown.
        Dim errorlist As New List(Of String)
        ' Stays Nothing through the whole collection phase, so every row added with it has an
        ' empty icon cell. The icon loop later treats an empty cell as "look up an icon from the
        ' path". Rows added with a resource image keep that image.
        Dim ProcessIcon As System.Drawing.Icon = Nothing
        frm3labelstring = "Process..."
        System.Threading.Thread.Sleep(lbl_timer)
        Try
            ' Enumerates Win32_Process instances through WMI. The Name, ExecutablePath and
            ' ProcessId properties are read into an array in that order, so index 1 below is
            ' always ExecutablePath.
            Dim mc As New ManagementClass("\root\cimv2:Win32_Process")
            Dim moc As ManagementObjectCollection = mc.GetInstances()
            Dim mo As ManagementObject
            For Each mo In moc
                Dim procParam As PropertyDataCollection = mo.Properties
                Dim myParamArray As PropertyData() = New PropertyData() {procParam.Item("Name"), procParam.Item("ExecutablePath"), procParam.Item("ProcessId") _
                                    }
                ' Processes whose executable path WMI cannot report come back with a Nothing
                ' value. They are skipped entirely, so they get neither a row nor a fakeexe check.
                If myParamArray(1).Value IsNot Nothing Then
                    ' The file name without extension is lowercased before the lookup in bf00. For
                    ' example, "C:\Apps\Tool.EXE" is looked up as "tool". Only names not found
                    ' there get a row.
                    Dim filenamex As String = System.IO.Path.GetFileNameWithoutExtension(myParamArray(1).Value)
                    '=======================
                    If bf00.IndexOf(filenamex.ToLower) = -1 Then
                        ' Process rows start unticked (cell 0 False) and are coloured red. They
                        ' belong to group 00, whose section checkbox is also forced unticked
                        ' later.
                        dgv.Rows.Add(False, ProcessIcon, "[00-PROCESS]**" & filenamex, myParamArray(1).Value)
                        dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Red
                    End If
                    ' The fakeexe check runs for every process that has a path, whether or not a
                    ' row was added above.
                    If fakeexe(myParamArray(1).Value) Then aq.Add(myParamArray(1).Value)
                End If
            Next
        Catch err As Exception
            ' The first StackTrace is replaced at once by one built from the caught exception,
            ' with file information. The deepest frame then gives the line and column recorded for
            ' section [00].
            Dim stackTrace1 As New StackTrace(True)
            stackTrace1 = New StackTrace(e:=err, fNeedFileInfo:=True)
            ' Produces, for example, "[00] -  L30/C17 message". The double space means the message
            ' part split out later begins with a space.
            errorlist.Add("[00] -  L" & stackTrace1.GetFrame(stackTrace1.FrameCount - 1).GetFileLineNumber.ToString & "/C" & stackTrace1.GetFrame(stackTrace1.FrameCount - 1).GetFileColumnNumber.ToString & " " & err.Message)
        End Try
        '===============================
        frm3labelstring = "Start-up..."
        System.Threading.Thread.Sleep(lbl_timer)
        '=================== 
        'REGISTRY RUN 
        '=================== 
        Dim regRun As String = ""
        ' One RegistryKey variable is shared by all Run, RunOnce, BHO, policy and similar blocks.
        ' Each block reassigns it before use.
        Dim regRun_key As RegistryKey

        'Windows\CurrentVersion\Run 
        regRun = "Software\Microsoft\Windows\CurrentVersion\Run"
        Try
            ' Every registry key in this method is opened with writable set to False, so the scan
            ' only reads.
            regRun_key = Registry.CurrentUser.OpenSubKey(regRun, False)
            If regRun_key IsNot Nothing Then

                ' Each value name under the Run key becomes one row, with its data as the path
                ' cell. An empty value name is the key's default value; it is shown as "(Empty
                ' Name)" with a pink label cell so it stands out.
                Dim arrNames() As String = regRun_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regRun_name As String = arrNames(i)
                    Dim regRun_value As String
                    ' GetValue returns Object, and assigning it to a String relies on Option
                    ' Strict Off. A value type that cannot be converted to String throws, and the
                    ' surrounding Catch then records it as a section error.
                    regRun_value = regRun_key.GetValue(regRun_name)
                    If regRun_name.Length = 0 Then
                        dgv.Rows.Add(True, ProcessIcon, "[01-HKCUREG]**(Empty Name)", regRun_value)
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.Pink
                    Else
                        dgv.Rows.Add(True, ProcessIcon, "[01-HKCUREG]**" & regRun_name, regRun_value)
                    End If
                Next
            End If
        Catch Err As Exception
            ' Registry errors carry the key path in parentheses, so the error row shows which
            ' location failed.
            errorlist.Add("[01] - " & Err.Message & " (" & regRun & ")")
        End Try

        '============================ 
        regRun = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
        Try
            ' Same procedure as the per-user Run key, but for the machine hive, labelled section
            ' 02.
            regRun_key = Registry.LocalMachine.OpenSubKey(regRun, False)
            If regRun_key IsNot Nothing Then
                Dim arrNames() As String = regRun_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regRun_name As String = arrNames(i)
                    Dim regRun_value As String
                    regRun_value = regRun_key.GetValue(regRun_name)
                    If regRun_name.Length = 0 Then
                        dgv.Rows.Add(True, ProcessIcon, "[02-HKLMREG]**(Empty Name)", regRun_value)
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.Pink
                    Else
                        dgv.Rows.Add(True, ProcessIcon, "[02-HKLMREG]**" & regRun_name, regRun_value)
                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[02] - " & Err.Message & " (" & regRun & ")")
        End Try
        '============================
        Try
            ' Reads the 32-bit registry view of the machine Run key. It uses the same [02-HKLMREG]
            ' label and [02] error code as the 64-bit view, so its rows sort into the same
            ' section.
            regRun = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run"
            regRun_key = Registry.LocalMachine.OpenSubKey(regRun, False)
            If regRun_key IsNot Nothing Then
                Dim arrNames() As String = regRun_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regRun_name As String = arrNames(i)
                    Dim regRun_value As String
                    regRun_value = regRun_key.GetValue(regRun_name)
                    If regRun_name.Length = 0 Then
                        dgv.Rows.Add(True, ProcessIcon, "[02-HKLMREG]**(Empty Name)", regRun_value)
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.Pink
                    Else
                        dgv.Rows.Add(True, ProcessIcon, "[02-HKLMREG]**" & regRun_name, regRun_value)
                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[02] - " & Err.Message & " (" & regRun & ")")
        End Try

        'Windows\CurrentVersion\RunOnce 
        Try
            ' The machine RunOnce keys use sections 26 (64-bit view) and 27 (Wow6432Node view).
            ' The per-user RunOnce key below uses 28, so each of the three locations has its own
            ' section number.
            regRun = "SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
            regRun_key = Registry.LocalMachine.OpenSubKey(regRun, False)
            If regRun_key IsNot Nothing Then
                Dim arrNames() As String = regRun_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regRun_name As String = arrNames(i)
                    Dim regRun_value As String
                    regRun_value = regRun_key.GetValue(regRun_name)
                    If regRun_name.Length = 0 Then
                        dgv.Rows.Add(True, ProcessIcon, "[26-RUNONCE]**(Empty Name)", regRun_value)
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.Pink
                    Else
                        dgv.Rows.Add(True, ProcessIcon, "[26-RUNONCE]**" & regRun_name, regRun_value)
                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[26] - " & Err.Message & " (" & regRun & ")")
        End Try
        '============================
        Try
            regRun = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\RunOnce"
            regRun_key = Registry.LocalMachine.OpenSubKey(regRun, False)
            If regRun_key IsNot Nothing Then
                Dim arrNames() As String = regRun_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regRun_name As String = arrNames(i)
                    Dim regRun_value As String
                    regRun_value = regRun_key.GetValue(regRun_name)
                    If regRun_name.Length = 0 Then
                        dgv.Rows.Add(True, ProcessIcon, "[27-RUNONCE]**(Empty Name)", regRun_value)
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.Pink
                    Else
                        dgv.Rows.Add(True, ProcessIcon, "[27-RUNONCE]**" & regRun_name, regRun_value)
                    End If
                Next
            End If

        Catch Err As Exception
            errorlist.Add("[27] - " & Err.Message & " (" & regRun & ")")
        End Try
        '============================
        Try
            ' The per-user RunOnce key, section 28. It uses the same empty-name handling as the
            ' Run blocks.
            regRun = "Software\Microsoft\Windows\CurrentVersion\RunOnce"
            regRun_key = Registry.CurrentUser.OpenSubKey(regRun, False)
            If regRun_key IsNot Nothing Then

                Dim arrNames() As String = regRun_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regRun_name As String = arrNames(i)
                    Dim regRun_value As String
                    regRun_value = regRun_key.GetValue(regRun_name)
                    If regRun_name.Length = 0 Then
                        dgv.Rows.Add(True, ProcessIcon, "[28-RUNONCE]**(Empty Name)", regRun_value)
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.Pink
                    Else
                        dgv.Rows.Add(True, ProcessIcon, "[28-RUNONCE]**" & regRun_name, regRun_value)
                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[28] - " & Err.Message & " (" & regRun & ")")
        End Try
        '==================== 
        frm3labelstring = "Browser Helper Object..."
        System.Threading.Thread.Sleep(lbl_timer)
        '=================== 
        'Browser Helper Objects 
        '=================== 
        Dim regBHO As String = ""

        ' Declared outside both BHO blocks and reassigned for every CLSID. A value left over from
        ' an earlier entry is always overwritten before it is shown.
        Dim regBHO_value As String = ""
        Try
            ' Each subkey name under this key is taken as a CLSID. The DLL path comes from that
            ' CLSID's InprocServer32 default value in HKEY_CLASSES_ROOT.
            regBHO = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Browser Helper Objects"
            regRun_key = Registry.LocalMachine.OpenSubKey(regBHO, False)
            If regRun_key IsNot Nothing Then
                Dim arrNames() As String = regRun_key.GetSubKeyNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regBHO_clsid As String = arrNames(i)

                    Dim regBHO_inprocserver32_key As RegistryKey
                    ' When the CLSID has no InprocServer32 subkey, the row shows "(Empty CLSID)"
                    ' instead of a path and is still coloured Firebrick.
                    regBHO_inprocserver32_key = Registry.ClassesRoot.OpenSubKey("CLSID\" & regBHO_clsid & "\InprocServer32", False)

                    If regBHO_inprocserver32_key Is Nothing Then
                        dgv.Rows.Add(True, ProcessIcon, "[03-BHOCLSD]**" & regBHO_clsid, "(Empty CLSID)")
                        dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Firebrick
                    Else
                        regBHO_value = regBHO_inprocserver32_key.GetValue("")
                        ' An InprocServer32 default of mscoree.dll is the .NET runtime loader
                        ' rather than the component itself. The row therefore shows the "codebase"
                        ' value, falling back to "N.A" when it is absent.
                        If LCase(regBHO_value) = "mscoree.dll" Then
                            regBHO_value = regBHO_inprocserver32_key.GetValue("codebase", "N.A")
                        End If
                        ' A missing default value becomes an empty path cell. The icon pass later
                        ' turns empty cells into "N.A".
                        If regBHO_value Is Nothing Then
                            dgv.Rows.Add(True, ProcessIcon, "[03-BHOCLSD]**" & regBHO_clsid, "")
                        Else
                            dgv.Rows.Add(True, ProcessIcon, "[03-BHOCLSD]**" & regBHO_clsid, regBHO_value)
                        End If
                        dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Firebrick
                        Dim x As String
                        ' Registry.GetValue returns Nothing when the value is missing, and in VB
                        ' Nothing = "1" is False. Only an actual "1" under the per-user
                        ' Ext\Settings key turns the label cell WhiteSmoke.
                        x = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Ext\Settings\" & regBHO_clsid, "Flags", Nothing)
                        If x = "1" Then
                            dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.WhiteSmoke
                        End If
                        ' The CLSID is looked up as a value name under three policy Ext\CLSID
                        ' keys: per-user, 32-bit machine and 64-bit machine. Any one of them equal
                        ' to "1" marks the path cell MistyRose, and later matches just repeat the
                        ' same colour.
                        x = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regBHO_clsid, Nothing)
                        If x = "1" Then
                            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                        End If
                        x = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regBHO_clsid, Nothing)
                        If x = "1" Then
                            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                        End If
                        x = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regBHO_clsid, Nothing)
                        If x = "1" Then
                            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                        End If

                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[03] - " & Err.Message & " (" & regBHO & ")")
        End Try

        Try
            ' The 32-bit view of the add-on list. Its CLSIDs are resolved under Wow6432Node\CLSID,
            ' and the rows share the [03-BHOCLSD] label.
            regBHO = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Explorer\Browser Helper Objects"
            regRun_key = Registry.LocalMachine.OpenSubKey(regBHO, False)
            If regRun_key IsNot Nothing Then
                Dim arrNames() As String = regRun_key.GetSubKeyNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regBHO_clsid As String = arrNames(i)

                    Dim regBHO_inprocserver32_key As RegistryKey
                    regBHO_inprocserver32_key = Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & regBHO_clsid & "\InprocServer32", False)

                    If regBHO_inprocserver32_key Is Nothing Then
                        ' In this 32-bit block, a CLSID without InprocServer32 gets its row but no
                        ' Firebrick colour. The Firebrick line below runs only on the Else path.
                        dgv.Rows.Add(True, ProcessIcon, "[03-BHOCLSD]**" & regBHO_clsid, "(Empty CLSID)")
                    Else
                        regBHO_value = regBHO_inprocserver32_key.GetValue("")
                        If LCase(regBHO_value) = "mscoree.dll" Then
                            regBHO_value = regBHO_inprocserver32_key.GetValue("codebase", "N.A")
                        End If
                        If regBHO_value Is Nothing Then
                            dgv.Rows.Add(True, ProcessIcon, "[03-BHOCLSD]**" & regBHO_clsid, "")
                        Else
                            dgv.Rows.Add(True, ProcessIcon, "[03-BHOCLSD]**" & regBHO_clsid, regBHO_value)
                        End If
                        dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Firebrick
                        Dim x As String
                        x = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Ext\Settings\" & regBHO_clsid, "Flags", Nothing)
                        If x = "1" Then
                            dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.WhiteSmoke
                        End If
                        x = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regBHO_clsid, Nothing)
                        If x = "1" Then
                            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                        End If
                        x = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regBHO_clsid, Nothing)
                        If x = "1" Then
                            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                        End If
                        x = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regBHO_clsid, Nothing)
                        If x = "1" Then
                            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                        End If

                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[03] - " & Err.Message & " (" & regBHO & ")")
        End Try

        frm3labelstring = "Toolbar..."
        System.Threading.Thread.Sleep(lbl_timer)
        '==================== 
        'Internet Explorer Toolbar 
        '=================== 
        Dim regIE As String = ""
        ' Key variable for the two toolbar blocks. They read value names, not subkeys.
        Dim regIE_key As RegistryKey

        Try
            ' Under the Toolbar key the value names themselves are CLSIDs. Each one is resolved
            ' through InprocServer32 exactly like the add-on blocks above, with the same
            ' mscoree.dll, Flags and policy colouring.
            regIE = "SOFTWARE\Microsoft\Internet Explorer\Toolbar"
            regIE_key = Registry.LocalMachine.OpenSubKey(regIE, False)
            If regIE_key IsNot Nothing Then
                Dim arrNames() As String = regIE_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regIE_name As String = arrNames(i)
                    ' The default (empty-named) value is skipped, because an empty CLSID cannot be
                    ' resolved.
                    If regIE_name.Length <> 0 Then
                        Dim regIE_inprocserver32_key As RegistryKey
                        regIE_inprocserver32_key = Registry.ClassesRoot.OpenSubKey("CLSID\" & regIE_name & "\InprocServer32", False)
                        If regIE_inprocserver32_key Is Nothing Then
                            dgv.Rows.Add(True, ProcessIcon, "[04-TOOLBAR]**" & regIE_name, "(Empty CLSID)")
                        Else
                            Dim regIE_inprocserver32_value As String
                            regIE_inprocserver32_value = regIE_inprocserver32_key.GetValue("")
                            If LCase(regIE_inprocserver32_value) = "mscoree.dll" Then
                                regIE_inprocserver32_value = regIE_inprocserver32_key.GetValue("codebase", "N.A")
                            End If
                            If regIE_inprocserver32_value Is Nothing Then
                                dgv.Rows.Add(True, ProcessIcon, "[04-TOOLBAR]**" & regIE_name, "")
                            Else
                                dgv.Rows.Add(True, ProcessIcon, "[04-TOOLBAR]**" & regIE_name, regIE_inprocserver32_value)
                            End If
                            dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Firebrick
                            Dim x As String
                            x = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Ext\Settings\" & regIE_name, "Flags", Nothing)
                            If x = "1" Then
                                dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.WhiteSmoke
                            End If
                            x = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regIE_name, Nothing)
                            If x = "1" Then
                                dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                            End If
                            x = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regIE_name, Nothing)
                            If x = "1" Then
                                dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                            End If
                            x = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regIE_name, Nothing)
                            If x = "1" Then
                                dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                            End If
                        End If
                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[04] - " & Err.Message & " (" & regIE & ")")
        End Try

        Try
            regIE = "SOFTWARE\Wow6432Node\Microsoft\Internet Explorer\Toolbar"
            regIE_key = Registry.LocalMachine.OpenSubKey(regIE, False)
            If regIE_key IsNot Nothing Then
                Dim arrNames() As String = regIE_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regIE_name As String = arrNames(i)
                    If regIE_name.Length > 0 Then
                        Dim regIE_inprocserver32_key As RegistryKey
                        ' The 32-bit toolbar list resolves its CLSIDs under the Wow6432Node CLSID
                        ' tree. A name present in only one view is therefore reported only by the
                        ' matching block.
                        regIE_inprocserver32_key = Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & regIE_name & "\InprocServer32", False)
                        If regIE_inprocserver32_key Is Nothing Then
                            dgv.Rows.Add(True, ProcessIcon, "[04-TOOLBAR]**" & regIE_name, "(Empty CLSID)")
                        Else
                            Dim regIE_inprocserver32_value As String
                            regIE_inprocserver32_value = regIE_inprocserver32_key.GetValue("")
                            If LCase(regIE_inprocserver32_value) = "mscoree.dll" Then
                                regIE_inprocserver32_value = regIE_inprocserver32_key.GetValue("codebase", "N.A")
                            End If
                            If regIE_inprocserver32_value Is Nothing Then
                                dgv.Rows.Add(True, ProcessIcon, "[04-TOOLBAR]**" & regIE_name, "")
                            Else
                                dgv.Rows.Add(True, ProcessIcon, "[04-TOOLBAR]**" & regIE_name, regIE_inprocserver32_value)
                            End If
                            dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Firebrick
                            Dim x As String
                            x = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Ext\Settings\" & regIE_name, "Flags", Nothing)
                            If x = "1" Then
                                dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.WhiteSmoke
                            End If
                            x = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regIE_name, Nothing)
                            If x = "1" Then
                                dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                            End If
                            x = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regIE_name, Nothing)
                            If x = "1" Then
                                dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                            End If
                            x = Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Ext\CLSID", regIE_name, Nothing)
                            If x = "1" Then
                                dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.MistyRose
                            End If
                        End If
                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[04] - " & Err.Message & " (" & regIE & ")")
        End Try
        '==================== 
        frm3labelstring = "Services..."
        System.Threading.Thread.Sleep(lbl_timer)
        '=================== 
        'Services 
        '=================== 
        Dim ServiceName As String = ""
        Try
            ' Every installed service gets one row. The image path, ServiceDll and Start value are
            ' read from the service's key under CurrentControlSet\Services.
            Dim scListAll() As ServiceProcess.ServiceController = ServiceProcess.ServiceController.GetServices()
            For Each sc As ServiceProcess.ServiceController In scListAll
                Dim svc_imgpath As String = ""
                Dim svc_dllpath As String = ""
                Dim svc_starttype As String = ""
                ServiceName = sc.ServiceName()
                ' Service names with an underscore are split greedily, since \w also matches "_".
                ' For "a_b_c", group 1 is "a_b" and group 2 is "c". The prefix replaces the name
                ' only when a Services key of that exact prefix exists; otherwise the full name is
                ' kept.
                Dim mch As Match = Regex.Match(ServiceName, "(\w+)_(\w+)")
                If mch.Success Then
                    Dim testsvc As RegistryKey
                    testsvc = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\" & mch.Groups(1).Value, False)
                    If testsvc IsNot Nothing Then
                        ServiceName = mch.Groups(1).Value
                    End If
                End If
                Try 'ImagePath
                    Dim regSvcImg As RegistryKey
                    ' Each value has its own Try so one unreadable value does not discard the
                    ' others. A missing value returns the "" default rather than throwing.
                    regSvcImg = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\" & ServiceName, False)
                    If regSvcImg IsNot Nothing Then

                        Try 'ImagePath
                            svc_imgpath = regSvcImg.GetValue("ImagePath", "")
                        Catch ex As Exception
                            svc_imgpath = "N.A"
                        End Try

                        Try 'ServiceDll
                            svc_dllpath = regSvcImg.GetValue("ServiceDll", "")
                        Catch ex As Exception
                            svc_dllpath = "N.A"
                        End Try

                        Try 'Start
                            svc_starttype = regSvcImg.GetValue("Start", "")
                        Catch ex As Exception
                            ' A failed Start read falls back to "4", the same value used when the
                            ' whole service key is missing. Such rows get the WhiteSmoke label
                            ' colour below.
                            svc_starttype = "4"
                        End Try

                    Else
                        ' No service key: the path cell shows "N.A", and the "4" start value gives
                        ' the WhiteSmoke label colour.
                        svc_imgpath = "N.A"
                        svc_starttype = "4"
                    End If
                Catch ex As Exception
                    ' The outer Catch covers failure to open the key itself. It resets all three
                    ' values, and the empty start type then falls to the LightYellow branch.
                    svc_imgpath = "N.A"
                    svc_dllpath = ""
                    svc_starttype = ""
                End Try

                Try 'Parameters\ServiceDll
                    Dim regSvcDLL As RegistryKey
                    ' If a Parameters subkey exists, its ServiceDll replaces the one read from the
                    ' main key, even with "" when Parameters has no such value. A failure here
                    ' leaves "N.A".
                    regSvcDLL = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\" & ServiceName & "\Parameters", False)
                    If regSvcDLL IsNot Nothing Then
                        svc_dllpath = regSvcDLL.GetValue("ServiceDll", "")
                    End If
                Catch ex As Exception
                    svc_dllpath = "N.A"
                End Try

                If svc_imgpath.Length = 0 Then
                    svc_imgpath = "N.A"
                End If

                ' With no DLL the path cell is just the image path. Otherwise it is "image -/-
                ' dll", for example "C:\x\host.exe -k grp -/- C:\x\svc.dll".
                If svc_dllpath.Length = 0 Then
                    dgv.Rows.Add(True, ProcessIcon, "[05-SERVICE]**" & ServiceName, svc_imgpath)
                Else
                    dgv.Rows.Add(True, ProcessIcon, "[05-SERVICE]**" & ServiceName, svc_imgpath & " -/- " & svc_dllpath)
                End If

                ' Start values "0", "1" and "2" colour the label LightCyan, "4" colours it
                ' WhiteSmoke, and anything else, such as "3" or "", colours it LightYellow.
                If svc_starttype = "0" Or svc_starttype = "1" Or svc_starttype = "2" Then

                    dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.LightCyan

                ElseIf svc_starttype = "4" Then
                    dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.WhiteSmoke
                Else
                    dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.LightYellow
                End If

                ' Running services get a MediumVioletRed path, whatever their start type.
                If sc.Status.ToString = "Running" Then
                    dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.ForeColor = Color.MediumVioletRed
                End If
            Next
        Catch ex As Exception
            errorlist.Add("[05] - " & ex.Message)
        End Try

        '==================== 
        list20_arrayoutput.Clear()
        '=================== 
        frm3labelstring = "Task Schedulers..."
        System.Threading.Thread.Sleep(lbl_timer)
        Try
            ' Scheduled tasks are read only when the OS major version is above 5. Older systems
            ' skip the section without an error row.
            If Environment.OSVersion.Version.Major > 5 Then
                ' Creates a new process that executes a shell command 
                Dim targetprocess As String = Environ("windir") & "\System32\cmd.exe"
                ' Runs schtasks through cmd /c with XML output. The text ends up in the form field
                ' cmdoutputstr rather than a local variable.
                Dim targetprocess_args As String = "/c " & Environ("windir") & "\system32\schtasks.exe /Query /xml one"
                Dim startInfo As ProcessStartInfo = New ProcessStartInfo(targetprocess, targetprocess_args)
                ' UseShellExecute must be False for stdout and stderr redirection to be allowed,
                ' and CreateNoWindow keeps the console hidden.
                startInfo.UseShellExecute = False
                startInfo.RedirectStandardError = True
                startInfo.RedirectStandardOutput = True
                startInfo.CreateNoWindow = True

                Dim cmdProcess As New Process()
                cmdProcess.StartInfo = startInfo
                cmdProcess.Start()
                ' The error stream is drained in the background, so a long error output cannot
                ' stall schtasks either.
                cmdProcess.BeginErrorReadLine()
                ' ReadToEnd blocks until schtasks closes stdout, so the 10-second WaitForExit
                ' afterwards only covers the process shutting down.
                cmdoutputstr = cmdProcess.StandardOutput.ReadToEnd()
                cmdProcess.WaitForExit(10000) ' Wait 10sec for the process to exit 
                cmdProcess.Close()

                ' Filters the output into blocks of text that contain task information 
                Dim m() As String = Split(cmdoutputstr, "</Task>")

                ' Splitting on the closing task tag gives one chunk per task. Each chunk is
                ' matched line by line, since "." in these patterns does not cross line breaks.
                For Each cmdoutputline As String In m
                    Dim taskpath As String = ""
                    Dim taskcommand As String = ""
                    Dim mx As Match

                    ' The task path is taken from the XML comment "<!-- \path -->" that precedes
                    ' each task, without its leading backslash. A chunk without such a comment
                    ' keeps an empty path and is skipped.
                    mx = Regex.Match(cmdoutputline, "\<!\-\- \\(.*) \-\-\>")
                    If mx.Success Then
                        taskpath = mx.Groups(1).Value
                    End If

                    mx = Regex.Match(cmdoutputline, "\<Command\>(.*)\<\/Command\>")
                    If mx.Success Then
                        taskcommand = mx.Groups(1).Value
                        ' Environment variables in the command are expanded. For example
                        ' "%windir%\x.exe" becomes "C:\Windows\x.exe" when windir is C:\Windows.
                        taskcommand = Environment.ExpandEnvironmentVariables(taskcommand)
                    End If


                    ' Arguments are appended after a space, so the cell shows the full command
                    ' line.
                    mx = Regex.Match(cmdoutputline, "\<Arguments\>(.*)\<\/Arguments\>")
                    If mx.Success Then
                        taskcommand = taskcommand & " " & mx.Groups(1).Value
                    End If

                    ' A Title or Subject element, when present, replaces the command and arguments
                    ' completely. The last one found wins, because Subject is checked after Title.
                    mx = Regex.Match(cmdoutputline, "\<Title\>(.*)\<\/Title\>")
                    If mx.Success Then
                        taskcommand = mx.Groups(1).Value
                    End If

                    mx = Regex.Match(cmdoutputline, "\<Subject\>(.*)\<\/Subject\>")
                    If mx.Success Then
                        taskcommand = mx.Groups(1).Value
                    End If

                    ' Tasks whose path starts with "Microsoft" are left out, and so are chunks
                    ' with no path. Everything else becomes a green [06-TASKLST] row.
                    If taskpath.StartsWith("Microsoft") = False Then

                        If taskpath.Length > 0 Then

                            dgv.Rows.Add(True, ProcessIcon, "[06-TASKLST]**" & taskpath, taskcommand)
                            dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Green
                            taskpath = ""
                            taskcommand = ""

                        End If

                    End If
                Next
            End If

        Catch ex As Exception
            errorlist.Add("[06] - " & ex.Message)
        End Try

        frm3labelstring = "Global Start-up..."
        System.Threading.Thread.Sleep(lbl_timer)
        'Global start-up 
        list20_arrayoutput.Clear()
        ' The per-user and all-users Startup folders, built from the APPDATA and ALLUSERSPROFILE
        ' variables. A folder that does not exist is skipped silently.
        list20_arrayoutput.Add(Environ("APPDATA") & "\Microsoft\Windows\Start Menu\Programs\Startup")
        list20_arrayoutput.Add(Environ("ALLUSERSPROFILE") & "\Microsoft\Windows\Start Menu\Programs\Startup")

        Try
            For Each s2 As String In list20_arrayoutput
                If Directory.Exists(s2) Then

                    Dim fileEntries() As String = Directory.GetFiles(s2, "*.*")
                    For Each fileName As String In fileEntries
                        ' Every file except those with an .ini extension, compared
                        ' case-insensitively, becomes a DeepPink row. The label is the file name
                        ' without extension and the path is the full file name.
                        If LCase(Path.GetExtension(fileName)) <> ".ini" Then
                            dgv.Rows.Add(True, ProcessIcon, "[07-STARTUP]**" & Path.GetFileNameWithoutExtension(fileName), fileName)
                            dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.DeepPink
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            errorlist.Add("[07] - " & ex.Message)
        End Try

        Try
            ' Policy Run lists under the Explorer policies key, for the machine and then the user.
            ' Both report as section 08 with the same empty-name handling as the Run blocks.
            regRun = "SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run"
            regRun_key = Registry.LocalMachine.OpenSubKey(regRun, False)
            If regRun_key IsNot Nothing Then

                Dim arrNames() As String = regRun_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regRun_name As String = arrNames(i)
                    Dim regRun_value As String
                    regRun_value = regRun_key.GetValue(regRun_name)
                    If regRun_name.Length = 0 Then
                        dgv.Rows.Add(True, ProcessIcon, "[08-POLICYS]**(Empty Name)", regRun_value)
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.Pink
                    Else
                        dgv.Rows.Add(True, ProcessIcon, "[08-POLICYS]**" & regRun_name, regRun_value)
                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[08] - " & Err.Message & " (" & regRun & ")")
        End Try

        Try
            regRun = "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run"
            regRun_key = Registry.CurrentUser.OpenSubKey(regRun, False)
            If regRun_key IsNot Nothing Then
                Dim arrNames() As String = regRun_key.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regRun_name As String = arrNames(i)
                    Dim regRun_value As String
                    regRun_value = regRun_key.GetValue(regRun_name)
                    If regRun_name.Length = 0 Then
                        dgv.Rows.Add(True, ProcessIcon, "[08-POLICYS]**(Empty Name)", regRun_value)
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.Pink
                    Else
                        dgv.Rows.Add(True, ProcessIcon, "[08-POLICYS]**" & regRun_name, regRun_value)
                    End If
                Next
            End If
        Catch Err As Exception
            errorlist.Add("[08] - " & Err.Message & " (" & regRun & ")")
        End Try
        '========================================================== 
        frm3labelstring = "Internet Explorer..."
        System.Threading.Thread.Sleep(lbl_timer)

        ' The variables below are shared by the download handler, context-menu and extension
        ' sections, and later reused for Winlogon, typed URLs and other configuration reads.
        Dim iexplore_text1 As String = Nothing, iexplore_text2 As String = Nothing
        Dim regkey_current As RegistryKey = Nothing
        Dim regkey_local As RegistryKey = Nothing
        Dim regkey_local6432 As RegistryKey = Nothing
        Dim regkey_current_inprocserver32_key As RegistryKey = Nothing
        Dim regkey_local_inprocserver32_key As RegistryKey = Nothing
        Dim regkey_local6432_inprocserver32_key As RegistryKey = Nothing


        '#     15 DownloadUI
        '========================================================== 
        regkey_current = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer", False)
        ' The per-user DownloadUI value holds a CLSID. Its handler path is looked up first in the
        ' 64-bit CLSID tree and, only if that key is missing, in Wow6432Node. A found key with no
        ' default value adds no row.
        If regkey_current IsNot Nothing Then
            iexplore_text1 = regkey_current.GetValue("DownloadUI")
            If iexplore_text1 IsNot Nothing Then

                ' Both InprocServer32 keys are opened up front. The Wow6432Node one is used only
                ' when the 64-bit lookup returns Nothing.
                regkey_current_inprocserver32_key = Registry.ClassesRoot.OpenSubKey("CLSID\" & iexplore_text1 & "\InprocServer32", False)
                regkey_local6432_inprocserver32_key = Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & iexplore_text1 & "\InprocServer32", False)

                If regkey_current_inprocserver32_key IsNot Nothing Then
                    iexplore_text2 = regkey_current_inprocserver32_key.GetValue("")
                    If iexplore_text2 IsNot Nothing Then
                        If LCase(iexplore_text2) = "mscoree.dll" Then
                            iexplore_text2 = regkey_current_inprocserver32_key.GetValue("codebase", "N.A")
                        End If
                        dgv.Rows.Add(True, My.Resources.iexplore, "[15-DOWNMGR]**" & iexplore_text1, iexplore_text2)
                    End If
                Else
                    If regkey_local6432_inprocserver32_key IsNot Nothing Then
                        iexplore_text2 = regkey_local6432_inprocserver32_key.GetValue("")
                        If iexplore_text2 IsNot Nothing Then
                            If LCase(iexplore_text2) = "mscoree.dll" Then
                                iexplore_text2 = regkey_local6432_inprocserver32_key.GetValue("codebase", "N.A")
                            End If
                            dgv.Rows.Add(True, My.Resources.iexplore, "[15-DOWNMGR]**" & iexplore_text1, iexplore_text2)
                        End If
                    End If
                End If


            End If
        End If
        '========================================================== 
        iexplore_text1 = Nothing
        iexplore_text2 = Nothing
        ' Machine-wide DownloadUI, resolved only in the 64-bit CLSID tree. Unlike the per-user
        ' block, this block has no try/catch around it.
        regkey_local = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Internet Explorer", False)
        If regkey_local IsNot Nothing Then

            iexplore_text1 = regkey_local.GetValue("DownloadUI")
            If iexplore_text1 IsNot Nothing Then
                regkey_current_inprocserver32_key = Registry.ClassesRoot.OpenSubKey("CLSID\" & iexplore_text1 & "\InprocServer32", False)
                If regkey_current_inprocserver32_key IsNot Nothing Then
                    iexplore_text2 = regkey_current_inprocserver32_key.GetValue("")
                    If iexplore_text2 IsNot Nothing Then
                        If LCase(iexplore_text2) = "mscoree.dll" Then
                            iexplore_text2 = regkey_current_inprocserver32_key.GetValue("codebase", "N.A")
                        End If
                        dgv.Rows.Add(True, My.Resources.iexplore, "[15-DOWNMGR]**" & iexplore_text1, iexplore_text2)
                    End If
                End If
            End If
        End If
        '========================================================== 
        iexplore_text1 = Nothing
        iexplore_text2 = Nothing
        ' The 32-bit machine DownloadUI, resolved only under Wow6432Node\CLSID.
        regkey_local6432 = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Internet Explorer", False)
        If regkey_local6432 IsNot Nothing Then  '  x64 
            iexplore_text1 = regkey_local6432.GetValue("DownloadUI")
            If iexplore_text1 IsNot Nothing Then
                regkey_local6432_inprocserver32_key = Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & iexplore_text1 & "\InprocServer32", False)
                If regkey_local6432_inprocserver32_key IsNot Nothing Then
                    iexplore_text2 = regkey_local6432_inprocserver32_key.GetValue("")
                    If iexplore_text2 IsNot Nothing Then
                        If LCase(iexplore_text2) = "mscoree.dll" Then
                            iexplore_text2 = regkey_local6432_inprocserver32_key.GetValue("codebase", "N.A")
                        End If
                        dgv.Rows.Add(True, My.Resources.iexplore, "[15-DOWNMGR]**" & iexplore_text1, iexplore_text2)
                    End If
                End If
            End If
        End If


        '#     17 MenuExt
        '==================== 

        Try
            regRun = "Software\Microsoft\Internet Explorer\MenuExt"
            regkey_current = Registry.CurrentUser.OpenSubKey(regRun, False)
            If regkey_current IsNot Nothing Then
                ' GetSubKeyNames is evaluated once before the loop starts, so reassigning
                ' regkey_current inside the loop does not change the names being iterated. Each
                ' entry shows its subkey's default value, or "" when that is empty.
                For Each t As String In regkey_current.GetSubKeyNames
                    Dim text3 As String = ""
                    regkey_current = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\MenuExt\" & t, False)
                    text3 = regkey_current.GetValue("")
                    If Not String.IsNullOrEmpty(text3) Then
                        dgv.Rows.Add(True, My.Resources.iexplore, "[17-CONTEXT]**" & t, text3)
                    Else
                        dgv.Rows.Add(True, My.Resources.iexplore, "[17-CONTEXT]**" & t, "")
                    End If
                Next
            End If
        Catch ex As Exception
            errorlist.Add("[17] - " & ex.Message & " (" & regRun & ")")
        End Try

        '#     18 Extra Buttons                            REG 
        '==================== 
        ' IE Ext01 REGx86 
        Try
            regRun = "SOFTWARE\Wow6432Node\Microsoft\Internet Explorer\Extensions"
            regkey_local = Registry.LocalMachine.OpenSubKey(regRun, False)
            If regkey_local IsNot Nothing Then
                For Each t As String In regkey_local.GetSubKeyNames
                    Dim text3 As String

                    regkey_local = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Internet Explorer\Extensions\" & t, False)
                    ' A button entry shows Exec if set, otherwise script, otherwise ButtonText.
                    ' For example, an entry with only ButtonText "Go" shows "Go", and one with
                    ' none of them shows "".
                    text3 = regkey_local.GetValue("Exec", "")
                    If text3.Length = 0 Then
                        text3 = regkey_local.GetValue("script", "")
                    End If
                    If text3.Length = 0 Then
                        text3 = regkey_local.GetValue("ButtonText", "")
                    End If
                    dgv.Rows.Add(True, My.Resources.iexplore, "[18-EXTRABT]**" & t, text3)
                Next
            End If
        Catch ex As Exception
            errorlist.Add("[18] - " & ex.Message & " (" & regRun & ")")
        End Try

        ' IE Ext01 REGx64 
        Try
            regRun = "SOFTWARE\Microsoft\Internet Explorer\Extensions"
            ' The names here are swapped: regkey_local holds the Wow6432Node Extensions key and
            ' regkey_local6432 the 64-bit one. Both feed the same [18-EXTRABT] label.
            regkey_local6432 = Registry.LocalMachine.OpenSubKey(regRun, False)
            If regkey_local6432 IsNot Nothing Then
                For Each t As String In regkey_local6432.GetSubKeyNames
                    Dim text3 As String

                    regkey_local6432 = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Internet Explorer\Extensions\" & t, False)
                    text3 = regkey_local6432.GetValue("Exec", "")
                    If text3.Length = 0 Then
                        text3 = regkey_local6432.GetValue("script", "")
                    End If
                    If text3.Length = 0 Then
                        text3 = regkey_local6432.GetValue("ButtonText", "")
                    End If
                    dgv.Rows.Add(True, My.Resources.iexplore, "[18-EXTRABT]**" & t, text3)
                Next
            End If

        Catch ex As Exception
            errorlist.Add("[18] - " & ex.Message & " (" & regRun & ")")
        End Try

        '==== 
        Try
            regRun = "Software\Microsoft\Internet Explorer\Extensions"
            regkey_current = Registry.CurrentUser.OpenSubKey(regRun, False)
            If regkey_current IsNot Nothing Then
                For Each t As String In regkey_current.GetSubKeyNames
                    Dim text3 As String
                    regkey_current = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\Extensions\" & t, False)
                    ' Per-subkey Try: if a subkey cannot be opened or read, that entry is dropped
                    ' without an error row and the loop moves on to the next one.
                    Try
                        text3 = regkey_current.GetValue("Exec", "")
                        If text3.Length = 0 Then
                            text3 = regkey_current.GetValue("script", "")
                        End If
                        If text3.Length = 0 Then
                            text3 = regkey_current.GetValue("ButtonText", "")
                        End If
                        dgv.Rows.Add(True, My.Resources.iexplore, "[18-EXTRABT]**" & t, text3)
                    Catch ex As Exception
                    End Try

                Next
            End If
        Catch ex As Exception
            errorlist.Add("[18] - " & ex.Message & " (" & regRun & ")")
        End Try

        '#     20 ShellOP                      Shell
        '========================================================== 
        frm3labelstring = "Shell Context Menu..."
        System.Threading.Thread.Sleep(lbl_timer)
        Dim ext34text1 As String = ""
        Dim ext34text2 As String = ""
        Dim ext34text3 As String = ""
        Dim regShellKey As RegistryKey

        '==================== 
        list20_arrayoutput.Clear()
        ' HKEY_CLASSES_ROOT locations whose subkeys are shell verbs. Each verb found becomes a
        ' [20-SHELLOP] row labelled with its full HKCR path.
        list20_arrayoutput.Add("*\shell")
        list20_arrayoutput.Add("AllFilesystemObjects\shell")
        list20_arrayoutput.Add("CLSID\{20D04FE0-3AEA-1069-A2D8-08002B30309D}\shell")
        list20_arrayoutput.Add("CLSID\{645FF040-5081-101B-9F08-00AA002F954E}\shell")
        list20_arrayoutput.Add("DesktopBackground\Shell")
        list20_arrayoutput.Add("Directory\Background\shell")
        list20_arrayoutput.Add("Directory\shell")
        list20_arrayoutput.Add("Drive\shell")
        list20_arrayoutput.Add("Folder\shell")
        list20_arrayoutput.Add("Wow6432Node\CLSID\{645FF040-5081-101B-9F08-00AA002F954E}\shell")
        Dim ext35_GUID As String = ""
        Dim ext35_dllpath As String = ""

        For Each t2 As String In list20_arrayoutput

            Try
                regShellKey = Registry.ClassesRoot.OpenSubKey(t2, False)

                ' Loop through subkeys of t2 
                If regShellKey IsNot Nothing Then
                    ' A verb is skipped when filter_shellarray contains its lowercased path in
                    ' brackets. For example, t2 "Directory\shell" and verb "Cmd" give the key
                    ' "[directory\shell\cmd]".
                    For Each s As String In regShellKey.GetSubKeyNames()
                        ' If this key is not in the filter exclusion 
                        If Not filter_arraylist.filter_shellarray().Contains("[" & LCase(t2 & "\" & s) & "]") Then
                            ' Open the command subkey, if it exists 
                            Dim regShellCmd As RegistryKey
                            regShellCmd = Registry.ClassesRoot.OpenSubKey(t2 & "\" & s & "\command", False)
                            If regShellCmd IsNot Nothing Then
                                ' The command subkey exists, so get its (Default) value, in ext34text2 
                                Dim regKey2 As RegistryKey
                                Try
                                    regKey2 = Registry.ClassesRoot.OpenSubKey(t2 & "\" & s, False)
                                    ' ext34text3 gets the verb's display text (default or
                                    ' MUIVerb), but only ext34text2, the command, goes into the
                                    ' row.
                                    ext34text3 = regKey2.GetValue("")
                                    ext34text2 = regShellCmd.GetValue("")
                                    ' When the command subkey has no default value, the
                                    ' DelegateExecute value is shown instead, or "-" if that is
                                    ' missing as well. The "N.A" assignment just before it is
                                    ' always overwritten.
                                    If String.IsNullOrEmpty(ext34text2) Then
                                        ext34text2 = "N.A"
                                        ext34text2 = regShellCmd.GetValue("DelegateExecute", "-")
                                    End If
                                    If String.IsNullOrEmpty(ext34text3) Then
                                        ext34text3 = regKey2.GetValue("MUIVerb", "N.A")
                                    End If
                                    dgv.Rows.Add(True, My.Resources.drivers, "[20-SHELLOP]**HKCR\" & t2 & "\" & s, ext34text2)
                                Catch ex As Exception
                                    ' Any exception while reading the verb still produces a row,
                                    ' with "N.A" as its value, instead of an error row.
                                    dgv.Rows.Add(True, My.Resources.drivers, "[20-SHELLOP]**HKCR\" & t2 & "\" & s, "N.A")
                                End Try
                            Else
                                'The command subkey does not exist, so take the MUIVerb value instead 
                                Dim regkey3 As RegistryKey
                                ' Verbs without a command subkey show their MUIVerb text, or "N.A"
                                ' when there is none.
                                regkey3 = Registry.ClassesRoot.OpenSubKey(t2 & "\" & s, False)
                                ext34text3 = regkey3.GetValue("MUIVerb", "N.A")
                                dgv.Rows.Add(True, My.Resources.drivers, "[20-SHELLOP]**HKCR\" & t2 & "\" & s, ext34text3)
                            End If
                        End If
                    Next

                End If
            Catch ex As Exception
                errorlist.Add("[20] - " & ex.Message & " (" & t2 & ")")
            End Try
        Next
        '==================== 
        '#     21 ShellEx                      contextmenu
        '==================== 

        list20_arrayoutput.Clear()
        ' HKCR locations holding context-menu handler registrations. Each handler subkey becomes a
        ' Sienna [21-SHELLEX] row carrying its DLL path.
        list20_arrayoutput.Add("*\shellex\ContextMenuHandlers")
        list20_arrayoutput.Add("AllFilesystemObjects\shellex\ContextMenuHandlers")
        list20_arrayoutput.Add("CLSID\{645FF040-5081-101B-9F08-00AA002F954E}\shellex\ContextMenuHandlers")
        list20_arrayoutput.Add("Directory\shellex\ContextMenuHandlers")
        list20_arrayoutput.Add("Directory\Background\shellex\ContextMenuHandlers")
        list20_arrayoutput.Add("Drive\ShellEx\ContextMenuHandlers")
        list20_arrayoutput.Add("Folder\ShellEx\ContextMenuHandlers")
        list20_arrayoutput.Add("Wow6432Node\CLSID\{645FF040-5081-101B-9F08-00AA002F954E}\shellex\ContextMenuHandlers")


        Dim regContextHandlers As RegistryKey
        For Each t3 As String In list20_arrayoutput
            Try
                regkey_current = Registry.ClassesRoot.OpenSubKey(t3, False)
                If regkey_current IsNot Nothing Then
                    For Each key As String In regkey_current.GetSubKeyNames()

                        ' The same bracketed, lowercased path filter as the shell verbs is
                        ' applied, here with "ContextMenuHandlers\name".
                        If Not filter_arraylist.filter_shellarray().Contains("[" & LCase(t3 & "\" & key) & "]") Then
                            ext35_GUID = key
                            Dim tm3 As Match
                            ' A subkey name that is not wrapped in braces is a handler name, and
                            ' its default value should hold the CLSID. For example "MyHandler"
                            ' with default "{...}" continues with that CLSID, while an empty
                            ' default becomes "-".
                            tm3 = Regex.Match(ext35_GUID, "^\{.*\}$")
                            If tm3.Success = False Then
                                regContextHandlers = Registry.ClassesRoot.OpenSubKey(t3 & "\" & ext35_GUID, False)
                                If regContextHandlers IsNot Nothing Then
                                    ext35_GUID = regContextHandlers.GetValue("")
                                    If String.IsNullOrEmpty(ext35_GUID) Then
                                        ext35_GUID = "-"
                                    End If
                                End If
                            End If

                            ' After the indirection, a value that still does not look like "{...}"
                            ' gets a row with "N.A" as the path.
                            tm3 = Regex.Match(ext35_GUID, "^\{.*\}$")
                            If tm3.Success Then

                                Dim regKeyNoEx35 As RegistryKey
                                ' The 64-bit CLSID view is tried first, then Wow6432Node, then
                                ' "N.A". A key without a default value shows "N.A" too.
                                regKeyNoEx35 = Registry.ClassesRoot.OpenSubKey("CLSID\" & ext35_GUID & "\InProcServer32", False)
                                If regKeyNoEx35 IsNot Nothing Then
                                    ' InProcServer32 is read first from the 64-bit CLSID tree,
                                    ' then from Wow6432Node, with "N.A" when neither key exists.
                                    ext35_dllpath = regKeyNoEx35.GetValue("", "N.A")

                                    dgv.Rows.Add(True, My.Resources.drivers, "[21-SHELLEX]**" & "HKCR\" & t3 & "\" & key, ext35_dllpath)

                                Else
                                    Dim Wow6432Node_User_Key2 As RegistryKey
                                    Wow6432Node_User_Key2 = Registry.ClassesRoot.OpenSubKey("Wow6432Node\CLSID\" & ext35_GUID & "\InProcServer32", False)
                                    If Wow6432Node_User_Key2 IsNot Nothing Then
                                        ext35_dllpath = Wow6432Node_User_Key2.GetValue("", "N.A")
                                        dgv.Rows.Add(True, My.Resources.drivers, "[21-SHELLEX]**" & "HKCR\" & t3 & "\" & key, ext35_dllpath)

                                    Else
                                        dgv.Rows.Add(True, My.Resources.drivers, "[21-SHELLEX]**" & "HKCR\" & t3 & "\" & key, "N.A")
                                    End If

                                End If

                            Else
                                dgv.Rows.Add(True, My.Resources.drivers, "[21-SHELLEX]**" & "HKCR\" & t3 & "\" & key, "N.A")
                            End If

                            ' Colours whichever of the three rows above was just added. This works
                            ' because each branch adds exactly one row.
                            dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Sienna
                        End If

                    Next
                End If
            Catch ex As Exception
                errorlist.Add("[21] - " & ex.Message & " (" & t3 & ")")
            End Try
        Next

        '==========================================================   
        dgv.Rows.Add(True, My.Resources.drivers, "[29-AUTODNS]**[DEFAULT]", list29)

        ' Every named value under AppCertDlls becomes a [37-APPCERT] row, and the default value is
        ' skipped. The shared ext34text3 is reset just after this section.
        Try
            regRun = "SYSTEM\CurrentControlSet\Control\Session Manager\AppCertDlls"
            regkey_local = Registry.LocalMachine.OpenSubKey(regRun, False)
            If regkey_local IsNot Nothing Then
                Dim arrNames() As String = regkey_local.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regkey_AppCertDlls_name As String = arrNames(i)
                    If regkey_AppCertDlls_name.Length > 0 Then
                        ext34text3 = regkey_local.GetValue(regkey_AppCertDlls_name, "")
                        dgv.Rows.Add(True, My.Resources.regedit, "[37-APPCERT]**" & regkey_AppCertDlls_name, ext34text3)

                    End If
                Next i
            End If
        Catch ex As Exception
            errorlist.Add("[37] - " & ex.Message & " (" & regRun & ")")
        End Try

        ext34text2 = ""
        ext34text3 = ""

        '========================================================== 
        frm3labelstring = "Chrome Extensions..."
        System.Threading.Thread.Sleep(lbl_timer)
        Dim chrExtSecurePre As String = ""
        Dim chrExtPre As String = ""
        Dim chrExtPath As String = ""
        Dim chrExtKeyword As String = ""
        ' Profile folders of several browsers that keep extension data in JSON preference files.
        ' Each entry ends in "\" so file names can be appended directly.
        Dim list20_arrayoutputchrome As New List(Of String)
        list20_arrayoutputchrome.Add(Environment.GetEnvironmentVariable("localappdata") & "\Google\Chrome\User Data\Default\")
        list20_arrayoutputchrome.Add(Environment.GetEnvironmentVariable("localappdata") & "\Torch\User Data\Default\")
        list20_arrayoutputchrome.Add(Environment.GetEnvironmentVariable("localappdata") & "\Slimjet\User Data\Default\")
        list20_arrayoutputchrome.Add(Environment.GetEnvironmentVariable("localappdata") & "\CatalinaGroup\Citrio\User Data\Default\")
        list20_arrayoutputchrome.Add(Environment.GetEnvironmentVariable("localappdata") & "\Comodo\Dragon\User Data\Default\")
        list20_arrayoutputchrome.Add(Environment.GetEnvironmentVariable("localappdata") & "\aviator\User Data\Default\")
        list20_arrayoutputchrome.Add(Environment.GetEnvironmentVariable("localappdata") & "\Vivaldi\User Data\Default\")
        list20_arrayoutputchrome.Add(Environment.GetEnvironmentVariable("appdata") & "\Opera Software\Opera Stable\")
        list20_arrayoutputchrome.Add(Environment.GetEnvironmentVariable("appdata") & "\baidu\spark\profile\")

        Dim chrextID As String = ""
        Dim chrextBlock As Boolean = False
        For Each chrExtPathInfo As String In list20_arrayoutputchrome

            chrExtPath = chrExtPathInfo
            ' "Secure Preferences" is preferred and "Preferences" is the fallback. The entry
            ' containing "baidu\spark" always reads "pref" instead.
            chrExtSecurePre = chrExtPathInfo & "Secure Preferences"
            chrExtPre = chrExtPathInfo & "Extensions\"

            If File.Exists(chrExtSecurePre) = False Then
                chrExtSecurePre = chrExtPathInfo & "Preferences"
            End If
            If chrExtPathInfo.Contains("baidu\spark") Then 'Baidu
                chrExtSecurePre = chrExtPathInfo & "pref"
            End If

            If File.Exists(chrExtSecurePre) Then
                Dim objReader As New StreamReader(chrExtSecurePre)
                ' The whole file is read into memory, and CR and LF characters are stripped so the
                ' patterns below can span what were separate lines.
                chrExtKeyword = objReader.ReadToEnd()
                objReader.Close()

                chrExtKeyword = Replace(chrExtKeyword, Chr(13), "")
                chrExtKeyword = Replace(chrExtKeyword, Chr(10), "")
                chrExtKeyword = Replace(chrExtKeyword, vbCrLf, "")
                chrExtKeyword = Replace(chrExtKeyword, vbCrLf, "")
                Dim mxData As Match
                ' Each match pairs a "name" string with the next "path" string that follows it.
                ' The lazy gaps let the name group swallow text between several "name" keys, which
                ' the next two lines trim away.
                mxData = Regex.Match(chrExtKeyword, """name"" ?: ?""(..*?)""*?""path"" ?: ?""(..[^/]*?)""", RegexOptions.IgnoreCase)

                While mxData.Success
                    Dim mxChrName As String = mxData.Groups(1).Value
                    ' Only the text after the last "name": opener is kept, and anything from a
                    ' closing quote plus comma onward is cut. For example, a capture of
                    ' x","name":"Ad Block", "v" reduces to "Ad Block".
                    mxChrName = Regex.Replace(mxChrName, ".*""name"" ?: ?""", "")
                    mxChrName = Regex.Replace(mxChrName, """ ?,.*", "")

                    ' JSON escapes are undone and forward slashes become backslashes. A path
                    ' without a drive colon is treated as relative to the profile's Extensions
                    ' folder, so "abcd\1.0_0" becomes "<profile>Extensions\abcd\1.0_0".
                    Dim mxChrPath As String = Replace(mxData.Groups(2).Value, "\\", "\")
                    mxChrPath = Replace(mxChrPath, "/", "\")
                    If Not mxChrPath.Contains(":\") Then mxChrPath = chrExtPre & mxChrPath
                    'Google Chrome  
                    If chrExtPathInfo.Contains("\Google\Chrome\") Then
                        ' For the first profile in the list, only paths lying inside that profile
                        ' are listed. They are coloured Tomato when the folder exists and
                        ' SlateGray when it does not.
                        If mxChrPath.Contains(chrExtPathInfo) Then
                            dgv.Rows.Add(True, My.Resources.chrome, "[14-CHRPLUG]**" & mxChrName, mxChrPath)
                            If Directory.Exists(mxChrPath) Then
                                dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Tomato
                            Else
                                dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.SlateGray
                            End If
                        End If
                    Else
                        '13-OTHPLUG  
                        dgv.Rows.Add(False, ProcessIcon, "[13-OTHPLUG]**" & mxChrName, mxChrPath)
                        ' Extensions from the other profiles become unticked [13-OTHPLUG] rows.
                        ' The icon pass later picks their icon from substrings of the path.
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.WhiteSmoke
                    End If

                    mxData = mxData.NextMatch()
                End While

            End If
        Next

        '========================================================== 
        frm3labelstring = "3rd-party Webbrowser Extensions..."
        System.Threading.Thread.Sleep(lbl_timer)
        Dim path_ff As String = ""
        ' "." is the fallback profile folder, so when profiles.ini has no matching entry the files
        ' below are looked for directly under the Profiles folder.
        Dim strProfile As String = "."
        path_ff = Environment.GetEnvironmentVariable("appdata") & "\Mozilla\Firefox\"
        Try
            If File.Exists(path_ff & "profiles.ini") Then
                Dim objReader As New StreamReader(path_ff & "profiles.ini")
                chrExtKeyword = objReader.ReadToEnd()
                objReader.Close()

                chrExtKeyword = Replace(chrExtKeyword, Chr(13), "")
                chrExtKeyword = Replace(chrExtKeyword, Chr(10), "")
                chrExtKeyword = Replace(chrExtKeyword, vbCrLf, "")
                chrExtKeyword = Replace(chrExtKeyword, vbCrLf, "")
                Dim mxData As Match
                ' The line breaks are gone, so the path stops before the next "=": it cannot run
                ' on into the next profile.
                mxData = Regex.Match(chrExtKeyword, "path=(profiles/[^=]*?\.default)", RegexOptions.IgnoreCase)

                If mxData.Success Then
                    ' Uses only the first "Path=Profiles/....default" entry in profiles.ini, with
                    ' the "profiles/" prefix removed. For example "Path=Profiles/ab12.default"
                    ' gives "ab12.default".
                    strProfile = Regex.Replace(mxData.Groups(1).Value, "profiles/", "", RegexOptions.IgnoreCase)
                End If

                'Firefox extensions.json (35.0+)
                If File.Exists(path_ff & "Profiles\" & strProfile & "\extensions.json") Then
                    objReader = New StreamReader(path_ff & "Profiles\" & strProfile & "\extensions.json")
                    chrExtKeyword = objReader.ReadToEnd()
                    objReader.Close()

                    chrExtKeyword = Replace(chrExtKeyword, Chr(13), "")
                    chrExtKeyword = Replace(chrExtKeyword, Chr(10), "")
                    chrExtKeyword = Replace(chrExtKeyword, vbCrLf, "")
                    chrExtKeyword = Replace(chrExtKeyword, vbCrLf, "")
                    ' Group 1 runs from a "name" value up to the quote before the following
                    ' "descriptor" key, and group 2 is the descriptor path. The replacements below
                    ' keep only the last name in group 1 and cut it at its closing quote.
                    mxData = Regex.Match(chrExtKeyword, """name"":""(.*?"")descriptor"":""(.*?)""", RegexOptions.IgnoreCase)
                    While mxData.Success

                        Dim mxChrName As String = mxData.Groups(1).Value
                        mxChrName = Regex.Replace(mxChrName, ".*""name"":""", "")
                        mxChrName = Regex.Replace(mxChrName, """[,|\}].*", "")
                        mxChrName = Regex.Replace(mxChrName, "\},.*", "") ' block on last 
                        Dim mxChrPath As String = Replace(mxData.Groups(2).Value, "\\", "\")

                        '13-OTHPLUG  
                        dgv.Rows.Add(False, My.Resources.firefox, "[13-OTHPLUG]**" & mxChrName, mxChrPath)
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.WhiteSmoke
                        dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Peru

                        mxData = mxData.NextMatch()
                    End While

                End If

                If File.Exists(path_ff & "Profiles\" & strProfile & "\pluginreg.dat") Then 'Firefox plugins
                    objReader = New StreamReader(path_ff & "Profiles\" & strProfile & "\pluginreg.dat")
                    chrExtKeyword = objReader.ReadToEnd()
                    objReader.Close()

                    chrExtKeyword = Replace(chrExtKeyword, Chr(13), "")
                    chrExtKeyword = Replace(chrExtKeyword, Chr(10), "")
                    chrExtKeyword = Replace(chrExtKeyword, vbCrLf, "")
                    chrExtKeyword = Replace(chrExtKeyword, vbCrLf, "")
                    ' pluginreg.dat is scanned as pipe-separated text. Group 1 is a drive-letter
                    ' path ending at a pipe, and group 2 is the field after seven further pipes
                    ' and one more character, used as the plugin label.
                    mxData = Regex.Match(chrExtKeyword, "([a-z]:\\.*?)\|.*?\|.*?\|.*?\|.*?\|.*?\|.*?\|.(.*?)\|", RegexOptions.IgnoreCase)
                    While mxData.Success

                        '13-OTHPLUG  
                        dgv.Rows.Add(False, My.Resources.firefox, "[13-OTHPLUG]**" & mxData.Groups(2).Value, Replace(mxData.Groups(1).Value, "\\", "\"))

                        dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Peru
                        dgv.Rows(dgv.Rows.Count - 1).Cells(2).Style.BackColor = Color.WhiteSmoke

                        mxData = mxData.NextMatch()
                    End While

                End If

            End If

        Catch ex As Exception
        End Try

        '========================================================== 
        list20_arrayoutput.Clear()
        ' Rows for sections 22 and 25 are added with fixed labels, and their path cells come
        ' straight from the list22 and list25 fields.
        dgv.Rows.Add(True, My.Resources.hosts, "[22-RMHOSTS]**[#127.0.0.1 blah.blah.com]", list22)

        '=================== policiesscript================= 
        dgv.Rows.Add(True, My.Resources.policyscript, "[25-SCRIPTS]**[EMPTY]", list25)

        '========================================================== 
        frm3labelstring = "Getting Configurations..."
        System.Threading.Thread.Sleep(lbl_timer)
        '========================================================== 

        dgv.Rows.Add(False, My.Resources.regedit, "[40-WNLOGON]**[DEFAULT]", "")
        ' This block writes into the [40-WNLOGON] row added just before it, through dgv.Rows.Count
        ' - 1. Adding any row in between would send the text to the wrong row.
        Try
            Dim ext95_shell As String = ""
            Dim ext95_userinit As String = ""
            Dim ext95_temp As String = ""
            Dim regkey_wnlogon_shell As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
            regkey_local = Registry.LocalMachine.OpenSubKey(regkey_wnlogon_shell, False)
            If regkey_local IsNot Nothing Then
                ext95_shell = regkey_local.GetValue("Shell", "N.A")
                ext95_userinit = regkey_local.GetValue("Userinit", "N.A")
                ' In a 64-bit process the Wow6432Node Winlogon values are appended after a space.
                ' For example, Shell "A" with a 32-bit Shell "B" gives "A B", and a missing 32-bit
                ' value adds "N.A".
                If processbits = 64 Then ' 64-bit process
                    regkey_local6432 = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Microsoft\Windows NT\CurrentVersion\Winlogon", False)
                    If regkey_local6432 IsNot Nothing Then
                        ext95_shell += " " & regkey_local6432.GetValue("Shell", "N.A")
                        ext95_userinit += " " & regkey_local6432.GetValue("Userinit", "N.A")
                    End If
                End If
            End If
            ext95_temp = Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows NT\CurrentVersion\Winlogon", "Shell", "N.A")
            ' Resulting text: "Shell : <machine> , <user> / Userinit : <machine>". The per-user
            ' Shell shows "N.A" when that value is missing.
            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Value = "Shell : " & ext95_shell & " , " & ext95_temp & " / Userinit : " & ext95_userinit
        Catch ex As Exception
            errorlist.Add("[40] - Winlogon - " & ex.Message)
        End Try
        '#################################################################################### 
        '41  AppInit_DLLs
        '####################################################################################    
        Try
            ' A 64-bit process shows both the 64-bit and Wow6432Node AppInit_DLLs values. A 32-bit
            ' process reads only the normal path. A missing value contributes an empty string.
            If processbits = 64 Then ' 64-bit process
                Dim ext114_x64 As String = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows", "AppInit_DLLs", Nothing)
                Dim ext114_x86 As String = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Microsoft\Windows NT\CurrentVersion\Windows", "AppInit_DLLs", Nothing)
                dgv.Rows.Add(False, My.Resources.regedit, "[41-APPINIT]**[DEFAULT]", "AppInit_DLLs : " & ext114_x64 & " / (AppInit_DLLs x86) : " & ext114_x86)
            Else
                Dim ext114_x86 As String = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows", "AppInit_DLLs", Nothing)
                dgv.Rows.Add(False, My.Resources.regedit, "[41-APPINIT]**[DEFAULT]", "AppInit_DLLs : " & ext114_x86)
            End If
        Catch ex As Exception
            errorlist.Add("[41] - " & ex.Message)
        End Try

        '==================================== 
        dgv.Rows.Add(False, My.Resources.iexplore, "[45-HOMEPAG]**http://www.google.com", list45)
        '==================================== 
        dgv.Rows.Add(False, My.Resources.recycle_full, "[50-TYPEURL]**[EMPTY]", list50)
        ' This block and the next fill the [50-TYPEURL] row added just above. They must run before
        ' any other row is added.
        list20_arrayoutput.Clear()
        Dim mx2 As Integer = 0
        Try
            Dim regkey_typeURL_current As String = "Software\Microsoft\Internet Explorer\TypedURLs"
            regkey_current = Registry.CurrentUser.OpenSubKey(regkey_typeURL_current, False)
            If regkey_current IsNot Nothing Then
                Dim arrNames() As String = regkey_current.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regkey_typeURL_name As String = arrNames(i)
                    mx2 += 1
                    Dim regkey_typeURL_value As String = regkey_current.GetValue(regkey_typeURL_name)
                    Dim mx3 As Match = Regex.Match(regkey_typeURL_value, "https?://")
                    If mx3.Success Then
                        regkey_typeURL_value = Regex.Replace(regkey_typeURL_value, "https?://", "")
                        regkey_typeURL_value = Regex.Replace(regkey_typeURL_value, "/.*", "")
                        regkey_typeURL_value = Regex.Replace(regkey_typeURL_value, "^www\.", "")
                        list20_arrayoutput.Add(regkey_typeURL_value)
                    End If
                Next i
            End If
        Catch ex As Exception
        End Try
        Try
            Dim regkey_typeURL_current As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\TypedPaths"
            regkey_current = Registry.CurrentUser.OpenSubKey(regkey_typeURL_current, False)
            If regkey_current IsNot Nothing Then
                Dim arrNames() As String = regkey_current.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regkey_typeURL_name As String = arrNames(i)
                    mx2 += 1
                    Dim regkey_typeURL_value As String = regkey_current.GetValue(regkey_typeURL_name)
                    ' Only typed paths starting with "\\" are kept, unchanged. Other typed paths
                    ' are not listed.
                    Dim mx3 As Match = Regex.Match(regkey_typeURL_value, "^\\\\.*")
                    If mx3.Success Then
                        list20_arrayoutput.Add(regkey_typeURL_value)
                    End If
                Next i
            End If
        Catch ex As Exception
        End Try

        '==================================== 
        If list20_arrayoutput.Count > 0 Then
            ' Hosts and paths are sorted and joined with " / " into the [50-TYPEURL] row. With
            ' none found, that row keeps the list50 value.
            list20_arrayoutput.Sort()
            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Value = String.Join(" / ", list20_arrayoutput.ToArray)
        End If
        '==================================== 
        dgv.Rows.Add(False, My.Resources.recycle_full, "[51-RECYCLE]**[EMPTY]", list51)
        '==================================== 
        dgv.Rows.Add(False, My.Resources.recycle_full, "[53-CLEARDO]**[EMPTY]", list53)
        '==================================== 
        dgv.Rows.Add(False, My.Resources.recycle_full, "[54-CLEARIC]**[EMPTY]", list54)
        '==================================== 
        dgv.Rows.Add(False, My.Resources.recycle_full, "[55-ZONEMAP]**[EMPTY]", list55)
        'ZoneMap 
        Try
            ' ZoneMap domain names are listed as subkeys. mx2 is reset here after serving as a
            ' counter in the typed-URL blocks.
            list20_arrayoutput.Clear()
            Dim regkey_zonemap_current As String = "Software\Microsoft\Windows\CurrentVersion\Internet Settings\ZoneMap\Domains"
            Dim ext119_temp As String
            regkey_current = Registry.CurrentUser.OpenSubKey(regkey_zonemap_current, False)
            mx2 = 0
            If regkey_current IsNot Nothing Then

                For Each s4 As String In regkey_current.GetSubKeyNames
                    ext119_temp = s4
                    list20_arrayoutput.Add(ext119_temp)
                    ' The check comes before the increment, so names are added while mx2 runs from
                    ' 0 to 201. The 202nd name triggers "....More" and ends the loop, giving at
                    ' most 202 names plus the marker.
                    If mx2 > 200 Then
                        list20_arrayoutput.Add("....More")
                        Exit For
                    End If
                    mx2 += 1

                Next
            End If
            If list20_arrayoutput.Count > 0 Then
                dgv.Rows(dgv.Rows.Count - 1).Cells(3).Value = String.Join(" , ", list20_arrayoutput.ToArray)
            End If
        Catch ex As Exception
            errorlist.Add("[55] - " & ex.Message)
        End Try

        '======================= 
        dgv.Rows.Add(False, My.Resources.recycle_full, "[56-ALLOWPP]**[EMPTY]", list56)
        '=========================== 
        list20_arrayoutput.Clear()
        Try
            ' The value names under New Windows\Allow are joined with " , " into the [56-ALLOWPP]
            ' row when there are any.
            Dim regkey_allow_current As String = "Software\Microsoft\Internet Explorer\New Windows\Allow"
            regkey_current = Registry.CurrentUser.OpenSubKey(regkey_allow_current, False)
            If regkey_current IsNot Nothing Then
                Dim arrNames() As String = regkey_current.GetValueNames()
                Dim i As Integer
                For i = 0 To arrNames.Length - 1
                    Dim regkey_allow_name As String = arrNames(i)
                    list20_arrayoutput.Add(regkey_allow_name)

                Next
                If list20_arrayoutput.Count > 0 Then
                    dgv.Rows(dgv.Rows.Count - 1).Cells(3).Value = String.Join(" , ", list20_arrayoutput.ToArray)
                End If
            End If
        Catch ex As Exception
            errorlist.Add("[56] - " & ex.Message)
        End Try
        ' Colours the [56-ALLOWPP] row blue whether or not the read above succeeded, because this
        ' line sits outside its Try.
        dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Blue
        list20_arrayoutput.Clear()
        '========================================================== 
        dgv.Rows.Add(False, My.Resources.iexplore, "[65-SECHOME]**[EMPTY]", list65)
        Dim ext128_temp1 As String

        Try 'ext128 regkey_current 
            ' rvkvalue_hkcu reads the named per-user value. Only a non-empty result replaces the
            ' list65 text in the [65-SECHOME] row, and any failure is swallowed.
            ext128_temp1 = rvkvalue_hkcu("Software\Microsoft\Internet Explorer\Main", "Secondary Start Pages")
            If ext128_temp1.Length > 0 Then
                dgv.Rows(dgv.Rows.Count - 1).Cells(3).Value = ext128_temp1
            End If
        Catch ex As Exception
        End Try
        '####################################################################################    
        dgv.Rows.Add(False, My.Resources.iexplore, "[66-LANCONN]**[DEFAULT]", list66)  '[LanConn]  
        ' Builds the text for the [66-LANCONN] row from byte 8 of DefaultConnectionSettings, plus
        ' AutoConfigURL and ProxyServer when present. The whole list is joined with ", ". A blob
        ' shorter than nine bytes throws, and the empty Catch then leaves the row's list66 text in
        ' place.
        Try
            Dim lanconn_list As New List(Of String)
            Dim regkey_LanConn_current As String = "Software\Microsoft\Windows\CurrentVersion\Internet Settings\Connections"
            Dim ext133_temp As Byte()

            regkey_current = Registry.CurrentUser.OpenSubKey(regkey_LanConn_current, False)
            If regkey_current IsNot Nothing Then
                ext133_temp = regkey_current.GetValue("DefaultConnectionSettings")
                If ext133_temp IsNot Nothing Then
                    ' The byte goes through ToString and then Hex. A byte of 11 becomes "11" and
                    ' then "B", and 9 stays "9". Among the handled values, which all have the
                    ' lowest bit set, flag 1 follows bit value 8, flag 2 bit value 4 and flag 3
                    ' bit value 2. So "B" (8+2+1) gives True, False, True.
                    If Hex(ext133_temp(8).ToString) = "1" Then
                        lanconn_list.Add("1 : False")
                        lanconn_list.Add("2 : False")
                        lanconn_list.Add("3 : False")
                    ElseIf Hex(ext133_temp(8).ToString) = "9" Then
                        lanconn_list.Add("1 : True")
                        lanconn_list.Add("2 : False")
                        lanconn_list.Add("3 : False")
                    ElseIf Hex(ext133_temp(8).ToString) = "3" Then
                        lanconn_list.Add("1 : False")
                        lanconn_list.Add("2 : False")
                        lanconn_list.Add("3 : True")
                    ElseIf Hex(ext133_temp(8).ToString) = "B" Then
                        lanconn_list.Add("1 : True")
                        lanconn_list.Add("2 : False")
                        lanconn_list.Add("3 : True")
                    ElseIf Hex(ext133_temp(8).ToString()) = "5" Then
                        lanconn_list.Add("1 : False")
                        lanconn_list.Add("2 : True")
                        lanconn_list.Add("3 : False")
                    ElseIf Hex(ext133_temp(8).ToString()) = "D" Then
                        lanconn_list.Add("1 : True")
                        lanconn_list.Add("2 : True")
                        lanconn_list.Add("3 : False")
                    ElseIf Hex(ext133_temp(8).ToString()) = "7" Then
                        lanconn_list.Add("1 : False")
                        lanconn_list.Add("2 : True")
                        lanconn_list.Add("3 : True")
                    ElseIf Hex(ext133_temp(8).ToString()) = "F" Then
                        lanconn_list.Add("1 : True")
                        lanconn_list.Add("2 : True")
                        lanconn_list.Add("3 : True")
                    Else
                        ' Any other byte value, including values without the lowest bit, reports
                        ' all three flags as "Unknown".
                        lanconn_list.Add("1 : Unknown")
                        lanconn_list.Add("2 : Unknown")
                        lanconn_list.Add("3 : Unknown")
                    End If
                End If
            End If
            Try
                ' Nested Try blocks keep a failed proxy read from discarding the flags already
                ' collected.
                Dim ext133_temp2 As String = Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Internet Settings", "AutoConfigURL", Nothing)
                If ext133_temp2 IsNot Nothing Then
                    lanconn_list.Add("Auto Configuration Script URL : " & ext133_temp2)
                End If
            Catch ex As Exception
            End Try
            Try
                Dim ext134_temp As String = Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Internet Settings", "ProxyServer", Nothing)
                If ext134_temp IsNot Nothing Then
                    lanconn_list.Add("ProxyServer : " & ext134_temp)
                End If
            Catch ex As Exception
            End Try
            '=================== 
            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Value = String.Join(", ", lanconn_list.ToArray)

        Catch ex As Exception
        End Try

        '#################################################################################### 
        'BrowUrl  [67-BROWURL]**[REMOVE]   
        '####################################################################################    
        dgv.Rows.Add(False, My.Resources.iexplore, "[67-BROWURL]**[REMOVE]", list67)

        'WinStartUp  [68-WINLOAD]**[REMOVE]   
        '#################################################################################### 
        dgv.Rows.Add(False, My.Resources.regedit, "[68-WINLOAD]**[REMOVE]", "")
        ' Writes "Run : <value> / Load : <value>" into the [68-WINLOAD] row, with "N.A" for each
        ' missing value. This must directly follow that row's Add.
        ext128_temp1 = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows NT\CurrentVersion\Windows", "Run", "N.A")
        Dim ext128_temp2 As String = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows NT\CurrentVersion\Windows", "Load", "N.A")
        dgv.Rows(dgv.Rows.Count - 1).Cells(3).Value = "Run : " & ext128_temp1 & " / Load : " & ext128_temp2
        ' Group Policy Extensions  
        dgv.Rows.Add(False, My.Resources.policyscript, "[69-GRPEDIT]**[REMOVE]", list69)

        '#################################################################################### 
        dgv.Rows.Add(False, My.Resources.fakeexe, "[80-FAKEEXE]**[REMOVE]", list80)
        '#################################################################################### 
        'fake system executables running outside the system folders
        If aq.Count > 0 Then
            ' Joins the collected fakeexe paths with " / " into the [80-FAKEEXE] row and
            ' highlights that cell. With none found, the row keeps list80 and no colour.
            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Value = String.Join(" / ", aq.ToArray)
            dgv.Rows(dgv.Rows.Count - 1).Cells(3).Style.BackColor = Color.GreenYellow
        End If

        ' Fixed rows for sections 96 to 99. Their labels and list fields are set here and nothing
        ' scanned above changes them.
        dgv.Rows.Add(False, My.Resources.taskmgr, "[96-KILLPRO]**[DEFAULT]", list96)
        dgv.Rows.Add(False, My.Resources.progress_bar, "[97-PROCBAR]**[HIDE]", list97)
        dgv.Rows.Add(False, My.Resources.lastrun, "[98-LASTRUN]**" & Environ("WINDIR") & "\system32\taskmgr.exe", list98)
        dgv.Rows.Add(False, My.Resources.lastrun, "[98-LASTRUN]**" & Environ("PROGRAMFILES") & "\Internet Explorer\iexplore.exe", list98)
        dgv.Rows.Add(False, My.Resources.lastrun, "[98-LASTRUN]**" & "cmd.exe /c type-here your command, run command-prompt in hidden mode", list98)

        ' The program's own executable path is placed in the [99-ADDTASK] row.
        dgv.Rows.Add(False, My.Resources.allkillernew, "[99-ADDTASK]**SeldaNor", Application.ExecutablePath)
        dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.ForeColor = Color.Blue
        '====================================
        Try
            ' The label column is sorted as text. Because every label starts with "[" and two
            ' digits, rows group by section number, for example "[05-..." before "[14-...".
            dgv.Sort(dgv.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
            ' Inserted after the sort so it stays first. Like every scanned row, its icon cell is
            ' empty, because ProcessIcon is still Nothing here.
            dgv.Rows.Insert(0, True, ProcessIcon, "[00-PROCESS]**explorer", Environ("windir") & "\explorer.exe")
            dgv.Rows(0).DefaultCellStyle.ForeColor = Color.Blue
        Catch ex As Exception
        End Try
        '==================================== 
        list20_arrayoutput.Clear()
        '== RemoveDup ================ 
        For mx2 = dgv.Rows.Count - 1 To 0 Step -1
            ' Removes duplicates by lowercased label plus path. Walking from the bottom keeps
            ' indexes valid after RemoveAt. The lowest row of each duplicate set survives and
            ' higher copies go, so an identical process row would outlive the inserted explorer
            ' row at index 0.
            If list20_arrayoutput.IndexOf(LCase(dgv.Rows(mx2).Cells(2).Value.ToString & dgv.Rows(mx2).Cells(3).Value.ToString)) = -1 Then
                list20_arrayoutput.Add(LCase(dgv.Rows(mx2).Cells(2).Value.ToString & dgv.Rows(mx2).Cells(3).Value.ToString))
            Else
                dgv.Rows.RemoveAt(mx2)
            End If
        Next
        list20_arrayoutput.Clear()
        Dim filepath As String = ""
        '#################################################################################### 
        frm3labelstring = "Getting Process Icons..."
        System.Threading.Thread.Sleep(lbl_timer)
        ' Pass over every remaining row: normalises the path cell, picks an icon, and applies the
        ' service and section-number colours.
        For mx2 = 0 To dgv.Rows.Count - 1
            Dim rowname As String = dgv.Rows(mx2).Cells(2).Value.ToString
            Dim pathinfo As String = dgv.Rows(mx2).Cells(3).Value.ToString
            ' Empty paths are shown as "N.A", which the regex below cannot match, so such rows end
            ' with the notexists icon.
            If pathinfo.Length = 0 Then
                dgv.Rows(mx2).Cells(3).Value = "N.A"
                pathinfo = "N.A"
            End If
            ' Quotes are stripped from the displayed cell only. pathinfo keeps them, which lets
            ' the path regex stop at a closing quote.
            dgv.Rows(mx2).Cells(3).Value = Replace(pathinfo, Chr(34), "")
            ' Other-browser extension rows get an icon from a substring of the path, with the
            ' generic plugin icon when no substring matches. They never go through the file
            ' lookup.
            If rowname.Contains("[13-OTHPLUG]") Then
                If LCase(pathinfo).Contains("\comodo\dragon\") Then
                    dgv.Rows(mx2).Cells(1).Value = My.Resources.dragon
                    GoTo skip_deep_check
                End If
                If LCase(pathinfo).Contains("\torch\") Then
                    dgv.Rows(mx2).Cells(1).Value = My.Resources.torch
                    GoTo skip_deep_check
                End If
                If LCase(pathinfo).Contains("\slimjet\") Then
                    dgv.Rows(mx2).Cells(1).Value = My.Resources.slimjet
                    GoTo skip_deep_check
                End If
                If LCase(pathinfo).Contains("\aviator\") Then
                    dgv.Rows(mx2).Cells(1).Value = My.Resources.aviator
                    GoTo skip_deep_check
                End If
                If LCase(pathinfo).Contains("\catalinagroup\") Then
                    dgv.Rows(mx2).Cells(1).Value = My.Resources.citrio
                    GoTo skip_deep_check
                End If
                If LCase(pathinfo).Contains("\opera") Then
                    dgv.Rows(mx2).Cells(1).Value = My.Resources.opera
                    GoTo skip_deep_check
                End If
                If LCase(pathinfo).Contains("\baidu\") Then
                    dgv.Rows(mx2).Cells(1).Value = My.Resources.baidu_spark
                    GoTo skip_deep_check
                End If
                dgv.Rows(mx2).Cells(1).Value = My.Resources.otherplugin
                GoTo skip_deep_check
            End If
            ' Rows added with a resource image already have an icon. Only rows created with the
            ' empty ProcessIcon continue to the file lookup.
            If dgv.Rows(mx2).Cells(1).Value IsNot Nothing Then
                GoTo skip_deep_check
            End If
            ' Finds a drive-letter path ending in a dot and three letters, using characters other
            ' than <, >, ", *, ?, : and /. With the quotes still in pathinfo, "\"C:\Program
            ' Files\A\a.exe\" -x" yields "C:\Program Files\A\a.exe".
            Dim tmx2 As Match = Regex.Match(pathinfo, "([a-z]:\\.[^\<|\>|""|\*|\?|:|\/]*\.[a-z]{3})", RegexOptions.IgnoreCase)
            If tmx2.Success Then
                filepath = tmx2.Groups(1).Value
                ' DLL paths get the generic drivers icon without checking that the file exists.
                If filepath.ToLower.EndsWith(".dll") Then
                    dgv.Rows(mx2).Cells(1).Value = My.Resources.drivers
                    GoTo skip_deep_check
                End If
                If File.Exists(filepath) Then
                    Try
                        ' Extracted icons are cached in ImageList1 keyed by path, so a file
                        ' referenced by several rows is read once. An extraction failure gives
                        ' that row the notexists icon.
                        If Not ImageList1.Images.ContainsKey(filepath) Then
                            ProcessIcon = System.Drawing.Icon.ExtractAssociatedIcon(filepath)
                            ImageList1.Images.Add(filepath, ProcessIcon)
                        End If
                        dgv.Rows(mx2).Cells(1).Value = ImageList1.Images(filepath)
                    Catch ex As Exception
                        dgv.Rows(mx2).Cells(1).Value = My.Resources.notexists
                    End Try
                    GoTo skip_deep_check
                End If
            End If
            ' Reached when no path matched, or the matched file does not exist.
            dgv.Rows(mx2).Cells(1).Value = My.Resources.notexists
skip_deep_check:
            If rowname.Contains("05-SERVICE") Then
                ' Finds the first DLL name in a service's path cell. It is lowercased, wrapped in
                ' brackets, and a name missing from filter_svc_dll turns the path cell LightBlue.
                Dim t5 As Match = Regex.Match(pathinfo, "([a-z0-9_\.]+\.dll)", RegexOptions.IgnoreCase)
                If t5.Success Then
                    If filter_arraylist.filter_svc_dll().Contains("[" & LCase(t5.Groups(1).Value.ToLower) & "]") = False Then
                        dgv.Rows(mx2).Cells(3).Style.BackColor = Color.LightBlue
                    End If
                End If
                ' rowname now holds only the bare service name, so the group match below no longer
                ' applies to service rows. Services fall in group 05, below every colour range
                ' anyway.
                rowname = LCase(Regex.Replace(rowname, ".*\*\*", ""))
                ' Service names not listed in filter_default_svc get a red label, checked against
                ' the bare lowercased name in brackets.
                If filter_arraylist.filter_default_svc().Contains("[" & rowname & "]") = False Then
                    dgv.Rows(mx2).Cells(2).Style.ForeColor = Color.Red
                End If
            End If

            ' The two-digit section number drives the row colours. For example "[55-ZONEMAP]" is
            ' at least 40, so its label turns AliceBlue, and it lies within 50 to 56, so its text
            ' turns blue. "[66-LANCONN]" falls within 65 to 80 and turns red.
            Dim m_temp As Match = Regex.Match(rowname, "^\[(\d\d)-")
            If m_temp.Success Then
                If CDbl(m_temp.Groups(1).Value) >= 40 Then
                    dgv.Rows(mx2).Cells(2).Style.BackColor = Color.AliceBlue
                End If

                If CDbl(m_temp.Groups(1).Value) >= 65 And CDbl(m_temp.Groups(1).Value) <= 80 Then
                    dgv.Rows(mx2).DefaultCellStyle.ForeColor = Color.Red
                End If
                If CDbl(m_temp.Groups(1).Value) >= 50 And CDbl(m_temp.Groups(1).Value) <= 56 Then
                    dgv.Rows(mx2).DefaultCellStyle.ForeColor = Color.Blue
                End If
            End If

        Next


        ' Each collected error becomes a pink row labelled "Error Section : [NN]" with the rest of
        ' the message in the path cell. These rows are added after the sort, so they stay at the
        ' bottom.
        For Each z As String In errorlist
            ' For "[07] - Access denied", group 1 is "[07]" and group 2 is "Access denied".
            Dim tq As Match = Regex.Match(z, "(\[..\]) - (.*)")
            If tq.Success Then
                Dim t5 As String = tq.Groups(1).Value
                Dim t6 As String = tq.Groups(2).Value
                dgv.Rows.Add(False, My.Resources.img_disable, "Error Section : " & t5, t6)
                dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.BackColor = Color.LightPink
            End If
        Next
        '#########################################################################################################################
        Dim tz As String = ".."
        ' Creates one disabled checkbox per section number in row order. Because the rows are
        ' sorted, each number shows up in one contiguous run. Error rows do not match the pattern
        ' and get no checkbox.
        For mx2 = 0 To dgv.Rows.Count - 1
            Dim m_temp As Match = Regex.Match(dgv.Rows(mx2).Cells(2).Value, "^.(\d\d)-")
            If m_temp.Success Then
                If tz <> m_temp.Groups(1).Value Then
                    Dim newcb As New CheckBox
                    newcb.Name = "list" & m_temp.Groups(1).Value
                    newcb.Text = m_temp.Groups(1).Value
                    newcb.AutoSize = True
                    newcb.Enabled = False
                    ' Section 00 is always unticked. Every other checkbox copies the tick in cell
                    ' 0 of the first row of its section.
                    If m_temp.Groups(1).Value = "00" Then
                        newcb.CheckState = CheckState.Unchecked
                    ElseIf dgv.Rows(mx2).Cells(0).Value = True Then
                        newcb.CheckState = CheckState.Checked
                    Else
                        newcb.CheckState = CheckState.Unchecked
                    End If

                    FlowLayoutPanel1.Controls.Add(newcb)

                    ' The handler is attached after CheckState is set, so the initial state does
                    ' not raise sectionCheckBox_CheckedChanged.
                    AddHandler newcb.CheckedChanged, AddressOf sectionCheckBox_CheckedChanged
                    tz = m_temp.Groups(1).Value
                End If

            End If
        Next


        PictureBox1.Image = My.Resources.allkillernew_big
        ' The "|" separators in etc_maintxt become line breaks in the text box.
        RichTextBox1.Text = Replace(etc_maintxt, "|", vbCrLf)
        startButton1.Text = etc_longbar
        RichTextBox1.Text = RichTextBox1.Text & vbCrLf
        '########################################################################################################################
        Try
            ' Builds a summary of consecutive rows that share a tag, for sections up to 21. Each
            ' run is listed as "NN-XXX..count", where XXX is the first three letters of the tag.
            Dim s38_count As Integer = 1
            list20_arrayoutput.Clear()

            For mx2 = 0 To dgv.Rows.Count - 1

                Dim m_temp As Match = Regex.Match(dgv.Rows(mx2).Cells(2).Value, "(\d+)\-(\w+)")
                ' The loop stops at the first row whose section number is above 21. Rows are
                ' sorted, so every later row is above 21 as well.
                If CInt(m_temp.Groups(1).Value) > 21 Then
                    Exit For
                End If
                Dim t1_3 As String = m_temp.Groups(2).Value
                Dim s38_2 As String = m_temp.Groups(1).Value & "-" & m_temp.Groups(2).Value.ToString.Substring(0, 3)

                ' Looks one row ahead. For rows "[05-SERVICE]a", "[05-SERVICE]b", "[06-TASKLST]c",
                ' row a finds the same tag and counts 2, then row b sees a different tag and adds
                ' "05-SER..2".
                m_temp = Regex.Match(dgv.Rows(mx2 + 1).Cells(2).Value, "(\d+)\-(\w+)")
                Dim t1_4 As String = m_temp.Groups(2).Value
                If t1_3 = t1_4 Then
                    s38_count += 1
                Else
                    ' The count restarts at 1 for the next run. The finished list is joined with "
                    ' / " after a blank line in RichTextBox1, and any exception here leaves the
                    ' summary out without an error row.
                    list20_arrayoutput.Add(s38_2 & ".." & s38_count.ToString)
                    s38_count = 1
                End If
            Next
            RichTextBox1.Text = RichTextBox1.Text & vbCrLf & String.Join(" / ", list20_arrayoutput.ToArray)
        Catch ex As Exception
        End Try

        ' Clears the grid selection and sets the context-menu captions and images from form fields
        ' and resources once the grid is complete.
        dgv.ClearSelection()
        BrowseThisToolStripMenuItem.Text = menu_browsefile
        DisableThisServiceToolStripMenuItem.Text = menu_disablesvc
        GetClipboardAllToolStripMenuItem.Text = menu_clip_board
        OpenSeldaNorcomToolStripMenuItem.Text = menu_opn_homepg
        DonateToolStripMenuItem.Text = menu_opn_paypal
        ExtensionToolStripMenuItem.Text = menu_extensions
        GoogleSearchToolStripMenuItem.Text = menu_web_search
        BrowseThisToolStripMenuItem.Image = My.Resources.img_browse
        DisableThisServiceToolStripMenuItem.Image = My.Resources.img_disable
        GoogleSearchToolStripMenuItem.Image = My.Resources.iexplore
        GetClipboardAllToolStripMenuItem.Image = My.Resources.img_save
        ExtensionToolStripMenuItem.Image = My.Resources.img_extension
        OpenSeldaNorcomToolStripMenuItem.Image = My.Resources.allkillernew
        DonateToolStripMenuItem.Image = My.Resources.img_paypal
    End Sub


#End Region


End Class
