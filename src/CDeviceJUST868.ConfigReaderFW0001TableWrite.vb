' Writes a configuration table image to the device, decodes a configuration table read back from
' it, and packs a production test request into bytes. For writing, JUST868_WriteConfigurationTable
' turns a byte offset into a 16-bit word address and cuts the data into blocks of at most 32
' bytes. It passes each block to TC_13_1_WriteConfigTable, which adds a two-byte address header,
' sends it as command 209 through m_CInterface.SendTCWaitTM, and checks the reply with
' CTMTC.TMTC_ValidateProcessTM. For reading, ConvertByteArray_TO_CONFIGTABLE picks a layout
' decoder from the configuration file name derived from the device descriptor. Every write call
' needs an even byte offset.
#Region "INCLUDE"

Imports SEUTILS
Imports CSeCommons
Imports Microsoft.VisualBasic
Imports System.Threading.Thread

#End Region 'INCLUDE

#Region "STRUCT"

Partial Public Class CDeviceJUST868
    Inherits CDevice868
#Region "MEMBERS"
#End Region

#Region "COMMANDS"

    ''' <summary>
    ''' Writes in steps of 16 words, each step carrying up to 32 bytes, and stops at the first block
    ''' that fails; blocks already sent stay written. Example: offset 10 with 70 bytes gives word
    ''' address 5, so the loop runs for 5, 21 and 37. These send data bytes 0..31, 32..63 and then
    ''' the remaining 64..69 (6 bytes). With an empty array, (0 - 1) \ 2 is 0, so the loop still
    ''' runs once and sends a block with no data.
    ''' </summary>
    Public Function JUST868_WriteConfigurationTable(ByVal u16StartByteOffset As Integer, _
                                         ByVal au8WrDataPacket() As Byte, _
                                         Optional ByRef ErrorCode As CTMTC.e_TMTC_ERRORCODES = 99, _
                                         Optional ByVal DisableMessage As Boolean = False) As Boolean

        Dim u16lastWrCounter As Int32
        Dim u16StartAddr As Integer

        ' Bytes per full block. It only ever shrinks, once, for the tail block, because the
        ' remaining count only drops after it falls below 32.
        Dim BlockSize As Int32 = 32
        Dim u8i As Int32
        ' 32 / 2 is a floating division assigned to Int32, giving 16: the loop step in words,
        ' matching one full block of bytes.
        Dim u16HalfBlockSize As Int32 = BlockSize / 2
        Dim StartByteAddr As Integer
        Dim u8Data1SendPkt() As Byte = Nothing

        Try
            'if count WriteConfigurationTable packet in half block size( 16 word)
            If (u16StartByteOffset Mod 2 > 0) Then
                ' Odd offsets are refused because the device is addressed in 16-bit words. This
                ' message appears even when DisableMessage is True.
                ErrorCode = 99
                MessageBox.Show(MLString.ml_string(1493, "Indirizzo non allineato a 16 bit"), _
                               MLString.ml_string(1494, "TC Scrittura Tabella Configurazione"), _
                                           MessageBoxButtons.OK, MessageBoxIcon.Error)

                Return False
            End If
            ' Exact, because the offset was checked to be even: byte offset 10 becomes word
            ' address 5.
            StartByteAddr = u16StartByteOffset / 2

            ' Bytes still to send. It drives the tail-block size and drops by BlockSize after each
            ' successful block.
            u16lastWrCounter = au8WrDataPacket.Length

            ' The upper bound is the word address of the last data byte. For an odd length, the
            ' last word holds one byte: 5 bytes at word 0 give a bound of 0 + 4 \ 2 = 2.
            For u16StartAddr = StartByteAddr To StartByteAddr + (au8WrDataPacket.Length - 1) \ 2 Step u16HalfBlockSize
                'compute block size and position pointer for writing (data filed of Data1 of WriteConfiguration)
                If (u16lastWrCounter < BlockSize) Then BlockSize = u16lastWrCounter
                ' The send buffer is re-sized for each block, so the tail block holds exactly the
                ' remaining bytes.
                ReDim u8Data1SendPkt(BlockSize - 1)
                For u8i = 0 To BlockSize - 1
                    ' The word distance from the start, times 2, gives the byte index of the
                    ' block's first byte in the caller's array.
                    u8Data1SendPkt(u8i) = au8WrDataPacket((u16StartAddr - StartByteAddr) * 2 + u8i)
                Next
                'write block of configuration table calling this TC 13.1
                If (TC_13_1_WriteConfigTable(u16StartAddr, _
                                            BlockSize, _
                                            u8Data1SendPkt, _
                                            ErrorCode, _
                                            DisableMessage) = False) Then
                    ' ErrorCode keeps the code set by the failing block, so the caller can see why
                    ' the write stopped.
                    Return False
                End If
                'compute pointer for next packet
                u16lastWrCounter = u16lastWrCounter - BlockSize
            Next
            ' Reached only when every block was sent and its reply validated.
            Return True
        Catch ex As Exception
            'log any erros.
            g_CTraceLog.TraceException(ex, True)
            ' Any exception, such as a null data array, is logged and reported as failure.
            ' ErrorCode then keeps its last value.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 13.1	WriteConfigTable
    ''' Function that write the configuration table.
    ''' </summary>
    ''' <param name="StartAddr">Start address of memory</param>
    ''' <param name="BlockSize">Block size</param>
    ''' <param name="DataPacket">Data packet</param>
    ''' <param name="ErrorCode">Error code</param>
    ''' <param name="DisableMessage">Disabilita i messaggi di errore</param>
    ''' <returns>succesfully execution</returns>
    Public Function TC_13_1_WriteConfigTable(ByVal StartAddr As Integer, _
                                             ByVal BlockSize As Integer, _
                                             ByVal DataPacket() As Byte, _
                                             Optional ByRef ErrorCode As CTMTC.e_TMTC_ERRORCODES = 99, _
                                             Optional ByVal DisableMessage As Boolean = False) As Boolean
        ' Fixed size for now. It is re-dimensioned below to fit the data.
        Dim u8Data1SendPkt(1) As Byte
        Dim u8TMReceivedDataPacket() As Byte = Nothing
        Dim RequestMachine As New CTMTC
        Dim StrMsgTitle As String = MLString.ml_string(1495, "Scrivi Configurazione")
        Dim tc_StartAddr(1) As Byte
        ' Doubles the word address back into a byte offset for the packet header: word 21 becomes
        ' byte offset 42. Int16ToBytes splits it into tc_StartAddr(1) and tc_StartAddr(0).
        SEUTILS.CUtils.Int16ToBytes(StartAddr * 2, tc_StartAddr(1), tc_StartAddr(0))

        Dim tc_BlockSize As Byte
        tc_BlockSize = BlockSize
        ' Holds two header bytes plus the data: a 32-byte block gives indices 0..33, which is 34
        ' bytes.
        ReDim u8Data1SendPkt(0 To 0 + 1 + DataPacket.Length)

        ' The address goes in bytes 0 and 1, in the order Int16ToBytes filled tc_StartAddr.
        u8Data1SendPkt(0) = tc_StartAddr(0)
        u8Data1SendPkt(1) = tc_StartAddr(1)

        ' The data follows the header unchanged, starting at index 2.
        For i As Integer = 0 To DataPacket.GetUpperBound(0)
            u8Data1SendPkt(2 + i) = DataPacket(i)
        Next

        ' Sends the packet as command 209 on the interface's current channel and waits for the
        ' reply packet. The reply is returned in u8TMReceivedDataPacket, and a non-zero result
        ' means the exchange failed.
        ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, _
                                              209, _
                                              u8Data1SendPkt, _
                                              u8TMReceivedDataPacket, _
                                              StrMsgTitle, _
                                              0, _
                                              True, _
                                              0, _
                                              0)

        ' On a send failure the reply is not checked at all. The message is shown only when
        ' DisableMessage is False.
        If ErrorCode <> 0 Then
            If Not DisableMessage Then
                MessageBox.Show(MLString.ml_string(1497, "Scrittura Configurazione Fallita a causa di: ") & ErrorCode.ToString, StrMsgTitle)
            End If
            Return False
        End If

        'Verify the reveived TM Packet
        ErrorCode = CTMTC.TMTC_ValidateProcessTM(17, _
                                                 u8TMReceivedDataPacket, _
                                                 DataPacket, _
                                                 True)

        ' ErrorCode now holds the validation result. The reply was checked against the data just
        ' sent, so a device answer that differs from the written block counts as failure.
        If ErrorCode <> 0 Then
            If Not DisableMessage Then
                MessageBox.Show(MLString.ml_string(1498, "Scrittura Configurazione Fallita dovuta alla ricezione di una risposta non valida"), _
                                 StrMsgTitle)
            End If
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Chooses a decoder by the configuration table file name. Names are checked in order: first
    ''' exact names, then names that contain a prefix. One name can therefore only reach the first
    ''' branch that matches it. Several device variants that share a firmware layout go to the same
    ''' decoder. The decoded values reach the caller through the ByRef stConfigTable.
    ''' </summary>
    Public Function ConvertByteArray_TO_CONFIGTABLE(ByVal stDeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR, _
                                                    ByVal au8buffer() As Byte, _
                                                   ByRef stConfigTable As t_JUST868_CONFIG_INFO) As Boolean

        Dim StrConfigFileName As String = ""
        Dim boResult As Boolean = False

        Try

            ' Fills StrConfigFileName from the descriptor with the ".csv" extension. This name is
            ' the only key used to pick the decoder.
            CSeCommons.CDevice.GetConfigTableFilenameFromDeviceDescriptor(stDeviceDescriptor, StrConfigFileName, ".csv")

            ' FW0001 names for both M03 and M04 share one layout.
            If StrConfigFileName = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0001XX.csv" Or _
                StrConfigFileName = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0001XX.csv" Then

                boResult = ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0001XX(au8buffer, stConfigTable)

            ElseIf StrConfigFileName = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0002XX.csv" Then
                boResult = ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0002XX(au8buffer, stConfigTable)

            ElseIf StrConfigFileName = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0003XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0003XX.csv" Then
                boResult = ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0003XX(au8buffer, stConfigTable)

            ElseIf StrConfigFileName = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0004XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0004XX.csv" Then
                boResult = ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0004XX(au8buffer, stConfigTable)

            ElseIf StrConfigFileName = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0005XX.csv" Or _
                   StrConfigFileName = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0005XX.csv" Or _
                   StrConfigFileName = "CONFIGTABLE_F01T01M05_SW0010Z00191_FW0005XX.csv" Or _
                   StrConfigFileName = "CONFIGTABLE_F01T01M06_SW0010Z00192_FW0005XX.csv" Then
                boResult = ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0005XX(au8buffer, stConfigTable)

            ElseIf StrConfigFileName = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0006XX.csv" Or _
                StrConfigFileName = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0006XX.csv" Or _
                StrConfigFileName = "CONFIGTABLE_F01T01M05_SW0010Z00191_FW0006XX.csv" Or _
                StrConfigFileName = "CONFIGTABLE_F01T01M06_SW0010Z00192_FW0006XX.csv" Then
                boResult = ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0006XX(au8buffer, stConfigTable)

            ElseIf StrConfigFileName = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0007XX.csv" Or _
                StrConfigFileName = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0007XX.csv" Or _
                StrConfigFileName = "CONFIGTABLE_F01T01M05_SW0010Z00191_FW0007XX.csv" Or _
                StrConfigFileName = "CONFIGTABLE_F01T01M06_SW0010Z00192_FW0007XX.csv" Then
                boResult = ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0007XX(au8buffer, stConfigTable)

            ElseIf (StrConfigFileName = "CONFIGTABLE_F01T01M03_SW10Z101_A___FW0008XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M04_SW10Z102_A___FW0008XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M05_SW10Z191_A___FW0008XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M06_SW10Z192_A___FW0008XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M06_SW10Z192_A___FW0008XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M03_SW10Z101_A___FW0009XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M04_SW10Z102_A___FW0009XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M03_SW10Z101_A___FW0010XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M04_SW10Z102_A___FW0010XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M07_SW69Z001_____FW0000XX.csv" Or _
                    StrConfigFileName = "CONFIGTABLE_F01T01M08_SW69Z001_____FW0000XX.csv" _
                  ) Then
                ' FW0008, FW0009 and FW0010 names, plus the M07/M08 FW0000 names, are all decoded
                ' with the same layout.
                boResult = ConvertByteArray_TO_CONFIGTABLE_F01T01M03_SW10Z101_A_FW0008XX(au8buffer, stConfigTable)

            ElseIf StrConfigFileName.Contains(DEFAULT_CONFIGTABLE_F01T01M07_SW132A) Or _
                    StrConfigFileName.Contains(DEFAULT_CONFIGTABLE_F01T01M08_SW132A) Then
                ' Matched by substring, so any file name containing either default prefix goes
                ' here, whatever firmware suffix follows.
                boResult = ConvertByteArray_TO_CONFIGTABLE_F01T01M07_SW132A_FW0001XX(au8buffer, stConfigTable)

            ElseIf (StrConfigFileName.Contains("CONFIGTABLE_F01T01M11_SW132A") Or _
                    StrConfigFileName.Contains("CONFIGTABLE_F01T01M12_SW132A") Or _
                    StrConfigFileName.Contains("CONFIGTABLE_F01T01M11_SW171") Or _
                    StrConfigFileName.Contains("CONFIGTABLE_F01T01M12_SW171") Or _
                    StrConfigFileName.Contains("CONFIGTABLE_F01T01M11_SW197") Or _
                    StrConfigFileName.Contains("CONFIGTABLE_F01T01M12_SW197")) Then
                ' M11 and M12 names for three software prefixes share one decoder, also matched by
                ' substring.
                boResult = ConvertByteArray_TO_CONFIGTABLE_F01T01M11_SW132A_FW0002XX(au8buffer, stConfigTable)

            Else
                ' An unknown file name is reported and gives False, and stConfigTable is left
                ' untouched.
                MessageBox.Show(MLString.ml_string(1499, "Versione della Tabella di Configurazione") & StrConfigFileName & " " & MLString.ml_string(1500, "mancante"), _
                                    MLString.ml_string(1501, "Errore Interno"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                boResult = False
            End If

            Return boResult

        Catch ex As Exception
            ' A thrown exception is logged rather than shown, unlike the unknown-name case above.
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Decodes the FW0001 layout by moving one byte cursor through the buffer in a fixed order.
    ''' Fields land at these byte positions: serial 0..7, TradOffset 10, TambOffset 12, MRFI fields
    ''' 42..50, RTU_IDX 64, RTU_IDENT 66..85, RTU_UTEN 86..105, radio fields 106..112, ESE 114..115,
    ''' floats 116..167, INST_DATE 168..173, CODICE_INST 174..177, RTU_REG 178, RTU_Slot 179. The
    ''' buffer must hold at least 180 bytes. A shorter one throws partway through, leaving the
    ''' earlier fields already filled in.
    ''' </summary>
    Public Function ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0001XX(ByVal DataPacket() As Byte, _
                                                    ByRef stJUSTConfigTable As t_JUST868_CONFIG_INFO) As Boolean
        Try
            Dim u16OffSet As Integer = 0
            Dim CUtils As New CUtils
            Dim StrTempConv As String
            'RTU S/N
            stJUSTConfigTable.stFactoryTable.RTU_SN = "" 'ASSET 
            For u16NumCh As Integer = 0 To 7
                ' A zero byte becomes a space, so the Trim after the loop removes NUL padding at
                ' either end. Other bytes are taken as character codes through Chr.
                If DataPacket(u16OffSet) = 0 Then StrTempConv = " " Else StrTempConv = Chr(DataPacket(u16OffSet))
                stJUSTConfigTable.stFactoryTable.RTU_SN = stJUSTConfigTable.stFactoryTable.RTU_SN & StrTempConv
                u16OffSet = u16OffSet + 1
            Next u16NumCh
            ' Eight bytes read, so the cursor is now at 8. The next two unused bytes move it to
            ' 10.
            stJUSTConfigTable.stFactoryTable.RTU_SN = Trim(stJUSTConfigTable.stFactoryTable.RTU_SN)
            'PCB_V

            u16OffSet = u16OffSet + 1
            'Not Used
            u16OffSet = u16OffSet + 1
            'TradOFFSET
            stJUSTConfigTable.stFactoryTable.u16TradOffset = CUtils.ConvertBytesToInt16(DataPacket(u16OffSet + 1), DataPacket(u16OffSet))
            ' A 16-bit field takes two bytes, so the cursor moves twice. The byte at offset+1 is
            ' passed to the converter first.
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'TambOFFSET
            stJUSTConfigTable.stFactoryTable.u16TambOffset = CUtils.ConvertBytesToInt16(DataPacket(u16OffSet + 1), DataPacket(u16OffSet))
            ' Cursor now at 14. The single-byte increments that follow skip fields this layout
            ' does not decode, up to byte 42.
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'LCD_ERR
            u16OffSet = u16OffSet + 1
            'LCD_DT
            u16OffSet = u16OffSet + 1
            'LCD_MT
            u16OffSet = u16OffSet + 1
            'LCD_VL
            u16OffSet = u16OffSet + 1
            'LCD_CL
            u16OffSet = u16OffSet + 1
            'LCD_TN
            u16OffSet = u16OffSet + 1
            'LCD_TZ1
            u16OffSet = u16OffSet + 1
            'LCD_TZ2
            u16OffSet = u16OffSet + 1
            'Not used
            u16OffSet = u16OffSet + 1
            'Not used
            u16OffSet = u16OffSet + 1
            'tamb polarity
            u16OffSet = u16OffSet + 1
            'trad polarity
            u16OffSet = u16OffSet + 1
            ' These sixteen increments take the cursor from 26 to 42, where the MRFI fields begin.
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'MRFI_CfgNetAddr
            stJUSTConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(u16OffSet)
            ' Cursor 43, where the packet length is read.
            u16OffSet = u16OffSet + 1
            'MRFI_CfgPackLenght
            stJUSTConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1
            'MRFI_CfgMyAddr
            stJUSTConfigTable.stFactoryTable.MRFI_CfgMyAddr = CUtils.ConvertBytesToUint16(DataPacket(u16OffSet + 1), DataPacket(u16OffSet))
            ' MyAddr used bytes 44 and 45. The cursor now reaches 46.
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'MRFI_CfgRF
            stJUSTConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1
            ' MRFI_CfgCh
            stJUSTConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1
            'MRFI_CfgCarrSense
            stJUSTConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(u16OffSet)
            ' Two consecutive bytes, 48 and 49, are both read into MRFI_CfgCarrSense. The value
            ' from byte 49 is the one kept.
            u16OffSet = u16OffSet + 1
            'MRFI_CfgCarrSense
            stJUSTConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1
            'CONFIG_1
            stJUSTConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(u16OffSet)
            ' IsSniffer came from byte 50. The next two steps skip bytes 51 through 63, which puts
            ' the cursor at 64.
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            ' Together with the line above, takes the cursor to 64, the RTU index.
            u16OffSet = u16OffSet + 12
            'RTU_IDX
            stJUSTConfigTable.u16RTUidx = CUtils.ConvertBytesToUint16(DataPacket(u16OffSet + 1), DataPacket(u16OffSet))
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'RTU_IDENT
            stJUSTConfigTable.RTU_IDENT = ""
            ' Twenty bytes, 66..85, decoded the same way as the serial number.
            For u16NumCh As Integer = 0 To 19
                If DataPacket(u16OffSet) = 0 Then StrTempConv = " " Else StrTempConv = Chr(DataPacket(u16OffSet))
                stJUSTConfigTable.RTU_IDENT = stJUSTConfigTable.RTU_IDENT & StrTempConv
                u16OffSet = u16OffSet + 1
            Next u16NumCh
            stJUSTConfigTable.RTU_IDENT = Trim(stJUSTConfigTable.RTU_IDENT)
            'RTU_UTEN
            stJUSTConfigTable.RTU_UTEN = ""
            ' Twenty bytes, 86..105.
            For u16NumCh As Integer = 0 To 19
                If DataPacket(u16OffSet) = 0 Then StrTempConv = " " Else StrTempConv = Chr(DataPacket(u16OffSet))
                stJUSTConfigTable.RTU_UTEN = stJUSTConfigTable.RTU_UTEN & StrTempConv
                u16OffSet = u16OffSet + 1
            Next u16NumCh
            stJUSTConfigTable.RTU_UTEN = Trim(stJUSTConfigTable.RTU_UTEN)
            'RADIO1_NA
            stJUSTConfigTable.RADIO1_NA = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1
            'RADIO1_CH
            stJUSTConfigTable.RADIO1_CH = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1
            'RADIO1_DEST
            stJUSTConfigTable.RADIO1_DEST = CUtils.ConvertBytesToUint16(DataPacket(u16OffSet + 1), DataPacket(u16OffSet))
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'RADIO1_MY
            stJUSTConfigTable.RADIO1_MY = CUtils.ConvertBytesToUint16(DataPacket(u16OffSet + 1), DataPacket(u16OffSet))
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'RADIO1_PWR
            stJUSTConfigTable.RADIO1_PWR = DataPacket(u16OffSet)
            ' PWR came from byte 112. Byte 113 is skipped.
            u16OffSet = u16OffSet + 1
            'not used
            u16OffSet = u16OffSet + 1
            'ESE_M
            stJUSTConfigTable.ESE_M = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1
            'ESE_G
            stJUSTConfigTable.ESE_G = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1
            'EXP
            Dim fTemp As Single
            ' A 4-byte float read from 116..119. The bytes are passed from highest index to
            ' lowest, and the cursor then moves by four.
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.EXP = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'Kq60
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            ' Each following float takes the next four bytes: Kq60 120, Kc1 124, Kc2 128, X0 132.
            stJUSTConfigTable.Kq60 = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'Kc1
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.Kc1 = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'Kc2
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.Kc2 = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'X0
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.X0 = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'F0...F7
            ReDim Preserve stJUSTConfigTable.F(7)
            'F0 -----------------------------------------------------------------------------------
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            ' F was resized to eight elements, keeping existing values. F(0)..F(7) read 136..167,
            ' four bytes each.
            stJUSTConfigTable.F(0) = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            '--------------------------------------------------------------------------------------
            'F1
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.F(1) = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'F2
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.F(2) = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'F3
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.F(3) = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'F4
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.F(4) = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'F5
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.F(5) = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'F6
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.F(6) = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'F7
            fTemp = CUtils.ConvertBytesToFloat(DataPacket(u16OffSet + 3), DataPacket(u16OffSet + 2), DataPacket(u16OffSet + 1), DataPacket(u16OffSet), -1)
            stJUSTConfigTable.F(7) = fTemp
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            u16OffSet = u16OffSet + 1
            'INST_DATE
            stJUSTConfigTable.INST_DATE = ""
            ' Six bytes, 168..173, padded and trimmed like the other strings.
            For u16NumCh As Integer = 0 To 5
                If DataPacket(u16OffSet) = 0 Then StrTempConv = " " Else StrTempConv = Chr(DataPacket(u16OffSet))
                stJUSTConfigTable.INST_DATE = stJUSTConfigTable.INST_DATE & StrTempConv
                u16OffSet = u16OffSet + 1
            Next u16NumCh
            stJUSTConfigTable.INST_DATE = Trim(stJUSTConfigTable.INST_DATE)

            'CODICE_INST
            stJUSTConfigTable.CODICE_INST = ""
            ' Four bytes, 174..177.
            For u16NumCh As Integer = 0 To 3
                If DataPacket(u16OffSet) = 0 Then StrTempConv = " " Else StrTempConv = Chr(DataPacket(u16OffSet))
                stJUSTConfigTable.CODICE_INST = stJUSTConfigTable.CODICE_INST & StrTempConv
                u16OffSet = u16OffSet + 1
            Next u16NumCh
            stJUSTConfigTable.CODICE_INST = Trim(stJUSTConfigTable.CODICE_INST)
            'RTU_REG
            stJUSTConfigTable.RTU_REG = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1
            'RTU_Slot
            stJUSTConfigTable.RTU_Slot = DataPacket(u16OffSet)
            u16OffSet = u16OffSet + 1

            Return True
        Catch ex As Exception
            ' Here an exception is shown to the user, not written to the trace log, and the result
            ' is False.
            MessageBox.Show(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the whole configuration from the device through ReadConfiguration, showing the wait
    ''' cursor while it runs. The start address and table bytes come back through the ByRef
    ''' arguments. The two packet counters and the error code stay local and are discarded.
    ''' </summary>
    Public Function ExecuteDownloadConfiguration(ByVal stDeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR, _
                                             ByRef u16ConfigTableStartAddr As UInt16, _
                                             ByRef au8ConfigTable() As Byte) As Boolean
        Try
            Dim StrCurFormTitle As String = MLString.ml_string(1502, "Lettura Configurazione")
            Dim ErrorCode As CTMTC.e_TMTC_ERRORCODES = 0
            Dim u16LastSpRx As UInt16 = 0
            Dim u16LastNpRx As UInt16 = 0
            Dim boResult As Boolean

            Cursor.Current = Cursors.WaitCursor
            ' boResult is ReadConfiguration's own result, returned unchanged.
            boResult = ReadConfiguration(stDeviceDescriptor, u16LastSpRx, u16LastNpRx, u16ConfigTableStartAddr, au8ConfigTable, ErrorCode)

            Return boResult

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Packs the production test request into a fresh 33-byte buffer (indices 0..32). If the serial
    ''' number gives 8 bytes, the layout is: flag 0, serial 1..8, TradOffset 9..10, TambOffset
    ''' 11..12, LCD on 13, LCD chars 14..19, points 20, sleep 21, radio on 22, NID 23..24, TM button
    ''' 25, NA 26, CH 27, PL 28. Bytes 29..32 stay zero.
    ''' </summary>
    Public Function ConvertProductionTestTC2ByteArray(ByRef au8buffer() As Byte, _
                                                      ByVal stProductTest As t_PRODUCTION_TEST_TC) As Boolean
        Dim CUtils As New CUtils
        Dim j As Integer
        Dim i As Integer
        Dim bVett() As Byte = Nothing
        ' Replaces whatever array the caller passed with a zeroed one. Unfilled bytes are
        ' therefore 0.
        ReDim au8buffer(32)
        j = 0

        ' Convert.ToByte turns a Boolean into 1 or 0.
        au8buffer(j) = Convert.ToByte(stProductTest.boWriteFactoryTable)
        j = j + 1

        'manda solo 8 char compreso il tappo \0
        CUtils.ConvertOneStringToByteArray(stProductTest.SerialNumber, bVett, True, 8)
        For i = 0 To bVett.Length - 1
            au8buffer(j) = bVett(i)
            j = j + 1
        Next

        ' The higher index, j + 1, is passed first, the same order the decoder reads.
        CUtils.ConvertInt16ToBytes(stProductTest.TradOffset, au8buffer(j + 1), au8buffer(j))
        j = j + 1
        j = j + 1

        CUtils.ConvertInt16ToBytes(stProductTest.TambOffset, au8buffer(j + 1), au8buffer(j))
        j = j + 1
        j = j + 1

        au8buffer(j) = Convert.ToByte(stProductTest.boLCDon)
        j = j + 1

        ' Exactly six LCD character bytes are required. On a mismatch the function returns False
        ' with the buffer only partly filled.
        If Not (stProductTest.LCDchars.Length = 6) Then
            MessageBox.Show("Invalid Number of LCD Chars")
            Return False
        Else
            For i = 0 To stProductTest.LCDchars.Length - 1
                au8buffer(j) = stProductTest.LCDchars(i)
                j = j + 1
            Next
        End If

        ' Convert.ToByte throws for a value outside 0..255. No handler exists in this function, so
        ' the exception reaches the caller.
        au8buffer(j) = Convert.ToByte(stProductTest.LCDPoints)

        j = j + 1

        au8buffer(j) = Convert.ToByte(stProductTest.boForceSleep)
        j = j + 1


        au8buffer(j) = Convert.ToByte(stProductTest.boRadioOn)
        j = j + 1
        ' Two bytes, 23 and 24 in the 8-byte serial case, with the higher index passed first.
        CUtils.ConvertUint16ToBytes(stProductTest.u16RadioNID, au8buffer(j + 1), au8buffer(j))
        j = j + 1
        j = j + 1

        au8buffer(j) = Convert.ToByte(stProductTest.boForceTMbutton)
        j = j + 1

        au8buffer(j) = Convert.ToByte(stProductTest.u8RadioNA)
        j = j + 1
        au8buffer(j) = Convert.ToByte(stProductTest.u8RadioCH)
        j = j + 1

        ' A 16-bit value is stored in one byte. Convert.ToByte throws OverflowException when it
        ' exceeds 255.
        au8buffer(j) = Convert.ToByte(stProductTest.u16RadioPL)
        j = j + 1

        ' True means the layout was completely filled. The buffer itself reaches the caller
        ' through the ByRef au8buffer.
        Return True
    End Function

#End Region 'COMMANDS
End Class
#End Region
