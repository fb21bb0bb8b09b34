' Defines a device class that maps supported-device enum values to model strings and
' latest-firmware labels, decodes error bitmasks and status names, and turns raw telemetry byte
' arrays into consumption structures. The shared converters are pure byte-offset decoders. The
' instance download methods send numbered telecommands through the inherited m_CInterface, check
' each reply with TMTC_ValidateProcessTM, and pass the decoded bytes to those converters. The
' result is either filled structures or False, with ErrorCode holding the first transport failure.
' The daily download and GetEntryDayFromReferenceTM53 share one reference numbering (100 to 123,
' two replies per month), so both depend on DEE_DAYS_PER_MONTH and TM_MEAS_DAY_DAYS_PER_TM staying
' in step.
Imports ELSALIN.ELSALIN_globals
Imports SEUTILS
Imports SEUTILS.CUtils
Imports CSeCommons
Imports CSeCommons.CTraceLog
Imports CSeCommons.CInterfaces
Imports CSeCommons.CTMTC
Imports CSeCommons.CDevice

Partial Public Class CDeviceJUST868 : Inherits CDevice868

#Region "CONSTANTS"

    ''' <summary>
    ''' Firmware labels are kept as display text and returned unchanged by GetLastSupportedFirmware;
    ''' nothing in this file parses them into a Version.
    ''' </summary>
    Public Const GIUSTO100R_LAST_FIRMWARE As String = "0.10.xx" '19/02/2018

    Public Const GIUSTO100RE_LAST_FIRMWARE As String = "0.10.xx" '19/02/2018 could be: 0.10.5

    Public Const GIUSTO100N_LAST_FIRMWARE As String = "0.2.xx" '19/02/2018

    Public Const GIUSTO100NE_LAST_FIRMWARE As String = "0.2.xx" '08/10/2018

    Public Const GIUSTO100NOMSWMBUS_LAST_FIRMWARE As String = "0.2.xx" '19/02/2018

    Public Const GIUSTO100NEOMSWMBUS_LAST_FIRMWARE As String = "0.2.xx" '08/10/2018

    Public Const DEFAULT_CONFIGTABLE_F01T01M07_SW132A As String = "CONFIGTABLE_F01T01M07_SW132A"

    Public Const DEFAULT_CONFIGTABLE_F01T01M08_SW132A As String = "CONFIGTABLE_F01T01M08_SW132A"

    Public Const NUM_AWAKENING_DAYS_PATCH_FOR_STANDARD_CONF As Byte = 27

    Public Const ENDGG_PATCH_FOR_STANDARD_CONF As Byte = 54

    Public Const NUM_AWAKENING_DAYS_PATCH_FOR_SPECIAL_CONF As Byte = 7

#End Region

    Public Const JUST868_READ_FILE_EXT As String = "gRd"

    Private m_OptionalFilename As String = ""

    Private m_Brand As CSeCommons.CDevice.brand = Nothing

#Region "ENUMS"

#End Region

