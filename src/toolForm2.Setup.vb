' Sets up a form that pairs a data grid with a panel of category buttons and shows the uninstall
' list by default, plus shared helpers for converting registry key names and FILETIME values. On
' load it copies the search text from Form1, sizes the layout, gives the context-menu items their
' images and texts, ensures a Backup folder exists, fills the grid through uninstalllist and marks
' Button01 as the active button. The list from btn_array is the single source of button suffixes
' that layout and colouring code loop over. colorset moves the LightCyan highlight to the clicked
' button and decides whether the delete-from-registry menu item is usable.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices.ComTypes
Partial Public Class toolForm2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so the text captured from Form1 at load stays readable from other code without a
    ''' reference to this form instance.
    ''' </summary>
    Public Shared questionar As String = ""

    Private Sub toolForm2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        btn_new_location()
    End Sub

    Private Sub dgv2_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgv2.CellMouseDown
        Try
            ' Right-click moves the current cell under the pointer so the context menu acts on
            ' that row; a header click gives index -1, the indexer throws, and the empty Catch
            ' ignores it.
            If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
                Me.dgv2.CurrentCell = Me.dgv2(e.ColumnIndex, e.RowIndex)
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub btn_new_location()
        Dim str As String
        Dim control As System.Windows.Forms.Button
        Try
            ' Buttons are looked up by name, "Button" plus each suffix; a missing one makes
            ' TryCast yield Nothing and the next line throws, which skips the grid width step for
            ' this call.
            For Each str In Me.btn_array
                control = TryCast(Me.FlowLayoutPanel1.Controls.Item(("Button" & str)), System.Windows.Forms.Button)
                control.AutoSize = True
                control.FlatStyle = FlatStyle.Flat
            Next
            ' &H28 is 40, so an 800-pixel form gives a 760-pixel grid.
            Me.dgv2.Width = (Me.Width - &H28)
        Catch ex As System.Exception
        End Try
        Me.TableLayoutPanel1.RowStyles.Item(0).SizeType = SizeType.Absolute
        ' Fixes the top row to end 10 pixels below Button15, the last suffix in btn_array, so
        ' after the wrapped buttons are laid out the whole panel stays visible and the grid takes
        ' the auto-sized row below.
        Me.TableLayoutPanel1.RowStyles.Item(0).Height = CSng(Me.Button15.Location.Y + Me.Button15.Height + 10)
        Me.TableLayoutPanel1.RowStyles.Item(1).SizeType = SizeType.AutoSize
    End Sub


    Private Sub toolForm2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim str As String
        Dim btn As System.Windows.Forms.Button
        dgv2.DoubleBuffered(True)


        ' Read once at load; later edits in Form1 are not seen here.
        questionar = Form1.TextBox1.Text

        btn_new_location()
        With Me
            .TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
            .FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
            .dgv2.Dock = System.Windows.Forms.DockStyle.Fill
        End With
        With Me
            RemoveFromRegistryToolStripMenuItem.Image = My.Resources.img_delete
            BrowseThisFileToolStripMenuItem.Image = My.Resources.img_browse
            CopyToClipboardAndSaveLogToolStripMenuItem.Image = My.Resources.img_save
            OpenWithNotepadToolStripMenuItem.Image = My.Resources.img_notepad
            CopyToClipboardAndSaveLogToolStripMenuItem1.Image = My.Resources.img_save
            CopyToClipboardAndSaveLogToolStripMenuItem4.Image = My.Resources.img_save


            ToolStripMenuItem1.Image = My.Resources.img_delete
            CopyToClipboardAndSaveLogToolStripMenuItem2.Image = My.Resources.img_save

            CopyToClipboardAndSaveLogToolStripMenuItem.Text = Form1.menu_clip_board
            CopyToClipboardAndSaveLogToolStripMenuItem1.Text = Form1.menu_clip_board
            CopyToClipboardAndSaveLogToolStripMenuItem2.Text = Form1.menu_clip_board
            CopyToClipboardAndSaveLogToolStripMenuItem4.Text = Form1.menu_clip_board

            BrowseThisFileToolStripMenuItem.Text = Form1.menu_browsefile
            RemoveFromRegistryToolStripMenuItem.Text = Form1.menu_delete_reg
            OpenWithNotepadToolStripMenuItem.Text = Form1.menu_opn_notepd
            ToolStripMenuItem1.Text = Form1.menu_clear_evnt


            ' The form caption follows Button01, the view shown first.
            .Text = Button01.Text
        End With
        ' The Backup folder under the application folder is created before uninstalllist fills the
        ' grid.
        If System.IO.Directory.Exists(Application.StartupPath & "\Backup") = False Then
            System.IO.Directory.CreateDirectory(Application.StartupPath & "\Backup")
        End If
        uninstalllist()

        dgv2.ContextMenuStrip = reg_menu

        ' Resets every listed button to the system colour, then the next line highlights Button01
        ' as the active view.
        For Each str In Me.btn_array
            btn = CType(Me.FlowLayoutPanel1.Controls.Item(("Button" & str.ToString)), Button)
            btn.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
        Next str
        Button01.BackColor = Color.LightCyan
        TextBox1.Text = ""
        TextBox1.BackColor = Color.White
        TextBox1.Select()
        Me.RemoveFromRegistryToolStripMenuItem.Enabled = True

    End Sub


    ''' <summary>
    ''' Returns a new list on each call; its order sets the loop order in layout and colouring, not
    ''' the on-screen order.
    ''' </summary>
    Function btn_array() As List(Of String)
        Dim button As New List(Of String)
        button.Add("21")
        button.Add("01")
        button.Add("03")
        button.Add("17")
        button.Add("06")
        button.Add("18")
        button.Add("05")
        button.Add("12")
        button.Add("02")
        button.Add("11")
        button.Add("10")
        button.Add("09")
        button.Add("20")
        button.Add("14")
        button.Add("04")
        button.Add("19")
        button.Add("15")

        Return button
    End Function 'btn_array

    ''' <summary>
    ''' Clears and refocuses the search box even when the clicked button is already active.
    ''' </summary>
    Private Sub colorset(ByVal sender As Object)
        TextBox1.Text = ""
        TextBox1.BackColor = System.Drawing.Color.White
        TextBox1.Select()

        Dim str As String
        Dim control As System.Windows.Forms.Button
        Dim color As Color
        Dim btn As Button = TryCast(sender, Button)
        ' LightCyan marks the active button, so clicking it again changes nothing else.
        If (btn.BackColor = Color.LightCyan) Then
        Else
            For Each str In Me.btn_array
                control = CType(Me.FlowLayoutPanel1.Controls.Item(("Button" & str.ToString)), Button)
                control.BackColor = Color.FromKnownColor(System.Drawing.KnownColor.Control)
            Next str

            ' Registry removal is turned off for Button09, Button14, Button18 and Button20 and
            ' turned on for every other button.
            If btn.Name = "Button09" Then
                Me.RemoveFromRegistryToolStripMenuItem.Enabled = False
            ElseIf btn.Name = "Button14" Then
                Me.RemoveFromRegistryToolStripMenuItem.Enabled = False
            ElseIf btn.Name = "Button18" Then
                Me.RemoveFromRegistryToolStripMenuItem.Enabled = False
            ElseIf btn.Name = "Button20" Then
                Me.RemoveFromRegistryToolStripMenuItem.Enabled = False
            Else
                Me.RemoveFromRegistryToolStripMenuItem.Enabled = True
            End If

            If btn Is Nothing Then
            Else
                btn.BackColor = Color.LightCyan
            End If
        End If
    End Sub

    Public Shared Function iconnull() As Object
        ' Returns shell32's icon 109, the placeholder for rows without an icon of their own.
        Return commonShared.ExtractIcon(Environ("WINDIR") & "\system32\shell32.dll", 109)
    End Function

    Public Shared Function FileTimeToDateTime(ByVal ft As System.Runtime.InteropServices.ComTypes.FILETIME) As DateTime
        Dim result As DateTime = DateTime.MaxValue
        ' dwLowDateTime is a signed Integer, so it is masked to keep its 32 bits unsigned; a low
        ' part of -1 becomes 4294967295 instead of subtracting one from the shifted high part.
        Dim ticks As Long = (CLng(ft.dwHighDateTime) << 32) + (CLng(ft.dwLowDateTime) And &HFFFFFFFFL)
        Try
            ' FromFileTime converts to local time and throws ArgumentOutOfRangeException for
            ' negative or too-large counts, which gives the DateTime.MaxValue result.
            result = DateTime.FromFileTime(ticks)
        Catch ex As ArgumentOutOfRangeException
            result = DateTime.MaxValue
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Maps a key path's root prefix to the Win32 predefined HKEY value, for example
    ''' "HKCU\Software" gives &amp;H80000001; the match is case-sensitive and an unknown root gives
    ''' -1.
    ''' </summary>
    Private Function hivehandle(ByVal key As String) As Integer
        If (key.StartsWith("HKLM") OrElse key.StartsWith("HKEY_LOCAL_MACHINE")) Then
            Return &H80000002
        End If
        If (key.StartsWith("HKCU") OrElse key.StartsWith("HKEY_CURRENT_USER")) Then
            Return &H80000001
        End If
        If (key.StartsWith("HKCR") OrElse key.StartsWith("HKEY_CLASSES_ROOT")) Then
            Return &H80000000
        End If
        If (key.StartsWith("HKU") OrElse key.StartsWith("HKEY_USERS")) Then
            Return &H80000003
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Unlike hivehandle, this needs the whole string to be a root name, in any letter case.
    ''' </summary>
    Private Function isabasekey(ByVal akey As String) As Boolean

        ' "HKLM\Software" returns False here, though hivehandle still maps it.
        Select Case akey.ToUpper
            Case "HKLM", "HKEY_LOCAL_MACHINE", "HKCU", "HKEY_CURRENT_USER", "HKCR", "HKEY_CLASSES_ROOT", "HKU", "HKEY_USERS"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Shared Function FileTimeToDateTimeUtc(ByVal ft As System.Runtime.InteropServices.ComTypes.FILETIME) As DateTime
        Dim result As DateTime = DateTime.MaxValue
        Dim ticks As Long = (CLng(ft.dwHighDateTime) << 32) + (CLng(ft.dwLowDateTime) And &HFFFFFFFFL)
        Try
            ' Same decoding as FileTimeToDateTime, but the result stays in UTC with no local-time
            ' conversion.
            result = DateTime.FromFileTimeUtc(ticks)
        Catch ex As ArgumentOutOfRangeException
            result = DateTime.MaxValue
        End Try
        Return result
    End Function

End Class
