' Declares a Windows Forms window whose designer fields hold buttons, a DataGridView with an image
' column, several right-click menus, a text box and layout panels, all wired through WithEvents.
' It also declares Win32 imports for opening a registry key, reading its last-write time and
' closing the handle, plus one for expanding short file paths. The constructor builds the
' controls, and Dispose releases them before the base form is torn down.
Imports System.ComponentModel
Imports System.Management
Imports Microsoft.Win32
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class toolForm2
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls created by InitializeComponent; WithEvents lets handlers bind to their events by
    ''' name with Handles clauses.
    ''' </summary>
    Friend WithEvents Button01 As System.Windows.Forms.Button
    Friend WithEvents dgv2 As System.Windows.Forms.DataGridView
    Friend WithEvents reg_menu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveFromRegistryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button02 As System.Windows.Forms.Button
    Friend WithEvents Button03 As System.Windows.Forms.Button
    Friend WithEvents Button05 As System.Windows.Forms.Button
    Friend WithEvents Button04 As Button
    Friend WithEvents hosts_menu As ContextMenuStrip
    Friend WithEvents OpenWithNotepadToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Button09 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents Button12 As Button
    Friend WithEvents Button06 As Button
    Friend WithEvents BrowseThisFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToClipboardAndSaveLogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CopyToClipboardAndSaveLogToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents event_menu As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents CopyToClipboardAndSaveLogToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button14 As Button
    Friend WithEvents Button15 As Button
    Friend WithEvents blank_menu As ContextMenuStrip
    Friend WithEvents CopyToClipboardAndSaveLogToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents Button17 As Button
    Friend WithEvents Button18 As Button
    Friend WithEvents Button19 As Button
    Friend WithEvents Button20 As Button
    Friend WithEvents Button21 As Button
    Friend WithEvents Column1 As DataGridViewImageColumn
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel

    Private result As Icon
    ''' <summary>
    ''' Win32 access right passed as samDesired to RegOpenKeyEx so a key is opened only for reading
    ''' values.
    ''' </summary>
    Public Const KEY_QUERY_VALUE As Integer = &H1
    ''' <summary>
    ''' Declared without a size, so it stays Nothing until an array is assigned.
    ''' </summary>
    Private tdtitle() As String
    Private tdwidth() As String
    ''' <summary>
    ''' Returns zero on success and writes the opened key handle into phkResult; Unicode makes the
    ''' runtime call the wide-character entry point.
    ''' </summary>
    Declare Unicode Function RegOpenKeyEx Lib "advapi32.DLL" Alias "RegOpenKeyEx" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As IntPtr) As Integer
    ''' <summary>
    ''' Only lpftLastWriteTime is ByRef, so the key's last-write time is the one output handed back
    ''' to the caller.
    ''' </summary>
    Declare Unicode Function RegQueryInfoKey Lib "advapi32.DLL" Alias "RegQueryInfoKey" (ByVal hKey As Integer, ByVal lpClass As String, ByVal lpcClass As Integer, ByVal lpReserved As Integer, ByVal lpcSubKey As Integer, ByVal lpcMaxSubKeyLen As Integer, ByVal lpcMaxClassLen As Integer, ByVal lpcValues As Integer, ByVal lpcMaxValueNameLen As Integer, ByVal lpcMaxValueLen As Integer, ByVal lpcbSecurityDescriptor As Integer, ByRef lpftLastWriteTime As ComTypes.FILETIME) As Integer
    Declare Unicode Function RegCloseKey Lib "advapi32.DLL" Alias "RegCloseKey" (ByVal hKey As IntPtr) As Integer
    ''' <summary>
    ''' Returns the long path's length in characters; if cchBuffer is too small it returns the size
    ''' needed instead, and zero on failure.
    ''' </summary>
    Private Declare Auto Function GetLongPathName Lib "kernel32.dll" (ByVal lpszShortPath As String, ByVal lpszLongPath As StringBuilder, ByVal cchBuffer As Integer) As Integer

    ''' <summary>
    ''' InitializeComponent must run first so every control field exists before any event can reach
    ''' its handler.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form's Dispose run even if disposing the components throws.
        Try
            ' Components are released only on explicit disposal, not from a finalizer, and the
            ' container is Nothing when the designer placed none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
