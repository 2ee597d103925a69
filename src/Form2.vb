Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32
Imports System.Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    'Métodos Dispose Form redefinido (limpeza da lista de componentes).
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the components
        ' throws.
        Try
            ' components stays Nothing when the designer added no components, so it is checked
            ' before use.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button01 As System.Windows.Forms.Button
    Friend WithEvents dgv2 As System.Windows.Forms.DataGridView
    Friend WithEvents reg_menu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveFromRegistryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button02 As System.Windows.Forms.Button
    Friend WithEvents Button03 As System.Windows.Forms.Button
    Friend WithEvents Button05 As System.Windows.Forms.Button
    Friend WithEvents Button04 As System.Windows.Forms.Button
    Friend WithEvents hosts_menu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenWithNotepadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button09 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button07 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button06 As System.Windows.Forms.Button
    Friend WithEvents BrowseThisFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToClipboardAndSaveLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToClipboardAndSaveLogToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button08 As System.Windows.Forms.Button
    Friend WithEvents event_menu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToClipboardAndSaveLogToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents blank_menu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToClipboardAndSaveLogToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel

    Private result As Icon ' creo una variabile che contine il risultato da estrarre
    ''' <summary>
    ''' Access right passed as samDesired to RegOpenKeyEx; it allows reading values but not writing
    ''' them.
    ''' </summary>
    Public Const KEY_QUERY_VALUE = &H1
    Private tdtitle As String()
    Private tdwidth As String()
    ''' <summary>
    ''' Asks GetExtendedTcpTable for TCP rows in every state, each carrying the owning process ID.
    ''' </summary>
    Const TCP_TABLE_OWNER_PID_ALL As Integer = 5

    ''' <summary>
    ''' Returns an icon handle that the caller owns and must release with DestroyIcon, or the handle
    ''' leaks.
    ''' </summary>
    Private Declare Auto Function ExtractAssociatedIcon Lib "shell32" _
    (ByVal hInst As IntPtr, ByVal path As String, _
    ByRef index As Integer) As IntPtr

    Private Declare Auto Function DestroyIcon Lib "user32" _
    (ByVal hIcon As IntPtr) As Boolean


    ' windows class signatures
    Declare Unicode Function RegOpenKeyEx Lib "advapi32.DLL" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As IntPtr) As Integer
    ''' <summary>
    ''' Only the last-write time comes back by reference, filled as a FILETIME.
    ''' </summary>
    Declare Unicode Function RegQueryInfoKey Lib "advapi32.DLL" (ByVal hKey As Integer, ByVal lpClass As String, ByVal lpcClass As Integer, ByVal lpReserved As Integer, ByVal lpcSubKey As Integer, ByVal lpcMaxSubKeyLen As Integer, ByVal lpcMaxClassLen As Integer, ByVal lpcValues As Integer, ByVal lpcMaxValueNameLen As Integer, ByVal lpcMaxValueLen As Integer, ByVal lpcbSecurityDescriptor As Integer, ByRef lpftLastWriteTime As System.Runtime.InteropServices.ComTypes.FILETIME) As Integer
    ''' <summary>
    ''' Every handle opened through RegOpenKeyEx has to be closed here.
    ''' </summary>
    Declare Unicode Function RegCloseKey Lib "advapi32.DLL" (ByVal hKey As IntPtr) As Integer
    ''' <summary>
    ''' Called first with a zero pointer, it returns the required buffer size in OutLen, which is
    ''' then allocated for the second call.
    ''' </summary>
    Declare Auto Function GetExtendedTcpTable Lib "iphlpapi.dll" (ByVal pTCPTable As IntPtr, ByRef OutLen As Integer, ByVal Sort As Boolean, ByVal IpVersion As Integer, ByVal dwClass As Integer, ByVal Reserved As Integer) As Integer

    ''' <summary>
    ''' cchBuffer counts characters in the StringBuilder; a return above it means the buffer was too
    ''' small, and zero means failure.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function GetLongPathName(ByVal lpszShortPath As String, ByVal lpszLongPath As StringBuilder, ByVal cchBuffer As Integer) As Integer
    End Function

    ''' <summary>
    ''' InitializeComponent has to run before any control field is used.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
