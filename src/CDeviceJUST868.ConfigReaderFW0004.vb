' Decodes a fixed-layout device configuration packet into a t_JUST868_CONFIG_INFO structure and
' provides two shared helpers: one shifts a device timestamp back by the days between two dates,
' and one rescales a 16-bit consumption reading by ratios of new to previous factors. The decoder
' moves a single byte cursor forward through the packet. It fills the nested factory table first,
' then the top-level fields, and the radio, float and heat block appears a second time 160 bytes
' after the first. The three functions share no state and need no particular call order. Each
' reports failure through a False return or by handing back its input unchanged.
Imports System.Data.OleDb
Imports CSeCommons
Imports SEUTILS

Partial Public Class CDeviceJUST868
    Inherits CDevice868

    ''' <summary>
    ''' Needs at least 260 bytes, because the last value read, the top-level HEAT_stWint, sits at
    ''' offsets 258 and 259. Each field is written straight into the ByRef structure as it is
    ''' decoded. On a short or Nothing packet, the caught exception therefore leaves some fields
    ''' overwritten and returns False. True only means every read succeeded: no value is
    ''' range-checked.
    ''' </summary>
    Public Function ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0004XX(ByVal DataPacket As Byte(), ByRef stConfigTable As t_JUST868_CONFIG_INFO) As Boolean
        Dim SerialNo As String
        Dim RecCounter As Integer
        Dim LoopStr As Integer
        Dim TmpKr As Single

        Try

            ' RecCounter is the only read cursor, so each field's position follows from how far
            ' earlier steps moved it. Adding or removing a single increment shifts every later
            ' field.
            RecCounter = 0

            '---------------------  REBUILD SERIAL NO
            '----> OK, Rappresentazione effettiva del numero di serie...
            stConfigTable.stFactoryTable.RTU_SN = ""
            ' Offsets 0 to 7 become the serial number one character each. A zero byte turns into a
            ' space so the Trim after the loop can strip the zero padding.
            For LoopStr = 0 To 7
                If DataPacket(RecCounter) = 0 Then
                    SerialNo = " "
                Else
                    ' Bytes above 127 go through Chr, so the character they produce depends on the
                    ' code page Chr uses.
                    SerialNo = Chr(DataPacket(RecCounter))
                End If
                stConfigTable.stFactoryTable.RTU_SN = stConfigTable.stFactoryTable.RTU_SN & SerialNo
                ' Each character advances the cursor by one, so after the loop it points at offset
                ' 8.
                RecCounter = RecCounter + 1
            Next LoopStr
            ' Trim drops only leading and trailing spaces: bytes 'A','B',0,'C',0,0,0,0 give "AB
            ' C", because the inner zero stays a space.
            stConfigTable.stFactoryTable.RTU_SN = Trim(stConfigTable.stFactoryTable.RTU_SN)

            '---------------------------->>> F01T01M03_RES
            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            ' Two-byte fields read the pair at RecCounter and RecCounter+1, passing the
            ' higher-offset byte first. The cursor then moves by two through the field increment
            ' and the reserved increment after it. This one spans offsets 10 and 11 and is
            ' converted as signed.
            stConfigTable.stFactoryTable.u16TradOffset = CUtils.ConvertBytesToInt16(DataPacket(RecCounter + 1), DataPacket(RecCounter))
            RecCounter = RecCounter + 1                    ''''' u16TradOffset 

            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            ' Offsets 12 and 13, also signed; every later two-byte field in the method uses the
            ' unsigned converter.
            stConfigTable.stFactoryTable.u16TambOffset = CUtils.ConvertBytesToInt16(DataPacket(RecCounter + 1), DataPacket(RecCounter))
            RecCounter = RecCounter + 1                    ''''' u16TambOffset

            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            ' Single-byte fields are copied without checking the ranges noted beside them: offset
            ' 14 here, then 15 for MRFI_CfgPackLenght.
            stConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' MRFI_CFG_NETADDR [value from 0x00 to 0xFF]

            stConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' MRFI_CFG_PACKLENGHT [value from 0x00 to 0xFF]

            ' Offsets 16 and 17; the 0x3FF limit in the note is not enforced, so any value up to
            ' 65535 is stored.
            stConfigTable.stFactoryTable.MRFI_CfgMyAddr = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))
            RecCounter = RecCounter + 1                     ''''' MRFI_CFG_MY_ADDR [value from 0x00 to 0x3FF] 1023

            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            ' Offsets 18 to 22 each hold one single-byte setting, stored as read without checking
            ' the values in the notes.
            stConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' MRFI_CFG_RF [Value 0x00 or 0x01]

            stConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' MRFI_CFG_CH [value from 0x00 to 0xFF] 128 Kbaud

            stConfigTable.stFactoryTable.MRFI_CfgPAPower = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' MRFI_CFG_PAPOWER [Value 0x00 or 0x01]

            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' MRFI_CFG_CARRSENSE [Value 0x00 or 0x01]

            stConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' MRFI_IS_SNIFFER [Value 0x00 or 0x01]

            ' Offset 23 is skipped, so the next two-byte field starts at offset 24.
            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            stConfigTable.stFactoryTable.MRFI_CfgWakeupType = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))

            RecCounter = RecCounter + 1                    ''''' MRFI_CFG_WAKEUPTYPE [Value 0x0000 or 0x0001]

            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            ' Offsets 26 and 27. From here through HEAT_stWint, the layout matches the top-level
            ' section decoded later, exactly 160 bytes further on.
            stConfigTable.stFactoryTable.boUserConfig = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))

            RecCounter = RecCounter + 1                    ''''' boUserConfig

            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            ' RADIO1_NA at offset 28, RADIO1_CH at 29, then RADIO1_MY at 30 and 31.
            stConfigTable.stFactoryTable.RADIO1_NA = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' RADIO1_NA [value from 0x00 to 0xFF]

            stConfigTable.stFactoryTable.RADIO1_CH = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' RADIO1_CH [value from 0x00 to 0xFF]

            stConfigTable.stFactoryTable.RADIO1_MY = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))

            RecCounter = RecCounter + 1                     ''''' RADIO1_MY [value from 0x00 to 0x3FF] 1023

            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            ' RADIO1_PWR at offset 32 with 33 skipped; ESE_M and ESE_G follow at 34 and 35.
            stConfigTable.stFactoryTable.RADIO1_PWR = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' RADIO1_PWR [value from 0x00 to 0xFF]

            RecCounter = RecCounter + 1                    ''''' RESERVED 0x00

            stConfigTable.stFactoryTable.ESE_M = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' ESE_M [value from 0x00 to 0xFF]

            stConfigTable.stFactoryTable.ESE_G = DataPacket(RecCounter)
            RecCounter = RecCounter + 1                    ''''' ESE_G [value from 0x00 to 0xFF]

            '------------------------------>>> F01T01M03_MISC
            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.EXP = TmpKr

            RecCounter = RecCounter + 1  ''''' 1'ERR_DDC_AREA
            RecCounter = RecCounter + 1  ''''' 2
            RecCounter = RecCounter + 1  ''''' 3
            RecCounter = RecCounter + 1  ''''' 4


            ' Kq60 at 40 to 43, then Kc1 at 44, Kc2 at 48, Betac1 at 52, Betac2 at 56 and X0 at
            ' 60, four bytes each.
            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.Kq60 = TmpKr

            RecCounter = RecCounter + 1  ''''' 5
            RecCounter = RecCounter + 1  ''''' 6
            RecCounter = RecCounter + 1  ''''' 7
            RecCounter = RecCounter + 1  ''''' 8

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.Kc1 = TmpKr

            RecCounter = RecCounter + 1  ''''' 9
            RecCounter = RecCounter + 1  ''''' 10
            RecCounter = RecCounter + 1  ''''' 11
            RecCounter = RecCounter + 1  ''''' 12

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.Kc2 = TmpKr

            RecCounter = RecCounter + 1  ''''' 13
            RecCounter = RecCounter + 1  ''''' 14
            RecCounter = RecCounter + 1  ''''' 15
            RecCounter = RecCounter + 1  ''''' 16

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.Betac1 = TmpKr

            RecCounter = RecCounter + 1  ''''' 17
            RecCounter = RecCounter + 1  ''''' 18
            RecCounter = RecCounter + 1  ''''' 19
            RecCounter = RecCounter + 1  ''''' 20

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.Betac2 = TmpKr

            RecCounter = RecCounter + 1  ''''' 21
            RecCounter = RecCounter + 1  ''''' 22
            RecCounter = RecCounter + 1  ''''' 23
            RecCounter = RecCounter + 1  ''''' 24

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.X0 = TmpKr

            RecCounter = RecCounter + 1  ''''' 25
            RecCounter = RecCounter + 1  ''''' 26
            RecCounter = RecCounter + 1  ''''' 27
            RecCounter = RecCounter + 1  ''''' 28

            ' ReDim Preserve makes F exactly eight elements. It creates the array when F is
            ' Nothing and drops anything past index 7, so the indexed writes below always have
            ' room.
            ReDim Preserve stConfigTable.stFactoryTable.F(0 To 7)

            ' F(0) through F(7) take offsets 64 to 95, four bytes each in index order.
            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.F(0) = TmpKr

            RecCounter = RecCounter + 1  ''''' 29
            RecCounter = RecCounter + 1  ''''' 30
            RecCounter = RecCounter + 1  ''''' 31
            RecCounter = RecCounter + 1  ''''' 32

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.F(1) = TmpKr

            RecCounter = RecCounter + 1  ''''' 33
            RecCounter = RecCounter + 1  ''''' 34
            RecCounter = RecCounter + 1  ''''' 35
            RecCounter = RecCounter + 1  ''''' 36

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.F(2) = TmpKr

            RecCounter = RecCounter + 1  ''''' 37
            RecCounter = RecCounter + 1  ''''' 38
            RecCounter = RecCounter + 1  ''''' 39
            RecCounter = RecCounter + 1  ''''' 40

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.F(3) = TmpKr

            RecCounter = RecCounter + 1  ''''' 41
            RecCounter = RecCounter + 1  ''''' 42
            RecCounter = RecCounter + 1  ''''' 43
            RecCounter = RecCounter + 1  ''''' 44

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.F(4) = TmpKr

            RecCounter = RecCounter + 1  ''''' 45
            RecCounter = RecCounter + 1  ''''' 46
            RecCounter = RecCounter + 1  ''''' 47
            RecCounter = RecCounter + 1  ''''' 48

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.F(5) = TmpKr

            RecCounter = RecCounter + 1  ''''' 49
            RecCounter = RecCounter + 1  ''''' 50
            RecCounter = RecCounter + 1  ''''' 51
            RecCounter = RecCounter + 1  ''''' 52

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.F(6) = TmpKr

            RecCounter = RecCounter + 1  ''''' 53
            RecCounter = RecCounter + 1  ''''' 54
            RecCounter = RecCounter + 1  ''''' 55
            RecCounter = RecCounter + 1  ''''' 56

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.stFactoryTable.F(7) = TmpKr

            RecCounter = RecCounter + 1  ''''' 57
            RecCounter = RecCounter + 1  ''''' 58
            RecCounter = RecCounter + 1  ''''' 59
            RecCounter = RecCounter + 1  ''''' 60

            ' HEAT_stSum reads offsets 96 and 97 and HEAT_stWint reads 98 and 99. Two increments
            ' follow each one, leaving the cursor at 100.
            stConfigTable.stFactoryTable.HEAT_stSum = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))
            RecCounter = RecCounter + 1  ''''' 61
            RecCounter = RecCounter + 1
            stConfigTable.stFactoryTable.HEAT_stWint = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))
            RecCounter = RecCounter + 1  ''''' 62
            RecCounter = RecCounter + 1
            ' Fourteen two-byte slots, offsets 100 to 127, are passed over without being read. The
            ' labelled lines and the two unlabelled ones all count, and dropping any of them would
            ' misplace RTU_IDX and every field after it.
            RecCounter = RecCounter + 2       ''''' RTU_ONOFF
            RecCounter = RecCounter + 2       ''''' RTU_LOWBAT
            RecCounter = RecCounter + 2       ''''' RTU_RADIO
            RecCounter = RecCounter + 2       ''''' RTU_COVER
            RecCounter = RecCounter + 2       ''''' RTU_TILT
            RecCounter = RecCounter + 2       ''''' RTU_REMOVE
            RecCounter = RecCounter + 2       ''''' RTU_LEAK
            RecCounter = RecCounter + 2       ''''' RTU_MAGNET
            RecCounter = RecCounter + 2       ''''' RTU_FREQ
            RecCounter = RecCounter + 2       ''''' RTU_SYNCH
            RecCounter = RecCounter + 2       ''''' RTU_RESET
            RecCounter = RecCounter + 2
            RecCounter = RecCounter + 2       ''''' RTU_FRAUD
            RecCounter = RecCounter + 2
            ' RTU_IDX at offsets 128 and 129 goes into the top-level structure, not the factory
            ' table.
            stConfigTable.u16RTUidx = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))
            RecCounter = RecCounter + 1  ''''' RTU_IDX
            RecCounter = RecCounter + 1
            stConfigTable.RTU_IDENT = ""
            ' Twenty text bytes, offsets 130 to 149, decoded and trimmed the same way as the
            ' serial number.
            For LoopStr = 0 To 19
                If DataPacket(RecCounter) = 0 Then
                    SerialNo = " "
                Else
                    SerialNo = Chr(DataPacket(RecCounter))
                End If
                stConfigTable.RTU_IDENT = stConfigTable.RTU_IDENT & SerialNo
                RecCounter = RecCounter + 1
            Next LoopStr
            stConfigTable.RTU_IDENT = Trim(stConfigTable.RTU_IDENT)

            '----------RTU_UTEN
            stConfigTable.RTU_UTEN = ""
            ' Offsets 150 to 169, with the same zero-to-space and trim handling.
            For LoopStr = 0 To 19
                If DataPacket(RecCounter) = 0 Then
                    SerialNo = " "
                Else
                    SerialNo = Chr(DataPacket(RecCounter))
                End If
                stConfigTable.RTU_UTEN = stConfigTable.RTU_UTEN & SerialNo
                RecCounter = RecCounter + 1
            Next LoopStr
            stConfigTable.RTU_UTEN = Trim(stConfigTable.RTU_UTEN)

            '-------- INST_DATE
            stConfigTable.INST_DATE = ""
            ' Six bytes, offsets 170 to 175, kept as text; nothing here parses or validates them.
            For LoopStr = 0 To 5
                If DataPacket(RecCounter) = 0 Then
                    SerialNo = " "
                Else
                    SerialNo = Chr(DataPacket(RecCounter))
                End If
                stConfigTable.INST_DATE = stConfigTable.INST_DATE & SerialNo
                RecCounter = RecCounter + 1
            Next LoopStr
            stConfigTable.INST_DATE = Trim(stConfigTable.INST_DATE)

            '------- CODICE_INST
            stConfigTable.CODICE_INST = ""
            ' Four bytes, offsets 176 to 179.
            For LoopStr = 0 To 3
                If DataPacket(RecCounter) = 0 Then
                    SerialNo = " "
                Else
                    SerialNo = Chr(DataPacket(RecCounter))
                End If
                stConfigTable.CODICE_INST = stConfigTable.CODICE_INST & SerialNo
                RecCounter = RecCounter + 1
            Next LoopStr
            stConfigTable.CODICE_INST = Trim(stConfigTable.CODICE_INST)
            ' Offset 180 is read as a flag. Only the value 1 enables tamper protection, so 0, 2 or
            ' 255 all give False.
            Dim cTmp As Byte = DataPacket(RecCounter)
            RecCounter = RecCounter + 1
            If cTmp = 1 Then
                stConfigTable.boActivateTamperProtection = True
            Else
                stConfigTable.boActivateTamperProtection = False
            End If
            ' Offset 181 is skipped, leaving the password at 182.
            RecCounter = RecCounter + 1  ''''' boUser... config

            '-------- Building Access password
            stConfigTable.au8BuildingPassword = ""
            ' Starts True and is cleared when any of the four password bytes is 255. For example,
            ' FF 31 32 33 gives False. The password text is still built from all four bytes either
            ' way.
            Dim boWriteBuildingPassword As Boolean = True
            For LoopStr = 0 To 3
                If DataPacket(RecCounter) = 0 Then
                    SerialNo = " "
                Else
                    SerialNo = Chr(DataPacket(RecCounter))
                End If
                ' This test is separate from the zero test above, so a 255 byte both clears the
                ' flag and is appended through Chr.
                If DataPacket(RecCounter) = 255 Then
                    boWriteBuildingPassword = False
                End If
                stConfigTable.au8BuildingPassword = stConfigTable.au8BuildingPassword & SerialNo
                RecCounter = RecCounter + 1
            Next LoopStr
            stConfigTable.au8BuildingPassword = Trim(stConfigTable.au8BuildingPassword)
            ' Assigned after the loop, so the flag reflects all four bytes at offsets 182 to 185.
            stConfigTable.boWriteBuildingPassword = boWriteBuildingPassword

            ' Offsets 186 and 187 start the top-level copy of the layout that began at offset 26
            ' for the factory table.
            stConfigTable.boUserConfig = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter)) ''boUserConfig

            RecCounter = RecCounter + 1              ''''' boUser... config
            RecCounter = RecCounter + 1              ''''' RESERVED 0x00

            ' RADIO1_NA at 188, RADIO1_CH at 189, RADIO1_MY at 190 and 191, RADIO1_PWR at 192,
            ' ESE_M at 194 and ESE_G at 195.
            stConfigTable.RADIO1_NA = DataPacket(RecCounter)
            RecCounter = RecCounter + 1              ''''' RADIO1_NA [value from 0x00 to 0xFF]

            stConfigTable.RADIO1_CH = DataPacket(RecCounter)
            RecCounter = RecCounter + 1              ''''' RADIO1_CH [value from 0x00 to 0xFF]

            stConfigTable.RADIO1_MY = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))
            RecCounter = RecCounter + 1               ''''' RADIO1_MY [value from 0x00 to 0x3FF] 1023

            RecCounter = RecCounter + 1              ''''' RESERVED 0x00

            stConfigTable.RADIO1_PWR = DataPacket(RecCounter)
            RecCounter = RecCounter + 1              ''''' RADIO1_PWR [value from 0x00 to 0xFF]

            RecCounter = RecCounter + 1              ''''' RESERVED 0x00

            stConfigTable.ESE_M = DataPacket(RecCounter)
            RecCounter = RecCounter + 1              ''''' ESE_M [value from 0x00 to 0xFF]

            stConfigTable.ESE_G = DataPacket(RecCounter)
            RecCounter = RecCounter + 1              ''''' ESE_G [value from 0x00 to 0xFF]
            '------------------------------>>> F01T01M03_MISC
            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.EXP = TmpKr
            RecCounter = RecCounter + 1              ''''' 1'ERR_DDC_AREA
            RecCounter = RecCounter + 1              ''''' 2
            RecCounter = RecCounter + 1              ''''' 3
            RecCounter = RecCounter + 1              ''''' 4

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.Kq60 = TmpKr
            RecCounter = RecCounter + 1              ''''' 5
            RecCounter = RecCounter + 1              ''''' 6
            RecCounter = RecCounter + 1              ''''' 7
            RecCounter = RecCounter + 1              ''''' 8

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.Kc1 = TmpKr
            RecCounter = RecCounter + 1              ''''' 9
            RecCounter = RecCounter + 1              ''''' 10
            RecCounter = RecCounter + 1              ''''' 11
            RecCounter = RecCounter + 1              ''''' 12

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.Kc2 = TmpKr
            RecCounter = RecCounter + 1              ''''' 13
            RecCounter = RecCounter + 1              ''''' 14
            RecCounter = RecCounter + 1              ''''' 15
            RecCounter = RecCounter + 1              ''''' 16

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.Betac1 = TmpKr
            RecCounter = RecCounter + 1              ''''' 17
            RecCounter = RecCounter + 1              ''''' 18
            RecCounter = RecCounter + 1              ''''' 19
            RecCounter = RecCounter + 1              ''''' 20

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.Betac2 = TmpKr
            RecCounter = RecCounter + 1              ''''' 21
            RecCounter = RecCounter + 1              ''''' 22
            RecCounter = RecCounter + 1              ''''' 23
            RecCounter = RecCounter + 1              ''''' 24

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.X0 = TmpKr
            RecCounter = RecCounter + 1              ''''' 25
            RecCounter = RecCounter + 1              ''''' 26
            RecCounter = RecCounter + 1              ''''' 27
            RecCounter = RecCounter + 1              ''''' 28

            ' Same resizing as for the factory table, here for the top-level F array.
            ReDim Preserve stConfigTable.F(0 To 7)

            ' F(0) through F(7) take offsets 224 to 255.
            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.F(0) = TmpKr
            RecCounter = RecCounter + 1               ''''' 29
            RecCounter = RecCounter + 1               ''''' 30
            RecCounter = RecCounter + 1               ''''' 31
            RecCounter = RecCounter + 1               ''''' 32

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.F(1) = TmpKr
            RecCounter = RecCounter + 1               ''''' 33
            RecCounter = RecCounter + 1               ''''' 34
            RecCounter = RecCounter + 1               ''''' 35
            RecCounter = RecCounter + 1               ''''' 36

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.F(2) = TmpKr
            RecCounter = RecCounter + 1               ''''' 37
            RecCounter = RecCounter + 1               ''''' 38
            RecCounter = RecCounter + 1               ''''' 39
            RecCounter = RecCounter + 1               ''''' 40

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.F(3) = TmpKr
            RecCounter = RecCounter + 1               ''''' 41
            RecCounter = RecCounter + 1               ''''' 42
            RecCounter = RecCounter + 1               ''''' 43
            RecCounter = RecCounter + 1               ''''' 44

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.F(4) = TmpKr
            RecCounter = RecCounter + 1               ''''' 45
            RecCounter = RecCounter + 1               ''''' 46
            RecCounter = RecCounter + 1               ''''' 47
            RecCounter = RecCounter + 1               ''''' 48

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.F(5) = TmpKr
            RecCounter = RecCounter + 1             ''''' 49
            RecCounter = RecCounter + 1             ''''' 50
            RecCounter = RecCounter + 1             ''''' 51
            RecCounter = RecCounter + 1             ''''' 52

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.F(6) = TmpKr
            RecCounter = RecCounter + 1          ''''' 53
            RecCounter = RecCounter + 1          ''''' 54
            RecCounter = RecCounter + 1          ''''' 55
            RecCounter = RecCounter + 1          ''''' 56

            TmpKr = CUtils.Convertbytestofloat(DataPacket(RecCounter + 3), DataPacket(RecCounter + 2), DataPacket(RecCounter + 1), DataPacket(RecCounter), -1)
            stConfigTable.F(7) = TmpKr
            RecCounter = RecCounter + 1              ''''' 57
            RecCounter = RecCounter + 1              ''''' 58
            RecCounter = RecCounter + 1              ''''' 59
            RecCounter = RecCounter + 1              ''''' 60

            ' Offsets 256 and 257.
            stConfigTable.HEAT_stSum = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))
            RecCounter = RecCounter + 1              ''''' 61
            RecCounter = RecCounter + 1

            ' Offsets 258 and 259 are the last bytes read; the increments after it move the cursor
            ' to 260 without reading further.
            stConfigTable.HEAT_stWint = CUtils.ConvertBytesToUint16(DataPacket(RecCounter + 1), DataPacket(RecCounter))

            RecCounter = RecCounter + 1              ''''' 62
            RecCounter = RecCounter + 1              ''''' RESERVED 0x00
            ' Reached only when every read above succeeded.
            ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0004XX = True
        Catch ex As Exception
            ' MessageBox.Show is modal, so the function returns False only after the dialog is
            ' closed.
            MessageBox.Show(ex.Message)
            ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0004XX = False
        End Try
    End Function

    ''' <summary>
    ''' Shifts daDeviceTimestamp back by the whole days that ActualDate lies after RequestDate and
    ''' writes the result to ResynchDateAs. TimeSpan.Days truncates toward zero, so a gap of 2 days
    ''' 20 hours gives 2. A RequestDate later than ActualDate gives a negative count, which moves
    ''' the timestamp forward.
    ''' </summary>
    Public Shared Function GetRequestData(ByVal daDeviceTimestamp As Date, ByVal RequestDate As Date, ByVal ActualDate As Date, ByRef ResynchDateAs As Date) As Boolean
        Dim LastDay As Integer
        Try
            LastDay = ActualDate.Subtract(RequestDate).Days
            ' AddDays throws ArgumentOutOfRangeException when the result falls outside the
            ' DateTime range. The function then returns False and leaves ResynchDateAs as it was.
            ResynchDateAs = daDeviceTimestamp.AddDays(-LastDay)
            GetRequestData = True
        Catch ex As Exception
            GetRequestData = False
        End Try
    End Function

    ''' <summary>
    ''' Rescales a consumption value by Kq60 over preParaKq60, times either the Kc2 ratio or the Kc1
    ''' ratio. For example, Kq60 1.1, preParaKq60 1.0, Kc2 2.0, preParaKc2 1.6 and a consumption of
    ''' 800 give 1.1 x 1.25 x 800 = 1100.
    ''' </summary>
    Public Shared Function GetConsumptionCorrectionFromFactoryDefaultValues(
                            ByVal Kq60 As Double,
                            ByVal Kc2 As Double,
                            ByVal Kc1 As Double,
                            ByVal boCover As Boolean,
                            ByVal preParaKq60 As Double,
                            ByVal preParaKc2 As Double,
                            ByVal preParaKc1 As Double,
                            ByVal u16Consumption As UInt16) As UInt16
        Dim dConsumption As Double
        Try
            ' 0xFFFF is returned untouched and never scaled. Large results are clamped to the same
            ' value, so a returned 65535 can mean either an input of 65535 or an overflowing
            ' product.
            If u16Consumption = &HFFFF Then
                u16Consumption = &HFFFF
                GetConsumptionCorrectionFromFactoryDefaultValues = u16Consumption
                Exit Function
            End If
            ' Converting to Double makes the division and product below floating point, so nothing
            ' is truncated before the final rounding.
            dConsumption = CUInt(u16Consumption)
            ' Or evaluates all three conditions. The Kc1 ratio is used when either Kc2 factor is
            ' zero or boCover is True; otherwise the Kc2 ratio is used. With Kc2 at 0, Kc1 1.2,
            ' preParaKc1 1.0, equal Kq60 factors and 500, the result is 600.
            If Kc2 = 0 Or preParaKc2 = 0 Or boCover Then
                ' The product is clamped to 0xFFFF below. The final Convert.ToUInt16 rounds half to
                ' even, so 1080.5 gives 1080 and 1081.5 gives 1082. It throws OverflowException
                ' for a product below -0.5, or NaN. A zero previous factor makes the ratio
                ' infinity, which is clamped, or NaN. Negative and NaN cases end in the Catch.
                dConsumption = (Kq60 / preParaKq60 * (Kc1 / preParaKc1)) * dConsumption
            Else
                ' Reached only with both Kc2 factors non-zero and boCover False, so the Kc2
                ' divisor here is never zero.
                dConsumption = (Kq60 / preParaKq60 * (Kc2 / preParaKc2)) * dConsumption
            End If
            ' Compared against 65535, so a product of 70000 is stored as 65535 before conversion.
            If dConsumption > &HFFFF Then
                dConsumption = &HFFFF
            End If
            GetConsumptionCorrectionFromFactoryDefaultValues = Convert.ToUInt16(dConsumption)
        Catch ex As Exception
            ' The exception goes to the shared trace log before the fallback value is assigned.
            g_CTraceLog.TraceException(ex, False)
            ' On any exception the uncorrected consumption is returned. For example, a NaN ratio
            ' on 40000 gives 40000 back.
            GetConsumptionCorrectionFromFactoryDefaultValues = u16Consumption
        End Try
    End Function

End Class
