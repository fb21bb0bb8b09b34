' Converts a JUST868 device configuration between a raw byte image and the t_JUST868_CONFIG_INFO
' structure, in both directions. The reader walks a received packet with a single byte cursor. It
' takes factory fields from the start of the packet and, from offset 64 onward, the user
' configuration. The writer builds that user block on its own: it fills the buffer with 0xFF
' first, packs the fields from index 0 and reports 0x40 as the device address the block belongs
' at. Both sides pair bytes the same way for 16-bit and float values and use the same codes for
' the metering-principle pair, the tamper flag and the password filler; the writer's layout also
' carries Betac1 and Betac2, which the reader does not parse.
Imports SEUTILS.CUtils
Imports CSeCommons.Parsing.CParser
Imports CSeCommons.DataConversion
Imports System.IO.Ports
Imports System.IO

Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868

#Region "Programming relevant Area Definition"

#End Region

#Region "ConfigTable structure definition - EVERY Change need to be propagated also to the DeviceIntegration_DLL"
#End Region 'Configuration Structure

#Region "Conversion from Bulk to Config Table"


    ''' <summary>
    ''' Conversion from Bulk to structure t_JUST868_CONFIG_INFO 
    '''     - WARNING : applicable only for F01T01M08_SW0010Z00101_FW0003XX, GIUSTO with
    '''                 DiagStart at ADDR=0x40+... (the Conversion of Table at Address = 0
    '''                 is done BEFORE!
    ''' </summary>
    ''' <param name="DataPacket">received char stream</param>
    ''' <param name="stConfigTable">returned structure with extracted elements</param>
    ''' <returns>true = ok, false = error</returns>
    ''' <remarks>a full description of the data packet can be fond in
    '''      ProgSW080010_GoTo_FW_DEV_SRC_FILE_DICT\Firmware\DOC</remarks>
    Public Function ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0002XX(
                ByVal DataPacket() As Byte, _
                ByRef stConfigTable As t_JUST868_CONFIG_INFO _
           ) As Boolean
        ' Any failure, most often an index past the end of a packet shorter than the 188 bytes
        ' this walk consumes, lands in the Catch below. Fields already assigned to the ByRef
        ' stConfigTable before the failure stay in place.
        Try

            ' The result starts as True and only the Catch turns it to False, so reaching the end
            ' of the walk means success.
            ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0002XX = True

            ' intPos is the single read cursor and every field advances it by exactly its own
            ' width, so inserting or removing a field shifts every later offset.
            Dim intPos As Integer = 0
            Dim objUtils As New SEUTILS.CUtils '

            ' FACTORY_DATA
            Dim strData As String
            Dim intI As Integer
            '
            'SN04_RTU_SN
            '
            stConfigTable.stFactoryTable.RTU_SN = ""
            ' Offsets 0 to 7 form the serial number. NUL bytes become spaces so the Trim below
            ' strips NUL padding at either end; for example, bytes 41 42 00 00 00 00 00 00 give
            ' "AB", while a NUL between two characters stays as an interior space.
            For intI = 0 To 7
                If (DataPacket(intPos) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(intPos))
                End If
                stConfigTable.stFactoryTable.RTU_SN = stConfigTable.stFactoryTable.RTU_SN & strData
                intPos = intPos + 1
            Next
            stConfigTable.stFactoryTable.RTU_SN = Trim(stConfigTable.stFactoryTable.RTU_SN)
            '
            ' MRFI_CfgAUXADC tbd
            '
            intPos = intPos + 2
            '
            ' Airborne Sensor T Offset BadCheckSumOffset of SN29
            '
            stConfigTable.stFactoryTable.u16TradOffset = ConvertBytesToInt16(DataPacket(intPos + 1), DataPacket(intPos))
            ' Offsets 8 and 9 were skipped just above, so the T offset came from 10 and 11. The
            ' byte at the higher offset is passed as the first argument, the same pairing the
            ' writer uses with ConvertUint16ToBytes.
            intPos += 2
            ' 
            ' CH02_Tamb Offset (used only on SN29)
            '
            stConfigTable.stFactoryTable.u16TambOffset = ConvertBytesToInt16(DataPacket(intPos + 1), DataPacket(intPos))
            ' The Tamb offset came from offsets 12 and 13; after this step and the 28-byte skip
            ' that follows, the cursor reaches 42, where the network parameters begin.
            intPos += 2
            '
            ' ModbusInfo_t, TAG_AppInfo and radio register configuration are skipped
            intPos = intPos + 28

            'typedef struct
            '{
            '    uint8_t           MRFI_CfgNetAddr;
            stConfigTable.stFactoryTable.MRFI_CfgNetAddr = DataPacket(intPos)
            ' MRFI_CfgNetAddr was taken from offset 42; MRFI_CfgPackLenght comes next from 43.
            intPos = intPos + 1

            '    uint8_t           MRFI_CfgPackLenght;
            stConfigTable.stFactoryTable.MRFI_CfgPackLenght = DataPacket(intPos)
            intPos = intPos + 1

            '    // ID number for this particular node
            '    uint16_t          MRFI_CfgMyAddr;
            stConfigTable.stFactoryTable.MRFI_CfgMyAddr = ConvertBytesToUint16(DataPacket(intPos + 1), DataPacket(intPos))
            ' MRFI_CfgMyAddr spans offsets 44 and 45 and is read unsigned, unlike the two offsets
            ' above, which are read as signed 16-bit values.
            intPos = intPos + 2

            '    uint8_t           MRFI_CfgRF;
            'IDX for FW functional version MRFI_CfgRF=0x01 for 868.95
            'IDX for FW Factory version MRFI_CfgRF=0x01 for 868.325
            stConfigTable.stFactoryTable.MRFI_CfgRF = DataPacket(intPos)
            intPos = intPos + 1
            '
            '    uint8_t           MRFI_CfgCh;
            stConfigTable.stFactoryTable.MRFI_CfgCh = DataPacket(intPos)
            intPos = intPos + 1
            '
            '#ifdef MRFI_RX_IDLE_CARR_SENSE
            '    uint8_t           MRFI_CfgCarrSense[SIZEOF_MRFI_CfgCarrSense];
            '#endif
            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(intPos)
            intPos = intPos + 1
            stConfigTable.stFactoryTable.MRFI_CfgCarrSense = DataPacket(intPos)
            intPos = intPos + 1
            '
            '#ifdef MRFI_IntrModeCC1100PktSniffer_compile_flag
            '    bool              MRFI_IsSniffer;
            stConfigTable.stFactoryTable.MRFI_IsSniffer = DataPacket(intPos)
            ' MRFI_IsSniffer came from offset 50. With the spare byte and the 12-byte
            ' matched_50Ohms block skipped next, the cursor lands on 64, which is the 0x40 start
            ' address the writer reports for its block.
            intPos = intPos + 1
            '
            '} MRFI_CfgNetParam_t;

            intPos = intPos + 1
            'typedef struct
            '{
            '    /*-[RF-Banding]----------------------------------------------*/
            '    matched_50Ohms_t matched_50Ohms;

            intPos = intPos + 12

            'STORE_TO_BOOT_VECTOR_TYPE
            'NET_CfgJust_t

            '     /*-[Scope Network configuration for this board]----------------------------------------------*/
            '    /* use JUSTSCOPE  - mandatory */
            '    uint16_t     RTU_JustIdx;
            stConfigTable.u16RTUidx = ConvertBytesToUint16(DataPacket(intPos + 1), DataPacket(intPos))
            ' RTU_JustIdx at offsets 64 and 65 is the first field of the block the writer
            ' produces, where it sits at buffer index 0.
            intPos = intPos + 2


            '    /*-[ID_RTU info - visible trough SCOPE]------------------------------------------------*/
            '    /*  identificativo stringa di 20 caratteri
            '     *  NULL terminate the string.
            '     */
            '    uint8_t RTU_IDENT[20];
            stConfigTable.RTU_IDENT = ""
            ' RTU_IDENT takes 20 bytes, offsets 66 to 85, decoded with the same NUL-to-space and
            ' Trim rule as the serial number.
            For intI = 0 To 19
                If (DataPacket(intPos) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(intPos))
                End If
                stConfigTable.RTU_IDENT = stConfigTable.RTU_IDENT & strData
                intPos = intPos + 1
            Next
            stConfigTable.RTU_IDENT = Trim(stConfigTable.RTU_IDENT)

            '    char RTU_UTENTE[20];
            stConfigTable.RTU_UTEN = ""
            ' RTU_UTEN takes the next 20 bytes, offsets 86 to 105.
            For intI = 0 To 19
                If (DataPacket(intPos) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(intPos))
                End If
                stConfigTable.RTU_UTEN = stConfigTable.RTU_UTEN & strData
                intPos = intPos + 1
            Next
            stConfigTable.RTU_UTEN = Trim(stConfigTable.RTU_UTEN)
            ' /*numero abbonato SENZA il punto che lo precede e quello centrale RTU_NA[5]={"  "," "," ","-",NUL}*/
            ' char RTU_NA[5];
            '    uint8_t RADIO1_NA;
            stConfigTable.RADIO1_NA = DataPacket(intPos)
            ' RADIO1_NA was read at offset 106; RADIO1_CH follows at 107.
            intPos = intPos + 1
            '    uint8_t RADIO1_CH;
            stConfigTable.RADIO1_CH = DataPacket(intPos)
            intPos = intPos + 1
            '
            ' /*numero radio del gateway RADIO1_DEST=(2 byte ...)-->(1dig,1dig,1dig,1dig,1dig)*/
            '    uint16_t RADIO1_DEST;
            stConfigTable.RADIO1_DEST = ConvertBytesToUint16(DataPacket(intPos + 1), DataPacket(intPos))
            ' RADIO1_DEST at 108 and 109, and RADIO1_MY at 110 and 111, use the same byte pairing
            ' as the writer's ConvertUint16ToBytes calls.
            intPos = intPos + 2


            ' /*numero radio della periferica RADIO1_MY=(2 byte ...)-->(1dig,1dig,1dig,1dig,1dig)*/
            '    uint16_t RADIO1_MY;
            stConfigTable.RADIO1_MY = ConvertBytesToUint16(DataPacket(intPos + 1), DataPacket(intPos))
            intPos = intPos + 2


            '    int8_t  RADIO1_PWR;
            stConfigTable.RADIO1_PWR = DataPacket(intPos)
            ' RADIO1_PWR is at 112. The next byte, 113, is the one the writer always fills with
            ' 255, and it is skipped here without being checked.
            intPos = intPos + 1

            ' HardCoded byte
            intPos = intPos + 1


            '    /*-[PARAMETERS FOR PS CONVERSION]------------------------------------------------*/
            '    /*
            '     * Modo:      HOOKUP always >>  FILO EXT.(yes)  / DC    (no)
            '     * Tipo:      CORRENTE
            '     * Scala 1:  3.00 MCubi
            '     */
            '    uint8_t ESE_M;
            stConfigTable.ESE_M = DataPacket(intPos)
            ' ESE_M and ESE_G occupy offsets 114 and 115.
            intPos = intPos + 1

            '    uint8_t ESE_G;
            stConfigTable.ESE_G = DataPacket(intPos)
            intPos = intPos + 1

            '    float   EXP;    /* esponente riduzione scala */
            Dim fTemp As Single = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                                      DataPacket(intPos + 1), DataPacket(intPos), -1)
            ' Each float is four bytes, passed highest offset first, mirroring the argument order
            ' of ConvertFloatToBytes in the writer; EXP covers offsets 116 to 119.
            stConfigTable.EXP = fTemp
            intPos += 4


            '    /*
            '     * funzione: Q=X(1-X)=K(Xm-X)Xm
            '     * uso:      per riscalda a 1.7 con Kq60 Km =(60%)
            '     */
            '    float Kq60;
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                        DataPacket(intPos + 1), DataPacket(intPos), -1)
            ' Kq60, Kc1, Kc2 and X0 follow back to back at offsets 120, 124, 128 and 132; no
            ' Betac1 or Betac2 values are read in this layout.
            stConfigTable.Kq60 = fTemp
            intPos += 4
            '    float Kc1;
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                        DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.Kc1 = fTemp
            intPos += 4

            '    float Kc2;
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                        DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.Kc2 = fTemp
            intPos += 4

            '    float X0;
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                        DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.X0 = fTemp
            intPos += 4

            ' /*
            '      CALIBRAZIONE F100 E F300
            '     */
            '    float F[8];
            ReDim Preserve stConfigTable.F(7)
            ' The ReDim Preserve just above guarantees eight slots for F. It creates the array
            ' when it is Nothing and keeps any existing values, so the indexed stores below cannot
            ' run past its end; the eight floats fill offsets 136 to 167.
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                       DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.F(0) = fTemp
            intPos += 4
            '    float F[8];
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                       DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.F(1) = fTemp
            intPos += 4
            '    float F[8];
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                       DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.F(2) = fTemp
            intPos += 4
            '    float F[8];
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                       DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.F(3) = fTemp
            intPos += 4
            '    float F[8];
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                       DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.F(4) = fTemp
            intPos += 4
            '    float F[8];
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                       DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.F(5) = fTemp
            intPos += 4
            '    float F[8];
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                       DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.F(6) = fTemp
            intPos += 4
            '    float F[8];
            fTemp = ConvertBytesToFloat(DataPacket(intPos + 3), DataPacket(intPos + 2), _
                                       DataPacket(intPos + 1), DataPacket(intPos), -1)
            stConfigTable.F(7) = fTemp
            intPos += 4

            ' ' date structure
            ' INST_DATE[6]={yY,yY,mM,mM,dD,hH}
            stConfigTable.INST_DATE = ""
            ' INST_DATE is six bytes at offsets 168 to 173, decoded as text with the same NUL and
            ' Trim handling.
            For intI = 0 To 5
                If (DataPacket(intPos) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(intPos))
                End If
                stConfigTable.INST_DATE = stConfigTable.INST_DATE & strData
                intPos = intPos + 1
            Next
            stConfigTable.INST_DATE = Trim(stConfigTable.INST_DATE)

            ' CODICE_INST[4] in the form of d,d,n,n
            stConfigTable.CODICE_INST = ""
            ' CODICE_INST is four bytes at offsets 174 to 177.
            For intI = 0 To 3
                If (DataPacket(intPos) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(intPos))
                End If
                stConfigTable.CODICE_INST = stConfigTable.CODICE_INST & strData
                intPos = intPos + 1
            Next
            stConfigTable.CODICE_INST = Trim(stConfigTable.CODICE_INST)


            '    /*ID cliente server*/
            '    uint8_t RTU_REG;
            stConfigTable.RTU_REG = DataPacket(intPos)
            ' RTU_REG is read at offset 178 and RTU_Slot next at 179.
            intPos = intPos + 1

            '    /*
            '       numero riferito agli ingressi digitali che hanno usufruito del domycloud
            '       RTU_Slot = 0 significa che nessuno lo ha fruito
            '       tale numero puo' assumere valor 1 e/o 2 o 3 a seconda della gestione del numero
            '       di ingressi digitali se e' adattato domycloud
            '       */
            '    uint8_t RTU_Slot;
            stConfigTable.RTU_Slot = DataPacket(intPos)
            intPos = intPos + 1

            'ePrincipleMode_t ePrincipleMode
            Dim pi1 As Byte
            Dim pi2 As Byte
            ' Offsets 180 and 181 form a two-byte code: FF FF is the default mode, 01 FF is single
            ' sensor and FF 01 is two sensor. Any other pair, for example 01 01 or 00 00, maps to
            ' UNKNWON.
            pi1 = DataPacket(intPos)
            intPos = intPos + 1
            pi2 = DataPacket(intPos)
            intPos = intPos + 1
            If ((pi1 = 255) And (pi2 = 255)) Then
                stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.DEFAULT_MODE
            ElseIf ((pi1 = 1) And (pi2 = 255)) Then
                stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.SINGLE_SENSOR
            ElseIf ((pi1 = 255) And (pi2 = 1)) Then
                stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.TWO_SENSOR
            Else
                stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.UNKNWON
            End If

            '     uint8_t activateTamperProtection;
            Dim u8Temp As Byte
            ' The tamper flag at offset 182 is True only for exactly 1; 0xFF, which the writer
            ' stores for False, and every other value read as False.
            u8Temp = DataPacket(intPos)
            intPos = intPos + 1
            If (u8Temp = 1) Then
                stConfigTable.boActivateTamperProtection = True
            Else
                stConfigTable.boActivateTamperProtection = False
            End If

            ' HardCoded byte
            intPos = intPos + 1

            ' ' BuildingPassword structure
            ' u8BuildingPassword[4]={psw, psw, psw, psw}
            '     uint8_t BuildingPassword
            stConfigTable.au8BuildingPassword = ""
            ' After skipping the byte at 183, which the writer fills with 255, the password takes
            ' offsets 184 to 187. bFlagOK drops to False if any of the four bytes is 0xFF, so the
            ' all-FF filler the writer emits when no password is to be written reads back with
            ' boWriteBuildingPassword False. A password such as 31 32 33 34 keeps it True.
            Dim bFlagOK As Boolean = True
            For intI = 0 To 3
                If (DataPacket(intPos) = 0) Then
                    strData = " "
                Else
                    strData = Chr(DataPacket(intPos))
                End If
                If (DataPacket(intPos) = 255) Then
                    bFlagOK = False
                End If
                stConfigTable.au8BuildingPassword = stConfigTable.au8BuildingPassword & strData
                intPos = intPos + 1
            Next
            stConfigTable.au8BuildingPassword = Trim(stConfigTable.au8BuildingPassword)
            ' The flag reflects only the 0xFF test, not whether the trimmed text is empty; bytes
            ' 00 00 00 00 give an empty password with the flag still True.
            stConfigTable.boWriteBuildingPassword = bFlagOK

            '
            'Set boUserConfig=true
            stConfigTable.boUserConfig = True

        Catch ex As Exception
            ' The error is shown to the user in a Windows Forms message box and the method then
            ' returns False. boUserConfig keeps its previous value, because its assignment is the
            ' last step of the Try.
            System.Windows.Forms.MessageBox.Show(ex.Message)

            ConvetByteArray_TO_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0002XX = False
        End Try

    End Function
#End Region

#Region "Conversion from JUST868 ConfigInfo to Bulk Data"

    ''' <summary>
    ''' Builds the user configuration block that the device holds from address 0x40. au8Buffer is
    ''' resized to 134 bytes and refilled, u16OffsetAddr receives 0x40, and the fields are packed
    ''' from index 0 in a fixed order with a single cursor. The method returns True once every field
    ''' is written, and False, after tracing the exception, if any step throws.
    ''' </summary>
    Private Function GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0003XX(ByVal stConfigTable As t_JUST868_CONFIG_INFO, _
            ByRef au8Buffer() As Byte, ByRef u16OffsetAddr As UInt16) As Boolean
        Try
            ' 0x40 is returned through u16OffsetAddr as the device address of buffer index 0; it
            ' equals the packet offset at which the reader above finds RTU_JustIdx.
            Dim u16ICTstartAddr As UInt16 = &H40

            ' 134 is the buffer length, not an address; the ReDim below sizes the array to indices
            ' 0 to 133.
            Dim u16ICTendAddr As UInt16 = 134
            Dim objUtils As New SEUTILS.CUtils
            ' This data structure is restricted to a maximum of 136 Bytes, splittad as:
            ' - 64 bytes for JUST Data Structure
            ' - 72 bytes for Giusto structure

            Dim au8Tmp() As Byte = Nothing
            ' Despite its name, u8Index is an Integer cursor into au8Buffer, and each step
            ' advances it by the width just written.
            Dim u8Index As Integer = 0
            '
            u16OffsetAddr = u16ICTstartAddr

            ' ReDim Preserve reuses the caller's array, creating one when it is Nothing and
            ' cutting or growing it to 134 bytes. The loop then sets every byte to 0xFF, so any
            ' position no field reaches leaves the method as 0xFF. With 20-byte strings, as the
            ' reader uses, the writes end at index 131, and indices 132 and 133 stay 0xFF.
            ReDim Preserve au8Buffer(u16ICTendAddr - 1)
            For u8Index = 0 To au8Buffer.Length - 1
                au8Buffer(u8Index) = &HFF
            Next
            '
            ' SerialNumberParts.All_the_structure
            u8Index = 0
            '
            ' u16RTUidx
            ConvertUint16ToBytes(stConfigTable.u16RTUidx, au8Buffer(u8Index + 1), au8Buffer(u8Index))
            ' u16RTUidx goes to indices 0 and 1, with the higher index passed first, matching the
            ' reader's pairing at packet offsets 64 and 65.
            u8Index = u8Index + 2

            ' RTU_IDENT[20]
            ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, au8Tmp, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            ' CopyByteBuffer's return value becomes the new cursor, so the string's width is set
            ' by TC_TYPE_1_15_ICT_TEST_BYTESIZE; RTU_UTEN below uses the same size.
            u8Index = CopyByteBuffer(au8Buffer, u8Index, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8Tmp, 0)

            ' RTU_UTEN [20]
            ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, au8Tmp, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            u8Index = CopyByteBuffer(au8Buffer, u8Index, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8Tmp, 0)


            '  RADIO1_NA
            au8Buffer(u8Index) = stConfigTable.RADIO1_NA
            u8Index = u8Index + 1

            '  RADIO1_CH
            au8Buffer(u8Index) = stConfigTable.RADIO1_CH
            u8Index = u8Index + 1

            '  RADIO1_DEST
            ConvertUint16ToBytes(stConfigTable.RADIO1_DEST, au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2

            '  RADIO1_MY
            ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2

            '  RADIO1_PWR
            au8Buffer(u8Index) = stConfigTable.RADIO1_PWR
            u8Index = u8Index + 1

            ' HardCoded value 
            au8Buffer(u8Index) = 255
            ' This fixed 255 fills the byte the reader skips between RADIO1_PWR and ESE_M.
            u8Index = u8Index + 1

            '  ESE_M
            au8Buffer(u8Index) = stConfigTable.ESE_M
            u8Index = u8Index + 1

            '  ESE_G
            au8Buffer(u8Index) = stConfigTable.ESE_G
            u8Index = u8Index + 1

            '  EXP !!!!!!!!!!!!!!!!float
            ConvertFloatToBytes(stConfigTable.EXP, au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            ' Each float takes four bytes, written highest index first, and the cursor advances by
            ' 2 twice for a total of 4. A single step of 2 would let the next float overwrite the
            ' upper half of this one.
            u8Index = u8Index + 2
            u8Index = u8Index + 2

            '  Kq60 !!!!!float
            ConvertFloatToBytes(stConfigTable.Kq60, au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2

            ' Kc1 float
            ConvertFloatToBytes(stConfigTable.Kc1, au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2

            ' Kc2 float
            ConvertFloatToBytes(stConfigTable.Kc2, au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2

            ' Betac1 float
            ConvertFloatToBytes(stConfigTable.Betac1, au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            ' Betac1, just written, and Betac2 after it sit between Kc2 and X0. The layout the
            ' reader parses has no such fields, so X0 and everything after it sits 8 bytes further
            ' on here.
            u8Index = u8Index + 2
            u8Index = u8Index + 2

            ' Betac2 float
            ConvertFloatToBytes(stConfigTable.Betac2, au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2

            '  X0 float
            ConvertFloatToBytes(stConfigTable.X0, au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2

            '  F[8] float
            ConvertFloatToBytes(stConfigTable.F(0), au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            ' F(0) to F(7) are indexed directly, so an F array with fewer than eight elements
            ' throws here and the method returns False.
            u8Index = u8Index + 2
            u8Index = u8Index + 2
            ConvertFloatToBytes(stConfigTable.F(1), au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2
            ConvertFloatToBytes(stConfigTable.F(2), au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2
            ConvertFloatToBytes(stConfigTable.F(3), au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2
            ConvertFloatToBytes(stConfigTable.F(4), au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2
            ConvertFloatToBytes(stConfigTable.F(5), au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2
            ConvertFloatToBytes(stConfigTable.F(6), au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2
            ConvertFloatToBytes(stConfigTable.F(7), au8Buffer(u8Index + 3), au8Buffer(u8Index + 2), _
                                                   au8Buffer(u8Index + 1), au8Buffer(u8Index))
            u8Index = u8Index + 2
            u8Index = u8Index + 2

            ' INST_DATE[6]
            ConvertOneStringToByteArray(stConfigTable.INST_DATE, au8Tmp, True, 6)
            ' INST_DATE and CODICE_INST are packed to fixed widths of 6 and 4 bytes, the same
            ' widths the reader decodes.
            u8Index = CopyByteBuffer(au8Buffer, u8Index, 6, au8Tmp, 0)

            ' CODICE_INST[4]
            ConvertOneStringToByteArray(stConfigTable.CODICE_INST, au8Tmp, True, 4)
            u8Index = CopyByteBuffer(au8Buffer, u8Index, 4, au8Tmp, 0)

            ' uint8_t RTU_REG
            au8Buffer(u8Index) = stConfigTable.RTU_REG
            u8Index = u8Index + 1

            '  RTU_Slot
            au8Buffer(u8Index) = stConfigTable.RTU_Slot
            u8Index = u8Index + 1

            'ePrincipleMode_t ePrincipleMode
            If (stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.DEFAULT_MODE) Then
                ' The metering principle is the two-byte code the reader decodes: FF FF for
                ' DEFAULT_MODE, 01 FF for SINGLE_SENSOR and FF 01 for TWO_SENSOR.
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
            ElseIf (stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.SINGLE_SENSOR) Then
                au8Buffer(u8Index) = 1
                u8Index = u8Index + 1
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
            ElseIf (stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.TWO_SENSOR) Then
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
                au8Buffer(u8Index) = 1
                u8Index = u8Index + 1
            Else
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
                ' An unmapped mode breaks into an attached debugger but is still written as FF FF, the
                ' same as DEFAULT_MODE. Reading it back therefore gives DEFAULT_MODE, not UNKNWON.
                If Debugger.IsAttached Then Debugger.Break()
            End If

            '     uint8_t activateTamperProtection;
            If stConfigTable.boActivateTamperProtection Then
                ' Tamper protection is stored as 1 when on and 0xFF when off, and the reader
                ' treats only 1 as on.
                au8Buffer(u8Index) = 1
            Else
                au8Buffer(u8Index) = 255
            End If
            u8Index = u8Index + 1

            ' BuildingPassword[4] as a separate methods overriding these byte
            au8Buffer(u8Index) = 255
            u8Index = u8Index + 1
            ' With boWriteBuildingPassword set, the password string is packed into four bytes.
            ' Otherwise four 0xFF bytes are written, which the reader turns back into
            ' boWriteBuildingPassword False.
            If stConfigTable.boWriteBuildingPassword Then
                ConvertOneStringToByteArray(stConfigTable.au8BuildingPassword, au8Tmp, True, 4)
                u8Index = CopyByteBuffer(au8Buffer, u8Index, 4, au8Tmp, 0)
            Else
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
                au8Buffer(u8Index) = 255
                u8Index = u8Index + 1
            End If


            ' Reaching here means every write fit inside the 134-byte buffer and every F element
            ' existed.
            GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0003XX = True
        Catch ex As Exception
            ' The exception is traced through g_CTraceLog and False is returned. au8Buffer and
            ' u16OffsetAddr keep whatever had already been written to them.
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function
#End Region 'Transfer to bulk area

End Class 'end cdevice
