' Decodes a fixed-layout configuration packet, received as a byte array, into a
' t_JUST868_CONFIG_INFO structure passed by reference. A single running offset walks the packet
' from byte 0, so each field's position depends on the widths of every field read before it:
' single bytes, two-byte integers, four-byte floats and fixed-width text. Offsets 0 to 141 fill
' stFactoryTable plus u16RTUidx. Offsets 142 to 197 hold identity text, a tamper flag and a
' password. Offsets 198 to 311 repeat the radio, calibration and heating layout of the factory
' block, this time into the top-level fields. Multi-byte values are built by the helpers
' ConvertBytesToInt16, ConvertBytesToUint16 and ConvertBytesToFloat, always called with the
' highest-offset byte first.
Imports ELSALIN.CDeviceJUST868
Imports SEUTILS.CUtils

Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868

    ''' <summary>
    ''' Returns True once offsets 0 through 311 have all been decoded. The packet length is never
    ''' checked up front, so a shorter array makes an indexing expression throw and the Catch block
    ''' returns False. Because stConfigTable is ByRef and each field is written as soon as it is
    ''' read, a failure part-way leaves the caller's structure holding the fields decoded before the
    ''' failing offset.
    ''' </summary>
    Public Function ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0007XX(ByVal DataPacket() As Byte, ByRef stConfigTable As t_JUST868_CONFIG_INFO) As Boolean
        Try
            ' Offset of the next unread byte. Each block below advances it by exactly the width it
            ' consumed, so inserting or removing a field shifts every field after it.
            Dim index As Integer = 0

            'RTU serial number
            stConfigTable.stFactoryTable.RTU_SN = ""
            ' Bytes 0 to 7 form the serial number, one character per byte. A zero byte becomes a
            ' space rather than ending the string, so only padding at either end is lost after
            ' Trim. For example, bytes 'A','B',0,'C',0,0,0,0 build "AB C    ", which trims to "AB
            ' C".
            For i As Integer = 0 To 7
                Dim c As String
                If (DataPacket(index) = 0) Then
                    c = " "
                Else
                    ' Chr converts through the current ANSI code page, so bytes above 127 may map
                    ' to different characters under different regional settings.
                    c = Chr(DataPacket(index))
                End If
                stConfigTable.stFactoryTable.RTU_SN += c
                index += 1
            Next
            ' Visual Basic Trim removes only spaces, which is why zero bytes are turned into
            ' spaces in the loop above.
            stConfigTable.stFactoryTable.RTU_SN = Trim(stConfigTable.stFactoryTable.RTU_SN)

            ' Offsets 8 and 9 are skipped without being read. This places u16TradOffset at offsets
            ' 10 and 11 and u16TambOffset at 12 and 13.
            index += 1
            index += 1

            ' As with every multi-byte field in this method, the byte at the higher offset is
            ' passed as the first argument. Byte significance is therefore decided by the helper's
            ' argument order, not by this code.
            stConfigTable.stFactoryTable.u16TradOffset = ConvertBytesToInt16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            ' Both offset fields go through the signed ConvertBytesToInt16, while the other
            ' two-byte fields use ConvertBytesToUint16.
            stConfigTable.stFactoryTable.u16TambOffset = ConvertBytesToInt16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            ' Offset 14. Single-byte fields are copied exactly as received, with no range check.
            stConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(index)
            index += 1

            'MRFI_CfgPackLenght
            stConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(index)
            index += 1

            'MRFI_CfgMyAddr
            stConfigTable.stFactoryTable.MRFI_CfgMyAddr = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            ' Offsets 18 to 22 are five consecutive single-byte settings, ending with
            ' MRFI_IsSniffer at 22.
            stConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(index)
            index += 1

            stConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(index)
            index += 1

            stConfigTable.stFactoryTable.MRFI_CfgPAPower = DataPacket(index)
            index += 1

            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(index)
            index += 1

            stConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(index)
            index += 1

            ' Offset 23 is not read, so MRFI_CfgWakeupType comes from offsets 24 and 25.
            index += 1

            stConfigTable.stFactoryTable.MRFI_CfgWakeupType = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            ' Offsets 26 to 33 hold RADIO1_NA, RADIO1_CH, the two-byte RADIO1_MY, RADIO1_PWR, a
            ' skipped byte at 31, ESE_M and ESE_G. The same eight-byte layout reappears at offsets
            ' 198 to 205 for the top-level copies.
            stConfigTable.stFactoryTable.RADIO1_NA = DataPacket(index)
            index += 1

            stConfigTable.stFactoryTable.RADIO1_CH = DataPacket(index)
            index += 1

            stConfigTable.stFactoryTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            stConfigTable.stFactoryTable.RADIO1_PWR = DataPacket(index)
            index += 1

            ' Offset 31 is skipped.
            index += 1

            stConfigTable.stFactoryTable.ESE_M = DataPacket(index)
            index += 1

            stConfigTable.stFactoryTable.ESE_G = DataPacket(index)
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            Dim ff As Single = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            ' EXP is the first of seven four-byte floats, EXP through X0, at offsets 34 to 61.
            ' Each is built from bytes index+3 down to index, and the final -1 is passed to the
            ' helper unchanged for every float in this method.
            stConfigTable.stFactoryTable.EXP = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            ' The four single increments after each float step past all four of its bytes; Kq60
            ' moves the offset from 38 to 42.
            stConfigTable.stFactoryTable.Kq60 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.Kc1 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.Kc2 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.Betac1 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.Betac2 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.X0 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            'CREO LA LISTA
            ReDim Preserve stConfigTable.stFactoryTable.F(7)

            ' Scratch entry shared by both correction loops. Each iteration overwrites both of its
            ' fields before adding it, so no value carries over from the previous entry.
            Dim stcomp As t_C1comp_TRcorr
            ' Set to True at the start of the password parse and cleared when any password byte
            ' equals 0xFF.
            Dim boWritePSW As Boolean

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            ' The ReDim Preserve above gives F exactly eight elements, indices 0 to 7. It keeps
            ' any values already in that range, and these are then overwritten from offsets 62 to
            ' 93.
            stConfigTable.stFactoryTable.F(0) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.F(1) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.F(2) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.F(3) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.F(4) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.F(5) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.stFactoryTable.F(6) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            ' F(7) ends at offset 93, so the correction table starts at 94.
            stConfigTable.stFactoryTable.F(7) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            stConfigTable.stFactoryTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)

            ' Five float pairs of eight bytes each fill offsets 94 to 133. Both values are divided
            ' by 100, so a raw float of 2550 becomes 25.5. The list was just replaced with a new
            ' one, so entries from an earlier decode into the same structure are dropped.
            For i As Integer = 0 To 4
                ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
                stcomp.fTR = ff / 100.0F
                ' Advancing by 4 in one step matches the four single increments used elsewhere.
                index += 4
                ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
                stcomp.fTRerr = ff / 100.0F
                index += 4
                ' The list ends with exactly five entries, in packet order.
                stConfigTable.stFactoryTable.C1comp_TRcorr.Add(stcomp)
            Next

            ' Offsets 134 to 141 hold four unsigned 16-bit values. The last of them, u16RTUidx at
            ' 140, is written to the top-level structure rather than to stFactoryTable.
            stConfigTable.stFactoryTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            stConfigTable.stFactoryTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            stConfigTable.stFactoryTable.boUserConfig = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            stConfigTable.u16RTUidx = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            stConfigTable.RTU_IDENT = ""
            ' RTU_IDENT takes offsets 142 to 161, twenty characters, with the same zero-to-space
            ' and Trim rule as the serial number.
            For i As Integer = 0 To 19
                Dim c As String
                If (DataPacket(index) = 0) Then
                    c = " "
                Else
                    c = Chr(DataPacket(index))
                End If
                stConfigTable.RTU_IDENT += c
                index += 1
            Next
            stConfigTable.RTU_IDENT = Trim(stConfigTable.RTU_IDENT)

            '-----------------------------------------------------------------------------------------------------------
            stConfigTable.RTU_UTEN = ""
            ' RTU_UTEN takes offsets 162 to 181, twenty characters, with the same rule.
            For i As Integer = 0 To 19
                Dim c As String
                If (DataPacket(index) = 0) Then
                    c = " "
                Else
                    c = Chr(DataPacket(index))
                End If
                stConfigTable.RTU_UTEN += c
                index += 1
            Next
            stConfigTable.RTU_UTEN = Trim(stConfigTable.RTU_UTEN)

            '-----------------------------------------------------------------------------------------------------------
            stConfigTable.INST_DATE = ""
            ' INST_DATE takes offsets 182 to 187, six characters. The text is stored as received,
            ' with no parsing or validation of its content.
            For i As Integer = 0 To 5
                Dim c As String
                If (DataPacket(index) = 0) Then
                    c = " "
                Else
                    c = Chr(DataPacket(index))
                End If

                stConfigTable.INST_DATE += c
                index += 1
            Next
            stConfigTable.INST_DATE = Trim(stConfigTable.INST_DATE)

            '-----------------------------------------------------------------------------------------------------------
            stConfigTable.CODICE_INST = ""
            ' CODICE_INST takes offsets 188 to 191, four characters.
            For i As Integer = 0 To 3
                Dim c As String
                If (DataPacket(index) = 0) Then
                    c = " "
                Else
                    c = Chr(DataPacket(index))
                End If
                stConfigTable.CODICE_INST += c
                index += 1
            Next
            stConfigTable.CODICE_INST = Trim(stConfigTable.CODICE_INST)

            '-----------------------------------------------------------------------------------------------------------
            'ABILITA TAMPER
            Dim value As Byte = DataPacket(index)
            ' Offset 192 is the tamper flag. Only the exact value 1 turns protection on; 0, 2 or
            ' 255 all give False.
            index += 1
            If (value = 1) Then
                stConfigTable.boActivateTamperProtection = True
            Else
                stConfigTable.boActivateTamperProtection = False
            End If

            ' Offset 193 is skipped, so the password starts at 194.
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            'PASSWORD CONFIGURATOR
            stConfigTable.au8BuildingPassword = ""
            ' The password occupies offsets 194 to 197. The text is still assembled when the flag
            ' ends up False, so a 0xFF byte contributes Chr(&HFF) to au8BuildingPassword. Only
            ' boWriteBuildingPassword records whether such a byte was present; for example, bytes
            ' '1','2',0xFF,0 give text with three visible characters and a False flag.
            boWritePSW = True
            For i As Integer = 0 To 3
                Dim c As String
                If (DataPacket(index) = 0) Then
                    c = " "
                Else
                    c = Chr(DataPacket(index))
                End If

                ' The check looks at the raw byte, independently of the zero-to-space mapping, so
                ' a single 0xFF in any of the four positions clears the flag.
                If (DataPacket(index) = &HFF) Then
                    boWritePSW = False
                End If

                stConfigTable.au8BuildingPassword += c
                index += 1
            Next
            stConfigTable.au8BuildingPassword = Trim(stConfigTable.au8BuildingPassword)
            ' Assigned after the loop so that the flag reflects all four bytes.
            stConfigTable.boWriteBuildingPassword = boWritePSW

            '-----------------------------------------------------------------------------------------------------------
            stConfigTable.RADIO1_NA = DataPacket(index)
            ' RADIO1_NA came from offset 198. From here to the end, the layout repeats the factory
            ' block from offset 26 shifted by 172 bytes, but it writes the top-level fields
            ' instead of those in stFactoryTable.
            index += 1

            stConfigTable.RADIO1_CH = DataPacket(index)
            index += 1

            stConfigTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            stConfigTable.RADIO1_PWR = DataPacket(index)
            index += 1

            ' Offset 203 is skipped, mirroring offset 31 in the factory block.
            index += 1

            stConfigTable.ESE_M = DataPacket(index)
            index += 1

            stConfigTable.ESE_G = DataPacket(index)
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            ' EXP through X0 for the top level occupy offsets 206 to 233.
            stConfigTable.EXP = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.Kq60 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.Kc1 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.Kc2 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.Betac1 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.Betac2 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.X0 = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            'CREO LA LISTA
            ReDim Preserve stConfigTable.F(7)

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            ' The top-level F array is sized to eight entries by its own ReDim Preserve and filled
            ' from offsets 234 to 265.
            stConfigTable.F(0) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.F(1) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.F(2) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.F(3) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.F(4) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.F(5) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.F(6) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
            stConfigTable.F(7) = ff
            index += 1
            index += 1
            index += 1
            index += 1

            '-----------------------------------------------------------------------------------------------------------
            stConfigTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)

            ' The second correction table comes from offsets 266 to 305, with the same
            ' divide-by-100 scaling and the same list replacement as the factory copy.
            For i As Integer = 0 To 4
                ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
                stcomp.fTR = ff / 100.0F
                index += 4
                ff = ConvertBytesToFloat(DataPacket(index + 3), DataPacket(index + 2), DataPacket(index + 1), DataPacket(index), -1)
                stcomp.fTRerr = ff / 100.0F
                index += 4
                stConfigTable.C1comp_TRcorr.Add(stcomp)
            Next

            ' The last three unsigned 16-bit values sit at offsets 306 to 311, so decoding
            ' finishes with index at 312.
            stConfigTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            stConfigTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            stConfigTable.boUserConfig = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            index += 1
            index += 1

            ' True means only that no read failed. No field value is range-checked, and bytes
            ' beyond offset 311 are never examined.
            Return True
        Catch ex As Exception
            ' Any exception shows a Windows Forms message box from inside this decoder. This
            ' includes IndexOutOfRangeException from a packet shorter than 312 bytes and
            ' NullReferenceException when DataPacket is Nothing.
            MessageBox.Show(ex.Message)
            ' False tells the caller that the structure may hold a mix of new and old field
            ' values.
            Return False
        End Try
    End Function

End Class
