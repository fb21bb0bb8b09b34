' Builds a device configuration image and runs three telecommand exchanges for the device, all
' through m_CInterface.SendTCWaitTM. Command 87 reads one periodic record, command 85 uploads a
' daily or monthly consumption block, and command 83 reads the daily consumption for one piece.
' Each method reports success as a Boolean. Exceptions are traced through g_CTraceLog and turned
' into False rather than passed up. Multi-byte values are written by passing the higher buffer
' index first, and the command 83 reader decodes replies in that same argument order.
Option Strict Off
Option Explicit On

Imports CSeCommons
Imports SEUTILS.CUtils

Partial Public Class CDeviceJUST868
    Inherits CDevice868

    ''' <summary>
    ''' Builds the configuration image whose device start address is &amp;H6A. The buffer is filled
    ''' with &amp;HFF, then fields are written one after another with byOffset as the running
    ''' position. Inserting, removing or resizing any field therefore shifts every field after it.
    ''' Returns True once every field is written; any exception, including an index past the end, is
    ''' traced and gives False with the buffer partly written.
    ''' </summary>
    Private Function GetArrayFrom_CONFIGTABLE_F01T01M11_SW132A_FW0002XX(ByVal stConfigTable As t_JUST868_CONFIG_INFO, _
                                                                        ByRef au8Buffer() As Byte, _
                                                                        ByRef u16OffsetAddr As UShort, _
                                                                        ByVal stDeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR) As Boolean
        Try
            Dim u16StartAddress As UShort = &H6A 'Standard nominale Fuga 8
            Dim u16EndAddress As UShort = &HAE 'Standard nominale Fuga 8
            ' The buffer is &HAE + 24 = 174 + 24 = 198 bytes. The fields below fill 167 of them
            ' when the AES key is 16 bytes, and the tail stays &HFF.
            u16EndAddress = u16EndAddress + (12 * 2)
            Dim oUtils As New SEUTILS.CUtils()

            Dim au8Dummy() As Byte = Nothing
            Dim byOffset As Integer = 0

            ' The caller gets the start address (&H6A = 106) through this ByRef parameter. The
            ' buffer itself is indexed from 0.
            u16OffsetAddr = u16StartAddress

            ' ReDim Preserve gives whatever array the caller passed exactly 198 bytes, creating
            ' one if it was Nothing. The loop then overwrites every byte, so the kept contents do
            ' not matter, and any position no field writes stays &HFF.
            ReDim Preserve au8Buffer(u16EndAddress - 1)
            For byOffset = 0 To au8Buffer.Length - 1
                au8Buffer(byOffset) = &HFF
            Next
            byOffset = 0
            'Address 0
            ConvertUint16ToBytes(stConfigTable.u16RTUidx, au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 2

            'Serial Number measure
            ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, au8Dummy, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            byOffset = CopyByteBuffer(au8Buffer, byOffset, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8Dummy, 0)

            'TAMPER CODE
            ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, au8Dummy, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            byOffset = CopyByteBuffer(au8Buffer, byOffset, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8Dummy, 0)

            'INST DATE - Generation Date
            ConvertOneStringToByteArray(stConfigTable.INST_DATE, au8Dummy, True, 6)
            byOffset = CopyByteBuffer(au8Buffer, byOffset, 6, au8Dummy, 0)
            'CODICE DI INSTALLAZIONE
            ConvertOneStringToByteArray(stConfigTable.CODICE_INST, au8Dummy, True, 4)
            byOffset = CopyByteBuffer(au8Buffer, byOffset, 4, au8Dummy, 0)

            'Flags AA
            If stConfigTable.boActivateTamperProtection Then
                au8Buffer(byOffset) = 1
            Else
                au8Buffer(byOffset) = &HFF
            End If
            byOffset += 1
            'TAmper Destabilizzazione sul campo magnetico
            au8Buffer(byOffset) = 1
            byOffset += 1
            ' Both branches advance byOffset by 4, so the radio fields that follow sit at the same
            ' position whether or not the password is written. The explicit &HFF bytes match what
            ' the fill already left there.
            If stConfigTable.boWriteBuildingPassword Then
                ConvertOneStringToByteArray(stConfigTable.au8BuildingPassword, au8Dummy, True, 4)
                byOffset = CopyByteBuffer(au8Buffer, byOffset, 4, au8Dummy, 0)
            Else
                au8Buffer(byOffset) = &HFF
                byOffset += 1
                au8Buffer(byOffset) = &HFF
                byOffset += 1
                au8Buffer(byOffset) = &HFF
                byOffset += 1
                au8Buffer(byOffset) = &HFF
                byOffset += 1
            End If
            'AB Loacality
            au8Buffer(byOffset) = stConfigTable.RADIO1_NA
            byOffset += 1
            'Channel AE
            au8Buffer(byOffset) = stConfigTable.RADIO1_CH
            byOffset += 1
            'Slot
            ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 2
            au8Buffer(byOffset) = stConfigTable.RADIO1_PWR
            byOffset += 1
            'GENNAIO manca ultimo byte
            au8Buffer(byOffset) = &HFF
            byOffset += 1
            'GENNAIO ESE_M
            au8Buffer(byOffset) = stConfigTable.ESE_M
            byOffset += 1
            'GENNAIO ESE_G
            au8Buffer(byOffset) = stConfigTable.ESE_G
            byOffset += 1
            'K1
            ConvertFloatToBytes(stConfigTable.EXP, au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'Kq60
            ConvertFloatToBytes(stConfigTable.Kq60, au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'Kc1
            ConvertFloatToBytes(stConfigTable.Kc1, au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'Kc2
            ConvertFloatToBytes(stConfigTable.Kc2, au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'Betac1
            ConvertFloatToBytes(stConfigTable.Betac1, au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'Betac2
            ConvertFloatToBytes(stConfigTable.Betac2, au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'X0
            ConvertFloatToBytes(stConfigTable.X0, au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'F0
            ConvertFloatToBytes(stConfigTable.F(0), au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'F1
            ConvertFloatToBytes(stConfigTable.F(1), au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'F2
            ConvertFloatToBytes(stConfigTable.F(2), au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'F3
            ConvertFloatToBytes(stConfigTable.F(3), au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'F4
            ConvertFloatToBytes(stConfigTable.F(4), au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'F5
            ConvertFloatToBytes(stConfigTable.F(5), au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'F6
            ConvertFloatToBytes(stConfigTable.F(6), au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4
            'F7
            ConvertFloatToBytes(stConfigTable.F(7), au8Buffer(byOffset + 3), au8Buffer(byOffset + 2), au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 4

            'Distribution of MBITs (Cbits for RF revision level) (fix 0x01). 
            'Primo bit distribuito: 0x00; Primo bit non distribuito 0x01
            au8Buffer(byOffset) = 1
            byOffset += 1
            'Alghoritm K. GIUSTO "K-Phisics"
            au8Buffer(byOffset) = 1
            byOffset += 1
            'Maski dei CBIT non validi (Bitmask)
            ConvertUint16ToBytes(stConfigTable.u16MaskInvalidCBIT, au8Buffer(byOffset + 1), au8Buffer(byOffset))
            ' The two FREE bytes after this mask are skipped, not written, so they keep &HFF from
            ' the fill.
            byOffset += 2
            'FREE
            byOffset += 2
            'summer starting Date
            ConvertUint16ToBytes(stConfigTable.HEAT_stSum, au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 2
            'Winter starting Date
            ConvertUint16ToBytes(stConfigTable.HEAT_stWint, au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 2
            'flags
            ConvertUint16ToBytes(stConfigTable.boUserConfig, au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 2

            'Byte containing PRFPS30 workmode
            au8Buffer(byOffset) = stConfigTable.u8PRFPS30WorkMode : byOffset += 1
            'u16PRFPS30BurstSecDelay
            ConvertUint16ToBytes(stConfigTable.u16PRFPS30BurstSecDelay, au8Buffer(byOffset + 1), au8Buffer(byOffset))
            byOffset += 2
            'u8PRFPS30TxEachBurst
            au8Buffer(byOffset) = stConfigTable.u8PRFPS30TxEachBurst : byOffset += 1
            'u8PRFPS30TxSecDelay
            au8Buffer(byOffset) = stConfigTable.u8PRFPS30TxSecDelay : byOffset += 1

            'byte relativi alla tx del wmbus
            au8Buffer(byOffset) = stConfigTable.GIUSTO_100N2.u8WMBUSWorkMode : byOffset += 1
            au8Buffer(byOffset) = stConfigTable.GIUSTO_100N2.u8WMBUSTxSecDelay : byOffset += 1

            ' Unlike every other 16-bit field in this image, this one passes byOffset first and
            ' byOffset+1 second. Its two bytes are therefore stored in the opposite order to the
            ' rest.
            ConvertUint16ToBytes(stConfigTable.GIUSTO_100N2.u16WMBUSactMonthsOfYear, au8Buffer(byOffset), au8Buffer(byOffset + 1)) : byOffset += 2
            au8Buffer(byOffset) = stConfigTable.GIUSTO_100N2.u8WMBUSstartHour : byOffset += 1
            au8Buffer(byOffset) = stConfigTable.GIUSTO_100N2.u8WMBUSendHour : byOffset += 1
            au8Buffer(byOffset) = stConfigTable.GIUSTO_100N2.u8WMBUSactWeeksOfMonth : byOffset += 1
            au8Buffer(byOffset) = stConfigTable.GIUSTO_100N2.u8WMBUSactDaysOfWeek : byOffset += 1

            'BYTE relativi alla criptazione dei dati per WMBUS
            If stConfigTable.GIUSTO_100N2.kau8_WMBUSAESKey Is Nothing Then
                ' A missing key is replaced by 16 bytes of &HFF before copying, so the key area is
                ' always written. A key that is present is copied byte by byte at whatever length
                ' it has.
                stConfigTable.GIUSTO_100N2.kau8_WMBUSAESKey = {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF}
            End If
            ' The key bytes are copied from offset 151. A key longer than 47 bytes runs past index
            ' 197, and the exception sends the function to its catch branch, which returns False.
            For Each u8data As Byte In stConfigTable.GIUSTO_100N2.kau8_WMBUSAESKey
                au8Buffer(byOffset) = u8data : byOffset += 1
            Next

            Return True

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Requests one periodic record with command 87 and decodes the reply into stTM. The request is
    ''' two bytes: the reading type, then index1. For a type other than DAILY or MONTLY the method
    ''' returns False before sending, and ErrorCode is still 0.
    ''' </summary>
    Public Function TC_5_7_DownloadMeasures(ByVal TypeOfReading As e_TC_5_7_Reading_Type, _
                                            ByVal index1 As Integer, _
                                            ByRef stTM As t_TM_57_PERIODICS, _
                                            ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES) As Boolean

        Dim obuff() As Byte = Nothing
        Dim buff() As Byte = Nothing
        Try

            ErrorCode = 0

            ReDim obuff(1)
            obuff(0) = TypeOfReading
            Select Case TypeOfReading


                Case e_TC_5_7_Reading_Type.DAILY
                    obuff(1) = index1
                Case e_TC_5_7_Reading_Type.MONTLY
                    obuff(1) = index1
                Case Else
                    Return False
            End Select

            ' Both branches above leave obuff fully set. SendTCWaitTM sends the request and waits;
            ' the reply in buff is used only when the returned code is ECMD_OK.
            ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, 87, obuff, buff, "", 0, True, 0, 0)

            If (ErrorCode <> CTMTC.e_TMTC_ERRORCODES.ECMD_OK) Then
                Return False
            End If

            ' The raw reply goes to the decoder without TMTC_ValidateProcessTM, unlike commands 85
            ' and 83 below. A decoding failure returns False while ErrorCode still reads ECMD_OK.
            If (Not ConvertTM57_ByteArrayToStructure(Nothing, buff, stTM)) Then
                Return False
            End If

            Return True

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Uploads one consumption block with command 85. Only oTc55day is read for the daily case and
    ''' only oTc55month for the monthly case. Memory is tested by its numeric value 0 for daily and
    ''' by e_TC_5_5_Type.MONTLY otherwise. Any other value sets EDATAOUTOFRANGE and returns before
    ''' anything is sent.
    ''' </summary>
    Public Function TC_5_5_UploadConsumption(ByVal Memory As e_TC_5_5_Type, _
                                             ByVal oTc55day As CTc_5_5_Daily, _
                                             ByVal oTc55month As CTc_5_5_Montly, _
                                             ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES) As Boolean

        Dim obuff() As Byte = Nothing
        Dim buff() As Byte = Nothing
        Dim rep() As Byte = Nothing
        Dim offset As Integer = 0
        Try

            ErrorCode = 0

            If (CByte(Memory) = 0) Then
                ' The daily block is 36 bytes: type byte, day, month, two-digit year, then 32
                ' bytes holding 16 two-byte measures. A TM_MEAS_DAY_DAYS_PER_TM above 16 would
                ' write past the end and land in the catch branch.
                ReDim obuff(35)
            ElseIf (Memory = e_TC_5_5_Type.MONTLY) Then
                ' The monthly block is 43 bytes: the type byte plus seven entries of six bytes
                ' each (origin flag, day, month, year, two-byte value).
                ReDim obuff(42)
            Else
                ErrorCode = CTMTC.e_TMTC_ERRORCODES.EDATAOUTOFRANGE
                Return False
            End If

            For nIndex As Integer = 0 To obuff.Length - 1
                obuff(nIndex) = &HFF
            Next

            offset = 0
            If (CByte(Memory) = 0) Then
                ' The type byte is 0 for daily and 1 for monthly, whatever the enum's own values
                ' are.
                obuff(offset) = 0
            ElseIf (Memory = e_TC_5_5_Type.MONTLY) Then
                obuff(offset) = 1
            Else
                ErrorCode = CTMTC.e_TMTC_ERRORCODES.EDATAOUTOFRANGE
                Return False
            End If
            offset += 1

            If (CByte(Memory) = 0) Then
                obuff(offset) = CInt(oTc55day.RefDate.Day)
                offset += 1
                obuff(offset) = CInt(oTc55day.RefDate.Month)
                offset += 1
                ' Right(Year.ToString, 2) keeps the last two digits as text, and the assignment
                ' converts that text to a byte. A year ending in 07 is sent as 7.
                obuff(offset) = Microsoft.VisualBasic.Right(oTc55day.RefDate.Year.ToString, 2)
                offset += 1

                For byCounter As Integer = 1 To TM_MEAS_DAY_DAYS_PER_TM
                    ' Measures are taken from ListOfMeasure(0) upward, so the list needs at least
                    ' TM_MEAS_DAY_DAYS_PER_TM entries.
                    ConvertUint16ToBytes(oTc55day.ListOfMeasure(byCounter - 1), obuff(offset + 1), obuff(offset))
                    offset += 1
                    offset += 1
                Next

            ElseIf (Memory = e_TC_5_5_Type.MONTLY) Then

                ' Entries are written from index 6 down to index 0. Element 6 follows the type
                ' byte and element 0 comes last, so Type, RefDate and Value each need seven
                ' elements.
                For byCounter As Integer = 7 To 1 Step -1

                    ' The origin flag is 1 only for END_PERIOD_CALENDAR and 0 for any other
                    ' origin.
                    obuff(offset) = IIf(oTc55month.Type(byCounter - 1) = e_MEASURE_ORIGIN.END_PERIOD_CALENDAR, 1, 0)
                    offset += 1

                    obuff(offset) = CInt(oTc55month.RefDate(byCounter - 1).Day)
                    offset += 1
                    obuff(offset) = CInt(oTc55month.RefDate(byCounter - 1).Month)
                    offset += 1
                    obuff(offset) = Microsoft.VisualBasic.Right(oTc55month.RefDate(byCounter - 1).Year.ToString, 2)
                    offset += 1
                    ConvertUint16ToBytes(oTc55month.Value(byCounter - 1), obuff(offset + 1), obuff(offset))
                    offset += 1
                    offset += 1
                Next

            Else
                ErrorCode = CTMTC.e_TMTC_ERRORCODES.EDATAOUTOFRANGE
                Return False
            End If


            ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, 85, obuff, rep, "", 0, True, 0, 0)

            If (ErrorCode <> CTMTC.e_TMTC_ERRORCODES.ECMD_OK) Then
                Return False
            End If

            ErrorCode = CTMTC.TMTC_ValidateProcessTM(85, rep, buff, True)

            If (ErrorCode = CTMTC.e_TMTC_ERRORCODES.ECMD_OK) Then

                Dim TMTime As DateTime = Nothing
                Dim dtCurrentDateTime As DateTime = Now
                ' The timestamp sits in raw reply bytes 9 to 14. A reply shorter than 15 bytes
                ' throws here and returns False through the catch. A timestamp that does not
                ' convert only sets TMTime to DateTime.MinValue; the call still succeeds.
                If (False = SEUTILS.CUtils.ConvertTimeStampToDate(rep(9), rep(10), rep(11), rep(12), rep(13), rep(14), TMTime, False)) Then
                    TMTime = DateTime.MinValue
                End If

            Else
                Return False
            End If

            Return True

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Reads the daily consumption of one piece with command 83 and returns it in Daily.
    ''' u8MonthPiece is both the single request byte and the value the reply must echo in its first
    ''' payload byte. With DisableMessage set, failures return False without showing any MessageBox.
    ''' </summary>
    Public Function TC_5_3_DailyConsumption(ByVal u8MonthPiece As Byte, _
                                            ByRef Daily() As UShort, _
                                            ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES, _
                                            Optional ByVal DisableMessage As Boolean = False) As Boolean

        Dim sMsg As String = MLString.ml_string(1503, "TC Consumi Giornalieri")
        Dim oDCTMTC As New CTMTC
        Dim oUtils As New SEUTILS.CUtils
        Dim obuff() As Byte = Nothing
        Dim buff() As Byte = Nothing
        Dim rep() As Byte = Nothing
        Try

            ErrorCode = 0
            ' The subtraction is done in Integer, so a byte value below 100 does not wrap. Pieces
            ' at an odd distance from 100 get one day fewer: 100 gives 0 and N days, and 101 gives
            ' 1 and N-1 days, where N is TM_MEAS_DAY_DAYS_PER_TM.
            Dim byMonth As Integer = (u8MonthPiece - 100) Mod 2

            ' Daily is resized and filled with &HFFFF before anything is sent. When the call fails
            ' before decoding, the caller still gets an array of the expected length holding only
            ' &HFFFF.
            ReDim Daily(TM_MEAS_DAY_DAYS_PER_TM - byMonth - 1)
            For byIndex As Integer = 0 To Daily.Length - 1
                Daily(byIndex) = &HFFFF
            Next


            ReDim Preserve obuff(0)
            obuff(0) = u8MonthPiece

            ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, 83, obuff, rep, sMsg, 0, True, 0, 0)

            If (ErrorCode <> CTMTC.e_TMTC_ERRORCODES.ECMD_OK) Then
                If (Not DisableMessage) Then
                    MessageBox.Show(MLString.ml_string(1471, "TC/TM Command Aborted due to ") & ErrorCode.ToString, sMsg)
                End If
                Return False
            End If

            ErrorCode = CTMTC.TMTC_ValidateProcessTM(83, rep, buff, True)

            If (ErrorCode = CTMTC.e_TMTC_ERRORCODES.ECMD_OK) Then
                ' A reply for a different piece is rejected. ErrorCode stays ECMD_OK in that case,
                ' so only the Boolean result shows the mismatch.
                If CInt(buff(0)) <> CInt(u8MonthPiece) Then
                    If (Not DisableMessage) Then
                        MessageBox.Show(MLString.ml_string(1504, "Risposta non conforme. Comando annullato"), sMsg)
                    End If
                    Return False
                End If
                ' Payload byte 0 is the echo, so day i comes from bytes 2i+1 and 2i+2. For
                ' example, day 0 comes from bytes 1 and 2, and day 3 from bytes 7 and 8. The
                ' higher index is passed first, matching how the writer above stores 16-bit
                ' values. A shorter payload throws partway through and returns False with only the
                ' earlier days filled.
                For byIndex As Integer = 0 To TM_MEAS_DAY_DAYS_PER_TM - byMonth - 1
                    Daily(byIndex) = _
                        SEUTILS.CUtils.ConvertBytesToUint16(buff(byIndex * 2 + 1 + 1), buff(byIndex * 2 + 0 + 1))
                Next
            Else
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Here the trace call receives Not DisableMessage, where the other methods in this
            ' file pass True.
            g_CTraceLog.TraceException(ex, Not DisableMessage)
            Return False

        End Try

    End Function

End Class
