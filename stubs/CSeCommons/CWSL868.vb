' Replacement for the maker's CSeCommons library (absent): wrapper that opens and closes the WSL868 radio
' dongle through a CInterfaces object.
Namespace CSeCommons

    Public Class CWSL868

        ''' <summary>The communication object of the dongle (created on first open when not set).</summary>
        Public Property connection As CInterfaces

        ''' <summary>Opens the dongle port of the entry (the medium defaults to the radio dongle).</summary>
        Public Function OpenConnetion(entry As CInterfaces.t_PORT_LIST_ENTRY) As Boolean
            If connection Is Nothing Then connection = New CInterfaces(False, False, String.Empty, False)
            If entry.InterfaceType = CInterfaces.t_INTERFACE_PORT.NONE Then entry.InterfaceType = CInterfaces.t_INTERFACE_PORT.WSL_868
            ' No port named: the radio dongle the stand-in offers.
            If String.IsNullOrEmpty(entry.Number) Then entry.Number = DeviceHost.CDeviceHost.Instance.Ports.Find(Function(x) x.IsRadio)?.Name
            Return connection.Execute_OpenConnection(entry, True, True)
        End Function

        Public Function CloseConnection() As Boolean
            If connection Is Nothing Then Return True
            Return connection.Execute_CloseConnection(False, False)
        End Function

    End Class

End Namespace