#Region "CONSTANTS"


    Public Const JUST868_CONFIGTABLE_WITH_FACTORY_STARTADDR As Integer = 0

    Public Const JUST868_TMTC_PAYLOAD_BYTESIZE As Integer = 32

    'Giusto_100R
    Public Const GIUSTO_FW00001XX_TACTORYGTABLE_STARTADDR As Integer = 0
    ''' <summary>
    ''' Each firmware family has a start address and byte size pair; m_RTUConfigTableByteSize starts
    ''' from the size on the next line until something else sets it.
    ''' </summary>
    Public Const GIUSTO_FW00001XX_CONFIGTABLE_STARTADDR As Integer = 64
    Public Const GIUSTO_FW00001XX_CONFIGTABLE_BYTESIZE As Integer = 198

    'Giusto_100RE
    Public Const GIUSTO_FW00004XX_TACTORYGTABLE_STARTADDR As Integer = 0
    Public Const GIUSTO_FW00004XX_CONFIGTABLE_BYTESIZE As Integer = 260

    'Giusto_100N
    Public Const GIUSTO_FW00006XX_TACTORYGTABLE_STARTADDR As Integer = 0
    Public Const GIUSTO_FW00006XX_CONFIGTABLE_BYTESIZE As Integer = 312

    'Giusto_100NE
    Public Const GIUSTO_FW00008XX_FACTORYTABLE_STARTADDR As Integer = 0
    Public Const GIUSTO_FW00008XX_CONFIGTABLE_STARTADDR As Integer = 106
    Public Const GIUSTO_FW00008XX_CONFIGTABLE_BYTESIZE As Integer = 244

    'Giusto_100RE-100R New Hardware Version with added methods to count device working time!
    Public Const GIUSTO_100N_SW132A_FW00000XX_FACTORYTABLE_STARTADDR As Integer = 0
    Public Const GIUSTO_100N_SW132A_FW00000XX_CONFIGTABLE_STARTADDR As Integer = 106
    Public Const GIUSTO_100N_SW132A_FW00000XX_CONFIGTABLE_BYTESIZE As Integer = 250


    Public Const GIUSTO_100N_SW132A_FW00002XX_CONFIGTABLE_BYTESIZE As Integer = 280


    Public Const VBATT_MAX_LEVEL As Double = 3700.0R

    Public Const JUST868_NUMBER_OF_EVENTS_ENTRIES As Byte = 23

    Public Const EVENT_ENTRIES_NUMBER_RTU_VER009 As Byte = 30

    Public Const EVENT_ENTRIES_NUMBER_RTU_VER010 As Byte = 23


    ''' <summary>
    ''' Event entries are fixed-size records, so a log of 23 entries spans 23 * 8 = 184 bytes and
    ''' one of 30 entries spans 240 bytes.
    ''' </summary>
    Public Const EVENT_ENTRIES_BYTESIZE As UInt16 = 8

#End Region

#Region "SERVICE DEVICE CONSTANTS AND STRUCTURES"

    Public Const SCALA_UNITA_RESERVED_CH As Byte = &H1

    Public Const SCALA_UNITA_RESERVED_NA As Byte = &HA5

    Public Const RTU_DEFAULT_RADIO_POWER_LEVEL As Byte = 8

