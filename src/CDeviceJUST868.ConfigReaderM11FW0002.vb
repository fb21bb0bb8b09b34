' Decodes a fixed-layout configuration packet from a JUST868 device into a t_JUST868_CONFIG_INFO
' structure. One byte cursor walks from offset 0 to 272. It fills the nested factory table first
' and then the top-level fields. The order of the assignments is therefore the wire order, and
' moving or resizing any field shifts every later offset. Text fields are fixed-width characters
' with zero bytes turned into spaces, and multi-byte numbers are rebuilt by the shared conversion
' helpers. Option Strict Off lets the helper results and IIf's Object result be narrowed
' implicitly into the table fields.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports CSeCommons.MySerialPort
Imports CSeCommons.ComPort
Imports SEUTILS.CUtils
Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868


    ''' <summary>
    ''' Returns True once all 273 bytes (offsets 0 through 272) are decoded into stConfigTable,
    ''' which is passed ByRef and changed in place. On any exception it returns False, and the
    ''' fields written before the failure stay in the table, so callers should check the result
    ''' before using it. Index 0 of DataPacket must be the first RTU_SN byte.
    ''' </summary>
    Private Function ConvertByteArray_TO_CONFIGTABLE_F01T01M11_SW132A_FW0002XX(ByVal DataPacket() As Byte, ByRef stConfigTable As t_JUST868_CONFIG_INFO) As Boolean
        Try
          
            ' Read cursor into DataPacket. Each field advances it by exactly its width and it is
            ' never moved back, so every offset depends on all earlier fields.
            Dim local_idx As Integer
            ' Holds one decoded character per pass of the text loops.
            Dim loc_c As String
            Dim j As Integer
          

            local_idx = 0
            ' Each text field is cleared before its append loop so that a reused table does not
            ' keep text from an earlier parse.
            stConfigTable.stFactoryTable.RTU_SN = ""
            ' RTU_SN is 8 characters at bytes 0-7.
            For j = 0 To 7
                '-- MANAGE INVISIBLE CHAR -----------------------------------------
                If DataPacket(local_idx) = 0 Then
                    ' A zero byte becomes a space so that unused tail bytes disappear in the Trim
                    ' below; zeros in the middle of the text stay as embedded spaces.
                    loc_c = " "
                Else
                    ' Chr maps bytes above 127 through the system ANSI code page, so those
                    ' characters depend on the machine's locale.
                    loc_c = Chr(DataPacket(local_idx))
                End If

                stConfigTable.stFactoryTable.RTU_SN = stConfigTable.stFactoryTable.RTU_SN & loc_c
                local_idx = local_idx + 1
            Next
            ' Trim removes only leading and trailing spaces, e.g. bytes 'A','B',0,0,0,0,0,0 give
            ' "AB".
            stConfigTable.stFactoryTable.RTU_SN = Trim(stConfigTable.stFactoryTable.RTU_SN)

            ' Bytes 8 and 9 are stepped over without being stored, so the first offset field
            ' starts at byte 10.
            local_idx = local_idx + 1  'start  -------------------
            local_idx = local_idx + 1  'stop  --------------------
            ' Signed 16-bit value from bytes 10-11. The byte at the higher offset goes in as the
            ' first argument, the order used by every 16-bit read here except
            ' u16WMBUSactMonthsOfYear.
            stConfigTable.stFactoryTable.u16TradOffset = ConvertBytesToInt16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1  'info  --------------------
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.u16TambOffset = ConvertBytesToInt16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1  'info  --------------------
            local_idx = local_idx + 1  'info  --------------------
            ' Single-byte fields keep their raw value: NetAddr is byte 14 and PackLenght is byte
            ' 15.
            stConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(local_idx)
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(local_idx)
            local_idx = local_idx + 1  'info  --------------------
            ' Unsigned word at bytes 16-17.
            stConfigTable.stFactoryTable.MRFI_CfgMyAddr = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1  'info  --------------------
            local_idx = local_idx + 1  'info  --------------------
            ' RF, channel, PA power, carrier sense and sniffer flag are bytes 18 to 22, one byte
            ' each.
            stConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(local_idx)
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(local_idx)
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.MRFI_CfgPAPower = DataPacket(local_idx)
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(local_idx)
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(local_idx)
            ' These two increments move the cursor from 22 to 24 and skip byte 23, so WakeupType
            ' is read from bytes 24-25.
            local_idx = local_idx + 1  'info  --------------------
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.MRFI_CfgWakeupType = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1  'info  --------------------
            local_idx = local_idx + 1  'info  --------------------
            ' Factory radio block: NA at 26, CH at 27, MY at 28-29, PWR at 30.
            stConfigTable.stFactoryTable.RADIO1_NA = DataPacket(local_idx)
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.RADIO1_CH = DataPacket(local_idx)
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1  'info  --------------------
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.RADIO1_PWR = DataPacket(local_idx)
            ' Byte 31 is skipped here, so ESE_M lands at 32 and ESE_G at 33.
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            stConfigTable.stFactoryTable.ESE_M = DataPacket(local_idx)
            local_idx = local_idx + 1  'info  --------------------
            stConfigTable.stFactoryTable.ESE_G = DataPacket(local_idx)
            local_idx = local_idx + 1  'info ---------------------
            ' Four-byte float from bytes 34-37, again passed highest offset first. The trailing -1
            ' is passed unchanged to every float read in this method.
            Dim f_tmp As Single = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.EXP = f_tmp
            ' Each float is followed by four single increments. Kq60 then reads 38-41, Kc1 42-45,
            ' Kc2 46-49, Betac1 50-53, Betac2 54-57 and X0 58-61.
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.Kq60 = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.Kc1 = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.Kc2 = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.Betac1 = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.Betac2 = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.X0 = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            ' ReDim Preserve gives F indices 0-7 before the writes below. An array left from an
            ' earlier parse is resized, and a Nothing array is created. F(0) comes from bytes
            ' 62-65 and F(7) from bytes 90-93.
            ReDim Preserve stConfigTable.stFactoryTable.F(7)
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.F(0) = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.F(1) = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.F(2) = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.F(3) = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.F(4) = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.F(5) = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.F(6) = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.stFactoryTable.F(7) = f_tmp
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            local_idx = local_idx + 1  'info ---------------------
            ' The correction list is replaced with a new empty list, discarding entries left from
            ' an earlier call.
            stConfigTable.stFactoryTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)
            Dim u_tmp As UInt16 = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            ' MaskInvalidCBIT is read from bytes 96-97, two bytes after the end of the F block at
            ' 93.
            stConfigTable.stFactoryTable.u16MaskInvalidCBIT = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            u_tmp = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            ' HEAT_stSum is at 100-101 and HEAT_stWint at 102-103.
            stConfigTable.stFactoryTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            stConfigTable.stFactoryTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            ' boUserConfig comes from bytes 104-105. The unsigned word is converted implicitly to
            ' the field's declared type under Option Strict Off.
            stConfigTable.stFactoryTable.boUserConfig = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1


            ' The factory table ends at offset 105. The top-level fields start with u16RTUidx at
            ' bytes 106-107.
            stConfigTable.u16RTUidx = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            stConfigTable.RTU_IDENT = ""
            ' RTU_IDENT is 20 characters at bytes 108-127, decoded the same way as RTU_SN.
            For j = 0 To 19
                '-- MANAGE INVISIBLE CHAR -----------------------------------------
                If DataPacket(local_idx) = 0 Then
                    loc_c = " "
                Else
                    loc_c = Chr(DataPacket(local_idx))
                End If

                stConfigTable.RTU_IDENT = stConfigTable.RTU_IDENT & loc_c
                local_idx = local_idx + 1
            Next
            stConfigTable.RTU_IDENT = Trim(stConfigTable.RTU_IDENT)
            stConfigTable.RTU_UTEN = ""
            ' RTU_UTEN is the next 20 characters, bytes 128-147.
            For j = 0 To 19
                '-- MANAGE INVISIBLE CHAR -----------------------------------------
                If DataPacket(local_idx) = 0 Then
                    loc_c = " "
                Else
                    loc_c = Chr(DataPacket(local_idx))
                End If

                stConfigTable.RTU_UTEN = stConfigTable.RTU_UTEN & loc_c
                local_idx = local_idx + 1
            Next
            stConfigTable.RTU_UTEN = Trim(stConfigTable.RTU_UTEN)
            stConfigTable.INST_DATE = ""
            ' INST_DATE is 6 characters at bytes 148-153. It is kept as text and not parsed into a
            ' date.
            For j = 0 To 5
                '-- MANAGE INVISIBLE CHAR -----------------------------------------
                If DataPacket(local_idx) = 0 Then
                    loc_c = " "
                Else
                    loc_c = Chr(DataPacket(local_idx))
                End If

                stConfigTable.INST_DATE = stConfigTable.INST_DATE & loc_c
                local_idx = local_idx + 1
            Next
            stConfigTable.INST_DATE = Trim(stConfigTable.INST_DATE)
            stConfigTable.CODICE_INST = ""
            ' CODICE_INST is 4 characters at bytes 154-157.
            For j = 0 To 3
                '-- MANAGE INVISIBLE CHAR -----------------------------------------
                If DataPacket(local_idx) = 0 Then
                    loc_c = " "
                Else
                    loc_c = Chr(DataPacket(local_idx))
                End If

                stConfigTable.CODICE_INST = stConfigTable.CODICE_INST & loc_c
                local_idx = local_idx + 1
            Next
            stConfigTable.CODICE_INST = Trim(stConfigTable.CODICE_INST)
            Dim u8Tmp As Byte
            ' Byte 158 holds the tamper flag. Only the value 1 turns protection on; 0, 255 or any
            ' other value leaves it False.
            u8Tmp = DataPacket(local_idx)
            local_idx = local_idx + 1
            If u8Tmp = 1 Then
                stConfigTable.boActivateTamperProtection = True
            Else
                stConfigTable.boActivateTamperProtection = False
            End If
            ' Byte 159 is skipped, so the password starts at 160.
            local_idx = local_idx + 1
            stConfigTable.au8BuildingPassword = ""
            ' A password is assumed present until one of its bytes is 255.
            Dim passw_written As Boolean = True
            For j = 0 To 3
                '-- MANAGE INVISIBLE CHAR -----------------------------------------
                If DataPacket(local_idx) = 0 Then
                    loc_c = " "
                Else
                    loc_c = Chr(DataPacket(local_idx))
                End If
                ' A single 255 among the four bytes marks the password as not written. For
                ' example, bytes FF FF FF FF give boWriteBuildingPassword = False, while
                ' au8BuildingPassword is still built from those bytes.
                If DataPacket(local_idx) = 255 Then
                    passw_written = False
                End If
                stConfigTable.au8BuildingPassword = stConfigTable.au8BuildingPassword & loc_c
                local_idx = local_idx + 1
            Next
            stConfigTable.au8BuildingPassword = Trim(stConfigTable.au8BuildingPassword)
            stConfigTable.boWriteBuildingPassword = passw_written

            ' The top-level radio block mirrors the factory one: NA at 164, CH at 165, MY at
            ' 166-167, PWR at 168.
            stConfigTable.RADIO1_NA = DataPacket(local_idx)
            local_idx = local_idx + 1
            stConfigTable.RADIO1_CH = DataPacket(local_idx)
            local_idx = local_idx + 1
            stConfigTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            stConfigTable.RADIO1_PWR = DataPacket(local_idx)
            local_idx = local_idx + 1

            ' Skips byte 169, matching the one-byte gap after the factory RADIO1_PWR.
            local_idx = local_idx + 1
            ' ESE_M is byte 170 and ESE_G is byte 171.
            stConfigTable.ESE_M = DataPacket(local_idx)
            local_idx = local_idx + 1
            stConfigTable.ESE_G = DataPacket(local_idx)
            local_idx = local_idx + 1
            ' The float block repeats the factory layout shifted by 138 bytes. EXP is at 172-175
            ' (factory 34 + 138), and the following floats run through X0 at 196-199.
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.EXP = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.Kq60 = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.Kc1 = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.Kc2 = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.Betac1 = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.Betac2 = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.X0 = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            ' F again gets eight elements. F(0) is bytes 200-203 and F(7) is bytes 228-231.
            ReDim Preserve stConfigTable.F(7)
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.F(0) = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.F(1) = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.F(2) = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.F(3) = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.F(4) = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.F(5) = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.F(6) = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            f_tmp = ConvertBytesToFloat(DataPacket(local_idx + 3), DataPacket(local_idx + 2), DataPacket(local_idx + 1), DataPacket(local_idx), -1)
            stConfigTable.F(7) = f_tmp
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            ' As in the factory table, the list is reset to empty, dropping entries from an
            ' earlier parse.
            stConfigTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)
            u_tmp = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            ' The following words keep the factory spacing plus 138. MaskInvalidCBIT is at
            ' 234-235, HEAT_stSum at 238-239, HEAT_stWint at 240-241 and boUserConfig at 242-243.
            stConfigTable.u16MaskInvalidCBIT = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            u_tmp = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            stConfigTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            stConfigTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            stConfigTable.boUserConfig = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            ' PRFPS30 settings start at 244 with the work mode byte. The burst delay word follows
            ' at 245-246, immediately after a single byte with no gap. Transmissions per burst is
            ' at 247 and the transmit delay at 248.
            stConfigTable.u8PRFPS30WorkMode = DataPacket(local_idx)
            local_idx = local_idx + 1
            stConfigTable.u16PRFPS30BurstSecDelay = ConvertBytesToUint16(DataPacket(local_idx + 1), DataPacket(local_idx))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            stConfigTable.u8PRFPS30TxEachBurst = DataPacket(local_idx)
            local_idx = local_idx + 1
            stConfigTable.u8PRFPS30TxSecDelay = DataPacket(local_idx)
            local_idx = local_idx + 1

            ' The GIUSTO_100N2 block starts at 249 with the work mode, followed by the transmit
            ' delay at 250.
            stConfigTable.GIUSTO_100N2.u8WMBUSWorkMode = DataPacket(local_idx)
            local_idx = local_idx + 1
            stConfigTable.GIUSTO_100N2.u8WMBUSTxSecDelay = DataPacket(local_idx)
            local_idx = local_idx + 1
            ' Bytes 251-252 go in lower offset first, the reverse of the other 16-bit reads, so
            ' changing the argument order here changes the stored value. A negative signed result
            ' is clamped to 0, e.g. -5 is stored as 0 while 300 stays 300. IIf evaluates both
            ' branches, so the conversion runs twice.
            stConfigTable.GIUSTO_100N2.u16WMBUSactMonthsOfYear = IIf(ConvertBytesToInt16(DataPacket(local_idx), DataPacket(local_idx + 1)) < 0, 0, ConvertBytesToInt16(DataPacket(local_idx), DataPacket(local_idx + 1)))
            local_idx = local_idx + 1
            local_idx = local_idx + 1
            ' Start hour is at 253, end hour at 254, weeks of month at 255 and days of week at
            ' 256. All are stored as raw bytes with no range check.
            stConfigTable.GIUSTO_100N2.u8WMBUSstartHour = DataPacket(local_idx)
            local_idx = local_idx + 1
            stConfigTable.GIUSTO_100N2.u8WMBUSendHour = DataPacket(local_idx)
            local_idx = local_idx + 1
            stConfigTable.GIUSTO_100N2.u8WMBUSactWeeksOfMonth = DataPacket(local_idx)
            local_idx = local_idx + 1
            stConfigTable.GIUSTO_100N2.u8WMBUSactDaysOfWeek = DataPacket(local_idx)
            local_idx = local_idx + 1
            ' The 16-element literal sets the array length that drives the loop below. Every
            ' element is then overwritten with bytes 257-272, so the packet needs at least 273
            ' bytes.
            stConfigTable.GIUSTO_100N2.kau8_WMBUSAESKey = {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF}
            For j = 0 To stConfigTable.GIUSTO_100N2.kau8_WMBUSAESKey.Length - 1
                stConfigTable.GIUSTO_100N2.kau8_WMBUSAESKey(j) = DataPacket(local_idx)
                local_idx = local_idx + 1
            Next
            ' The cursor now stands at 273; any bytes beyond that are ignored.
            Return True
        Catch ex As Exception
            ' A packet shorter than 273 bytes raises IndexOutOfRangeException at the first missing
            ' offset. The message is shown in a modal box, and the fields already written remain
            ' in stConfigTable.
            MessageBox.Show(ex.Message)
            Return False
        End Try


    End Function

End Class
