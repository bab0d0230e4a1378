Imports System.Net.NetworkInformation

''' <summary>
''' Identifies this machine by its hardware.
''' </summary>
Public Class id
    ''' <summary>
    ''' The lowest hardware (MAC) address of the network adapters, or the machine name where there
    ''' is none; never throws.
    ''' </summary>
    Function GetId() As String
        Try
            Dim macs = NetworkInterface.GetAllNetworkInterfaces().
                Where(Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Loopback).
                Select(Function(n) n.GetPhysicalAddress().ToString()).
                Where(Function(m) m <> "" AndAlso m.Trim("0"c) <> "").OrderBy(Function(m) m).ToList()
            If macs.Count > 0 Then Return macs(0)
        Catch ex As Exception
        End Try
        Return Environment.MachineName
    End Function
End Class
