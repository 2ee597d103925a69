' Stands in for System.ServiceProcess.ServiceController, whose GetServices and GetDevices Mono
' does not implement. The services are where Windows keeps them: the subkeys of
' HKLM\SYSTEM\CurrentControlSet\Services, Type 0x10/0x20 services, 1/2 drivers. A service is
' Running while a process runs from the file its ImagePath names; Stop ends that process.
' Only the members SeldaNor calls.
Namespace System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
        ContinuePending = 5
        PausePending = 6
        Paused = 7
    End Enum

    Public Class ServiceController
        Private Const ServicesKey As String = "SYSTEM\CurrentControlSet\Services"

        Public Sub New(ByVal name As String)
            ServiceName = name
        End Sub

        Public ReadOnly Property ServiceName As String

        Public Shared Function GetServices() As ServiceController()
            Return ByType(&H30)
        End Function

        Public Shared Function GetDevices() As ServiceController()
            Return ByType(&H3)
        End Function

        Private Shared Function ByType(ByVal mask As Integer) As ServiceController()
            Dim found As New List(Of ServiceController)
            Using services As RegistryKey = Registry.LocalMachine.OpenSubKey(ServicesKey, False)
                If services Is Nothing Then Return found.ToArray
                For Each name As String In services.GetSubKeyNames()
                    Using key As RegistryKey = services.OpenSubKey(name, False)
                        Dim type As Integer
                        If Integer.TryParse(CStr(key.GetValue("Type", "")), type) AndAlso (type And mask) <> 0 Then
                            found.Add(New ServiceController(name))
                        End If
                    End Using
                Next
            End Using
            Return found.ToArray
        End Function

        Private Function Value(ByVal name As String) As String
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(ServicesKey & "\" & ServiceName, False)
                If key Is Nothing Then Throw New InvalidOperationException("Service " & ServiceName & " was not found on computer '.'.")
                Return CStr(key.GetValue(name, ""))
            End Using
        End Function

        Public ReadOnly Property DisplayName As String
            Get
                Dim shown As String = Value("DisplayName")
                Return If(shown.Length > 0, shown, ServiceName)
            End Get
        End Property

        ''' <summary>The processes running from the file the service's ImagePath names.</summary>
        Private Function Running() As List(Of Integer)
            Dim image As String = StandInDrive.LocalFile(Value("ImagePath"))
            Return StandInDrive.Processes().Where(Function(p) p.Value.Equals(image, StringComparison.OrdinalIgnoreCase)).Select(Function(p) p.Key).ToList
        End Function

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Return If(Running().Count > 0, ServiceControllerStatus.Running, ServiceControllerStatus.Stopped)
            End Get
        End Property

        ''' <summary>Nothing is held open by this stand-in.</summary>
        Public Sub Close()
        End Sub

        Public Sub [Stop]()
            For Each pid As Integer In Running()
                Using p As Process = Process.GetProcessById(pid)
                    p.Kill()
                    p.WaitForExit(10000)
                End Using
            Next
        End Sub
    End Class

End Namespace
