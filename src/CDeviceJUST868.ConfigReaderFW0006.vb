' Decodes a configuration packet read from the device into a t_JUST868_CONFIG_INFO by walking a
' single byte offset through a fixed layout. Fields come in a fixed order: fixed-width text
' fields, single bytes, two-byte integers built by ConvertBytesToInt16 or ConvertBytesToUint16,
' and four-byte floats built by ConvertBytesToFloat. The first block fills stFactoryTable, then
' the device index and four text fields fill top-level members. From byte 198 the same radio,
' energy and calibration layout seen at bytes 26 to 139 is read again into the top-level members.
' The packet must hold at least 312 bytes; a shorter one throws, shows the message and returns
' False.
Imports System
Imports System.IO.Ports
Imports ELSALIN.CDeviceJUST868
Imports System.Math
Imports CSeCommons.CDevice868
Imports CSeCommons.CUSBipc
Imports SEUTILS.CUtils


Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868

#Region "metodo di conversione da array di Bytes ad e struttura configurazione"
    '0406
    Function ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0006XX( _
                        ByVal DataPacket() As Byte, _
                        ByRef stConfigTable As t_JUST868_CONFIG_INFO) As Boolean

        ' iPtr is the only cursor into DataPacket; every field is read relative to it, so adding,
        ' removing or resizing any step shifts every field after it.
        Dim iPtr As Integer
        Dim iStr As Integer
        Dim strData As String
        Try

            iPtr = 0
            ' The serial number occupies bytes 0 to 7 and is built one character at a time.
            stConfigTable.stFactoryTable.RTU_SN = ""
            For iStr = 0 To 7
                ' A zero byte becomes a space so that zero padding can be removed by the Trim
                ' below; a zero in the middle of the text stays as an inner space.
                If (DataPacket(iPtr) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(iPtr))
                End If
                stConfigTable.stFactoryTable.RTU_SN = stConfigTable.stFactoryTable.RTU_SN & strData
                iPtr = iPtr + 1
            Next

            ' Trim strips the spaces that came from padding, so eight zero bytes give an empty
            ' string.
            stConfigTable.stFactoryTable.RTU_SN = Trim(stConfigTable.stFactoryTable.RTU_SN)

            'set l'offset della temperatura della sonda
            iPtr = iPtr + 2
            ' The +2 above leaves bytes 8 and 9 unread, so this offset comes from bytes 10 and 11,
            ' with the higher-index byte passed first, as in every two-byte read here.
            stConfigTable.stFactoryTable.u16TradOffset = ConvertBytesToInt16(DataPacket(iPtr + 1), DataPacket(iPtr))

            'set l'offset della temperatura della batteria
            iPtr = iPtr + 2
            ' Read from bytes 12 and 13.
            stConfigTable.stFactoryTable.u16TambOffset = ConvertBytesToInt16(DataPacket(iPtr + 1), DataPacket(iPtr))

            'set NA della stringa che coordina le operazioni radio 
            iPtr = iPtr + 2
            ' Single byte at offset 14.
            stConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(iPtr)

            'set la lunghezza definita per il pacchetto radio ( 0x20 4 programmazione - 0x40 4 download dati log)
            iPtr = iPtr + 1
            ' Single byte at offset 15.
            stConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(iPtr)

            'set indirizzo proprio del dispositivo dentro il 
            iPtr = iPtr + 1
            ' Unsigned value from bytes 16 and 17.
            stConfigTable.stFactoryTable.MRFI_CfgMyAddr = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))

            'tipo di connessione 
            iPtr = iPtr + 2
            ' Byte 18; the next four single-byte fields follow at 19, 20, 21 and 22.
            stConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(iPtr)

            'canale
            iPtr = iPtr + 1
            stConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(iPtr)

            'potenza trasmissiva
            iPtr = iPtr + 1
            stConfigTable.stFactoryTable.MRFI_CfgPAPower = DataPacket(iPtr)

            'sensibilità radio
            iPtr = iPtr + 1
            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(iPtr)

            'Flag dispositivo 
            iPtr = iPtr + 1
            stConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(iPtr)


            'metodo risveglio 
            iPtr = iPtr + 2
            ' The +2 above leaves byte 23 unread; this value comes from bytes 24 and 25.
            stConfigTable.stFactoryTable.MRFI_CfgWakeupType = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))

            'indrizzo dispozitivo in rete 
            iPtr = iPtr + 2
            ' Byte 26 starts the radio, energy and calibration block whose layout repeats from
            ' byte 198 for the top-level fields.
            stConfigTable.stFactoryTable.RADIO1_NA = DataPacket(iPtr)


            'canale di comunicazioni 
            iPtr = iPtr + 1
            stConfigTable.stFactoryTable.RADIO1_CH = DataPacket(iPtr)

            'network address comune per la rete 
            iPtr = iPtr + 1
            ' Unsigned value from bytes 28 and 29.
            stConfigTable.stFactoryTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))

            'potenza trasmissiva 
            iPtr = iPtr + 2
            ' Byte 30; the +2 that follows leaves byte 31 unread.
            stConfigTable.stFactoryTable.RADIO1_PWR = DataPacket(iPtr)

            'coefficente di energia 
            iPtr = iPtr + 2
            ' Byte 32, followed by ESE_G at byte 33.
            stConfigTable.stFactoryTable.ESE_M = DataPacket(iPtr)

            iPtr = iPtr + 1
            stConfigTable.stFactoryTable.ESE_G = DataPacket(iPtr)

            'esponente di ajust del sensore di temperatura 
            Dim fTemp As Single
            iPtr = iPtr + 1
            ' EXP is built from bytes 34 to 37, passed highest index first; the trailing -1 is
            ' passed unchanged to every float conversion in this method.
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.EXP = fTemp

            ' Each float advances the cursor by 4 in two steps; Kq60, Kc1, Kc2, Betac1, Betac2 and
            ' X0 follow at 38, 42, 46, 50, 54 and 58.
            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.Kq60 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.Kc1 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.Kc2 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.Betac1 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                         DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.Betac2 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                             DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.X0 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            ' ReDim Preserve guarantees indices 0 to 7 exist before writing, keeping any values
            ' already in those slots or creating the array if it is Nothing.
            ReDim Preserve stConfigTable.stFactoryTable.F(7)
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            ' The eight F values sit at bytes 62 to 93, four bytes each, F(7) ending at byte 93.
            stConfigTable.stFactoryTable.F(0) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.F(1) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.F(2) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.F(3) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.F(4) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.F(5) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.F(6) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.stFactoryTable.F(7) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1

            Dim strTR As t_C1comp_TRcorr
            ' A new list replaces any earlier one, so calling this twice on the same structure
            ' does not append a second set of entries.
            stConfigTable.stFactoryTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)
            For iNum = 0 To 4
                fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                            DataPacket(iPtr + 1), DataPacket(iPtr), -1)
                ' Both values are stored scaled by 100, so a float of 2550.0 from the packet
                ' becomes 25.5.
                strTR.fTR = fTemp / 100.0F
                ' Each entry is a pair of floats, 8 bytes in all; the five entries cover bytes 94
                ' to 133.
                iPtr = iPtr + 4
                fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                            DataPacket(iPtr + 1), DataPacket(iPtr), -1)
                strTR.fTRerr = fTemp / 100.0F
                iPtr = iPtr + 4
                stConfigTable.stFactoryTable.C1comp_TRcorr.Add(strTR)
            Next

            ' Unsigned values from bytes 134 to 135 and then 136 to 137.
            stConfigTable.stFactoryTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))
            iPtr = iPtr + 2
            stConfigTable.stFactoryTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))
            iPtr = iPtr + 2

            ' Bytes 138 and 139 are converted as an unsigned 16-bit value and assigned to
            ' boUserConfig.
            stConfigTable.stFactoryTable.boUserConfig = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))
            iPtr = iPtr + 2

            ' Bytes 140 and 141 hold the device index; it appears only in this block and is not
            ' repeated in the second one.
            stConfigTable.u16RTUidx = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))
            iPtr = iPtr + 2

            stConfigTable.RTU_IDENT = ""
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' RTU_IDENT
            ''''''''''''''''''''''''''''''''''''''''''''''''''''

            For iStr = 0 To 19
                ' RTU_IDENT covers the 20 bytes from 142 to 161, decoded the same way as the
                ' serial number.
                If (DataPacket(iPtr) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(iPtr))
                End If
                stConfigTable.RTU_IDENT = stConfigTable.RTU_IDENT & strData
                iPtr = iPtr + 1
            Next

            stConfigTable.RTU_IDENT = Trim(stConfigTable.RTU_IDENT)


            stConfigTable.RTU_UTEN = ""
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' RTU_UTEN COMMENTO SULLA ZONA
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            For iStr = 0 To 19
                ' RTU_UTEN covers the 20 bytes from 162 to 181.
                If (DataPacket(iPtr) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(iPtr))
                End If
                stConfigTable.RTU_UTEN = stConfigTable.RTU_UTEN & strData
                iPtr = iPtr + 1
            Next

            stConfigTable.RTU_UTEN = Trim(stConfigTable.RTU_UTEN)


            stConfigTable.INST_DATE = ""
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' INST_DATE DATA INSTALLAZIONE
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            For iStr = 0 To 5
                ' INST_DATE covers the six bytes from 182 to 187 and is kept as text, not parsed.
                If (DataPacket(iPtr) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(iPtr))
                End If
                stConfigTable.INST_DATE = stConfigTable.INST_DATE & strData
                iPtr = iPtr + 1
            Next

            stConfigTable.INST_DATE = Trim(stConfigTable.INST_DATE)


            stConfigTable.CODICE_INST = ""
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            '' CODICE_INST sigla squadra
            ''''''''''''''''''''''''''''''''''''''''''''''''''''
            For iStr = 0 To 3
                ' CODICE_INST covers the four bytes from 188 to 191.
                If (DataPacket(iPtr) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(iPtr))
                End If
                stConfigTable.CODICE_INST = stConfigTable.CODICE_INST & strData
                iPtr = iPtr + 1
            Next

            stConfigTable.CODICE_INST = Trim(stConfigTable.CODICE_INST)


            Dim tmpByte As Byte
            ' Byte 192 carries the tamper flag.
            tmpByte = DataPacket(iPtr)
            iPtr = iPtr + 1

            ' Only the exact value 1 enables protection; 0, 2 or 255 all leave it False.
            If (tmpByte = &H01) Then
                stConfigTable.boActivateTamperProtection = True
            Else
                stConfigTable.boActivateTamperProtection = False
            End If

            ' Byte 193 is left unread; the password occupies bytes 194 to 197.
            iPtr = iPtr + 1
            stConfigTable.au8BuildingPassword = ""
            '' leggo la password
            Dim boWritePassword As Boolean
            boWritePassword = True
            For iStr = 0 To 3
                If (DataPacket(iPtr) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(iPtr))
                End If
                ' Any byte equal to 255 clears the write flag, so four 0xFF bytes give False,
                ' while Chr of that byte is still appended to the password text.
                If (DataPacket(iPtr) = 255) Then
                    boWritePassword = False
                End If
                stConfigTable.au8BuildingPassword = stConfigTable.au8BuildingPassword & strData
                iPtr = iPtr + 1
            Next
            stConfigTable.au8BuildingPassword = Trim(stConfigTable.au8BuildingPassword)

            ' The flag reflects the raw bytes, not the trimmed text, so an all-zero password gives
            ' an empty string but still True.
            stConfigTable.boWriteBuildingPassword = boWritePassword

            '' Radio 1 access data
            stConfigTable.RADIO1_NA = DataPacket(iPtr)
            iPtr = iPtr + 1
            ' From byte 198 the layout of bytes 26 to 139 repeats into the top-level fields: NA at
            ' 198, CH at 199, MY at 200 and 201, PWR at 202.
            stConfigTable.RADIO1_CH = DataPacket(iPtr)
            iPtr = iPtr + 1
            stConfigTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))
            iPtr = iPtr + 2
            stConfigTable.RADIO1_PWR = DataPacket(iPtr)
            ' The +2 leaves byte 203 unread, mirroring the gap at byte 31; ESE_M and ESE_G follow
            ' at 204 and 205.
            iPtr = iPtr + 2
            '' add Print energy 
            stConfigTable.ESE_M = DataPacket(iPtr)
            iPtr = iPtr + 1
            stConfigTable.ESE_G = DataPacket(iPtr)
            iPtr = iPtr + 1
            ' The second group of calibration floats starts at byte 206: EXP, then Kq60, Kc1, Kc2,
            ' Betac1, Betac2 and X0 every four bytes up to byte 233.
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.EXP = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.Kq60 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.Kc1 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.Kc2 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                          DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.Betac1 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                         DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.Betac2 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                             DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.X0 = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1

            ' The top-level F array is sized the same way as the factory one and filled from bytes
            ' 234 to 265.
            ReDim Preserve stConfigTable.F(7)
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.F(0) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.F(1) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.F(2) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.F(3) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.F(4) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.F(5) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.F(6) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1
            fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                        DataPacket(iPtr + 1), DataPacket(iPtr), -1)
            stConfigTable.F(7) = fTemp

            iPtr = iPtr + 3
            iPtr = iPtr + 1

            Dim strTR1 As t_C1comp_TRcorr
            ' The five top-level correction pairs cover bytes 266 to 305, with the same division
            ' by 100.
            stConfigTable.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)
            For iNum = 0 To 4
                fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                            DataPacket(iPtr + 1), DataPacket(iPtr), -1)
                strTR1.fTR = fTemp / 100.0F
                iPtr = iPtr + 4
                fTemp = ConvertBytesToFloat(DataPacket(iPtr + 3), DataPacket(iPtr + 2), _
                            DataPacket(iPtr + 1), DataPacket(iPtr), -1)
                strTR1.fTRerr = fTemp / 100.0F
                iPtr = iPtr + 4
                stConfigTable.C1comp_TRcorr.Add(strTR1)
            Next

            ' The last three unsigned values use bytes 306 to 311, so the cursor ends at 312, the
            ' minimum packet length.
            stConfigTable.HEAT_stSum = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))
            iPtr = iPtr + 2
            stConfigTable.HEAT_stWint = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))
            iPtr = iPtr + 2

            stConfigTable.boUserConfig = ConvertBytesToUint16(DataPacket(iPtr + 1), DataPacket(iPtr))
            iPtr = iPtr + 2

            ' True is returned only when every read above completed without an exception.
            ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0006XX = True
        Catch ex As Exception
            ' Any exception, typically an index past the end of a short packet, shows its message
            ' and returns False; because stConfigTable is passed ByRef, the fields written before
            ' the failure keep their new values.
            MessageBox.Show(ex.Message)
            ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0006XX = False
        End Try
    End Function

#End Region

End Class
