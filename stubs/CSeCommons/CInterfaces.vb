' Replacement for the maker's CSeCommons library (absent): the communication object that lists the ports,
' opens the radio dongle or the wired link, wakes devices and exchanges TC/TM frames with them.
' The dongle and the devices are played in-process by the stand-in DeviceHost.CDeviceHost.
Imports System.Collections
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Namespace CSeCommons

    Public Class CInterfaces

#Region "Types"

        ''' <summary>Medium of a port. 0 = none / not forced; aliases of one medium share one value.</summary>
        Public Enum t_INTERFACE_PORT
            NONE = 0
            UNKNOWN = 0
            COMMAND_INTERFACE_NONE = 0
            e_TIPO_TYPE_NONE = 0
            ' WSL868 radio dongle (USB-serial)
            WSL_868 = 1
            WSL868 = 1
            USB_WSL_868 = 1
            SERIAL_WSL868 = 1
            COMM_RADIO = 1
            ' wired link to one device
            USB_JUST = 2
            COMM_USB = 2
            PROTO_RF_JUST868_GIUSTO_100N = 2
            JUST_PROTOCOL = 2
            ' others
            COMMAND_INTERFACE_AUTO = 3
            COMM_GSM = 4
        End Enum

        ''' <summary>Addressing mode of the link.</summary>
        Public Enum t_INTERFACE_MODE
            COMM_16BITS_SINGLE_MODE = 0
            COMM_16BITS_MULTI_MODE = 1
            COMM_16BITS_SINGLE_VIA_NXHOP_MODE = 2
            COMM_16BITS_MULTI_VIA_NXHOP_MODE = 3
            COMM_64BITS_SINGLE_MODE = 4
            COMM_64BITS_MULTI_MODE = 5
        End Enum

        ''' <summary>State of the link, shown by the status bars.</summary>
        Public Enum t_CONNECTION_STATUS
            NOT_CONNECTED = 0
            CONNECTED = 1
        End Enum

        ''' <summary>Addressing and timing of one TC/TM exchange.</summary>
        Public Structure t_CHANNEL
            Public Port As t_INTERFACE_PORT
            Public Mode As CTMTC.e_MODES
            Public SrcNodeId As UShort
            Public DestNodeId As UShort
            Public NextHopNodeId As UShort
            Public NumOfRetry As Integer
            Public TimeoutMillisec As Integer
            Public broadCastWaitTime As Integer
            Public DisableTimeout As Boolean
        End Structure

        ''' <summary>One received packet as handed to onRxDataPacket.</summary>
        Public Structure t_CommandInterfaceHandler
            Public stPackage As t_COMMAND_PACKAGE
        End Structure

        ''' <summary>One port of the port list. Converts to String as its port name (Number).</summary>
        Public Structure t_PORT_LIST_ENTRY
            Implements IConvertible
            Public Description As String
            Public InterfaceType As t_INTERFACE_PORT
            Public Number As String

            Public Overrides Function ToString() As String
                Return Number
            End Function

            ' A caller assigns a PortList element (an Object) to a String: the VB runtime converts it through IConvertible.
            Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
                Return TypeCode.String
            End Function
            Public Overloads Function ToString(provider As IFormatProvider) As String Implements IConvertible.ToString
                Return Number
            End Function
            Private Function ToType(conversionType As Type, provider As IFormatProvider) As Object Implements IConvertible.ToType
                If conversionType Is GetType(String) Then Return Number
                If conversionType Is GetType(t_PORT_LIST_ENTRY) OrElse conversionType Is GetType(Object) Then Return Me
                Throw New InvalidCastException()
            End Function
            Private Function ToBoolean(provider As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
                Throw New InvalidCastException()
            End Function
            Private Function ToByte(provider As IFormatProvider) As Byte Implements IConvertible.ToByte
                Throw New InvalidCastException()
            End Function
            Private Function ToChar(provider As IFormatProvider) As Char Implements IConvertible.ToChar
                Throw New InvalidCastException()
            End Function
            Private Function ToDateTime(provider As IFormatProvider) As Date Implements IConvertible.ToDateTime
                Throw New InvalidCastException()
            End Function
            Private Function ToDecimal(provider As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
                Throw New InvalidCastException()
            End Function
            Private Function ToDouble(provider As IFormatProvider) As Double Implements IConvertible.ToDouble
                Throw New InvalidCastException()
            End Function
            Private Function ToInt16(provider As IFormatProvider) As Short Implements IConvertible.ToInt16
                Throw New InvalidCastException()
            End Function
            Private Function ToInt32(provider As IFormatProvider) As Integer Implements IConvertible.ToInt32
                Throw New InvalidCastException()
            End Function
            Private Function ToInt64(provider As IFormatProvider) As Long Implements IConvertible.ToInt64
                Throw New InvalidCastException()
            End Function
            Private Function ToSByte(provider As IFormatProvider) As SByte Implements IConvertible.ToSByte
                Throw New InvalidCastException()
            End Function
            Private Function ToSingle(provider As IFormatProvider) As Single Implements IConvertible.ToSingle
                Throw New InvalidCastException()
            End Function
            Private Function ToUInt16(provider As IFormatProvider) As UShort Implements IConvertible.ToUInt16
                Throw New InvalidCastException()
            End Function
            Private Function ToUInt32(provider As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
                Throw New InvalidCastException()
            End Function
            Private Function ToUInt64(provider As IFormatProvider) As ULong Implements IConvertible.ToUInt64
                Throw New InvalidCastException()
            End Function
        End Structure

        ''' <summary>The ports found by RefreshConnectionsPannel, in the order of the combo items.</summary>
        Public Structure t_INTERFACE_PORT_LIST
            Public PortList As ArrayList
        End Structure

        ''' <summary>Services of an interface (declared by the callers only).</summary>
        Public Structure t_CServices_Interface
            Public InterfaceType As t_INTERFACE_PORT
        End Structure

#End Region

#Region "Constants and fields"

        ''' <summary>Node id of the master (the PC).</summary>
        Public Const MASTER_NODE_ID As UShort = &HFFFD
        ''' <summary>Node id meaning "the device just woken / not specified".</summary>
        Public Const WOKEN_NODE_ID As UShort = &HFFFE
        Private Const FRAME_HEADER_SIZE As Integer = 15

        Public m_stChannel As t_CHANNEL
        Public stInterfaceInfo As t_INTERFACE_INFO

        Public Event onRxDataPacket(TMTC_channel As t_CHANNEL, RxPacket As t_CommandInterfaceHandler, msg As String)
        Public Event ExecutedNewTC(numTc As Integer)

        Private m_boSuperUser As Boolean
        Private m_boDebug As Boolean
        Private m_strBrand As String
        Private m_boFactoryRestorePassword As Boolean

        Private m_boConnected As Boolean
        Private m_strPortName As String = String.Empty
        Private m_CurrentInterface As t_INTERFACE_PORT = t_INTERFACE_PORT.NONE
        Private m_CurrentMode As t_INTERFACE_MODE = t_INTERFACE_MODE.COMM_16BITS_SINGLE_MODE
        Private m_u16PanID As UShort
        Private m_u8Channel As Byte
        Private m_u16SourceAddr As UShort
        Private m_u8PowerLevel As Byte
        Private m_s32LastRSSI As Integer
        Private m_u8Sequence As Byte
        Private m_s32NumTC As Integer
        Private m_u32TxPackets As UInteger
        Private m_u32RxPackets As UInteger
        Private m_u32TimeoutPackets As UInteger

        Private m_boStopCurrentAction As Boolean
        Private m_boUserForceStopAction As Boolean

        Private m_strTraceFile As String = String.Empty
        Private m_boTraceEnabled As Boolean
        Private ReadOnly m_TraceLock As New Object

        Private m_RS232Interface As CRS232Port
        Private m_WSL868Interface As CWSL868Port
        Private m_ListeningHost As DeviceHost.CDeviceHost

#End Region

        Public Sub New(boSuperUser As Boolean, boDebug As Boolean, strBrand As String, boUseFactoryRestorePassword As Boolean)
            m_boSuperUser = boSuperUser
            m_boDebug = boDebug
            m_strBrand = strBrand
            m_boFactoryRestorePassword = boUseFactoryRestorePassword
            m_RS232Interface = New CRS232Port(Me)
            m_WSL868Interface = New CWSL868Port(Me)
            ResetChannel(WOKEN_NODE_ID)
        End Sub

#Region "Properties"

        Public ReadOnly Property IsConnetted As Boolean
            Get
                Return m_boConnected
            End Get
        End Property

        Public ReadOnly Property ConnectionStatus As t_CONNECTION_STATUS
            Get
                If m_boConnected Then Return t_CONNECTION_STATUS.CONNECTED
                Return t_CONNECTION_STATUS.NOT_CONNECTED
            End Get
        End Property

        Public ReadOnly Property CommPortName As String
            Get
                Return m_strPortName
            End Get
        End Property

        Public ReadOnly Property CurrentInterface As t_INTERFACE_PORT
            Get
                Return m_CurrentInterface
            End Get
        End Property

        Public ReadOnly Property CurrentMode As t_INTERFACE_MODE
            Get
                Return m_CurrentMode
            End Get
        End Property

        Public ReadOnly Property CurrentPanID As UShort
            Get
                Return m_u16PanID
            End Get
        End Property

        Public ReadOnly Property CurrentChannel As Byte
            Get
                Return m_u8Channel
            End Get
        End Property

        ''' <summary>Radio address of the dongle (MY), as last set with SET_NetworkInfo.</summary>
        Public ReadOnly Property SourceAddr As UShort
            Get
                Return m_u16SourceAddr
            End Get
        End Property

        ''' <summary>No GSM modem is handled: always empty.</summary>
        Public ReadOnly Property GSMConnectionStatus As String
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>Signal strength of the last received TM (0 when the link reports none).</summary>
        Public ReadOnly Property LastRSSI As Integer
            Get
                Return m_s32LastRSSI
            End Get
        End Property

        ''' <summary>True = every TC is refused until the next Execute_OpenConnection.</summary>
        Public Property StopCurrentAction As Boolean
            Get
                Return m_boStopCurrentAction
            End Get
            Set(value As Boolean)
                m_boStopCurrentAction = value
            End Set
        End Property

        ''' <summary>True = the user stopped the job; the callers clear it before each run.</summary>
        Public Property UserForceStopAction As Boolean
            Get
                Return m_boUserForceStopAction
            End Get
            Set(value As Boolean)
                m_boUserForceStopAction = value
            End Set
        End Property

        Public Property Channel As t_CHANNEL
            Get
                Return m_stChannel
            End Get
            Set(value As t_CHANNEL)
                m_stChannel = value
            End Set
        End Property

        Public ReadOnly Property RS232Interface As CRS232Port
            Get
                Return m_RS232Interface
            End Get
        End Property

        Public ReadOnly Property WSL868Interface As CWSL868Port
            Get
                Return m_WSL868Interface
            End Get
        End Property

#End Region

#Region "Port list and connection"

        Private Shared Function IsRadioInterface(port As t_INTERFACE_PORT) As Boolean
            Return port = t_INTERFACE_PORT.WSL_868
        End Function

        ''' <summary>
        ''' Fills comList.PortList and the combo, in the same order, with the ports the stand-in offers.
        ''' With a forced interface every entry takes the forced type. The entry whose port is defaultPort is selected.
        ''' </summary>
        Public Shared Sub RefreshConnectionsPannel(ByRef boForceInterface As Boolean, ByRef forcedInterface As t_INTERFACE_PORT,
                                                   defaultInterface As t_INTERFACE_PORT, ByRef comList As t_INTERFACE_PORT_LIST,
                                                   ByRef combo As ToolStripComboBox, ByRef defaultPort As String,
                                                   Optional flag1 As Boolean = False, Optional flag2 As Boolean = False)
            Dim boForced As Boolean = boForceInterface AndAlso forcedInterface <> t_INTERFACE_PORT.NONE AndAlso
                                      forcedInterface <> t_INTERFACE_PORT.COMMAND_INTERFACE_AUTO
            Dim selected As Integer = -1

            comList.PortList = New ArrayList
            If combo IsNot Nothing Then combo.Items.Clear()

            For Each hostPort As DeviceHost.CHostPort In DeviceHost.CDeviceHost.Instance.Ports
                Dim entry As New t_PORT_LIST_ENTRY
                entry.Number = hostPort.Name
                entry.Description = hostPort.Description
                If boForced Then
                    entry.InterfaceType = forcedInterface
                ElseIf hostPort.IsRadio Then
                    entry.InterfaceType = t_INTERFACE_PORT.WSL_868
                Else
                    entry.InterfaceType = t_INTERFACE_PORT.USB_JUST
                End If
                comList.PortList.Add(entry)
                If combo IsNot Nothing Then combo.Items.Add(entry.Description)
                If selected < 0 AndAlso defaultPort IsNot Nothing AndAlso
                   String.Equals(hostPort.Name, defaultPort.Trim, StringComparison.OrdinalIgnoreCase) Then
                    selected = comList.PortList.Count - 1
                End If
            Next

            If combo Is Nothing Then Return
            If selected < 0 AndAlso comList.PortList.Count > 0 Then selected = 0
            combo.SelectedIndex = selected
        End Sub

        ''' <summary>Opens the port of the entry. Clears StopCurrentAction.</summary>
        Public Function Execute_OpenConnection(entry As t_PORT_LIST_ENTRY, flag1 As Boolean, flag2 As Boolean) As Boolean
            Dim hostPort As DeviceHost.CHostPort = FindHostPort(entry.Number)
            If hostPort Is Nothing Then Return False
            If m_boConnected Then CloseConnection()

            m_strPortName = hostPort.Name
            If entry.InterfaceType = t_INTERFACE_PORT.NONE OrElse entry.InterfaceType = t_INTERFACE_PORT.COMMAND_INTERFACE_AUTO Then
                m_CurrentInterface = If(hostPort.IsRadio, t_INTERFACE_PORT.WSL_868, t_INTERFACE_PORT.USB_JUST)
            Else
                m_CurrentInterface = entry.InterfaceType
            End If
            m_CurrentMode = t_INTERFACE_MODE.COMM_16BITS_SINGLE_MODE
            m_boStopCurrentAction = False
            stInterfaceInfo.boStopWaiting = False
            ResetChannel(WOKEN_NODE_ID)

            m_ListeningHost = DeviceHost.CDeviceHost.Instance
            AddHandler m_ListeningHost.UnsolicitedTM, AddressOf OnUnsolicitedTM
            m_boConnected = True
            Trace("OPEN", m_CurrentInterface.ToString & " " & hostPort.Description)
            Return True
        End Function

        ''' <summary>Closes the port; True also when it was already closed.</summary>
        Public Function Execute_CloseConnection(flag1 As Boolean, flag2 As Boolean) As Boolean
            CloseConnection()
            Return True
        End Function

        Public Sub CloseConnection()
            If m_ListeningHost IsNot Nothing Then
                RemoveHandler m_ListeningHost.UnsolicitedTM, AddressOf OnUnsolicitedTM
                m_ListeningHost = Nothing
            End If
            If m_boConnected Then Trace("CLOSE", m_strPortName)
            m_boConnected = False
        End Sub

        Private Shared Function FindHostPort(name As String) As DeviceHost.CHostPort
            If name Is Nothing Then Return Nothing
            For Each hostPort As DeviceHost.CHostPort In DeviceHost.CDeviceHost.Instance.Ports
                If String.Equals(hostPort.Name, name.Trim, StringComparison.OrdinalIgnoreCase) Then Return hostPort
            Next
            Return Nothing
        End Function

        ' Addresses the TCs to destNodeId from the master, with the default timing.
        Private Sub ResetChannel(destNodeId As UShort)
            m_stChannel.Port = m_CurrentInterface
            m_stChannel.Mode = CType(m_CurrentMode, CTMTC.e_MODES)
            m_stChannel.SrcNodeId = MASTER_NODE_ID
            m_stChannel.DestNodeId = destNodeId
            m_stChannel.NextHopNodeId = WOKEN_NODE_ID
            m_stChannel.TimeoutMillisec = 3000
            m_stChannel.NumOfRetry = 3
            m_stChannel.broadCastWaitTime = 200
            m_stChannel.DisableTimeout = False
        End Sub

#End Region

#Region "Dongle services"

        ''' <summary>Sets PAN, channel and own radio address of the dongle.</summary>
        Public Function SET_NetworkInfo(u16PanId As UShort, u8Channel As Byte, u16MyAddr As UShort, timeoutMs As Integer) As Boolean
            If Not m_boConnected Then Return False
            If Not DeviceHost.CDeviceHost.Instance.SetNetworkInfo(m_strPortName, u16PanId, u8Channel, u16MyAddr) Then
                Trace("NETINFO", String.Format("PAN 0x{0:X4} CH 0x{1:X2} MY 0x{2:X4} refused", u16PanId, u8Channel, u16MyAddr))
                Return False
            End If
            m_u16PanID = u16PanId
            m_u8Channel = u8Channel
            m_u16SourceAddr = u16MyAddr
            Trace("NETINFO", String.Format("PAN 0x{0:X4} CH 0x{1:X2} MY 0x{2:X4}", u16PanId, u8Channel, u16MyAddr))
            Return True
        End Function

        ' Called by CWSL868Port after the dongle accepted a power level.
        Friend Sub SetPowerLevelValue(powerLevel As Byte)
            m_u8PowerLevel = powerLevel
            Trace("POWER", "PL " & powerLevel.ToString)
        End Sub

        ''' <summary>Increments the dongle's counter (one per completed installation).</summary>
        Public Sub WSL868_IncrementCounter(n As Integer)
            If Not m_boConnected Then Return
            DeviceHost.CDeviceHost.Instance.IncrementCounter(m_strPortName, n)
        End Sub

        ''' <summary>Clears the packet counters of this link.</summary>
        Public Sub ClearPacketCounterStatistic()
            m_u32TxPackets = 0
            m_u32RxPackets = 0
            m_u32TimeoutPackets = 0
            m_s32NumTC = 0
        End Sub

        ''' <summary>
        ''' Wakes a sleeping device by serial number (AllowWakeupOnSerialNumber) or by node id, on the given PAN and
        ''' channel, with the building password. After True m_stChannel addresses the woken device and u16NodeId is its id.
        ''' </summary>
        Public Function Execute_WakeUpFromSerialNumber(AllowWakeupOnSerialNumber As Boolean, serialNumber As String, ByRef u16NodeId As UShort,
                                                       b3 As Boolean, b4 As Boolean, password As String, b6 As Boolean, b7 As Boolean,
                                                       u16PanId As UShort, u8Channel As Byte, powerLevel1 As Byte, powerLevel2 As Byte,
                                                       ByRef lbl As Label, Optional n As Integer = 0) As Boolean
            Dim target As String
            If AllowWakeupOnSerialNumber Then
                target = "SN " & serialNumber
            Else
                target = "ID 0x" & u16NodeId.ToString("X4")
            End If
            ShowStatus(lbl, "Wake-up " & target & "...")

            If Not m_boConnected OrElse IsStopRequested() Then
                ShowStatus(lbl, "Wake-up " & target & " failed")
                Return False
            End If

            Dim host As DeviceHost.CDeviceHost = DeviceHost.CDeviceHost.Instance
            If host.SetPowerLevel(m_strPortName, powerLevel1) Then m_u8PowerLevel = powerLevel1

            Dim wokenNodeId As UShort
            Dim boWoken As Boolean = host.WakeUp(m_strPortName, AllowWakeupOnSerialNumber, serialNumber, u16NodeId, password,
                                                 m_boFactoryRestorePassword, u16PanId, u8Channel, wokenNodeId)
            m_u16PanID = u16PanId
            m_u8Channel = u8Channel
            If host.SetPowerLevel(m_strPortName, powerLevel2) Then m_u8PowerLevel = powerLevel2

            If Not boWoken Then
                Trace("WAKEUP", target & " no answer")
                ShowStatus(lbl, "Wake-up " & target & " failed")
                Return False
            End If

            u16NodeId = wokenNodeId
            ResetChannel(wokenNodeId)
            Trace("WAKEUP", target & " woken, node 0x" & wokenNodeId.ToString("X4"))
            ShowStatus(lbl, "Wake-up " & target & " OK")
            Return True
        End Function

        ''' <summary>Waits for the device whose button is pressed; after True m_stChannel addresses it.</summary>
        Friend Function Associate(password As String, ByRef wokenNodeId As UShort) As Boolean
            If Not m_boConnected OrElse IsStopRequested() Then Return False
            If Not DeviceHost.CDeviceHost.Instance.Associate(m_strPortName, password, wokenNodeId) Then
                Trace("ASSOCIATE", "no device")
                Return False
            End If
            ResetChannel(wokenNodeId)
            Trace("ASSOCIATE", "node 0x" & wokenNodeId.ToString("X4"))
            Return True
        End Function

        Private Shared Sub ShowStatus(lbl As Label, text As String)
            If lbl Is Nothing Then Return
            lbl.Text = text
            lbl.Refresh()
        End Sub

#End Region

#Region "TC/TM exchange"

        Private Function IsStopRequested() As Boolean
            Return m_boStopCurrentAction OrElse m_boUserForceStopAction OrElse stInterfaceInfo.boStopWaiting
        End Function

        ''' <summary>
        ''' Sends the TC to channel.DestNodeId and waits for its TM, retrying channel.NumOfRetry times.
        ''' Returns 0 with the whole raw TM frame in tmResponse, else timeout / stopped by the user / port closed.
        ''' </summary>
        Public Function SendTCWaitTM(channel As t_CHANNEL, tcType As CTMTC.t_TMTC_TC_TypeSubType, tcPayload As Byte(),
                                     ByRef tmResponse As Byte(), operationName As String, ByRef rssi As Integer, flag As Boolean,
                                     Optional n1 As Integer = 0, Optional n2 As Integer = 0) As CTMTC.e_TMTC_ERRORCODES
            tmResponse = Nothing
            If Not m_boConnected Then
                Trace("TC", "0x" & CInt(tcType).ToString("X2") & " " & operationName & ": port closed")
                Return CTMTC.e_TMTC_ERRORCODES.PORT_CLOSED
            End If

            Dim attempts As Integer = Math.Max(0, channel.NumOfRetry) + 1
            For attempt As Integer = 1 To attempts
                If IsStopRequested() Then
                    Trace("TC", "0x" & CInt(tcType).ToString("X2") & " " & operationName & ": stopped")
                    Return CTMTC.e_TMTC_ERRORCODES.STOPPED_BY_USER
                End If

                Dim tcFrame As Byte() = BuildFrame(channel, CByte(tcType), tcPayload)
                m_u32TxPackets += 1UI
                TraceFrame("TC", tcFrame, operationName)

                Dim tmRssi As Integer
                Dim tmFrame As Byte() = DeviceHost.CDeviceHost.Instance.Transact(m_strPortName, tcFrame, tmRssi)
                ' The answer to this TC echoes its sequence number; anything else counts as no answer.
                If tmFrame IsNot Nothing AndAlso tmFrame.Length >= FRAME_HEADER_SIZE AndAlso tmFrame(4) = tcFrame(4) Then
                    m_u32RxPackets += 1UI
                    m_s32LastRSSI = tmRssi
                    TraceFrame("TM", tmFrame, operationName)
                    tmResponse = tmFrame
                    rssi = m_s32LastRSSI
                    m_s32NumTC += 1
                    RaiseEvent ExecutedNewTC(m_s32NumTC)
                    RaiseRxDataPacket(channel, tmFrame, operationName)
                    Return CTMTC.e_TMTC_ERRORCODES.NO_ERROR
                End If

                m_u32TimeoutPackets += 1UI
                Trace("TIMEOUT", String.Format("0x{0:X2} {1} attempt {2}/{3}", CInt(tcType), operationName, attempt, attempts))
            Next
            Return CTMTC.e_TMTC_ERRORCODES.TIMEOUT
        End Function

        ' Frame: 0-1 src LE, 2-3 dest LE, 4 seq, 5 payload length, 6-7 CRC (0), 8 code, 9-14 PC time YY MM DD hh mm ss, 15.. payload
        Private Function BuildFrame(channel As t_CHANNEL, code As Byte, payload As Byte()) As Byte()
            Dim length As Integer = 0
            If payload IsNot Nothing Then length = payload.Length
            Dim frame(FRAME_HEADER_SIZE + length - 1) As Byte
            Dim now As Date = Date.Now

            m_u8Sequence = CByte((CInt(m_u8Sequence) + 1) And &HFF)
            frame(0) = CByte(channel.SrcNodeId And &HFF)
            frame(1) = CByte(channel.SrcNodeId >> 8)
            frame(2) = CByte(channel.DestNodeId And &HFF)
            frame(3) = CByte(channel.DestNodeId >> 8)
            frame(4) = m_u8Sequence
            frame(5) = CByte(length And &HFF)
            frame(6) = 0
            frame(7) = 0
            frame(8) = code
            frame(9) = CByte(now.Year - 2000)
            frame(10) = CByte(now.Month)
            frame(11) = CByte(now.Day)
            frame(12) = CByte(now.Hour)
            frame(13) = CByte(now.Minute)
            frame(14) = CByte(now.Second)
            If length > 0 Then Array.Copy(payload, 0, frame, FRAME_HEADER_SIZE, length)
            Return frame
        End Function

        ' Handlers marshal with Me.Invoke: raised on the caller's thread after the TM is delivered, so a handler
        ' owned by that thread runs inline. A form without a window handle cannot Invoke: the exchange still succeeds.
        Private Sub RaiseRxDataPacket(channel As t_CHANNEL, tmFrame As Byte(), msg As String)
            Dim packet As New t_CommandInterfaceHandler
            packet.stPackage.RFdata = tmFrame
            Try
                RaiseEvent onRxDataPacket(channel, packet, msg)
            Catch ex As InvalidOperationException
                Trace("RX", "handler: " & ex.Message)
            End Try
        End Sub

        Private Sub OnUnsolicitedTM(port As String, tmFrame As Byte())
            If Not m_boConnected OrElse Not String.Equals(port, m_strPortName, StringComparison.OrdinalIgnoreCase) Then Return
            m_u32RxPackets += 1UI
            TraceFrame("TM", tmFrame, "unsolicited")
            RaiseRxDataPacket(m_stChannel, tmFrame, "unsolicited")
        End Sub

#End Region

#Region "Trace log"

        ''' <summary>Sets the trace log file: every TC and TM is appended to it as a text line.</summary>
        Public Sub TraceLogConfiguration(logFile As String, boEnable As Boolean, flag2 As Boolean)
            m_strTraceFile = logFile
            m_boTraceEnabled = boEnable
        End Sub

        Private Sub TraceFrame(direction As String, frame As Byte(), operationName As String)
            If Not m_boTraceEnabled OrElse String.IsNullOrEmpty(m_strTraceFile) Then Return
            Dim sb As New StringBuilder
            sb.AppendFormat("0x{0:X2} {1} [{2}]", frame(8), operationName, frame.Length)
            For Each b As Byte In frame
                sb.Append(" "c).Append(b.ToString("X2"))
            Next
            Trace(direction, sb.ToString)
        End Sub

        Private Sub Trace(direction As String, text As String)
            If Not m_boTraceEnabled OrElse String.IsNullOrEmpty(m_strTraceFile) Then Return
            Dim line As String = String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1} {2} {3}{4}", Date.Now, m_strPortName, direction, text, Environment.NewLine)
            SyncLock m_TraceLock
                Try
                    File.AppendAllText(m_strTraceFile, line)
                Catch ex As IOException
                    ' the trace is an aid: a busy or missing log file never stops the exchange
                Catch ex As UnauthorizedAccessException
                End Try
            End SyncLock
        End Sub

#End Region

    End Class

End Namespace
