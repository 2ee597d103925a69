' Stands in for the COM object WScript.Shell (Windows Script Host), which CreateObject makes.
' A shortcut (.lnk) on the stand-in drive is a small text file of "Name=value" lines that this
' stand-in reads and writes. Only the members SeldaNor calls.
Imports System.Runtime.InteropServices

Namespace WScript

    <ComVisible(True), ProgId("WScript.Shell")>
    Public Class Shell
        Public Function CreateShortcut(ByVal pathLink As String) As Shortcut
            Return New Shortcut(pathLink)
        End Function
    End Class

    <ComVisible(True)>
    Public Class Shortcut
        Private ReadOnly file As String

        Friend Sub New(ByVal pathLink As String)
            file = pathLink
            If IO.File.Exists(file) Then
                For Each line As String In IO.File.ReadAllLines(file)
                    Dim i As Integer = line.IndexOf("="c)
                    If i < 0 Then Continue For
                    Select Case line.Substring(0, i)
                        Case "TargetPath" : TargetPath = line.Substring(i + 1)
                        Case "Arguments" : Arguments = line.Substring(i + 1)
                    End Select
                Next
            End If
        End Sub

        Public Property TargetPath As String = ""
        Public Property Arguments As String = ""

        Public Sub Save()
            IO.File.WriteAllLines(file, {"TargetPath=" & TargetPath, "Arguments=" & Arguments})
        End Sub
    End Class

End Namespace
