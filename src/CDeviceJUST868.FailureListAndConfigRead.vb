' Builds and parses the telecommand and telemetry exchanges a JUST868 device uses for half-month
' daily measures, its failure list, its configuration table and its status. All requests go
' through the interface held in m_CInterface. Each answer is checked with TMTC_ValidateProcessTM
' before its payload bytes are unpacked. The failure download depends on the entry total and the
' per-TC count being set through the property setters beforehand. The configuration read relies on
' GetConfigTableAddresses to split device memory into a factory part and a configuration part,
' which ReadDeviceMemory fetches in packets of at most 32 bytes; methods with a Try block trace
' exceptions and return False.
Imports SEUTILS.CUtils
Imports CSeCommons.CTMTC
Imports CSeCommons.CDevice
Imports CSeCommons.CInterfaces

Imports System.Math
Imports System.Linq

Imports CSeCommons.CDevice868

Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868


#Region " DEFAULT_CONFIGTABLE_NAME "


#End Region

#Region " GIUSTO_FW Configtables"

#End Region

#Region "TM53 DAILY MEASURES"
    '-------------------------------------------------------------------------------
    'Function		:	GetTM53ReferencePeriodFromDate
    'Description	:	Calcola il periodo di riferimento (mezzo mese) dalla data richiesta
    '-------------------------------------------------------------------------------
    Public Shared Function GetTM53ReferencePeriodFromDate(ByVal ReadRequestDate As DateTime, ByRef StartingDate As DateTime, ByRef DayIdx As Integer, ByRef u8ReferencePeriod As Byte) As Boolean
        ' A day up to TM_MEAS_DAY_DAYS_PER_TM falls in half 0 and later days fall in half 1. The
        ' half then decides the start date, the period byte and the day index together.
        Dim DayOfMonth As Integer = ReadRequestDate.Day
        Dim MonthOfYear As Integer = ReadRequestDate.Month
        Try
            Dim HalfMonthIdx As Integer
            If DayOfMonth > TM_MEAS_DAY_DAYS_PER_TM Then
                HalfMonthIdx = 1
            Else
                HalfMonthIdx = 0
            End If
            ' Half 0 starts on day 1 and half 1 on the day after the constant. With a half length
            ' N and a request on day N+3, StartingDate is day N+1. If the computed day does not
            ' exist in that month, the DateTime constructor throws and the method returns False.
            StartingDate = New DateTime(ReadRequestDate.Year, MonthOfYear, HalfMonthIdx * TM_MEAS_DAY_DAYS_PER_TM + 1)
            ' The period byte encodes month and half as 100 + 2*(month-1) + half, so the second
            ' half of March gives 100 + 4 + 1 = 105. ConvertByteArrayToDailyMeasures recovers the
            ' half from this value.
            u8ReferencePeriod = CByte(100 + (MonthOfYear - 1) * 2 + HalfMonthIdx)
            ' Zero-based position of the requested day within its half; in the example above it is
            ' 2.
            DayIdx = ReadRequestDate.Subtract(StartingDate).Days
            Return True
        Catch ex As Exception
            ELSALIN_globals.g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function

    '-------------------------------------------------------------------------------
    'Function		:	ConvertByteArrayToDailyMeasures
    'Description	:	Converte il pacchetto ricevuto nelle misure giornaliere
    '-------------------------------------------------------------------------------
    Public Shared Function ConvertByteArrayToDailyMeasures(ByVal rxDataPacket As Byte(), ByRef stDailyMeasures As t_DAILY_MEASURES) As Boolean
        Try
            ' Byte 0 is the period byte built by GetTM53ReferencePeriodFromDate, so its parity
            ' above 100 gives the half: 105 gives 5 Mod 2 = 1.
            Dim u8Reference As Integer = rxDataPacket(0)
            Dim HalfMonthIdx As Integer = (u8Reference - 100) Mod 2
            ' The second half gets one day fewer than the constant. Daily is resized to exactly
            ' that count, so its previous contents are discarded.
            Dim NumberOfDays As Integer = TM_MEAS_DAY_DAYS_PER_TM - HalfMonthIdx
            ReDim stDailyMeasures.Daily(NumberOfDays - 1)
            stDailyMeasures.u8Reference = Convert.ToByte(u8Reference)
            Dim DayIdx As Integer
            For DayIdx = 0 To NumberOfDays - 1
                ' Each day takes two bytes after the period byte. Day d reads bytes 2d+2 and 2d+1,
                ' with the later byte passed first, so day 0 uses bytes 2 and 1. A packet shorter
                ' than this raises an index exception, which is traced and gives False.
                stDailyMeasures.Daily(DayIdx) = ConvertBytesToUint16(rxDataPacket(2 * DayIdx + 1 + 1), rxDataPacket(2 * DayIdx + 0 + 1))
            Next
            Return True
        Catch ex As Exception
            ELSALIN_globals.g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function
