' Stand-in for System.Management (WMI) where Windows and its WMI service are not to be had.
' It holds only the members ProcTemp calls and answers one class,
' Win32_PerfFormattedData_Counters_ThermalZoneInformation, from the machine's thermal zones:
' one object a thermal_zone* folder of /sys/class/thermal (or of the folder THERMAL_ROOT names),
' in name order, with Temperature in whole kelvins read from the folder's temp file (millidegrees).

Namespace System.Management

    Public Class ManagementScope
        Public Sub New(path As String)
        End Sub
    End Class

    Public Class ObjectQuery
        Friend ReadOnly QueryString As String

        Public Sub New(query As String)
            QueryString = query
        End Sub
    End Class

    Public Class ManagementObject
        Implements IDisposable

        Private ReadOnly Properties As New Dictionary(Of String, Object)

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return Properties(name)
            End Get
        End Property

        Friend Sub New(temperature As UInt32)
            Properties("Temperature") = temperature
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly Query As ObjectQuery

        Public Sub New(scope As ManagementScope, query As ObjectQuery)
            Me.Query = query
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim collection As New ManagementObjectCollection()
            If Not Query.QueryString.EndsWith("Win32_PerfFormattedData_Counters_ThermalZoneInformation") Then Return collection
            Dim root As String = If(Environment.GetEnvironmentVariable("THERMAL_ROOT"), "/sys/class/thermal")
            If Not Directory.Exists(root) Then Return collection
            Dim zones As String() = Directory.GetDirectories(root, "thermal_zone*")
            Array.Sort(zones, StringComparer.Ordinal)
            For Each zone As String In zones
                Dim milliCelsius As Integer = Integer.Parse(File.ReadAllText(Path.Combine(zone, "temp")).Trim())
                collection.Add(New ManagementObject(CUInt(Math.Round(milliCelsius / 1000 + 273.15))))
            Next
            Return collection
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