#End Region


    'WMBUS HCA constants
    Public Const HCA_Kq_MaxValue As Single = 18000.0F
    Public Const HCA_Kq_MinValue As Single = 10.0F
    'Giusto_100N-100NE-100R-100RE
    Public Const HCA_KC1_MinValue As Single = 0.0F
    Public Const HCA_KC1_MaxValue As Single = 10.0F
    Public Const HCA_KC2_MinValue As Single = 0.0F
    Public Const HCA_KC2_MaxValue As Single = 10.0F
    'Giusto_100N-100NE-100R-100RE
    Public Const HCA_Exp_MinValue As Single = 1.0F
    Public Const HCA_Exp_MaxValue As Single = 1.99F
    Public Const GIUSTO_Kc2_FACTORY_DEFAULT As Double = 2.5R
    Public Const GIUSTO_Kq60_FACTORY_DEFAULT As Double = 1000.0R


    ''' <summary>
    ''' Only the descriptor constructor in this file assigns this; the parameterless constructor
    ''' leaves it at its default value.
    ''' </summary>
    Private m_ProdDescr As CDevice.t_PRODUCT_DESCRIPTOR
    Private m_NumberOfFailureEntryPerTC As Integer
    Private m_TotalNumberOfEntry As Integer

    Private m_RTUConfigTableByteSize As UInt16 = GIUSTO_FW00001XX_CONFIGTABLE_BYTESIZE
    Private m_RTUConfigTableStartAddress As UInt16 = 0

    Private m_RTUMaxPacketSize As UInt16 = 32

    Private Const TC_TYPE_1_13_PRODUCTION_TEST_TC_BYTESIZE As Integer = 32
    Private Const PRODUCTION_TEST_TM_BYTESIZE As Integer = 32


    Private Const TC_TYPE_1_15_ICT_TEST_BYTESIZE As Integer = 20

    Private Const TC_TYPE_13_10_ICT_RESULT_BYTESIZE As Integer = 45

    ''' <summary>
    ''' Each month gets 31 slots in the daily array whatever its real length, so 12 * 31 = 372 slots
    ''' match Daily(0 To 371) in TC_DownloadDailyMeasures.
    ''' </summary>
    Private Const DEE_DAYS_PER_MONTH As Integer = 31

    ''' <summary>
    ''' A daily reply carries up to 16 values, so the first reply of a month fills 16 days and the
    ''' second fills the remaining 31 - 16 = 15.
    ''' </summary>
    Private Const TM_MEAS_DAY_DAYS_PER_TM As Integer = 16


    Private m_u16WorDeviceNodeID As UInt16

    Private m_RadioPowerLevel As Integer = RTU_DEFAULT_RADIO_POWER_LEVEL

    Private m_boForceInterface As Boolean = False
    Private m_ForcedInterface As CSeCommons.CInterfaces.t_INTERFACE_PORT

    Private m_AssociationDuration As Integer

    Private m_InterfaceDefaultPort As String = ""

    Private m_boHideInternalMessages As Boolean

    Private lblStatus As New System.Windows.Forms.Label

    ''' <summary>
    ''' Parallel to DEFAULT_C1COMP_TRerr: element i of each array belongs together, so both must
    ''' keep the same length of five.
    ''' </summary>
    Public Shared DEFAULT_C1COMP_TR() As Single = {0.0F, 32.0F, 55.0F, 80.0F, 110.0F}

    Public Shared DEFAULT_C1COMP_TRerr() As Single = {0.018F, 0.018F, 0.0F, -0.04F, -0.04F}

    ''' <summary>
    ''' Each bugged/patch pair differs by one patch step, for example 0.9.2 and 0.9.3, so they can
    ''' be compared with the three-part Version built by GetHcaFwVersion.
    ''' </summary>
    Public Shared _100R_BUGGED_FIRMWARE_VERSION As New System.Version(0, 9, 2)

    Public Shared _100N_BUGGED_FIRMWARE_VERSION As New System.Version(0, 1, 3)

    Public Shared _100R_PATCH_FIRMWARE_VERSION As New System.Version(0, 9, 3)

    Public Shared _100N_PATCH_FIRMWARE_VERSION As New System.Version(0, 1, 4)

    ''' <summary>
    ''' Three coefficients are followed by two UInt16.MaxValue slots, which become 65535 when stored
    ''' as Single.
    ''' </summary>
    Public Shared c1_comp_RefRadiator_Model() As Single = {0.000006, -0.001204, 1.0468608, UInt16.MaxValue, UInt16.MaxValue} 'Ver 5 01/02/2018

    Public Shared c2_comp_RefRadiator_Model() As Single = {0.000047, -0.007573, 1.274745, UInt16.MaxValue, UInt16.MaxValue} 'Ver 5 01/02/2018


    Private m_boDownloadDebugFailure As Boolean = False


    Private m_ApplicationName As String = String.Empty

    Private m_ComList As t_INTERFACE_PORT_LIST = Nothing

#Region "ENUMS"


#End Region


