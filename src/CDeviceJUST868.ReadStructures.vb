Imports CSeCommons
Imports SEUTILS
Imports CSeCommons.CMBusPacket

Partial Public Class CDeviceJUST868
    Inherits CDevice868

#Region "Types"
    ''' <summary>
    ''' Measures to read for JUST868
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_JUST868_Measures
        ''' <summary>
        ''' The four measure lists are Nothing until assigned. Copying this structure copies only
        ''' the list references, so the copies share the same entries.
        ''' </summary>
        Dim boPreset As Boolean
        Dim downloadDate As Date
        Dim PeriodMeasure As t_JUST868_PERIODIC_CONSUMPTION
        Dim DailyMeasure As t_DAILY_MEASURES
        Dim Version As Integer
        ''' <summary>
        ''' Each list has a NotReAligned counterpart held next to it, so both forms travel together
        ''' in one read result.
        ''' </summary>
        Dim ListOfDailyMeasuresNotReAligned As List(Of t_JUST_READ_OUTPUT_ENTRY)
        Dim ListOfMontlyMeasuresNotReAligned As List(Of t_JUST_READ_OUTPUT_ENTRY)
        Dim ListOfDailyMeasures As List(Of t_JUST_READ_OUTPUT_ENTRY)
        Dim ListOfMontlyMeasures As List(Of t_JUST_READ_OUTPUT_ENTRY)
    End Structure

    ''' <summary>
    ''' Fields declared with Dim in a structure are public. Measure and FailureCode are Integer
    ''' here, so a UInt16 FailureCode from t_TM_57_PERIODICS (up to 65535) fits without overflow.
    ''' </summary>
    <Serializable()> _
    Structure t_JUST_READ_OUTPUT_ENTRY
        Dim daValue As Date
        Dim Measure As Integer
        Dim FailureCode As Integer
        Dim daFailureDate As Date
        Dim SerialNumber As String
        Dim deviceDate As Date
        Dim MasterDate As Date
        Dim Origin As e_MEASURE_ORIGIN
    End Structure

    ''' <summary>
    ''' Metering status to read for JUST868
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
   Structure t_JUST868_METERING_STATUS
        Dim boPreset As Boolean
        Dim downloadDate As Date
        ''' <summary>
        ''' au8Buffer is Nothing until assigned, and copies of this structure share the same array.
        ''' </summary>
        Dim au8Buffer() As Byte
        Dim stRegisters As t_JUST868_TM50_MeasureStatus
        Dim stLastFailuresReAligned As t_FAILURE
    End Structure

    ''' <summary>
    ''' TM50 : Measure status to read for JUST868
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_JUST868_TM50_MeasureStatus
        Dim SerialNumber As String
        Dim u16CBIT As UInt16
        Dim stLastFailures As t_FAILURE
        Dim u8measurement_mode As Byte
        Dim u16ambient_temp As UInt16
        Dim u16radiator_temp As UInt16
        Dim u16HeatCounsumtion As UInt16
        Dim HeatCountingRate As Single
        Dim HeatCounsumtion As Single
        Dim fTR As Single
        Dim fTA As Single
        Dim u16Vbatt As UInt16
        Dim u8Buttons As Byte
        Dim stButtAndIo As t_TM50_ButtonAndFlag
        Dim u16BatteryCapacity As UInt16
    End Structure

    ''' <summary>
    ''' TM51 : Status to read for JUST868
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_JUST868_TM51_Status
        Dim SerialNumber As String
        Dim u8DeviceFamily As Byte
        Dim u8DeviceType As Byte
        Dim u8DeviceModel As Byte
        Dim u8FwMajor As Byte
        Dim u8FwMinor As Byte
        Dim u8FwPatch As Byte
        Dim u16IBIT As UInt16
        Dim u8PORreg As Byte
        Dim u8StackPtrReg As Byte
        Dim u8NumberOfReset As Byte
        Dim u16CBIT As UInt16
        Dim stLastFailures As t_FAILURE
        Dim u16CurrentConsumption As UInt16
        Dim u16LastPeriodConsumption As UInt16
        Dim u8LastPeriodDay As Byte
        Dim u8LastPeriodMonth As Byte
        Dim u8LastPeriodYear As Byte
        ''' <summary>
        ''' Declared UInt16 despite the u8 prefix, so it holds 0 to 65535.
        ''' </summary>
        Dim u8Vbatt As UInt16
        Dim u8ApplicationState As e_OPERATIVE_MODES
        Dim u16NumberOfWakeFromWOR As UInt16
        ''' <summary>
        ''' Declared UInt32 despite the u16 prefix, so values above 65535 are kept.
        ''' </summary>
        Dim u16NumberOfInvalidWakeUpfromWOR As UInt32
        Dim u16WorRequiredMeasure As UInt16
        Dim readWMBUSPacketResult As READ_MEASURE_RESULT
    End Structure

    ''' <summary>
    ''' Status of JUST868
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
 Structure t_JUST868_STATUS
        Dim boPreset As Boolean
        Dim downloadDate As Date
        Dim au8Buffer() As Byte
        Dim stStatusJUST868 As t_JUST868_TM51_Status
        ''' <summary>
        ''' An unset Date holds Date.MinValue, which compares equal to Nothing in VB.
        ''' </summary>
        Dim daRequestMeasureDate As Date
        Dim stLastFailuresReAligned As t_FAILURE
        Dim daResetDateReAligned As DateTime
    End Structure

    ''' <summary>
    ''' Reasd info of JUST868
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
     Structure t_JUST868_INFO_READ
        ''' <summary>
        ''' Every nested structure is Serializable too. A field added here or in a nested type must
        ''' be of a serializable type, or serializing the whole read result fails.
        ''' </summary>
        Dim daExecutionDate As DateTime
        Dim u64DestinationAddress As UInt64
        Dim u16NodeID As UInt16
        Dim stDeviceDescriptor As t_PRODUCT_DESCRIPTOR
        Dim daDeviceTimestamp As DateTime
        Dim stMisure As t_JUST868_Measures
        Dim stFailure As t_JUST868_Failures
        Dim stFailureNotReAligned As t_JUST868_Failures
        Dim stConfiguration As t_JUST868_Configuration
        Dim stStatus As t_JUST868_STATUS
        Dim stMeteringStatus As t_JUST868_METERING_STATUS
        Dim ReadProcedures As e_StartupMode
        Dim boWarningInvalidDate As Boolean
        Dim boWarningIncoerentMeasures As Boolean
        Dim boReadWasOk As Boolean
        Dim stDebugFailure As t_JUST868_Failures
        Dim stDebugFailureNotReAligned As t_JUST868_Failures
        Dim WOR As UInt64
    End Structure

    ''' <summary>
    ''' Production test structure
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_PRODUCTION_TEST_TC
        Dim boWriteFactoryTable As Boolean
        Dim SerialNumber As String
        ''' <summary>
        ''' Signed, so an offset can range from -32768 to 32767.
        ''' </summary>
        Dim TradOffset As Int16
        Dim TambOffset As Int16
        Dim boLCDon As Boolean
        ''' <summary>
        ''' Nothing until sized, and copies of this structure share the array.
        ''' </summary>
        Dim LCDchars() As e_LCD_CHAR_MAP
        Dim LCDPoints As Byte
        Dim boForceSleep As Boolean
        Dim boRadioOn As Boolean
        Dim u16RadioNID As UInt16
        Dim boForceTMbutton As Boolean
        Dim u8RadioNA As Byte
        Dim u8RadioCH As Byte
        ''' <summary>
        ''' Declared Byte despite the u16 prefix, so it holds only 0 to 255.
        ''' </summary>
        Dim u16RadioPL As Byte
    End Structure

    ''' <summary>
    ''' Production test structure
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_PRODUCTION_TEST_TM
        Dim u16IBITreg As UInt16
        Dim u16CBITreg As UInt16
        ''' <summary>
        ''' Declared Byte, not Boolean, so it can hold values other than 0 and 1.
        ''' </summary>
        Dim boWriteFactoryStatus As Byte
        Dim u8Button As Byte
        Dim u16Tamb As UInt16
        Dim u16Trad As UInt16
        Dim u16Vbatt As UInt16
        Dim u8RadioStatus As Byte
        Dim u8RadioRSSI As Byte
        Dim u8RadioLQI As Byte
        Dim u8AppGlobalStatus As Byte
        Dim u16RevID As UInt16
        Enum IO_REQ_TO_NOT_PROGRAMMED_AREA
            SUCCESSFULLY_PRODUCTION_DATA_WRITTEN = 1
        End Enum
    End Structure

    ''' <summary>
    ''' Real times execution status
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_RadioStatusBits
        Dim boRxIntGDIO2 As Boolean    'bit set by RX ISR
        Dim InitFailure As Boolean     'bit set if an error occurs during the init_struct
        Dim RfTxBuffFull As Boolean    'set to 1 if the CC1101 TX Buffer is full
        Dim RfRxBuffFull As Boolean    'set to 1 if the CC1101 RX Buffer is full
        Dim RFTxOn As Boolean          'set to 1 if the CC1101 RF interface is on
        Dim RFTxWaitTxOnAirTimeout As Boolean 'set when we are waiting Beacon transmission to check the radio status
        Dim RadioRXError As Boolean
        Dim GdioPinFailure As Boolean
        Dim RadioIDLEError As Boolean
        Dim SendAck As Boolean         'set when we have to send the ACK msg after data received
        Dim RxCfgBuffFull As Boolean   'set to 1 if the CC1101 RX CDF Buffer is full
        Dim TxCfgBuffFull As Boolean   'set to 1 if the CC1101 TX CDF Buffer is full
        Dim RadioTXError As Boolean
        Dim CalibFailure As Boolean    'boolean variable for setting cc1101 calibration failure error
        Dim boRadioInterfaceActivable As Boolean
        Dim boRadioVbattLowDetected As Boolean
    End Structure

    ''' <summary>
    ''' byte status TM50
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_TM50_ButtonAndFlag
        Dim IsSummer As Boolean
        Dim TamperOpen As Boolean
        Dim ButtonPressed As Boolean
        Dim Cfg2_High As Boolean
        Dim Cfg1_High As Boolean
    End Structure

    ''' <summary>
    ''' Periodic buffer info
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Structure t_PERIODIC_CONSUMPTION_ENTRY
        Dim DataEsercizio As t_TIMESTAMP
        ''' <summary>
        ''' Monthy and au8ByteArray are Nothing until sized, and copies of the entry share them.
        ''' </summary>
        Dim Monthy() As UInt16
        Dim au8ByteArray() As Byte
        Dim TotalPeriod As UInt16
        Dim PeriodField As Byte
    End Structure

    <Serializable()> _
    Public Structure t_TM_57_PERIODICS
        Dim ListOfMeasures As List(Of t_JUST_READ_OUTPUT_ENTRY)
        Dim daDeviceDateTime As Date
        Dim daDownloadDateTime As Date
        Dim serialnumber As String

        Dim Type As Byte
        Dim Index As Byte
        Dim CurrentConsumption As UInt16
        Dim RequestConsumption As UInt16
        ''' <summary>
        ''' Signed Integer, unlike the unsigned battery fields of the other status structures.
        ''' </summary>
        Dim VbattPerc As Integer
        Dim FailureCode As UInt16
        Dim u8ApplStatus As e_OPERATIVE_MODES
        Dim stLastFailures As t_FAILURE
    End Structure

    ''' <summary>
    ''' TM57 Periodic Tm
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Structure t_WAKEUP_PERIODIC_TM
        Dim boPreset As Boolean
        Dim downloadDate As Date
        Dim au8Buffer() As Byte
        Dim stDailyConsumptions As t_TM_57_PERIODICS
    End Structure

    ''' <summary>
    ''' Periodic values structure for Download (Obis 8.0.2.*)
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_WAKEUP_PERIODIC_CONSUMPTION
        Dim boPreset As Boolean
        Dim downloadDate As Date
        Dim au8Buffer() As Byte
        Dim stPeriodic As t_PERIODIC_CONSUMPTION_ENTRY
    End Structure

    ''' <summary>
    ''' Daily values structure for Download (OBIS 8.0.1.*)
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_WAKUP_DAILY_CONSUMPTION
        Dim boPreset As Boolean
        Dim downloadDate As Date
        Dim au8Buffer() As Byte
        Dim stDailyConsumptions As t_DAILY_MEASURES
    End Structure

    <Serializable()> _
    Structure t_JUST868_PERIODIC_CONSUMPTION
        ''' <summary>
        ''' stPeriods is Nothing until sized, which differs from an empty array, so check for
        ''' Nothing before reading its Length.
        ''' </summary>
        Dim stPeriods() As t_PERIODIC_CONSUMPTION_ENTRY
    End Structure

    ''' <summary>
    ''' Installation procedure device struct for JUST868
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
 Structure t_JUST868_INSTALLATION
        Dim daExecutionDate As DateTime
        Dim u64DestinationAddress As UInt64
        Dim u16NodeID As UInt16
        Dim stDeviceDescriptor As t_PRODUCT_DESCRIPTOR
        Dim daDeviceTimestamp As DateTime
        ''' <summary>
        ''' Before, After, Written and Verify are separate structure values. Assigning one to
        ''' another copies the fields, but the byte arrays inside stay shared.
        ''' </summary>
        Dim stStatusBefore As t_JUST868_STATUS
        Dim stMeteringStatus As t_JUST868_METERING_STATUS
        Dim stFailure As t_JUST868_Failures
        Dim stConfigurationBefore As t_JUST868_Configuration
        Dim stConfigurationWritten As t_JUST868_Configuration
        Dim stConfigurationVerify As t_JUST868_Configuration
        Dim stStatusAfter As t_JUST868_STATUS
        Dim stInputInfo As t_JUST868_CONFIG_INFO
        Dim boInstallationResult As Boolean
        Dim CauseOfParametrizationFailure As e_CauseOfParametrizationFailure
        Dim boRequestMeasureDate As Boolean
        Dim daRequestMeasureDate As Date        'If a previous request of measure did not produce an answer then the parametrization is done if the instanteneus measure can be taken immediately.
        Dim stMeasureBefore As t_WAKUP_DAILY_CONSUMPTION
        Dim ForcedDeviceConsumption As Integer
        Dim stLoadConsumptionMeteringStatus As t_JUST868_METERING_STATUS
    End Structure

