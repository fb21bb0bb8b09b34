' Builds readable text reports from a device read result and declares the enums, structures and
' small classes that describe this device's commands, states, failures, configuration and
' measures. LastReadValue turns one t_JUST868_INFO_READ into a CRLF-separated summary.
' writeLogFailures and writeLogMeasure2 append failure rows and measure rows to a caller-supplied
' string passed ByRef. Every label goes through MLString.ml_string, with a numeric text id and a
' default Italian string. Across these types &HFFFF marks an invalid or empty 16-bit value: the
' measure classes fill their arrays with it, failure rows with that code are skipped, and two
' &HFFFF heating days mean summer shutdown is off.
Imports CSeCommons.CDevice.MRFI_RadioModes
Imports SEUTILS.CUtils
Imports ELSALIN.SRP_PROT_JUST868
Imports CSeCommons
Imports ELSALIN.CMeteringTypes
Imports CSeCommons.LoggerStatistics
Imports CSeCommons.HexFile
Imports SEUTILS.Printing


Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868



#Region "COSTANTI"
#End Region 'COSTANTI

    ''' <summary>
    ''' Returns only the localized invalid-read text when boReadWasOk is False. Otherwise it builds
    ''' one line per item, taking values from stConfiguration.stConfig and stStatus.stStatusJUST868.
    ''' The site, user code, fiscal change, install date and installer code lines are left out when
    ''' the application state is UNPARAMETRIZED or UNIT_SCALE.
    ''' </summary>
    Private Function LastReadValue(ByVal stJUSTInfoRead As t_JUST868_INFO_READ) As String
        Dim sText As String
        If Not stJUSTInfoRead.boReadWasOk Then
            sText = MLString.ml_string(3425, "Lettura Invalida")
            Return sText
        Else
            sText = MLString.ml_string(3426, "Data Lettura = ") & stJUSTInfoRead.daExecutionDate.ToString() & vbCrLf
            sText = sText & MLString.ml_string(3427, "Modello = ") & CDevice.GetModelNameFromDTF(stJUSTInfoRead.stDeviceDescriptor.DeviceFamily, stJUSTInfoRead.stDeviceDescriptor.DeviceType, stJUSTInfoRead.stDeviceDescriptor.DeviceModel, Nothing) & vbCrLf
            sText = sText & MLString.ml_string(3428, "Serial Number = ") & stJUSTInfoRead.stDeviceDescriptor.SerialNumber & vbCrLf
            ' The same two-state test is repeated before the fiscal-change line and the install
            ' lines. Changing which states hide configuration lines means editing all three
            ' places.
            If stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> e_OPERATIVE_MODES.UNPARAMETRIZED And stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> e_OPERATIVE_MODES.UNIT_SCALE Then
                sText = sText & MLString.ml_string(3429, "Locale =") & stJUSTInfoRead.stConfiguration.stConfig.RTU_IDENT & vbCrLf
                sText = sText & MLString.ml_string(3430, "Codice Utenza = ") & stJUSTInfoRead.stConfiguration.stConfig.RTU_UTEN & vbCrLf
            End If
            sText = sText & MLString.ml_string(3431, "Lettura =") & stJUSTInfoRead.stStatus.stStatusJUST868.u16CurrentConsumption.ToString() & vbCrLf
            sText = sText & MLString.ml_string(3432, "Data Dispositivo =") & stJUSTInfoRead.daDeviceTimestamp.ToString() & vbCrLf
            If stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> e_OPERATIVE_MODES.UNPARAMETRIZED And stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> e_OPERATIVE_MODES.UNIT_SCALE Then
                ' Prints ESE_G, then a slash, then ESE_M, so values 15 and 6 print as "15/6".
                sText = sText & MLString.ml_string(3433, "Cambio Esercizio =") & stJUSTInfoRead.stConfiguration.stConfig.ESE_G.ToString() & "/" & stJUSTInfoRead.stConfiguration.stConfig.ESE_M.ToString() & vbCrLf
            End If
            sText = sText & MLString.ml_string(3434, "Potenza Installata (Watt) = ") & stJUSTInfoRead.stConfiguration.stConfig.Kq60.ToString() & vbCrLf
            sText = sText & MLString.ml_string(3435, "Exp = ") & stJUSTInfoRead.stConfiguration.stConfig.EXP.ToString() & vbCrLf
            sText = sText & MLString.ml_string(1065, "Kc1 = ") & stJUSTInfoRead.stConfiguration.stConfig.Kc1.ToString() & vbCrLf
            sText = sText & MLString.ml_string(3439, "Kc2 = ") & stJUSTInfoRead.stConfiguration.stConfig.Kc2.ToString() & vbCrLf
            ' The state text comes from DetermineCurrentDeviceState, which is given the
            ' application state, the IBIT and CBIT words, and the error code of stLastFailures.
            sText = sText & MLString.ml_string(1068, "Stato = ") & DetermineCurrentDeviceState(stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState, stJUSTInfoRead.stStatus.stStatusJUST868.u16IBIT, stJUSTInfoRead.stStatus.stStatusJUST868.u16CBIT, stJUSTInfoRead.stStatus.stStatusJUST868.stLastFailures.ErrorCode).ToString() & vbCrLf
            ' An install date string that does not convert comes back as Date.MinValue and is
            ' replaced by Now. The summer-shutdown dates below use the year of daInstall, so they
            ' then fall in the current year.
            Dim daInstall As Date = ConvertInstallDateStringToDate(stJUSTInfoRead.stConfiguration.stConfig.INST_DATE)
            If daInstall = Date.MinValue Then
                daInstall = Now
            End If
            ' daInstall is computed before this test because the summer-shutdown block needs its
            ' year even when the install lines are hidden.
            If stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> e_OPERATIVE_MODES.UNPARAMETRIZED And stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> e_OPERATIVE_MODES.UNIT_SCALE Then
                sText = sText & MLString.ml_string(3440, "Data Installazione = ") & daInstall.ToShortDateString() & vbCrLf
                sText = sText & MLString.ml_string(3441, "Codice Installatore = ") & stJUSTInfoRead.stConfiguration.stConfig.CODICE_INST & vbCrLf
            End If
            ' The shutdown is reported as disabled only when both day values are &HFFFF. If only
            ' one of them is &HFFFF, the Else branch still converts both values.
            If stJUSTInfoRead.stConfiguration.stConfig.HEAT_stSum = &HFFFF And stJUSTInfoRead.stConfiguration.stConfig.HEAT_stWint = &HFFFF Then
                sText = sText & MLString.ml_string(1680, "Spegnimento Estivo: DISABILITATO") & vbCrLf
            Else
                ' Each stored day value is reduced by one before it goes to convertDayOfYearToDate
                ' with the install year. Only the day and month of the resulting dates are
                ' printed, as day/month.
                Dim daSummerStart As Date = convertDayOfYearToDate(stJUSTInfoRead.stConfiguration.stConfig.HEAT_stSum - 1, daInstall.Year)
                Dim daWinterStart As Date = convertDayOfYearToDate(stJUSTInfoRead.stConfiguration.stConfig.HEAT_stWint - 1, daInstall.Year)
                sText = sText & MLString.ml_string(1656, "Spegnimento Estivo: dal ") & daSummerStart.Day.ToString() & "/" & daSummerStart.Month.ToString() & MLString.ml_string(3442, " al ") & daWinterStart.Day.ToString() & "/" & daWinterStart.Month.ToString() & vbCrLf
            End If
            Return sText
        End If
    End Function

    ''' <summary>
    ''' Appends one row for each failure entry whose code is not &amp;HFFFF. A row holds the
    ''' two-digit index, the hex code, the stFailure timestamp, the stFailureNR timestamp at the
    ''' same index, and a class word. Returns True without output when stFailures is Nothing. Any
    ''' exception is shown in a MessageBox and the function returns False, keeping whatever text was
    ''' already appended.
    ''' </summary>
    Private Function writeLogFailures(ByVal DeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR, ByVal stFailure As t_JUST868_Failures, ByVal stFailureNR As t_JUST868_Failures, ByRef sTmpString As String) As Boolean
        Dim daTimestamp As Date
        Try
            If stFailure.stFailures Is Nothing Then
                Return True
            End If
            Dim idx As Integer
            ' The header is three blank lines followed by the column names. It is prepended only
            ' after the loop, once rows exist.
            Dim sHeader As String = vbCrLf & vbCrLf & vbCrLf
            sHeader &= "[Num]|[Failure Code]|[Date]"
            For idx = 0 To stFailure.stFailures.Length - 1
                If stFailure.stFailures(idx).ErrorCode <> &HFFFF Then
                    sTmpString &= vbCrLf
                    ' Example: index 3 with code &H10 starts the row as "03|0x0010|".
                    sTmpString = sTmpString & idx.ToString("00") & "|0x" & stFailure.stFailures(idx).ErrorCode.ToString("X4") & "|"
                    If ConvertTMTCTimeStampToDate2(stFailure.stFailures(idx).stTime, daTimestamp) Then
                        sTmpString &= daTimestamp.ToString()
                    Else
                        sTmpString &= "invalid date"
                    End If
                    sTmpString &= "|"
                    ' stFailureNR is indexed with the same idx, so it needs at least as many
                    ' entries as stFailure. With fewer, the exception path returns False.
                    If ConvertTMTCTimeStampToDate2(stFailureNR.stFailures(idx).stTime, daTimestamp) Then
                        sTmpString &= daTimestamp.ToString()
                    Else
                        sTmpString &= "invalid date"
                    End If
                    sTmpString &= "|"
                    ' A code of 0 is OK. A code with bit &H10 set (TAMPER in GIUSTO_ERROR_CODE) is
                    ' ERROR, and any other code is ALERT. For example, &H90 contains &H10 and is
                    ' ERROR, while &H80 is ALERT.
                    If stFailure.stFailures(idx).ErrorCode = 0 Then
                        sTmpString &= "OK"
                    ElseIf (stFailure.stFailures(idx).ErrorCode And &H10) = &H10 And stFailure.stFailures(idx).ErrorCode < &HFFFF Then
                        sTmpString &= "ERROR"
                    ElseIf stFailure.stFailures(idx).ErrorCode < &HFFFF Then
                        sTmpString &= "ALERT"
                    Else
                        sTmpString &= ""
                    End If
                End If
            Next
            ' The test is made on the whole ByRef string. If the caller passed in non-empty text,
            ' the header is placed in front of that text too. If the string is still empty, no
            ' header is added.
            If sTmpString <> "" Then
                sTmpString = sHeader & sTmpString
            End If
            Return True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes up to three period-change blocks, taking monthly entries whose Origin is
    ''' END_PERIOD_CALENDAR in list order. It then adds two empty lines and one row per daily entry.
    ''' Example: with five end-period entries, only the first three met are printed.
    ''' </summary>
    Private Function writeLogMeasure2(ByVal stDeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR, ByVal stDeviceInfoRead As t_JUST868_INFO_READ, ByRef sTmpString As String) As Boolean
        Try
            MLString.ml_string(3436, "mm/aa")
            Dim idx As Integer
            Dim lstDailyNotReAligned As New List(Of t_JUST_READ_OUTPUT_ENTRY)
            Dim lstDaily As New List(Of t_JUST_READ_OUTPUT_ENTRY)
            Dim lstMonthly As New List(Of t_JUST_READ_OUTPUT_ENTRY)
            ' These assignments replace the freshly created lists with the lists held in stMisure.
            ' All three lists therefore come from the read result.
            lstMonthly = stDeviceInfoRead.stMisure.ListOfMontlyMeasures
            lstDaily = stDeviceInfoRead.stMisure.ListOfDailyMeasures
            lstDailyNotReAligned = stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned
            Dim nPeriodCount As Integer = 0
            For idx = 0 To lstMonthly.Count - 1
                If lstMonthly(idx).Origin = e_MEASURE_ORIGIN.END_PERIOD_CALENDAR Then
                    ' The three branches are identical. Together they only cap the output at three
                    ' period-change blocks.
                    If nPeriodCount = 0 Then
                        sTmpString &= MLString.ml_string(3437, "Cambio periodo: ") & lstMonthly(idx).daValue.ToShortDateString() & vbCrLf
                        sTmpString &= MLString.ml_string(1612, "Consumo:") & lstMonthly(idx).Measure.ToString() & vbCrLf
                        nPeriodCount += 1
                    ElseIf nPeriodCount = 1 Then
                        sTmpString &= MLString.ml_string(3437, "Cambio periodo: ") & lstMonthly(idx).daValue.ToShortDateString() & vbCrLf
                        sTmpString &= MLString.ml_string(1612, "Consumo:") & lstMonthly(idx).Measure.ToString() & vbCrLf
                        nPeriodCount += 1
                    ElseIf nPeriodCount = 2 Then
                        sTmpString &= MLString.ml_string(3437, "Cambio periodo: ") & lstMonthly(idx).daValue.ToShortDateString() & vbCrLf
                        sTmpString &= MLString.ml_string(1612, "Consumo:") & lstMonthly(idx).Measure.ToString() & vbCrLf
                        nPeriodCount += 1
                    End If
                End If
            Next
            sTmpString = sTmpString & vbCrLf
            sTmpString = sTmpString & vbCrLf
            ' Walks the daily list from its last index down to 0. Each row shows date, measure and
            ' the date of the entry at the same index in lstDailyNotReAligned. That list must be
            ' at least as long as lstDaily, or the catch shows the error and returns False after
            ' partial output.
            For idx = lstDaily.Count - 1 To 0 Step -1
                sTmpString = sTmpString & vbCrLf
                sTmpString &= lstDaily(idx).daValue.ToShortDateString() & vbTab & "|" & vbTab & lstDaily(idx).Measure & vbTab & "|" & vbTab & lstDailyNotReAligned(idx).daValue.ToShortDateString()
            Next
            Return True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function

