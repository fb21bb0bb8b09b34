Imports CSeCommons
Imports SEUTILS

Partial Public Class CDeviceJUST868
    Inherits CDevice868



    ''' <summary>
    ''' Builds the 138-byte configuration image for this layout and sets u16OffsetAddr to 106, the
    ''' table address where the image is written. Returns True once every field is placed. Any
    ''' exception is logged and gives False, and the buffer may then be only partly filled.
    ''' </summary>
    Private Function GetArrayFrom_CONFIGTABLE_F01T01M03_SW10Z101_A_FW0008XX(ByVal stConfigTable As t_JUST868_CONFIG_INFO, ByRef au8Buffer() As Byte, ByRef u16OffsetAddr As UInt16, ByVal stDeviceDescriptor As t_PRODUCT_DESCRIPTOR) As Boolean
        Dim objUtils As New CUtils
        Dim lClassInstIdx As Integer = 0
        Dim u16BaseCfgTableAddr As UInt16 = 106
        ' Used as the buffer length, not as an address. The fields below end exactly at offset
        ' 137, so adding a field means raising this value.
        Dim u16MaxBaseCfgTableAddr As UInt16 = 138
        Dim u8ByteA, u8ByteB, u8ByteC, u8ByteD As Byte
        Dim u32PackedByte As UInt32
        Dim au8PackedByte() As Byte

        Try

            Dim au8OneStringBuffer As Byte() = Nothing


            u16OffsetAddr = u16BaseCfgTableAddr


            ' The length becomes exactly 138, so a longer caller buffer is cut down. Every byte is
            ' then overwritten by the 0xFF preset, so any byte no field writes goes out as 0xFF.
            ReDim Preserve au8Buffer(u16MaxBaseCfgTableAddr - 1)

            'preset a default value on byte buffer 
            For lClassInstIdx = 0 To au8Buffer.Length - 1 Step 1
                au8Buffer(lClassInstIdx) = &HFF
            Next

            ' The preset loop reuses lClassInstIdx as its counter, so it must be reset to 0 before
            ' the fields are placed.
            lClassInstIdx = 0
            '[2 BYTE] 2 Index of current RTU
            objUtils.ConvertUint16ToBytes(stConfigTable.u16RTUidx, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx))
            lClassInstIdx += 1
            lClassInstIdx += 1
            '[20 BYTE] 20 ASCII char used to identify RTU 
            objUtils.ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, au8OneStringBuffer, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            ' RTU_IDENT fills offsets 2 to 21. The index that CopyByteBuffer returns is taken as
            ' the start of the next field.
            lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8OneStringBuffer, 0)
            '[20 BYTE] 20 ASCII char used to identify Utente 
            objUtils.ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, au8OneStringBuffer, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8OneStringBuffer, 0)
            '[6 BYTE] 6 ASCII char used to identify Installation Date 
            objUtils.ConvertOneStringToByteArray(stConfigTable.INST_DATE, au8OneStringBuffer, True, 6)
            lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, 6, au8OneStringBuffer, 0)
            '[4 BYTE] 4 ASCII char used to identify CODICE_INST 
            objUtils.ConvertOneStringToByteArray(stConfigTable.CODICE_INST, au8OneStringBuffer, True, 4)
            lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, 4, au8OneStringBuffer, 0)
            '[1 BYTE] 1 Enable/Disable tamper protection (0xFF no action)  (attiva o disattiva un buzzer sonoro sull Concentratore/Stima Remota) 
            If stConfigTable.boActivateTamperProtection = True Then au8Buffer(lClassInstIdx) = 1 Else au8Buffer(lClassInstIdx) = 255
            ' Offset 53 (2+20+20+6+4+1) gets 255 here but is overwritten later by a schedule byte.
            ' If any field before it changes size, the fixed index used there must move too.
            lClassInstIdx += 1
            '[1 BYTE]  5 (0xFF) RFU (no action)
            au8Buffer(lClassInstIdx) = 255
            lClassInstIdx += 1
            '[4 BYTE]  6 ASCII password of the building to compose network
            If stConfigTable.boWriteBuildingPassword Then
                objUtils.ConvertOneStringToByteArray(stConfigTable.au8BuildingPassword, au8OneStringBuffer, True, 4)
                lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, 4, au8OneStringBuffer, 0)
            Else
                au8Buffer(lClassInstIdx) = 255 : lClassInstIdx += 1
                au8Buffer(lClassInstIdx) = 255 : lClassInstIdx += 1
                au8Buffer(lClassInstIdx) = 255 : lClassInstIdx += 1
                au8Buffer(lClassInstIdx) = 255 : lClassInstIdx += 1
            End If
            '[-]  7 Parametri Radio 1
            au8Buffer(lClassInstIdx) = stConfigTable.RADIO1_NA : lClassInstIdx += 1
            au8Buffer(lClassInstIdx) = stConfigTable.RADIO1_CH : lClassInstIdx += 1
            ' RADIO1_MY takes offsets 60 and 61. As with every multi-byte field here, the higher
            ' address is passed to the converter first.
            objUtils.ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1
            au8Buffer(lClassInstIdx) = stConfigTable.RADIO1_PWR : lClassInstIdx += 1
            '[1 BYTE]  8 (0xFF) RFU (no action)
            au8Buffer(lClassInstIdx) = 255
            lClassInstIdx += 1
            '[1 BYTE]  9 Emissivity
            au8Buffer(lClassInstIdx) = stConfigTable.ESE_M
            lClassInstIdx += 1
            '[1 BYTE] 10 Classe di emissivit ammesse
            au8Buffer(lClassInstIdx) = stConfigTable.ESE_G
            lClassInstIdx += 1
            '[4 BYTE] 11 Exponent
            objUtils.ConvertFloatToBytes(stConfigTable.EXP, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 12 Kqq60
            objUtils.ConvertFloatToBytes(stConfigTable.Kq60, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 13 Kc1
            objUtils.ConvertFloatToBytes(stConfigTable.Kc1, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 14 Kc2
            objUtils.ConvertFloatToBytes(stConfigTable.Kc2, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 15 Betac1
            objUtils.ConvertFloatToBytes(stConfigTable.Betac1, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 16 Betac2
            objUtils.ConvertFloatToBytes(stConfigTable.Betac2, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 17 Q01
            objUtils.ConvertFloatToBytes(stConfigTable.X0, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            'f1,..,f8
            objUtils.ConvertFloatToBytes(stConfigTable.F(0), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            ' F(0) to F(7) fill offsets 94 to 125, after seven 4-byte coefficients at 66 to 93. F
            ' needs at least eight elements, otherwise the access throws and the method returns
            ' False.
            objUtils.ConvertFloatToBytes(stConfigTable.F(1), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(2), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(3), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(4), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(5), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(6), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(7), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1

            'J7XXX e' nel pacchetto di inizializzazione all'interno del byte menzionato
            u8ByteA = stConfigTable.uAwakeningHH
            ' The schedule values are copied into locals so the firmware override below changes
            ' only what is packed, never stConfigTable.
            u8ByteB = stConfigTable.uSleepyHH
            u8ByteC = stConfigTable.uNumAwakeningDDs
            u8ByteD = stConfigTable.uSleepyDD

            ' With release 0.9.2, we add awakening mode for ONLY ONCE
            ' so in this version the However depends on the JUSTvib_control release
            ' Released also JUSTvib_control,revision 42, that disable the awakening related to HH,DD   
            ' Added in code to avoid issue versus detected bug on 0.9.1 release of JUST868
            ' evaluate the hour on which awakening ocurs for ONLY ONCE
            ' and insert in to byte buffer new values for HH and DD 
            Dim stVersion As New Version(stDeviceDescriptor.FW_Ver, stDeviceDescriptor.FW_Rev, stDeviceDescriptor.FW_Pacth)
            ' Version equality needs all three parts to match, so only firmware 0.9.2 gets the
            ' override. Firmware 0.9.1 or 0.9.3 sends the configured values.
            If stVersion = New Version(0, 9, 2) Then
                ' A day count of 3 becomes 27 and 54, and a day count of 5 becomes 7 in the third
                ' field. Any other count is sent as configured. Both replacements fit the 6-bit
                ' fields below.
                If stConfigTable.uNumAwakeningDDs = 3 Then
                    ' case R13 - Monthly reading from service depends: RTUs are awaking every 26 Days - the killing day is moved later
                    u8ByteC = 27 ' doing the killing on 27th day 
                    u8ByteD = 54 ' and going down for a month
                ElseIf stConfigTable.uNumAwakeningDDs = 5 Then
                    ' case 5D - RTUs awake every 5 days and stays awake for about 1 day at H01:00
                    u8ByteC = 7 ' keeping awake for about 1 more day 
                End If
            End If

            ' Four 6-bit fields are packed as A<<18 | B<<12 | C<<6 | D. Bits above the low six are
            ' dropped, so 70 is sent as 6. Example: A=1, B=2, C=3, D=4 gives 0x0420C4 (270532).
            ' The result never exceeds 0xFFFFFF.
            u32PackedByte = 0
            'Awakening passage
            u32PackedByte = u32PackedByte Or (u8ByteA And 63)
            u32PackedByte = u32PackedByte << 6
            'After Ack Hour Sleep
            u32PackedByte = u32PackedByte Or (u8ByteB And 63)
            u32PackedByte = u32PackedByte << 6
            'After Ack Day Sleep
            u32PackedByte = u32PackedByte Or (u8ByteC And 63)
            u32PackedByte = u32PackedByte << 6
            'Final Day Sleep
            u32PackedByte = u32PackedByte Or (u8ByteD And 63)

            'convert to byte array the u32 dword
            ReDim au8PackedByte(-1)
            ' The indexing below assumes the converter returns at least four bytes. A shorter
            ' array throws and the method returns False. Index 0 is never written in either
            ' layout.
            objUtils.ConvertUint32ToByteArray(u32PackedByte, au8PackedByte)


            '20/03/2023 - modifica di stConfigTable.applyHourRestrictionToDays (siccome è stata inserita
            'nuova opzione secondo cui la data viene applicata ESCLUSIVAMENTE nelle settimane passate nel campo "Settimane"; 
            'abbiamo deciso di utilizzare un bit del campo au8PackedByte(1), per gestire la nuova opzione evitando di modificare
            '(in maniera considerevole) la struttura di t_JUST868_CONFIG_INFO
            'Infatti affinchè venga salvata sulla centralina, la modifica della struttura sarà necessaria la modifica di parecchie funzioni 
            'affinchè vengano organizzati i dati in maniera diversa)
            au8Buffer(53) = au8PackedByte(1) Or stConfigTable.applyHourRestrictionToDays
            ' Offset 53 above receives packed byte 1 merged with applyHourRestrictionToDays by OR,
            ' so the flag can set bits but never clear schedule bits. Bytes 3 and 2 follow here at
            ' 126 and 127, the reverse of the order used in the other layout.
            au8Buffer(lClassInstIdx) = au8PackedByte(3) : lClassInstIdx += 1
            au8Buffer(lClassInstIdx) = au8PackedByte(2) : lClassInstIdx += 1

            '[2 BYTE] 22     Maschera errori di quadratura
            ' en: invalid CBIT mask
            ' con questa maschera da thread possono essere filtrati su Master gli errori di quadratura non gravi
            objUtils.ConvertUint16ToBytes(stConfigTable.u16MaskInvalidCBIT, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 23 HEATER RELATED SUMMER/WINTER ; come PowerOn Txmod/Tx_Param, con ingg. differiti se riscontro variazione con quelli correntemente su RAM
            objUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stSum, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1
            ' The mask step above advances four bytes for a two-byte value. Offsets 130 and 131
            ' therefore keep 0xFF, and HEAT_stSum sits at 132-133. This line writes 134-135.
            objUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stWint, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1
            ' boUserConfig ends at offset 137, the last byte of the 138-byte buffer.
            objUtils.ConvertUint16ToBytes(stConfigTable.boUserConfig, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1
            'Conversione della Classe t_JUST868_CONFIG_INFO --> array di Bytes   o ALLINEARE PROTOCOLLO FIRMWARE
            Return True
        Catch ex As Exception
            ' Out-of-range indexes and conversion failures end here. The caller gets False while
            ' u16OffsetAddr already holds 106.
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Builds the 148-byte image for this layout, also based at table address 106. Offsets 0 to 125
    ''' match the other layout except offset 53. The PRFPS30 burst settings and the schedule are
    ''' placed after the heater fields.
    ''' </summary>
    Private Function GetArrayFrom_CONFIGTABLE_F01T01M07_SW132A_FW0001XX(ByVal stConfigTable As t_JUST868_CONFIG_INFO, ByRef au8Buffer() As Byte, ByRef u16OffsetAddr As UInt16, ByVal stDeviceDescriptor As t_PRODUCT_DESCRIPTOR) As Boolean
        Dim objUtils As New CUtils
        Dim lClassInstIdx As Integer = 0
        Dim u16BaseCfgTableAddr As UInt16 = 106
        Dim u16MaxBaseCfgTableAddr As UInt16 = 144

        ' 144 plus 4 gives 148 bytes. The last field written is offset 146, and offset 147 keeps
        ' the 0xFF preset.
        u16MaxBaseCfgTableAddr += 4 'aggiungiamo 4 bytes [0x11E e 3 dopo quelli di PRFPS30]. (Quei bytes vengono inseririti all'inizio della coda di trasmissione)

        Dim u8ByteA, u8ByteB, u8ByteC, u8ByteD As Byte
        Dim u32PackedByte As UInt32
        Dim au8PackedByte() As Byte

        Try

            Dim au8OneStringBuffer As Byte() = Nothing


            u16OffsetAddr = u16BaseCfgTableAddr


            ' The length becomes exactly 148, and the preset loop then overwrites all content with
            ' 0xFF.
            ReDim Preserve au8Buffer(u16MaxBaseCfgTableAddr - 1)

            'preset a default value on byte buffer 
            For lClassInstIdx = 0 To au8Buffer.Length - 1 Step 1
                au8Buffer(lClassInstIdx) = &HFF
            Next

            ' The preset loop reuses lClassInstIdx as its counter, so it must be reset to 0 here.
            lClassInstIdx = 0
            '[2 BYTE] 2 Index of current RTU
            objUtils.ConvertUint16ToBytes(stConfigTable.u16RTUidx, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx))
            lClassInstIdx += 1
            lClassInstIdx += 1
            '[20 BYTE] 20 ASCII char used to identify RTU 
            objUtils.ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, au8OneStringBuffer, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8OneStringBuffer, 0)
            '[20 BYTE] 20 ASCII char used to identify Utente 
            objUtils.ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, au8OneStringBuffer, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)

            lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8OneStringBuffer, 0)
            '[6 BYTE] 6 ASCII char used to identify Installation Date 
            objUtils.ConvertOneStringToByteArray(stConfigTable.INST_DATE, au8OneStringBuffer, True, 6)
            lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, 6, au8OneStringBuffer, 0)
            '[4 BYTE] 4 ASCII char used to identify CODICE_INST 
            objUtils.ConvertOneStringToByteArray(stConfigTable.CODICE_INST, au8OneStringBuffer, True, 4)
            lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, 4, au8OneStringBuffer, 0)
            '[1 BYTE] 1 Enable/Disable tamper protection (0xFF no action)  (attiva o disattiva un buzzer sonoro sull Concentratore/Stima Remota) 
            If stConfigTable.boActivateTamperProtection = True Then au8Buffer(lClassInstIdx) = 1 Else au8Buffer(lClassInstIdx) = 255
            ' Offset 52. In this layout offset 53 stays 1, because the schedule goes at the end of
            ' the buffer instead of reusing 53.
            lClassInstIdx += 1
            '[1 BYTE]  5 RFU
            au8Buffer(lClassInstIdx) = 1
            lClassInstIdx += 1
            '[4 BYTE]  6 ASCII password of the building to compose network
            If stConfigTable.boWriteBuildingPassword Then
                objUtils.ConvertOneStringToByteArray(stConfigTable.au8BuildingPassword, au8OneStringBuffer, True, 4)
                lClassInstIdx = CopyByteBuffer(au8Buffer, lClassInstIdx, 4, au8OneStringBuffer, 0)
            Else
                au8Buffer(lClassInstIdx) = 255 : lClassInstIdx += 1
                au8Buffer(lClassInstIdx) = 255 : lClassInstIdx += 1
                au8Buffer(lClassInstIdx) = 255 : lClassInstIdx += 1
                au8Buffer(lClassInstIdx) = 255 : lClassInstIdx += 1
            End If
            '[-]  7 Parametri Radio 1
            au8Buffer(lClassInstIdx) = stConfigTable.RADIO1_NA : lClassInstIdx += 1
            au8Buffer(lClassInstIdx) = stConfigTable.RADIO1_CH : lClassInstIdx += 1
            objUtils.ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1
            au8Buffer(lClassInstIdx) = stConfigTable.RADIO1_PWR : lClassInstIdx += 1
            '[1 BYTE]  8 (0xFF) RFU (no action)
            au8Buffer(lClassInstIdx) = 255
            lClassInstIdx += 1
            '[1 BYTE]  9 Emissivity
            au8Buffer(lClassInstIdx) = stConfigTable.ESE_M
            lClassInstIdx += 1
            '[1 BYTE] 10 Classe di emissivit ammesse
            au8Buffer(lClassInstIdx) = stConfigTable.ESE_G
            lClassInstIdx += 1
            '[4 BYTE] 11 Exponent
            objUtils.ConvertFloatToBytes(stConfigTable.EXP, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 12 Kqq60
            objUtils.ConvertFloatToBytes(stConfigTable.Kq60, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 13 Kc1
            objUtils.ConvertFloatToBytes(stConfigTable.Kc1, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 14 Kc2
            objUtils.ConvertFloatToBytes(stConfigTable.Kc2, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 15 Betac1
            objUtils.ConvertFloatToBytes(stConfigTable.Betac1, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 16 Betac2
            objUtils.ConvertFloatToBytes(stConfigTable.Betac2, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            '[4 BYTE] 17 Q01
            objUtils.ConvertFloatToBytes(stConfigTable.X0, au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            'f1,..,f8
            objUtils.ConvertFloatToBytes(stConfigTable.F(0), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(1), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(2), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(3), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(4), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(5), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(6), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1
            objUtils.ConvertFloatToBytes(stConfigTable.F(7), au8Buffer(lClassInstIdx + 3), au8Buffer(lClassInstIdx + 2), au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1

            '[1 BYTE] 0x11A [1] RFU
            au8Buffer(lClassInstIdx) = 1 : lClassInstIdx += 1

            '[1 BYTE] 0x11B [1] RFU
            au8Buffer(lClassInstIdx) = 1 : lClassInstIdx += 1


            '[2 BYTE] 0x11C     Maschera errori di quadratura
            ' en: invalid CBIT mask
            ' con questa maschera da thread possono essere filtrati su Master gli errori di quadratura non gravi
            objUtils.ConvertUint16ToBytes(stConfigTable.u16MaskInvalidCBIT, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1 : lClassInstIdx += 1

            '[4 BYTE] 0x11E HEATER RELATED SUMMER/WINTER ; come PowerOn Txmod/Tx_Param, con ingg. differiti se riscontro variazione con quelli correntemente su RAM
            objUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stSum, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1
            ' As in the other layout, the mask advances four bytes, leaving 130 and 131 at 0xFF.
            ' HEAT_stSum is at 132-133, and this line writes 134-135.
            objUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stWint, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1
            ' Offsets 136-137. The PRFPS30 fields then take 138 (work mode), 139-140 (burst
            ' delay), 141 and 142.
            objUtils.ConvertUint16ToBytes(stConfigTable.boUserConfig, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1


            '[1 BYTE] x[0x122] u8PRFPS30WorkMode

            au8Buffer(lClassInstIdx) = CByte(stConfigTable.u8PRFPS30WorkMode) : lClassInstIdx += 1


            '[2 BYTE] x[0x123] u16PRFPS30BurstSecDelay
            objUtils.ConvertUint16ToBytes(stConfigTable.u16PRFPS30BurstSecDelay, au8Buffer(lClassInstIdx + 1), au8Buffer(lClassInstIdx)) : lClassInstIdx += 1 : lClassInstIdx += 1

            '[1 BYTE] x[0x125] u8PRFPS30TxEachBurst
            au8Buffer(lClassInstIdx) = stConfigTable.u8PRFPS30TxEachBurst : lClassInstIdx += 1

            '[1 BYTE] x[0x126] u8PRFPS30TxSecDelay
            au8Buffer(lClassInstIdx) = stConfigTable.u8PRFPS30TxSecDelay

            'J7XXX e' nel pacchetto di inizializzazione all'interno del byte menzionato
            u8ByteA = stConfigTable.uAwakeningHH
            ' The values are copied into locals so the override changes only the packed value, not
            ' stConfigTable.
            u8ByteB = stConfigTable.uSleepyHH
            u8ByteC = stConfigTable.uNumAwakeningDDs
            u8ByteD = stConfigTable.uSleepyDD


            ' With release 0.9.2, we add awakening mode for ONLY ONCE
            ' so in this version the However depends on the JUSTvib_control release
            ' Released also JUSTvib_control,revision 42, that disable the awakening related to HH,DD   
            ' Added in code to avoid issue versus detected bug on 0.9.1 release of JUST868
            ' evaluate the hour on which awakening ocurs for ONLY ONCE
            ' and insert in to byte buffer new values for HH and DD 
            Dim stVersion As New Version(stDeviceDescriptor.FW_Ver, stDeviceDescriptor.FW_Rev, stDeviceDescriptor.FW_Pacth)
            ' Only an exact match with firmware 0.1.3 gets the override. Here only the 3-day case
            ' is remapped, to 27 and 54; there is no 5-day case.
            If stVersion = New Version(0, 1, 3) Then
                If stConfigTable.uNumAwakeningDDs = 3 Then
                    ' case R13 - Monthly reading from service depends: RTUs are awaking every 26 Days - the killing day is moved later
                    u8ByteC = 27 ' doing the killing on 27th day 
                    u8ByteD = 54 ' and going down for a month
                End If
            End If

            ' Same packing as the other layout: A<<18 | B<<12 | C<<6 | D, with each field cut to 6
            ' bits.
            u32PackedByte = 0
            'Awakening passage
            u32PackedByte = u32PackedByte Or (u8ByteA And 63)
            u32PackedByte = u32PackedByte << 6
            'After Ack Hour Sleep
            u32PackedByte = u32PackedByte Or (u8ByteB And 63)
            u32PackedByte = u32PackedByte << 6
            'After Ack Day Sleep
            u32PackedByte = u32PackedByte Or (u8ByteC And 63)
            u32PackedByte = u32PackedByte << 6
            'Final Day Sleep
            u32PackedByte = u32PackedByte Or (u8ByteD And 63)

            'convert to byte array the u32 dword
            ReDim au8PackedByte(-1)
            objUtils.ConvertUint32ToByteArray(u32PackedByte, au8PackedByte)

            ' The TxSecDelay write at 142 does not advance the index. This step does, so the
            ' schedule starts at 143.
            lClassInstIdx += 1

            '20/03/2023 - modifica di stConfigTable.applyHourRestrictionToDays (siccome è stata inserita
            'nuova opzione secondo cui la data viene applicata ESCLUSIVAMENTE nelle settimane passate nel campo "Settimane"; 
            'abbiamo deciso di utilizzare un bit del campo au8PackedByte(1), per gestire la nuova opzione evitando di modificare
            '(in maniera considerevole) la struttura di t_JUST868_CONFIG_INFO
            'Infatti affinchè venga salvata sulla centralina, la modifica della struttura sarà necessaria la modifica di parecchie funzioni 
            'affinchè vengano organizzati i dati in maniera diversa)
            au8Buffer(lClassInstIdx) = au8PackedByte(1) Or stConfigTable.applyHourRestrictionToDays : lClassInstIdx += 1
            ' Offset 144. Offset 143 above holds packed byte 1 ORed with
            ' applyHourRestrictionToDays, so the flag can only set bits. Here the bytes go out as
            ' 1, 2, 3 in ascending addresses, unlike the 3-then-2 order of the other layout.
            au8Buffer(lClassInstIdx) = au8PackedByte(2) : lClassInstIdx += 1
            ' Offset 145. The RFU 255 that follows lands at 146 without advancing the index.
            au8Buffer(lClassInstIdx) = au8PackedByte(3) : lClassInstIdx += 1
            '[1 BYTE] RFU(0xFF)
            au8Buffer(lClassInstIdx) = 255

            'Conversione della Classe t_JUST868_CONFIG_INFO --> array di Bytes   o ALLINEARE PROTOCOLLO FIRMWARE
            Return True
        Catch ex As Exception
            ' Any failure while filling the buffer ends here and returns False, with u16OffsetAddr
            ' already set to 106.
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try


    End Function

End Class
