' Stands in for System.Management (WMI), which Mono does not implement. Only the class
' Win32_Process: the running processes whose executable file lies on the stand-in drive, with
' Name, ExecutablePath and ProcessId. Only the members SeldaNor calls.
Namespace System.Management

    Public Class ManagementClass
        Private ReadOnly className As String

        ''' <summary>path is "\root\cimv2:Win32_Process".</summary>
        Public Sub New(ByVal path As String)
            className = path.Substring(path.LastIndexOf(":"c) + 1)
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            ' Any other class throws NotImplementedException in this stub; WMI would return its
            ' instances.
            If Not className.Equals("Win32_Process", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotImplementedException(className)
            End If
            Dim list As New ManagementObjectCollection
            For Each p As KeyValuePair(Of Integer, String) In StandInDrive.Processes()
                Dim mo As New ManagementObject
                mo.Properties.Add("Name", Path.GetFileName(p.Value))
                mo.Properties.Add("ExecutablePath", p.Value)
                mo.Properties.Add("ProcessId", CUInt(p.Key))
                list.Add(mo)
            Next
            Return list
        End Function
    End Class

    Public Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
    End Class

    Public Class ManagementObject
        Public ReadOnly Property Properties As New PropertyDataCollection
    End Class

    Public Class PropertyDataCollection
        Private ReadOnly values As New List(Of PropertyData)

        Friend Sub Add(ByVal name As String, ByVal value As Object)
            values.Add(New PropertyData With {.Name = name, .Value = value})
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyData
            Get
                ' A name not in the collection throws InvalidOperationException here, unlike
                ' System.Management, which throws ManagementException.
                Return values.First(Function(v) v.Name.Equals(propertyName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class PropertyData
        Public Property Name As String
        Public Property Value As Object
    End Class

End Namespace
