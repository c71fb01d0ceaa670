' Stand-in for the WMI moniker "winmgmts:" (Windows Management Instrumentation), which Mono cannot
' bind. Inside the Visor namespace GetObject resolves here first: a "winmgmts:" path gets a service
' that answers Win32_NetworkAdapterConfiguration queries from this machine's network interfaces;
' any other path goes on to Interaction.GetObject.
Imports System.Net.NetworkInformation
Imports System.Text.RegularExpressions

Namespace Visor
''' <summary>
''' Shadows Interaction.GetObject for the code in the Visor namespace.
''' </summary>
Module Wmi

    ''' <summary>
    ''' Returns the local WMI service for a "winmgmts:" moniker; other paths are bound by
    ''' Interaction.GetObject.
    ''' </summary>
    Public Function GetObject(ByVal PathName As String) As Object
        If PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then
            Return New WmiServicio
        End If
        Return Interaction.GetObject(PathName)
    End Function

End Module

''' <summary>
''' The WMI service of this machine (root\cimv2); it runs only the network adapter query.
''' </summary>
Public Class WmiServicio

    ''' <summary>
    ''' Runs "Select * from Win32_NetworkAdapterConfiguration [where IPEnabled=TRUE]" over this
    ''' machine's network interfaces, loopback left out as WMI leaves it out; any other query throws.
    ''' </summary>
    Public Function ExecQuery(ByVal strQuery As String) As Object
        Dim consulta As Match = Regex.Match(strQuery, "^\s*Select\s+\*\s+from\s+Win32_NetworkAdapterConfiguration(\s+where\s+IPEnabled\s*=\s*TRUE)?\s*$", RegexOptions.IgnoreCase)
        If Not consulta.Success Then
            Throw New NotSupportedException("Consulta WMI no soportada: " & strQuery)
        End If
        Dim items As New List(Of Win32_NetworkAdapterConfiguration)
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                Dim item As New Win32_NetworkAdapterConfiguration(nic)
                If item.IPEnabled OrElse Not consulta.Groups(1).Success Then
                    items.Add(item)
                End If
            End If
        Next
        Return items
    End Function

End Class

''' <summary>
''' One Win32_NetworkAdapterConfiguration instance, with the members the queries read.
''' </summary>
Public Class Win32_NetworkAdapterConfiguration

    ''' <summary>
    ''' The adapter's MAC in WMI's form ("02:FC:00:00:00:01"), or Nothing when it has none.
    ''' </summary>
    Public ReadOnly Property MACAddress As String

    ''' <summary>
    ''' True when TCP/IP is bound to the adapter, i.e. it holds an IP address.
    ''' </summary>
    Public ReadOnly Property IPEnabled As Boolean

    Sub New(ByVal nic As NetworkInterface)
        Dim bytes As Byte() = nic.GetPhysicalAddress().GetAddressBytes()
        If bytes.Length > 0 Then
            MACAddress = String.Join(":", bytes.Select(Function(b) b.ToString("X2")))
        End If
        IPEnabled = nic.GetIPProperties().UnicastAddresses.Count > 0
    End Sub

End Class
End Namespace