#Region "M-BusStructures"
    ''' <summary>
    ''' Debug struct
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_TM58_DEBUG_STATUS
        ''' <summary>
        ''' Uses the same boPreset, downloadDate and au8Buffer header as the other downloaded
        ''' blocks, so a change to that header belongs in all of them.
        ''' </summary>
        Dim boPreset As Boolean
        Dim downloadDate As Date
        Dim au8Buffer() As Byte
        Dim sTM58 As t_TM58
    End Structure

    ''' <summary>
    ''' TM58 structure
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Structure t_TM58
        Dim SerialNumber As String
        Dim u8DeviceFamily As Byte
        Dim u8DeviceType As Byte
        Dim u8DeviceModel As Byte
        Dim u8FwMajor As Byte
        Dim u8FwMinor As Byte
        Dim u8FwPatch As Byte
        Dim u8ApplicationState As e_OPERATIVE_MODES
        Dim u16CBIT As UInt16
        Dim stUserFailures As t_FAILURE
        Dim stDebugFailures As t_FAILURE
        Dim u16FailureMask As UInt16
        Dim u16FailureMaskUI As UInt16
        Dim u8Buttons As Byte
        Dim stButtAndIo As t_TM50_ButtonAndFlag
        Dim u16BatteryCapacity As UInt16
        Dim u8PORreg As Byte 'MCU Debug info
        Dim u8StackPtrReg As Byte 'MCU Debug info
        Dim u8NumberOfReset As Byte
        Dim RX_RSSI As Single
        Dim RX_LQI As Single
        Dim Measure1 As Single
        Dim Measure2 As Single
        Dim Measure3 As Single
        Dim Measure4 As Single
    End Structure

#End Region

#End Region

End Class
