' Partial form class holding counters, text buffers and Win32 declarations for emptying the
' Recycle Bin and refreshing its icon, adding recent documents, expanding short paths and reading
' a system metric. The constructor just builds the designer controls.
Imports System.Windows.Forms
Imports System.Text
Imports System.ServiceProcess
Imports System.Runtime.InteropServices

Partial Public Class Form1
#Region "vars"
    Private sectionver As String = "Created by SeldaNor.example / SVer.02-10-2018"
    Private elapsedtxt As Integer = 1
    Private lbl_timer As Integer = 80
    Private cmdoutputstr As String = ""
    Private downy As Integer
    Private upy As Integer
    Private bf00 As New List(Of String)
    Private selchk As Boolean = False
#End Region

#Region " API Declarations "
    ''' <summary>
    ''' The SHERB flags are bits that combine with Or, so 1 Or 2 Or 4 = 7 suppresses the
    ''' confirmation, the progress UI and the sound together.
    ''' </summary>
    Private Declare Function SHEmptyRecycleBin Lib "shell32.dll" Alias "SHEmptyRecycleBinA" (ByVal hWnd As Int32, ByVal pszRootPath As String, ByVal dwFlags As Int32) As Int32
    Private Const SHERB_NOCONFIRMATION As Integer = &H1
    Private Const SHERB_NOPROGRESSUI As Integer = &H2
    Private Const SHERB_NOSOUND As Integer = &H4
    Private Declare Function SHUpdateRecycleBinIcon Lib "shell32.dll" Alias "SHUpdateRecycleBinIcon" () As Int32

    Private Declare Function SHAddToRecentDocs Lib "Shell32" (ByVal lFlags As Long, ByVal lPv As Long) As Long
    Public Const SHARD_PATHA As Integer = &H2
    ''' <summary>
    ''' cchBuffer must match the StringBuilder capacity. A zero return signals failure.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetLongPathName", CharSet:=CharSet.Auto)> _
    Private Shared Function GetLongPathName(ByVal lpszShortPath As String, ByVal lpszLongPath As System.Text.StringBuilder, ByVal cchBuffer As Integer) As Integer
    End Function
    ''' <summary>
    ''' Index 67 asks GetSystemMetrics how the system booted, where zero means a normal boot.
    ''' </summary>
    Private Const SM_CLEANBOOT As Long = 67
    Private Declare Function GetSystemMetrics Lib "user32" Alias "GetSystemMetrics" (ByVal nIndex As Integer) As Integer
    Private dotint As Integer = 1
    Private titletext As String = ""
#End Region

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before anything touches
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
