' Drives a JUST device over an XBee TMTC link and converts what it returns. Each device method
' sends one or more telecommands through m_CInterface.SendTCWaitTM, checks the raw reply with
' CTMTC.TMTC_ValidateProcessTM, and unpacks the payload at fixed byte offsets into the structures
' declared at the end of the class. Multi-byte fields are rebuilt by passing the byte at the
' higher offset first to the SEUTILS conversion helpers. The configuration-table read and write
' methods first set the shared table-size and packet-size fields from the firmware code, and the
' TC-count helpers read those fields. Embedded CSV resources supply the configuration layout and
' the Taylor series tables. ReformatDailyReading merges the daily counts with the sorted failure
' list into dated calendar entries.
Imports SEUTILS.CUtils
Imports CSeCommons.CTMTC
Imports System.ComponentModel

''' <summary>
''' Instances keep the product descriptor given to the constructor, plus the configuration-table
''' geometry and the failure-list sizes. The TC methods report problems in one of two ways: by
''' returning an e_TMTC_ERRORCODES value, or by returning a Boolean and setting an ErrorCode out
''' parameter.
''' </summary>
Public Class CDeviceJUST
    Inherits CSeCommons.CDeviceXBEE

    ''' <summary>
    ''' Firmware code that selects the JUST branch in JUST_ReadConfigurationTable,
    ''' JUST_WriteConfigurationTable, ReadRTUConfigurationNumTC and ConvertByteArrayTorRTUStatus.
    ''' </summary>
    Public Const JUST_FIRMWARE_CODE As String = "SW0010Z00001"
    Public Const JUST_CONFIGTABLE_WITH_FACTORY_STARTADDR As UInt16 = &H0
    ''' <summary>
    ''' JUST_ReadConfigurationTable and JUST_WriteConfigurationTable copy this 256-byte table size
    ''' and the 64-byte payload size below into the instance fields, so a full table moves in 256 /
    ''' 64 = 4 packets.
    ''' </summary>
    Public Const JUST_CONFIGTABLE_BYTESIZE As UInt16 = &H100
    Public Const JUST_TMTC_PAYLOAD_BYTESIZE As UInt16 = &H40
    ''' <summary>
    ''' Both start constants are 0, so the JUST read and write paths always address the table from
    ''' word 0, whatever offset the caller passed.
    ''' </summary>
    Public Const JUST_CONFIGTABLE_STARTADDR As UInt16 = &H0
    Public Const JUST_NUMBER_OF_EVENTS_ENTRIES As Byte = 23
    Public Const JUST_HISTORYTABLE_BYTESIZE As UInt16 = &H3FC

    Public Const EVENT_ENTRIES_NUMBER_RTU_VER009 As Byte = 30
    Public Const EVENT_ENTRIES_NUMBER_RTU_VER010 As Byte = 23
    ''' <summary>
    ''' Each failure entry is 8 bytes, which is the stride used by TC_5_6_DownloadFailuresList and
    ''' ConvertByteArray_2_RTU_FAILURE_LIST when they walk a reply.
    ''' </summary>
    Public Const EVENT_ENTRIES_BYTESIZE As UInt16 = 8

    ''' <summary>
    ''' Every member except NO_FAILURE is a single bit, and each of bits 0 to 15 has a member, so a
    ''' 16-bit error word can be split into flags. GetErrorCodeDescription casts each set bit back
    ''' to this enum and reads its Description attribute.
    ''' </summary>
    <Serializable()> _
    Public Enum E_ERROR_CODE As UInt16
        <Description("Nessun Guasto")> NO_FAILURE = &H0
        <Description("Errore di Scrittura Tabella di Configurazione")> INTERNAL_CONFIGURATION_ERROR = &H1
        <Description("Errore di Scrittura Tabella Consumi")> INTERNAL_DATA_ERROR = &H2
        <Description("Sensore Radiatore Guasto")> RADIATOR_PROBE_ERROR = &H4
        <Description("Sensore Ambiente Guasto")> ENVIRONMENT_PROBE_ERROR = &H8
        <Description("Manomissione Attiva")> TAMPER = &H10
        <Description("Radio Guasta")> RADIO_ERROR = &H20
        <Description("Conteggio Oltre il Fondoscala")> MAX_VALUE_ACHIEVED = &H40
        <Description("Batteria Scarica")> LOW_BATTERY = &H80
        <Description("Inizializzazione della Tabella di Configurazione")> CONFIGURATION_HAS_BEEN_INITIALIZED = &H100
        <Description("Inizializzazione della Tabella Consumi")> DATA_HAS_BEEN_INITIALIZED = &H200
        <Description("reserved01")> Reserved01 = &H400
        <Description("reserved02")> Reserved02 = &H800
        <Description("reserved03")> Reserved03 = &H1000
        <Description("Configurazione non valida")> RTU_CONFIGURATION_LOST = &H2000
        <Description("Data e Ora Mancanti")> DATE_TIME_LOST = &H4000
        <Description("Configurazione di Fabbrica Mancante")> NO_CONFIGURATION = &H8000
    End Enum

    ''' <summary>
    ''' Structure of TM51
    ''' </summary>
    ''' <remarks></remarks>
    <System.Serializable()> _
    Public Structure t_JUST_TM51_Status
        ''' <summary>
        ''' ConvertByteArrayToJUSTStatus fills these fields from a 56-byte TM51 payload. Bytes 0-7
        ''' give LastFailures (6-byte time, then the error word). Bytes 8-31 hold the link byte, the
        ''' crypto byte, five packet counters and two timestamps. Bytes 32-49 hold mode,
        ''' temperatures, counters and IBIT. Bytes 50-55 hold the identity and firmware numbers.
        ''' </summary>
        Public LastFailures As CSeCommons.CDevice.t_FAILURE
        Public active_link As Byte
        Public bcrypto_status As Byte
        ''' <summary>
        ''' The four tc_pkt counters and tm_seq_counter are Integer but receive 16-bit values, so
        ''' after decoding they range from 0 to 65535.
        ''' </summary>
        Public tc_pkt_discarded As Integer
        Public tc_pkt_accepted As Integer
        Public tc_pkt_executed As Integer
        Public tc_pkt_rejected As Integer
        Public tm_seq_counter As Integer

        ''' <summary>
        ''' CSTime and DeltaTime are copied one byte per field from payload bytes 20-25 and 26-31,
        ''' with no range check on any field.
        ''' </summary>
        Public CSTime As SEUTILS.t_TIMESTAMP
        Public DeltaTime As SEUTILS.t_TIMESTAMP

        ''' <summary>
        ''' Cast directly from status byte 32. A byte above 9 yields an unnamed enum value, which
        ''' ToString in the reports prints as a plain number.
        ''' </summary>
        Public CurrentMode As e_OPERATIVE_MODES
        Public u8measurement_mode As Byte
        Public u16environment_temp As UInt16
        Public u16radiator_temp As UInt16

        Public u16current_period_counter As UInt16
        Public u16current_month_counter As UInt16
        ''' <summary>
        ''' The only 32-bit status field, built from bytes 42-45 with byte 45 passed first.
        ''' </summary>
        Public u32current_day_counter As UInt32

        ''' <summary>
        ''' Raw byte 46. ConvertJUSTStatusToStringReport prints it scaled in REPORT mode and
        ''' unscaled in ENTRY_LOG mode.
        ''' </summary>
        Public rsv1 As Byte

        Public GPIOSwitchState As Byte
        ''' <summary>
        ''' Bytes 48-49. When passed to DetermineCurrentDeviceState, any nonzero value gives
        ''' MODE_INIT_FAIL.
        ''' </summary>
        Public IBIT As UInt16
        ''' <summary>
        ''' Family, model and type are decoded from bytes 50, 51 and 52 in that order, which differs
        ''' from the declaration order of these three fields.
        ''' </summary>
        Public u8DeviceFamily As Byte
        Public u8DeviceType As Byte
        Public u8DeviceModel As Byte

        ''' <summary>
        ''' PALTFORM 
        ''' </summary>
        ''' <remarks></remarks>
        Public u8FwMajor As Byte
        Public u8FwMinor As Byte
        Public u8FwPatch As Byte

    End Structure
    ''' <summary>
    ''' Modi operativi del dispositivo
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Enum e_OPERATIVE_MODES
        ''' <summary>
        ''' The numeric values correspond to status byte 32, which ConvertByteArrayToJUSTStatus
        ''' casts to this enum without checking. DetermineCurrentDeviceState returns only
        ''' MODE_INIT_FAIL, MODE_FAIL, MODE_UNREGISTERED or MODE_OPERATIVE.
        ''' </summary>
        MODE_STARTED = 0
        MODE_UNINSTALLED = 1
        MODE_UNPROGRAMMED = 2
        MODE_UNREGISTERED = 3

        MODE_OPERATIVE = 4
        MODE_MAINTENANCE = 5
        MODE_FAIL = 6      'ADDED 
        MODE_INIT_FAIL = 7
        MODE_DEBUG = 8
        MODE_UNDEFINED = 9  'possibile mode al posto del default dello switch
    End Enum

    ''' <summary>
    ''' Selects the table that TC_1_9_EraseConfigTable targets: CONFIG puts 1 and MEASURE puts 0 in
    ''' the second payload byte. Any other byte value stops that method before anything is sent.
    ''' </summary>
    <Serializable()> _
    Public Enum JUST_TABLES_TYPE As Byte
        MEASURE = 0
        CONFIG = 1
    End Enum

    Private Const TC_TYPE_11_POLLING_TEST As Byte = 17 '&H11
    Private Const TM_TYPE_11_ACK As Byte = &H11

    Private Const TC_TYPE_16_RESET_JUST_DEVICE As Byte = 22 '&H16
    Private Const TM_TYPE_12_NACK As Byte = &H12

    ''' <summary>
    ''' Byte counts of the two TM52 payloads. 25 is one leading byte plus twelve 16-bit monthly
    ''' values, as read by ConvertByteArray_2_RTU_CURRENT_YEAR. 63 (&amp;H3F) is one leading byte,
    ''' two 30-byte yearly entries and two skipped bytes between them, as walked by
    ''' ConvertByteArray_2_RTU_LASTS_YEARS.
    ''' </summary>
    Public Const TM52_DATAPACKET_CURRENT_BYTESIZE As UInt16 = 25
    Public Const TM52_DATAPACKET_LASTS_BYTESIZE As UInt16 = &H3F

    ''' <summary>
    ''' Upper limit on the byte count that TC_13_2_ReadConfiguration accepts. It equals
    ''' JUST_TMTC_PAYLOAD_BYTESIZE, so the full-size packets requested by
    ''' JUST_ReadConfigurationTable pass the check.
    ''' </summary>
    Private Const TC13_2_MAX_PACKET_BYTESIZE As Byte = &H40
    ''' <summary>
    ''' Set by the constructor. TC_5_1_GetStatus and FormatRTUStatusToString pass it to the status
    ''' converters, and ConvertByteArrayTorRTUStatus decides by its FirmwareCode.
    ''' </summary>
    Private m_ProdDescr As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR
    ''' <summary>
    ''' Failure-list sizing, set through SetNumberOfFailurePerTC and SetTotalNumberOfFailureEntry.
    ''' Both start at 0, and TC_5_6_DownloadFailuresList falls back to 5 entries per TC when the
    ''' per-TC count is 0.
    ''' </summary>
    Private m_NumberOfFailureEntryPerTC As Integer
    Private m_TotalNumberOfEntry As Integer

    ''' <summary>
    ''' Configuration-table geometry: by default 256 bytes from address 0 in 64-byte packets. The
    ''' JUST read and write methods overwrite the size and packet fields with the JUST constants,
    ''' and NumberOfTC_DownloadConfiguration reads them.
    ''' </summary>
    Private m_RTUConfigTableByteSize As UInt16 = &H100
    Private m_RTUConfigTableStartAddress As UInt16 = &H0
    Private m_RTUMaxPacketSize As UInt16 = &H40

    ''' <summary>
    ''' Returns the fixed text "0.1.xx" whatever Serie holds.
    ''' </summary>
    Public Shared Function GetLastSupportedFirmware(ByVal Serie As String) As String
        GetLastSupportedFirmware = "0.1.xx"

    End Function

    ''' <summary>
    ''' Returns every E_ERROR_CODE value, NO_FAILURE included, in the order Enum.GetValues gives,
    ''' which is ascending by unsigned value.
    ''' </summary>
    Public Shared Function DeviceErrorCode() As Array
        DeviceErrorCode = System.Enum.GetValues(GetType(E_ERROR_CODE))
    End Function

    ''' <summary>
    ''' Builds one description per set bit in the low 16 bits of ErrorCode, lowest bit first; an
    ''' empty list means no bit is set. For example, 0x0084 yields the descriptions of
    ''' RADIATOR_PROBE_ERROR and LOW_BATTERY. When ShowFailureCode is True they are prefixed with
    ''' "0004 : " and "0080 : ".
    ''' </summary>
    Public Shared Function GetErrorCodeDescription(ByVal ErrorCode As UInt16, ByVal ShowFailureCode As Boolean) As List(Of String)
        Dim i As Integer
        Dim stError As String = ""
        Dim colError As New List(Of String)
        ' A BitArray built from a one-element Integer array has 32 bits. The loop inspects only
        ' bits 0 to 15, which covers the whole UInt16 range of ErrorCode.
        Dim ErrorArray As BitArray = New BitArray(New Integer() {ErrorCode})
        Dim stErrorDescription As E_ERROR_CODE
        For i = 0 To 15
            If ErrorArray(i) = True Then

                If ShowFailureCode Then
                    ' The flag value is written as four uppercase hex digits; bit 13, for example,
                    ' gives "2000 : ".
                    stError = (1 << i).ToString("X4") & " : "
                Else
                    stError = ""
                End If

                ' For every i from 0 to 15, 1 << i exists as an E_ERROR_CODE member, so each set
                ' bit maps to a named flag with a Description.
                stError = stError & SEUTILS.CUtils.GetDescription(CType(CUShort(1 << i), E_ERROR_CODE))
                colError.Add(stError)
            End If
        Next
        Return colError
    End Function

    ''' <summary>
    ''' The descriptor kept here is what the status methods later hand to the converters.
    ''' </summary>
    Public Sub New(ByRef DeviceInfoDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR)
        m_ProdDescr = DeviceInfoDescriptor
    End Sub

    '///////////////////////////////////////////////////////////////////
    '////
    '////         SEQUENZA TC/TM  DOWNLOAD ANNO IN CORSO
    '////
    '///////////////////////////////////////////////////////////////////
    Public Shared Function NumberOfTC_DownloadYearMeasures() As Integer
        '** JUST download anno 1 TC
        Return 1
    End Function

    ''' <summary>
    ''' Twelve matches the one-TC-per-month loop in TC_5_3_DownloadDailyMeasures.
    ''' </summary>
    Public Shared Function NumberOfTC_DownloadDailyMeasures() As Integer
        '** JUST download daily 12 TC
        Return 12
    End Function

    ''' <summary>
    ''' Loads the configuration-table layout for a device. The descriptor gives a resource name with
    ''' no extension, My.Resources supplies the CSV text, and ConvertCSVStringToDataTable splits it
    ''' on semicolons into dt. Returns False after a message box when the resource is empty or
    ''' missing or the CSV cannot be converted. Returns False without a message on any exception.
    ''' </summary>
    Public Shared Function GetConfigTableFromDeviceDescriptor(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, ByRef dt As DataTable) As Boolean

        Dim boOperationOK As Boolean
        Dim stConfigTableFilename As String = ""

        Dim stConfigFilenameContent As String
        Dim oUtils As New SEUTILS.CUtils

        Try
            '1) recupera la collocazione del file di config table in base al codice del dispoditivo
            CSeCommons.CDevice.GetConfigTableFilenameFromDeviceDescriptor(stDeviceDescriptor, stConfigTableFilename, "")

            '3) leggo la configtable dalle risorse
            stConfigFilenameContent = My.Resources.ResourceManager.GetString(stConfigTableFilename)

            ' Trim turns a missing resource (Nothing) into an empty string as well, so both cases
            ' show the unsupported-configuration message.
            If Trim(stConfigFilenameContent) = "" Then
                MessageBox.Show("Configurazione del dispositivo non supportata, fornirsi di una versione" & vbCrLf & "più aggionrata del software", "Configurazione del dispositivo", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                boOperationOK = False
                ' Jumps to the label inside the Try, so boOperationOK stays False and the single
                ' Return at the end reports it.
                GoTo GetConfigTableFromDeviceDescriptor_Exit
            End If

            '4) conversione del file in data table
            If Not oUtils.ConvertCSVStringToDataTable(stConfigFilenameContent, ";", dt) Then
                MessageBox.Show("Internal Error reading Config Table", "Configurazione del dispositivo")
                boOperationOK = False
                GoTo GetConfigTableFromDeviceDescriptor_Exit
            End If

            boOperationOK = True

GetConfigTableFromDeviceDescriptor_Exit:

        Catch ex As Exception
            boOperationOK = False
        End Try
        Return boOperationOK

    End Function

    ''' <summary>
    ''' Current-year counts. Monthy receives 12 values. Periods receives two values in
    ''' TC_5_2_DownloadYearMeasures_Version01, and ConvertByteArray_2_RTU_CURRENT_YEAR sets it to
    ''' Nothing.
    ''' </summary>
    <Serializable()> Public Structure t_DEVICE_RTU_CURRENT_YEAR
        Public Monthy() As UInt16
        Public au8ByteArray() As Byte
        Public Periods() As UInt16
    End Structure
    ''' <summary>
    ''' One earlier year as decoded by ConvertByteArray_2_RTU_LASTS_YEARS: a date with the time
    ''' forced to 00:00:00, a 16-bit Period and 12 monthly values.
    ''' </summary>
    <Serializable()> Public Structure t_DEVICE_RTU_LASTS_YEARS
        Public DataEsercizio As SEUTILS.t_TIMESTAMP
        Public Period As UInt16
        Public Monthy() As UInt16
        Public au8ByteArray() As Byte
    End Structure
    ''' <summary>
    ''' Dim members of a Structure are Public, so callers can reach both fields. After a successful
    ''' Version02 download, stLastsPeriods holds exactly two entries.
    ''' </summary>
    <Serializable()> Public Structure t_DEVICE_RTU_PERIODIC_MEASURES
        Dim stCurrentPeriod As t_DEVICE_RTU_CURRENT_YEAR
        Dim stLastsPeriods() As t_DEVICE_RTU_LASTS_YEARS
    End Structure

    ''' <summary>
    ''' Sends one TC52 with no payload. The reply is decoded as two 16-bit period values at bytes
    ''' 0-3 followed by 12 monthly values at bytes 4-27. A send error is returned at once. A
    ''' validation error is returned without touching stYearMonth. An exception returns the last
    ''' code held, which is ERROR_GENERIC before the first call completes.
    ''' </summary>
    Public Function TC_5_2_DownloadYearMeasures_Version01(ByVal TMTC_Channel As CSeCommons.CInterfaces.t_CHANNEL, ByRef stYearMonth As t_DEVICE_RTU_PERIODIC_MEASURES) As CSeCommons.CTMTC.e_TMTC_ERRORCODES

        '52
        Dim stOperationName As String = "TC52_DownloadYearMeasures"
        Dim u16TMTCError As CSeCommons.CTMTC.e_TMTC_ERRORCODES = e_TMTC_ERRORCODES.ERROR_GENERIC
        Dim stTMTC As New CSeCommons.CTMTC
        Dim stUtils As New SEUTILS.CUtils
        Dim au8CalendarReading() As Byte = Nothing
        Dim au8BufferTM() As Byte = Nothing
        Dim au8BufferTC() As Byte = Nothing


        Try

            '***************************************************************************
            '**                      Create TMTC FRAME
            '** NONE

            '******************************************************************************************
            '**        Leggo le aree di misure
            '******************************************************************************************

            '*** TC 1) Leggo le misure correnti
            au8CalendarReading = Nothing
            Dim ni As Integer

            ' The raw reply is written into au8BufferTC, and the validation step below writes the
            ' payload into au8BufferTM.
            u16TMTCError = m_CInterface.SendTCWaitTM(TMTC_Channel, CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC52_DOWNLOAD_YEAR_MEASURES, au8CalendarReading, au8BufferTC, stOperationName, 0, True, 0, 0)
            If u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                Return u16TMTCError
            End If

            ' Conversion and Validation of TM52 byte array to current year measures

            u16TMTCError = CSeCommons.CTMTC.TMTC_ValidateProcessTM(CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM52_DOWNLOAD_YEAR_MEASURES, au8BufferTC, au8BufferTM, True)

            If u16TMTCError = e_TMTC_ERRORCODES.NO_ERROR Then
                ReDim stYearMonth.stCurrentPeriod.Periods(1)
                ReDim stYearMonth.stCurrentPeriod.Monthy(11)

                For ni = 0 To 1
                    ' Period ni comes from bytes 2*ni and 2*ni+1, with the latter passed first; ni
                    ' = 1 reads bytes 3 and 2.
                    stYearMonth.stCurrentPeriod.Periods(ni) = SEUTILS.CUtils.ConvertBytesToUint16(au8BufferTM((ni * 2) + 1), au8BufferTM((ni * 2) + 0))
                Next

                Dim nj As Integer
                nj = 4
                For ni = 0 To 11
                    ' Month ni starts at offset 4 + 2*ni, so December (ni = 11) uses bytes 26 and
                    ' 27.
                    stYearMonth.stCurrentPeriod.Monthy(ni) = SEUTILS.CUtils.ConvertBytesToUint16(au8BufferTM(nj + (ni * 2) + 1), au8BufferTM(nj + (ni * 2) + 0))
                Next
            End If


            Return u16TMTCError

        Catch ex As Exception
            Return u16TMTCError
        End Try

    End Function
    ''' <summary>
    ''' Estrae dalla data packet una struttura t_DEVICE_RTU_CURRENT_YEAR
    ''' presuppone che l'arreay NON sia nulla
    ''' </summary>
    ''' <param name="au8DataPacket"></param>
    ''' <param name="stCurrentPeriod"></param>
    ''' <returns></returns>
    Public Function ConvertByteArray_2_RTU_CURRENT_YEAR(ByVal au8DataPacket() As Byte, ByRef stCurrentPeriod As t_DEVICE_RTU_CURRENT_YEAR) As Boolean
        ' Reads twelve 16-bit monthly values from bytes 1 to 24, skipping byte 0, and clears
        ' Periods. There is no Try and no length check, so a short array raises an exception to
        ' the caller instead of returning False.
        stCurrentPeriod.Periods = Nothing

        ReDim stCurrentPeriod.Monthy(11)
        Dim u8idx As Integer = 0

        u8idx = 1
        ' Month idx uses bytes 1+2*idx and 2+2*idx, with the higher one passed first; March (idx
        ' 2) reads bytes 6 and 5.
        For idx = 0 To 11
            stCurrentPeriod.Monthy(idx) = SEUTILS.CUtils.ConvertBytesToUint16(au8DataPacket(u8idx + (idx * 2) + 1), au8DataPacket(u8idx + (idx * 2) + 0))
        Next

        Return True
    End Function
    ''' <summary>
    ''' Estrae dalla data packet (sempre di 0x3F byte cost) le strutture t_DEVICE_RTU_LASTS_YEARS
    ''' presuppone che l'arreay NON sia nulla
    ''' </summary>
    ''' <param name="au8DataPacket"></param>
    ''' <param name="stLastsPeriods"></param>
    ''' <returns></returns>
    Public Function ConvertByteArray_2_RTU_LASTS_YEARS(ByVal au8DataPacket() As Byte, ByRef stLastsPeriods() As t_DEVICE_RTU_LASTS_YEARS) As Boolean
        ' Decodes two consecutive yearly entries from the TM52 payload. Entry 0 is laid out as:
        ' date bytes 1-3 (year, month, day), byte 4 skipped, Period at 5-6, months at 7-30. After
        ' bytes 31-32 are skipped, entry 1 repeats the pattern: date 33-35, Period 37-38, months
        ' 39-62. A payload shorter than 63 bytes throws to the caller.
        Dim stUtils As New SEUTILS.CUtils
        Dim i As Integer
        Dim u8idx As Integer

        Dim u8EntryID As Integer = 0
        ' Always two entries, indexes 0 and 1, replacing whatever array the caller passed.
        ReDim stLastsPeriods(1)
        u8idx = 1
        stLastsPeriods(u8EntryID).DataEsercizio.Year = au8DataPacket(u8idx + 0)
        stLastsPeriods(u8EntryID).DataEsercizio.Month = au8DataPacket(u8idx + 1)
        stLastsPeriods(u8EntryID).DataEsercizio.Day = au8DataPacket(u8idx + 2)
        stLastsPeriods(u8EntryID).DataEsercizio.Hour = 0
        stLastsPeriods(u8EntryID).DataEsercizio.Minute = 0
        stLastsPeriods(u8EntryID).DataEsercizio.Second = 0
        ' Skips the fourth date byte: the index moves from 1 to 5, where Period is read.
        u8idx = u8idx + 4
        stLastsPeriods(u8EntryID).Period = SEUTILS.CUtils.ConvertBytesToUint16(au8DataPacket(u8idx + 1), au8DataPacket(u8idx + 0))
        u8idx = u8idx + 2
        ReDim stLastsPeriods(u8EntryID).Monthy(11)
        For i = 0 To 11
            stLastsPeriods(u8EntryID).Monthy(i) = SEUTILS.CUtils.ConvertBytesToUint16(au8DataPacket(u8idx + 1), au8DataPacket(u8idx + 0))
            u8idx = u8idx + 2
        Next

        u8EntryID = 1
        ' After the first month loop the index is 31. Adding 2 skips bytes 31-32, so entry 1
        ' starts at 33.
        u8idx = u8idx + 2

        stLastsPeriods(u8EntryID).DataEsercizio.Year = au8DataPacket(u8idx + 0)
        stLastsPeriods(u8EntryID).DataEsercizio.Month = au8DataPacket(u8idx + 1)
        stLastsPeriods(u8EntryID).DataEsercizio.Day = au8DataPacket(u8idx + 2)
        stLastsPeriods(u8EntryID).DataEsercizio.Hour = 0
        stLastsPeriods(u8EntryID).DataEsercizio.Minute = 0
        stLastsPeriods(u8EntryID).DataEsercizio.Second = 0
        u8idx = u8idx + 4
        stLastsPeriods(u8EntryID).Period = SEUTILS.CUtils.ConvertBytesToUint16(au8DataPacket(u8idx + 1), au8DataPacket(u8idx + 0))
        u8idx = u8idx + 2
        ReDim stLastsPeriods(u8EntryID).Monthy(11)
        For i = 0 To 11
            stLastsPeriods(u8EntryID).Monthy(i) = SEUTILS.CUtils.ConvertBytesToUint16(au8DataPacket(u8idx + 1), au8DataPacket(u8idx + 0))
            u8idx = u8idx + 2
        Next

        Return True
    End Function

    ''' <summary>
    ''' Scarica le misure dell'anno in corso e dei periodi precedenti
    ''' </summary>
    ''' <param name="TMTC_Channel"></param>
    ''' <param name="stPeriodMeasure"></param>
    ''' <returns></returns>
    Public Function TC_5_2_DownloadYearMeasures_Version02(ByVal TMTC_Channel As CSeCommons.CInterfaces.t_CHANNEL, ByRef stPeriodMeasure As t_DEVICE_RTU_PERIODIC_MEASURES) As CSeCommons.CTMTC.e_TMTC_ERRORCODES

        '52
        Dim stOperationName As String = "TC52_DownloadYearMeasures"
        ' Downloads the year in two TC52 requests that differ only in their one-byte payload.
        ' Payload 0x00 is decoded as the current year and 0x01 as the previous periods. Each reply
        ' is validated and decoded before the next request is sent. The first failure is returned
        ' and leaves the rest of stPeriodMeasure as it was. An exception returns the last code
        ' held.
        Dim u16TMTCError As CSeCommons.CTMTC.e_TMTC_ERRORCODES = e_TMTC_ERRORCODES.ERROR_GENERIC
        Dim stTMTC As New CSeCommons.CTMTC
        Dim stUtils As New SEUTILS.CUtils
        Dim au8CalendarReading() As Byte = Nothing
        Dim au8BufferTM() As Byte = Nothing
        Dim au8BufferTC() As Byte = Nothing

        Try

            '******************************************************************************************
            '**        CurrentYear
            '******************************************************************************************
            ReDim au8CalendarReading(0)
            ' Payload byte 0 selects which packet comes back; the reply is decoded with
            ' ConvertByteArray_2_RTU_CURRENT_YEAR.
            au8CalendarReading(0) = &H0
            u16TMTCError = m_CInterface.SendTCWaitTM(TMTC_Channel, CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC52_DOWNLOAD_YEAR_MEASURES, au8CalendarReading, au8BufferTC, stOperationName, 0, True, 0, 0)
            If u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                Return u16TMTCError
            End If

            ' Conversion and Validation of TM52 byte array to Current Year periodic measure
            u16TMTCError = CSeCommons.CTMTC.TMTC_ValidateProcessTM(CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM52_DOWNLOAD_YEAR_MEASURES, au8BufferTC, au8BufferTM, True)

            ' If this reply fails validation, its error is returned and the second request is not
            ' sent.
            If u16TMTCError = e_TMTC_ERRORCODES.NO_ERROR Then
                If Not ConvertByteArray_2_RTU_CURRENT_YEAR(au8BufferTM, stPeriodMeasure.stCurrentPeriod) Then
                    Return e_TMTC_ERRORCODES.ERROR_GENERIC
                End If
            Else
                Return u16TMTCError
            End If

            '******************************************************************************************
            '**            LAST PERIODS
            '******************************************************************************************
            ReDim au8CalendarReading(0)
            ' Payload byte 1 selects the packet that ConvertByteArray_2_RTU_LASTS_YEARS decodes
            ' into the two earlier-year entries.
            au8CalendarReading(0) = &H1
            u16TMTCError = m_CInterface.SendTCWaitTM(TMTC_Channel, CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC52_DOWNLOAD_YEAR_MEASURES, au8CalendarReading, au8BufferTC, stOperationName, 0, True, 0, 0)
            If u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                Return u16TMTCError
            End If

            ' Conversion and Validation of TM52 byte array to last periods measures

            u16TMTCError = CSeCommons.CTMTC.TMTC_ValidateProcessTM(CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM52_DOWNLOAD_YEAR_MEASURES, au8BufferTC, au8BufferTM, True)

            ' A validation error here falls through to the final Return, which gives the caller
            ' the same code as an early return would.
            If u16TMTCError = e_TMTC_ERRORCODES.NO_ERROR Then
                If Not ConvertByteArray_2_RTU_LASTS_YEARS(au8BufferTM, stPeriodMeasure.stLastsPeriods) Then
                    Return e_TMTC_ERRORCODES.ERROR_GENERIC
                End If
            End If

            Return u16TMTCError

        Catch ex As Exception
            Return u16TMTCError
        End Try

    End Function
#Region "DAILY READING"
    '///////////////////////////////////////////////////////////////////
    '////
    '////         SEQUENZA TC/TM   DOWNLAOD DAILY READINGS
    '////
    '///////////////////////////////////////////////////////////////////
    <Serializable()> Public Structure t_DAILY_MEASURES
        ''' <summary>
        ''' After TC_5_3_DownloadDailyMeasures this holds 372 entries: 12 blocks of 31, one per
        ''' month, with day d of month m at (m-1)*31 + d-1.
        ''' </summary>
        Public Daily() As UInt16
    End Structure

    ''' <summary>
    ''' Issues 12 TC53 requests with payload bytes 1 to 12, one per month, and stores the 31 day
    ''' values of each reply in that month's block. The array is reset first, so months not reached
    ''' after an early error stay 0. An exception returns the last code held.
    ''' </summary>
    Public Function TC_5_3_DownloadDailyMeasures(ByVal TMTC_Channel As CSeCommons.CInterfaces.t_CHANNEL, ByRef stDailyMeas As t_DAILY_MEASURES) As CSeCommons.CTMTC.e_TMTC_ERRORCODES
        '53
        Dim stOperationName As String = "TC53_DownloadYearMeasures"
        Dim u16TMTCError As CSeCommons.CTMTC.e_TMTC_ERRORCODES = e_TMTC_ERRORCODES.ERROR_GENERIC
        Dim stTMTC As New CSeCommons.CTMTC
        Dim stUtils As New SEUTILS.CUtils
        Dim au8CalendarReading() As Byte = Nothing
        Dim au8BufferTM() As Byte = Nothing
        Dim au8BufferTC() As Byte = Nothing
        Dim ni, nj, nk As Integer
        Try
            ' ReDim allocates 372 entries (0 to 371), enough for 12 months of 31 days each.
            ReDim stDailyMeas.Daily(371)
            For ni = 0 To stDailyMeas.Daily.Length - 1
                stDailyMeas.Daily(ni) = 0
            Next
            '* TM53 :  12 TC
            For nj = 0 To 11
                '*** TC 1) Leggo le misure correnti
                ReDim Preserve au8CalendarReading(0)
                ' Payload byte nj+1 selects month 1 to 12.
                au8CalendarReading(0) = (nj + 1)
                u16TMTCError = m_CInterface.SendTCWaitTM(TMTC_Channel, CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC53_DOWNLOAD_DAILY_MEASURES, au8CalendarReading, au8BufferTC, stOperationName, 0, True, 0, 0)
                ' A send or validation failure returns at once with the months read so far.
                If u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                    Return u16TMTCError
                End If
                ' Conversion and Validation of TM53 byte array to daily measures

                u16TMTCError = CSeCommons.CTMTC.TMTC_ValidateProcessTM(CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM53_DOWNLOAD_DAILY_MEASURES, au8BufferTC, au8BufferTM, True)

                If u16TMTCError = e_TMTC_ERRORCODES.NO_ERROR Then
                    ' Start of the month block: nj = 2 (the third request) starts at index 62.
                    nk = nj * 31
                    For ni = 0 To 30
                        ' Day ni comes from payload bytes 2*ni+1 and 2*ni+2, so byte 0 is skipped
                        ' and day 31 (ni 30) uses bytes 61 and 62.
                        stDailyMeas.Daily(nk + ni) = ConvertBytesToUint16(au8BufferTM((2 * ni) + 1 + 1), au8BufferTM((2 * ni) + 0 + 1))
                    Next
                Else
                    Return u16TMTCError
                End If
            Next

            Return u16TMTCError

        Catch ex As Exception
            Return u16TMTCError
        End Try

    End Function

#End Region

#Region "FAILURE LIST"
    '///////////////////////////////////////////////////////////////////
    '////
    '////         SEQUENZA TC/TM  DOWNLOAD FAILURE
    '////
    '///////////////////////////////////////////////////////////////////
    <Serializable()> Public Structure t_FAILURE_TABLE
        ''' <summary>
        ''' Dim inside a Structure makes Entry public.
        ''' </summary>
        Dim Entry() As CSeCommons.CDevice.t_FAILURE
    End Structure

    Public ReadOnly Property NumberOfTC_DownloadFailure As Integer
        Get
            ' The quotient is rounded up. For example, 21 entries at 5 per TC is 4.2, which gives 5. A
            ' per-TC count of 0 makes the quotient infinite or NaN, and CInt then throws
            ' OverflowException.
            Return CInt(Math.Ceiling(Me.m_TotalNumberOfEntry / Me.m_NumberOfFailureEntryPerTC))

        End Get
    End Property

    ''' <summary>
    ''' Total number of failure entries that TC_5_6_DownloadFailuresList requests. It must be set
    ''' before that call, because with 0 the download produces an empty list and returns
    ''' ERROR_GENERIC.
    ''' </summary>
    Public Property SetTotalNumberOfFailureEntry As Integer
        Get
            Return m_TotalNumberOfEntry
        End Get
        Set(value As Integer)
            m_TotalNumberOfEntry = value
        End Set
    End Property

    ''' <summary>
    ''' Entries requested per TC56. TC_5_6_DownloadFailuresList treats 0 as 5, while
    ''' NumberOfTC_DownloadFailure and ConvertByteArray_2_RTU_FAILURE_LIST use the stored value as
    ''' it is.
    ''' </summary>
    Public Property SetNumberOfFailurePerTC As Integer
        Get
            Return m_NumberOfFailureEntryPerTC
        End Get
        Set(value As Integer)
            m_NumberOfFailureEntryPerTC = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the failure list in chunks. Each TC56 carries the starting entry index and the number
    ''' of entries wanted, and each reply's entries are appended to FailureList in order. With 23
    ''' entries and 5 per TC, the requests are (0,5), (5,5), (10,5), (15,5) and (20,3). The first
    ''' send or validation error is returned with the entries read so far. A start index above 255
    ''' makes the Byte conversion throw, and the Catch returns the last code held.
    ''' </summary>
    Public Function TC_5_6_DownloadFailuresList(ByVal stChannel As CSeCommons.CInterfaces.t_CHANNEL, ByRef FailureList() As CSeCommons.CDevice.t_FAILURE) As CSeCommons.CTMTC.e_TMTC_ERRORCODES

        Dim stOperationName As String = "TC56_DownloadFailuresList"
        Dim u16TMTCError As CSeCommons.CTMTC.e_TMTC_ERRORCODES = e_TMTC_ERRORCODES.ERROR_GENERIC

        Dim stTMTC As New CSeCommons.CTMTC
        Dim stUtils As New SEUTILS.CUtils
        Dim au8TCPayload() As Byte = Nothing 'byte da inviare nel TC
        Dim au8BufferTM() As Byte = Nothing
        Dim au8BufferTC() As Byte = Nothing 'byte ricevuti nel TM

        Dim u16RTUPacketSize As Integer = Me.m_NumberOfFailureEntryPerTC
        Dim u16TotalNumberOfEntry As Integer = Me.m_TotalNumberOfEntry
        Try

            ' A per-TC count of 0 would give the loop below a Step of 0, so 5 is used instead.
            If u16RTUPacketSize = 0 Then
                u16RTUPacketSize = 5
            End If
            ' Sized to the full total up front. A total of 0 gives an empty array, the loop never
            ' runs, and ERROR_GENERIC is returned.
            ReDim FailureList(u16TotalNumberOfEntry - 1)

            Dim iFail As Integer = 0
            ' The Step is evaluated once at loop entry, so shrinking u16RTUPacketSize for the last
            ' chunk does not change the stride.
            For idx1 = 0 To u16TotalNumberOfEntry - 1 Step u16RTUPacketSize
                ' When the remaining entries fit in one chunk, the request is cut to exactly what
                ' is left: at idx1 = 20 of 23, the test 23 <= 25 holds and the last size becomes
                ' 3.
                If u16TotalNumberOfEntry <= (idx1 + u16RTUPacketSize) Then
                    u16RTUPacketSize = u16TotalNumberOfEntry - idx1
                End If
                '**** TC 56 ****
                ReDim Preserve au8TCPayload(1)
                ' Two-byte payload: the starting entry index, then the entry count.
                au8TCPayload(0) = CType(idx1, Byte)
                au8TCPayload(1) = CType(u16RTUPacketSize, Byte)

                u16TMTCError = m_CInterface.SendTCWaitTM(stChannel, CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC56_DOWNLOAD_FAILURE_LIST, au8TCPayload, au8BufferTC, stOperationName, 0, True, 0, 0)
                If u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                    Return u16TMTCError
                End If
                '***** TM 56 processing ************************************************
                u16TMTCError = CSeCommons.CTMTC.TMTC_ValidateProcessTM(CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM56_DOWNLOAD_FAILURE_LIST, au8BufferTC, au8BufferTM, True)

                'Coversion Byte2Struct
                If u16TMTCError = e_TMTC_ERRORCODES.NO_ERROR Then
                    ' Each entry is 8 bytes: a 6-byte timestamp followed by the 16-bit error code
                    ' at offsets 6-7. When a reply fails validation, its error is returned at
                    ' once.
                    For idx2 = 0 To u16RTUPacketSize - 1
                        Dim i As Integer = 0 + (idx2 * 8) 'ADDRESS
                        FailureList(iFail).stTime = SEUTILS.CUtils.ConvertBytesToTimeStamp(au8BufferTM((i) + 0), au8BufferTM((i) + 1), au8BufferTM((i) + 2), au8BufferTM((i) + 3), au8BufferTM((i) + 4), au8BufferTM((i) + 5), False)
                        FailureList(iFail).ErrorCode = SEUTILS.CUtils.ConvertBytesToUint16(au8BufferTM((i) + 7), au8BufferTM((i) + 6))
                        ' iFail keeps counting across chunks, so each reply's entries land right
                        ' after those of the previous reply.
                        iFail = iFail + 1
                    Next
                Else
                    Return u16TMTCError
                End If
            Next
            Return u16TMTCError

        Catch ex As Exception
            Return u16TMTCError
        End Try

    End Function
    ''' <summary>
    ''' Converts one packet of 8-byte failure entries already held in au8DataPacket. FailureList is
    ''' resized, keeping its contents, to the packet length divided by 8. The loop decodes
    ''' m_NumberOfFailureEntryPerTC entries from index 0, so a per-TC count larger than the packet
    ''' or the list throws; that is traced and returns False. Nothing or an empty packet returns
    ''' False without touching FailureList.
    ''' </summary>
    Public Function ConvertByteArray_2_RTU_FAILURE_LIST(ByRef au8DataPacket() As Byte, ByRef FailureList() As CSeCommons.CDevice.t_FAILURE) As Boolean

        Dim idx3 As Integer
        Dim idx2 As Integer
        Dim idx1 As Integer

        Dim u16RTUPacketSize As Integer = Me.m_NumberOfFailureEntryPerTC
        Dim u16TotalEntryNumber As Integer = m_TotalNumberOfEntry

        Try

            If IsNothing(au8DataPacket) Then
                Return False
            End If

            If au8DataPacket.Length = 0 Then
                Return False
            End If

            ' Length / 8 is a Double rounded by CInt: a 40-byte packet gives 5 entries, and a
            ' 12-byte packet rounds 1.5 to 2.
            Dim u8FailCount As Integer = CInt(au8DataPacket.Length / 8)
            ReDim Preserve FailureList(u8FailCount - 1)

            For idx2 = 0 To u16RTUPacketSize - 1
                Dim i As Integer = 0 + (idx2 * 8) 'ADDRESS

                ' idx3 is never assigned before the loop and starts at 0, the default for an
                ' Integer local.
                FailureList(idx3).stTime = SEUTILS.CUtils.ConvertBytesToTimeStamp(au8DataPacket((i) + 0), _
                                                                                  au8DataPacket((i) + 1), _
                                                                                  au8DataPacket((i) + 2), _
                                                                                  au8DataPacket((i) + 3), _
                                                                                  au8DataPacket((i) + 4), _
                                                                                  au8DataPacket((i) + 5), _
                                                                                  False)

                FailureList(idx3).ErrorCode = SEUTILS.CUtils.ConvertBytesToUint16(au8DataPacket((i) + 7), au8DataPacket((i) + 6))

                idx3 = idx3 + 1
            Next

            Return True

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try

    End Function
#End Region

    '///////////////////////////////////////////////////////////////////
    '////
    '////         SEQUENZA TC/TM   DOWNLOAD RTU CONFIGURATION
    '////
    '///////////////////////////////////////////////////////////////////
#Region " RTU READ CONFIGURATION"
    ''' <summary>
    ''' Exposes m_RTUConfigTableStartAddress. The JUST read and write methods take their start
    ''' offset from the constants, not from this value.
    ''' </summary>
    Public Property ConfigTableStartAddress As UInt16
        Get
            Return m_RTUConfigTableStartAddress
        End Get
        Set(ByVal value As UInt16)
            m_RTUConfigTableStartAddress = value
        End Set
    End Property
    ''' <summary>
    ''' Read by NumberOfTC_DownloadConfiguration; the JUST read and write methods overwrite it with
    ''' 256.
    ''' </summary>
    Public Property ConfigTableByteSize As UInt16
        Get
            Return m_RTUConfigTableByteSize
        End Get
        Set(ByVal value As UInt16)
            m_RTUConfigTableByteSize = value
        End Set
    End Property

    ''' <summary>
    ''' Payload bytes per configuration packet; the JUST read and write methods overwrite it with
    ''' 64.
    ''' </summary>
    Public Property MaxPacketSize As UInt16
        Get
            Return m_RTUMaxPacketSize
        End Get
        Set(ByVal value As UInt16)
            m_RTUMaxPacketSize = value
        End Set
    End Property

    ''' <summary>
    ''' Table size divided by packet size, rounded by CInt, minus one: 256 / 64 - 1 = 3 with the
    ''' JUST values. A MaxPacketSize of 0 makes the quotient infinite, and CInt then throws
    ''' OverflowException.
    ''' </summary>
    Public Function NumberOfTC_DownloadConfiguration() As Integer
        NumberOfTC_DownloadConfiguration = CInt(ConfigTableByteSize / MaxPacketSize) - 1

    End Function
    ''' <summary>
    ''' JUST UTIL 
    ''' </summary>
    ''' <param name="StartAddr"></param>
    ''' <param name="PacketSizeByte"></param>
    ''' <param name="DataPacket"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TC_13_2_ReadConfiguration(ByVal StartAddr As Integer, ByVal PacketSizeByte As Integer, ByRef DataPacket() As Byte) As CSeCommons.CTMTC.e_TMTC_ERRORCODES

        ' Reads PacketSizeByte bytes of the configuration table starting at StartAddr, which is
        ' counted in 16-bit words and sent as the byte address StartAddr * 2. The TC payload is
        ' the two address bytes plus the byte count. The reply must validate as TM_CONFIGTABLE,
        ' and its payload is returned in DataPacket. Every failure is shown in a message box and
        ' returned as the error code. The channel is always the one held by m_CInterface.
        Dim stTMTC As New CSeCommons.CTMTC
        Dim au8BufferTM() As Byte = Nothing
        Dim au8BufferTC() As Byte = Nothing
        Dim stOperationName As String = "RTUDevice Specific - TC_13_2_ReadConfiguration"

        Dim au8StartAddress(1) As Byte
        ' The word address is doubled into a byte address: word 32 becomes byte 64, the start of
        ' the second 64-byte packet.
        SEUTILS.CUtils.Int16ToBytes(StartAddr * 2, au8StartAddress(1), au8StartAddress(0))

        Dim u8PackekSizeByte As Byte
        u8PackekSizeByte = CType(PacketSizeByte, Byte)

        ' Sizes above 64 are refused before anything is sent.
        If PacketSizeByte > TC13_2_MAX_PACKET_BYTESIZE Then
            MessageBox.Show("Packet Size is too big for the xbee")
            Return e_TMTC_ERRORCODES.PAYLOADSIZE
        End If

        ReDim au8BufferTC(2)
        au8BufferTC(0) = au8StartAddress(0)
        au8BufferTC(1) = au8StartAddress(1)
        au8BufferTC(2) = u8PackekSizeByte ' number of bytes to be read

        Dim u16TMTCError As CSeCommons.CTMTC.e_TMTC_ERRORCODES
        Dim tmCommand As CSeCommons.CTMTC.t_TMTC_TM_TypeSubType = CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM_CONFIGTABLE
        Dim tcCommand As CSeCommons.CTMTC.t_TMTC_TC_TypeSubType = CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC13_2_READ_CONFIG_TABLE

        u16TMTCError = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, tcCommand, au8BufferTC, au8BufferTM, stOperationName, 0, True, 0, 0)
        If u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            MessageBox.Show("TC/TM Command Aborted due to " & u16TMTCError.ToString, stOperationName)
            Return u16TMTCError
        End If

        u16TMTCError = CSeCommons.CTMTC.TMTC_ValidateProcessTM(tmCommand, au8BufferTM, DataPacket, True)
        If u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            ' Byte 8 of the raw reply is cast to a TM type only to name what arrived in the error
            ' message.
            Dim returnedTm As CSeCommons.CTMTC.t_TMTC_TM_TypeSubType = CType(au8BufferTM(8), CSeCommons.CTMTC.t_TMTC_TM_TypeSubType)
            MessageBox.Show("Received Bad Response, Expceted : " & tmCommand.ToString & ", Received " & returnedTm.ToString, "Error")
            Return u16TMTCError
        End If

        Return u16TMTCError
    End Function

    ''' <summary>
    ''' Numero di TC necessari per leggere la tabella di configurazione
    ''' </summary>
    ''' <param name="stDeviceDescriptor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadRTUConfigurationNumTC(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR) As Integer

        ' Number of read TCs needed for a full table: 256 / 64 = 4 for JUST_FIRMWARE_CODE. For any
        ' other code both sizes stay 0, and CInt of 0 / 0 (NaN) throws OverflowException.
        Dim u16ConfigTableByteSize As Integer
        Dim u8MaxPacketSizeByte As Integer

        If stDeviceDescriptor.FirmwareCode = JUST_FIRMWARE_CODE Then
            u16ConfigTableByteSize = 256
            u8MaxPacketSizeByte = 64
        End If

        Return CInt(u16ConfigTableByteSize / u8MaxPacketSizeByte)
    End Function


    ''' <summary>
    ''' ACCESSO LOGICO ALLA CONFIG TABLE
    ''' </summary>
    ''' <param name="stDeviceDescriptor"></param>
    ''' <param name="u16StartOffset"></param>
    ''' <param name="u16NumByteToRead"></param>
    ''' <param name="au8DataPacket"></param>
    ''' <returns></returns>
    ''' <remarks>u16ConfigTableStartAddr è il numero di byte a partire dal quale inizia la config table</remarks>
    Public Function JUST_ReadConfigurationTable(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                                ByRef u16StartOffset As UInt16, _
                                                ByRef u16NumByteToRead As UInt16, _
                                                ByRef u16ConfigTableStartAddr As UInt16, _
                                                ByRef au8DataPacket() As Byte) As CSeCommons.CTMTC.e_TMTC_ERRORCODES

        ' Reads the whole configuration table by repeated TC_13_2_ReadConfiguration calls and
        ' assembles it in au8DataPacket. For JUST_FIRMWARE_CODE it first overwrites
        ' u16StartOffset, u16ConfigTableStartAddr and the instance table and packet sizes with the
        ' JUST constants, and returns the table size through u16NumByteToRead. Any other firmware
        ' code returns ERROR_GENERIC with nothing sent. The first TC error is returned with the
        ' buffer partly filled. Exceptions are traced and returned as ERROR_GENERIC.
        Try

            Dim u8NumByteRead As Integer

            Dim au8DataBlock() As Byte = Nothing
            Dim u8MaxPacketSizeByte As Integer

            Dim u8Idx2 As Integer


            If stDeviceDescriptor.FirmwareCode = JUST_FIRMWARE_CODE Then
                u16StartOffset = JUST_CONFIGTABLE_STARTADDR
                Me.m_RTUConfigTableByteSize = JUST_CONFIGTABLE_BYTESIZE
                Me.m_RTUMaxPacketSize = JUST_TMTC_PAYLOAD_BYTESIZE
                u16ConfigTableStartAddr = JUST_CONFIGTABLE_WITH_FACTORY_STARTADDR
            Else
                Return e_TMTC_ERRORCODES.ERROR_GENERIC
            End If

            u8MaxPacketSizeByte = Me.m_RTUMaxPacketSize
            u16NumByteToRead = Me.m_RTUConfigTableByteSize

            Dim u16PacketStartAddr As Integer
            Dim u16TMTCError As CSeCommons.CTMTC.e_TMTC_ERRORCODES
            Dim i As Integer

            ' Loop stride in words: a 64-byte packet covers 32 words.
            u16PacketStartAddr = ((CInt(u8MaxPacketSizeByte / 2)))

            ' The output buffer is the full table size, 256 bytes, indexed by byte.
            ReDim au8DataPacket((u16NumByteToRead) - 1)
            Dim iRestByteToBeRead As Integer
            iRestByteToBeRead = u16NumByteToRead
            ' The loop runs over word addresses 0, 32, 64, 96 and 128. The fifth value is never
            ' requested, because the remaining count reaches 0 after the fourth packet and Exit
            ' For ends the loop.
            For u8Idx1 As Integer = u16StartOffset To u16StartOffset + CInt(u16NumByteToRead / 2) Step u16PacketStartAddr
                ' Shrinks the last request when fewer bytes remain than a full packet; with 256
                ' bytes and 64-byte packets every request is full size.
                If (iRestByteToBeRead < u8MaxPacketSizeByte) Then
                    u8MaxPacketSizeByte = iRestByteToBeRead
                End If

                u16TMTCError = Me.TC_13_2_ReadConfiguration(u8Idx1, u8MaxPacketSizeByte, au8DataBlock)

                If (u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR) Then
                    Return u16TMTCError
                End If

                For i = 0 To u8MaxPacketSizeByte - 1
                    ' Word offset times 2 gives the byte offset, so the packet at word 64 fills
                    ' bytes 128 to 191.
                    au8DataPacket((((u8Idx1 - u16StartOffset) * 2) + (i))) = au8DataBlock(i)
                Next

                iRestByteToBeRead = iRestByteToBeRead - u8MaxPacketSizeByte
                If (iRestByteToBeRead = 0) Then
                    Exit For
                End If
            Next
            Return e_TMTC_ERRORCODES.NO_ERROR

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)
            Return e_TMTC_ERRORCODES.ERROR_GENERIC
        End Try
    End Function

#End Region

#Region " MEMMAP HANDLE"

    <Serializable()> _
    Public Enum e_MEMMAP_TYPE As Byte
        INFO_TABLE = 1
        CONFIG_TABLE = 2
        DATA_TABLE = 3
    End Enum

    ''' <summary>
    ''' Builds "MEMMAP_F" + family + "T" + type + "M" + model + "_" + firmware code + "_FW" +
    ''' version, revision and patch + ".xls", with each number padded to two digits. Family 1, type
    ''' 1, model 1, version 0, revision 1 and patch 2 give
    ''' MEMMAP_F01T01M01_&lt;code&gt;_FW000102.xls. An exception clears filename and returns False.
    ''' </summary>
    Public Shared Function GetMemMapFilename(ByVal InfoTable As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                             ByRef filename As String) As Boolean
        Try
            filename = "MEMMAP_F" & Format(InfoTable.DeviceFamily, "00") & _
                                "T" & Format(InfoTable.DeviceType, "00") & _
                                "M" & Format(InfoTable.DeviceModel, "00") & "_" & _
                                InfoTable.FirmwareCode & "_FW" & _
                                Format(InfoTable.FW_Ver, "00") & _
                                Format(InfoTable.FW_Rev, "00") & _
                                Format(InfoTable.FW_Pacth, "00") & _
                                ".xls"
            Return True
        Catch ex As Exception
            filename = ""
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Instance wrapper that forwards to the shared GetMemMapFilename.
    ''' </summary>
    Public Function GetRTUMemMapFileUsingDeviceDescriptor(ByVal ProductInfo As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                             ByRef filename As String) As Boolean
        Return GetMemMapFilename(ProductInfo, filename)
    End Function

    ''' <summary>
    ''' Forwards the raw packet, its start address and its size to
    ''' SEUTILS.CUtils.PopulateRawArrayIntoTable and returns that result.
    ''' </summary>
    Public Function PopulateTable(ByRef dt As DataTable, _
                                  ByVal StartAddr As Integer, _
                                  ByVal PacketSizeByte As Integer, _
                                  ByVal DataPacket() As Byte, _
                                  ByVal boShowHex As Boolean) As Boolean

        Return SEUTILS.CUtils.PopulateRawArrayIntoTable(dt, StartAddr, PacketSizeByte, DataPacket, boShowHex)

    End Function

