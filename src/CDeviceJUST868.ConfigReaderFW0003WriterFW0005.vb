' Converts a device configuration table between a raw byte packet and a t_JUST868_CONFIG_INFO
' structure: one method decodes a packet read from the device into the structure, the other
' encodes the structure into a 132-byte buffer and reports the device address where that buffer
' starts. Both walk a single cursor k across fixed byte offsets, so inserting or removing any step
' shifts every field after it. They share the same conventions: 255 marks unset or spare bytes, a
' tamper flag is stored as 1 or 255, a 255 password byte means the password is not to be written,
' and 16-bit and float values pass their highest-indexed byte first. The two layouts differ: the
' read packet begins with factory fields at offset 0, while the written table begins with the RTU
' index. Each method catches any exception and returns False.
Option Explicit On
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports ELSALIN.ELSALIN_globals
Imports ELSALIN.StandardUnits
Imports SEUTILS.CUtils
Imports CSeCommons
Imports System.IO
Imports System.IO.Ports
Partial Public Class CDeviceJUST868
    Inherits CDevice868

#Region "COSTANTI GENERICHE"

#End Region

#Region "COSTANTI COMANDI"
#End Region

#Region "FUNZIONI E SUBROUTINES"
    ''' <summary>
    ''' Decodes DataPacket by advancing k through fixed offsets, and the last byte read is 195, so
    ''' the packet must hold at least 196 bytes. A shorter packet throws inside the Try, and the
    ''' method returns False with every field assigned before the failure already changed, because
    ''' stConfigTable is passed ByRef.
    ''' </summary>
    Function ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0003XX(ByVal DataPacket() As Byte, ByRef stConfigTable As t_JUST868_CONFIG_INFO) As Boolean
        Dim mydata As String
        Dim k As Integer
        Dim bytes16 As Single
        Dim i As Integer
        Dim CUtils As New SEUTILS.CUtils
        Dim myhi_nibble As Byte
        Dim mylo_nibble As Byte
        Dim boPasswordWriteAllowed As Boolean

        Try
            k = 0
            ' Serial number is bytes 0 to 7. Each zero byte becomes a space and Trim then strips
            ' leading and trailing spaces, so zero padding disappears while a zero between
            ' characters stays as a space; for example 'A','B',0,0,0,0,0,0 gives "AB". Chr maps
            ' bytes above 127 through the current ANSI code page.
            stConfigTable.stFactoryTable.RTU_SN = ""
            For i = 0 To 7
                If DataPacket(k) = 0 Then
                    'CASO byte x riempimento a 0
                    mydata = " "
                Else
                    mydata = Chr(DataPacket(k))
                End If
                stConfigTable.stFactoryTable.RTU_SN = stConfigTable.stFactoryTable.RTU_SN & mydata
                k = k + 1
            Next
            stConfigTable.stFactoryTable.RTU_SN = Trim(stConfigTable.stFactoryTable.RTU_SN)
            ' Bytes 8 and 9 are skipped, so the offset occupies bytes 10 and 11, with the byte at
            ' k+1 passed first; every 16-bit field in both methods uses this same pairing.
            k = k + 1
            k = k + 1

            stConfigTable.stFactoryTable.u16TradOffset = CUtils.ConvertBytesToInt16(DataPacket(k + 1), DataPacket(k))
            k = k + 1
            k = k + 1

            stConfigTable.stFactoryTable.u16TambOffset = CUtils.ConvertBytesToInt16(DataPacket(k + 1), DataPacket(k))
            k = k + 1
            k = k + 1
            'non utilizzati
            k = k + 1  'contatore immissioni non valide numero output non valido -- QUESTIONE 1
            k = k + 1  'contatore immissioni non valide numero output non valido -- QUESTIONE 2
            k = k + 1  'contatore immissioni non valide indirizzo porta MODBUS -- QUESTIONE 1
            k = k + 1  'contatore immissioni non valide indirizzo porta MODBUS -- QUESTIONE 2
            k = k + 1  'contatore immissioni non valide indirizzo PLC -- QUESTIONE 1
            k = k + 1  'contatore immissioni non valide indirizzo PLC -- QUESTIONE 2
            k = k + 1  'contatore immissioni non valide indirizzo IO -- QUESTIONE 1
            k = k + 1  'contatore immissioni non valide indirizzo IO -- QUESTIONE 2
            k = k + 1  'contatore immissioni non valide indirizzo MODBUS -- QUESTIONE 1
            k = k + 1  'contatore immissioni non valide indirizzo MODBUS -- QUESTIONE 2
            k = k + 1  'contatore immissioni non valide indirizzo 868 tipo 00 -- QUESTIONE 1
            k = k + 1  'contatore immissioni non valide indirizzo 868 tipo 00 -- QUESTIONE 2
            k = k + 1  'contatore immissioni non valide indirizzo 868 tipo 01 -- QUESTIONE 1 
            k = k + 1  'contatore immissioni non valide indirizzo 868 tipo 01 -- QUESTIONE 2
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1

            ' The radio factory settings are single bytes at 42, 43, 46, 47, 48, 49 and 50, and
            ' CfgMyAddr takes the 16-bit pair at 44 and 45.
            stConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(k)
            k = k + 1
            'indirizzo sottorete 868 inserito dalle SET DIP
            stConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(k)
            k = k + 1
            'dimensione massima del pacchetto radio inserito dalle SET DIP

            stConfigTable.stFactoryTable.MRFI_CfgMyAddr = CUtils.ConvertBytesToUint16(DataPacket(k + 1), DataPacket(k))

            k = k + 1
            k = k + 1
            'Indirizzo dispositivo 868 inserito con le SETDIP

            stConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(k)
            k = k + 1
            'radiofrequenza 0: 868MHz, 1: 915MHz inserita con le SET DIP

            stConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(k)
            k = k + 1
            'Canale radio 868 inserito nel file CONFIG.H
            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(k)
            k = k + 1
            'Soglia di rifiuto carrier sense 868 MHz inserita nel file CONFIG.H
            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(k)
            k = k + 1
            'Soglia di rifiuto carrier sense 915 MHz inserita nel file CONFIG.H
            stConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(k)
            k = k + 1
            'sniffer 868: 0: non in sniffer, 1: in sniffer
            k = k + 1
            'non utilizzati
            k = k + 12

            stConfigTable.u16RTUidx = CUtils.ConvertBytesToUint16(DataPacket(k + 1), DataPacket(k))
            k = k + 1
            k = k + 1
            stConfigTable.RTU_IDENT = ""
            ' RTU_IDENT takes bytes 66 to 85 and RTU_UTEN takes bytes 86 to 105, each 20 bytes
            ' long, with the same zero-to-space and Trim rule as the serial number.
            For i = 0 To 19
                If DataPacket(k) = 0 Then
                    'CASO byte x riempimento a 0
                    mydata = " "
                Else
                    mydata = Chr(DataPacket(k))
                End If
                stConfigTable.RTU_IDENT = stConfigTable.RTU_IDENT & mydata
                k = k + 1
            Next
            stConfigTable.RTU_IDENT = Trim(stConfigTable.RTU_IDENT)

            stConfigTable.RTU_UTEN = ""
            For i = 0 To 19
                If DataPacket(k) = 0 Then
                    'CASO byte x riempimento a 0
                    mydata = " "
                Else
                    mydata = Chr(DataPacket(k))
                End If
                stConfigTable.RTU_UTEN = stConfigTable.RTU_UTEN & mydata
                k = k + 1
            Next
            stConfigTable.RTU_UTEN = Trim(stConfigTable.RTU_UTEN)

            ' The radio block holds NA at 106, CH at 107, DEST at 108 and 109, MY at 110 and 111,
            ' and PWR at 112.
            stConfigTable.RADIO1_NA = DataPacket(k)
            k = k + 1
            stConfigTable.RADIO1_CH = DataPacket(k)
            k = k + 1
            stConfigTable.RADIO1_DEST = CUtils.ConvertBytesToUint16(DataPacket(k + 1), DataPacket(k))
            k = k + 1
            k = k + 1
            stConfigTable.RADIO1_MY = CUtils.ConvertBytesToUint16(DataPacket(k + 1), DataPacket(k))
            k = k + 1
            k = k + 1
            stConfigTable.RADIO1_PWR = DataPacket(k)
            k = k + 1
            ' Byte 113 is skipped, which puts ESE_M at 114 and ESE_G at 115.
            k = k + 1
            stConfigTable.ESE_M = DataPacket(k)
            k = k + 1
            stConfigTable.ESE_G = DataPacket(k)

            k = k + 1
            ' Fourteen 4-byte floats run from byte 116 through 175: EXP 116, Kq60 120, Kc1 124,
            ' Kc2 128, Betac1 132, Betac2 136, X0 140, and F(0) to F(7) from 144 in steps of 4.
            ' Each call passes k+3 down to k, plus the same trailing -1 argument.
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.EXP = bytes16
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.Kq60 = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.Kc1 = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.Kc2 = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.Betac1 = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.Betac2 = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.X0 = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1

            ' Sizing F to indices 0 to 7 lets the eight stores below succeed whether or not F was
            ' already allocated; Preserve keeps existing values until they are overwritten.
            ReDim Preserve stConfigTable.F(7)
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.F(0) = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.F(1) = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.F(2) = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.F(3) = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.F(4) = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.F(5) = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.F(6) = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            bytes16 = CUtils.ConvertBytesToFloat(DataPacket(k + 3), DataPacket(k + 2), DataPacket(k + 1), DataPacket(k), -1)
            stConfigTable.F(7) = bytes16

            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1

            ' INST_DATE takes bytes 176 to 181 and CODICE_INST takes bytes 182 to 185, both
            ' decoded by the zero-to-space and Trim rule.
            stConfigTable.INST_DATE = ""
            For i = 0 To 5
                If DataPacket(k) = 0 Then
                    'CASO byte x riempimento a 0
                    mydata = " "
                Else
                    mydata = Chr(DataPacket(k))
                End If
                stConfigTable.INST_DATE = stConfigTable.INST_DATE & mydata
                k = k + 1
            Next
            stConfigTable.INST_DATE = Trim(stConfigTable.INST_DATE)

            stConfigTable.CODICE_INST = ""
            For i = 0 To 3
                If DataPacket(k) = 0 Then
                    'CASO byte x riempimento a 0
                    mydata = " "
                Else
                    mydata = Chr(DataPacket(k))
                End If
                stConfigTable.CODICE_INST = stConfigTable.CODICE_INST & mydata
                k = k + 1
            Next
            stConfigTable.CODICE_INST = Trim(stConfigTable.CODICE_INST)

            ' RTU_REG is byte 186 and RTU_Slot is byte 187.
            stConfigTable.RTU_REG = DataPacket(k)
            k = k + 1
            stConfigTable.RTU_Slot = DataPacket(k)
            k = k + 1

            ' The metering mode comes from the pair at 188 and 189. FF FF gives DEFAULT_MODE, 01
            ' FF gives SINGLE_SENSOR and FF 01 gives TWO_SENSOR; any other pair, such as 01 01 or
            ' 00 00, gives UNKNWON.
            mylo_nibble = DataPacket(k)
            k = k + 1
            myhi_nibble = DataPacket(k)
            k = k + 1
            If mylo_nibble = &HFF And myhi_nibble = &HFF Then
                stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.DEFAULT_MODE
            ElseIf mylo_nibble = 1 And myhi_nibble = &HFF Then
                stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.SINGLE_SENSOR
            ElseIf mylo_nibble = &HFF And myhi_nibble = 1 Then
                stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.TWO_SENSOR
            Else
                stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.UNKNWON
            End If


            Dim IsActivated As Byte
            IsActivated = DataPacket(k)
            k = k + 1
            ' Only the exact value 1 enables tamper protection, and 0, 255 or any other byte reads
            ' as False; this matches the writer, which stores 1 or 255.
            If (IsActivated = 1) Then
                stConfigTable.boActivateTamperProtection = True
            Else
                stConfigTable.boActivateTamperProtection = False
            End If

            ' Byte 191 is skipped, so the building password occupies bytes 192 to 195.
            k = k + 1
            stConfigTable.au8BuildingPassword = ""
            boPasswordWriteAllowed = True
            For i = 0 To 3
                If DataPacket(k) = 0 Then
                    mydata = " "
                Else
                    mydata = Chr(DataPacket(k))
                End If
                ' Any single 255 byte clears the write permission for the whole password. Chr(255)
                ' is still appended and Trim does not remove it, so an all-255 password yields
                ' four Chr(255) characters with boWriteBuildingPassword False, and the writer then
                ' emits 255 bytes instead of that string.
                If DataPacket(k) = 255 Then
                    boPasswordWriteAllowed = False
                End If

                stConfigTable.au8BuildingPassword = stConfigTable.au8BuildingPassword & mydata
                k = k + 1
            Next
            stConfigTable.au8BuildingPassword = Trim(stConfigTable.au8BuildingPassword)
            stConfigTable.boWriteBuildingPassword = boPasswordWriteAllowed

            'indica che un operatore ha configurato il funzionamento di qusto dispositivo
            stConfigTable.boUserConfig = 1
            ' boUserConfig is set to 1 on every successful decode, whatever the packet contains,
            ' and the writer stores it as the last 16-bit field of its table.
            Return True
        Catch ex As Exception
            ' On failure the caller receives only False, and the exception text is shown to the
            ' user in a message box rather than going to the trace log the writer uses.
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function


    'Composizione pacchetto dati utente in funzione della tipologia dispositivo GIUSTO
    Private Function GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0005XX(ByVal stConfigTable As t_JUST868_CONFIG_INFO, ByRef au8Buffer() As Byte, ByRef u16OffsetAddr As UInt16) As Boolean
        Dim i As Integer
        Dim Utils As New SEUTILS.CUtils
        Dim u16TableSize As UInt16
        Dim u16StartWriteAddr As UInt16
        Dim AsciiArray As Byte()
        Dim k As Integer

        Try
            u16StartWriteAddr = GIUSTO_FW00004XX_CONFIGTABLE_STARTADDR
            u16TableSize = 132 'Dimensione della tabella totale di configurazione (dove vengono salvati i settings operativi post validazione

            AsciiArray = Nothing
            k = 0
            u16OffsetAddr = u16StartWriteAddr
            ' The buffer is resized to 132 bytes (0 to 131) and then every byte is set to 255, so
            ' spare bytes and any tail the encoder never reaches go out as 255, and the size
            ' passed in by the caller does not matter.
            ReDim Preserve au8Buffer(u16TableSize - 1)

            For k = 0 To au8Buffer.Length - 1
                au8Buffer(k) = 255
            Next k

            k = 0
            ' The RTU index occupies bytes 0 and 1, with the byte at k+1 first, the same pairing
            ' the reader uses.
            Utils.ConvertUint16ToBytes(stConfigTable.u16RTUidx, au8Buffer(k + 1), au8Buffer(k)) ' numero progressivo inserito a mano dall'utilizzatore 
            k = k + 1
            k = k + 1


            ' Each string is converted using the byte count passed as the last argument, and
            ' CopyByteBuffer copies that many bytes; its return value becomes the next k. With S
            ' as TC_TYPE_1_15_ICT_TEST_BYTESIZE, the two identity strings and the 6-byte date and
            ' 4-byte code leave k at 12+2S.
            Utils.ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, AsciiArray, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            k = CopyByteBuffer(au8Buffer, k, TC_TYPE_1_15_ICT_TEST_BYTESIZE, AsciiArray, 0)

            Utils.ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, AsciiArray, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            k = CopyByteBuffer(au8Buffer, k, TC_TYPE_1_15_ICT_TEST_BYTESIZE, AsciiArray, 0)

            Utils.ConvertOneStringToByteArray(stConfigTable.INST_DATE, AsciiArray, True, 6)
            k = CopyByteBuffer(au8Buffer, k, 6, AsciiArray, 0)

            Utils.ConvertOneStringToByteArray(stConfigTable.CODICE_INST, AsciiArray, True, 4)
            k = CopyByteBuffer(au8Buffer, k, 4, AsciiArray, 0)


            ' Tamper protection is written as 1 when active and 255 otherwise. The following byte
            ' is always 255, matching the byte the reader skips after the tamper flag.
            If stConfigTable.boActivateTamperProtection Then
                au8Buffer(k) = 1
            Else
                au8Buffer(k) = 255
            End If
            k = k + 1

            au8Buffer(k) = 255
            k = k + 1


            ' When writing is not allowed, four 255 bytes fill the slot, so a later read finds a
            ' 255 byte and sets boWriteBuildingPassword False again. Either branch advances k by
            ' exactly 4.
            If (stConfigTable.boWriteBuildingPassword) Then
                Utils.ConvertOneStringToByteArray(stConfigTable.au8BuildingPassword, AsciiArray, True, 4)
                k = CopyByteBuffer(au8Buffer, k, 4, AsciiArray, 0)
            Else
                au8Buffer(k) = 255
                k = k + 1
                au8Buffer(k) = 255
                k = k + 1
                au8Buffer(k) = 255
                k = k + 1
                au8Buffer(k) = 255
                k = k + 1


            End If

            ' NA and CH are followed directly by RADIO1_MY as a 16-bit pair, because RADIO1_DEST
            ' has no slot in this table.
            au8Buffer(k) = stConfigTable.RADIO1_NA
            k = k + 1
            au8Buffer(k) = stConfigTable.RADIO1_CH
            k = k + 1


            Utils.ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1


            ' PWR, one 255 spare byte, ESE_M and ESE_G take four bytes, which leaves k at 26+2S.
            au8Buffer(k) = stConfigTable.RADIO1_PWR
            k = k + 1
            au8Buffer(k) = 255
            k = k + 1
            au8Buffer(k) = stConfigTable.ESE_M
            k = k + 1
            au8Buffer(k) = stConfigTable.ESE_G
            k = k + 1

            ' The fourteen floats follow in the same order the reader uses (EXP, Kq60, Kc1, Kc2,
            ' Betac1, Betac2, X0, F(0) to F(7)) and take 56 bytes, each with k+3 passed first.
            Utils.ConvertFloatToBytes(stConfigTable.EXP, au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1

            Utils.ConvertFloatToBytes(stConfigTable.Kq60, au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.Kc1, au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.Kc2, au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.Betac1, au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.Betac2, au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.X0, au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.F(0), au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.F(1), au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.F(2), au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.F(3), au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.F(4), au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.F(5), au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.F(6), au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1
            Utils.ConvertFloatToBytes(stConfigTable.F(7), au8Buffer(k + 3), au8Buffer(k + 2), au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            k = k + 1
            k = k + 1

            ' Three 16-bit values close the table, so 88+2S bytes are written in all. The 132-byte
            ' buffer therefore holds the table only while S is at most 22; for example, with S =
            ' 20 the last four bytes, 128 to 131, keep their 255 fill.
            Utils.ConvertUint16ToBytes(stConfigTable.HEAT_stSum, au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1
            Utils.ConvertUint16ToBytes(stConfigTable.HEAT_stWint, au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1

            ' boUserConfig is passed through the 16-bit conversion, and after a decode by the
            ' reader it is 1.
            Utils.ConvertUint16ToBytes(stConfigTable.boUserConfig, au8Buffer(k + 1), au8Buffer(k))
            k = k + 1
            k = k + 1

            Return True

        Catch ex As Exception
            ' The exception goes to the trace log with True as the second argument. u16OffsetAddr
            ' has already been set at this point, so the caller must rely on the False return
            ' rather than on the outputs.
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function



#End Region

End Class 'CDeviceJUST868
