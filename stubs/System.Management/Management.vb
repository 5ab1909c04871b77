' Stand-in for WMI (System.Management) where the OS is not Windows, where Mono's own one throws
' NotImplementedException. It holds only the members that License.vb calls, and answers from this
' machine's /etc/machine-id: Win32_Processor's ProcessorID is its first 16 hex digits in upper
' case, and the SerialNumber of Win32_BaseBoard and of Win32_OperatingSystem is the whole id.

Public Class ManagementClass
    Private ReadOnly path As String

    Public Sub New(path As String)
        Me.path = path
    End Sub

    Public Function GetInstances() As ManagementObjectCollection
        Return Instances(path)
    End Function

    Friend Shared Function Instances(className As String) As ManagementObjectCollection
        Dim machineId As String = IO.File.ReadAllText("/etc/machine-id").Trim()
        Select Case className.ToUpperInvariant()
            Case "WIN32_PROCESSOR"
                Return New ManagementObjectCollection("ProcessorID", machineId.Substring(0, 16).ToUpperInvariant())
            Case "WIN32_BASEBOARD", "WIN32_OPERATINGSYSTEM"
                Return New ManagementObjectCollection("SerialNumber", machineId)
        End Select
        Throw New ArgumentException("Invalid class " & className)
    End Function
End Class

Public Class ManagementObjectSearcher
    Private ReadOnly queryString As String

    Public Sub New(queryString As String)
        Me.queryString = queryString
    End Sub

    ''' <summary>Answers "Select * From Class" queries with the instances of Class.</summary>
    Public Function [Get]() As ManagementObjectCollection
        Return ManagementClass.Instances(queryString.Substring(queryString.LastIndexOf(" "c) + 1))
    End Function
End Class

Public Class ManagementObjectCollection
    Implements IEnumerable

    Private ReadOnly objects As New List(Of ManagementObject)

    Friend Sub New(propertyName As String, value As Object)
        objects.Add(New ManagementObject(propertyName, value))
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return objects.GetEnumerator()
    End Function
End Class

Public Class ManagementObject
    Private ReadOnly properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(propertyName As String, value As Object)
        properties(propertyName) = value
    End Sub

    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            Return properties(propertyName)
        End Get
    End Property
End Class