#End Region

#Region "Read Status"
    ''' <summary>
    ''' TC 5_1 STATUS RTU
    ''' </summary>
    ''' <remarks></remarks>
    Public Function TC_5_1_GetStatusUnformatted(ByVal TMTC_Channel As CSeCommons.CInterfaces.t_CHANNEL, ByRef au8Status() As Byte, _
                                                Optional ByVal DisableMessage As Boolean = False) As CSeCommons.CTMTC.e_TMTC_ERRORCODES


        ' Sends TC51 with no payload over TMTC_Channel and returns the validated TM51 payload
        ' undecoded in au8Status. When DisableMessage is True, the message boxes for send and
        ' validation errors are suppressed; the error code is returned either way.
        Dim stTMTC As New CSeCommons.CTMTC
        Dim au8BufferTM() As Byte = Nothing
        Dim au8BufferTC() As Byte = Nothing
        Dim stOperationName As String = "JUST868  - TC_5_1 Get Status"

        Dim tmCommand As CSeCommons.CTMTC.t_TMTC_TM_TypeSubType = CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM51_DOWNLOAD_RTU_STATUS
        Dim tcCommand As CSeCommons.CTMTC.t_TMTC_TC_TypeSubType = CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC51_DOWNLOAD_RTU_STATUS

        Dim u16TMTCError As CSeCommons.CTMTC.e_TMTC_ERRORCODES
        u16TMTCError = m_CInterface.SendTCWaitTM(TMTC_Channel, tcCommand, au8BufferTC, au8BufferTM, stOperationName, 0, True, 0, 0)

        If u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            If DisableMessage = False Then
                MessageBox.Show("TC/TM Command Aborted due to " & u16TMTCError.ToString, stOperationName)
            End If
            Return u16TMTCError
        End If

        u16TMTCError = CSeCommons.CTMTC.TMTC_ValidateProcessTM(tmCommand, au8BufferTM, au8Status, True)
        If u16TMTCError <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            Dim returnedTm As CSeCommons.CTMTC.t_TMTC_TM_TypeSubType = CType(au8BufferTM(8), CSeCommons.CTMTC.t_TMTC_TM_TypeSubType)
            If DisableMessage = False Then
                MessageBox.Show("Received Bad Response, Expceted : " & tmCommand.ToString & ", Received " & returnedTm.ToString, "Error")
            End If
            Return u16TMTCError
        End If

        Return u16TMTCError

    End Function

    ''' <summary>
    ''' ULTIMA VERSIONE LITE 
    ''' </summary>
    ''' <param name="stJUSTStatus"></param>
    ''' <param name="au8Buffer"></param>
    ''' <param name="ErrorCode"></param>
    ''' <param name="DisableMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TC_5_1_GetStatus(ByRef stJUSTStatus As t_JUST_TM51_Status, ByRef au8Buffer() As Byte, ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES, ByVal DisableMessage As Boolean) As Boolean
        ' Performs the same TC51 exchange as TC_5_1_GetStatusUnformatted, but always on
        ' m_CInterface.m_stChannel. Returns True only when sending, validation and decoding all
        ' succeed. The raw payload stays in au8Buffer and the decoded fields go into stJUSTStatus.
        ' ErrorCode carries the TMTC result, so after a decode failure it reads NO_ERROR while the
        ' function returns False.
        Dim stOperationName As String = "JUST - TC_5_1 Get Status"
        Dim stTMTC As New CSeCommons.CTMTC

        Dim au8BufferTC() As Byte = Nothing
        Dim au8BufferTM() As Byte = Nothing
        Try
            Dim tmCommand As CSeCommons.CTMTC.t_TMTC_TM_TypeSubType = CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM51_DOWNLOAD_RTU_STATUS
            Dim tcCommand As CSeCommons.CTMTC.t_TMTC_TC_TypeSubType = CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC51_DOWNLOAD_RTU_STATUS


            ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, tcCommand, au8BufferTC, au8BufferTM, stOperationName, 0, True, 0, 0)

            If ErrorCode <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                If DisableMessage = False Then
                    MessageBox.Show("TC/TM Command Aborted due to " & ErrorCode.ToString, stOperationName)
                End If
                Return False
            End If

            ErrorCode = CSeCommons.CTMTC.TMTC_ValidateProcessTM(tmCommand, au8BufferTM, au8Buffer, True)
            If ErrorCode <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                Dim returnedTm As CSeCommons.CTMTC.t_TMTC_TM_TypeSubType = CType(au8BufferTM(8), CSeCommons.CTMTC.t_TMTC_TM_TypeSubType)
                If DisableMessage = False Then
                    MessageBox.Show("Received Bad Response, Expceted : " & tmCommand.ToString & ", Received " & returnedTm.ToString, "Error")
                End If
                Return False
            End If

            'popola la struttura dati 
            If ConvertByteArrayToJUSTStatus(Me.m_ProdDescr, au8Buffer, stJUSTStatus) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' STAMPA IL REPORT COME TABELLA (ENTRY_LOG) O COME STRINGA (REPORT)
    ''' variabili passate per valore, è possibile lavorare direttamente sulle shared record
    ''' </summary>
    ''' <param name="RTUStatus"></param>
    ''' <param name="ReportType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertJUSTStatusToStringReport(ByVal RTUStatus As t_JUST_TM51_Status, ByVal ReportType As String) As String
        ' Formats a decoded status in one of two layouts chosen by ReportType. "ENTRY_LOG" gives
        ' one line of values, each followed by a space. "REPORT" gives one "label = value" line
        ' per field, each ending in CRLF. Any other text returns "Invalid Report Format". The
        ' error word and IBIT print as four hex digits, and GPIOSwitchState as two.
        Dim stFormattedStatus As String = ""
        ' Converted to UInt16 so that it can be printed with the X4 hex format in both layouts.
        Dim ErrorCode As UInt16 = Convert.ToUInt16(RTUStatus.LastFailures.ErrorCode)

        Dim oUtils As New SEUTILS.CUtils

        If ReportType = "ENTRY_LOG" Then
            stFormattedStatus = stFormattedStatus & oUtils.FormatDateTimeToString(RTUStatus.LastFailures.stTime) & " "
            stFormattedStatus = stFormattedStatus & ErrorCode.ToString("X4") & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.active_link.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.bcrypto_status.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.tc_pkt_discarded.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.tc_pkt_accepted.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.tc_pkt_executed.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.tc_pkt_rejected.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.tm_seq_counter.ToString & " "
            stFormattedStatus = stFormattedStatus & oUtils.FormatDateTimeToString(RTUStatus.CSTime) & " "
            stFormattedStatus = stFormattedStatus & oUtils.FormatDateTimeToString(RTUStatus.DeltaTime) & " "

            stFormattedStatus = stFormattedStatus & RTUStatus.CurrentMode.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u8measurement_mode.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u16environment_temp.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u16radiator_temp.ToString & " "

            stFormattedStatus = stFormattedStatus & RTUStatus.u16current_period_counter.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u16current_month_counter.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u32current_day_counter.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.rsv1.ToString & " "
            stFormattedStatus = stFormattedStatus & "0x" & RTUStatus.GPIOSwitchState.ToString("X2") & " "
            stFormattedStatus = stFormattedStatus & "0x" & RTUStatus.IBIT.ToString("X4") & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u8DeviceFamily.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u8DeviceModel.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u8DeviceType.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u8FwMajor.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u8FwMinor.ToString & " "
            stFormattedStatus = stFormattedStatus & RTUStatus.u8FwPatch.ToString & " "


        ElseIf ReportType = "REPORT" Then
            stFormattedStatus = stFormattedStatus & " LastFailureDateTime = " & oUtils.FormatDateTimeToString(RTUStatus.LastFailures.stTime) & vbCrLf
            stFormattedStatus = stFormattedStatus & " ErrorCode = 0x" & ErrorCode.ToString("X4") & vbCrLf
            stFormattedStatus = stFormattedStatus & " Power On Reset = 0x" & RTUStatus.active_link.ToString("X2") & vbCrLf
            stFormattedStatus = stFormattedStatus & " Stack Pointer Register = 0x" & RTUStatus.bcrypto_status.ToString("X2") & vbCrLf
            stFormattedStatus = stFormattedStatus & " tc_pkt_discarded = " & RTUStatus.tc_pkt_discarded.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " tc_pkt_accepted = " & RTUStatus.tc_pkt_accepted.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " tc_pkt_executed = " & RTUStatus.tc_pkt_executed.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " tc_pkt_rejected = " & RTUStatus.tc_pkt_rejected.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " tm_seq_counter = " & RTUStatus.tm_seq_counter.ToString & vbCrLf

            stFormattedStatus = stFormattedStatus & " CSTime = " & oUtils.FormatDateTimeToString(RTUStatus.CSTime) & vbCrLf
            stFormattedStatus = stFormattedStatus & " DeltaTime = " & oUtils.FormatDateTimeToString(RTUStatus.DeltaTime) & vbCrLf

            stFormattedStatus = stFormattedStatus & " CurrentMode = " & RTUStatus.CurrentMode.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " u8measurement_mode = " & RTUStatus.u8measurement_mode.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " u16environment_temp = " & RTUStatus.u16environment_temp.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " u16radiator_temp = " & RTUStatus.u16radiator_temp.ToString & vbCrLf

            stFormattedStatus = stFormattedStatus & " u16current_period_counter = " & RTUStatus.u16current_period_counter.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " u16current_month_counter = " & RTUStatus.u16current_month_counter.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " u32current_day_counter = " & RTUStatus.u32current_day_counter.ToString & vbCrLf
            ' Only REPORT scales rsv1: a raw 200 prints as "Vbat (mV) = 3200", whereas ENTRY_LOG
            ' prints the raw byte.
            stFormattedStatus = stFormattedStatus & " Vbat (mV) = " & (RTUStatus.rsv1 * 16).ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " GPIOSwitchState = 0x" & RTUStatus.GPIOSwitchState.ToString("X2") & vbCrLf
            stFormattedStatus = stFormattedStatus & " IBIT = 0x" & RTUStatus.IBIT.ToString("X4") & vbCrLf
            stFormattedStatus = stFormattedStatus & " Family = " & RTUStatus.u8DeviceFamily.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " Type = " & RTUStatus.u8DeviceModel.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " Model = " & RTUStatus.u8DeviceType.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " FW_Major = " & RTUStatus.u8FwMajor.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " FW_Minor = " & RTUStatus.u8FwMinor.ToString & vbCrLf
            stFormattedStatus = stFormattedStatus & " FW_Patch = " & RTUStatus.u8FwPatch.ToString & vbCrLf

        Else
            stFormattedStatus = "Invalid Report Format"
        End If

        Return stFormattedStatus

    End Function

#End Region


    ''' <summary>
    ''' Decodes a TM51 payload only when the descriptor carries JUST_FIRMWARE_CODE. Any other code
    ''' returns False and leaves FBStatusInfo unchanged.
    ''' </summary>
    Public Function ConvertByteArrayTorRTUStatus(ByVal ProdDesc As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                                 ByVal DataPacket() As Byte, _
                                                 ByRef FBStatusInfo As t_JUST_TM51_Status) As Boolean

        If ProdDesc.FirmwareCode = JUST_FIRMWARE_CODE Then
            Return ConvertByteArrayToJUSTStatus(ProdDesc, DataPacket, FBStatusInfo)
        End If

        Return False

    End Function

    ''' <summary>
    ''' Treats a failure entry as present when its error code is nonzero, or when any one of its six
    ''' time fields lies strictly between 0 and 255. A code of 0 with time fields that are all 0 or
    ''' all 0xFF gives False. A code of 0 with month 3 gives True.
    ''' </summary>
    Public Function ThereIsFailure(ByVal stFailures As CSeCommons.CDevice.t_FAILURE) As Boolean
        Dim boErrorFound As Boolean = False
        Dim boTimeFound As Boolean = False
        If (stFailures.stTime.Year > &H0 And stFailures.stTime.Year < &HFF) Or _
            (stFailures.stTime.Month > &H0 And stFailures.stTime.Month < &HFF) Or _
            (stFailures.stTime.Day > &H0 And stFailures.stTime.Day < &HFF) Or _
            (stFailures.stTime.Hour > &H0 And stFailures.stTime.Hour < &HFF) Or _
            (stFailures.stTime.Minute > &H0 And stFailures.stTime.Minute < &HFF) Or _
            (stFailures.stTime.Second > &H0 And stFailures.stTime.Second < &HFF) Then
            boTimeFound = True
        End If

        If stFailures.ErrorCode > &H0 Then
            boErrorFound = True
        End If

        If boErrorFound = True Or boTimeFound = True Then
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Decodes a TM51 payload at fixed offsets into FBStatusInfo. The payload must hold at least 56
    ''' bytes (offsets 0 to 55). A shorter one throws after the earlier fields are written, which is
    ''' traced and returns False with FBStatusInfo partly filled.
    ''' </summary>
    Public Function ConvertByteArrayToJUSTStatus(ByVal ProdDesc As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                                 ByVal DataPacket() As Byte, _
                                                 ByRef FBStatusInfo As t_JUST_TM51_Status) As Boolean
        Try

            Dim stUtils As New SEUTILS.CUtils
            Dim idx As Integer


            FBStatusInfo.LastFailures.stTime.Year = DataPacket(0 + 0)
            FBStatusInfo.LastFailures.stTime.Month = DataPacket(0 + 1)
            FBStatusInfo.LastFailures.stTime.Day = DataPacket(0 + 2)
            FBStatusInfo.LastFailures.stTime.Hour = DataPacket(0 + 3)
            FBStatusInfo.LastFailures.stTime.Minute = DataPacket(0 + 4)
            FBStatusInfo.LastFailures.stTime.Second = DataPacket(0 + 5)
            Dim u16ErrorCode As UInt16

            ' Error word at bytes 6-7 with byte 7 passed first; every 16-bit field below uses the
            ' same pairing.
            u16ErrorCode = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(7), DataPacket(6))

            FBStatusInfo.LastFailures.ErrorCode = u16ErrorCode
            FBStatusInfo.active_link = DataPacket(8)
            FBStatusInfo.bcrypto_status = DataPacket(9)
            FBStatusInfo.tc_pkt_discarded = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(11), DataPacket(10))
            FBStatusInfo.tc_pkt_accepted = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(13), DataPacket(12))
            FBStatusInfo.tc_pkt_executed = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(15), DataPacket(14))
            FBStatusInfo.tc_pkt_rejected = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(17), DataPacket(16))
            FBStatusInfo.tm_seq_counter = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(19), DataPacket(18))

            FBStatusInfo.CSTime.Year = DataPacket(20)
            FBStatusInfo.CSTime.Month = DataPacket(21)
            FBStatusInfo.CSTime.Day = DataPacket(22)
            FBStatusInfo.CSTime.Hour = DataPacket(23)
            FBStatusInfo.CSTime.Minute = DataPacket(24)
            FBStatusInfo.CSTime.Second = DataPacket(25)
            FBStatusInfo.DeltaTime.Year = DataPacket(26)
            FBStatusInfo.DeltaTime.Month = DataPacket(27)
            FBStatusInfo.DeltaTime.Day = DataPacket(28)
            FBStatusInfo.DeltaTime.Hour = DataPacket(29)
            FBStatusInfo.DeltaTime.Minute = DataPacket(30)
            FBStatusInfo.DeltaTime.Second = DataPacket(31)

            FBStatusInfo.CurrentMode = CType(DataPacket(32), e_OPERATIVE_MODES)
            FBStatusInfo.u8measurement_mode = DataPacket(33)
            FBStatusInfo.u16environment_temp = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(35), DataPacket(34))
            FBStatusInfo.u16radiator_temp = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(37), DataPacket(36))

            FBStatusInfo.u16current_period_counter = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(39), DataPacket(38))
            FBStatusInfo.u16current_month_counter = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(41), DataPacket(40))
            FBStatusInfo.u32current_day_counter = SEUTILS.CUtils.ConvertBytesToUint32(DataPacket(45), DataPacket(44), DataPacket(43), DataPacket(42))
            FBStatusInfo.rsv1 = DataPacket(46)

            FBStatusInfo.GPIOSwitchState = DataPacket(47)
            FBStatusInfo.IBIT = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(49), DataPacket(48))
            FBStatusInfo.u8DeviceFamily = DataPacket(50)
            FBStatusInfo.u8DeviceModel = DataPacket(51)
            FBStatusInfo.u8DeviceType = DataPacket(52)
            FBStatusInfo.u8FwMajor = DataPacket(53)
            FBStatusInfo.u8FwMinor = DataPacket(54)
            FBStatusInfo.u8FwPatch = DataPacket(55)

            Return True

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' FORMATTAZIONE UNICO PUNTO DI CONTATTO PER JUSTTOOL 02 E JUSTSHELL
    ''' 
    ''' </summary>
    ''' <param name="au8RawStatus"></param>
    ''' <param name="strFormatted"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FormatRTUStatusToString(ByVal au8RawStatus() As Byte, ByRef strFormatted As String) As Boolean
        ' Single formatting entry point: decodes the raw status through
        ' ConvertByteArrayTorRTUStatus with the stored descriptor and returns the REPORT text. On
        ' failure strFormatted becomes "conversion error" and the result is False.
        Dim stRTUStatus As New t_JUST_TM51_Status

        If (ConvertByteArrayTorRTUStatus(Me.m_ProdDescr, au8RawStatus, stRTUStatus)) Then
            strFormatted = ConvertJUSTStatusToStringReport(stRTUStatus, "REPORT")
            Return True
        End If

        strFormatted = "conversion error"
        Return False
    End Function


#Region "COSTANTI TAYLOR FORMULA"

    ''' <summary>
    ''' Finds the first row of dtEXP whose "exp" column equals exp, then copies U_X0 into taylor_ref
    ''' and U16_F0 to U16_F7 into taylor_f. taylor_f is reset to eight zeros before the search, so
    ''' with no match the caller gets zeros, an unchanged taylor_ref and the default result False.
    ''' Conversion errors are not caught here and reach the caller.
    ''' </summary>
    Public Function GetTaylorSerie(ByVal exp As Double, ByVal dtEXP As DataTable, ByRef taylor_ref As UInt16, ByRef taylor_f() As UInt16) As Boolean
        Dim i As Integer
        ReDim taylor_f(7)
        For i = 0 To dtEXP.Rows.Count - 1
            ' Exact Double comparison: a row holding 1.3 matches only an exp that converts to the
            ' same Double value.
            If exp = Convert.ToDouble(dtEXP.Rows(i).Item("exp")) Then

                taylor_ref = Convert.ToUInt16(dtEXP.Rows(i).Item("U_X0"))
                taylor_f(0) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F0"))
                taylor_f(1) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F1"))
                taylor_f(2) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F2"))
                taylor_f(3) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F3"))
                taylor_f(4) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F4"))
                taylor_f(5) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F5"))
                taylor_f(6) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F6"))
                taylor_f(7) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F7"))
                GetTaylorSerie = True
                Exit For
            End If
        Next
    End Function

#End Region


    ''' <summary>
    ''' Sends the reset TC with no payload and requires a reply that validates as TM11. It then
    ''' reads the device time from bytes 9 to 14 of the raw reply, not from the validated payload.
    ''' Returns False with ErrorCode set on a send or validation error. Otherwise returns True even
    ''' when the time cannot be converted, in which case daDeviceTime is set to Nothing
    ''' (DateTime.MinValue).
    ''' </summary>
    Public Function TC_1_6_ResetDevice(ByRef daDeviceTime As DateTime, _
                                        Optional ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES = e_TMTC_ERRORCODES.ERROR_GENERIC, _
                                       Optional ByVal boShowException As Boolean = False) As Boolean
        Dim stOperationName As String = "JUST868 Reset Device TC 1.6"
        Dim stTMTC As New CSeCommons.CTMTC
        Dim stUtils As New SEUTILS.CUtils

        Dim au8BufferDataTC() As Byte = Nothing
        Dim au8BufferDataTM() As Byte = Nothing
        Dim au8BufferOutput() As Byte = Nothing

        ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, _
                                              CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC16_RESET, _
                                              au8BufferDataTC, _
                                              au8BufferOutput, _
                                              stOperationName, _
                                              0, _
                                              True, _
                                              0, _
                                              0)
        If ErrorCode <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            Return False
        End If

        ' The reset is acknowledged with a TM11 polling-test reply, the same reply type that
        ' TC_1_9_EraseConfigTable expects.
        ErrorCode = CSeCommons.CTMTC.TMTC_ValidateProcessTM(CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM11_POLLING_TEST, au8BufferOutput, au8BufferDataTM, True)
        If ErrorCode <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            Return False
        End If

        ' Bytes 9-14 of the raw reply are passed in order as the six timestamp fields, and
        ' boShowException is forwarded to the converter.
        If Not SEUTILS.CUtils.ConvertTimeStampToDate(au8BufferOutput(0 + 9), _
                                               au8BufferOutput(0 + 10), _
                                               au8BufferOutput(0 + 11), _
                                               au8BufferOutput(0 + 12), _
                                               au8BufferOutput(0 + 13), _
                                               au8BufferOutput(0 + 14), _
                                               daDeviceTime, _
                                               boShowException) Then

            daDeviceTime = Nothing

        End If

        Return True

    End Function

    ''' <summary>
    ''' TC 1.9 - ERASCE E INIZIALIZZA LA TABELLA DI CONFIG O CONSUMI
    ''' </summary>
    ''' <param name="Memory"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TC_1_9_EraseConfigTable(ByVal Memory As JUST_TABLES_TYPE, _
                                            Optional ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES = e_TMTC_ERRORCODES.ERROR_GENERIC) As Boolean

        ' Sends TC 1.9 with a two-byte payload: a fixed 0xA5, followed by 1 for the configuration
        ' table or 0 for the measure table. Success requires a reply that validates as TM11. An
        ' unrecognized Memory value shows a message and returns False before anything is sent.
        Dim stOperationName As String = "JUST868 Reset Device TC 1.6"
        Dim stTMTC As New CSeCommons.CTMTC
        Dim stUtils As New SEUTILS.CUtils
        Dim au8BufferDataTC() As Byte = Nothing
        Dim au8BufferDataTM() As Byte = Nothing
        Dim au8BufferOutput() As Byte = Nothing

        ReDim au8BufferDataTC(1)
        au8BufferDataTC(0) = &HA5
        If Memory = JUST_TABLES_TYPE.CONFIG Then
            au8BufferDataTC(1) = &H1
        ElseIf Memory = JUST_TABLES_TYPE.MEASURE Then
            au8BufferDataTC(1) = &H0
        Else
            MessageBox.Show("Invalid memory type", stOperationName)
            Return False
        End If

        ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, _
                                 CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC19_ERASE, _
                                 au8BufferDataTC, _
                                 au8BufferOutput, _
                                 stOperationName, _
                                 0, _
                                 True, _
                                 0, _
                                 0)
        If ErrorCode <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            Return False
        End If

        ErrorCode = CSeCommons.CTMTC.TMTC_ValidateProcessTM(CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM11_POLLING_TEST, au8BufferOutput, au8BufferDataTM, True)
        If ErrorCode <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Replaces every "." with the current culture's decimal separator, so that Convert.ToSingle,
    ''' which parses with the current culture, reads CSV numbers written with a dot. Under a
    ''' comma-decimal culture the dot is the group separator, so "0.75" would otherwise read as 75;
    ''' after replacement it becomes "0,75" and parses as 0.75.
    ''' </summary>
    Private Function FixGlobalizationChar(ByVal str As String) As String
        Dim TmpString As String
        Dim NumDec As String
        Dim DecimalSep As String

        TmpString = System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalDigits.ToString()
        DecimalSep = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

        str = str.Replace(".", DecimalSep)
        Return str
    End Function



    ''' <summary>
    ''' COMPONE IL NOME DEL FILE DELLE SERIE DI TAYLOR
    ''' IN BASE AL DESCRITTORE DEL DISPOSITIVO
    ''' </summary>
    ''' <param name="ProductInfo"></param>
    ''' <param name="filename"></param>
    ''' <param name="extension"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Get_TAYLOR_filename_from_DeviceDescriptor(ByVal ProductInfo As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                                            ByRef filename As String, _
                                                            ByVal extension As String) As Boolean

        ' Builds "TAYLOR_F" + family + "T" + type + "M" + model + "_" + firmware code + "_FW" +
        ' version + revision + "XX" + extension, with numbers padded to two digits, then turns
        ' spaces and hyphens into underscores. Family 1, type 1, model 1, version 0 and revision 1
        ' with JUST_FIRMWARE_CODE and no extension give TAYLOR_F01T01M01_SW0010Z00001_FW0001XX.
        ' The patch number is not part of the name. An exception clears filename and returns
        ' False.
        Try
            filename = "TAYLOR_F" & Format(ProductInfo.DeviceFamily, "00") & _
                        "T" & Format(ProductInfo.DeviceType, "00") & _
                        "M" & Format(ProductInfo.DeviceModel, "00") & "_" & _
                        ProductInfo.FirmwareCode & "_FW" & _
                        Format(ProductInfo.FW_Ver, "00") & _
                        Format(ProductInfo.FW_Rev, "00") & _
                        "XX" & extension
            ' Both replacements run after the whole name is assembled, so they also apply to the
            ' firmware code and the extension.
            filename = filename.Replace(" ", "_")
            filename = filename.Replace("-", "_")
            Return True
        Catch ex As Exception
            filename = ""
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads the Taylor table resource for the device and finds the first row whose "exp" value
    ''' equals exp. It returns both the floating values (x0, F0-F7) and their 16-bit forms. The
    ''' 16-bit coefficients come straight from the U16_F columns. Returns False: with a message for
    ''' a missing resource or unreadable CSV; without one when no row matches; and after tracing on
    ''' any conversion exception.
    ''' </summary>
    Public Function getTaylorSeriesFromDescr(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                             ByVal exp As Single, _
                                             ByRef fTaylorXref As Single, _
                                             ByRef fTaylorF() As Single, _
                                             ByRef u16TaylorXref As UInt16, _
                                             ByRef au16fTaylorF() As UInt16) As Boolean

        Dim dtTaylor As New DataTable
        Dim stDevice As New CSeCommons.CDevice
        Dim stTaylorFilename As String = ""
        Dim oUtils As New SEUTILS.CUtils
        Dim stTaylorFilenameContent As String = ""

        Try
            '1) recupera il file name in base al codice del dispositivo
            Get_TAYLOR_filename_from_DeviceDescriptor(stDeviceDescriptor, stTaylorFilename, "")

            '2) leggo il filename dalle risorse
            stTaylorFilenameContent = My.Resources.ResourceManager.GetString(stTaylorFilename)

            If Trim(stTaylorFilenameContent) = "" Then
                MessageBox.Show("Versione di JUST non supportata, fornirsi di una versione" & vbCrLf & "più aggionrata del software", "Installazione JUST", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If


            If Not oUtils.ConvertCSVStringToDataTable(stTaylorFilenameContent, ";", dtTaylor) Then
                MessageBox.Show("Internal Error reading Taylor Table", "Internal Error 0004")
                Return False
            End If

            Dim exp_str As Single
            Dim dt_idx As Integer
            Dim boFound As Boolean = False
            For dt_idx = 0 To dtTaylor.Rows.Count - 1
                ' Each exp text is localized by FixGlobalizationChar before parsing, then compared
                ' with exact Single equality.
                exp_str = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("exp").ToString))
                If exp = exp_str Then

                    ReDim fTaylorF(7)
                    fTaylorXref = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("x0").ToString))
                    fTaylorF(0) = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("F0").ToString))
                    fTaylorF(1) = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("F1").ToString))
                    fTaylorF(2) = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("F2").ToString))
                    fTaylorF(3) = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("F3").ToString))
                    fTaylorF(4) = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("F4").ToString))
                    fTaylorF(5) = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("F5").ToString))
                    fTaylorF(6) = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("F6").ToString))
                    fTaylorF(7) = Convert.ToSingle(FixGlobalizationChar(dtTaylor.Rows(dt_idx).Item("F7").ToString))

                    ReDim au16fTaylorF(7)
                    ' The 16-bit reference is x0 × 1000, so x0 = 0.5 gives 500. Convert.ToUInt16
                    ' rounds half to even and throws OverflowException for results outside
                    ' 0-65535, which the Catch turns into False.
                    u16TaylorXref = Convert.ToUInt16(fTaylorXref * 1000.0F)
                    au16fTaylorF(0) = Convert.ToUInt16(dtTaylor.Rows(dt_idx).Item("U16_F0").ToString)
                    au16fTaylorF(1) = Convert.ToUInt16(dtTaylor.Rows(dt_idx).Item("U16_F1"))
                    au16fTaylorF(2) = Convert.ToUInt16(dtTaylor.Rows(dt_idx).Item("U16_F2"))
                    au16fTaylorF(3) = Convert.ToUInt16(dtTaylor.Rows(dt_idx).Item("U16_F3"))
                    au16fTaylorF(4) = Convert.ToUInt16(dtTaylor.Rows(dt_idx).Item("U16_F4"))
                    au16fTaylorF(5) = Convert.ToUInt16(dtTaylor.Rows(dt_idx).Item("U16_F5"))
                    au16fTaylorF(6) = Convert.ToUInt16(dtTaylor.Rows(dt_idx).Item("U16_F6"))
                    au16fTaylorF(7) = Convert.ToUInt16(dtTaylor.Rows(dt_idx).Item("U16_F7"))

                    boFound = True
                    Exit For

                End If
            Next dt_idx
            Return boFound

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes au8WrDataPacket to the configuration table in packets of up to 64 bytes through
    ''' TC_13_1_WriteConfigTable, addressing each packet by its word offset from u16StartOffset. For
    ''' JUST_FIRMWARE_CODE it first forces u16StartOffset to 0 and the instance sizes to the JUST
    ''' constants; any other code returns False without sending. The first write failure returns
    ''' False with ErrorCode from that write. Exceptions are traced and return False.
    ''' </summary>
    Public Function JUST_WriteConfigurationTable(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                                 ByRef u16StartOffset As UInt16, _
                                                 ByVal au8WrDataPacket() As Byte, _
                                                 Optional ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES = e_TMTC_ERRORCODES.ERROR_GENERIC) _
                                                 As Boolean

        Try
            'ATTENZIONE I PARAMETRI PASSATI COME PARAMETRI POTREBERO ESSERE AGGIORNATI IN BASE AL CODICE DEL DISPOSITIVO
            Dim u16DataPacketLength As Integer
            Dim au8DataBlock() As Byte = Nothing
            Dim u8Idx2 As Integer


            If stDeviceDescriptor.FirmwareCode = JUST_FIRMWARE_CODE Then
                u16StartOffset = JUST_CONFIGTABLE_STARTADDR
                Me.m_RTUConfigTableByteSize = JUST_CONFIGTABLE_BYTESIZE
                Me.m_RTUMaxPacketSize = JUST_TMTC_PAYLOAD_BYTESIZE

            Else
                Return False
            End If

            Dim u16MaxPacketSizeByte As Integer = Me.m_RTUMaxPacketSize
            Dim u8PacketMaxSizeHalfWord As Integer = CInt(Me.m_RTUMaxPacketSize / 2)

            u16DataPacketLength = au8WrDataPacket.Length

            ' For a 256-byte buffer the loop visits words 0, 32, 64, 96 and 128. At 128 no bytes
            ' remain, the block becomes empty and the Length check below skips the send, so
            ' exactly four packets are written.
            For u8Idx1 As Integer = u16StartOffset To u16StartOffset + CInt(au8WrDataPacket.Length / 2) Step u8PacketMaxSizeHalfWord

                ' The last packet is trimmed to the remaining bytes: a 200-byte buffer ends at
                ' word 96 with a packet of 200 - 3*64 = 8 bytes.
                If u16DataPacketLength < u16MaxPacketSizeByte Then
                    u16MaxPacketSizeByte = u16DataPacketLength
                End If

                'popola un array con i byte
                ReDim au8DataBlock((u16MaxPacketSizeByte) - 1)

                'copia il blocco dal buffer originale nel nuovo payload
                For u8Idx2 = 0 To u16MaxPacketSizeByte - 1
                    ' Word offset times 2 is the byte offset, so the packet at word 96 copies from
                    ' byte 192 onward.
                    au8DataBlock(u8Idx2) = au8WrDataPacket(((u8Idx1 - u16StartOffset) * 2) + u8Idx2)
                Next

                'invio il TC con i dati richiesti
                If au8DataBlock.Length > 0 Then
                    If Not TC_13_1_WriteConfigTable((u8Idx1), _
                                                        u16MaxPacketSizeByte, _
                                                        au8DataBlock, _
                                                        ErrorCode) Then
                        Return False
                    End If
                    'aggiorna la lunghezza del pacehtto da trasferire
                    u16DataPacketLength = u16DataPacketLength - u16MaxPacketSizeByte
                End If
            Next

            Return True
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' USO INTERNO PER IMPLEMENTARE UN WRITE IN CONFIG TABLE, NESSUN ACCESSO FISICO ALLA FLASH
    ''' USA ACCESSO LOGICO 
    ''' </summary>
    ''' <param name="StartAddr"></param>
    ''' <param name="BlockSize"></param>
    ''' <param name="DataPacket"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TC_13_1_WriteConfigTable(ByVal StartAddr As Integer, _
                                             ByVal BlockSize As Integer, _
                                             ByVal DataPacket() As Byte, _
                                             Optional ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES = e_TMTC_ERRORCODES.ERROR_GENERIC) _
                                                As Boolean


        ' Sends one TC13.1 whose payload is the two address bytes (StartAddr * 2, as for reads)
        ' followed by every byte of DataPacket, and requires a reply that validates as TM_ACK.
        ' Send and validation failures show a message box and return False with ErrorCode set.
        Dim au8BuffeTc(1) As Byte
        Dim au8BufferTm() As Byte = Nothing

        Dim stTMTC As New CSeCommons.CTMTC
        Dim stOperationName As String = "CSPROD Write Flash Command"
        Dim tmCommand As CSeCommons.CTMTC.t_TMTC_TM_TypeSubType
        Dim tcCommand As CSeCommons.CTMTC.t_TMTC_TC_TypeSubType

        Dim au8StartAddress(1) As Byte

        Dim i As Integer


        SEUTILS.CUtils.Int16ToBytes(StartAddr * 2, au8StartAddress(1), au8StartAddress(0))
        Dim u8BlockSize As Byte
        u8BlockSize = CType(BlockSize, Byte)
        'calcola dimensione buffer pari a 2 (startaddress) e buffersize
        ReDim au8BuffeTc((1 + DataPacket.Length + 1) - 1)
        au8BuffeTc(0) = au8StartAddress(0)
        au8BuffeTc(1) = au8StartAddress(1)
        For i = 0 To DataPacket.GetUpperBound(0)
            au8BuffeTc(2 + i) = DataPacket(i)
        Next

        tcCommand = CSeCommons.CTMTC.t_TMTC_TC_TypeSubType.TC13_1_WRITE_CONFIG_TABLE
        tmCommand = CSeCommons.CTMTC.t_TMTC_TM_TypeSubType.TM_ACK

        ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, _
                                              tcCommand, _
                                              au8BuffeTc, _
                                              au8BufferTm, _
                                              stOperationName, _
                                              0, _
                                              True, _
                                              0, _
                                              0)

        If ErrorCode <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            MessageBox.Show("Write Config Table, Operation Aborted due to " & ErrorCode.ToString, stOperationName)
            Return False
        End If

        ErrorCode = CSeCommons.CTMTC.TMTC_ValidateProcessTM(tmCommand, au8BufferTm, DataPacket, True)
        If ErrorCode <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
            MessageBox.Show("Write MemMap, Operation Aborted due to bad Telemetry Response ", stOperationName)
            Return False
        End If

        Return True

    End Function

