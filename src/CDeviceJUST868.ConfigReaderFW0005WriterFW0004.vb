' Converts a CDeviceJUST868 configuration table between the t_JUST868_CONFIG_INFO structure and
' raw byte images. The private writer lays the user fields into a 132-byte block pre-filled with
' 0xFF and reports 0x80 as the address that block belongs at. The public reader walks a larger
' image from offset 0: it fills stFactoryTable from the first 128 bytes, then fills the top-level
' fields from offset 128 onward. Both move one cursor field by field, so every offset depends on
' the widths of all earlier fields. Both turn any exception into a False result.
Option Strict Off
Option Explicit On

Imports ELSALIN.ELSALIN_globals
Imports ELSALIN.ELSALIN_DB
Imports CSeCommons.CDevice868
Imports SEUTILS.CUtils


Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868

    ''' <summary>
    ''' Byte offset of the user configuration block. The writer hands it back as u16OffsetAddr. In
    ''' the reader, the factory fields plus the skipped words end exactly at 128, which is where the
    ''' reader starts decoding u16RTUidx.
    ''' </summary>
    Public Const GIUSTO_FW00004XX_CONFIGTABLE_STARTADDR As Integer = &H80S

    '! \brief Copy buffer for F00001 M03 SW0010 Z00101 FW00004xx devices - configuration table
    '* \param[in] stConfigTable Configuration table
    '* \param[out] au8Buffer Buffer to be filled
    '* \param[out] u16OffsetAddr Address used to offsets computation
    '* \return True/False
    Private Function GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0004XX(ByVal stConfigTable As t_JUST868_CONFIG_INFO, _
                                                                              ByRef au8Buffer() As Byte, _
                                                                              ByRef u16OffsetAddr As UInt16) As Boolean

        ' c_u16StartAddress is only reported to the caller; it is not an index into au8Buffer,
        ' whose writes always start at 0.
        Dim c_u16StartAddress As UInt16
        Dim c_u16endAddress As UInt16
        Dim iIdx As Integer
        ' pu8TmpBuffer is reused for every text field; each ConvertOneStringToByteArray call
        ' refills it before CopyByteBuffer reads from it.
        Dim pu8TmpBuffer() As Byte
        Dim tmpCUtils As New CUtils
        Dim u32Loop As UInt32

        Try

            c_u16StartAddress = GIUSTO_FW00004XX_CONFIGTABLE_STARTADDR

            ' This value is used as a length, not an address, so the buffer gets 0x84 = 132 bytes.
            ' The fixed-width fields below take 92 bytes, plus two text fields of
            ' TC_TYPE_1_15_ICT_TEST_BYTESIZE each. The reader decodes those two text fields as 20
            ' bytes each, and 92 + 40 = 132.
            c_u16endAddress = &H84S

            'Copy start offset addr
            u16OffsetAddr = c_u16StartAddress

            ' Sizes the caller's array to indexes 0..131 whatever its previous size, including
            ' Nothing. Preserve has no lasting effect because the next loop overwrites every byte.
            ReDim Preserve au8Buffer(0 To (c_u16endAddress - 1))

            ' Pre-fills every byte with 0xFF, so any position the field code below does not write
            ' keeps that filler value.
            For iIdx = 0 To (au8Buffer.Length - 1)

                au8Buffer(iIdx) = &HFFS

            Next

            ' u32Loop is the write cursor, and each field advances it by its own width. Inserting
            ' or resizing a field therefore shifts every later offset, and the total must still
            ' fit in the 132 bytes allocated above.
            u32Loop = 0

            'F020
            Call tmpCUtils.ConvertUint16ToBytes(stConfigTable.u16RTUidx, _
                                                au8Buffer(u32Loop + 1), _
                                                au8Buffer(u32Loop + 0))
            ' The two output bytes are passed as cursor+1 then cursor+0. The reader passes bytes
            ' to ConvertBytesToUint16 in the same (index+1, index) order for its 16-bit fields.
            u32Loop += 2S

            'RTU_IDENT
            Call tmpCUtils.ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, _
                                                       pu8TmpBuffer, _
                                                       True, _
                                                       TC_TYPE_1_15_ICT_TEST_BYTESIZE)

            ' The return value of CopyByteBuffer becomes the cursor, so the next field starts
            ' where that call says the copy ended. The string was converted to the same width that
            ' is copied here.
            u32Loop = CopyByteBuffer(au8Buffer, u32Loop, TC_TYPE_1_15_ICT_TEST_BYTESIZE, _
                                     pu8TmpBuffer, 0)

            'RTU_UTEN
            Call tmpCUtils.ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, _
                                                       pu8TmpBuffer, _
                                                       True, _
                                                       TC_TYPE_1_15_ICT_TEST_BYTESIZE)

            u32Loop = CopyByteBuffer(au8Buffer, u32Loop, TC_TYPE_1_15_ICT_TEST_BYTESIZE, _
                                                pu8TmpBuffer, 0)

            'INST_DATE
            Call tmpCUtils.ConvertOneStringToByteArray(stConfigTable.INST_DATE, _
                                                       pu8TmpBuffer, _
                                                       True, _
                                                       6S)

            ' INST_DATE gets a six-byte slot, the same width given to the converter; the reader
            ' also takes six characters for this field.
            u32Loop = CopyByteBuffer(au8Buffer, u32Loop, 6S, _
                                                pu8TmpBuffer, 0)

            'CODICE_INST
            Call tmpCUtils.ConvertOneStringToByteArray(stConfigTable.CODICE_INST, _
                                                       pu8TmpBuffer, _
                                                       True, _
                                                       4S)
            ' CODICE_INST gets four bytes, matching the four characters the reader decodes.
            u32Loop = CopyByteBuffer(au8Buffer, u32Loop, 4S, _
                                                 pu8TmpBuffer, 0)

            'u8TamperProtect
            If (stConfigTable.boActivateTamperProtection = True) Then

                ' The byte is 0x01 when tamper protection is active and 0xFF otherwise. The reader
                ' treats only the value 1 as active, so 0xFF reads back as False.
                au8Buffer(u32Loop) = &H1S

            Else

                au8Buffer(u32Loop) = &HFFS

            End If

            u32Loop += 1S

            'u8TamperFiltCfg
            au8Buffer(u32Loop) = &HFFS 'Discarded
            ' The tamper filter byte is always 0xFF here; the reader steps over the matching byte
            ' without decoding it.
            u32Loop += 1S

            'Write Building password (4 bytes)
            If (stConfigTable.boWriteBuildingPassword = True) Then

                ' With the flag set, the password string becomes exactly four bytes at the cursor.
                ' With it clear, the slot holds four 0xFF bytes, and the reader treats any 0xFF in
                ' those bytes as meaning no password is to be written.
                Call tmpCUtils.ConvertOneStringToByteArray(stConfigTable.au8BuildingPassword, _
                                           pu8TmpBuffer, _
                                           True, _
                                           4S)

                u32Loop = CopyByteBuffer(au8Buffer, u32Loop, 4S, _
                                         pu8TmpBuffer, 0)

            Else

                ' Each 0xFF is written explicitly so the cursor still advances by four and later
                ' fields keep their offsets.
                au8Buffer(u32Loop) = &HFFS
                u32Loop += 1S
                au8Buffer(u32Loop) = &HFFS
                u32Loop += 1S
                au8Buffer(u32Loop) = &HFFS
                u32Loop += 1S
                au8Buffer(u32Loop) = &HFFS
                u32Loop += 1S

            End If

            ' boUserConfig is written as a 16-bit value directly after the password, at relative
            ' offset 58 when the text slots are 20 bytes wide. The reader in this class takes its
            ' boUserConfig from the last two bytes of its user block.
            Call tmpCUtils.ConvertUint16ToBytes(stConfigTable.boUserConfig, _
                                                au8Buffer(u32Loop + 1), _
                                                au8Buffer(u32Loop + 0))
            u32Loop += 2S

            'RADIO1_NA
            au8Buffer(u32Loop) = stConfigTable.RADIO1_NA
            u32Loop += 1S

            'RADIO1_CH
            au8Buffer(u32Loop) = stConfigTable.RADIO1_CH
            u32Loop += 1S

            'RADIO1_MY
            Call tmpCUtils.ConvertUint16ToBytes(stConfigTable.RADIO1_MY, _
                                                au8Buffer(u32Loop + 1), _
                                                au8Buffer(u32Loop))
            u32Loop += 2S

            'RADIO1_PWR
            au8Buffer(u32Loop) = stConfigTable.RADIO1_PWR
            u32Loop += 1S

            '_RADIO1_TYPE
            au8Buffer(u32Loop) = &HFFS
            ' The radio type byte is not taken from stConfigTable: it is filled with 0xFF, and the
            ' reader skips the byte at the matching position.
            u32Loop += 1S

            'Calibration parameters
            au8Buffer(u32Loop) = stConfigTable.ESE_M
            u32Loop += 1S
            au8Buffer(u32Loop) = stConfigTable.ESE_G
            u32Loop += 1S
            ' Each Single takes four bytes, passed from cursor+3 down to cursor+0. The reader's
            ' ConvertBytesToFloat receives its bytes in the same descending order for these seven
            ' coefficients and for the eight F values.
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.EXP, _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S

            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.Kq60, _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.Kc1, _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.Kc2, _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.Betac1, _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.Betac2, _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.X0, _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S

            ' F(0) to F(7) are indexed directly, so stConfigTable.F must already hold at least
            ' eight elements. A shorter or missing array throws, and the Catch turns that into
            ' False. Unlike the reader, this method does not resize F.
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.F(0), _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.F(1), _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.F(2), _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.F(3), _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.F(4), _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.F(5), _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.F(6), _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S
            Call tmpCUtils.ConvertFloatToBytes(stConfigTable.F(7), _
                                               au8Buffer(u32Loop + 3), _
                                               au8Buffer(u32Loop + 2), _
                                               au8Buffer(u32Loop + 1), _
                                               au8Buffer(u32Loop))
            u32Loop += 4S

            'HEAT_stSum 
            Call tmpCUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stSum, _
                                                au8Buffer(u32Loop + 1), _
                                                au8Buffer(u32Loop))
            u32Loop += 2S

            'HEAT_stWint 
            Call tmpCUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stWint, _
                                                au8Buffer(u32Loop + 1), _
                                                au8Buffer(u32Loop))
            ' After HEAT_stWint the cursor stands at 92 + 2 × TC_TYPE_1_15_ICT_TEST_BYTESIZE. With
            ' 20-byte text slots that is 132, one past the last index, 131.
            u32Loop += 2S

            ' True only means that no exception was raised while filling the buffer.
            Return True

        Catch ex As Exception

            ' On failure au8Buffer and u16OffsetAddr have already been changed. The buffer is
            ' resized, filled with 0xFF and overwritten up to the field whose conversion threw.
            g_CTraceLog.TraceException(ex, True)

            Return False

        End Try

    End Function

    '! \brief Convert a byte array to the configuration table
    '* \param[in]  DataPacket Byte array
    '* \param[out] stConfigTable Configuration data structure  
    '* \return True/False  
    Public Function ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0005XX(ByVal DataPacket() As Byte, _
                                                                                   ByRef stConfigTable As t_JUST868_CONFIG_INFO) As Boolean

        ' BufferIdx is the read cursor through DataPacket. Every field advances it by its width,
        ' and skipped fields advance it without reading. Each decoded position therefore depends
        ' on every earlier step.
        Dim BufferIdx As Integer
        Dim iIdx As Integer
        Dim sAddChar As String


        ' DataPacket must hold at least 260 bytes: 128 for the factory block and 132 for the user
        ' block. A shorter array raises an index exception partway through. stConfigTable then
        ' keeps whatever fields were already set, and False is returned.
        Try

            BufferIdx = 00S

            ' Text fields are rebuilt one byte per character. A zero byte becomes a space and
            ' other bytes go through Chr; Trim then drops leading and trailing spaces. For
            ' example, an 8-byte serial of 'A','B' followed by six zeros gives "AB", while zeros
            ' between characters stay as spaces.
            stConfigTable.stFactoryTable.RTU_SN = ""

            For iIdx = 0 To 7


                If DataPacket(BufferIdx) = 00S Then

                    sAddChar = " "

                Else
                    sAddChar = Chr(DataPacket(BufferIdx))

                End If


                stConfigTable.stFactoryTable.RTU_SN =
                    stConfigTable.stFactoryTable.RTU_SN + sAddChar

                BufferIdx += 1S

            Next


            stConfigTable.stFactoryTable.RTU_SN = Trim(stConfigTable.stFactoryTable.RTU_SN)

            'F011
            BufferIdx += 1S
            ' Bytes 8 and 9 are passed over. TradOffset then comes from 10..11 and TambOffset from
            ' 12..13, both through ConvertBytesToInt16 with the higher index first.
            BufferIdx += 1S


            'F012 TradOffset
            stConfigTable.stFactoryTable.u16TradOffset =
                ConvertBytesToInt16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            BufferIdx += 1S
            BufferIdx += 1S

            'F013 TambOffset
            stConfigTable.stFactoryTable.u16TambOffset =
                ConvertBytesToInt16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            BufferIdx += 1S
            BufferIdx += 1S

            'F014
            stConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(BufferIdx)
            BufferIdx += 1S

            'F015
            stConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(BufferIdx)

            ' Offsets 14 and 15 are single bytes; MRFI_CfgMyAddr follows at 16..17, then CfgRF at
            ' 18 and CfgCh at 19.
            BufferIdx += 1S

            'F016
            stConfigTable.stFactoryTable.MRFI_CfgMyAddr =
                ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            BufferIdx += 1S
            BufferIdx += 1S

            'F017
            stConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(BufferIdx)

            BufferIdx += 1S

            'F018
            stConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(BufferIdx)

            BufferIdx += 1S

            'F020

            'MRFI_CfgPAPower 
            stConfigTable.stFactoryTable.MRFI_CfgPAPower = DataPacket(BufferIdx)
            BufferIdx += 1S

            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(BufferIdx)
            ' PAPower is at 20 and CarrSense at 21.
            BufferIdx += 1S

            'MRFI_IsSniffer 
            stConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(BufferIdx)
            BufferIdx += 1S
            ' MRFI_IsSniffer is at offset 22. This second increment passes over byte 23, so the
            ' wakeup type is read from 24..25.
            BufferIdx += 1S

            'MAC_WakeupType
            stConfigTable.stFactoryTable.MRFI_CfgWakeupType =
                ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))
            BufferIdx += 1S
            BufferIdx += 1S

            'Radio1 params, these are present in FACTORY TABLE and are fixed
            'RADIO1_NA 
            stConfigTable.stFactoryTable.RADIO1_NA = DataPacket(BufferIdx)
            BufferIdx += 1S

            ' RADIO1_CH 
            stConfigTable.stFactoryTable.RADIO1_CH = DataPacket(BufferIdx)
            BufferIdx += 1S

            ' Factory radio values sit at 26 (NA) and 27 (CH); RADIO1_MY is read here from 28..29,
            ' and RADIO1_PWR follows at 30.
            stConfigTable.stFactoryTable.RADIO1_MY =
                ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            BufferIdx += 1S
            BufferIdx += 1S

            'RADIO1_PWR
            stConfigTable.stFactoryTable.RADIO1_PWR = DataPacket(BufferIdx)
            BufferIdx += 1S

            'F021
            'Skip PName 
            BufferIdx += 1S

            'F022
            stConfigTable.stFactoryTable.ESE_M = DataPacket(BufferIdx)
            ' Byte 31 has just been skipped, so ESE_M is at 32 and ESE_G at 33.
            BufferIdx += 1S
            stConfigTable.stFactoryTable.ESE_G = DataPacket(BufferIdx)
            BufferIdx += 1S
            Dim tmpF024 As Single
            ' Each Single is built from four bytes passed highest index first, plus the same -1
            ' argument used by every float read in this method. EXP uses 34..37, and each later
            ' coefficient starts four bytes further on, with X0 ending at 61.
            tmpF024 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.EXP = tmpF024

            ' These four increments equal one four-byte step; every float below is followed by the
            ' same pattern.
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F023
            Dim tmpF025 As Single
            tmpF025 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.Kq60 = tmpF025

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F024
            Dim tmpF026 As Single
            tmpF026 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.Kc1 = tmpF026

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F025
            Dim tmpF027 As Single
            tmpF027 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.Kc2 = tmpF027

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F026
            Dim tmpF028 As Single
            tmpF028 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.Betac1 = tmpF028

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F027
            Dim tmpF029 As Single
            tmpF029 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.Betac2 = tmpF029

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F028
            Dim tmpF030 As Single
            tmpF030 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.X0 = tmpF030

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F029-8
            ReDim Preserve stConfigTable.stFactoryTable.F(00S To 07S)

            ' F has just been resized to eight elements, keeping existing values. The eight reads
            ' below therefore fit F(0)..F(7) and take bytes 62..93.
            Dim tmpF029_8 As Single
            tmpF029_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.F(00) = tmpF029_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF029_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.F(01) = tmpF029_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF029_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.F(02) = tmpF029_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF029_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.F(03) = tmpF029_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF029_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.F(04) = tmpF029_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF029_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.F(05) = tmpF029_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF029_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.F(06) = tmpF029_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF029_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.stFactoryTable.F(07) = tmpF029_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S


            'F037
            stConfigTable.stFactoryTable.HEAT_stSum =
                 ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            ' HEAT_stSum came from 94..95; HEAT_stWint follows at 96..97 and boUserConfig at
            ' 98..99.
            BufferIdx += 1S
            BufferIdx += 1S

            'F038
            stConfigTable.stFactoryTable.HEAT_stWint =
                 ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            BufferIdx += 1S
            BufferIdx += 1S

            'F037'
            stConfigTable.stFactoryTable.boUserConfig =
                 ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            BufferIdx += 1S
            BufferIdx += 1S

            'F041
            BufferIdx += 2S

            'F044
            BufferIdx += 2S

            'F056
            BufferIdx += 2S

            'F057
            BufferIdx += 2S

            'F058
            BufferIdx += 2S

            'F059
            BufferIdx += 2S

            'F060
            BufferIdx += 2S

            'F061
            BufferIdx += 2S

            'F062
            BufferIdx += 2S

            'F063
            BufferIdx += 2S

            'F064
            BufferIdx += 2S

            'F065
            BufferIdx += 2S

            ' Fourteen two-byte words are skipped in all, the twelve labelled ones and these two.
            ' Together they move the cursor from 100 to 128, the user-block start given by
            ' GIUSTO_FW00004XX_CONFIGTABLE_STARTADDR.
            BufferIdx += 2S

            BufferIdx += 2S

            'F21029
            stConfigTable.u16RTUidx =
                ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            ' From here on the top-level fields of stConfigTable are filled, starting with
            ' u16RTUidx from 128..129.
            BufferIdx += 1S
            BufferIdx += 1S

            'F01007

            stConfigTable.RTU_IDENT = ""

            ' RTU_IDENT and RTU_UTEN are 20 bytes each (130..149 and 150..169). INST_DATE takes 6
            ' bytes (170..175) and CODICE_INST 4 bytes (176..179). All four use the same
            ' zero-to-space and Trim rule.
            For iIdx = 0 To 19


                If DataPacket(BufferIdx) = 00S Then

                    sAddChar = " "

                Else
                    sAddChar = Chr(DataPacket(BufferIdx))

                End If

                stConfigTable.RTU_IDENT =
                    stConfigTable.RTU_IDENT + sAddChar

                BufferIdx += 1S

            Next

            stConfigTable.RTU_IDENT = Trim(stConfigTable.RTU_IDENT)

            'F01008 
            stConfigTable.RTU_UTEN = ""

            For iIdx = 0 To 19


                If DataPacket(BufferIdx) = 00S Then

                    sAddChar = " "

                Else
                    sAddChar = Chr(DataPacket(BufferIdx))

                End If

                stConfigTable.RTU_UTEN =
                    stConfigTable.RTU_UTEN + sAddChar

                BufferIdx += 1S

            Next

            stConfigTable.RTU_UTEN = Trim(stConfigTable.RTU_UTEN)


            stConfigTable.INST_DATE = ""


            For iIdx = 0 To 5


                If DataPacket(BufferIdx) = 00S Then

                    sAddChar = " "

                Else
                    sAddChar = Chr(DataPacket(BufferIdx))

                End If

                stConfigTable.INST_DATE =
                    stConfigTable.INST_DATE + sAddChar

                BufferIdx += 1S

            Next

            stConfigTable.INST_DATE = Trim(stConfigTable.INST_DATE)

            '01068
            stConfigTable.CODICE_INST = ""


            For iIdx = 0 To 3


                If DataPacket(BufferIdx) = 00S Then

                    sAddChar = " "

                Else
                    sAddChar = Chr(DataPacket(BufferIdx))

                End If

                stConfigTable.CODICE_INST =
                    stConfigTable.CODICE_INST + sAddChar

                BufferIdx += 1S

            Next

            stConfigTable.CODICE_INST = Trim(stConfigTable.CODICE_INST)

            '01073
            Dim u8TamperActivationLevel As Byte

            ' The tamper byte at 180 counts as active only when it equals 1; 0xFF or any other
            ' value gives False.
            u8TamperActivationLevel = DataPacket(BufferIdx)

            BufferIdx += 1S

            If (u8TamperActivationLevel = 1S) Then

                stConfigTable.boActivateTamperProtection = True

            Else

                stConfigTable.boActivateTamperProtection = False

            End If

            ' Byte 181 is skipped; it is the position the writer always fills with 0xFF.
            BufferIdx += 1S


            stConfigTable.au8BuildingPassword = ""
            ' The flag starts True and is cleared by any 0xFF among the four password bytes at
            ' 182..185. For example, 'A','B',0xFF,0xFF clears it. The bytes are appended to the
            ' string either way.
            Dim boWriteBuildPassword As Boolean = True

            For iIdx = 0 To 3

                If DataPacket(BufferIdx) = &H0 Then

                    sAddChar = " "

                Else
                    sAddChar = Chr(DataPacket(BufferIdx))

                End If

                If DataPacket(BufferIdx) = &HFFS Then

                    boWriteBuildPassword = False

                End If

                stConfigTable.au8BuildingPassword =
                    stConfigTable.au8BuildingPassword + sAddChar

                BufferIdx += 1S

            Next

            stConfigTable.au8BuildingPassword = Trim(stConfigTable.au8BuildingPassword)

            stConfigTable.boWriteBuildingPassword = boWriteBuildPassword

            ' User radio values follow the password directly: NA at 186, CH at 187, MY at 188..189
            ' and PWR at 190.
            stConfigTable.RADIO1_NA = DataPacket(BufferIdx)
            BufferIdx += 1S

            stConfigTable.RADIO1_CH = DataPacket(BufferIdx)
            BufferIdx += 1S

            stConfigTable.RADIO1_MY =
                ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))
            BufferIdx += 1S
            BufferIdx += 1S

            stConfigTable.RADIO1_PWR = DataPacket(BufferIdx)
            BufferIdx += 1S
            ' The second increment passes over byte 191, so ESE_M and ESE_G are read from 192 and
            ' 193.
            BufferIdx += 1S

            stConfigTable.ESE_M = DataPacket(BufferIdx)
            BufferIdx += 1S
            stConfigTable.ESE_G = DataPacket(BufferIdx)
            BufferIdx += 1S
            Dim tmpF104 As Single
            ' EXP starts at 194, and each of the six following coefficients starts four bytes
            ' later, with X0 ending at 221.
            tmpF104 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.EXP = tmpF104

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F023
            Dim tmpF105 As Single
            tmpF105 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.Kq60 = tmpF105

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F024
            Dim tmpF106 As Single
            tmpF106 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.Kc1 = tmpF106

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F025
            Dim tmpF107 As Single
            tmpF107 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.Kc2 = tmpF107

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F026
            Dim tmpF108 As Single
            tmpF108 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.Betac1 = tmpF108

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F027
            Dim tmpF109 As Single
            tmpF109 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.Betac2 = tmpF109

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F028
            Dim tmpF110 As Single

            tmpF110 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)

            stConfigTable.X0 = tmpF110

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            'F029-8
            ReDim Preserve stConfigTable.F(00S To 07S)


            Dim tmpF111_8 As Single

            ' F was resized to eight elements above; F(0)..F(7) are filled from bytes 222..253.
            tmpF111_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)

            stConfigTable.F(00) = tmpF111_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF111_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.F(01) = tmpF111_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF111_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.F(02) = tmpF111_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF111_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.F(03) = tmpF111_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF111_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.F(04) = tmpF111_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF111_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.F(05) = tmpF111_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF111_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.F(06) = tmpF111_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S

            tmpF111_8 = ConvertBytesToFloat(DataPacket(BufferIdx + 3), DataPacket(BufferIdx + 2), DataPacket(BufferIdx + 1), DataPacket(BufferIdx), -1)
            stConfigTable.F(07) = tmpF111_8

            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S
            BufferIdx += 1S


            'F037
            stConfigTable.HEAT_stSum =
                 ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            ' HEAT_stSum came from 254..255; HEAT_stWint follows at 256..257, and boUserConfig is
            ' the final field at 258..259.
            BufferIdx += 1S
            BufferIdx += 1S

            'F038
            stConfigTable.HEAT_stWint =
                 ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            BufferIdx += 1S
            BufferIdx += 1S

            'F000000
            stConfigTable.boUserConfig =
                 ConvertBytesToUint16(DataPacket(BufferIdx + 1), DataPacket(BufferIdx))

            BufferIdx += 1S
            BufferIdx += 1S

            ' The cursor ends at 260 and is not compared with DataPacket.Length, so any trailing
            ' bytes are ignored.
            Return True

        Catch ex As Exception

            ' Errors are shown in a message box instead of the trace log the writer uses.
            ' stConfigTable keeps every field set before the failure.
            MessageBox.Show(ex.Message)

            Return False

        End Try

    End Function

End Class