#Region "STRUTTURE DATI"
    ''' <summary>
    ''' Bit flags. Each non-zero member is one distinct bit, and together they cover all 16 bits. A
    ''' combined code is therefore the OR of several members, and &amp;HFFFF would equal every flag
    ''' set at once. Each ml_Description holds a text id and a default Italian description.
    ''' </summary>
    <Serializable()> _
    Public Enum GIUSTO_ERROR_CODE As UShort
        <ml_Description(1450, "Nessun Guasto")> _
        NO_FAILURE = &H0
        <ml_Description(1451, "Errore di Scrittura nella Tabella di Configurazione")> _
        INTERNAL_CONFIGURATION_ERROR = &H1
        <ml_Description(1452, "Errore di Scrittura nella Tabella Consumi")> _
        INTERNAL_DATA_ERROR = &H2
        <ml_Description(1453, "Sensore Radiatore Guasto")> _
        RADIATOR_PROBE_ERROR = &H4
        <ml_Description(1454, "Sensore Ambiente Guasto")> _
        ENVIRONMENT_PROBE_ERROR = &H8
        <ml_Description(1455, "Manomissione Attiva")> _
        TAMPER = &H10
        <ml_Description(1456, "Radio Guasta")> _
        RADIO_DEVICE_ERROR = &H20
        <ml_Description(1457, "Conteggio Calore oltre il Fondoscala")> _
        MAX_VALUE_ACHIEVED = &H40
        <ml_Description(1458, "Batteria Scarica")> _
        LOW_BATTERY = &H80
        <ml_Description(1459, "Batteria con lieve anomalia")> _
        LOW_VOLTAGE_DETECTED = &H100
        <ml_Description(1692, "Errore interfaccia radio")> _
        RADIO_INTEFACE_ERROR = &H200
        <ml_Description(1460, "LCD guasto")> _
        LCD_PIN_NOT_OK = &H400
        <ml_Description(1462, "Test Iniziale non passato")> _
        FAILURE_ON_RESET = &H1000
        <ml_Description(1461, "Data e Ora mancanti")> _
        DATE_TIME_LOST = &H4000
        <ml_Description(1463, "Configurazione di Fabbrica Mancante")> _
        NO_CONFIGURATION = &H8000
        <ml_Description(1754, "Protezione disturbi radio")> _
        RADIO_NOISE_PROTECTION = &H800
        <ml_Description(1755, "Errore comunicazione radio")> _
        RADIO_SPI_CHIP_FAILURE = &H2000
    End Enum


    ''' <summary>
    ''' Numeric values are not in declaration order and skip 2 to 6. Code must go by the numbers,
    ''' not by the position of a member.
    ''' </summary>
    Public Enum e_SUPPORTED_DEVICES As Integer
        'General-JUST product
        GIUSTO_100R = 0
        GIUSTO_100RE = 1
        GIUSTO_100N = 9
        GIUSTO_100NE = 10
        CONTO_100N = 11
        CONTO_100NE = 12
        CONTO_100R = 7
        CONTO_100RE = 8

        GIUSTO_100N2 = 14
        GIUSTO_100N2E = 15
        CONTO_100N2 = 16
        CONTO_100N2E = 17

        GENERIC = 13
    End Enum

    <Serializable()> _
    Public Enum e_LCD_CHAR_MAP As Byte
        CHAR_0 = 0
        CHAR_1 = 1
        CHAR_2 = 2
        CHAR_3 = 3
        CHAR_4 = 4
        CHAR_5 = 5
        CHAR_6 = 6
        CHAR_7 = 7
        CHAR_8 = 8
        CHAR_9 = 9
        CHAR_A = 10
        CHAR_B = 11
        CHAR_C = 12
        CHAR_D = 13
        CHAR_E = 14
        CHAR_F = 15
        CHAR_G = 16
        CHAR_H = 17
        CHAR_i_lower = 18
        CHAR_J = 19
        CHAR_L = 20
        CHAR_l_lower = 21
        CHAR_M = 22
        CHAR_N = 23
        CHAR_O = 24
        CHAR_P = 25
        CHAR_Q = 26
        CHAR_R = 27
        CHAR_S = 28
        CHAR_T = 29
        CHAR_U = 30
        CHAR_LINE = 31
        CHAR_UGUAL = 32
        CHAR_BLANK = 33
    End Enum

    <Serializable()> _
    Public Enum e_OPERATIVE_MODES As Integer
        STARTED 'stato dopo un reset hardware
        UNINSTALLED ' 0x01
        UNPROGRAMMED 'stato prodotto parametrizzato
        OPERATIVE ' 0x03
        MAINTENANCE ' 0x04
        FAIL 'guasto e transito utente
        INIT_FAIL 'comportamento come sopra ma senza transito utente, se non riesce neanche nello stato di guasto
        PRODUCTION 'stato di produzione
        ASSOCIATION 'USATO SOLO X LO SLAVE
        'nuovi stati
        OPERATIVE2 'stato operativo per i prodotti domotici
        UNPROTECTED 'stato dopo lo sblocco del tamper
        UNPARAMETRIZED ' Stato di Grezzo. In questo stato avviene solo l'auto-discovery  
        UNIT_SCALE ' rilevato tamper aperto o dispositivo senza associazione o dispositivo installato senza interogazione o dispositivo non inizializzato
        PROGRAMMED ' Stato Parametrizzato
        ICT_TEST ' In questo stato è stato eseguito l'ICT Test e Dispositivo non installato. Da qui si può parametrizzare e mettere on-air su campo
        UNDEFINED
    End Enum


    <Serializable()> _
    Public Enum e_CauseOfParametrizationFailure As Integer
        UNKNOW = 0
        DISPOSITIVO_NON_TROVATO = 1
        CHECK_TAMPER_OPEN = 2
        CHECK_PARAMETRIZZAZIONE_FALLITO = 3
        CHECK_SN_ALREADY_EXISTING = 4
        VERSIONE_FIRMWARE_NON_SUPPORTATA = 5
        UNSUPPORTED_VERSION = 6
        PARAMETRIZZAZIONE_OK = 7
        CANNOT_READ_METERING_INFO = 8
        SETTIME_IS_FAILED = 9
        ESPONENTE_RADIATORE_NON_SUPPORTATO = 10
        GET_STATO_DISPOSITIVO_FALLITA = 11
        GET_CONFIGURAZIONE_FALLITA = 12
        WRITE_CONFIGURAZIONE_FALLITO = 13
        IMPOSSIBILE_ESEGUIRE_RESET = 14
        USER_ANNULLA_OPERAZIONE_DI_DISPOSITIVO_GIA_PARAMETRIZZATO = 15
        ERASE_CONFIG_FAILURE = 16
        ERASE_HISTORY_FAILURE = 17
        WRITE_MEASURES_FAILURE = 18 '18
        CHECK_DEVICE_MODEL_MISSMATCH = 18 '18
        CHECK_MODEL_NOT_SUPPORTED = 19 '19
        GET_CONSUMO_FALLITA = 20
        ERASE_EVENTLOG_FAILURE = 200
        POTENZA_PROVVISORIA = 100    '7026 - "Dispostivo parametrizzato con potenza provvisoria: lettura futura retrodatata al primo giorno della serie"  long_MSG  "Dispostivo parametrizzato con potenza provvisoria: lettura futura retrodatata al primo giorno della serie"

        'Alcuni esempi di nuovi stati nella parametrizzazione da gestire con apposite messagebox
        RESTORE_TO_FACTORY_OK = 9000    '7035 - "Comando di Restore to Factory eseguito con successo" long_MSG "Comando di Restore to Factory eseguito con successo"
        ONLY_DOWNLOAD_MEASURE_OK = 9010 '7036 - "Sono state scaricate le misure ma non è stata effettuata la parametrizzazione sul dispositivo."  long_MSG "Sono state scaricate le misure ma non è stata effettuata la parametrizzazione sul dispositivo."


        INTERNAL_ERROR_00001 = 10000
        ASSOCIAZIONE_INTERROTTA = 10001
        WAKEUP_INTERROTTO = 10002
        INTERNAL_ERROR_00002 = 10002 'Parametrizzazione Giusto fallita

        FUNCTION_NOT_SUPPORTED = 20000
        MISSING_AWAKENING_COMFIG = 30000
    End Enum


    <Serializable()> _
    Public Enum e_CauseOfReadFailure As Integer
        NO_ONE = 0
        UNPARA_UNIT = 1
    End Enum

    <Serializable()> _
    Public Enum E_C1CompMode As Byte
        NONE
        NORMALIZED_1 'Modo lineare (individua la regione di funzionamento da solo) ; griglia non lineare
        ABSOLUTE_HLK 'Modo di default (non individua in automatico la regione di funzionamento); griglie Fials802 "meno" non lineare
    End Enum

    ''' <summary>
    ''' This is the declared type of u8PRFPS30WorkMode in the configuration. DISABLE is 255, the
    ''' largest byte value, and the two active modes are 1 and 2.
    ''' </summary>
    Public Enum GIUSTO_100N_WORK_MODE As Integer
        DISABLE = 255
        TX_ONLY = 1
        TX_STOP = 2
    End Enum

    ''' <summary>
    ''' Values start at 1, so a zero origin matches no member. writeLogMeasure2 prints only
    ''' END_PERIOD_CALENDAR entries, and CTc_5_5_Montly starts every slot as MONTHLY_CALENDAR.
    ''' </summary>
    Public Enum e_MEASURE_ORIGIN As Integer
        DAILY_CALENDAR = 1
        MONTHLY_CALENDAR = 2
        END_PERIOD_CALENDAR = 3
    End Enum

    Public Enum e_METERING_PRINCIPLE As Integer
        DEFAULT_MODE = 0
        SINGLE_SENSOR = 1
        TWO_SENSOR = 2
        UNKNWON = 3
        NOT_EVALUABLE = 4
    End Enum

    <Serializable()> _
    Public Enum e_StartupMode As Integer
        USE_RADIO_ASSOCIATION = 0
        USE_RADIO_WAKEUP = 1
        AVOID_ACTION_TO_OPEN_LINK = 2
        USE_PCI_WAKEUP = USE_RADIO_ASSOCIATION                  'the association branch of the install form
        USE_SERIAL_NUMBER_TO_OPEN_LINK = USE_RADIO_ASSOCIATION  'the association branch of the read form
    End Enum

    Public Enum e_TC_5_5_Type As Byte
        DAILY = 0
        MONTLY = 1
    End Enum

    Public Enum e_TC_5_7_Reading_Type As Byte
        DAILY = 0
        MONTLY = 1
        FREQUENCY_1_PER_MONTH = 2
        FREQUENCY_2_PER_MONTH = 3
        FREQUENCY_4_PER_MONTH = 4
    End Enum

    ''' <summary>
    ''' Byte codes for the commands. TC_D2_WRITE_DESCRIPTOR has the value &amp;HDB, so it is
    ''' distinct from TC_D2_READ_CONFIG at &amp;HD2.
    ''' </summary>
    Public Enum e_TC_TYPE As Byte
        TC_11_ACK = &H11
        TC_13_GET_DESCRIPTOR = &H13
        TC_16_RESET_DEVICE = &H16
        TC_19_ERASE_FLASH = &H19
        TC_1D_PRODUCTION_TEST = &H1D
        TC_1E_GO_MAIN = &H1E
        TC_1F_ICT_TEST = &H1F
        TC_50_READ_MEASURE_STATUS = &H50
        TC_51_READ_STATUS_MESSAGE = &H51
        TC_52_READ_MEASURE_YEAR_MONTHY = &H52
        TC_53_READ_MEASURE_DAY = &H53
        TC_56_READ_FAILURES = &H56
        TC_57_READ_CONSUMPTION = &H57
        TC_58_DEBUG_INFO = &H58
        TC_55_WRITE_MEASURES = &H55
        TC_AA_SET_TIME = &HAA
        TC_D1_WRITE_CONFIG = &HD1
        TC_D2_READ_CONFIG = &HD2
        TC_DA_WRITE_ICT_RESULT = &HDA
        TC_D2_WRITE_DESCRIPTOR = &HDB
    End Enum

    ''' <summary>
    ''' Each value equals a read command code in e_TC_TYPE: &amp;H50, &amp;H51, &amp;H52, &amp;H53,
    ''' &amp;H57 and &amp;H58.
    ''' </summary>
    Public Enum e_WAKEUP_SYNCH_DELAY_TM_TYPE As Byte
        METERING = &H50
        CONSUMPTION = &H51
        PERIODS = &H52
        DAILY = &H53
        PERIODIC = &H57
        DEBUG_INFO = &H58
    End Enum


    'inizio primo giorno di ogni mese del semestre precedente
    Public Class CTc_5_5_Montly
        ''' <summary>
        ''' RefDate, Value and Type are parallel arrays, where index i in each describes the same
        ''' slot. The setters replace whole array references, so arrays assigned from outside must
        ''' keep equal lengths for the indexes to line up.
        ''' </summary>
        Private m_da() As Date
        Property RefDate() As Date()
            Get
                Return m_da
            End Get
            Set(ByVal value As Date())
                Me.m_da = value
            End Set
        End Property

        Private m_u16Measure() As UShort
        Property Value() As UShort()
            Get
                Return m_u16Measure
            End Get
            Set(ByVal value As UShort())
                Me.m_u16Measure = value
            End Set
        End Property

        Private m_Type() As e_MEASURE_ORIGIN
        Property [Type]() As e_MEASURE_ORIGIN()
            Get
                Return m_Type
            End Get
            Set(ByVal value() As e_MEASURE_ORIGIN)
                Me.m_Type = value
            End Set
        End Property

        Sub New()
            Dim idx As Integer
            ' ReDim(6) creates seven elements, indices 0 to 6, in each array.
            ReDim m_da(6)
            ReDim m_u16Measure(6)
            ReDim m_Type(6)
            For idx = 0 To Me.m_u16Measure.Length - 1
                ' Every slot starts as invalid: measure &HFFFF, date Date.MinValue, origin
                ' MONTHLY_CALENDAR.
                Me.m_u16Measure(idx) = &HFFFF 'lettura non valida
                Me.m_da(idx) = Date.MinValue
                Me.m_Type(idx) = e_MEASURE_ORIGIN.MONTHLY_CALENDAR
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Holds one month of daily values, with RefDate identifying the month. The Year and Month
    ''' setters rebuild the date on day 1 and keep the other part unchanged.
    ''' </summary>
    Public Class CTc_5_5_Daily
        Private m_da As Date
        Property RefDate() As Date
            Get
                Return Me.m_da
            End Get
            Set(ByVal value As Date)
                Me.m_da = value
            End Set
        End Property

        Property Year() As Integer
            Get
                Return Me.m_da.Year
            End Get
            Set(ByVal value As Integer)
                ' Example: RefDate 15/3/2020 with Year set to 2021 becomes 1/3/2021. A year
                ' outside 1 to 9999, or a month outside 1 to 12 in the Month setter, makes the
                ' Date constructor throw.
                Me.m_da = New Date(value, Me.m_da.Month, 1)
            End Set
        End Property

        Property Month() As Integer
            Get
                Return Me.m_da.Month
            End Get
            Set(ByVal value As Integer)
                Me.m_da = New Date(Me.m_da.Year, value, 1)
            End Set
        End Property

        Private m_u16Measure() As UShort
        Property ListOfMeasure() As UShort()
            Get
                Return m_u16Measure
            End Get
            Set(ByVal value As UShort())
                Me.m_u16Measure = value
            End Set
        End Property

        'index indica il giorno del mese 1-31
        'u16measure rapresenta il valore misurato valido/invalido
        Public Function updateValue(ByVal day As Integer, ByVal u16measure As UShort) As Boolean
            ' Day 1 maps to index 0 and day 31 to index 30. Any other day returns False and
            ' changes nothing. The array, sized in New from TM_MEAS_DAY_DAYS_PER_TM or replaced
            ' through ListOfMeasure, must hold at least day elements.
            If (day > 0 And day < 32) Then
                m_u16Measure(day - 1) = u16measure
                Return True
            Else
                Return False
            End If
        End Function


        Sub New()
            Dim idx As Integer
            ReDim Me.m_u16Measure(TM_MEAS_DAY_DAYS_PER_TM - 1)
            For idx = 0 To Me.m_u16Measure.Length - 1
                Me.m_u16Measure(idx) = &HFFFF 'lettura non valida
            Next
            ' Until RefDate, Year or Month is set, the month is year 1, January. Setting Month to
            ' 5 at that point gives 1/5/0001.
            Me.m_da = Date.MinValue
        End Sub
    End Class

    <Serializable()> _
    Public Enum JUST_TABLES_TYPE As Byte
        MEASURE = &H0
        CONFIG = &H1
        EVENTS = &H5
        BATTERY = &H6
        FAILURE_MASK = &H7
        FAILURE_MASK_ON_DISPLAY = &H8
        FAILURES = EVENTS
        FAILURE_LOG = EVENTS
        CONFIG_TABLE = CONFIG
        MEASURE_TABLE = MEASURE
    End Enum


    <Serializable()> _
    Public Structure t_FAILURE_TABLE
        Dim Entry As CDevice.t_FAILURE()
    End Structure

    <Serializable()> _
    Public Structure t_DAILY_MEASURES
        Public u8Reference As Byte 'gg
        Public Daily() As UShort 'da valore di corretto viene utilizzato l'ultimo giorno del mese
    End Structure

    Public Structure t_ADVANCED_READING
        ''' <summary>
        ''' A default value of this structure has daylimeasure set to Nothing. A list must be
        ''' created before entries are added.
        ''' </summary>
        Dim daylimeasure As List(Of t_JUST_READ_OUTPUT_ENTRY)
        Dim Heater_ChangePeriodDay As Integer
        Dim Heater_ChangePeriodMonth As Integer
    End Structure

    <Serializable()> _
    Public Structure t_C1comp_TRcorr
        Dim fTR As Single
        Dim fTRerr As Single
    End Structure

    Public Structure t_DEVICE_FAILURE_ENTRY
        Dim daValue As Date
        Dim FailureCode As Integer
    End Structure

    <Serializable()> _
    Public Structure t_GIUSTO_100N2
        Dim u8WMBUSWorkMode As Byte
        Dim u8WMBUSTxSecDelay As Byte
        Dim u16WMBUSactMonthsOfYear As UShort
        Dim u8WMBUSstartHour As Byte
        Dim u8WMBUSendHour As Byte
        Dim u8WMBUSactWeeksOfMonth As Byte
        Dim u8WMBUSactDaysOfWeek As Byte
        Dim kau8_WMBUSAESKey() As Byte
    End Structure

    <Serializable()> _
    Public Structure t_ICT_RESULT_TM
        Dim ICTTestVersion As UShort
        Dim ICTTestResult As UShort
        Dim ICTTrackingCode_Fixture_SN As String
        Dim ICTTrackingCode_ICT_Board_SN As Integer
        Dim ICTTrackingCode_Board_Slot As Byte
        Dim ICTTrackingCode_Progressive As Long
        Dim ICTTestNotes As String
    End Structure

    <Serializable()> _
    Public Structure t_ICT_TEST_TC
        Dim boCmdExecute As Boolean
        Dim boRTCCEnable As Boolean
        Dim boRTCCE_IRQ_Enable As Boolean
        Dim RadioState As Integer
        Dim MCUState As Integer
        Dim boGetAnalog As Boolean
        Dim u16RadioNID As UShort
        Dim u8RadioNA As Byte
        Dim u8RadioCH As Byte
        Dim u8RadioPL As Byte
        Dim u8RadioTXNumOfPacket As Byte
    End Structure

    <Serializable()> _
    Public Structure t_ICT_TEST_TM
        Dim CmdExecuted As UShort
        Dim GetAnalog As Byte
        Dim u16Tamb As UShort
        Dim u16Trad As UShort
        Dim u16Vbatt As UShort
        Dim u16IBIT As UShort
        Dim u16CBIT As UShort
        Dim u8GPIO As Byte
        Dim u16RadioStatus As UShort
        Dim u8RadioRSSI As Byte
        Dim u8RadioLQI As Byte
        Dim u8AppStatus As Byte
        Dim u16RevID As UShort
    End Structure

    <Serializable()> _
    Public Structure t_JUST868_CONFIG_INFO
        Dim stFactoryTable As t_JUST868_FACTORY_TABLE
        Dim u16RTUidx As UShort
        Dim RTU_IDENT As String
        Dim RTU_UTEN As String
        ''' <summary>
        ''' This text is turned into a Date by ConvertInstallDateStringToDate in LastReadValue. A
        ''' value that does not convert leads to Now being used.
        ''' </summary>
        Dim INST_DATE As String
        Dim CODICE_INST As String
        Dim boActivateTamperProtection As Boolean
        Dim boWriteBuildingPassword As Boolean
        Dim au8BuildingPassword As String
        Dim boUserConfig As UShort
        Dim RADIO1_NA As Byte
        Dim RADIO1_CH As Byte
        Dim RADIO1_DEST As UShort
        Dim RADIO1_MY As UShort
        Dim RADIO1_PWR As Byte
        Dim u8rsv02 As Byte
        Dim ESE_M As Byte
        Dim ESE_G As Byte
        Dim EXP As Single
        Dim Kq60 As Single
        Dim Kc1 As Single
        Dim Kc2 As Single
        Dim Cover As Boolean
        Dim Betac1 As Single
        Dim Betac2 As Single
        Dim X0 As Single
        Dim F() As Single
        Dim C1comp_TRcorr As List(Of t_C1comp_TRcorr)
        Dim C1comp_TRcorrMode As E_C1CompMode
        ''' <summary>
        ''' LastReadValue treats these as day-of-year numbers, subtracting one before conversion.
        ''' When both are &amp;HFFFF, summer shutdown is reported as disabled.
        ''' </summary>
        Dim HEAT_stSum As UShort
        Dim HEAT_stWint As UShort
        Dim RTU_REG As Byte
        Dim RTU_Slot As Byte
        Dim ePrincipleMode As e_METERING_PRINCIPLE
        Dim HeatConsumptionOnDisplay As UShort
        Dim u16MaskInvalidCBIT As UShort
        Dim u8PRFPS30WorkMode As GIUSTO_100N_WORK_MODE
        Dim u16PRFPS30BurstSecDelay As UShort
        Dim u8PRFPS30TxEachBurst As Byte
        Dim u8PRFPS30TxSecDelay As Byte
        Dim uAwakeningHH As Byte
        Dim uSleepyHH As Byte
        Dim uNumAwakeningDDs As Byte
        Dim uSleepyDD As Byte
        Dim applyHourRestrictionToDays As Byte
        Dim GIUSTO_100N2 As t_GIUSTO_100N2
    End Structure

    <Serializable()> _
    Public Structure t_JUST868_Configuration
        Dim boPreset As Boolean
        Dim downloadDate As Date
        Dim stConfig As t_JUST868_CONFIG_INFO
        Dim au8Buffer() As Byte
    End Structure

    <Serializable()> _
    Public Structure t_JUST868_FACTORY_TABLE
        Dim RTU_SN As String
        Dim u16TradOffset As Short
        Dim u16TambOffset As Short
        Dim MRFI_CfgNetAddr As Byte
        Dim MRFI_CfgPackLenght As Byte
        Dim MRFI_CfgMyAddr As UShort
        Dim MRFI_CfgRF As Byte
        Dim MRFI_CfgCh As Byte
        Dim MRFI_CfgPAPower As Byte
        Dim MRFI_CfgCarrSense As Byte
        Dim MRFI_IsSniffer As Byte
        Dim MRFI_CfgWakeupType As UShort
        Dim boUserConfig As UShort
        Dim RADIO1_NA As UShort
        Dim RADIO1_CH As UShort
        Dim RADIO1_MY As UShort
        Dim RADIO1_PWR As UShort
        Dim ESE_M As Byte
        Dim ESE_G As Byte
        Dim EXP As Single
        Dim Kq60 As Single
        Dim Kc1 As Single
        Dim Kc2 As Single
        Dim Betac1 As Single
        Dim Betac2 As Single
        Dim X0 As Single
        Dim F() As Single
        Dim C1comp_TRcorr As List(Of t_C1comp_TRcorr)
        Dim HEAT_stSum As UShort
        Dim HEAT_stWint As UShort
        Dim u16MaskInvalidCBIT As UShort
    End Structure

    <Serializable()> _
    Public Structure t_JUST868_Failures
        Dim boPresent As Boolean
        Dim downloadDate As Date
        Dim stFailures() As CDevice.t_FAILURE
    End Structure

#End Region 'STRUTTURE DATI

End Class