#End Region

#Region "TC_5.6 DOWNLOAD FAILURE LIST"
    '-------------------------------------------------------------------------------
    'Function		:	NumberOfTC_DownloadFailure
    'Description	:	Restituisce il numero di TC necessari per scaricare i Guasti
    '-------------------------------------------------------------------------------
    Public ReadOnly Property NumberOfTC_DownloadFailure() As Integer
        Get
            ' The per-TC count is capped as in the download, and the quotient is rounded up. 10
            ' entries at 4 per TC give 2.5, which is returned as 3.
            Dim PerTC As Integer = Me.m_NumberOfFailureEntryPerTC
            If PerTC = 0 OrElse PerTC > 4 Then PerTC = 4
            ' A total of zero gives zero TCs, and the method sends nothing.
            Return CInt(Ceiling(Me.m_TotalNumberOfEntry / PerTC))
        End Get
    End Property


    Public Property OptionalFilename() As String
        Get
            Return Me.m_OptionalFilename
        End Get
        Set(ByVal value As String)
            Me.m_OptionalFilename = value
        End Set
    End Property


    '-------------------------------------------------------------------------------
    'Function		:	SetCurrentCInterface
    'Description	:	Property to set the Current Interface 
    '-------------------------------------------------------------------------------
    Public Property SetCurrentCInterface() As CSeCommons.CInterfaces
        Get
            ' Every TC sender in this class calls through m_CInterface, so it must be set before
            ' any of them runs. TC_13_2_ReadConfiguration and TC_5_1_GetStatus also take their
            ' channel from it.
            Return m_CInterface
        End Get
        Set(ByVal value As CSeCommons.CInterfaces)
            Me.m_CInterface = value
        End Set
    End Property

    ''' -------------------------------------------------------------------------------
    '''	Function		:	SetTotalNumberOfFailureEntry
    ''' Description	    :	Property to set the Total Number Of Entry
    Public Property SetTotalNumberOfFailureEntry() As Integer
        Get
            ' This total is read by NumberOfTC_DownloadFailure and TC_5_6_DownloadFailuresList,
            ' and it sizes the returned FailureList, so set it before those calls.
            Return Me.m_TotalNumberOfEntry
        End Get
        Set(ByVal value As Integer)
            Me.m_TotalNumberOfEntry = value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    'Function		:	SetNumberOfFailurePerTC
    'Description	:	Property to set Number Of Entry per TC
    '-------------------------------------------------------------------------------
    Public Property SetNumberOfFailurePerTC() As Integer
        Get
            ' The raw value is stored as given; zero or anything above 4 is replaced by 4 only at
            ' the points of use.
            Return Me.m_NumberOfFailureEntryPerTC
        End Get
        Set(ByVal value As Integer)
            Me.m_NumberOfFailureEntryPerTC = value
        End Set
    End Property

    '''-------------------------------------------------------------------------------
    ''' 	Function		: DownloadFailuresList
    ''' 	Description	    : Effettua il ciclo di letture della Coda
    ''' -------------------------------------------------------------------------------
    Public Function TC_5_6_DownloadFailuresList(ByVal stChannel As t_CHANNEL, ByRef FailureList() As t_FAILURE, ByVal boReadDebugLog As Boolean, ByRef ErrorCode As e_TMTC_ERRORCODES, Optional ByVal DisableMessage As Boolean = False) As Boolean
        Dim u8MaxNumberOfEntry As Integer 'Max Num Of entry per TC request.

        Dim strTCCommandName As String = ml_string(1468, "TC Scarico Lista Guasti")

        Dim objCTMTC As Object
        Dim objCUtility As Object

        Dim u8TCData As Byte() = Nothing           'TC Data
        Dim u8TMData As Byte() = Nothing           'TM Data
        Dim AnswerDataPacket As Byte() = Nothing

        Dim u16SIDIdx As Integer
        Dim u8LoopCounter As Integer
        Dim TotalNumberOffEntry As Integer
        Dim Idx As Integer
        Dim FailureIdx As Integer

        'Init Globals.
        u8MaxNumberOfEntry = m_NumberOfFailureEntryPerTC
        'Read the total number of entries.
        TotalNumberOffEntry = Me.m_TotalNumberOfEntry


        Try
            objCTMTC = New CSeCommons.CTMTC
            objCUtility = New SEUTILS.CUtils
            'Init Vars
            u8MaxNumberOfEntry = m_NumberOfFailureEntryPerTC
            ' A zero count would make the For step zero, so it becomes 4, and larger values are
            ' capped at 4 entries per request.
            If u8MaxNumberOfEntry = 0 Then
                u8MaxNumberOfEntry = 4
            Else
                If u8MaxNumberOfEntry > 4 Then
                    u8MaxNumberOfEntry = 4
                End If
            End If

            ' The array holds exactly the total. With a total of zero it becomes empty, the loop
            ' below does not run, and the method returns True.
            ReDim FailureList(TotalNumberOffEntry - 1)

            'LOOP COUNTERS
            FailureIdx = 0
            ' The loop variable is the index of the first entry of each request. VB evaluates Step
            ' once, so shrinking the count on the last pass does not change the stepping. For 10
            ' entries at 4 per TC, the requests are (0,4), (4,4) and (8,2).
            For u16SIDIdx = 0 To TotalNumberOffEntry - 1 Step u8MaxNumberOfEntry

                ' On the last chunk the count is cut to the remaining entries, so no request goes
                ' past the total; at index 8 of 10, 8 + 4 >= 10 sets the count to 2.
                If (u16SIDIdx + u8MaxNumberOfEntry >= TotalNumberOffEntry) Then
                    ' Ultimo ciclo della richiesta dei dati. SINGOLO PERIODO.
                    u8MaxNumberOfEntry = TotalNumberOffEntry - u16SIDIdx
                End If

                ' The TC payload is two bytes: the first-entry index, then the entry count.
                ReDim Preserve u8TCData(1) 'Toglie 1, perche' Redim include 0 fra i bytes
                If boReadDebugLog = False Then
                    u8TCData(0) = Convert.ToByte(u16SIDIdx)
                Else
                    ' In debug-log mode the index is offset by 100. Convert.ToByte throws once the
                    ' value passes 255, which lands in the catch and returns False.
                    u8TCData(0) = Convert.ToByte(u16SIDIdx + 100)
                End If
                u8TCData(1) = Convert.ToByte(u8MaxNumberOfEntry)


                ' A transport error returns False at once with ErrorCode set. FailureList keeps
                ' the entries already filled and default values for the rest.
                ErrorCode = m_CInterface.SendTCWaitTM(stChannel, t_TMTC_TC_TypeSubType.TC_56_DOWNLOAD_FAILURE_LISTS, u8TCData, AnswerDataPacket, strTCCommandName, 0, True, 0, 0)
                If ErrorCode <> e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then
                    Return False
                End If

                'Valida la TM recevuta
                ErrorCode = TMTC_ValidateProcessTM(t_TMTC_TM_TypeSubType.TM_56_DOWNLOAD_FAILURE_LISTS, AnswerDataPacket, u8TMData, True)
                If ErrorCode = e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then
                    For u8LoopCounter = 0 To u8MaxNumberOfEntry - 1
                        ' Entries in the TM payload start at byte 2 and take 8 bytes each: six
                        ' timestamp bytes, then a two-byte code with byte 7 passed first. The
                        ' second entry of a chunk therefore starts at 2 + 8 = 10.
                        Idx = 2 + (u8LoopCounter * 8)
                        FailureList(FailureIdx).stTime = ConvertBytesToTimeStamp(u8TMData(Idx + 0), u8TMData(Idx + 1), u8TMData(Idx + 2), u8TMData(Idx + 3), u8TMData(Idx + 4), u8TMData(Idx + 5), False)
                        FailureList(FailureIdx).ErrorCode = ConvertBytesToUint16(u8TMData(Idx + 7), u8TMData(Idx + 6))
                        ' FailureIdx runs across all requests, so the chunks are stored one after
                        ' another in request order.
                        FailureIdx = FailureIdx + 1
                    Next
                Else
                    Return False
                End If
            Next u16SIDIdx
            Return True
        Catch ex As Exception
            ELSALIN_globals.g_CTraceLog.TraceException(ex, True)
            Return False

        End Try
    End Function
#End Region


#Region "ConfigTable Failure"

    Public Property ConfigTableStartAddress() As UInt16
        Get
            Return m_RTUConfigTableStartAddress
        End Get
        Set(ByVal value As UInt16)
            m_RTUConfigTableStartAddress = value
        End Set
    End Property

    ''' <summary>
    ''' ReadConfiguration replaces this field with the size from GetConfigTableAddresses each time
    ''' it runs.
    ''' </summary>
    Public Property ConfigTableByteSize() As UInt16
        Get
            Return m_RTUConfigTableByteSize
        End Get
        Set(ByVal value As UInt16)
            m_RTUConfigTableByteSize = value
        End Set
    End Property

    ''' <summary>
    ''' ReadConfiguration and ReadDeviceMemory reset this field to 32 whenever they run, so a value
    ''' set here does not change their packet size.
    ''' </summary>
    Public Property MaxPacketSize() As UInt16
        Get
            Return m_RTUMaxPacketSize
        End Get
        Set(ByVal value As UInt16)
            m_RTUMaxPacketSize = value
        End Set
    End Property

    Public Function NumberOfTC_ReadConfiguration(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR) As Integer
        Dim MaxPacketSize As Integer
        Dim ConfigTableStartAddress As UInt16
        Dim FactoryTableStartAddress As UInt16
        Dim ConfigTableByteSize As UInt16

        ' Fixed at 32, which is the largest size TC_13_2_ReadConfiguration accepts.
        MaxPacketSize = 32
        ' The Boolean result is ignored, so for an unrecognised descriptor the count uses the
        ' fallback sizes that GetConfigTableAddresses fills in.
        GetConfigTableAddresses(stDeviceDescriptor, FactoryTableStartAddress, ConfigTableByteSize, ConfigTableStartAddress)
        ' This counts the packets of the factory part and of the configuration part, each rounded
        ' up: 128 and 132 bytes give 4 + 5 = 9.
        Return CInt(Ceiling(ConfigTableStartAddress / MaxPacketSize)) + CInt(Ceiling((ConfigTableByteSize - ConfigTableStartAddress) / MaxPacketSize))
    End Function

    Public Function NumberOfTC_WriteConfiguration(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR) As Integer
        Dim MaxPacketSize As Integer
        Dim ConfigTableStartAddress As UInt16
        Dim FactoryTableStartAddress As UInt16
        Dim ConfigTableByteSize As UInt16

        MaxPacketSize = 32
        GetConfigTableAddresses(stDeviceDescriptor, FactoryTableStartAddress, ConfigTableByteSize, ConfigTableStartAddress) 'Read Parameter Descriptor using GetConfigTableAddresses
        ' This counts only the configuration part, rounded up: (260 - 128) / 32 = 4.125 gives 5.
        Return CInt(Ceiling((ConfigTableByteSize - ConfigTableStartAddress) / MaxPacketSize))
    End Function

    Public Function TC_13_2_ReadConfiguration(ByVal StartAddr As Integer, ByVal PacketSizeByte As Integer, ByRef DataPacket As Byte(), Optional ByVal DisableMessage As Boolean = False) As e_TMTC_ERRORCODES
        Dim objCTMTC As New CSeCommons.CTMTC
        Dim TCDataPacket As Byte() = Nothing
        Dim AnswerDataPacket As Byte() = Nothing
        Dim StartAddress(1) As Byte
        Dim ReadSize As Byte
        Dim strTCCommandName As String = ml_string(1469, "TC Leggi Configurazione")
        Dim ErrorCode As e_TMTC_ERRORCODES
        ' StartAddr is a word index, doubled into a byte address and split across two bytes; word
        ' 64 becomes byte address 128.
        Int16ToBytes(StartAddr * 2, StartAddress(1), StartAddress(0)) 'La tabella viene vista dal Utente come WORDS.
        ReadSize = Convert.ToByte(PacketSizeByte)
        ' An odd byte count is rounded up to a whole word, so 5 becomes 6. The limit check below
        ' tests the unrounded size.
        If (ReadSize Mod 2) Then ReadSize = ReadSize + 1 'Arrotonda l'eventuale numero dispari di dati
        ' This size check shows its message box whatever the value of DisableMessage.
        If PacketSizeByte > 32 Then
            MessageBox.Show(ml_string(1470, "Packet Size is too big for WSL868"))
            Return e_TMTC_ERRORCODES.TMTC_I_ERR_GENERIC_FAILURE
        End If
        ' The TC payload is the two address bytes followed by the even byte count.
        ReDim TCDataPacket(2)
        TCDataPacket(0) = StartAddress(0)
        TCDataPacket(1) = StartAddress(1)
        TCDataPacket(2) = ReadSize
        ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, t_TMTC_TC_TypeSubType.TC_13_2_READ_CONFIGURATION, TCDataPacket, AnswerDataPacket, strTCCommandName, 0, True, 0, 0)
        If ErrorCode <> e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then
            ' Message boxes here appear only when DisableMessage is False.
            If DisableMessage = False Then
                MessageBox.Show(ml_string(1774, "TC/TM Command Aborted due to ") + ErrorCode.ToString, strTCCommandName)
            End If
            Return ErrorCode
        End If

        'Convalida e processa il TM
        ErrorCode = TMTC_ValidateProcessTM(CType(t_TMTC_TM_TypeSubType.TM_13_2_READ_CONFIGURATION, t_TMTC_TM_TypeSubType), AnswerDataPacket, DataPacket, True)
        If ErrorCode <> e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then
            'Non viene riconosciuto il pacchetto associato al comando
            Dim byTMType As t_TMTC_TM_TypeSubType = CType(AnswerDataPacket(8), t_TMTC_TM_TypeSubType)
            If DisableMessage = False Then
                MessageBox.Show(ml_string(1472, "Received Bad Response, Expceted : ") + t_TMTC_TM_TypeSubType.TM_13_2_READ_CONFIGURATION.ToString + ml_string(1473, ", Received ") + byTMType.ToString, ml_string(1474, "Error"))
            End If
            Return ErrorCode
        End If

        Return ErrorCode
    End Function

    Public Function ReadRTUConfigurationNumTC(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR) As Integer
        Dim MaxPacketSize As Integer
        Dim ConfigTableStartAddress As UInt16
        Dim FactoryTableStartAddress As UInt16
        Dim ConfigTableByteSize As UInt16

        MaxPacketSize = 32
        GetConfigTableAddresses(stDeviceDescriptor, FactoryTableStartAddress, ConfigTableByteSize, ConfigTableStartAddress) 'Read Parameter Descriptor using GetConfigTableAddresses
        ' This divides the whole table size once, and CInt rounds to the nearest integer (ties to
        ' even) instead of up: 132 / 32 = 4.125 gives 4. The result of GetConfigTableAddresses is
        ' ignored here too.
        Return CInt(ConfigTableByteSize / MaxPacketSize)
    End Function

    Public Shared Function GetConfigTableAddresses(ByVal stDeviceDescriptor As t_PRODUCT_DESCRIPTOR, ByRef FactoryTableStartAddr As UInt16, ByRef ConfigTableByteSize As UInt16, ByRef ConfigTableStartAddr As UInt16) As Boolean
        Dim filename As String = ""
        ' The descriptor is turned into a config-table filename, and the firmware family is
        ' recognised by name. Earlier tables are compared for exact equality, while later families
        ' use Contains, so their suffixes may vary. Every branch sets the factory part to start at
        ' 0.
        GetConfigTableFilenameFromDeviceDescriptor(stDeviceDescriptor, filename, ".csv")
        If filename = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0001XX.csv" Or filename = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0001XX.csv" Then
            FactoryTableStartAddr = 0
            ConfigTableByteSize = GIUSTO_FW00001XX_CONFIGTABLE_BYTESIZE
            ConfigTableStartAddr = GIUSTO_FW00001XX_CONFIGTABLE_STARTADDR 'Does not start from 0 
        ElseIf filename = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0002XX.csv" Then
            FactoryTableStartAddr = 0
            ConfigTableByteSize = GIUSTO_FW00001XX_CONFIGTABLE_BYTESIZE
            ConfigTableStartAddr = GIUSTO_FW00001XX_CONFIGTABLE_STARTADDR 'Does not start from 0 
        ElseIf filename = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0003XX.csv" Or filename = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0003XX.csv" Then
            FactoryTableStartAddr = 0
            ConfigTableByteSize = GIUSTO_FW00001XX_CONFIGTABLE_BYTESIZE
            ConfigTableStartAddr = GIUSTO_FW00001XX_CONFIGTABLE_STARTADDR 'Does not start from 0 
        ElseIf filename = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0004XX.csv" Or filename = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0004XX.csv" Then
            FactoryTableStartAddr = 0
            ConfigTableByteSize = GIUSTO_FW00004XX_CONFIGTABLE_BYTESIZE
            ConfigTableStartAddr = GIUSTO_FW00004XX_CONFIGTABLE_STARTADDR 'Does not start from 0 
        ElseIf filename = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0005XX.csv" Or _
                filename = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0005XX.csv" Or _
                filename = "CONFIGTABLE_F01T01M05_SW0010Z00191_FW0005XX.csv" Or _
                filename = "CONFIGTABLE_F01T01M06_SW0010Z00192_FW0005XX.csv" Then
            'GIUSTO 
            FactoryTableStartAddr = 0
            ConfigTableByteSize = GIUSTO_FW00004XX_CONFIGTABLE_BYTESIZE
            ConfigTableStartAddr = GIUSTO_FW00004XX_CONFIGTABLE_STARTADDR
        ElseIf filename = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0006XX.csv" Or _
                filename = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0006XX.csv" Or _
                filename = "CONFIGTABLE_F01T01M05_SW0010Z00191_FW0006XX.csv" Or _
                filename = "CONFIGTABLE_F01T01M06_SW0010Z00192_FW0006XX.csv" Then
            'GIUSTO 
            FactoryTableStartAddr = 0
            ConfigTableByteSize = GIUSTO_FW00006XX_CONFIGTABLE_BYTESIZE
            ConfigTableStartAddr = GIUSTO_FW00006XX_CONFIGTABLE_STARTADDR
        ElseIf filename = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0007XX.csv" Or _
                filename = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0007XX.csv" Or _
                filename = "CONFIGTABLE_F01T01M05_SW0010Z00191_FW0007XX.csv" Or _
                filename = "CONFIGTABLE_F01T01M06_SW0010Z00192_FW0007XX.csv" Then
            'GIUSTO 
            FactoryTableStartAddr = 0
            ConfigTableByteSize = GIUSTO_FW00006XX_CONFIGTABLE_BYTESIZE
            ConfigTableStartAddr = GIUSTO_FW00006XX_CONFIGTABLE_STARTADDR
        ElseIf filename = "CONFIGTABLE_F01T01M03_SW10Z101_A___FW0008XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M04_SW10Z102_A___FW0008XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M05_SW10Z191_A___FW0008XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M06_SW10Z192_A___FW0008XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M03_SW10Z101_A___FW0009XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M04_SW10Z102_A___FW0009XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M03_SW10Z101_A___FW0010XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M04_SW10Z102_A___FW0010XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M07_SW69Z001_____FW0000XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M08_SW69Z001_____FW0000XX.csv" Or _
            filename = "CONFIGTABLE_F01T01M07_SW69Z001_____FW0009XX.csv" Then
            'GIUSTO 
            FactoryTableStartAddr = 0
            ConfigTableByteSize = GIUSTO_FW00008XX_CONFIGTABLE_BYTESIZE
            ConfigTableStartAddr = 106 'Giusto word 53 * 2 = 106
        ElseIf filename.Contains(DEFAULT_CONFIGTABLE_F01T01M07_SW132A) Or filename.Contains(DEFAULT_CONFIGTABLE_F01T01M08_SW132A) Then
            FactoryTableStartAddr = 0
            ConfigTableStartAddr = 106 'Giusto word 53 * 2 = 106
            ConfigTableByteSize = GIUSTO_100N_SW132A_FW00000XX_CONFIGTABLE_BYTESIZE
        ElseIf filename.Contains("CONFIGTABLE_F01T01M11_SW132A") Or _
            filename.Contains("CONFIGTABLE_F01T01M11_SW132A") Or _
            filename.Contains("CONFIGTABLE_F01T01M11_SW171") Or _
            filename.Contains("CONFIGTABLE_F01T01M12_SW171") Or _
            filename.Contains("CONFIGTABLE_F01T01M11_SW197") Or _
            filename.Contains("CONFIGTABLE_F01T01M12_SW197") Then

            FactoryTableStartAddr = 0
            ConfigTableStartAddr = 106 'Giusto word 53 * 2 = 106
            ConfigTableByteSize = GIUSTO_100N_SW132A_FW00002XX_CONFIGTABLE_BYTESIZE
        Else
            ' An unrecognised name still receives the FW00004XX sizes before returning False. The
            ' NumberOfTC counters, which ignore the result, work with those sizes, while
            ' ReadConfiguration stops.
            FactoryTableStartAddr = 0
            ConfigTableByteSize = GIUSTO_FW00004XX_CONFIGTABLE_BYTESIZE
            ConfigTableStartAddr = GIUSTO_FW00004XX_CONFIGTABLE_STARTADDR
            Return False
        End If
        Return True
    End Function

    Public Function ReadConfiguration(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, ByRef u16StartByteOffset As UInt16, ByRef u16NumByteToRead As UInt16, ByRef u16ConfigTableStartAddr As UInt16, ByRef au8DataPacket As Byte(), ByRef ErrorCode As e_TMTC_ERRORCODES) As Boolean
        Try
            Dim strTCCommandName As String = ml_string(1475, "Leggi Tabella di Configurazione")
            m_RTUMaxPacketSize = 32
            ' GetConfigTableAddresses fills u16StartByteOffset, m_RTUConfigTableByteSize and
            ' u16ConfigTableStartAddr, so the caller's values in those ByRef arguments are
            ' replaced.
            If (GetConfigTableAddresses(stDeviceDescriptor, u16StartByteOffset, m_RTUConfigTableByteSize, u16ConfigTableStartAddr)) = False Then
                MessageBox.Show(ml_string(1476, "Versione del Dispositivo Non Supportata"), strTCCommandName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            If u16StartByteOffset <> 0 Then 'Non considera richieste di indirizzo di partenza non coincidente con inizio tabella di configurazione
                Return False
            End If

            If u16StartByteOffset Mod 2 > 0 Then
                ErrorCode = 99
                MessageBox.Show(ml_string(1477, "Indirizzo non allineato a 16 bit"), strTCCommandName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If


            'LEGGI TABELLA FABBRICA
            Dim byteIdx As Integer
            Dim au8FabricTableData As Byte() = Nothing
            ' The factory part covers bytes 0 up to the configuration start, for example 106 bytes
            ' when the configuration starts at word 53. If ReadDeviceMemory fails without setting
            ' an error code, a generic failure is substituted so the next line exits.
            If Not ReadDeviceMemory(u16StartByteOffset, u16ConfigTableStartAddr, au8FabricTableData, ErrorCode) AndAlso ErrorCode = e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then ErrorCode = e_TMTC_ERRORCODES.TMTC_I_ERR_GENERIC_FAILURE
            If ErrorCode <> e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then Return False
            'LEGGI TABELLA CONFIGURAZIONE
            Dim au8ConfigTableData As Byte() = Nothing
            ' The configuration part runs from its start address to the table size, so for a size
            ' S it reads S - 106 bytes starting at byte 106.
            If Not ReadDeviceMemory(u16ConfigTableStartAddr, CUShort(m_RTUConfigTableByteSize - u16ConfigTableStartAddr), au8ConfigTableData, ErrorCode) AndAlso ErrorCode = e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then ErrorCode = e_TMTC_ERRORCODES.TMTC_I_ERR_GENERIC_FAILURE
            If ErrorCode <> e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then Return False
            'Compose  the Vector of Config Data
            ReDim au8DataPacket(au8FabricTableData.Length + au8ConfigTableData.Length - 1)
            For byteIdx = 0 To au8FabricTableData.Length - 1
                au8DataPacket(byteIdx) = au8FabricTableData(byteIdx)
            Next
            For byteIdx = 0 To au8ConfigTableData.Length - 1
                au8DataPacket(au8FabricTableData.Length + byteIdx) = au8ConfigTableData(byteIdx)
            Next
            ErrorCode = 0
            Return True
        Catch ex As Exception
            ELSALIN_globals.g_CTraceLog.TraceException(ex, False)
            Return False
        End Try
    End Function


    Private Function ReadDeviceMemory(ByVal u16StartByteOffset As UInt16, ByVal u16NumByteToRead As UInt16, ByRef au8DataPacket As Byte(), ByRef ErrorCode As CTMTC.e_TMTC_ERRORCODES) As Boolean
        Try
            Dim strTCCommandName As String = ml_string(1478, "Read Configuration")
            Dim MaxDataPktSize As Integer
            Dim u16NumBytesStillToRead As Integer
            Dim u16CPUScaleFactor As Integer
            Dim u16CurrentPacketAddrOffset As UInt16
            Dim DeviceDataPacket As Byte() = Nothing

            ' Reads are addressed by word, so an odd byte offset cannot be expressed and is
            ' refused.
            If u16StartByteOffset Mod 2 > 0 Then
                ErrorCode = 99
                MessageBox.Show(ml_string(1479, "Indirizzo non allineato a 16 bit"), strTCCommandName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If


            m_RTUMaxPacketSize = 32

            'Bytes To Words Counter
            u16CurrentPacketAddrOffset = Convert.ToUInt16(u16StartByteOffset / 2)
            MaxDataPktSize = m_RTUMaxPacketSize
            ' A full packet covers 16 words, which is how far the loop index advances per request.
            u16CPUScaleFactor = CInt(MaxDataPktSize / 2)

            ReDim au8DataPacket(u16NumByteToRead - 1)

            u16NumBytesStillToRead = u16NumByteToRead

            Dim j As Integer
            Dim i As Integer

            ' The index is the word address of each packet. The upper bound lies past the last
            ' word, and the loop ends through Exit For once every byte is read. Reading 132 bytes
            ' from byte 128 starts at word 64 and requests words 64, 80, 96, 112 and 128, with 32,
            ' 32, 32, 32 and 4 bytes.
            For i = u16CurrentPacketAddrOffset To u16CurrentPacketAddrOffset + CInt(u16NumByteToRead / 2) Step u16CPUScaleFactor

                ' The last packet shrinks to the bytes still missing, so nothing is requested past
                ' the end of the range.
                If u16NumBytesStillToRead < MaxDataPktSize Then MaxDataPktSize = u16NumBytesStillToRead
                ' Passing True keeps TC_13_2_ReadConfiguration from showing a message box for
                ' each failed packet.
                ErrorCode = TC_13_2_ReadConfiguration(i, MaxDataPktSize, DeviceDataPacket, True)
                If ErrorCode <> e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then Return False

                'RECOPIA IL PACKETSIZE LETTO NELL'ARRAY GLOBALE
                For j = 0 To MaxDataPktSize - 1
                    ' Packet bytes land at twice the word distance from the first word, so the
                    ' packet at word 80 fills bytes 32 to 63 of the output.
                    au8DataPacket(((i - u16CurrentPacketAddrOffset) * 2) + j) = DeviceDataPacket(j)
                Next

                ' This countdown drives both the last-packet shrink above and the exit below.
                u16NumBytesStillToRead = u16NumBytesStillToRead - MaxDataPktSize

                'Avoid Overflow and Exit.
                If u16NumBytesStillToRead = 0 Then Exit For
            Next

            ErrorCode = 0
            Return True
        Catch ex As Exception
            ELSALIN_globals.g_CTraceLog.TraceException(ex, False)
            Return False
        End Try

    End Function


#End Region

#Region "TC51 76"

    Public Function TC_5_1_GetStatus(ByVal u8Month As Byte, ByVal u8Day As Byte, ByRef stJUST868Status As t_JUST868_TM51_Status, ByRef au8Buffer() As Byte, ByRef ErrorCode As e_TMTC_ERRORCODES, Optional ByVal boDisableMessage As Boolean = False, Optional ByRef RSSI As Integer = 0) As Boolean
        Dim objCTMTC As New CTMTC
        Dim TCDataPacket() As Byte = Nothing
        Dim AnswerDataPacket() As Byte = Nothing
        Dim strTCCommandName As String = ml_string(1480, "TC Lettura Stato")
        Dim byTCCmd As t_TMTC_TC_TypeSubType = t_TMTC_TC_TypeSubType.TC_51_GET_SYSTEM_STATUS
        Dim byTMCmd As t_TMTC_TM_TypeSubType = t_TMTC_TM_TypeSubType.TM_51_SYSTEM_STATUS
        Try
            ' If the buffer passed in starts with the TC_59_SET_FAILURE_MASK_2 code, that TC is
            ' sent instead, and a TM_51 answer is still expected. The same buffer is then
            ' overwritten with the validated TM payload.
            If (au8Buffer IsNot Nothing) Then
                If (au8Buffer(0) = t_TMTC_TC_TypeSubType.TC_59_SET_FAILURE_MASK_2) Then
                    byTCCmd = t_TMTC_TC_TypeSubType.TC_59_SET_FAILURE_MASK_2
                End If
            End If

            ReDim TCDataPacket(1)
            ' The request carries only the month byte and the day byte.
            TCDataPacket(0) = u8Month
            TCDataPacket(1) = u8Day
            'Invia richiesta lettura Diagnostica
            ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, CType(byTCCmd, t_TMTC_TC_TypeSubType), TCDataPacket, AnswerDataPacket, strTCCommandName, RSSI, True, 0, 0)
            If ErrorCode <> e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then
                If boDisableMessage = False Then
                    MessageBox.Show(ml_string(1571, "TC aborted due to ") + ErrorCode.ToString, strTCCommandName)
                End If
                Return False
            End If

            'Convalida e processa il TM 
            ErrorCode = TMTC_ValidateProcessTM(CType(byTMCmd, t_TMTC_TM_TypeSubType), AnswerDataPacket, au8Buffer, True)
            If ErrorCode <> e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then
                'Non viene riconosciuto il pacchetto associato al comando
                Dim byTMType As t_TMTC_TM_TypeSubType = CType(AnswerDataPacket(8), t_TMTC_TM_TypeSubType)
                If boDisableMessage = False Then
                    MessageBox.Show(ml_string(1472, "Received Bad Response, Expceted : ") + byTMCmd.ToString + ml_string(1473, ", Received ") + byTMType.ToString, ml_string(1474, "Error"))
                End If
                Return False
            End If
            'processa il file
            If (ConvertJUST868ByteArrayToGetStatus(m_ProdDescr, au8Buffer, stJUST868Status)) Then Return True
            Return False
        Catch ex As Exception
            ELSALIN_globals.g_CTraceLog.TraceException(ex, False)
            ' An error code already set is kept; otherwise a generic failure is recorded so the
            ' False result never comes with a no-error code.
            If ErrorCode = e_TMTC_ERRORCODES.TMTC_I_ERR_NO_ERROR Then ErrorCode = e_TMTC_ERRORCODES.TMTC_I_ERR_GENERIC_FAILURE
            Return False

        End Try
    End Function

#End Region

End Class
