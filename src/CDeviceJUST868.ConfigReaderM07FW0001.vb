' Decodes a fixed-layout configuration packet from the device into a t_JUST868_CONFIG_INFO
' structure that the caller passes by reference. A single running index walks the byte array front
' to back, so every field's offset depends on all the reads and skips before it. The packet holds
' a factory block (serial, RF settings, a calibration set, flags), then identification strings, a
' tamper flag and a building password, then a second calibration set stored in top-level fields,
' and finally PRFPS30 parameters. The last byte read is at offset 248, so a valid packet needs at
' least 249 bytes.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO.Ports
Imports System.Math

Imports CSeCommons.CSePacketUtils

Imports SEUTILS.CUtils

Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868

#Region "Protocol procedure"

#Region "Protocol for ver>=1.001.0000"

    ''' <summary>
    ''' Fills stConfigTable in place and returns True once every field is read. Fields assigned
    ''' before an exception keep their new values, so on False the structure can be partly updated.
    ''' </summary>
    Public Function ConvertByteArray_TO_CONFIGTABLE_F01T01M07_SW132A_FW0001XX(ByVal DataPacket() As Byte, _
                                                                ByRef stConfigTable As t_JUST868_CONFIG_INFO) As Boolean

        ' A packet shorter than 249 bytes makes an index go out of range. That exception, like any
        ' other raised here, ends in the Catch block.
        Try
            Dim idx As Integer
            Dim i As Integer
            Dim tmpChar As String = ""

            ' Offsets below are counted from the start of DataPacket. Any header must already have
            ' been removed by the caller.
            idx = 0

            'SERIAL
            stConfigTable.stFactoryTable.RTU_SN = ""
            ' Reads an 8-character serial from bytes 0..7. A zero byte becomes a space, so the
            ' Trim that follows removes zero padding at either end, while zeros in the middle stay
            ' as spaces.
            For i = 0 To 8 - 1
                If (DataPacket(idx) = 0) Then
                    tmpChar = " "
                Else
                    tmpChar = Chr(DataPacket(idx))
                End If

                stConfigTable.stFactoryTable.RTU_SN &= tmpChar
                idx += 1

            Next

            stConfigTable.stFactoryTable.RTU_SN = Trim(stConfigTable.stFactoryTable.RTU_SN)
            ' Together with the next increment this skips bytes 8 and 9, so the first 16-bit value
            ' starts at offset 10.
            idx += 1

            idx += 1

            ' Reads bytes 10 and 11, passing the higher-indexed byte first, as every multi-byte
            ' read here does. The index moves only one step here; the extra increment before the
            ' next read completes the two-byte step.
            stConfigTable.stFactoryTable.u16TradOffset = ConvertBytesToInt16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1


            ' Completes the step past bytes 10-11, so the ambient offset comes from bytes 12-13.
            idx += 1
            stConfigTable.stFactoryTable.u16TambOffset = ConvertBytesToInt16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1

            ' Moves past bytes 12-13, so the network address is byte 14 and the packet length is
            ' byte 15.
            idx += 1
            stConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(idx)
            idx += 1

            stConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(idx)
            idx += 1

            ' The own address is bytes 16-17. The increment two lines down completes the two-byte
            ' step, putting the RF byte at 18.
            stConfigTable.stFactoryTable.MRFI_CfgMyAddr = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1

            idx += 1

            stConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(idx)
            idx += 1
            stConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(idx)
            idx += 1
            stConfigTable.stFactoryTable.MRFI_CfgPAPower = DataPacket(idx)
            idx += 1
            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(idx)
            idx += 1
            stConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(idx)
            idx += 1

            ' Skips byte 23 after the sniffer flag (byte 22), so the wake-up type starts at offset
            ' 24.
            idx += 1

            stConfigTable.stFactoryTable.MRFI_CfgWakeupType = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1

            ' Completes the step past bytes 24-25, so RADIO1_NA is byte 26 and RADIO1_CH is byte
            ' 27.
            idx += 1

            stConfigTable.stFactoryTable.RADIO1_NA = DataPacket(idx)
            idx += 1
            stConfigTable.stFactoryTable.RADIO1_CH = DataPacket(idx)
            idx += 1
            ' RADIO1_MY occupies bytes 28-29. The two increments after it put RADIO1_PWR at byte
            ' 30.
            stConfigTable.stFactoryTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            stConfigTable.stFactoryTable.RADIO1_PWR = DataPacket(idx)
            idx += 1

            ' Skips byte 31, so ESE_M is byte 32 and ESE_G is byte 33.
            idx += 1
            stConfigTable.stFactoryTable.ESE_M = DataPacket(idx)
            idx += 1
            stConfigTable.stFactoryTable.ESE_G = DataPacket(idx)
            idx += 1
            Dim tmpfloat As Single = Nothing
            ' Each float takes four consecutive bytes, passed highest index first. EXP uses bytes
            ' 34-37, and each of the four increments that follow moves one byte. Kq60, Kc1, Kc2,
            ' Betac1, Betac2 and X0 then start at 38, 42, 46, 50, 54 and 58.
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.EXP = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.Kq60 = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.Kc1 = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.Kc2 = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.Betac1 = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.Betac2 = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.X0 = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            ' Makes F hold exactly 8 elements (indices 0..7) while keeping any values already
            ' there. The eight coefficients read below come from bytes 62..93, four bytes each.
            ReDim Preserve stConfigTable.stFactoryTable.F(8 - 1)
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.F(0) = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.F(1) = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.F(2) = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.F(3) = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.F(4) = tmpfloat


            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.F(5) = tmpfloat


            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.F(6) = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.stFactoryTable.F(7) = tmpfloat

            ' Moves past F(7) (bytes 90-93) to offset 94, where the 16-bit block begins.
            idx += 1
            idx += 1
            idx += 1
            idx += 1

            ' The list is replaced with an empty one, and the array size read next is not used to
            ' fill it, so C1comp_TRcorr always ends up empty.
            stConfigTable.stFactoryTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)
            Dim tmpInt16 As Integer = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx)) 'Array size
            idx += 1
            idx += 1
            stConfigTable.stFactoryTable.u16MaskInvalidCBIT = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            ' Bytes 98-99 are read into a local and discarded. They must still be consumed so that
            ' HEAT_stSum lands on 100-101 and HEAT_stWint on 102-103.
            Dim u16Dummy As UInt16 = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            stConfigTable.stFactoryTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            stConfigTable.stFactoryTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            ' Bytes 104-105 are read as a 16-bit value and assigned through Option Strict Off,
            ' which allows the implicit conversion to the field's type.
            stConfigTable.stFactoryTable.boUserConfig = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1

            ' Bytes 106-107. The index is 108 afterwards, where RTU_IDENT begins.
            stConfigTable.u16RTUidx = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1

            'RTU_IDENT_ 
            stConfigTable.RTU_IDENT = ""
            ' RTU_IDENT is bytes 108..127 and RTU_UTEN is bytes 128..147. Both use the same
            ' zero-to-space and Trim handling as the serial.
            For i = 0 To 20 - 1
                If (DataPacket(idx) = 0) Then
                    tmpChar = " "
                Else
                    tmpChar = Chr(DataPacket(idx))
                End If

                stConfigTable.RTU_IDENT &= tmpChar
                idx += 1

            Next

            stConfigTable.RTU_IDENT = Trim(stConfigTable.RTU_IDENT)

            'RTU_UTEN_
            stConfigTable.RTU_UTEN = ""
            For i = 0 To 20 - 1
                If (DataPacket(idx) = 0) Then
                    tmpChar = " "
                Else
                    tmpChar = Chr(DataPacket(idx))
                End If

                stConfigTable.RTU_UTEN &= tmpChar
                idx += 1

            Next

            stConfigTable.RTU_UTEN = Trim(stConfigTable.RTU_UTEN)

            'INST_DATE_
            stConfigTable.INST_DATE = ""
            ' INST_DATE takes 6 bytes (148..153). It is kept as trimmed text and never parsed.
            For i = 0 To 6 - 1
                If (DataPacket(idx) = 0) Then
                    tmpChar = " "
                Else
                    tmpChar = Chr(DataPacket(idx))
                End If

                stConfigTable.INST_DATE &= tmpChar
                idx += 1

            Next
            stConfigTable.INST_DATE = Trim(stConfigTable.INST_DATE)

            'CODICE_INST_
            stConfigTable.CODICE_INST = ""
            ' CODICE_INST takes 4 bytes (154..157), leaving the index at 158.
            For i = 0 To 4 - 1
                If (DataPacket(idx) = 0) Then
                    tmpChar = " "
                Else
                    tmpChar = Chr(DataPacket(idx))
                End If

                stConfigTable.CODICE_INST &= tmpChar
                idx += 1

            Next
            stConfigTable.CODICE_INST = Trim(stConfigTable.CODICE_INST)

            Dim u8Dummy As Byte = DataPacket(idx)
            idx += 1
            ' Only the value 1 in byte 158 enables tamper protection. Any other value, including
            ' 255, disables it.
            If u8Dummy = 1 Then
                stConfigTable.boActivateTamperProtection = True
            Else
                stConfigTable.boActivateTamperProtection = False
            End If
            ' Skips byte 159, so the password starts at offset 160.
            idx += 1

            'BUILDING PASSWORD
            stConfigTable.au8BuildingPassword = ""
            Dim boWritePsw As Boolean = True

            ' The password is 4 bytes (160..163) decoded like the other strings. Chr maps bytes
            ' above 127 through the current code page, so a 255 byte still adds a character to the
            ' text.
            For i = 0 To 4 - 1
                If (DataPacket(idx) = 0) Then
                    tmpChar = " "
                Else
                    tmpChar = Chr(DataPacket(idx))
                End If

                ' If any of the four bytes is 255, boWriteBuildingPassword ends up False.
                ' Otherwise it stays True, including when all four bytes are zero.
                If DataPacket(idx) = 255 Then boWritePsw = False

                stConfigTable.au8BuildingPassword &= tmpChar
                idx += 1

            Next
            stConfigTable.au8BuildingPassword = Trim(stConfigTable.au8BuildingPassword)
            stConfigTable.boWriteBuildingPassword = boWritePsw

            'Calibration data
            stConfigTable.RADIO1_NA = DataPacket(idx)
            ' RADIO1_NA has just been read from byte 164. This second set fills the top-level
            ' fields with the same layout as the factory set, shifted by 138 bytes (26 + 138 =
            ' 164).
            idx += 1
            stConfigTable.RADIO1_CH = DataPacket(idx)
            idx += 1
            stConfigTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            stConfigTable.RADIO1_PWR = DataPacket(idx)
            idx += 1

            ' Skips byte 169, matching the skip of byte 31 in the factory set, so ESE_M is 170 and
            ' ESE_G is 171.
            idx += 1
            stConfigTable.ESE_M = DataPacket(idx)
            idx += 1
            stConfigTable.ESE_G = DataPacket(idx)
            idx += 1
            ' EXP is bytes 172-175. The following floats start at 176, 180, 184, 188, 192 and 196
            ' for Kq60, Kc1, Kc2, Betac1, Betac2 and X0.
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.EXP = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.Kq60 = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.Kc1 = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.Kc2 = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.Betac1 = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.Betac2 = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.X0 = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            ' As with the factory array, F is made 8 elements long, and F(0)..F(7) come from bytes
            ' 200..231.
            ReDim Preserve stConfigTable.F(8 - 1)
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.F(0) = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.F(1) = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.F(2) = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.F(3) = tmpfloat

            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.F(4) = tmpfloat


            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.F(5) = tmpfloat


            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.F(6) = tmpfloat
            idx += 1
            idx += 1
            idx += 1
            idx += 1
            tmpfloat = ConvertBytesToFloat(DataPacket(idx + 3), DataPacket(idx + 2), DataPacket(idx + 1), DataPacket(idx), -1)
            stConfigTable.F(7) = tmpfloat

            ' Moves past F(7) to offset 232, the start of the second 16-bit block.
            idx += 1
            idx += 1
            idx += 1
            idx += 1

            stConfigTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)
            ' The array size at 232-233 is read but not used. This C1comp_TRcorr list is also left
            ' empty.
            tmpInt16 = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx)) 'Array size
            idx += 1
            idx += 1
            stConfigTable.u16MaskInvalidCBIT = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            ' Bytes 236-237 are discarded but consumed, keeping HEAT_stSum at 238-239, HEAT_stWint
            ' at 240-241 and boUserConfig at 242-243.
            u16Dummy = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            stConfigTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            stConfigTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            stConfigTable.boUserConfig = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1

            'Param PRFPS30
            stConfigTable.u8PRFPS30WorkMode = DataPacket(idx)
            ' The work mode has just been read from byte 244. The burst delay is bytes 245-246,
            ' and the last two single bytes are 247 and 248.
            idx += 1
            stConfigTable.u16PRFPS30BurstSecDelay = ConvertBytesToUint16(DataPacket(idx + 1), DataPacket(idx))
            idx += 1
            idx += 1
            stConfigTable.u8PRFPS30TxEachBurst = DataPacket(idx)
            idx += 1
            stConfigTable.u8PRFPS30TxSecDelay = DataPacket(idx)
            idx += 1

            ' The final index is 249, which the function does not compare with the packet length.
            ' Extra trailing bytes are ignored.
            Return True

        Catch ex As Exception
            ' Errors are reported to the user in a message box rather than passed to the caller.
            ' The caller only sees the False result.
            MessageBox.Show(ex.Message)
            Return False

        End Try

    End Function

#End Region

#End Region

End Class
