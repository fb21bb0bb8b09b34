Imports System.IO.Ports
Imports System.Collections.Generic
Imports System.ComponentModel.TypeConverter
Imports CSeCommons.DRV_USB.CDevDRV_USB_UnionTech
Imports CSeCommons.DRV_USB.CDevDRV_USB
Imports SEUTILS.CUtils

Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868
    '--------------------------------------------------
    '--------------------------------------------------
    Public Function ConvertByteArray_TO_CONFIGTABLE_F01T01M03_SW10Z101_A_FW0008XX(ByVal DataPacket() As Byte, ByRef stConfigTable As t_JUST868_CONFIG_INFO) As Boolean
        ' Reads a fixed layout of 244 bytes into stConfigTable. Returns True when every field is
        ' read. Any exception, such as a packet shorter than 244 bytes or a packet that is
        ' Nothing, shows its message in a message box and returns False. Fields assigned before
        ' the failure stay in stConfigTable because it is passed ByRef, so a False result can
        ' leave a partly updated table.
        Try
            ' l is declared inside the Try block, so the Catch cannot see how far parsing got. The
            ' message box shows only the exception text, with no offset.
            Dim l As Integer
            Dim i As Integer
            ' dummy holds exactly one character per loop pass, either a space or the character for
            ' the current byte. Each text field therefore builds a string as long as its byte
            ' count before Trim.
            Dim dummy As String
            ' d1 is a scratch Single that holds each float from ConvertBytesToFloat before it is
            ' copied into its field. Its value after the method ends has no meaning.
            Dim d1 As Single
            ' l is the running byte offset. Every field position depends on all the increments
            ' above it, so adding or removing a single l = l + 1 shifts every later field.
            l = 0

            '-----------------------------------------------------
            '-----------------------------------------------------
            stConfigTable.stFactoryTable.RTU_SN = ""
            ' RTU_SN covers offsets 0-7, and the loop leaves l at 8. The last byte of the loop is
            ' checked before any later field is read.
            For i = 0 To 7
                ' Zero bytes become spaces so the Trim below drops zero padding at either end.
                ' Zeros inside the text remain as spaces: bytes "AB",0,"C",0,0,0,0 give "AB C".
                ' Chr maps bytes above 127 through the system ANSI code page.
                If (DataPacket(l) = &H0) Then dummy = " " Else dummy = Chr(DataPacket(l))
                ' One character is appended per byte, so before the Trim the string is always
                ' exactly 8 characters long.
                stConfigTable.stFactoryTable.RTU_SN = stConfigTable.stFactoryTable.RTU_SN & dummy
                l = l + 1
            Next
            ' Trim strips only leading and trailing spaces. An all-zero field becomes eight spaces
            ' and then an empty string, and a field with no zero bytes keeps all 8 characters.
            stConfigTable.stFactoryTable.RTU_SN = Trim(stConfigTable.stFactoryTable.RTU_SN)
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            l = l + 1
            ' Together with the increment above, this moves l from 8 to 10, so bytes 8 and 9 are
            ' never read.
            l = l + 1
            ' Multi-byte values pass the byte at the higher address first, here bytes 11 then 10.
            ' This field uses the Int16 conversion, unlike the UInt16 fields below.
            stConfigTable.stFactoryTable.u16TradOffset = ConvertBytesToInt16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            ' u16TambOffset is read from offsets 12-13 with the same Int16 conversion as
            ' u16TradOffset, so l must be 12 here.
            stConfigTable.stFactoryTable.u16TambOffset = ConvertBytesToInt16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            ' Single-byte fields are copied as they are, with no conversion. NetAddr is byte 14
            ' and PackLenght is byte 15.
            stConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(l)
            l = l + 1
            stConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(l)
            l = l + 1
            ' MRFI_CfgMyAddr takes offsets 16-17 through the UInt16 conversion, so the two
            ' increments after it bring l to 18.
            stConfigTable.stFactoryTable.MRFI_CfgMyAddr = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            ' Bytes 18 through 22 are five one-byte radio settings read in a row: CfgRF, CfgCh,
            ' CfgPAPower, CfgCarrSense and IsSniffer.
            stConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(l)
            l = l + 1
            stConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(l)
            l = l + 1
            stConfigTable.stFactoryTable.MRFI_CfgPAPower = DataPacket(l)
            l = l + 1
            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(l)
            l = l + 1
            stConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(l)
            l = l + 1
            ' Byte 23 is skipped, so WakeupType is read from 24-25.
            l = l + 1
            stConfigTable.stFactoryTable.MRFI_CfgWakeupType = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            ' After WakeupType, l is 26. The factory copy of the radio and metering block starts
            ' here and runs to boUserConfig at 104-105.
            l = l + 1
            ' RADIO1_NA is byte 26, RADIO1_CH is 27, RADIO1_MY is 28-29 and RADIO1_PWR is 30.
            stConfigTable.stFactoryTable.RADIO1_NA = DataPacket(l)
            l = l + 1
            stConfigTable.stFactoryTable.RADIO1_CH = DataPacket(l)
            l = l + 1
            stConfigTable.stFactoryTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            stConfigTable.stFactoryTable.RADIO1_PWR = DataPacket(l)
            l = l + 1
            ' Byte 31 is skipped, so ESE_M is at 32 and EXP starts at 34.
            l = l + 1
            stConfigTable.stFactoryTable.ESE_M = DataPacket(l)
            l = l + 1
            stConfigTable.stFactoryTable.ESE_G = DataPacket(l)
            l = l + 1
            ' Each float takes four bytes, passed highest address first. EXP is 34-37 and Kq60 is
            ' 38-41, continuing in steps of four up to X0 at 58-61.
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.EXP = d1
            ' The four increments move l by the width of the float just read, from 34 to 38 for
            ' EXP. Missing one would read every later float one byte off.
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.Kq60 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.Kc1 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.Kc2 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.Betac1 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.Betac2 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.X0 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            'resize the array
            ReDim Preserve stConfigTable.stFactoryTable.F(7)
            ' The ReDim Preserve above leaves F with indices 0 to 7. It keeps any values already
            ' in those slots, drops elements past index 7, and creates the array when F was
            ' Nothing, so the assignments below cannot go out of range.
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            ' F(0) is read from offsets 62-65. Each later element sits four bytes further on, so
            ' F(7) comes from 90-93.
            stConfigTable.stFactoryTable.F(0) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.F(1) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.F(2) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.F(3) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.F(4) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.F(5) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.F(6) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.stFactoryTable.F(7) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            ' After the last F element, l is 94.
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.stFactoryTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)
            ' The New List above replaces any entries the table held, and this method adds none to
            ' it. u16DummyLen is a local only, so the value at 94-95 is read but not stored in the
            ' table.
            Dim u16DummyLen As UInt16
            u16DummyLen = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            ' l is 96 here, where u16MaskInvalidCBIT is read from 96-97.
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.stFactoryTable.u16MaskInvalidCBIT = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            ' The next two bytes, 98-99, go into the local u16DummyLen again, so they are not kept
            ' in the table.
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            u16DummyLen = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            ' l is 100 here. HEAT_stSum comes from 100-101 and HEAT_stWint from 102-103.
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.stFactoryTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.stFactoryTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.stFactoryTable.boUserConfig = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            ' boUserConfig was read from 104-105. u16RTUidx comes next at 106-107 and is stored on
            ' stConfigTable itself, not on stFactoryTable. The second block below has no field
            ' read at this position.
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.u16RTUidx = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            '-----------------------------------------------------
            '-----------------------------------------------------
            stConfigTable.RTU_IDENT = ""
            ' RTU_IDENT is 108-127, RTU_UTEN 128-147, INST_DATE 148-153 and CODICE_INST 154-157.
            ' Each is fixed width regardless of where its text ends.
            For i = 0 To 19
                ' This is the same zero-to-space mapping as RTU_SN, over 20 bytes, so the string
                ' before the Trim is 20 characters long.
                If (DataPacket(l) = &H0) Then dummy = " " Else dummy = Chr(DataPacket(l))
                stConfigTable.RTU_IDENT = stConfigTable.RTU_IDENT & dummy
                l = l + 1
            Next
            ' An RTU_IDENT made entirely of zero bytes becomes an empty string.
            stConfigTable.RTU_IDENT = Trim(stConfigTable.RTU_IDENT)
            '-----------------------------------------------------
            '-----------------------------------------------------
            stConfigTable.RTU_UTEN = ""
            ' RTU_UTEN starts where RTU_IDENT ended, so l must be 128 on entry. The loop leaves it
            ' at 148.
            For i = 0 To 19
                If (DataPacket(l) = &H0) Then dummy = " " Else dummy = Chr(DataPacket(l))
                stConfigTable.RTU_UTEN = stConfigTable.RTU_UTEN & dummy
                l = l + 1
            Next
            stConfigTable.RTU_UTEN = Trim(stConfigTable.RTU_UTEN)
            '-----------------------------------------------------
            '-----------------------------------------------------
            stConfigTable.INST_DATE = ""
            ' INST_DATE is kept as trimmed text and never parsed as a date, so any byte values go
            ' through without error.
            For i = 0 To 5
                If (DataPacket(l) = &H0) Then dummy = " " Else dummy = Chr(DataPacket(l))
                stConfigTable.INST_DATE = stConfigTable.INST_DATE & dummy
                l = l + 1
            Next
            stConfigTable.INST_DATE = Trim(stConfigTable.INST_DATE)
            '-----------------------------------------------------
            '-----------------------------------------------------
            stConfigTable.CODICE_INST = ""
            ' CODICE_INST is the last text field. After the loop, l is 158, the position of the
            ' tamper byte.
            For i = 0 To 3
                If (DataPacket(l) = &H0) Then dummy = " " Else dummy = Chr(DataPacket(l))
                stConfigTable.CODICE_INST = stConfigTable.CODICE_INST & dummy
                l = l + 1
            Next
            stConfigTable.CODICE_INST = Trim(stConfigTable.CODICE_INST)
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            Dim u8Dummy As Byte = DataPacket(l)
            ' The tamper byte is at 158, so this leaves l at 159.
            l = l + 1
            ' Only a value of exactly 1 sets tamper protection. A value of 0, 0xFF or anything
            ' else clears it.
            If (u8Dummy = 1) Then
                stConfigTable.boActivateTamperProtection = True
            Else
                stConfigTable.boActivateTamperProtection = False
            End If
            ' Byte 159 is skipped, so the password starts at 160.
            l = l + 1
            '-----------------------------------------------------
            '-----------------------------------------------------
            stConfigTable.au8BuildingPassword = ""
            ' bwbp starts True and can only turn False inside the loop. For example, password
            ' bytes 0,0,0,0 give an empty au8BuildingPassword with the write flag True.
            Dim bwbp As Boolean = True
            ' The four password bytes are offsets 160-163, and the loop leaves l at 164.
            For i = 0 To 3
                If (DataPacket(l) = &H0) Then dummy = " " Else dummy = Chr(DataPacket(l))
                ' Any 0xFF among the four password bytes clears boWriteBuildingPassword, though
                ' that byte is still appended as a character. Zero bytes only become spaces and do
                ' not affect the flag.
                If (DataPacket(l) = &HFF) Then bwbp = False
                stConfigTable.au8BuildingPassword = stConfigTable.au8BuildingPassword & dummy
                l = l + 1
            Next
            ' Trim removes only the spaces made from zero bytes at either end. A 0xFF byte stays,
            ' so FF,FF,FF,FF gives a four-character string with the flag False.
            stConfigTable.au8BuildingPassword = Trim(stConfigTable.au8BuildingPassword)
            ' The flag is written only after all four bytes are read. If an exception stops the
            ' loop early, boWriteBuildingPassword keeps its earlier value.
            stConfigTable.boWriteBuildingPassword = bwbp
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.RADIO1_NA = DataPacket(l)
            l = l + 1
            stConfigTable.RADIO1_CH = DataPacket(l)
            l = l + 1
            ' RADIO1_MY is read from 166-167 with the UInt16 conversion, like the factory copy at
            ' 28-29.
            stConfigTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            stConfigTable.RADIO1_PWR = DataPacket(l)
            l = l + 1
            ' Byte 169 is skipped, matching byte 31 in the factory block.
            l = l + 1
            ' ESE_M is byte 170 and ESE_G is 171, each 138 after the factory bytes 32 and 33.
            stConfigTable.ESE_M = DataPacket(l)
            l = l + 1
            stConfigTable.ESE_G = DataPacket(l)
            l = l + 1
            ' EXP is read from 172-175. The floats that follow step by four, up to X0 at 196-199.
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.EXP = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.Kq60 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.Kc1 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.Kc2 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.Betac1 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.Betac2 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.X0 = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            'resize the array
            ReDim Preserve stConfigTable.F(7)
            ' F(0) is read from 200-203, and F(7) ends at 231. This leaves l at 232 after the loop
            ' of increments.
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.F(0) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.F(1) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.F(2) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.F(3) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.F(4) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.F(5) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.F(6) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            d1 = ConvertBytesToFloat(DataPacket(l + 3), DataPacket(l + 2), DataPacket(l + 1), DataPacket(l), -1)
            stConfigTable.F(7) = d1
            l = l + 1
            l = l + 1
            l = l + 1
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)
            ' Offsets 232-233 go to the local only. They mirror the discarded pair at 94-95 in the
            ' factory block.
            u16DummyLen = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.u16MaskInvalidCBIT = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            ' u16MaskInvalidCBIT was read from 234-235. The next pair, 236-237, is again read into
            ' the local and not stored.
            l = l + 1
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            u16DummyLen = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            l = l + 1
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            ' HEAT_stSum was read from 238-239, matching the factory copy at 100-101.
            l = l + 1
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            ' HEAT_stWint was read from 240-241.
            l = l + 1
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            stConfigTable.boUserConfig = ConvertBytesToUint16(DataPacket(l + 1), DataPacket(l))
            ' boUserConfig was read from 242-243, the last two bytes the method touches. So a
            ' packet needs at least 244 bytes.
            l = l + 1
            ' l ends at 244 here, and bytes beyond offset 243 are never read.
            l = l + 1
            '----------------------------------------------------------------------------
            '----------------------------------------------------------------------------
            Return (True)
        Catch ex As Exception
            ' The message box blocks until it is closed. The caller gets only the False result and
            ' no exception object or failing offset.
            MessageBox.Show(ex.Message)
            ' Because no field is reset before parsing, a caller that gets False cannot tell which
            ' fields hold new values and which hold old ones.
            Return (False)
        End Try
    End Function
    '--------------------------------------------------
    '--------------------------------------------------
End Class
