Imports Microsoft.VisualBasic
Imports System
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Resources
Public NotInheritable Class ResourceStringEnumeration

    Public Sub New()
    End Sub
#Region "Win32 API Imports"

    '
    'diese Import-Anweisung sucht nach der Datei kernel32.dll. Um eine eigene DLL zu verwenden,
    'den genauen Namen der DLL angeben. Die Endung DLL nicht vergessen.
    '
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> Public Shared Function FreeLibrary(<[In]()> ByVal hModule As IntPtr) As Boolean
    End Function


    '
    'Diese Import-Anweisung sucht nach der Datei kernel32.dll. Um eine eigene DLL zu verwenden,
    'den genauen Namen der DLL angeben. Die Endung DLL nicht vergessen.
    '
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> Public Shared Function LoadLibrary(<[In](), MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As IntPtr
    End Function


    '
    'Mit LoadString können Zeichenketten aus PE_Dateien extrahiert werden.
    '
    <DllImport("User32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> Public Shared Function LoadString(ByVal hInstance As IntPtr, ByVal uID As UInteger, ByVal lpBuffer As StringBuilder, ByVal nBufferMax As Integer) As Integer
    End Function
#End Region


    ''' <summary>
    ''' Resolves an indirect registry string such as "@%SystemRoot%\x.dll,-123": the file is
    ''' loaded, string ID 123 is read, and the file is unloaded again. On any failure, the
    ''' exception message is returned instead of the text.
    ''' </summary>
    Public Function GetResourceString(ByVal strRegistryResourcePath As System.String) As System.String
        Dim hInstance As System.IntPtr
        ' Only the first two comma-separated parts are used. Input without a comma fails at
        ' strArray(1) and yields the error message.
        Dim strArray As System.String() = Microsoft.VisualBasic.Strings.Split(strRegistryResourcePath, ",")

        ' Every "@%SystemRoot%" is replaced with windir, ignoring case. Other forms such as
        ' %windir% stay as written. The ID must be negative or zero, because a positive value
        ' makes CUInt overflow and is caught like any other error.
        Try
            'in strArray(0) ist der vollständige Pfad + Dateiname, aber wie als Zeichenkette geschrieben: @%SystemRoot%...
            'deshalb wird mit RegEx der Wert aus %SystemRoot% extrahiert und neu zusammen gestellt.
            Dim strDLLFileName As System.String = System.Text.RegularExpressions.Regex.Replace(strArray(0), "@%SystemRoot%", Microsoft.VisualBasic.Interaction.Environ("windir"), System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            'in strArray(1) ist die StringID als negativer Wert, der erst einmal invertiert werden muss
            Dim uiStringID As UInt32 = CUInt(-CInt(strArray(1)))

            'die DLL wird geladen und eine Kopie mit OS-Kernel geteilt
            hInstance = ResourceStringEnumeration.LoadLibrary(strDLLFileName + vbNullChar)

            'die eigentliche Zeichenkette im Resourcen-Bereich der DLL wird extrahiert
            GetResourceString = GetStringResource(hInstance, uiStringID)
        Catch ex As System.Exception

            'beim Auftreten eines Fehlers soll dieser ausgegeben werden
            GetResourceString = ex.Message

        Finally

            'die DLL wird entladen
            ResourceStringEnumeration.FreeLibrary(hInstance)
        End Try

    End Function

    ''' <summary>
    ''' At most about 1000 characters are read, so a longer string comes back cut off. If the ID
    ''' is not found, the buffer stays empty and an empty string is returned.
    ''' </summary>
    Private Function GetStringResource(ByVal hInstance As System.IntPtr, ByVal uiStringID As System.UInt32) As System.String
        'der Aufruf der Resource wird vorbereitet
        Dim strBuffer As New System.Text.StringBuilder(1000) 'das ist der eigntlich Puffer für das Ergebnis
        With strBuffer
            ResourceStringEnumeration.LoadString(hInstance, uiStringID, strBuffer, (.Capacity + 1))


            'wird regulär beendet und gibt das Ergebnis zurück
            GetStringResource = .ToString
        End With


    End Function

End Class
