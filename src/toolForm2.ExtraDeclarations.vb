' Declares form buttons and native calls for reading a file's associated icon and listing TCP
' connections with their owning process IDs.
Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32
Imports System.Text

Partial Public Class toolForm2
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button07 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button08 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button

    ''' <summary>
    ''' The dwClass value that selects connections in every state, with each row's owning process
    ''' ID.
    ''' </summary>
    Const TCP_TABLE_OWNER_PID_ALL As Integer = 5

    ''' <summary>
    ''' The returned icon handle must be released with DestroyIcon.
    ''' </summary>
    Private Declare Auto Function ExtractAssociatedIcon Lib "shell32" _
    (ByVal hInst As IntPtr, ByVal path As String, _
    ByRef index As Integer) As IntPtr

    Private Declare Auto Function DestroyIcon Lib "user32" _
    (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' OutLen passes the buffer size in and returns the required size.
    ''' </summary>
    Declare Auto Function GetExtendedTcpTable Lib "iphlpapi.dll" (ByVal pTCPTable As IntPtr, ByRef OutLen As Integer, ByVal Sort As Boolean, ByVal IpVersion As Integer, ByVal dwClass As Integer, ByVal Reserved As Integer) As Integer

End Class
