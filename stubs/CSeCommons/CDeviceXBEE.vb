' Replacement for the maker's CSeCommons library (absent): base class of the older XBee radio device family.
' Its subclass only uses the communication object m_CInterface inherited from CDevice, handed in by SetCurrentInterface.
Namespace CSeCommons

    Public Class CDeviceXBEE
        Inherits CDevice

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>The communication object the TCs go through (as CDevice868.SetCurrentInterface).</summary>
        Public Property SetCurrentInterface As CInterfaces
            Get
                Return m_CInterface
            End Get
            Set(value As CInterfaces)
                m_CInterface = value
            End Set
        End Property

    End Class

End Namespace