#Region "CONFIG TABLE HANDLE SERIALIZATION"
    ''' <summary>
    ''' convert Config Table byte buffer to t_CONFIG_INFO
    ''' </summary>
    ''' <param name="stDeviceDescriptor"></param>
    ''' <param name="au8buffer"></param>
    ''' <param name="stJUSTConfigTable"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvetByteArray_TO_CONFIGTABLE(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                                   ByVal au8buffer() As Byte, _
                                                   ByRef stJUSTConfigTable As t_CONFIG_INFO) As Boolean
        ' Chooses the decoder by the configuration-table file name built from the descriptor with
        ' a ".csv" extension. The FW0001XX and FW0000XX names share one layout; any other name
        ' shows an error message and returns False. Exceptions are traced and return False.
        Dim stConfigTableFilename As String = ""
        Dim boConversionOk As Boolean = False
        Try

            CSeCommons.CDevice.GetConfigTableFilenameFromDeviceDescriptor(stDeviceDescriptor, stConfigTableFilename, ".csv")

            If stConfigTableFilename = "CONFIGTABLE_F01T01M01_SW0010Z00001_FW0001XX.csv" Or _
                stConfigTableFilename = "CONFIGTABLE_F01T01M01_SW0010Z00001_FW0000XX.csv" Then
                boConversionOk = ConvetByteArray_TO_CONFIGTABLE_F01T01M01_SW0010Z00001_FW0001XX(au8buffer, stJUSTConfigTable)
            Else
                'è previsto nelle prossime revisioni
                MessageBox.Show("Versione di ConfigTable: " & stConfigTableFilename & " missing", "internal error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                boConversionOk = False
            End If
            Return boConversionOk

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function

#Region "CONFIG TABLE MEMMAP SPECIFIC FUNCTIONS"

    ''' <summary>
    ''' Decodes a configuration-table image of at least 198 bytes field by field, with a running
    ''' index. The offsets match those written by
    ''' GetArrayFrom_CONFIGTABLE_F01T01M01_SW0010Z00001_FW0001XX. A table written by that method
    ''' therefore reads back the same values, apart from trimmed text and the rounding of the scaled
    ''' singles. The skipped bytes are the ones that method leaves at 0xFF. An index error shows the
    ''' exception text and returns False.
    ''' </summary>
    Private Function ConvetByteArray_TO_CONFIGTABLE_F01T01M01_SW0010Z00001_FW0001XX(ByVal DataPacket() As Byte, _
                                                                         ByRef stJUSTConfigTable As t_CONFIG_INFO) As Boolean

        Try

            Dim i As Integer
            Dim uIdx As Integer = 0
            Dim strChar As String
            Dim stUtils As New SEUTILS.CUtils

            stJUSTConfigTable.RTU_SN = ""
            ' Text fields are fixed-width. Each zero byte becomes a space and Trim then removes
            ' the padding, so "AB" followed by 14 zero bytes reads as "AB".
            For i = 0 To 16 - 1
                If DataPacket(uIdx) = 0 Then
                    strChar = " "
                Else
                    strChar = Chr(DataPacket(uIdx))
                End If
                stJUSTConfigTable.RTU_SN = stJUSTConfigTable.RTU_SN & strChar
                uIdx = uIdx + 1
            Next
            stJUSTConfigTable.RTU_SN = Trim(stJUSTConfigTable.RTU_SN)

            stJUSTConfigTable.RTU_IDENT = ""
            For i = 0 To 30 - 1
                If DataPacket(uIdx) = 0 Then
                    strChar = " "
                Else
                    strChar = Chr(DataPacket(uIdx))
                End If
                stJUSTConfigTable.RTU_IDENT = stJUSTConfigTable.RTU_IDENT & strChar
                uIdx = uIdx + 1
            Next
            stJUSTConfigTable.RTU_IDENT = Trim(stJUSTConfigTable.RTU_IDENT)

            stJUSTConfigTable.RTU_UTEN = ""
            For i = 0 To 20 - 1
                If DataPacket(uIdx) = 0 Then
                    strChar = " "
                Else
                    strChar = Chr(DataPacket(uIdx))
                End If
                stJUSTConfigTable.RTU_UTEN = stJUSTConfigTable.RTU_UTEN & strChar
                uIdx = uIdx + 1
            Next
            stJUSTConfigTable.RTU_UTEN = Trim(stJUSTConfigTable.RTU_UTEN)

            ' Byte 66 is skipped; HW_VERS is at 67.
            uIdx = uIdx + 1

            stJUSTConfigTable.HW_VERS = DataPacket(uIdx)
            uIdx = uIdx + 1


            ' RADIO1_NA spans bytes 68-69. The increment after it plus the two below skip past
            ' byte 70, leaving RADIO1_CH at 71.
            stJUSTConfigTable.RADIO1_NA = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            uIdx = uIdx + 1

            stJUSTConfigTable.RADIO1_CH = DataPacket(uIdx)
            uIdx = uIdx + 1


            Dim stRadio1Dest As String = ""
            For i = 0 To 16 - 1
                If DataPacket(uIdx) = 0 Then
                    strChar = " "
                Else
                    strChar = Chr(DataPacket(uIdx))
                End If
                stRadio1Dest = stRadio1Dest & strChar
                uIdx = uIdx + 1
            Next
            stRadio1Dest = Trim(stRadio1Dest)
            ' Bytes 72-87 hold the destination as 16 characters, which ConvertString2DestAddr
            ' turns into the 64-bit XBEE_DEST.
            SEUTILS.CUtils.ConvertString2DestAddr(stRadio1Dest, stJUSTConfigTable.XBEE_DEST)

            stJUSTConfigTable.XBEE_INIT = ""
            For i = 0 To 34 - 1
                If DataPacket(uIdx) = 0 Then
                    strChar = " "
                Else
                    strChar = Chr(DataPacket(uIdx))
                End If
                stJUSTConfigTable.XBEE_INIT = stJUSTConfigTable.XBEE_INIT & strChar
                uIdx = uIdx + 1
            Next
            stJUSTConfigTable.XBEE_INIT = Trim(stJUSTConfigTable.XBEE_INIT)


            ' Bytes 122-126 are skipped; Tdelta is the single byte at 127.
            uIdx = uIdx + 1
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.Tdelta = DataPacket(uIdx)
            uIdx = uIdx + 1

            ' From here each 16-bit field is read from two bytes, higher offset first, and the
            ' index advances by two. The sequence runs Tsoglia at 128-129, TradStart1 at 130-131,
            ' and so on up to u16X0 at 152-153.
            stJUSTConfigTable.Tsoglia = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.TradStart1 = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.TradStart2 = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.TdeltaStart2 = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.PROD_UNIT = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            ' EXP is stored as (EXP - 1) × 100, so a raw 33 decodes to 1.33.
            stJUSTConfigTable.EXP = CSng(1.0 + Convert.ToDouble(SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))) / 100.0)
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            ' Kq60 is stored unscaled, so a raw 60 decodes to 60.0.
            stJUSTConfigTable.Kq60 = Convert.ToSingle(SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx)))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            ' Kc1 and Kc2 are stored × 100, so a raw 85 decodes to 0.85.
            stJUSTConfigTable.Kc1 = CSng(Convert.ToDouble(SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx)) / 100.0))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.Kc2 = CSng(Convert.ToDouble(SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx)) / 100.0))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.ALFA = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.u16K1 = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.u16K2 = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            stJUSTConfigTable.u16X0 = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1
            ' The eight coefficients F0-F7 occupy bytes 154-169.
            ReDim stJUSTConfigTable.u16F(7)
            stJUSTConfigTable.u16F(0) = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            stJUSTConfigTable.u16F(1) = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            stJUSTConfigTable.u16F(2) = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            stJUSTConfigTable.u16F(3) = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            stJUSTConfigTable.u16F(4) = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            stJUSTConfigTable.u16F(5) = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            stJUSTConfigTable.u16F(6) = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            stJUSTConfigTable.u16F(7) = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            ' ESE_M is at 170 and ESE_Y at 171; byte 172 is skipped and ESE_G follows at 173.
            uIdx = uIdx + 1
            stJUSTConfigTable.ESE_M = DataPacket(uIdx)
            uIdx = uIdx + 1

            stJUSTConfigTable.ESE_Y = DataPacket(uIdx)
            uIdx = uIdx + 1
            uIdx = uIdx + 1

            stJUSTConfigTable.ESE_G = DataPacket(uIdx)
            uIdx = uIdx + 1

            ' Six single-byte radio timing fields occupy bytes 174-179, in the order NOACK_TM,
            ' NOACK_INTER, ACK_TM, ACK_INTER, CBIT_INTER, XBEE_INTER_SL.
            stJUSTConfigTable.NOACK_TM = DataPacket(uIdx)
            uIdx = uIdx + 1

            stJUSTConfigTable.NOACK_INTER = DataPacket(uIdx)
            uIdx = uIdx + 1

            stJUSTConfigTable.ACK_TM = DataPacket(uIdx)
            uIdx = uIdx + 1

            stJUSTConfigTable.ACK_INTER = DataPacket(uIdx)
            uIdx = uIdx + 1

            stJUSTConfigTable.CBIT_INTER = DataPacket(uIdx)
            uIdx = uIdx + 1

            stJUSTConfigTable.XBEE_INTER_SL = DataPacket(uIdx)
            uIdx = uIdx + 1

            ' Bytes 180-187 are not decoded.
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            uIdx = uIdx + 1


            ' NID_CENTRO is at bytes 188-189, RADIO1_DEST at 190-191 and RADIO1_MY at 192-193.
            stJUSTConfigTable.NID_CENTRO = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1

            stJUSTConfigTable.RADIO1_DEST = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            uIdx = uIdx + 1

            stJUSTConfigTable.RADIO1_MY = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(uIdx + 1), DataPacket(uIdx))
            uIdx = uIdx + 1

            ' Bytes 194-196 are skipped, so RTU_REG is the last decoded byte, at 197.
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            uIdx = uIdx + 1
            uIdx = uIdx + 1

            ' DetermineCurrentDeviceState treats an RTU_REG of 255 as MODE_UNREGISTERED.
            stJUSTConfigTable.RTU_REG = DataPacket(uIdx)
            uIdx = uIdx + 1

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' retrieve memmap stream/struct and stream from config table from product descriptor 
    ''' </summary>
    ''' <param name="stDeviceDescriptor"></param>
    ''' <param name="stConfigTable"></param>
    ''' <param name="au8Buffer"></param>
    ''' <param name="u16ConfigTableStartAddr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConfigStreamFromStruct(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                           ByVal stConfigTable As t_CONFIG_INFO, _
                                           ByRef au8Buffer() As Byte, _
                                           ByRef u16ConfigTableStartAddr As UInt16) As Boolean

        ' Serializes t_CONFIG_INFO back into a table image, using the encoder chosen by the
        ' device's configuration-table file name; it accepts the same two names as
        ' ConvetByteArray_TO_CONFIGTABLE. On an unknown name or a failed encode, au8Buffer becomes
        ' Nothing, the start address becomes 0 and False is returned. An exception is traced and
        ' returns False with whatever the outputs held.
        Dim stConfigTableFilename As String = ""
        Dim oUtils As New SEUTILS.CUtils

        Try
            '1) recupera il file name in base al codice del dispositivo
            '2) legge il contenuto del file
            '3) ritorna l'array di byte 

            CSeCommons.CDevice.GetConfigTableFilenameFromDeviceDescriptor(stDeviceDescriptor, stConfigTableFilename, ".csv")


            If stConfigTableFilename = "CONFIGTABLE_F01T01M01_SW0010Z00001_FW0001XX.csv" Or _
                stConfigTableFilename = "CONFIGTABLE_F01T01M01_SW0010Z00001_FW0000XX.csv" Then
                If Not GetArrayFrom_CONFIGTABLE_F01T01M01_SW0010Z00001_FW0001XX(stConfigTable, au8Buffer, u16ConfigTableStartAddr) Then
                    au8Buffer = Nothing
                    ' Assigning Nothing to a UInt16 sets it to 0.
                    u16ConfigTableStartAddr = Nothing
                    Return False
                End If
            Else
                'è previsto nelle prossime revisioni
                MessageBox.Show("Versione di ConfigTable: " & stConfigTableFilename & " missing", "internal error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                au8Buffer = Nothing
                u16ConfigTableStartAddr = Nothing
                Return False
            End If

            Return True

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Builds the 256-byte table image. The whole buffer is first set to 0xFF, then each field is
    ''' written at the offset the decoder reads it from. Every gap keeps or gets 0xFF, so bytes 198
    ''' to 255 stay 0xFF. Scaled values are rounded by Convert.ToUInt16. A value that scales outside
    ''' 0-65535, or a u16F with fewer than eight entries, throws; that is traced and returns False.
    ''' </summary>
    Private Function GetArrayFrom_CONFIGTABLE_F01T01M01_SW0010Z00001_FW0001XX(ByVal stConfigTable As t_CONFIG_INFO, _
                                                                              ByRef au8Buffer() As Byte, _
                                                                              ByRef u16OffsetAddr As UInt16) As Boolean
        Try

            Dim u16StartAddr As UInt16 = 0
            Dim u16ConfigTableSize As UInt16 = JUST_CONFIGTABLE_BYTESIZE

            Dim oUtils As New SEUTILS.CUtils
            Dim u8ConvertedByteArray() As Byte = Nothing


            Dim u16Index As Integer = 0
            ' The table image always starts at address 0.
            u16OffsetAddr = u16StartAddr

            'alloca uambiente di memoria
            ReDim Preserve au8Buffer((u16ConfigTableSize) - 1)

            Dim stXbeeDest As String

            'Copia la configtable direttamente nel buffer au8Buffer
            Dim i As Integer = 0
            For i = 0 To au8Buffer.Length - 1
                au8Buffer(i) = CByte(&HFF) 'init per ogni byte della config table representation
            Next

            i = 0
            'aggiorna il contenuto della configtable presentation sull config table representation
            ConvertOneStringToByteArray(stConfigTable.RTU_SN, u8ConvertedByteArray, True, 16)
            ' CopyByteBuffer returns the index just past the copied bytes, so across the three
            ' text fields i goes 0, 16, 46, 66.
            i = CopyByteBuffer(au8Buffer, i, 16, u8ConvertedByteArray, 0)
            ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, u8ConvertedByteArray, True, 30)
            i = CopyByteBuffer(au8Buffer, i, 30, u8ConvertedByteArray, 0)
            ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, u8ConvertedByteArray, True, 20)
            i = CopyByteBuffer(au8Buffer, i, 20, u8ConvertedByteArray, 0)

            ''''''''''''''''''''''''''''''''''''''''''
            '''''''''''''  NON USATi      '''''''''''
            au8Buffer(i) = CByte(&HFF)
            i = i + 1

            au8Buffer(i) = stConfigTable.HW_VERS
            i = i + 1

            ' The higher-offset byte argument comes first, matching the decoder's
            ' ConvertBytesToUint16 calls.
            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.RADIO1_NA, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            au8Buffer(i) = CByte(&HFF) 'RTU_HW_UART
            i = i + 1

            ''''''''''''''''''''''''''''''''''''''''''
            au8Buffer(i) = stConfigTable.RADIO1_CH
            i = i + 1

            stXbeeDest = ""
            ' XBEE_DEST goes out as a 16-character string at bytes 72-87, the form the decoder
            ' reads back with ConvertString2DestAddr.
            SEUTILS.CUtils.Convert64BitXbeeAddrToString(stConfigTable.XBEE_DEST, stXbeeDest)
            ConvertOneStringToByteArray(stXbeeDest, u8ConvertedByteArray, True, 16)
            i = CopyByteBuffer(au8Buffer, i, 16, u8ConvertedByteArray, 0)

            ConvertOneStringToByteArray(stConfigTable.XBEE_INIT, u8ConvertedByteArray, True, 34)
            i = CopyByteBuffer(au8Buffer, i, 34, u8ConvertedByteArray, 0)

            'NON ASSEGNATO
            au8Buffer(i) = CByte(&HFF)
            au8Buffer(i + 1) = CByte(&HFF)
            i = i + 2
            'NON ASSEGNATO
            au8Buffer(i) = CByte(&HFF)
            au8Buffer(i + 1) = CByte(&HFF)
            i = i + 2
            'NON ASSEGNATO
            au8Buffer(i) = CByte(&HFF)
            i = i + 1
            '''''''''''''''''''''''''''''''''''''''

            au8Buffer(i) = stConfigTable.Tdelta
            i = i + 1

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.Tsoglia, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.TradStart1, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.TradStart2, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.TdeltaStart2, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.PROD_UNIT, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            ' EXP 1.33 is stored as (1.33 - 1) × 100 rounded, which is 33. An EXP far enough below
            ' 1 to scale under -0.5 makes Convert.ToUInt16 throw OverflowException.
            SEUTILS.CUtils.ConvertUint16ToBytes(Convert.ToUInt16((stConfigTable.EXP - 1.0F) * 100.0F), au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(Convert.ToUInt16(stConfigTable.Kq60), au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            ' Kc1 and Kc2 are stored × 100 and rounded, so 0.85 becomes 85.
            SEUTILS.CUtils.ConvertUint16ToBytes(Convert.ToUInt16(stConfigTable.Kc1 * 100.0F), au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(Convert.ToUInt16(stConfigTable.Kc2 * 100.0F), au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.ALFA, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.u16K1, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.u16K2, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.u16X0, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            '' F
            For loop_idx As Integer = 0 To 8 - 1
                SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.u16F(loop_idx), au8Buffer(i + 1), au8Buffer(i))
                i = i + 2
            Next

            ''
            au8Buffer(i) = stConfigTable.ESE_M
            i = i + 1

            'ATTENZIONE IL BYTE BASSO IN ANNO 
            au8Buffer(i) = stConfigTable.ESE_Y
            i = i + 1

            ' Byte 172 is written as 0xFF, and the decoder skips it.
            au8Buffer(i) = CByte(&HFF) 'NON assegnato GIORNO SEMPRE 1
            i = i + 1

            'ATTENZIONE IL BYTE ALTO IN MESE 
            au8Buffer(i) = stConfigTable.ESE_G
            i = i + 1

            ''''''''''' PARAMETRI RADIO 
            au8Buffer(i) = stConfigTable.NOACK_TM
            i = i + 1

            au8Buffer(i) = stConfigTable.NOACK_INTER
            i = i + 1

            au8Buffer(i) = stConfigTable.ACK_TM
            i = i + 1

            au8Buffer(i) = stConfigTable.ACK_INTER
            i = i + 1

            au8Buffer(i) = stConfigTable.CBIT_INTER
            i = i + 1

            au8Buffer(i) = stConfigTable.XBEE_INTER_SL
            i = i + 1
            '''''''''''''''''''''''''''''''''''''''''''

            'NON ASSEGNATO
            i = i + 1
            ' These eight increments move past bytes 180-187 without writing, so those bytes keep
            ' the 0xFF set at the start.
            i = i + 1
            i = i + 1
            i = i + 1

            i = i + 1
            i = i + 1
            i = i + 1
            i = i + 1

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.NID_CENTRO, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.RADIO1_DEST, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(i + 1), au8Buffer(i))
            i = i + 2

            ' Bytes 194-196 are set to 0xFF, which puts RTU_REG at 197, the offset the decoder
            ' reads.
            au8Buffer(i) = CByte(&HFF)
            au8Buffer(i + 1) = CByte(&HFF)
            i = i + 2

            au8Buffer(i) = CByte(&HFF)
            i = i + 1

            au8Buffer(i) = stConfigTable.RTU_REG
            i = i + 1
            Return True

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies au8Data from index start to its end into au8Buffer, beginning at idx, and returns the
    ''' index after the last byte written. len is only compared with au8Data.Length: a mismatch
    ''' calls Debugger.Break, and the copy still uses au8Data's own length. Any exception returns
    ''' the index reached so far; for example, a Nothing au8Data returns idx unchanged.
    ''' </summary>
    Private Function CopyByteBuffer(ByRef au8Buffer() As Byte, _
                                    ByVal idx As Integer, _
                                    ByVal len As Integer, _
                                    ByVal au8Data() As Byte, _
                                    ByVal start As Integer) As Integer

        Dim u16Idx As Integer

        Try
            If len <> au8Data.Length Then
                Diagnostics.Debugger.Break()
            End If

            For u16Idx = start To au8Data.Length - 1
                au8Buffer(idx) = au8Data(u16Idx)
                idx = idx + 1
            Next
            Return idx
        Catch ex As Exception
            Return idx
        End Try

    End Function