#Region "STATIC METHODS"



    ''' <summary>
    ''' Returns an empty string for GENERIC and for any enum value not listed, so callers must treat
    ''' an empty result as no model.
    ''' </summary>
    Public Shared Function GetModelNameFromDevice(ByVal SupportedDevice As e_SUPPORTED_DEVICES) As String
        Select Case SupportedDevice
            Case e_SUPPORTED_DEVICES.GIUSTO_100R
                Return GIUSTO100R_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.GIUSTO_100RE
                Return GIUSTO100RE_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.GIUSTO_100N
                Return GIUSTO100N_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.GIUSTO_100NE
                Return GIUSTO100NE_DEVICE_STRING


            Case e_SUPPORTED_DEVICES.CONTO_100R
                Return CONTO100R_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.CONTO_100RE
                Return CONTO100RE_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.CONTO_100N
                Return CONTO100N_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.CONTO_100NE
                Return CONTO100NE_DEVICE_STRING


            Case e_SUPPORTED_DEVICES.GIUSTO_100N2
                Return GIUSTO100NOMSWMBUS_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.GIUSTO_100N2E
                Return GIUSTO100NEOMSWMBUS_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.CONTO_100N2
                Return CONTO100NOMSWMBUS_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.CONTO_100N2E
                Return CONTO100NEOMSWMBUS_DEVICE_STRING

            Case e_SUPPORTED_DEVICES.GENERIC
                Return ""

            Case Else
                Return ""

        End Select


    End Function

    ''' <summary>
    ''' Matching is exact and case-sensitive on the model string; the second group of model strings
    ''' reuses the firmware labels of the first group, and an unknown name yields an empty string.
    ''' </summary>
    Public Shared Function GetLastSupportedFirmware(ByVal ModelName As String) As String
        Select Case ModelName
            Case GIUSTO100R_DEVICE_STRING
                Return GIUSTO100R_LAST_FIRMWARE

            Case GIUSTO100RE_DEVICE_STRING
                Return GIUSTO100RE_LAST_FIRMWARE

            Case GIUSTO100N_DEVICE_STRING
                Return GIUSTO100N_LAST_FIRMWARE

            Case GIUSTO100NE_DEVICE_STRING
                Return GIUSTO100NE_LAST_FIRMWARE


            Case CONTO100R_DEVICE_STRING
                Return GIUSTO100R_LAST_FIRMWARE

            Case CONTO100RE_DEVICE_STRING
                Return GIUSTO100RE_LAST_FIRMWARE

            Case CONTO100N_DEVICE_STRING
                Return GIUSTO100N_LAST_FIRMWARE

            Case CONTO100NE_DEVICE_STRING
                Return GIUSTO100NE_LAST_FIRMWARE


            Case GIUSTO100NOMSWMBUS_DEVICE_STRING
                Return GIUSTO100NOMSWMBUS_LAST_FIRMWARE

            Case GIUSTO100NEOMSWMBUS_DEVICE_STRING
                Return GIUSTO100NEOMSWMBUS_LAST_FIRMWARE

            Case Else
                Return ""

        End Select
    End Function

    Public Shared Function DeviceErrorCode() As Array

        Return System.Enum.GetValues(GetType(GIUSTO_ERROR_CODE))

    End Function

    ''' <summary>
    ''' Builds one line per set bit in the low 16 bits. For example, ErrorCode 5 sets bits 0 and 2,
    ''' giving "0001 : " plus the description of mask 1, then "0004 : " plus the description of mask
    ''' 4. A value of 0 gives an empty list.
    ''' </summary>
    Public Shared Function GetErrorCodeDescription(ByVal ErrorCode As UInt16, ByVal ShowFailureCode As Boolean) As List(Of String)
        Dim sret As New List(Of String)
        Dim stmp As String = ""
        Dim ErrorList As New System.Collections.BitArray(New Integer() {ErrorCode})
        For i As Integer = 0 To 15
            If ErrorList(i) Then
                If ShowFailureCode Then
                    ' The mask is formatted as four uppercase hex digits, so bit 15 shows as 8000.
                    stmp = (1 << i).ToString("X4") & " : "
                Else
                    stmp = ""
                End If
                stmp &= CUtils.GetDescription(CType(1 << i, GIUSTO_ERROR_CODE))
                sret.Add(stmp)
            End If
        Next
        Return sret
    End Function

    ''' <summary>
    ''' The string is compared case-sensitively against each enum member name, and the first match
    ''' is returned. UNDEFINED is returned when nothing matches, including for an empty string.
    ''' </summary>
    Public Shared Function GetDeviceStatusFromString(ByVal eDeviceStatus As String) As e_OPERATIVE_MODES
        GetDeviceStatusFromString = e_OPERATIVE_MODES.UNDEFINED
        Dim ListOfStatus As Array = System.Enum.GetValues(GetType(e_OPERATIVE_MODES))
        For Each STATUS As e_OPERATIVE_MODES In ListOfStatus
            If eDeviceStatus = STATUS.ToString Then
                Return STATUS
            End If
        Next
    End Function

    ''' <summary>
    ''' The version has three parts only, so its Revision is -1; comparisons against the shared
    ''' Version fields in this class use the same three parts.
    ''' </summary>
    Public Shared Function GetHcaFwVersion(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR) As Version
        With stDeviceDescriptor
            Return New Version(.FW_Ver, .FW_Rev, .FW_Pacth)
        End With
    End Function

    ''' <summary>
    ''' Fields are joined in the order type, family, model, each separated by an underscore.
    ''' </summary>
    Public Shared Function GetHcaDeviceTypeFamilyModel(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR) As String
        With stDeviceDescriptor
            Return .DeviceType & "_" & .DeviceFamily & "_" & .DeviceModel
        End With
    End Function

    ''' <summary>
    ''' if UseDescriptor then is manufactured dynamically 
    ''' Esempio GIUSTO_100R-00.02.17 --> Family= GIUSTO, Type= 100, Model= R, Ver = 0, Rev = 2, Patch= 17
    ''' </summary>
    ''' <param name="DeviceInfoDescriptor"></param>
    ''' <remarks></remarks>
    Sub New(ByRef DeviceInfoDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR)
        ' Only the descriptor is stored; the interface is not set here, unlike the parameterless
        ' constructor.
        m_ProdDescr = DeviceInfoDescriptor
    End Sub

    Sub New()
        ' This sets the current interface with the TORLATRA brand name and the global superuser and
        ' debug modes.
        MyBase.SetCurrentInterface = New CInterfaces(g_MODE_SUPERUSER, g_MODE_DEBUG, ELSALIN_globals.e_BRAND.TORLATRA.ToString, False)
    End Sub
