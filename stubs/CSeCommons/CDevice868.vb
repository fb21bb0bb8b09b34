' Replacement for the maker's CSeCommons library (absent): base class of the 868 MHz radio devices, with the
' telecommands the library itself builds (TC 1.1 polling, TC 1.3 descriptor, TC 10.10 set time), association,
' the radio-parameter checks and the battery conversion.
Imports System.Text
Imports System.Windows.Forms
Imports SEUTILS

Namespace CSeCommons

    Public Class CDevice868
        Inherits CDevice

        ''' <summary>Value of a radio address byte never programmed (erased memory).</summary>
        Public Const UNSPECIFIED_ADDR_BYTEVALUE As Byte = &HFF

        Private Const TC_1_1_POLLING As Byte = &H11
        Private Const TC_1_3_GET_DESCRIPTOR As Byte = &H13
        Private Const TC_10_10_SET_TIME As Byte = &HAA
        Private Const TM_ACK As Byte = &H11
        Private Const TM_DESCRIPTOR As Byte = &H13
        Private Const TM_DESCRIPTOR_PAYLOAD_SIZE As Integer = 37
        Private Const TM_TIME_OFFSET As Integer = 9
        ''' <summary>Largest difference accepted between the clock just set and the clock read back.</summary>
        Private Const SET_TIME_TOLERANCE_SECONDS As Integer = 60

        ''' <summary>How a sleeping device is addressed by the wake-up.</summary>
        Public Enum e_TC_WAKEUP_FROM_WOR_TYPE
            BY_SERIAL_NUMBER = 0
            TC_WAKEUP_FROM_WOR_WORSerial = 0
            BY_NODE_ADDRESS = 1
            TC_WAKEUP_FROM_WOR_NodeID = 1
        End Enum

        Public Sub New()
            MyBase.New()
        End Sub

#Region "Radio parameter checks"

        ''' <summary>Radio channel of the 868 MHz band: 0 to 9.</summary>
        Public Shared Function IsAllowedRadioChannel(value As Byte) As Boolean
            Return value <= 9
        End Function

        ''' <summary>
        ''' Network address (PAN): not 0, not the erased value 0xFF, not 211 (the PAN the dongle parks on between jobs).
        ''' </summary>
        Public Shared Function IsAllowedRadioAddress(value As Byte) As Boolean
            Return value <> 0 AndAlso value <> UNSPECIFIED_ADDR_BYTEVALUE AndAlso value <> 211
        End Function

        ''' <summary>Transmit power level: 1 to 15.</summary>
        Public Shared Function IsAllowedRadioPowerLevel(value As Byte) As Boolean
            Return value >= 1 AndAlso value <= 15
        End Function

        ''' <summary>
        ''' Device radio address (MY): not 0, not 0xFFFD-0xFFFF (master, woken device, broadcast) and not the ranges
        ''' the dongle takes for itself (0x0500-0x05FF between jobs, 0x1000-0x10FF while reading).
        ''' </summary>
        Public Shared Function IsAllowedRadioMyAddress(value As UShort) As Boolean
            If value = 0 OrElse value >= &HFFFDUS Then Return False
            If value >= &H500US AndAlso value <= &H5FFUS Then Return False
            If value >= &H1000US AndAlso value <= &H10FFUS Then Return False
            Return True
        End Function

#End Region

        ''' <summary>
        ''' Battery value of TM 5.1 for display: firmware with minor version 8 or above reports a level, shown in percent
        ''' (85 % + 0.15 % per step, at most 100); older firmware reports the voltage in 16 mV steps, returned in mV.
        ''' </summary>
        Public Shared Function CorrectionDevice_u8Vbatt(strFWVals As String, strFWver As String, u8CfgParVbatt As Byte,
                                                        u32NumberOfInvalidWakeUp As UInteger) As UShort
            Dim fwMinor As Integer = 0
            Dim parts As String() = If(strFWver, "").Split("."c)
            If parts.Length >= 2 Then Integer.TryParse(parts(1), fwMinor)
            If fwMinor >= 8 Then
                Return CUShort(Math.Min(100, Math.Round(85 + 0.15 * u8CfgParVbatt)))
            End If
            Return CUShort(u8CfgParVbatt * 16)
        End Function

