' Replacement for the maker's CSeCommons library (absent): the helper types that CInterfaces exposes
' without the callers ever naming them (interface info flags, wired-link services, radio-dongle services).
Namespace CSeCommons

    ''' <summary>Flags of the communication object (type of CInterfaces.stInterfaceInfo).</summary>
    Public Structure t_INTERFACE_INFO
        ''' <summary>True = the TC in progress stops waiting for its TM.</summary>
        Public boStopWaiting As Boolean
    End Structure

    ''' <summary>One received packet (type of CInterfaces.t_CommandInterfaceHandler.stPackage).</summary>
    Public Structure t_COMMAND_PACKAGE
        ''' <summary>Whole raw TM frame, same layout as the buffer SendTCWaitTM returns.</summary>
        Public RFdata As Byte()
    End Structure

    ''' <summary>Services of a wired (USB/serial) link to one device (type of CInterfaces.RS232Interface).</summary>
    Public Class CRS232Port
        Private m_Owner As CInterfaces

        ''' <summary>Pause between the bytes sent on the wire (ms); kept for the callers.</summary>
        Public Property TxDelayBetweenBytes As Integer

        Friend Sub New(owner As CInterfaces)
            m_Owner = owner
        End Sub

        ' errorCode: 0 = done, 1 = link not open, 2 = the port is not a wired link / no device answered
        Private Function Execute(action As Func(Of String, Boolean), ByRef errorCode As Integer) As Boolean
            If Not m_Owner.IsConnetted Then
                errorCode = 1
                Return False
            End If
            If action(m_Owner.CommPortName) Then
                errorCode = 0
                Return True
            End If
            errorCode = 2
            Return False
        End Function

        ''' <summary>Holds the wired device in production mode.</summary>
        Public Function DEVICE_PRODUCTION_HOLD(ByRef errorCode As Integer) As Boolean
            Return Execute(AddressOf DeviceHost.CDeviceHost.Instance.ProductionHold, errorCode)
        End Function

        ''' <summary>Resets the wired device through the serial line.</summary>
        Public Function DEVICE_RESET_VIA_SERIAL_PORT(ByRef errorCode As Integer) As Boolean
            Return Execute(AddressOf DeviceHost.CDeviceHost.Instance.ResetViaSerial, errorCode)
        End Function

        ''' <summary>Lets the wired device leave production mode.</summary>
        Public Function DEVICE_PRODUCTION_LEAVE(ByRef errorCode As Integer) As Boolean
            Return Execute(AddressOf DeviceHost.CDeviceHost.Instance.ProductionLeave, errorCode)
        End Function
    End Class

    ''' <summary>Services of the WSL868 radio dongle (type of CInterfaces.WSL868Interface).</summary>
    Public Class CWSL868Port
        Private m_Owner As CInterfaces

        Friend Sub New(owner As CInterfaces)
            m_Owner = owner
        End Sub

        ''' <summary>Sets the transmit power level of the dongle. False when not connected or refused.</summary>
        Public Function WSL868_SetPowerLevel(powerLevel As Byte, timeoutMs As Integer) As Boolean
            If Not m_Owner.IsConnetted Then Return False
            If Not DeviceHost.CDeviceHost.Instance.SetPowerLevel(m_Owner.CommPortName, powerLevel) Then Return False
            m_Owner.SetPowerLevelValue(powerLevel)
            Return True
        End Function
    End Class

End Namespace