#End Region

#End Region

#Region "TOLLERANZA"

    ''' <summary>
    ''' Riordina le detail accorpando le registrazioni sulla stessa chiave
    ''' dedicate alla lista failure 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReformatDailyReading( _
                               ByVal stDailyMeasure As t_DAILY_MEASURES, _
                               ByVal CurrentDate As Date, _
                               ByVal ChangeDay As Integer, _
                               ByVal ChangeMonth As Integer, _
                               ByVal stFailures() As CSeCommons.CDevice.t_FAILURE, _
                               ByVal stLastFailure As CSeCommons.CDevice.t_FAILURE, _
                               ByRef stCalendarMeasures As List(Of CDeviceJUST.t_JUST_READ_OUTPUT_ENTRY), _
                               ByRef MeasureTotal As Integer) As Boolean

        ' Turns the 372-slot daily array into a list of dated, cumulative entries covering one
        ' year, then labels each entry with the failures around its date. Each entry first gets
        ' stLastFailure's date and code. Those are then overwritten by the combined code of the
        ' sorted failures whose dates bracket the entry. Returns False only if ReorderFailureList
        ' does.
        Dim FailureDate As DateTime
        Dim CalendarDate As DateTime = CurrentDate
        Dim stEntry As t_JUST_READ_OUTPUT_ENTRY = Nothing
        Dim stFailureList As System.Collections.Generic.List(Of t_DEVICE_FAILURE_ENTRY)
        Dim k As Integer
        Dim boFoundDifference As Boolean
        ' The caller's list is cleared first. A Daily array of Nothing then returns True with an
        ' empty list and leaves MeasureTotal as passed in.
        stCalendarMeasures.Clear()

        If IsNothing(stDailyMeasure.Daily) = True Then
            ReformatDailyReading = True 'nessun dato
            GoTo ReformatCalendarReading_Exit
        End If

        boFoundDifference = False
        ' Walks back at most 366 days, starting from the day before CurrentDate, to the most
        ' recent ChangeMonth/ChangeDay. With CurrentDate 10 March and a change date of 1 October,
        ' it stops at 1 October of the previous year. A date that never occurs, such as 30
        ' February, leaves it 366 days back.
        For k = 0 To 365
            CalendarDate = CalendarDate.AddDays(-1)
            If CalendarDate.Month = ChangeMonth And CalendarDate.Day = ChangeDay Then Exit For
        Next

        MeasureTotal = 0
        Dim idx As Integer = 0
        For idx = 0 To 365
            Dim iDay As Integer = CalendarDate.Day
            ' Same layout as TC_5_3_DownloadDailyMeasures: 5 March gives (3-1)*31 + 4 = 66.
            Dim iIndex As Integer = ((CalendarDate.Month - 1) * 31) + (iDay - 1)
            If iIndex > stDailyMeasure.Daily.Length - 1 Then
                ReformatDailyReading = True ' senza datin da inserire giugno e dicembre del secondo anno
                Exit Function
            End If

            ' 0xFFFF marks a slot that yields no entry and adds nothing to the total.
            If stDailyMeasure.Daily(iIndex) <> &HFFFF Then 'serve diminuire il conteggio
                'costruisci l'indice
                If SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(stLastFailure.stTime, FailureDate) Then
                    stEntry.daFailureDate = FailureDate
                End If
                stEntry.FailureCode = stLastFailure.ErrorCode
                ' MeasureTotal is cumulative: daily values 3, 0xFFFF, 5 give two entries with
                ' Measure 3 and 8.
                MeasureTotal = MeasureTotal + CInt(stDailyMeasure.Daily(iIndex))
                stEntry.Measure = MeasureTotal
                stEntry.daValue = CalendarDate
                stCalendarMeasures.Add(stEntry)
            End If
            ' On 2 February of a non-leap year idx advances an extra step, so the walk covers 365
            ' dates instead of 366.
            If CalendarDate.Day = 2 And CalendarDate.Month = 2 Then
                If Not DateTime.IsLeapYear(CalendarDate.Year) Then
                    idx = idx + 1
                End If
            End If
            CalendarDate = CalendarDate.AddDays(1)
        Next

        '*****************************************************************************
        '** preparazione della lista dei failure visibili sulla TGDP e sul JUSTTOOL2
        '*****************************************************************************
        'Struttura la lista failure in modo da poter analizzare il singolo giorno
        Dim stReorderedFailureList As New List(Of t_DEVICE_FAILURE_ENTRY)
        If Not ReorderFailureList(stFailures, stReorderedFailureList) Then
            Return False
        End If
        Dim idx4, idx2, idx3 As Integer
        Dim stFailureEntry, stNextFailureEntry As t_DEVICE_FAILURE_ENTRY
        For idx4 = 0 To stCalendarMeasures.Count - 1
            For idx2 = 0 To stReorderedFailureList.Count - 1
                stFailureEntry = stReorderedFailureList(idx2)
                ' For the last failure, the bracket runs from its own time to midnight after its
                ' date.
                If idx2 = stReorderedFailureList.Count - 1 Then 'ultimo giorno
                    stNextFailureEntry = stFailureEntry
                    stNextFailureEntry.daValue = New Date(stFailureEntry.daValue.Year, stFailureEntry.daValue.Month, stFailureEntry.daValue.Day)
                    stNextFailureEntry.daValue = stNextFailureEntry.daValue.AddDays(1)   'setto il giorno successivo
                Else
                    stNextFailureEntry = stReorderedFailureList(idx2 + 1)
                End If
                ' Both bounds are inclusive, and later matching pairs overwrite earlier ones.
                ' Example: failures 0x0004 and 0x0080 on 3 March and 0x0010 on 10 March. A measure
                ' dated 5 March falls between the second 3 March entry and 10 March. It therefore
                ' gets the date 3 March and the code 0x0004 Or 0x0080 = 0x0084.
                If stFailureEntry.daValue <= stCalendarMeasures(idx4).daValue And stCalendarMeasures(idx4).daValue <= stNextFailureEntry.daValue Then
                    'la misura giornaliera é successiva alla prima registrazione giusta ed precede il resto delle registrazioni o Pari al giorno
                    'calcola il bitfield dei guasti giornalieri 
                    Dim u8DailyFiled As Integer = 0
                    For idx3 = 0 To stReorderedFailureList.Count - 1
                        'bitfield
                        If stReorderedFailureList(idx3).daValue.Day = stFailureEntry.daValue.Day And stReorderedFailureList(idx3).daValue.Month = stFailureEntry.daValue.Month And stReorderedFailureList(idx3).daValue.Year = stFailureEntry.daValue.Year Then
                            ' All failures on the same calendar day as stFailureEntry are OR-ed
                            ' together, whatever their time of day.
                            u8DailyFiled = u8DailyFiled Or stReorderedFailureList(idx3).FailureCode
                        End If
                    Next idx3

                    stEntry = stCalendarMeasures(idx4)
                    stEntry.daFailureDate = stFailureEntry.daValue
                    stEntry.FailureCode = u8DailyFiled
                    stCalendarMeasures(idx4) = stEntry

                End If
            Next
        Next
ReformatCalendarReading_Exit:
        Return True

    End Function

    ''' <summary>
    ''' Rebuilds the list from stFailures, leaving out entries whose code is 0xFFFF or whose
    ''' timestamp ConvertTMTCTimeStampToDate2 cannot convert. It then sorts the list by day in
    ''' ascending order. Only the day is compared through DateDiff("D"), so times within a day play
    ''' no part in the order. A stFailures of Nothing gives an empty list, and the result is always
    ''' True.
    ''' </summary>
    Public Shared Function ReorderFailureList(ByVal stFailures() As CSeCommons.CDevice.t_FAILURE, _
                                              ByRef sListaFailureIniziale As List(Of t_DEVICE_FAILURE_ENTRY)) As Boolean

        Dim FailureDate As DateTime
        Dim stCalendarDevicefailureIniziale As t_DEVICE_FAILURE_ENTRY
        Dim idx As Integer

        sListaFailureIniziale.Clear()
        If IsNothing(stFailures) Then
            Return True
        End If

        'inserisce i failure nella lista di failureIniziale
        For idx = 0 To stFailures.Length - 1
            ' Entries whose code is 0xFFFF are left out of the list.
            If stFailures(idx).ErrorCode <> &HFFFF Then
                If SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(stFailures(idx).stTime, FailureDate) Then
                    stCalendarDevicefailureIniziale.daValue = FailureDate
                    stCalendarDevicefailureIniziale.FailureCode = stFailures(idx).ErrorCode
                    sListaFailureIniziale.Add(stCalendarDevicefailureIniziale)
                End If
            End If
        Next

        'ordina 
        Dim i, j As Integer
        Dim stDailyFailureEntry, stDailyFailureEntry1, swap As t_DEVICE_FAILURE_ENTRY
        For i = 0 To sListaFailureIniziale.Count - 1
            For j = i + 1 To sListaFailureIniziale.Count - 1
                If DateDiff("D", sListaFailureIniziale(i).daValue, sListaFailureIniziale(j).daValue) < 0 Then
                    stDailyFailureEntry = sListaFailureIniziale(i)
                    stDailyFailureEntry1 = sListaFailureIniziale(j)
                    swap = stDailyFailureEntry
                    stDailyFailureEntry = stDailyFailureEntry1
                    stDailyFailureEntry1 = swap
                    sListaFailureIniziale(i) = stDailyFailureEntry
                    sListaFailureIniziale(j) = stDailyFailureEntry1
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Checks in priority order. Any nonzero IBIT gives MODE_INIT_FAIL; otherwise any nonzero CBIT
    ''' gives MODE_FAIL; otherwise an RTU_REG of 255 gives MODE_UNREGISTERED; otherwise
    ''' MODE_OPERATIVE. For example, IBIT 0, CBIT 0x0004 and RTU_REG 255 yield MODE_FAIL.
    ''' </summary>
    Public Shared Function DetermineCurrentDeviceState(ByVal IBIT As UInt16, ByVal CBIT As UInt16, ByVal RTU_REG As Byte) As e_OPERATIVE_MODES
        If IBIT > 0 Then
            DetermineCurrentDeviceState = e_OPERATIVE_MODES.MODE_INIT_FAIL
        ElseIf CBIT > 0 Then
            DetermineCurrentDeviceState = e_OPERATIVE_MODES.MODE_FAIL
        ElseIf RTU_REG = 255 Then
            DetermineCurrentDeviceState = e_OPERATIVE_MODES.MODE_UNREGISTERED
        Else
            DetermineCurrentDeviceState = e_OPERATIVE_MODES.MODE_OPERATIVE
        End If

    End Function

#End Region

#Region "STRUTTURE DATI"

    ''' <summary>
    ''' Decoded configuration table, produced and consumed by the two FW0001XX converters;
    ''' RADIO1_PWR and u8rsv02 are not read or written by them. EXP, Kc1 and Kc2 hold unscaled
    ''' values. u16F must have eight elements before it is encoded.
    ''' </summary>
    <Serializable()> Public Structure t_CONFIG_INFO
        Public RTU_SN As String
        Public RTU_IDENT As String
        Public RTU_UTEN As String
        Public RADIO1_NA As UInt16
        Public RADIO1_CH As Byte
        Public RADIO1_DEST As UInt16
        Public RADIO1_MY As UInt16
        Public RADIO1_PWR As Byte
        Public u8rsv02 As Byte
        Public ESE_Y As Byte
        Public ESE_M As Byte
        Public ESE_G As Byte
        Public EXP As Single
        Public Kq60 As Single
        Public Kc1 As Single
        Public Kc2 As Single
        Public u16K1 As UInt16
        Public u16K2 As UInt16
        Public u16X0 As UInt16
        Public u16F() As UInt16
        Public RTU_REG As Byte
        Public PROD_UNIT As UInt16
        Public ALFA As UInt16
        Public HW_VERS As Byte
        ''' <summary>
        ''' Held as a 64-bit number here, but stored in the table as 16 characters through the
        ''' SEUTILS conversion helpers.
        ''' </summary>
        Public XBEE_DEST As UInt64
        Public XBEE_INIT As String
        Public Tdelta As Byte
        Public Tsoglia As UInt16
        Public TradStart1 As UInt16
        Public TradStart2 As UInt16
        Public TdeltaStart2 As UInt16
        Public NOACK_INTER As Byte
        Public NOACK_TM As Byte
        Public ACK_INTER As Byte
        Public ACK_TM As Byte
        Public XBEE_INTER_SL As Byte
        Public CBIT_INTER As Byte
        Public NID_CENTRO As UInt16
    End Structure

    ''' <summary>
    ''' Date and code of one failure after ReorderFailureList. FailureCode is an Integer, and
    ''' ReformatDailyReading stores the OR of several codes in the same field of its output entries.
    ''' </summary>
    Public Structure t_DEVICE_FAILURE_ENTRY
        Public daValue As DateTime
        Public FailureCode As Integer
    End Structure

    <Serializable()> Public Structure t_DEVICE_Failures
        Public boPresent As Boolean
        Public downloadDate As DateTime
        Public stFailures() As CSeCommons.CDevice.t_FAILURE
    End Structure

    ''' <summary>
    ''' Pairs a raw table image with its decoded form.
    ''' </summary>
    <Serializable()> Public Structure t_DEVICE_RTU_CONFIGTABLE
        Public au8ConfigTable() As Byte
        Public stConfigTable As t_CONFIG_INFO
    End Structure

    <Serializable()> Public Structure t_JUST_Configuration
        Public boPreset As Boolean
        Public downloadDate As DateTime
        Public stConfig As t_CONFIG_INFO
        Public au8Buffer() As Byte
    End Structure

    ''' <summary>
    ''' Gathers in one record the device descriptor, device time, measures, failures, configuration
    ''' and status read from one device.
    ''' </summary>
    <Serializable()> Public Structure t_JUST_INFO_READ
        Public daExecutionDate As DateTime
        Public u64DestinationAddress As UInt64
        Public u16NodeID As UInt16
        Public stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR
        Public daDeviceTimestamp As DateTime
        Public stMisure As t_JUST_Measures
        Public stFailure As t_DEVICE_Failures
        Public stConfiguration As t_JUST_Configuration
        Public stStatus As t_JUST_STATUS
    End Structure

    <Serializable()> Public Structure t_JUST_INSTALLATION
        Public daExecutionDate As DateTime
        Public u64DestinationAddress As UInt64
        Public u16NodeID As UInt16
        Public stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR
        Public daDeviceTimestamp As DateTime
        Public stFailure As t_DEVICE_Failures
        Public stConfigurationBefore As t_JUST_Configuration
        Public stConfigurationWritten As t_JUST_Configuration
        Public stConfigurationVerify As t_JUST_Configuration
        Public stStatusBefore As t_JUST_STATUS
        Public stInputInfo As t_CONFIG_INFO
    End Structure

    ''' <summary>
    ''' Year and daily measure downloads grouped with their download time.
    ''' </summary>
    <Serializable()> Public Structure t_JUST_Measures
        Public boPreset As Boolean
        Public downloadDate As DateTime
        Public PeriodMeasure As t_DEVICE_RTU_PERIODIC_MEASURES
        Public DailyMeasure As t_DAILY_MEASURES
    End Structure

    ''' <summary>
    ''' One calendar entry from ReformatDailyReading: the day, the cumulative measure up to that
    ''' day, the OR-ed failure code and the date of the failure it was matched to.
    ''' </summary>
    <Serializable()> Public Structure t_JUST_READ_OUTPUT_ENTRY
        Public daValue As DateTime
        Public Measure As Integer
        Public FailureCode As Integer
        Public daFailureDate As DateTime
    End Structure

    ''' <summary>
    ''' Raw TM51 payload kept alongside its decoded t_JUST_TM51_Status.
    ''' </summary>
    <Serializable()> Public Structure t_JUST_STATUS
        Public boPreset As Boolean
        Public downloadDate As DateTime
        Public au8Buffer() As Byte
        Public stStatusJUST As t_JUST_TM51_Status
    End Structure

#End Region

End Class