#End Region

#Region "STRUCTS"


#End Region

#Region " JUST 868TC COMMANDS "


    ''' <summary>
    ''' Returns a fixed count used by callers to size or report the yearly download.
    ''' </summary>
    Public Shared Function NumberOfTC_DownloadYearMeasures() As Integer

        Return 1

    End Function

    ''' <summary>
    ''' Matches the 24 telecommands sent by TC_DownloadDailyMeasures, two for each of 12 months.
    ''' </summary>
    Public Shared Function NumberOfTC_DownloadDailyMeasures() As Integer
        Return 24
    End Function

    ''' <summary>
    ''' Returns True only when decoding succeeds or in discovery mode. Failures from ReadMeasures
    ''' are recorded in readWMBUSPacketResult while still returning True; exceptions return False.
    ''' </summary>
    Public Shared Function ConvertHcaWMbusByteArrayToPeriodicConsumptionEntry(ByRef stHcaWMbus_Status As t_JUST868_TM51_Status, ByVal DataPacket() As Byte,
                                                                              ByVal MaddAesKey As String, ByVal managePacketMBUS As CMBusPacket,
                                                                              ByRef listOfHcaMeasures As SortedList(Of Date, CHcaOmsWMbus.CHCAMeasures),
                                                                               Optional IsDiscoveryRTU As Boolean = False) As Boolean
        Try
            ' In discovery mode nothing is decoded, and both the status and the list are left as
            ' the caller passed them.
            If IsDiscoveryRTU Then
                Return True
            End If
            ' Only this CI field is decoded; the CType below depends on the packet being a
            ' CHcaOmsWMbus.
            If managePacketMBUS.CI_Field <> CMBusPacket.CI_FIELD_TYPE.HCA_WMBUS_RESPONSE_LONG_TRANSPORT_ENCRYPTED_12 Then
                Return False
            End If
            With CType(managePacketMBUS, CHcaOmsWMbus)
                ' The generation byte holds the minor version in its high nibble and the patch in
                ' its low nibble, so &H25 gives minor 2 and patch 5.
                stHcaWMbus_Status.u8FwMinor = (.GenerationField And &HF0) : stHcaWMbus_Status.u8FwMinor >>= 4 'FIRMWARE MINOR
                stHcaWMbus_Status.u8FwPatch = (.GenerationField And &HF) 'FIRMWARE PATCH
                ' ReadMeasures fills listOfHcaMeasures and must run before the last entry is read
                ' below.
                Dim ReadMeasures As CMBusPacket.READ_MEASURE_RESULT = .ReadMeasures(listOfHcaMeasures)
                stHcaWMbus_Status.u8ApplicationState = .Status 'check documentation
                stHcaWMbus_Status.u8DeviceFamily = .DeviceFamily
                stHcaWMbus_Status.u8DeviceType = .DeviceType
                stHcaWMbus_Status.u8DeviceModel = .DeviceModel
                ' On success, battery, current consumption and failures are copied only if the
                ' list holds at least one entry.
                If ReadMeasures = CRITICALERRORS_FOR_HCAJUST_TASKS.NONE Then
                    'STORE BATTERY AND LAST FAILURES ON EXTERNAL STRUCTURE
                    If Not listOfHcaMeasures Is Nothing AndAlso listOfHcaMeasures.Count > 0 Then
                        ' A SortedList is ordered by date key, so Last is the most recent measure.
                        With listOfHcaMeasures.Last.Value
                            stHcaWMbus_Status.u16CurrentConsumption = .UR
                            stHcaWMbus_Status.u8Vbatt = .Battery
                        End With
                        stHcaWMbus_Status.stLastFailures = listOfHcaMeasures.Last.Value.Failure
                    End If
                Else
                    stHcaWMbus_Status.readWMBUSPacketResult = ReadMeasures
                End If

            End With
        Catch ex As Exception

            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The expected layout is: byte 0 is the period field, bytes 1 to 3 are year, month and day,
    ''' bytes 4 and 5 are the total, and bytes 6 to 29 are 12 monthly pairs. A packet shorter than
    ''' 30 bytes throws, is traced and returns False, leaving the entry partly filled.
    ''' </summary>
    Public Shared Function ConvertByteArrayToPeriodicConsumptionEntry(ByVal au8DataPacket() As Byte, ByRef stPeriod As t_PERIODIC_CONSUMPTION_ENTRY) As Boolean
        Dim cu As New CUtils
        Try

            stPeriod.TotalPeriod = 0
            ' Resetting the totals and the month array first keeps values from an earlier decode
            ' from surviving into this one.
            stPeriod.Monthy = New UInt16(0 To 11) {}
            ' A full copy of the raw packet is kept with the entry, whatever its length.
            ReDim stPeriod.au8ByteArray(0 To au8DataPacket.Length - 1)
            For i As Integer = 0 To au8DataPacket.Length - 1
                stPeriod.au8ByteArray(i) = au8DataPacket(i)
            Next
            stPeriod.PeriodField = au8DataPacket(0)
            stPeriod.DataEsercizio.Year = au8DataPacket(1)
            stPeriod.DataEsercizio.Month = au8DataPacket(2)
            stPeriod.DataEsercizio.Day = au8DataPacket(3)
            ' Each 16-bit value is passed with its higher-offset byte first, the same argument
            ' order used by every converter call in this file.
            stPeriod.TotalPeriod = cu.ConvertBytesToUint16(au8DataPacket(5), au8DataPacket(4))
            Dim index As Integer = 6
            For i As Integer = 0 To 11
                ' Month i reads bytes 6 + 2i and 7 + 2i, so month 11 ends at byte 29.
                stPeriod.Monthy(i) = CType(cu.ConvertBytesToUint16(au8DataPacket(index + 2 * i + 1), au8DataPacket(index + 2 * i + 0)), UInt16)
            Next
            Return True
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Decodes two period entries from one packet with no exception handling, so a short packet
    ''' throws to the caller. The first entry uses date bytes 1 to 3, total 5 and 6, and months 7 to
    ''' 30. The second uses date bytes 33 to 35, total 37 and 38, and months 39 to 62, so at least
    ''' 63 bytes are needed.
    ''' </summary>
    Public Function ConvertByteArray_2_RTU_LASTS_YEARS(ByVal au8DataPacket() As Byte, ByRef stLastsPeriods() As t_PERIODIC_CONSUMPTION_ENTRY) As Boolean
        Dim cu As New CUtils
        Dim iPeriod As Integer = 0
        Dim index As Integer
        ' The array is reallocated to exactly two entries, discarding whatever the caller passed
        ' in.
        ReDim stLastsPeriods(0 To 1)
        index = 1
        stLastsPeriods(iPeriod).DataEsercizio.Year = au8DataPacket(index + 0)
        stLastsPeriods(iPeriod).DataEsercizio.Month = au8DataPacket(index + 1)
        stLastsPeriods(iPeriod).DataEsercizio.Day = au8DataPacket(index + 2)
        stLastsPeriods(iPeriod).DataEsercizio.Hour = 0
        stLastsPeriods(iPeriod).DataEsercizio.Minute = 0
        stLastsPeriods(iPeriod).DataEsercizio.Second = 0
        ' Moves from the date at offset 1 to the total at offset 5, so byte 4 is not read.
        index += 4
        stLastsPeriods(iPeriod).TotalPeriod = cu.ConvertBytesToUint16(au8DataPacket(index + 1), au8DataPacket(index + 0))
        index += 2
        ReDim stLastsPeriods(iPeriod).Monthy(0 To 11)
        For i As Integer = 0 To 11
            stLastsPeriods(iPeriod).Monthy(i) = cu.ConvertBytesToUint16(au8DataPacket(index + 1), au8DataPacket(index + 0))
            index += 2
        Next

        iPeriod = 1
        ' After the first month loop, index is 31; this step moves it to 33, where the second
        ' entry's date starts.
        index += 2
        stLastsPeriods(iPeriod).DataEsercizio.Year = au8DataPacket(index + 0)
        stLastsPeriods(iPeriod).DataEsercizio.Month = au8DataPacket(index + 1)
        stLastsPeriods(iPeriod).DataEsercizio.Day = au8DataPacket(index + 2)
        stLastsPeriods(iPeriod).DataEsercizio.Hour = 0
        stLastsPeriods(iPeriod).DataEsercizio.Minute = 0
        stLastsPeriods(iPeriod).DataEsercizio.Second = 0
        index = index + 4
        stLastsPeriods(iPeriod).TotalPeriod = cu.ConvertBytesToUint16(au8DataPacket(index + 1), au8DataPacket(index + 0))
        index += 2
        ReDim stLastsPeriods(iPeriod).Monthy(0 To 11)
        For i As Integer = 0 To 11
            stLastsPeriods(iPeriod).Monthy(i) = cu.ConvertBytesToUint16(au8DataPacket(index + 1), au8DataPacket(index + 0))
            index += 2
        Next

        Return True
    End Function

    ''' <summary>
    ''' Sends three telecommands, one per period index, and decodes each reply into the matching
    ''' entry. A transport error stops the loop and returns False with that ErrorCode.
    ''' </summary>
    Public Function TC_5_2_DownloadYearMeasures(ByVal TMTC_Channel As CSeCommons.CInterfaces.t_CHANNEL,
                                                 ByRef stPeriodMeasure As t_JUST868_PERIODIC_CONSUMPTION,
                                                 ByRef ErrorCode As CTMTC.e_TMTC_ERRORCODES, Optional ByVal DisableMessage As Boolean = False) As Boolean

        Dim DtDialogMsg As String = MLString.ml_string(1466, "TC Scarico Consumi Mese-Anno")

        Dim tmtc As New CTMTC
        Dim cu As New CUtils
        Dim TC_Data() As Byte = Nothing
        Dim DecodedTMData() As Byte = Nothing
        Dim TM_Data() As Byte = Nothing
        Try
            ErrorCode = CTMTC.e_TMTC_ERRORCODES.WRONG_CHANNEL_CRC_DATA
            ' ReDim Preserve keeps any entries the caller already had while fixing the array at
            ' three entries.
            ReDim Preserve stPeriodMeasure.stPeriods(0 To 2)
            For i As Integer = 0 To stPeriodMeasure.stPeriods.Length - 1
                ReDim TC_Data(0)
                ' The single payload byte is the period index 0, 1 or 2.
                TC_Data(0) = i
                ErrorCode = m_CInterface.SendTCWaitTM(TMTC_Channel, 82, TC_Data, TM_Data, DtDialogMsg, 0, True, 0, 0)
                If ErrorCode <> CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                    Return False
                End If
                ErrorCode = TMTC_ValidateProcessTM(82, TM_Data, DecodedTMData, True)
                If ErrorCode = CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                    ' A reply that validates but cannot be decoded aborts the whole download with
                    ' False.
                    If Not ConvertByteArrayToPeriodicConsumptionEntry(DecodedTMData, stPeriodMeasure.stPeriods(i)) Then Return False
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Sends 24 telecommands on the interface's own channel and scatters each reply into a 372-slot
    ''' daily array at 31 slots per month. The first reference of a month fills days 0 to 15 and the
    ''' second fills days 16 to 30.
    ''' </summary>
    Public Function TC_DownloadDailyMeasures(ByRef stDailyMeas As t_DAILY_MEASURES, ByRef ErrorCode As CTMTC.e_TMTC_ERRORCODES) As Boolean
        Dim DialogMsg As String = MLString.ml_string(1467, "TC Scarico Consumi Giornalieri")
        Dim tmtc As New CTMTC
        Dim cu As New CUtils
        Dim TC_Data() As Byte = Nothing
        Dim DecodedTMData() As Byte = Nothing
        Dim TM_Data() As Byte = Nothing

        Try
            ErrorCode = 0
            ' Every slot is zeroed first, so days missing from a reply stay at 0 rather than
            ' keeping old values.
            ReDim stDailyMeas.Daily(0 To 371)
            For i As Integer = 0 To stDailyMeas.Daily.Length - 1
                stDailyMeas.Daily(i) = 0
            Next

            ' Payload references run from 100 to 123; an even offset is the first half of a month
            ' and an odd offset the second half.
            For i As Integer = 0 To 23
                ReDim Preserve TC_Data(0)
                TC_Data(0) = 100 + i
                ErrorCode = m_CInterface.SendTCWaitTM(Me.m_CInterface.m_stChannel, 83, TC_Data, TM_Data, DialogMsg, 0, True, 0, 0)
                If ErrorCode <> CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                    Return False
                End If
                ErrorCode = TMTC_ValidateProcessTM(83, TM_Data, DecodedTMData, True)
                If ErrorCode = CTMTC.e_TMTC_ERRORCODES.NO_ERROR Then
                    Dim Reference As Integer = DecodedTMData(0)
                    ' The reference is taken from the reply's byte 0, not from the payload sent,
                    ' so the reply alone decides where its values land.
                    Dim FirstBhDay As Integer = ((Reference - 100) Mod 2)
                    ' Example: reference 103 gives FirstBhDay 1 and start slot Int(2 / 2) * 31 +
                    ' 16 = 47, and the loop below fills slots 47 to 61. Reference 123 starts at 11
                    ' * 31 + 16 = 357 and ends at 371, the last slot.
                    Dim iFirstDayOfBiHour As Integer = Int((Reference - FirstBhDay - 100) / 2) * DEE_DAYS_PER_MONTH + FirstBhDay * TM_MEAS_DAY_DAYS_PER_TM
                    stDailyMeas.u8Reference = Reference
                    ' The loop takes 16 values for a first half and 15 for a second half, which
                    ' adds up to the 31 slots of a month.
                    For j As Integer = 0 To TM_MEAS_DAY_DAYS_PER_TM - FirstBhDay - 1
                        ' Values start after the reference byte, so day j reads reply bytes 2j + 1
                        ' and 2j + 2.
                        stDailyMeas.Daily(iFirstDayOfBiHour + j) = cu.ConvertBytesToUint16(DecodedTMData((2 * j) + 1 + 1), DecodedTMData((2 * j) + 0 + 1))
                    Next
                End If
            Next
            Return True
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Maps a daily reply reference to a 1-based month and the starting day offset, using the same
    ''' halves as TC_DownloadDailyMeasures. Out-of-range input sets both outputs to -1 and returns
    ''' False.
    ''' </summary>
    Public Shared Function GetEntryDayFromReferenceTM53(ByVal u8Reference As Byte, ByRef Month As Integer, ByRef EntryDay As Integer) As Boolean
        Try
            ' Only 100 to 123 are valid, the 24 references sent by the daily download.
            If u8Reference < 100 Or u8Reference > 123 Then
                Month = -1
                EntryDay = -1
                Return False
            End If
            Dim FirstBhDay As Integer = ((u8Reference - 100) Mod 2)
            ' Example: reference 103 gives FirstBhDay 1 and Month CInt(2 / 2) + 1 = 2; subtracting
            ' FirstBhDay first keeps the division exact, so no rounding occurs.
            Month = CInt(((u8Reference - FirstBhDay - 100) / 2)) + 1
            ' The result is 0 for the first half of a month and 16 for the second, the same
            ' offsets the daily download uses within each 31-slot month.
            EntryDay = FirstBhDay * TM_MEAS_DAY_DAYS_PER_TM

            Return True
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function

#End Region

End Class
