' Replacement for the maker's CSeCommons library (absent): wrapper that opens and closes a wired serial link
' through a CInterfaces object.
Namespace CSeCommons

    Public Class CRS232

        ''' <summary>The communication object of the wired link (created on first open when not set).</summary>
        Public Property connection As CInterfaces

        ''' <summary>Opens the wired port of the entry (the medium defaults to the wired link).</summary>
        Public Function OpenConnetion(entry As CInterfaces.t_PORT_LIST_ENTRY, flag As Boolean) As Boolean
            If connection Is Nothing Then connection = New CInterfaces(False, False, String.Empty, False)
            If entry.InterfaceType = CInterfaces.t_INTERFACE_PORT.NONE Then entry.InterfaceType = CInterfaces.t_INTERFACE_PORT.COMM_USB
            ' No port named: the wired link the stand-in offers.
            If String.IsNullOrEmpty(entry.Number) Then entry.Number = DeviceHost.CDeviceHost.Instance.Ports.Find(Function(x) Not x.IsRadio)?.Name
            Return connection.Execute_OpenConnection(entry, flag, flag)
        End Function

        Public Function CloseConnection() As Boolean
            If connection Is Nothing Then Return True
            Return connection.Execute_CloseConnection(False, False)
        End Function

    End Class

End Namespace