#Region "Telecommands"

        ' Device clock from raw bytes 9..14 of a TM frame.
        Private Shared Function GetTimeStamp(tm As Byte()) As t_TIMESTAMP
            Dim ts As New t_TIMESTAMP
            ts.Year = tm(TM_TIME_OFFSET)
            ts.Month = tm(TM_TIME_OFFSET + 1)
            ts.Day = tm(TM_TIME_OFFSET + 2)
            ts.Hour = tm(TM_TIME_OFFSET + 3)
            ts.Minute = tm(TM_TIME_OFFSET + 4)
            ts.Second = tm(TM_TIME_OFFSET + 5)
            Return ts
        End Function

        ' Date of a device timestamp; Date.MinValue when the device clock holds an impossible date.
        Private Shared Function TimeStampToDate(ts As t_TIMESTAMP) As Date
            If ts.Month < 1 OrElse ts.Month > 12 OrElse ts.Day < 1 OrElse ts.Day > Date.DaysInMonth(2000 + ts.Year, ts.Month) OrElse
               ts.Hour > 23 OrElse ts.Minute > 59 OrElse ts.Second > 59 Then
                Return Date.MinValue
            End If
            Return New Date(2000 + ts.Year, ts.Month, ts.Day, ts.Hour, ts.Minute, ts.Second)
        End Function

        ' Sends a TC on the current channel and checks the TM code. True with the raw TM and its payload.
        Private Function Exchange(tcCode As Byte, tcPayload As Byte(), tmCode As Byte, operationName As String,
                                  ByRef tm As Byte(), ByRef payload As Byte(), ByRef errorCode As CTMTC.e_TMTC_ERRORCODES,
                                  ByRef rssi As Integer) As Boolean
            tm = Nothing
            payload = Nothing
            If m_CInterface Is Nothing Then
                errorCode = CTMTC.e_TMTC_ERRORCODES.NOT_INITIALIZED
                Return False
            End If
            errorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, CType(tcCode, CTMTC.t_TMTC_TC_TypeSubType), tcPayload,
                                                  tm, operationName, rssi, True)
            If errorCode <> CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then Return False
            errorCode = CTMTC.TMTC_ValidateProcessTM(CType(tmCode, CTMTC.t_TMTC_TM_TypeSubType), tm, payload)
            Return errorCode = CTMTC.e_TMTC_ERRORCODES.NO_ERROR
        End Function

        ''' <summary>TC 1.1: checks that the device answers; returns its clock.</summary>
        Public Function TC_1_1_PollingTest(ByRef daDeviceTime As Date, ByRef errorCode As CTMTC.e_TMTC_ERRORCODES,
                                           Optional flag As Boolean = False) As Boolean
            Dim tm As Byte() = Nothing
            Dim payload As Byte() = Nothing
            Dim rssi As Integer = 0
            If Not Exchange(TC_1_1_POLLING, Nothing, TM_ACK, "TC 1.1 Polling Test", tm, payload, errorCode, rssi) Then Return False
            daDeviceTime = TimeStampToDate(GetTimeStamp(tm))
            Return True
        End Function

        ''' <summary>TC 1.3: reads the product descriptor and the device clock.</summary>
        Public Function TC_1_3_DeviceDescriptor(ByRef desc As CDevice.t_PRODUCT_DESCRIPTOR, ByRef errorCode As CTMTC.e_TMTC_ERRORCODES,
                                                ByRef timestamp As t_TIMESTAMP, Optional ByRef daDeviceTime As Date = Nothing,
                                                Optional flag As Boolean = False, Optional ByRef rssi As Integer = 0) As Boolean
            Dim tm As Byte() = Nothing
            Dim payload As Byte() = Nothing
            If Not Exchange(TC_1_3_GET_DESCRIPTOR, Nothing, TM_DESCRIPTOR, "TC 1.3 Device Descriptor", tm, payload, errorCode, rssi) Then Return False
            If payload Is Nothing OrElse payload.Length < TM_DESCRIPTOR_PAYLOAD_SIZE Then
                errorCode = CTMTC.e_TMTC_ERRORCODES.PAYLOADSIZE
                Return False
            End If

            desc.SerialNumber = Encoding.ASCII.GetString(payload, 0, 8).Replace(ChrW(0), " "c).Trim()
            desc.DeviceFamily = payload(8)
            desc.DeviceType = payload(9)
            desc.DeviceModel = payload(10)
            desc.FW_Ver = payload(11)
            desc.FW_Rev = payload(12)
            desc.FW_Pacth = payload(13)
            desc.BoardVersion = payload(14)
            desc.FirmwareCode = Encoding.ASCII.GetString(payload, 15, 12).Replace(ChrW(0), "")
            desc.FWCheckSum = CUShort(payload(27) Or (CInt(payload(28)) << 8))
            desc.Xbee64BitAddr = BitConverter.ToUInt64(payload, 29)

            timestamp = GetTimeStamp(tm)
            daDeviceTime = TimeStampToDate(timestamp)
            rssi = m_CInterface.LastRSSI
            Return True
        End Function

        ''' <summary>TC 10.10: sets the device clock; timestamp = the clock the device answers with.</summary>
        Public Function TC_10_10_SetSystemTime(daTime As Date, ByRef timestamp As t_TIMESTAMP,
                                               ByRef errorCode As CTMTC.e_TMTC_ERRORCODES) As Boolean
            Dim tcPayload As Byte() = {CByte(daTime.Year - 2000), CByte(daTime.Month), CByte(daTime.Day),
                                       CByte(daTime.Hour), CByte(daTime.Minute), CByte(daTime.Second)}
            Dim tm As Byte() = Nothing
            Dim payload As Byte() = Nothing
            Dim rssi As Integer = 0
            If Not Exchange(TC_10_10_SET_TIME, tcPayload, TM_ACK, "TC 10.10 Set System Time", tm, payload, errorCode, rssi) Then Return False
            timestamp = GetTimeStamp(tm)
            Return True
        End Function

        ''' <summary>Sets the device clock to the PC time (TC 10.10) and checks it with TC 1.1.</summary>
        Public Function SetAndCheckTime(ByRef timestamp As t_TIMESTAMP, ByRef desc As CDevice.t_PRODUCT_DESCRIPTOR,
                                        ByRef errorCode As CTMTC.e_TMTC_ERRORCODES) As Boolean
            If Not TC_10_10_SetSystemTime(Date.Now, timestamp, errorCode) Then Return False
            Dim daDeviceTime As Date
            If Not TC_1_1_PollingTest(daDeviceTime, errorCode) Then Return False
            If Math.Abs((daDeviceTime - Date.Now).TotalSeconds) > SET_TIME_TOLERANCE_SECONDS Then
                errorCode = CTMTC.e_TMTC_ERRORCODES.EDATAOUTOFRANGE
                Return False
            End If
            timestamp = New t_TIMESTAMP With {.Year = CByte(daDeviceTime.Year - 2000), .Month = CByte(daDeviceTime.Month),
                                              .Day = CByte(daDeviceTime.Day), .Hour = CByte(daDeviceTime.Hour),
                                              .Minute = CByte(daDeviceTime.Minute), .Second = CByte(daDeviceTime.Second)}
            Return True
        End Function

        ''' <summary>
        ''' Association: waits for the device whose button is pressed, then reads its descriptor (TC 1.3).
        ''' After True the current channel addresses that device.
        ''' </summary>
        Public Function WSL868_StartAssociation(b1 As Boolean, b2 As Boolean, b3 As Boolean, ByRef desc As CDevice.t_PRODUCT_DESCRIPTOR,
                                                ByRef daDeviceTime As Date, ByRef strErr As String, ByRef lbl As Label,
                                                password As String) As Boolean
            strErr = String.Empty
            If m_CInterface Is Nothing OrElse Not m_CInterface.IsConnetted Then
                strErr = "Association: no open interface"
                Return False
            End If
            If lbl IsNot Nothing Then
                lbl.Text = "Association: press the device button..."
                lbl.Refresh()
            End If

            Dim nodeId As UShort
            If Not m_CInterface.Associate(password, nodeId) Then
                strErr = "Association: no device answered"
                Return False
            End If

            Dim errorCode As CTMTC.e_TMTC_ERRORCODES
            Dim timestamp As t_TIMESTAMP
            If Not TC_1_3_DeviceDescriptor(desc, errorCode, timestamp, daDeviceTime) Then
                strErr = "Association: device descriptor not read (" & errorCode.ToString & ")"
                Return False
            End If
            If lbl IsNot Nothing Then
                lbl.Text = "Association: " & desc.SerialNumber & " OK"
                lbl.Refresh()
            End If
            Return True
        End Function

#End Region

    End Class

End Namespace
