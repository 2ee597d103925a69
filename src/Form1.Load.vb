' Runs when the form loads. It sets up docking and language text, then requires Administrator
' role, an executable named seldanor.exe, and no other process with the same name, closing the
' form with a message if any check fails. Next it makes sure the Backup and log folders exist
' beside the executable. Finally it either runs processing() and exits when the file at alkTxtPath
' exists, or times filecreate() and reports the elapsed seconds.
Imports System.Data.SqlClient
Imports System
Imports System.Net.Mail
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Drawing.Printing
Imports System.Security.Principal
Imports System.Threading.Thread
Imports System.ServiceProcess

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bf00 = filter_arraylist.bf00Array()

        dgv.DoubleBuffered(True)
        TableLayoutPanel2.Dock = DockStyle.Fill
        dgv.Dock = DockStyle.Fill
        RichTextBox1.Dock = DockStyle.Fill
        resizeButton2.Dock = DockStyle.Fill
        RichTextBox1.Dock = DockStyle.Fill
        startButton1.Dock = DockStyle.Fill
        TextBox1.Dock = DockStyle.Fill
        FlowLayoutPanel1.Dock = DockStyle.Fill
        LinkLabel1.Dock = DockStyle.Fill

        frm3labelstring = "Running..."
        Call language()
        Dim principal As WindowsPrincipal = New WindowsPrincipal(WindowsIdentity.GetCurrent())
        Dim isCurrentPrincipalElevated As Boolean = principal.IsInRole(WindowsBuiltInRole.Administrator)
        If isCurrentPrincipalElevated Then
        Else
            splashForm3.Hide()
            Me.Activate()
            ' Each "|" in the message text becomes a line break before it is shown.
            MessageBox.Show(Replace(msg_as_administrator, "|", vbCrLf), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
            Exit Sub
        End If

        ' The path is lowercased first, so letter case does not matter. The directory separator
        ' must come right before the name, so a file such as "myseldanor.exe" fails this check.
        If LCase(Application.ExecutablePath).Contains(IO.Path.DirectorySeparatorChar & "seldanor.exe") = False Then
            splashForm3.Hide()
            Me.Activate()
            MsgBox(msg_check_file_names)
            MsgBox(Replace(msg_press_ok_to_exit, "|", vbCrLf))
            Me.Close()
            Exit Sub
        End If

        ' The count includes this process, so more than one means another copy is running.
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            splashForm3.Hide()
            Me.Activate()
            MsgBox("Application is already running...")
            Me.Close()
            Exit Sub
        End If

        If Not IO.Directory.Exists(Application.StartupPath & "\Backup") Then
            ' A failure to create the folder is ignored and loading continues.
            Try
                IO.Directory.CreateDirectory(Application.StartupPath & "\Backup")
            Catch ex1 As Exception

            End Try
        End If

        If Not IO.Directory.Exists(Application.StartupPath & "\log") Then
            Try
                IO.Directory.CreateDirectory(Application.StartupPath & "\log")
            Catch ex2 As Exception

            End Try
        End If

        If File.Exists(alkTxtPath) Then
            processing()
            ' Ends the whole process with exit code -1 once processing() returns.
            System.Environment.Exit(-1)
        Else
            splashForm3.Opacity = 1


            Dim sw1 = Stopwatch.StartNew
            Call filecreate()
            sw1.Stop()
            ' ElapsedMilliseconds is a Long and is narrowed to Integer here.
            Dim elapsedms As Integer = sw1.ElapsedMilliseconds
            Me.Activate()
            Me.TextBox1.Select()
            selchk = True
            ' For example, 2500 ms appends "2.5" to the text, while the integer division on the
            ' next line stores 2 in elapsedtxt.
            RichTextBox1.Text += " / Execution Time : " & (elapsedms / 1000)
            elapsedtxt = elapsedms \ 1000

        End If
    End Sub
End Class
