' Stand-in for the device hardware (radio dongle, wired link and heat-cost allocators), not a replacement of any product:
' it plays the dongle and the devices listed in a plain text data file, so that the comm layer can exchange TC/TM frames
' with it inside the process. Frame layout and members as agreed in the contract with CSeCommons.CInterfaces.
Imports System.Collections.Generic

Namespace DeviceHost

    ''' <summary>
    ''' One port the stand-in offers: the radio dongle (WSL868) or the wired link to one device.
    ''' </summary>
    Public Class CHostPort
        Public Name As String
        Public IsRadio As Boolean
        Public Description As String
    End Class

    ''' <summary>
    ''' The dongle and the devices behind it, loaded from the data file (see devices.txt for the format).
    ''' Every exchange runs under one lock, so callers on several threads see one device state.
    ''' </summary>
    Public Class CDeviceHost

        ' Master (PC) node id and the "the woken one" destination used by the comm layer.
        Friend Const MASTER_NODE_ID As UShort = &HFFFD
        Friend Const WOKEN_NODE_ID As UShort = &HFFFE

        Private Shared s_Instance As CDeviceHost
        Private Shared ReadOnly s_Lock As New Object

        Private m_Ports As New List(Of CHostPort)
        Private m_Devices As New List(Of CSimDevice)
        ' Dongle state per radio port name.
        Private m_Dongles As New Dictionary(Of String, CDongle)(StringComparer.OrdinalIgnoreCase)
        ' The one device that answers on the radio after a wake-up or an association.
        Private m_Awake As CSimDevice
        ' Device whose button was pressed last (PressButton); answers the next association.
        Private m_Pressed As CSimDevice

        Public Event UnsolicitedTM(port As String, tmFrame As Byte())

        Private Class CDongle
            Public PanId As UShort = &HFFFF
            Public Channel As Byte = &HFF
            Public MyAddr As UShort = 0
            Public PowerLevel As Byte = 0
            Public Counter As Integer = 0
        End Class

        ''' <summary>
        ''' The stand-in loaded from the file named by ELSALIN_DEVICES, or devices.txt beside the program.
        ''' </summary>
        Public Shared ReadOnly Property Instance As CDeviceHost
            Get
                SyncLock s_Lock
                    If s_Instance Is Nothing Then
                        Dim path As String = Environment.GetEnvironmentVariable("ELSALIN_DEVICES")
                        If String.IsNullOrEmpty(path) Then
                            path = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "devices.txt")
                        End If
                        s_Instance = FromFile(path)
                    End If
                    Return s_Instance
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Replaces Instance by a stand-in freshly loaded from this file.
        ''' </summary>
        Public Shared Sub Load(path As String)
            Dim host As CDeviceHost = FromFile(path)
            SyncLock s_Lock
                s_Instance = host
            End SyncLock
        End Sub

        Private Shared Function FromFile(path As String) As CDeviceHost
            Dim host As New CDeviceHost
            Dim radioPort As String = "COM3"
            Dim wiredPort As String = "COM4"
            ' A missing file gives a stand-in with its two ports and no device: every TC then times out.
            If System.IO.File.Exists(path) Then
                CDeviceFile.Parse(System.IO.File.ReadAllLines(path), radioPort, wiredPort, host.m_Devices)
            End If
            Dim p As New CHostPort
            p.Name = radioPort
            p.IsRadio = True
            p.Description = "WSL868 Serial Link (" & radioPort & ")"
            host.m_Ports.Add(p)
            host.m_Dongles(radioPort) = New CDongle
            p = New CHostPort
            p.Name = wiredPort
            p.IsRadio = False
            p.Description = "USB JUST link (" & wiredPort & ")"
            host.m_Ports.Add(p)
            For Each d As CSimDevice In host.m_Devices
                If d.IsWired Then d.PortName = wiredPort Else d.PortName = radioPort
            Next
            Return host
        End Function

        Public ReadOnly Property Ports As List(Of CHostPort)
            Get
                Return m_Ports
            End Get
        End Property

        Private Function IsRadioPort(port As String) As Boolean
            Return port IsNot Nothing AndAlso m_Dongles.ContainsKey(port)
        End Function

        Private Function IsWiredPort(port As String) As Boolean
            For Each p As CHostPort In m_Ports
                If Not p.IsRadio AndAlso String.Equals(p.Name, port, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        Private Function WiredDevice() As CSimDevice
            For Each d As CSimDevice In m_Devices
                If d.IsWired Then Return d
            Next
            Return Nothing
        End Function

#Region "dongle services"

        Public Function SetNetworkInfo(port As String, panId As UShort, channel As Byte, myAddr As UShort) As Boolean
            SyncLock s_Lock
                If Not IsRadioPort(port) Then Return False
                Dim dg As CDongle = m_Dongles(port)
                dg.PanId = panId
                dg.Channel = channel
                dg.MyAddr = myAddr
                Return True
            End SyncLock
        End Function

        Public Function SetPowerLevel(port As String, level As Byte) As Boolean
            SyncLock s_Lock
                If Not IsRadioPort(port) Then Return False
                m_Dongles(port).PowerLevel = level
                Return True
            End SyncLock
        End Function

        Public Function IncrementCounter(port As String, n As Integer) As Boolean
            SyncLock s_Lock
                If Not IsRadioPort(port) Then Return False
                ' The callers pass 0 after each installation: count one installation then.
                m_Dongles(port).Counter += Math.Max(1, n)
                Return True
            End SyncLock
        End Function

        ''' <summary>
        ''' Wakes the radio device with this serial number (or node id) on this PAN and channel when the password
        ''' matches (no password stored = any; superUser = the factory-restore password, accepted). A device that
        ''' is addressed but refuses counts an invalid wake-up.
        ''' </summary>
        Public Function WakeUp(port As String, bySerial As Boolean, serialNumber As String, nodeId As UShort, password As String,
                               superUser As Boolean, panId As UShort, channel As Byte, ByRef wokenNodeId As UShort) As Boolean
            SyncLock s_Lock
                If Not IsRadioPort(port) Then Return False
                Dim dg As CDongle = m_Dongles(port)
                dg.PanId = panId
                dg.Channel = channel
                For Each d As CSimDevice In m_Devices
                    If d.IsWired OrElse d.ForcedSleep Then Continue For
                    Dim addressed As Boolean
                    If bySerial Then
                        addressed = String.Equals(d.SerialNumber.Trim, If(serialNumber, "").Trim, StringComparison.Ordinal)
                    Else
                        addressed = (d.NodeId = nodeId)
                    End If
                    If Not addressed Then Continue For
                    If d.PanId <> panId OrElse d.Channel <> channel Then Continue For
                    If d.AcceptsPassword(password, superUser) Then
                        d.ValidWakeUps = CUShort((d.ValidWakeUps + 1) And &HFFFF)
                        m_Awake = d
                        wokenNodeId = d.NodeId
                        Return True
                    End If
                    d.InvalidWakeUps = CUShort((d.InvalidWakeUps + 1) And &HFFFF)
                Next
                Return False
            End SyncLock
        End Function

        ''' <summary>
        ''' Association: the device whose button was pressed (PressButton), else the first one flagged associate.
        ''' </summary>
        Public Function Associate(port As String, password As String, ByRef wokenNodeId As UShort) As Boolean
            SyncLock s_Lock
                If Not IsRadioPort(port) Then Return False
                Dim d As CSimDevice = m_Pressed
                m_Pressed = Nothing
                If d Is Nothing Then
                    For Each x As CSimDevice In m_Devices
                        If x.Associate AndAlso Not x.IsWired Then
                            d = x
                            Exit For
                        End If
                    Next
                End If
                If d Is Nothing OrElse d.IsWired Then Return False
                If Not d.AcceptsPassword(password, False) Then
                    d.InvalidWakeUps = CUShort((d.InvalidWakeUps + 1) And &HFFFF)
                    Return False
                End If
                d.ValidWakeUps = CUShort((d.ValidWakeUps + 1) And &HFFFF)
                m_Awake = d
                wokenNodeId = d.NodeId
                Return True
            End SyncLock
        End Function

#End Region

#Region "TC/TM exchange"

        ''' <summary>
        ''' Hands one TC frame to the device that would hear it and returns its TM frame, or Nothing (timeout).
        ''' rssi: signal strength of that TM as the dongle reports it, in dBm (the device's rssi negated); 0 on the wired link.
        ''' </summary>
        Public Function Transact(port As String, tcFrame As Byte(), Optional ByRef rssi As Integer = 0) As Byte()
            SyncLock s_Lock
                If tcFrame Is Nothing OrElse tcFrame.Length < 15 Then Return Nothing
                Dim dest As UShort = CUShort(tcFrame(2) Or (CInt(tcFrame(3)) << 8))
                Dim d As CSimDevice = Nothing
                If IsWiredPort(port) Then
                    d = WiredDevice()
                ElseIf IsRadioPort(port) Then
                    If m_Awake IsNot Nothing AndAlso Not m_Awake.ForcedSleep AndAlso (dest = WOKEN_NODE_ID OrElse dest = m_Awake.NodeId) Then
                        d = m_Awake
                    End If
                    ' Else a device whose radio a production test switched on, on the dongle's PAN and channel.
                    For Each x As CSimDevice In m_Devices
                        If d Is Nothing AndAlso x.RadioOn AndAlso Not x.ForcedSleep AndAlso x.PanId = m_Dongles(port).PanId AndAlso
                           x.Channel = m_Dongles(port).Channel AndAlso (dest = WOKEN_NODE_ID OrElse dest = x.NodeId) Then d = x
                    Next
                End If
                If d Is Nothing Then Return Nothing
                rssi = If(IsRadioPort(port), -CInt(d.Rssi), 0)
                Dim tm As Byte() = d.Execute(tcFrame)
                ' TC 1.13 "force sleep": the device stops answering until the next wake-up.
                If d.ForcedSleep AndAlso m_Awake Is d Then m_Awake = Nothing
                Return tm
            End SyncLock
        End Function

#End Region

#Region "wired link (production)"

        Public Function ProductionHold(port As String) As Boolean
            SyncLock s_Lock
                Dim d As CSimDevice = If(IsWiredPort(port), WiredDevice(), Nothing)
                If d Is Nothing Then Return False
                d.ProductionHold = True
                Return True
            End SyncLock
        End Function

        Public Function ResetViaSerial(port As String) As Boolean
            SyncLock s_Lock
                Dim d As CSimDevice = If(IsWiredPort(port), WiredDevice(), Nothing)
                If d Is Nothing Then Return False
                d.Reset()
                Return True
            End SyncLock
        End Function

        Public Function ProductionLeave(port As String) As Boolean
            SyncLock s_Lock
                Dim d As CSimDevice = If(IsWiredPort(port), WiredDevice(), Nothing)
                If d Is Nothing Then Return False
                d.ProductionHold = False
                Return True
            End SyncLock
        End Function

#End Region

        ''' <summary>
        ''' Simulates a button press on the device with this serial number: it answers the next association, and
        ''' sends an unsolicited TM 0x1D when TC 1.13 asked for a TM on button press.
        ''' </summary>
        Public Sub PressButton(serialNumber As String)
            Dim tm As Byte() = Nothing
            Dim port As String = Nothing
            SyncLock s_Lock
                For Each d As CSimDevice In m_Devices
                    If String.Equals(d.SerialNumber.Trim, If(serialNumber, "").Trim, StringComparison.Ordinal) Then
                        m_Pressed = d
                        d.ForcedSleep = False
                        If d.ForceTmOnButton Then
                            tm = d.ButtonTM()
                            port = d.PortName
                        End If
                        Exit For
                    End If
                Next
            End SyncLock
            If tm IsNot Nothing Then RaiseEvent UnsolicitedTM(port, tm)
        End Sub

    End Class

End Namespace
