Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Section 67: web browser shortcuts whose Arguments carry a web address (a start page put there
''' by adware) get that address removed.
''' </summary>
Public Class ClrIEStartPage

    ''' <summary>
    ''' File names (without .exe) of the web browsers whose shortcuts are cleaned.
    ''' </summary>
    Private Shared browsers As New List(Of String)(New String() {"iexplore", "chrome", "firefox", "opera", "msedge", "vivaldi", "torch", "slimjet", "dragon", "citrio", "aviator", "spark"})

    ''' <summary>
    ''' Cleans the shortcuts (.lnk) of the user's and the public Desktop and of Quick Launch with
    ''' its User Pinned subfolders. Returns one log line for each shortcut changed and for each
    ''' error.
    ''' </summary>
    Public Shared Function ClrStartPageURL() As List(Of String)
        Dim result As New List(Of String)
        Dim folders As New Dictionary(Of String, SearchOption)
        folders(Environ("USERPROFILE") & "\Desktop") = SearchOption.TopDirectoryOnly
        folders(Environ("PUBLIC") & "\Desktop") = SearchOption.TopDirectoryOnly
        folders(Environ("APPDATA") & "\Microsoft\Internet Explorer\Quick Launch") = SearchOption.AllDirectories
        Dim wShell As Object
        Try
            wShell = CreateObject("WScript.Shell")
        Catch ex As Exception
            result.Add("WScript.Shell : " & ex.Message)
            Return result
        End Try
        For Each kv As KeyValuePair(Of String, SearchOption) In folders
            If Not Directory.Exists(kv.Key) Then Continue For
            For Each lnk As String In Directory.GetFiles(kv.Key, "*.lnk", kv.Value)
                Try
                    Dim shortcut As Object = wShell.CreateShortcut(lnk)
                    If browsers.Contains(LCase(Path.GetFileNameWithoutExtension(shortcut.TargetPath))) Then
                        Dim args As String = shortcut.Arguments
                        ' An address with or without its scheme, quoted or not, e.g.
                        ' "http://start.example/?id=1" or www.start.example.
                        Dim newargs As String = Trim(Regex.Replace(args, """?\b((https?|ftp)://|www\.)[^\s""]*""?", "", RegexOptions.IgnoreCase))
                        If newargs <> args Then
                            shortcut.Arguments = newargs
                            shortcut.Save()
                            result.Add(lnk & " : " & args & " -> " & newargs)
                        End If
                    End If
                Catch ex As Exception
                    result.Add(lnk & " : " & ex.Message)
                End Try
            Next
        Next
        Return result
    End Function

End Class
