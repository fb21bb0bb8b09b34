' Replacement for the maker's CSeCommons library (absent): base class of the older XBee radio device family.
' Its subclass only uses the communication object m_CInterface inherited from CDevice, handed in by CDevice.SetCurrentInterface.
Namespace CSeCommons

    Public Class CDeviceXBEE
        Inherits CDevice

        Public Sub New()
            MyBase.New()
        End Sub

    End Class

End Namespace
