' Sends two device telecommands and decodes their replies. TC_13_10_ICT_Result packs an ICT result
' into a 46-byte payload with ConvertTC_ICT_Result_ByteArray and sends it through
' m_CInterface.SendTCWaitTM. It then checks that the reply is an ICT result, reads the device
' timestamp and unpacks the reply with ConvertByteArray2_TM_ICT_Result, which reads the same byte
' layout the encoder writes. TC_13_11_WRITE_FACTORY_DESCRIPTOR follows the same send, validate and
' timestamp path with a 15-byte payload and a generic service reply. Each step that fails makes
' the method return False.
Imports CSeCommons.CTMTC
Imports CSeCommons.CInterfaces
Imports SEUTILS.CUtils

Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868

    ''' <summary>
    ''' Returns True only when the send succeeds, the reply validates and its payload decodes into
    ''' stTM; the transport result is also handed back through TMTCretVal.
    ''' </summary>
    Public Function TC_13_10_ICT_Result(ByRef stTC As t_ICT_RESULT_TM, _
                                     ByRef TMTCretVal As e_TMTC_ERRORCODES, ByRef stTM As t_ICT_RESULT_TM, _
                                     ByRef daDeviceTime As Date) As Boolean
        Dim objTMTC As CSeCommons.CTMTC = New CSeCommons.CTMTC

        Dim au8buffer_TC() As Byte = Nothing
        Dim au8buffer_TM() As Byte = Nothing

        Dim strStepMsg As String = "ICT Result"

        Dim strErrorCode As String
        Dim au8ProcessedTmBuff() As Byte = Nothing

        ' Preset so that an exception thrown before the send still leaves a non-zero code in
        ' TMTCretVal.
        TMTCretVal = e_TMTC_ERRORCODES.TMTC_MNGR_NOT_INIT


        Try

            'Filling TC Parameter Data Structure
            Call ConvertTC_ICT_Result_ByteArray(au8buffer_TC, stTC)

            'Sending returning 0, else returning a valoe different from 0
            TMTCretVal = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, TC_CODE_ICT_RESULT, au8buffer_TC, _
                                 au8buffer_TM, strStepMsg, 0, True, 0, 0)
            ' if au8ProcessedTmBuff = Nothing, no need to wait because the reply has not to be awaited for
            If TMTCretVal <> 0 Then 'if awaited TM is not received, au8ProcessedTmBuff is Nothing, else au8ProcessedTmBuff is not Nothing
                Return False
            End If

            If TMTC_ValidateProcessTM(TM_CODE_ICT_RESULT, au8buffer_TM, au8ProcessedTmBuff, True) <> e_TMTC_ERRORCODES.NO_ERROR Then
                Dim enTmType As t_TMTC_TM_TypeSubType
                ' The packet id is read from the raw reply, not the processed one, so the message
                ' names the type actually received.
                enTmType = au8buffer_TM(LSB_ID_PKT)
                MessageBox.Show("Received Bad Response, Expceted : " & t_TMTC_TM_TypeSubType.TM_CODE_ICT_RESULT_RES.ToString() & _
                                ", Received " & enTmType.ToString(), "Error")
                Return False
            End If

            ' A timestamp that fails to convert only sets daDeviceTime to Date.MinValue; it does
            ' not fail the command.
            If ConvertTimeStampToDate(au8buffer_TM(TM_COARSE_1), au8buffer_TM(TM_COARSE_0), au8buffer_TM(TM_FINE_1), au8buffer_TM(TM_FINE_0), _
                                      au8buffer_TM(TM_STATUS_INFO_0), au8buffer_TM(TM_STATUS_INFO_1), _
                                      daDeviceTime, False) = False Then
                daDeviceTime = Date.MinValue
            End If

            'Retrieving TM Parameters and filling data structure
            If ConvertByteArray2_TM_ICT_Result(stTM, au8ProcessedTmBuff) = True Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' The exception is logged and swallowed; TMTCretVal keeps whatever value it held when
            ' the exception was thrown.
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Layout: bytes 0-1 version, 2-3 result, 4-7 fixture serial, 8 board serial, 9-11 packed slot
    ''' and progressive, 12-44 notes, and byte 45 left at zero.
    ''' </summary>
    Public Function ConvertTC_ICT_Result_ByteArray(ByRef au8buffer() As Byte, stTC As t_ICT_RESULT_TM) As Boolean
        Const u8StringLength As Integer = 33

        Dim au8AsciiString() As Byte = Nothing

        ReDim au8buffer(46 - 1)

        ' The two bytes go to positions 1 and 0 in that order; the decoder reads them back in the
        ' same order, so both must change together.
        ConvertUint16ToBytes(stTC.ICTTestVersion, au8buffer(1), au8buffer(0))
        ConvertUint16ToBytes(stTC.ICTTestResult, au8buffer(3), au8buffer(2))

        ConvertOneStringToByteArray(stTC.ICTTrackingCode_Fixture_SN, au8AsciiString, True, 4)
        CopyByteBuffer(au8buffer, 4, 4, au8AsciiString, 0)

        au8buffer(8) = stTC.ICTTrackingCode_ICT_Board_SN

        Dim u8byte0 As Byte
        Dim u8byte1 As Byte
        Dim u8byte2 As Byte
        Dim u8byte3 As Byte
        Dim u32Data As UInt32
        ' Slot takes bits 21-23 and progressive bits 0-20. For example, slot 3 and progressive 100
        ' give 3<<21 + 100 = 0x600064; a slot above 7 or a progressive above 0x1FFFFF does not
        ' survive the round trip.
        u32Data = (Convert.ToUInt32(stTC.ICTTrackingCode_Board_Slot) << 21) + Convert.ToUInt32(stTC.ICTTrackingCode_Progressive)
        ConvertUint32ToBytes(u32Data, u8byte0, u8byte1, u8byte2, u8byte3)
        ' Only three of the four bytes are stored, in bytes 9-11; u8byte0 is dropped, which the
        ' 24-bit masks in the decoder rely on.
        au8buffer(12 - 3) = u8byte3
        au8buffer(12 - 2) = u8byte2
        au8buffer(12 - 1) = u8byte1

        ConvertOneStringToByteArray(stTC.ICTTestNotes, au8AsciiString, True, u8StringLength)
        CopyByteBuffer(au8buffer, 12, u8StringLength, au8AsciiString, 0)

        Return True
    End Function

    ''' <summary>
    ''' Mirror of ConvertTC_ICT_Result_ByteArray. A buffer shorter than 45 bytes raises an exception
    ''' here, which yields False with stTM set to Nothing.
    ''' </summary>
    Public Function ConvertByteArray2_TM_ICT_Result(ByRef stTM As t_ICT_RESULT_TM, _
                                                 au8buffer() As Byte) As Boolean

        Dim ConvertClassCommon As SEUTILS.CUtils = New SEUTILS.CUtils

        Dim s8Char As String

        Try
            ' Clears fields left over from an earlier decode into the same variable.
            stTM = Nothing

            Dim au8Address As Integer = 0
            Dim u16Data As UInt16
            u16Data = ConvertBytesToUint16(au8buffer(au8Address + 1), au8buffer(au8Address))
            stTM.ICTTestVersion = u16Data
            au8Address += 1
            au8Address += 1
            u16Data = ConvertBytesToUint16(au8buffer(au8Address + 1), au8buffer(au8Address))
            stTM.ICTTestResult = u16Data
            au8Address += 1
            au8Address += 1

            s8Char = ""
            stTM.ICTTrackingCode_Fixture_SN = ""
            ' Zero bytes become spaces and the result is trimmed, so a serial padded with zeros
            ' comes back without padding.
            For i = 0 To 3
                If au8buffer(4 + i) = 0 Then
                    s8Char = " "
                Else
                    s8Char = Chr(au8buffer(4 + i))
                End If
                stTM.ICTTrackingCode_Fixture_SN += s8Char
                au8Address += 1
            Next
            stTM.ICTTrackingCode_Fixture_SN = Trim(stTM.ICTTrackingCode_Fixture_SN)

            stTM.ICTTrackingCode_ICT_Board_SN = au8buffer(8)

            Dim u32Data As UInt32
            u32Data = ConvertBytesToUint32(0, _
                                              au8buffer(12 - 1), au8buffer(12 - 2), au8buffer(12 - 3))
            ' Reverses the packing: 0x600064 gives slot (0x600000)>>21 = 3 and progressive 0x64 =
            ' 100.
            stTM.ICTTrackingCode_Board_Slot = CByte((u32Data And &HE00000) >> 21)
            stTM.ICTTrackingCode_Progressive = (u32Data And &H1FFFFF)

            s8Char = ""
            stTM.ICTTestNotes = ""
            ' Reads at most 33 characters from bytes 12-44 and stops at the first zero byte, so
            ' anything after a terminator is ignored.
            For i = 0 To 32
                If au8buffer(12 + i) = 0 Then
                    s8Char = " "
                    Exit For
                End If
                s8Char = Chr(au8buffer(12 + i))
                stTM.ICTTestNotes += s8Char
            Next
            au8Address += 33
            stTM.ICTTestNotes = Trim(stTM.ICTTestNotes)

            Return True

        Catch ex As Exception
            stTM = Nothing
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns True when the generic service reply validates; no reply payload is decoded.
    ''' </summary>
    Public Function TC_13_11_WRITE_FACTORY_DESCRIPTOR(ByVal DevFamily As Byte, ByVal DevType As Byte, _
                                     ByVal DevModel As Byte, _
                                     ByVal FwCode As String, _
                                     ByRef TMTCretVal As e_TMTC_ERRORCODES, ByRef daDeviceTime As Date) As Boolean
        Dim objTMTC As CSeCommons.CTMTC = New CSeCommons.CTMTC

        Dim au8buffer_TC() As Byte = Nothing
        Dim au8buffer_TM() As Byte = Nothing

        Dim strStepMsg As String = "ICT Result"

        Dim au8ProcessedTmBuff() As Byte = Nothing
        Dim au8AsciiString() As Byte = Nothing

        TMTCretVal = e_TMTC_ERRORCODES.TMTC_MNGR_NOT_INIT


        Try

            'DeviceFamilyCode
            'DeviceType
            'DeviceModelCode
            'FWCode


            ReDim au8buffer_TC(3 - 1 + 12)

            ' The 15-byte payload holds family, type and model in bytes 0-2, then FwCode converted
            ' with a length of 12 in bytes 3-14.
            au8buffer_TC(0) = DevFamily
            au8buffer_TC(1) = DevType
            au8buffer_TC(2) = DevModel

            ConvertOneStringToByteArray(FwCode, au8AsciiString, True, 12)
            CopyByteBuffer(au8buffer_TC, 3, 12, au8AsciiString, 0)


            'Sending returning 0, else returning a valoe different from 0
            TMTCretVal = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, TC_CODE_WRITE_FACTORY_DESCRITOR, au8buffer_TC, _
                                 au8buffer_TM, strStepMsg, 0, True, 0, 0)
            ' if au8ProcessedTmBuff = Nothing, no need to wait because the reply has not to be awaited for
            If TMTCretVal <> 0 Then 'if awaited TM is not received, au8ProcessedTmBuff is Nothing, else au8ProcessedTmBuff is not Nothing
                Return False
            End If

            ' Success here is a generic service response, not an ICT result response.
            If TMTC_ValidateProcessTM(TM_CODE_GENERIC_SERVICE_RES, au8buffer_TM, au8ProcessedTmBuff, True) <> e_TMTC_ERRORCODES.NO_ERROR Then
                Dim enTmType As t_TMTC_TM_TypeSubType
                enTmType = au8buffer_TM(LSB_ID_PKT)
                MessageBox.Show("Received Bad Response, Expceted : " & t_TMTC_TM_TypeSubType.TM_CODE_ICT_RESULT_RES.ToString() & _
                                ", Received " & enTmType.ToString(), "Error")
                Return False
            End If

            ' Same rule as in the ICT result path: a bad timestamp gives Date.MinValue but the
            ' method can still return True.
            If ConvertTimeStampToDate(au8buffer_TM(TM_COARSE_1), au8buffer_TM(TM_COARSE_0), au8buffer_TM(TM_FINE_1), au8buffer_TM(TM_FINE_0), _
                                      au8buffer_TM(TM_STATUS_INFO_0), au8buffer_TM(TM_STATUS_INFO_1), _
                                      daDeviceTime, False) = False Then
                daDeviceTime = Date.MinValue
            End If

            Return True


        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try

    End Function
End Class
