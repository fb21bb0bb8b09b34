''' <summary>
''' Connects to a metering device over radio or USB and reads its descriptor, configuration, status
''' and metering status. It then either erases the device's failure table or, in backup mode, erases
''' its measure table and uploads the measures shown in two grids, before a final device reset and a
''' binary save of the read. Control runs from the button, or from an automatic start in Load,
''' through StartProcedure, then ExecuteProcedure (connection handling and the save), then
''' RunProcedure (the command sequence). Results accumulate in m_stDeviceInfoRead, which the public
''' properties report. Properties such as BackupMeasuresMode must be set before the form loads,
''' because Load lays out the window from them.
''' </summary>
Public Class frm100R_RemoveFailures
    ' ********************************************************************
    '''<summary>
    ''' Comandi Utilizzati dall' applicazione
    ''' - TC_ACS_TC_AUTHENTICATED_SESSION_START
    ''' - TC_ACS_TC_AUTHENTICATED_SESSION_END
    ''' - TC_ACS_TC_CLOSE_CONNECTION
    ''' - TC_READ_POLLING_TEST 
    ''' - TC_READ_DEVICE_STATUS
    ''' - TC_READ_NETWORK_TABLE
    ''' - TC_READ_CONFIGURATION_TABLE
    ''' - TC_READ_FAILURE_LIST
    ''' - TC_ERASE_EVENTLOG_TABLE
    ''' </summary>
    ' ********************************************************************
    Private WithEvents m_CInterface As New CSeCommons.CInterfaces(ELSALIN_globals.g_MODE_SUPERUSER, ELSALIN_globals.g_MODE_DEBUG, ELSALIN_globals.e_BRAND.SAVE_ENERGY.ToString, False)
    Dim m_caller As Form
    ''' <summary>
    ''' Holds the delegate that onRxDataPacketFunction_Marshal builds for each received packet
    ''' before passing it to Invoke. It is reassigned on every packet and always targets
    ''' onRXPacketHandler.
    ''' </summary>
    Dim onRxDataPacketFunction As onRxDataPacket_MarshalDelegate
    ''' <summary>
    ''' Folder for the session logs and the saved reads. It is the archive directory for an
    ''' undefined brand plus the subfolder 100_CLEAR_EVENTLOG. DefaultDataFolder exposes it, and
    ''' that property's setter creates the folder when it is assigned.
    ''' </summary>
    Public m_strArchivePath As String = IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(CSeCommons.CDevice.brand.UNDEF), "100_CLEAR_EVENTLOG")
    Dim m_ApplicationName As String = "Pulisci Registro Guasti e Anomalie"
    ''' <summary>
    ''' Session number: the registry counter plus one. It is zero-padded to four digits in the log
    ''' file name, so 7 becomes 0007, while 12345 keeps all five digits.
    ''' </summary>
    Dim m_CurrentSession As Integer
    ''' <summary>
    ''' Port list that RefreshConnectionsPannel fills together with cboInterfaceList.
    ''' GetSelectedInterface indexes PortList with the combo's SelectedIndex, so both must describe
    ''' the same entries in the same order.
    ''' </summary>
    Dim m_ComList As New CSeCommons.CInterfaces.t_INTERFACE_PORT_LIST
    Public Const FILE_EXTENSION As String = "gClr"
    ''' <summary>
    ''' Full path of the session log. Both the constructor and Load set it, and it is handed to the
    ''' global trace log, to the interface trace configuration and to ShowCurrentLogFile.
    ''' </summary>
    Dim m_CurrentLogFile As String
    ''' <summary>
    ''' Device object that runs the command sequence. RunProcedure and GIUSTO_OpenFileRead replace
    ''' it with one built from the real descriptor, and JUST868_ExecuteDownloadFailures uses
    ''' whichever instance is current at the time.
    ''' </summary>
    Private m_oDeviceJUST868 As New CDeviceJUST868(New CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR)
    ''' <summary>
    ''' The single record of the last read or loaded file. RunProcedure writes it through its ByRef
    ''' parameter, SaveToFile serializes it, and the read-only properties below report from it.
    ''' </summary>
    Dim m_stDeviceInfoRead As New CDeviceJUST868.t_JUST868_INFO_READ
    Private m_filename As String
    Private m_dtJUST_config As New DataTable                    'Dati si configurazione da mostrare in tabella
    ''' <summary>
    ''' Paired with m_ForcedInterface. When the registry stores a forced interface,
    ''' GetSelectedInterface overwrites the selected port entry's InterfaceType with that value.
    ''' </summary>
    Dim m_boForceInterface As Boolean = False
    Dim m_ForcedInterface As CSeCommons.CInterfaces.t_INTERFACE_PORT
    ''' <summary>
    ''' Countdown in milliseconds. RunProcedure sets it to 60000 and tmrWaitAssociation_Tick
    ''' subtracts 1000 per tick, so the label reads 60, 59, 58 and so on.
    ''' </summary>
    Dim m_AssociationDuration As Integer
    Private m_boHideInternalMessages As Boolean = False
    ''' <summary>
    ''' Set when the operator stops a run with the button or by closing the window during a run.
    ''' StartProcedure clears it when a new run begins.
    ''' </summary>
    Private m_stopByUser As Boolean = False
    Public m_CalendarMeasures As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
    ''' <summary>
    ''' Outcome of the last run, or True after OpenFile loads a file without the panel. GetStatus
    ''' returns it.
    ''' </summary>
    Dim m_boReadStatus As Boolean = False
    Private m_InterfaceDefaultPort As String = ""
    ''' <summary>
    ''' Local radio address reported by Radio_BaseID. WriteNetworkInfo replaces it with a random
    ''' value from 4096 to 4351 before sending it with SET_NetworkInfo.
    ''' </summary>
    Private m_u16WSL868_MyAddr As UInt16
    ''' <summary>
    ''' Wake-up node id recorded by ExecuteWakeUpDevice. It holds the parsed text box value when
    ''' node-id wake-up is chosen, and otherwise 65535, the value that method starts from.
    ''' </summary>
    Private m_u16WorDeviceNodeID As UInt16
    Dim m_ExecuteAutomaticRead As Boolean = False
    Dim m_BackupMeasuresMode As Boolean = False
    Dim m_CauseOfParametrizationFailure As CDeviceJUST868.e_CauseOfParametrizationFailure
    ''' <summary>
    ''' Level passed to WSL868_SetPowerLevel when the radio interface opens. It goes through CByte,
    ''' so a value outside 0 to 255 raises an exception, which ExecuteProcedure's Catch turns into a
    ''' failed run.
    ''' </summary>
    Dim m_RadioPowerLevel As Integer = 8
    Dim m_boFoceNewDeviceDate As Boolean = False
    Dim m_daNewDeviceDate As Date = Nothing
    Dim m_OptionalFilename As String = ""
    Dim m_CloseAfterAction As Boolean = False
    ''' <summary>
    ''' Clock instant captured when NewDeviceDate is assigned. GetCurrentDate measures the elapsed
    ''' time from it, so a forced date keeps advancing in real time.
    ''' </summary>
    Dim m_daBaseReferenceTime As Date
    ''' <summary>
    ''' Instance field initializers, including the WithEvents interface object, run before this
    ''' body. That object is therefore built with the superuser and debug flags as they stood before
    ''' the two assignments below clear them. The body then advances the session counter, prepares
    ''' the log file, resolves a forced interface, fills the port list and wires the receive and
    ''' progress events.
    ''' </summary>
    Public Sub New(ByRef caller As Form)
        MyBase.New()

        InitializeComponent()

        ' These are shared globals in ELSALIN_globals, so clearing them affects every part of the
        ' application that reads them, not only this window.
        ELSALIN_globals.g_MODE_DEBUG = False
        ELSALIN_globals.g_MODE_SUPERUSER = False
        Me.m_caller = caller


        ' The manager is created only to call CheckArchiveFolders below.
        Dim DevMgr As New CRTUDeviceManager

        CSeCommons.CInitRegister.InitRegisters()

        ' Val turns a missing or non-numeric registry entry into 0, so the first session becomes
        ' 1. Load repeats this increment, so the stored counter advances twice for each window.
        m_CurrentSession = CInt(Val(SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.LAST_SESSION_COUNTER)))  ' ApplSession
        m_CurrentSession += 1
        SEUTILS.CRegistry.SetValue(SEUTILS.CRegistry.ERegistry.LAST_SESSION_COUNTER, m_CurrentSession.ToString)


        DevMgr.CheckArchiveFolders()
        ' The timestamp comes from GetCurrentDate, so with a forced device date the name follows
        ' that date rather than the PC clock. For example, session 7 gives log_0007_ followed by
        ' the formatted time and .log.
        m_CurrentLogFile = IO.Path.Combine(DefaultDataFolder, "log_" & m_CurrentSession.ToString("0000") & "_" & GetCurrentDate.ToString("yyyyMMdd_HHmmss") & ".log")
        ' On a name clash, the literal 2. plus a second timestamp and .log are appended to the
        ' existing path. Any file already at that new path is deleted before logging starts.
        If IO.File.Exists(m_CurrentLogFile) Then
            m_CurrentLogFile = m_CurrentLogFile & GetCurrentDate.ToString("2.yyyyMMdd_HHmmss") & ".log"
            IO.File.Delete(m_CurrentLogFile)
        End If

        ' The global trace log and the interface trace are pointed at the same file, so console
        ' messages and interface traffic are written into one log.
        g_CTraceLog.SetLogFilename = m_CurrentLogFile
        g_CTraceLog.LogOnFile = True
        g_CTraceLog.EnableLogging = True
        m_CInterface.TraceLogConfiguration(m_CurrentLogFile, True, True)

        '*****************************************
        '* Se forzato determino la tipologia di interfaccia da utilizzare per 
        '* interagire con il Giusto
        '*****************************************
        Me.m_ForcedInterface = CType(Val(SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.TMTC_FORCE_INTERFACE)), CSeCommons.CInterfaces.t_INTERFACE_PORT)
        ' A registry value equal to NONE means no override. Any other port type makes each later
        ' interface selection use that type.
        If Me.m_ForcedInterface = CSeCommons.CInterfaces.t_INTERFACE_PORT.NONE Then
            Me.m_boForceInterface = False
        Else
            Me.m_boForceInterface = True
        End If
        ' Fills cboInterfaceList and m_ComList, with radio as the preferred type.
        ' m_InterfaceDefaultPort is still empty at this point; Load reads it from the registry and
        ' calls this again.
        CSeCommons.CInterfaces.RefreshConnectionsPannel(Me.m_boForceInterface, m_ForcedInterface, CSeCommons.CInterfaces.t_INTERFACE_PORT.COMM_RADIO, m_ComList, Me.cboInterfaceList, Me.m_InterfaceDefaultPort, False, False)


        ' Received packets go through onRxDataPacketFunction_Marshal, which moves the call to the
        ' UI thread. Each executed command raises ExecutedNewTC, which advances the progress bar.
        AddHandler m_CInterface.onRxDataPacket, AddressOf Me.onRxDataPacketFunction_Marshal
        AddHandler m_CInterface.ExecutedNewTC, AddressOf Me.OnEventsRefreshReadProgressBar

        Exit Sub
    End Sub

    '''<summary>
    ''' Definisce il livello del segnale radio, da 1 a 8
    ''' Il livello è determinato dall'enumerativo:
    ''' cs_PowerLevels_Str dichiarazto in cs_power_level
    ''' </summary>
    Public Property RadioConnectionPowerLevel() As Integer
        Get
            RadioConnectionPowerLevel = m_RadioPowerLevel
        End Get
        Set(ByVal value As Integer)
            ' No range check is made here. ExecuteProcedure converts the value with CByte when the
            ' radio link opens.
            m_RadioPowerLevel = value
        End Set
    End Property
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Definisce se il comando deve lavorare senza associazione in modalita
    '''   Backup Misure Manuale
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public Property BackupMeasuresMode() As Boolean
        Get
            ' Read in Load to choose the layout and the visible buttons, and in RunProcedure to
            ' choose between erasing the failure table and rewriting the measure tables. Set it
            ' before the form is shown.
            BackupMeasuresMode = m_BackupMeasuresMode
        End Get
        Set(ByVal value As Boolean)
            m_BackupMeasuresMode = value
        End Set
    End Property
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Fonde la data iniziale di default del dispositivo con quella 
    ''' successivamente scelta in ingresso 
    ''' Lo scopo è quello di lavorare su un archivio dispocitivo salvato 
    ''' le cui date non corrispondono al periodo di riferimento
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public Property ForceNewDeviceDate() As Boolean
        Get
            ' Only switches GetCurrentDate between the PC clock and the shifted clock. If
            ' NewDeviceDate is never set, the shift starts from the default Date on both sides,
            ' and GetCurrentDate ends up equal to Now.
            ForceNewDeviceDate = m_boFoceNewDeviceDate
        End Get
        Set(ByVal value As Boolean)
            m_boFoceNewDeviceDate = value
        End Set
    End Property
    ''' <summary>
    ''' Each assignment also resets the reference instant, so setting a new date restarts the
    ''' shifted clock from that value.
    ''' </summary>
    Public Property NewDeviceDate() As Date
        Get
            NewDeviceDate = m_daNewDeviceDate
        End Get
        Set(ByVal value As Date)
            ' The reference instant is captured first, so later GetCurrentDate calls add only the
            ' time elapsed since this assignment.
            m_daBaseReferenceTime = Now
            m_daNewDeviceDate = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the PC clock or, when forcing is on, the chosen date plus the time elapsed since it
    ''' was set. For example, midnight of some day assigned 90 seconds ago yields 00:01:30 of that
    ''' day. This value feeds log names, trace and status-bar timestamps, download dates and saved
    ''' file names.
    ''' </summary>
    Private Function GetCurrentDate() As Date
        If Me.m_boFoceNewDeviceDate Then
            Dim timeDifference As TimeSpan = Now.Subtract(m_daBaseReferenceTime)
            GetCurrentDate = m_daNewDeviceDate.Add(timeDifference)
        Else
            GetCurrentDate = Now
        End If

    End Function


    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Opzionale il nome del file da salvare 
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public Property OptionalFilename() As String
        Get
            ' When the value is not blank, SaveToFile writes a second copy at this path with .gClr
            ' appended. For example, read1 becomes read1.gClr, and an existing file there is
            ' replaced.
            OptionalFilename = m_OptionalFilename
        End Get
        Set(ByVal value As String)
            m_OptionalFilename = value
        End Set
    End Property

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' CloseAfterAction 
    ''' Indica se chiudere la pagina appena terminate le operazioni
    ''' 12/4/2016
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public Property CloseAfterAction() As Boolean
        Get
            ' Read in Load after an automatic run, to close the form with DialogResult OK or
            ' Cancel. RunProcedure also reads it to suppress the final success message box.
            CloseAfterAction = m_CloseAfterAction
        End Get
        Set(ByVal value As Boolean)
            m_CloseAfterAction = value
        End Set
    End Property

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Definisce che il componente è stato fermato dall'utente
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public ReadOnly Property StopByUser() As Boolean
        Get
            StopByUser = m_stopByUser
        End Get
    End Property
    ''' <summary>
    ''' The constructor has already built a log path from the initial folder, but Load rebuilds it
    ''' from this property. A folder set before the form is shown is therefore used for the log and
    ''' for saved reads.
    ''' </summary>
    Public Property DefaultDataFolder() As String
        Get
            DefaultDataFolder = Me.m_strArchivePath
        End Get
        Set(ByVal value As String)
            Me.m_strArchivePath = value
            If Not IO.Directory.Exists(Me.m_strArchivePath) Then
                IO.Directory.CreateDirectory(Me.m_strArchivePath)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backed directly by the association radio button, which ExecuteProcedure checks first when
    ''' choosing how to reach the device over radio.
    ''' </summary>
    Public Property AllowAssociation() As Boolean
        Get
            AllowAssociation = Me.robUseAssociation.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.robUseAssociation.Checked = value
        End Set
    End Property

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Ultima misura letta sul dispositivo 
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public ReadOnly Property LastMeasure() As Integer
        Get
            ' Current consumption from the last stored status, widened from UInt16 to Integer.
            LastMeasure = m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CurrentConsumption
        End Get
    End Property
    Public ReadOnly Property LastMeasureDate() As Date
        Get
            LastMeasureDate = m_stDeviceInfoRead.daDeviceTimestamp
        End Get
    End Property
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Restituisce le informazioni di rete memorizzate sul dispositivo 
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public Property ReadInfo() As CDeviceJUST868.t_JUST868_INFO_READ
        Get
            ' The setter replaces the whole record that every property on this form reports from.
            ReadInfo = m_stDeviceInfoRead
        End Get
        Set(ByVal value As CDeviceJUST868.t_JUST868_INFO_READ)
            m_stDeviceInfoRead = value
        End Set
    End Property
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Serial Number del dispositivo
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public Property SerialNumber() As String
        Get
            ' The getter returns the serial number from the last read. The setter only fills the
            ' wake-up text box, which ExecuteWakeUpDevice passes to the interface.
            SerialNumber = Me.m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber
        End Get
        Set(ByVal value As String)
            Me.txtWORSerialNumber.Text = value
        End Set
    End Property
    Public ReadOnly Property Identificativo() As String
        Get
            ' This property and CodiceUtenza both read the decoded configuration table, which is
            ' filled only after ConvertByteArray_TO_CONFIGTABLE has run during a read or a file
            ' load.
            Identificativo = Me.m_stDeviceInfoRead.stConfiguration.stConfig.RTU_IDENT
        End Get
    End Property
    Public ReadOnly Property CodiceUtenza() As String
        Get
            CodiceUtenza = Me.m_stDeviceInfoRead.stConfiguration.stConfig.RTU_UTEN
        End Get
    End Property
    Public ReadOnly Property GetStatus() As Boolean
        Get
            GetStatus = Me.m_boReadStatus
        End Get
    End Property
    Public ReadOnly Property DeviceModel() As String
        Get
            ' Resolves the model name from the descriptor's family, type and model codes with an
            ' undefined brand. The same lookup is used for the panel labels and for saved file
            ' names.
            DeviceModel = CSeCommons.CDevice.GetModelNameFromDTF(Me.m_stDeviceInfoRead.stDeviceDescriptor.DeviceFamily, Me.m_stDeviceInfoRead.stDeviceDescriptor.DeviceType, Me.m_stDeviceInfoRead.stDeviceDescriptor.DeviceModel, CSeCommons.CDevice.brand.UNDEF)
        End Get
    End Property
    Public ReadOnly Property DeviceFirmwareVersion() As String
        Get
            ' Formatted as version.revision.patch followed by the board version in brackets, for
            ' example 1.2.3 (4).
            DeviceFirmwareVersion = Me.m_stDeviceInfoRead.stDeviceDescriptor.FW_Ver.ToString & "." & Me.m_stDeviceInfoRead.stDeviceDescriptor.FW_Rev.ToString & "." & Me.m_stDeviceInfoRead.stDeviceDescriptor.FW_Pacth.ToString & " (" & Me.m_stDeviceInfoRead.stDeviceDescriptor.BoardVersion.ToString & ")"
        End Get
    End Property
    Public ReadOnly Property DeviceState() As CDeviceJUST868.e_OPERATIVE_MODES
        Get
            ' Derived on each call from the application state, the two BIT words and the last
            ' failure code. GIUSTO_OpenFileRead uses the same function to decide whether a loaded
            ' file counts as a good read.
            DeviceState = CDeviceJUST868.DetermineCurrentDeviceState(m_stDeviceInfoRead.stStatus.stStatusJUST868.u8ApplicationState, m_stDeviceInfoRead.stStatus.stStatusJUST868.u16IBIT, m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT, m_stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.ErrorCode)
        End Get
    End Property
    Public ReadOnly Property CurrentRead As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
        Get
            ' Builds a fresh entry from the last failure time (converted from the device timestamp
            ' format), the polling timestamp, the failure code and the current consumption.
            Dim retData As New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
            Dim dFailureDate As Date = Nothing
            SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(m_stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.stTime, dFailureDate)
            retData.daFailureDate = dFailureDate
            retData.daValue = m_stDeviceInfoRead.daDeviceTimestamp
            retData.FailureCode = m_stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.ErrorCode
            retData.Measure = m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CurrentConsumption
            CurrentRead = retData
        End Get
    End Property
    Public ReadOnly Property DataExecutionRead() As DateTime
        Get
            DataExecutionRead = m_stDeviceInfoRead.daExecutionDate
        End Get
    End Property
    Public ReadOnly Property GetDailyMeasure() As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
        Get
            ' Returns the list object itself, not a copy, so a caller that modifies it changes the
            ' stored read record.
            GetDailyMeasure = m_stDeviceInfoRead.stMisure.ListOfDailyMeasures
        End Get
    End Property
    Public ReadOnly Property Heater_kq60() As Single
        Get
            ' This and the other heater values reflect the decoded configuration table of the last
            ' read or loaded file.
            Heater_kq60 = m_stDeviceInfoRead.stConfiguration.stConfig.Kq60
        End Get
    End Property
    Public ReadOnly Property Heater_kc1() As Single
        Get
            Heater_kc1 = m_stDeviceInfoRead.stConfiguration.stConfig.Kc1
        End Get
    End Property
    Public ReadOnly Property Heater_kc2() As Single
        Get
            Heater_kc2 = m_stDeviceInfoRead.stConfiguration.stConfig.Kc2
        End Get
    End Property
    Public ReadOnly Property Heater_exp() As Single
        Get
            Heater_exp = m_stDeviceInfoRead.stConfiguration.stConfig.EXP
        End Get
    End Property
    Public ReadOnly Property Heater_ChangePeriodDay() As Integer
        Get
            Heater_ChangePeriodDay = m_stDeviceInfoRead.stConfiguration.stConfig.ESE_G
        End Get
    End Property
    Public ReadOnly Property Heater_ChangePeriodMonth() As Integer
        Get
            Heater_ChangePeriodMonth = m_stDeviceInfoRead.stConfiguration.stConfig.ESE_M
        End Get
    End Property
    Public ReadOnly Property Radio_MyNodeID() As UInt16
        Get
            ' These radio values come from the device's own configuration, not from the interface
            ' values that RefreshStatusBar shows.
            Radio_MyNodeID = m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_MY
        End Get
    End Property
    Public ReadOnly Property Radio_CONCNodeID() As UInt16
        Get
            Radio_CONCNodeID = m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_DEST
        End Get
    End Property
    Public Property Radio_Pan() As Byte
        Get
            ' The getter reports the device's configured network value. The setter only pre-fills
            ' the wake-up text box in hex, so 26 becomes 0x1A, and ExecuteWakeUpDevice parses that
            ' box again.
            Radio_Pan = Me.m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_NA
        End Get
        Set(ByVal value As Byte)
            Me.txtWORPanID.Text = "0x" & value.ToString("X2")
        End Set
    End Property
    Public Property Radio_BaseID() As UInt16
        Get
            Radio_BaseID = m_u16WSL868_MyAddr
        End Get
        Set(ByVal value As UInt16)
            m_u16WSL868_MyAddr = value
        End Set
    End Property

    Public Property Radio_Channel() As Byte
        Get
            ' Same split as Radio_Pan: the setter writes two-digit hex into txtWORCH, so 12
            ' becomes 0x0C.
            Radio_Channel = m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_CH
        End Get
        Set(ByVal value As Byte)
            Me.txtWORCH.Text = "0x" & value.ToString("X2")
        End Set
    End Property
    Public ReadOnly Property Radio_PowerLevel() As Integer
        Get
            Radio_PowerLevel = m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_PWR
        End Get
    End Property
    Public Property AllowWakeupOnSerialNumber() As Boolean
        Get
            ' Passed as the first argument of Execute_WakeUpFromSerialNumber. It selects
            ' serial-number wake-up over node-id wake-up.
            AllowWakeupOnSerialNumber = rdbWORuseSerial.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.rdbWORuseSerial.Checked = value
        End Set
    End Property
    Public Property BuildingPassword() As String
        Get
            ' The same text box supplies the password for association in RunProcedure and for
            ' wake-up in ExecuteWakeUpDevice.
            BuildingPassword = Me.txtWORPassword.Text
        End Get
        Set(ByVal value As String)
            Me.txtWORPassword.Text = value
        End Set
    End Property
    Public Property DeviceNodeID() As UInt16
        Get
            ' The getter returns the node id last used for wake-up, not the text box content. The
            ' setter writes four-digit hex, so 42 becomes 0x002A.
            DeviceNodeID = Me.m_u16WorDeviceNodeID
        End Get
        Set(ByVal value As UInt16)
            Me.txtWORNodeID.Text = "0x" & value.ToString("X4")
        End Set
    End Property
    Public Property AllowShowLog() As Boolean
        Get
            AllowShowLog = Me.tsbShowLog.Visible
        End Get
        Set(ByVal value As Boolean)
            ' The constructor sets g_MODE_DEBUG to False, so this setter hides the button unless
            ' that global is switched on again later. Load also resets the button's visibility
            ' from the same global.
            If ELSALIN_globals.g_MODE_DEBUG Then
                Me.tsbShowLog.Visible = value
            Else
                Me.tsbShowLog.Visible = False
            End If
        End Set
    End Property
    Public Property ShowConnectionTypes() As Boolean
        Get
            ShowConnectionTypes = Me.grpAccessMode.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.grpAccessMode.Visible = value
        End Set
    End Property

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Se true esegue automaticamente l'attivita di lettura 
    ''' Alla fine dell'operazione di lettura se la proprietà CloseAfterAction è
    ''' settata a TRUE la pagina viene terminata automaticamente 
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Public Property ExecuteAutomaticRead() As Boolean
        Get
            ExecuteAutomaticRead = m_ExecuteAutomaticRead
        End Get
        Set(ByVal value As Boolean)
            ' Read only in Load, so it must be set before the form is shown.
            m_ExecuteAutomaticRead = value
        End Set
    End Property
    Public Property HideInternalMessages() As Boolean
        Get
            HideInternalMessages = m_boHideInternalMessages
        End Get
        Set(ByVal value As Boolean)
            ' When True, most failures inside RunProcedure, and the interrupted notice in Load, go
            ' to the label and the log without a message box. The USB descriptor and polling
            ' failures still show one.
            m_boHideInternalMessages = value
        End Set
    End Property
    ''' <summary>
    ''' Prepara Chiamata Thread Safe per la gestione dei pacchetti ricevuti 
    ''' </summary>
    Private Sub onRxDataPacketFunction_Marshal(ByVal TMTC_channel As CSeCommons.CInterfaces.t_CHANNEL, ByVal RxPacket As CSeCommons.CInterfaces.t_CommandInterfaceHandler, ByVal msg As String)
        ' A new delegate is built for each packet. Control.Invoke runs it on the UI thread and
        ' blocks the calling thread until it returns. FormClosing removes this handler before the
        ' interface reference is dropped.
        onRxDataPacketFunction = New onRxDataPacket_MarshalDelegate(AddressOf onRXPacketHandler)
        ' Invoke takes the arguments as an object array in the delegate's parameter order:
        ' channel, packet, message.
        Dim myArr(2) As Object
        myArr(0) = TMTC_channel
        myArr(1) = RxPacket
        myArr(2) = msg
        Me.Invoke(onRxDataPacketFunction, myArr)

    End Sub
    Private Sub onRXPacketHandler(ByVal TMTC_channel As CSeCommons.CInterfaces.t_CHANNEL, ByVal RxPacket As CSeCommons.CInterfaces.t_CommandInterfaceHandler, ByVal msg As String)


    End Sub
    ''' <summary>
    ''' Tag Start means no run is active. In that case the trace window is closed, the current
    ''' action is flagged to stop, the receive handler is removed, an open connection is closed and
    ''' the interface is dropped. Otherwise closing acts as a stop request, like the button's stop
    ''' branch but without UserForceStopAction. In neither case is the close cancelled.
    ''' </summary>
    Private Sub frmJUST868_ManageRead_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Chiudi la connessione tramite comando TC_ACS_TC_CLOSE_CONNECTION
        If Me.buttExecute.Tag.ToString = "Start" Then
            Me.buttExecute.Tag = "Stop"
            g_CTraceLog.CloseFormTraceLog(Me)
            If Not IsNothing(Me.m_CInterface) Then
                m_CInterface.StopCurrentAction = True
                RemoveHandler Me.m_CInterface.onRxDataPacket, AddressOf Me.onRxDataPacketFunction_Marshal
                If Me.m_CInterface.IsConnetted Then
                    Me.m_CInterface.CloseConnection()
                End If
                ' From here on, ConsoleMessage logs an empty port name and RefreshStatusBar shows
                ' the internal-error text.
                Me.m_CInterface = Nothing
            End If
        Else
            Me.buttExecute.Tag = "Start"
            m_boReadStatus = False
            Me.ConsoleMessage(MLString.ml_string(1083, "Operatore Ferma Lettura..."), False, Nothing)
            If Not IsNothing(Me.m_CInterface) Then
                m_CInterface.StopCurrentAction = True
            End If
            m_stopByUser = True
            Me.Stop_AdvancedReadInfoPannel()
        End If
    End Sub

    ''' <summary>
    ''' Puts the controls back in the idle state: the button shows Avvia with Tag Start, the
    ''' countdown timer and bar are off, the interface choice is re-enabled and the status link is
    ''' shown.
    ''' </summary>
    Private Sub Stop_AdvancedReadInfoPannel()
        Me.buttExecute.Tag = "Start"
        Me.buttExecute.Text = "Avvia"
        Me.tmrWaitAssociation.Enabled = False
        Me.prbWaitAssociation.Enabled = False
        Me.prbWaitAssociation.Visible = False
        Me.lblAssociationSecondsLeft.Visible = False
        Me.cboInterfaceList.Enabled = True
        Me.lblShowStatus.Visible = True
        Me.lblShowStatus.Enabled = True
    End Sub

    ''' <summary>
    ''' Application title, a blank line, then the change-log resource text.
    ''' </summary>
    Public Shared ReadOnly Property ChangeLog() As String
        Get
            ChangeLog = My.Application.Info.Title.ToString & vbCrLf & vbCrLf & My.Resources.ChangeLog_100R_ClearEventLog
        End Get
    End Property

    ''' <summary>
    ''' Lays out the window from BackupMeasuresMode and repeats the session and log setup against
    ''' the current DefaultDataFolder. It then titles the form, re-resolves the forced interface,
    ''' reads the default port, refills the port list and starts the status-bar timer. When
    ''' ExecuteAutomaticRead is set, it runs the procedure at once.
    ''' </summary>
    Private Sub frmManagerJUST_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim DevMgr As New CRTUDeviceManager


        CSeCommons.CInitRegister.InitRegisters()
        Me.dtpkrFrom.Value = Now
        ' Backup mode shows the load and generate buttons and widens the window to expose the
        ' measure grids, while the clear-failures check box is hidden. Normal mode does the
        ' opposite.
        Me.cmdLoadFile.Visible = Me.m_BackupMeasuresMode
        Me.cmdIncrementale.Visible = Me.m_BackupMeasuresMode
        Me.chkClearFailure.Visible = Not Me.m_BackupMeasuresMode

        If Me.m_BackupMeasuresMode Then
            Me.Width = 700
            Me.pgbDownloadStatus.Size = New System.Drawing.Size(224, 16)
            Me.pgbDownloadStatus.Location = New System.Drawing.Point(16, 44)
        Else
            Me.Width = 352
            Me.pgbDownloadStatus.Size = New System.Drawing.Size(70, 16)
            Me.pgbDownloadStatus.Location = New System.Drawing.Point(170, 44)
        End If

        ' Second increment of the stored session counter for this window; the constructor made the
        ' first.
        m_CurrentSession = CInt(Val(SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.LAST_SESSION_COUNTER)))  ' ApplSession
        m_CurrentSession += 1
        SEUTILS.CRegistry.SetValue(SEUTILS.CRegistry.ERegistry.LAST_SESSION_COUNTER, m_CurrentSession.ToString)

        ' The folder may have changed through DefaultDataFolder after construction, so it is
        ' created here if it is missing.
        If Not IO.Directory.Exists(DefaultDataFolder) Then
            IO.Directory.CreateDirectory(DefaultDataFolder)
        End If
        m_CurrentLogFile = IO.Path.Combine(DefaultDataFolder, "log_" & m_CurrentSession.ToString("0000") & "_" & GetCurrentDate.ToString("yyyyMMdd_HHmmss") & ".log")
        If IO.File.Exists(m_CurrentLogFile) Then
            m_CurrentLogFile = m_CurrentLogFile & GetCurrentDate.ToString("2.yyyyMMdd_HHmmss") & ".log"
            IO.File.Delete(m_CurrentLogFile)
        End If

        g_CTraceLog.SetLogFilename = m_CurrentLogFile
        g_CTraceLog.LogOnFile = True
        g_CTraceLog.EnableLogging = True
        m_CInterface.TraceLogConfiguration(m_CurrentLogFile, True, True)

        Me.Text = "100R - Rimozione Anomalie e Guasti - Ver:" & Me.ProductVersion.ToString
        If ELSALIN_globals.g_MODE_DEBUG Then
            Me.Text = Me.Text & " - DEBUG VERSION"
        End If

        Me.m_ForcedInterface = CType(Val(SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.TMTC_FORCE_INTERFACE)), CSeCommons.CInterfaces.t_INTERFACE_PORT)
        If Me.m_ForcedInterface = CSeCommons.CInterfaces.t_INTERFACE_PORT.NONE Then
            Me.m_boForceInterface = False
        Else
            Me.m_boForceInterface = True
        End If

        'Legge il parametro di registry con la porta da evidenziare se trovata 
        Me.m_InterfaceDefaultPort = SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.PORTLIST_DEFAULT_ENTRY).ToString


        ' Called again now that the default port has been read from the registry, so the list can
        ' mark that entry.
        CSeCommons.CInterfaces.RefreshConnectionsPannel(Me.m_boForceInterface, m_ForcedInterface, CSeCommons.CInterfaces.t_INTERFACE_PORT.COMM_RADIO, m_ComList, Me.cboInterfaceList, Me.m_InterfaceDefaultPort, False, False)
        Me.timerUpdateStatusBar.Enabled = True

        If g_MODE_DEBUG Then
            Me.tsbShowLog.Visible = True
        Else
            Me.tsbShowLog.Visible = False
        End If
        ' DoEvents processes pending messages before the run, which blocks the UI thread. With
        ' CloseAfterAction set, the form closes from inside Load with DialogResult OK on success
        ' or Cancel on failure, and the code that showed the form can test that result.
        If Me.m_ExecuteAutomaticRead Then
            System.Windows.Forms.Application.DoEvents()
            Me.BringToFront()
            Me.Visible = True
            If Me.StartProcedure Then
                If Me.CloseAfterAction Then
                    System.Windows.Forms.Application.DoEvents()
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Else
                Me.ConsoleMessage(MLString.ml_string(1738, "Operazione Interrotta"), Not Me.m_boHideInternalMessages, Me.lblStatus)
                If Me.CloseAfterAction Then
                    System.Windows.Forms.Application.DoEvents()
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Close()
                End If
            End If
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Puts the message on the optional label and writes it to the trace log with the port name and
    ''' interface type, optionally with a raw payload. The message box sits inside the trace-log
    ''' check, so it appears only when g_CTraceLog exists.
    ''' </summary>
    Private Sub ConsoleMessage(ByVal message As String, ByVal boMsgBox As Boolean, ByRef lbl As Label, Optional ByVal boIsTMTCPacket As Boolean = False, Optional ByVal au8Payload() As Byte = Nothing)

        If Not IsNothing(lbl) Then
            lbl.Visible = True
            lbl.Text = message
            lbl.Refresh()
        End If
        If Not IsNothing(g_CTraceLog) Then
            Dim portName As String
            If IsNothing(Me.m_CInterface) Then
                portName = ""
            Else
                portName = Me.m_CInterface.CommPortName & " " & Me.m_CInterface.CurrentInterface.ToString
            End If
            g_CTraceLog.TraceLogMessage(GetCurrentDate(), portName, message, Color.Black, False, Color.White, 0, boIsTMTCPacket, au8Payload)
            If boMsgBox Then
                MessageBox.Show(message, m_ApplicationName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Called on each tick of timerUpdateStatusBar. Without an interface it shows the
    ''' internal-error text. When disconnected it clears the detail fields. When connected it shows
    ''' the port, network value, channel, local address, a short mode name, the GSM status and the
    ''' time from GetCurrentDate.
    ''' </summary>
    Private Sub RefreshStatusBar()
        If IsNothing(Me.m_CInterface) Then
            Me.ttssbConnectionStatus.Text = MLString.ml_string(1104, "Internal Error")
        Else
            Me.ttssbConnectionStatus.Text = Me.m_CInterface.ConnectionStatus.ToString

            ' The old image is kept and disposed after the new one is assigned, because each tick
            ' creates a fresh bitmap through ToBitmap.
            Dim oldStatusImage As System.Drawing.Image = Me.ttssbConnectionStatus.Image
            If Not Me.m_CInterface.IsConnetted Then
                Me.ttssbConnectionStatus.Image = My.Resources.not_connected.ToBitmap
                Me.ttssbCOMMport.Text = ""
                Me.ttssbPAN.Text = ""
                Me.ttssbCH.Text = ""
                Me.ttssbMYNodeID.Text = ""
                Me.ttssbMode.Text = ""
            Else
                If Me.m_CInterface.IsConnetted Then
                    Me.ttssbConnectionStatus.Image = My.Resources.connected.ToBitmap
                Else
                    Me.ttssbConnectionStatus.Image = My.Resources.not_connected.ToBitmap
                End If
                Me.ttssbConnectionStatus.Text = Me.m_CInterface.ConnectionStatus.ToString
                Me.ttssbCOMMport.Text = "COM: " & Me.m_CInterface.CommPortName
                ' The network value is shown in four hex digits and the channel in two, so 26
                ' shows as NA: 0x001A and 12 as CH: 0x0C.
                Me.ttssbPAN.Text = "NA: 0x" & Me.m_CInterface.CurrentPanID.ToString("X4")
                Me.ttssbCH.Text = "CH: 0x" & Me.m_CInterface.CurrentChannel.ToString("X2")
                Me.ttssbMYNodeID.Text = "MY ADDR: 0x" & Me.m_CInterface.SourceAddr.ToString("X4")
                ' Next-hop modes show TX, 16-bit modes show TX16 and 64-bit modes show TX64. Any
                ' other mode shows the bare Mode: prefix.
                Select Case Me.m_CInterface.CurrentMode
                    Case CSeCommons.CInterfaces.t_INTERFACE_MODE.COMM_16BITS_MULTI_VIA_NXHOP_MODE, CSeCommons.CInterfaces.t_INTERFACE_MODE.COMM_16BITS_SINGLE_VIA_NXHOP_MODE
                        Me.ttssbMode.Text = "TX"
                    Case CSeCommons.CInterfaces.t_INTERFACE_MODE.COMM_16BITS_MULTI_MODE, CSeCommons.CInterfaces.t_INTERFACE_MODE.COMM_16BITS_SINGLE_MODE
                        Me.ttssbMode.Text = "TX16"
                    Case CSeCommons.CInterfaces.t_INTERFACE_MODE.COMM_64BITS_MULTI_MODE, CSeCommons.CInterfaces.t_INTERFACE_MODE.COMM_64BITS_SINGLE_MODE
                        Me.ttssbMode.Text = "TX64"
                    Case Else
                        Me.ttssbMode.Text = "Mode: "
                End Select
                If Me.m_CInterface.CurrentInterface = CSeCommons.CInterfaces.t_INTERFACE_PORT.COMM_GSM Then
                    Dim localstring As String = ""
                    ' The GSM status is split at CR, line feeds are removed, and each part is
                    ' trimmed and followed by a semicolon. Two lines A and B therefore become
                    ' A;B;.
                    Dim ListString As String() = Split(Me.m_CInterface.GSMConnectionStatus, vbCr)
                    localstring = ""
                    For i = 0 To ListString.Length - 1
                        ListString(i) = ListString(i).Replace(Convert.ToChar(10), "")
                        localstring = localstring & Trim(ListString(i)) & ";"
                    Next
                    Me.ttssbPhoneNumber.Text = "GSM Status: " & localstring
                Else
                    Me.ttssbPhoneNumber.Text = ""
                End If

                Me.tlslblTimestamp.Text = GetCurrentDate.ToString

            End If
            If Not IsNothing(oldStatusImage) Then oldStatusImage.Dispose()
        End If


    End Sub

    Private Sub timerUpdateStatusBar_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerUpdateStatusBar.Tick
        RefreshStatusBar()
    End Sub

    ''' <summary>
    ''' Blanks and hides the model, serial and firmware labels with their captions, and hides the
    ''' download progress. ExecuteProcedure calls it at the start of each run.
    ''' </summary>
    Private Sub ClearPannelReadMisure()
        Me.lblDeviceFTM_Model.Text = "______"
        Me.lblDeviceSerialNumber.Text = "________"
        Me.lblDeviceFirmwareVersion.Text = "____________"

        Me.lblDeviceFTM_Model.Visible = False
        Me.lblDeviceSerialNumber.Visible = False
        Me.lblDeviceFirmwareVersion.Visible = False
        Me.Label3.Visible = False
        Me.Label17.Visible = False
        Me.Label18.Visible = False
        Me.lblDownloadStatus.Visible = False

        Me.pgbDownloadStatus.Visible = False
    End Sub

    Private Sub buttExecuteRead_Click(sender As System.Object, e As System.EventArgs) Handles buttExecute.Click
        Me.StartProcedure()
    End Sub

    ''' <summary>
    ''' A toggle driven by the button Tag. With Tag Start it switches the UI to running, starts the
    ''' one-second countdown and runs ExecuteProcedure synchronously on the UI thread, then restores
    ''' the idle UI. With Tag Stop the call is a click handled while a run pumps messages, and it
    ''' flags the interface to stop. Returns m_boReadStatus, which the automatic run in Load uses to
    ''' choose OK or Cancel.
    ''' </summary>
    Private Function StartProcedure() As Boolean

        Try
            If Me.buttExecute.Tag.ToString = "Start" Then
                Me.ConsoleMessage(MLString.ml_string(1439, "Lettura dati dal GIUSTO..."), False, Nothing)
                Me.buttExecute.Text = "Stop"
                Me.buttExecute.Tag = "Stop"
                Me.cboInterfaceList.Enabled = False
                Me.prbWaitAssociation.Enabled = True
                Me.prbWaitAssociation.Visible = True
                Me.tmrWaitAssociation.Interval = 1000
                Me.tmrWaitAssociation.Enabled = True
                Me.lblAssociationSecondsLeft.Visible = True
                ' Cleared before the run, so StopByUser reflects only a stop made during this run.
                m_stopByUser = False

                ' The run's result becomes the status reported by GetStatus.
                m_boReadStatus = ExecuteProcedure()
                If Not Me.m_boReadStatus Then
                    Me.ConsoleMessage(MLString.ml_string(1548, "Operazione Non Completata"), False, Nothing)
                Else
                    Me.ConsoleMessage(MLString.ml_string(1549, "Operazione Completata con Successo"), False, Nothing)
                End If
                Me.buttExecute.Text = "Avvia"
                Me.buttExecute.Tag = "Start"
                Me.tmrWaitAssociation.Enabled = False
                Me.prbWaitAssociation.Enabled = False
                Me.lblAssociationSecondsLeft.Visible = False
                Me.cboInterfaceList.Enabled = True
                Me.prbWaitAssociation.Enabled = False
                Me.prbWaitAssociation.Visible = False
            Else
                Me.buttExecute.Text = "Avvia"
                Me.buttExecute.Tag = "Start"
                Me.m_boReadStatus = False
                Me.ConsoleMessage(MLString.ml_string(1083, "Operatore Ferma Lettura..."), False, Nothing)
                If Not IsNothing(Me.m_CInterface) Then
                    ' Both stop flags are raised on the interface. RunProcedure clears
                    ' UserForceStopAction at the start of the next run.
                    Me.m_CInterface.StopCurrentAction = True
                    Me.m_CInterface.UserForceStopAction = True
                End If
                m_stopByUser = True
                Me.Stop_AdvancedReadInfoPannel()
            End If
            StartProcedure = Me.m_boReadStatus
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Me.buttExecute.Text = "Avvia"
            Me.buttExecute.Tag = "Start"
            Me.tmrWaitAssociation.Enabled = False
            Me.prbWaitAssociation.Enabled = False
            Me.prbWaitAssociation.Visible = False
            Me.lblAssociationSecondsLeft.Visible = False
            Me.cboInterfaceList.Enabled = True
            StartProcedure = Me.m_boReadStatus
        End Try
    End Function

    ''' <summary>
    ''' Fills and shows the model, firmware and trimmed serial labels. After a failed connection,
    ''' RunProcedure calls it with an empty descriptor, which still makes the labels visible.
    ''' </summary>
    Private Sub PopulateDevicePannel(ByVal DeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR)
        Dim localUtils As New SEUTILS.CUtils
        Dim DeviceModel As String = CSeCommons.CDevice.GetModelNameFromDTF(DeviceDescriptor.DeviceFamily, DeviceDescriptor.DeviceType, DeviceDescriptor.DeviceModel, CSeCommons.CDevice.brand.UNDEF)

        Me.lblDeviceFTM_Model.Text = DeviceModel
        Me.lblDeviceFirmwareVersion.Text = DeviceDescriptor.FW_Ver.ToString & "." & DeviceDescriptor.FW_Rev.ToString & "." & DeviceDescriptor.FW_Pacth.ToString & " (" & DeviceDescriptor.BoardVersion.ToString & ")"
        Me.lblDeviceSerialNumber.Text = Trim(DeviceDescriptor.SerialNumber)

        Me.lblDeviceFTM_Model.Visible = True
        Me.lblDeviceSerialNumber.Visible = True
        Me.lblDeviceFirmwareVersion.Visible = True
        Me.Label3.Visible = True
        Me.Label17.Visible = True
        Me.Label18.Visible = True

    End Sub
    ''' <summary>
    ''' Returns the descriptor as strings through ByRef arguments instead of filling labels. The
    ''' firmware string ends with the checksum in four hex digits, as in 1.2.3 chk = 0x00FF, and the
    ''' radio module address is written as sixteen hex digits.
    ''' </summary>
    Private Sub PopulateDevicePannel2(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, ByRef strDeviceModel As String, ByRef strDeviceFirmwareCode As String, ByRef strDeviceFirmwareVersion As String, ByRef strDeviceBoardVersion As String, ByRef strDeviceSerialNumber As String, ByRef strDeviceXbee64BitAddr As String)
        Dim localUtils As New SEUTILS.CUtils
        Dim DeviceModel As String = CSeCommons.CDevice.GetModelNameFromDTF(stDeviceDescriptor.DeviceFamily, stDeviceDescriptor.DeviceType, stDeviceDescriptor.DeviceModel, CSeCommons.CDevice.brand.UNDEF)
        strDeviceModel = DeviceModel
        strDeviceFirmwareCode = stDeviceDescriptor.FirmwareCode
        strDeviceFirmwareVersion = stDeviceDescriptor.FW_Ver.ToString & "." & stDeviceDescriptor.FW_Rev.ToString & "." & stDeviceDescriptor.FW_Pacth.ToString & " chk = 0x" & stDeviceDescriptor.FWCheckSum.ToString("X4")
        strDeviceBoardVersion = stDeviceDescriptor.BoardVersion.ToString
        strDeviceSerialNumber = Trim(stDeviceDescriptor.SerialNumber)
        strDeviceXbee64BitAddr = "0x" & stDeviceDescriptor.Xbee64BitAddr.ToString("X16")
    End Sub

    ''' <summary>
    ''' Sends a polling test through a separate device object built from an empty descriptor and
    ''' bound to the current interface. On success it copies the device timestamp into
    ''' DeviceTimestamp and adds a highlighted trace entry. On failure it shows the error code in a
    ''' message box and leaves DeviceTimestamp unchanged.
    ''' </summary>
    Function ExecutePolling(ByRef DeviceTimestamp As DateTime) As Boolean
        Dim msg As String = MLString.ml_string(1436, " Polling Test")
        Dim retStatus As CSeCommons.CTMTC.e_TMTC_ERRORCODES = CSeCommons.CTMTC.e_TMTC_ERRORCODES.TC_NO_ERROR
        Dim strErr As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim oPollingTimestamp As New DateTime
        Dim localDeviceDescriptor As New CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR

        Dim oDeviceJUST868 As New CDeviceJUST868(localDeviceDescriptor)

        Me.ConsoleMessage(MLString.ml_string(1437, "Exectuting a Polling Test on Device... "), False, Me.lblStatus)
        oDeviceJUST868.SetCurrentInterface = Me.m_CInterface

        If Not oDeviceJUST868.TC_1_1_PollingTest(oPollingTimestamp, retStatus, False) Then
            strErr = MLString.ml_string(1405, "Polling test Failed... due to ") & retStatus.ToString
            Me.ConsoleMessage(strErr, True, Me.lblStatus)
            ExecutePolling = False
        Else
            strErr = MLString.ml_string(1438, "Polling test OK!")
            Me.ConsoleMessage(strErr, False, Me.lblStatus)
            DeviceTimestamp = oPollingTimestamp
            g_CTraceLog.TraceLogMessage(GetCurrentDate, Me.m_CInterface.CommPortName.ToString, strErr, Color.Violet, True, Color.Bisque, 0, False, Nothing)
            ExecutePolling = True
        End If

    End Function
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Restituisce l'inteface selezionata 
    ''' Restituisce True se ho determinato una interfaccia da Utilizzare
    ''' 
    ''' Restituisce False se l'operatore non ha selezionato 
    '''          nessuna interfaccia dalla lista delle interfacce disponibili 
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Private Function GetSelectedInterface(ByRef ComEntry As CSeCommons.CInterfaces.t_PORT_LIST_ENTRY) As Boolean

        ' An empty combo text stops here with a message, before the port list is indexed.
        If Me.cboInterfaceList.Text = "" Then
            MessageBox.Show(MLString.ml_string(1256, "Impossibile procedere, Selezionare una Interfaccia"), Me.m_ApplicationName)
            Return False
        End If
        ComEntry = Me.m_ComList.PortList(Me.cboInterfaceList.SelectedIndex)

        ' A forced interface from the registry or the configuration dialog replaces the entry's
        ' type. ExecuteProcedure's radio or USB branch then follows the forced type.
        If Me.m_boForceInterface Then
            ComEntry.InterfaceType = Me.m_ForcedInterface
        End If

        Return True
    End Function

    ''' <summary>
    ''' Runs one connection cycle. It clears the panel, closes any earlier connection and opens the
    ''' selected interface. For radio it sets the power level, runs the procedure by association or
    ''' wake-up, then assigns new network settings; for USB it runs the procedure without link
    ''' setup. The connection is closed after the procedure and in the Catch. The Finally block
    ''' always tries to save m_stDeviceInfoRead, and SaveToFile decides by boReadWasOk.
    ''' </summary>
    Private Function ExecuteProcedure() As Boolean
        Dim boStatus As Boolean

        Dim ComEntry As New CSeCommons.CInterfaces.t_PORT_LIST_ENTRY
        Dim df As String
        Try

            Call ClearPannelReadMisure()

            ' Closing first lets each run start from a fresh connection, even if an earlier run
            ' left one open.
            boStatus = m_CInterface.Execute_CloseConnection(True, False)
            If Not GetSelectedInterface(ComEntry) Then
                Return False
            End If
            boStatus = m_CInterface.Execute_OpenConnection(ComEntry, True, True)
            If Not boStatus Then
                Return False
            End If
            ' The type comes from the selected port entry and may have been overwritten by the
            ' forced interface in GetSelectedInterface.
            If ComEntry.InterfaceType = CSeCommons.CInterfaces.t_INTERFACE_PORT.COMM_RADIO Then
                'Imposta il livello del segnale radio specificato 
                'in configurazione del componente
                If Not Me.m_CInterface.WSL868Interface.WSL868_SetPowerLevel(CByte(m_RadioPowerLevel), 4000) Then
                    Dim msgStrnErrMec As String
                    msgStrnErrMec = MLString.ml_string(1194, "Connessione ") & Me.m_CInterface.CurrentInterface.ToString & MLString.ml_string(677, " Fallita") & vbCrLf
                    msgStrnErrMec = msgStrnErrMec & MLString.ml_string(1195, "Scollegare la chiavetta e ripetere l'operazione") & vbCrLf
                    MessageBox.Show(msgStrnErrMec, Me.m_ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.ConsoleMessage(msgStrnErrMec, False, Nothing)
                    Me.m_CInterface.Execute_CloseConnection(True, False)
                    Return False
                End If


                '*************************************************************
                '* Se propone associazione esegui associazione
                '*************************************************************
                If Me.robUseAssociation.Checked Then
                    boStatus = RunProcedure(m_stDeviceInfoRead, CDeviceJUST868.e_StartupMode.USE_RADIO_ASSOCIATION)
                ElseIf Me.robUseRadioWakeUp.Checked() Then
                    boStatus = RunProcedure(m_stDeviceInfoRead, CDeviceJUST868.e_StartupMode.USE_RADIO_WAKEUP)
                End If
                ' Afterwards the interface gets new network settings with a random local address
                ' from 1280 to 1535, since Random.Next excludes its upper bound.
                Dim rnd As System.Random = New Random()
                Me.m_CInterface.SET_NetworkInfo(211, 2, Convert.ToUInt16(rnd.Next(1280, 1536)), 4000)

            ElseIf ComEntry.InterfaceType = CSeCommons.CInterfaces.t_INTERFACE_PORT.COMM_USB Then
                boStatus = RunProcedure(m_stDeviceInfoRead, CDeviceJUST868.e_StartupMode.AVOID_ACTION_TO_OPEN_LINK)
            Else
                MessageBox.Show(MLString.ml_string(1756, "Selected a Bad Interface"), Me.m_ApplicationName)
                Return False
            End If

            ' Reached after both the radio and the USB runs. The Finally block still runs after
            ' the Return below.
            If Not IsNothing(Me.m_CInterface) Then
                Call m_CInterface.Execute_CloseConnection(True, False)
            End If

            Return boStatus

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            If Not IsNothing(Me.m_CInterface) Then Call m_CInterface.Execute_CloseConnection(True, False)
            Return boStatus

        Finally
            ' Runs after every Return in the Try and after the Catch, so a save is attempted
            ' whatever the outcome. SaveToFile refuses unless the record's boReadWasOk is True.
            df = MLString.ml_string(1357, "Salvataggio File...")
            Me.ConsoleMessage(df, False, Me.lblStatus)
            If Me.SaveToFile(Me.m_stDeviceInfoRead) Then
                df = MLString.ml_string(1356, "Salvataggio File...OK!")
                Me.ConsoleMessage(df, False, Me.lblStatus)
            Else
                df = MLString.ml_string(1355, "Salvataggio File...FAILED!")
                Me.ConsoleMessage(df, False, Me.lblStatus)
            End If

        End Try

    End Function

    ''' <summary>
    ''' These three methods open modal viewer windows for a read record. None of them assigns its
    ''' Boolean result, so each returns False.
    ''' </summary>
    Public Function JUST868_ShowStatus(ByVal stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ, ByVal filename As String) As Boolean
        Dim f As New frmJUST868_showStatus(Me.m_CInterface, ELSALIN_globals.g_MODE_SUPERUSER, ELSALIN_globals.g_MODE_DEBUG, Me, False, CSeCommons.CDevice.brand.UNDEF)
        f.DeviceInfoRead = stDeviceInfoRead
        f.SourceFilename = filename
        f.ShowDialog()
    End Function
    Public Function JUST868_ShowMisure(ByVal stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ, ByVal filename As String) As Boolean
        Dim f As New frmJUST868_ShowHistory(Me.m_CInterface, Me, False, CSeCommons.CDevice.brand.UNDEF)
        f.DeviceInfoRead = stDeviceInfoRead
        f.SourceFilename = filename
        f.ShowDialog()
    End Function
    Public Function JUST868_ShowConfig(ByVal stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ, ByVal filename As String) As Boolean
        ' The configuration viewer receives the descriptor and the configuration table separately,
        ' not the whole record.
        Dim f As New frmJUST868_showConfig(Me.m_CInterface, Me)
        f.DeviceDescriptor = stDeviceInfoRead.stDeviceDescriptor
        f.ConfigurationTable = stDeviceInfoRead.stConfiguration
        f.SourceFilename = filename
        f.ShowDialog()
    End Function
    ''' <summary>
    ''' Downloads the failure list into astFailureList through the current device object and
    ''' channel. pgbDownloadStatus is driven by the interface's per-command events. Its maximum is
    ''' the command count that the device object reports after the two counts below are set, so each
    ''' executed command moves the bar one step.
    ''' </summary>
    Public Function JUST868_ExecuteDownloadFailures(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, ByRef astFailureList() As CSeCommons.CDevice.t_FAILURE) As Boolean

        Try
            Dim msg As String = MLString.ml_string(1018, "Scarico Elenco Guasti")
            Dim retStatus As CSeCommons.CTMTC.e_TMTC_ERRORCODES = CSeCommons.CTMTC.e_TMTC_ERRORCODES.TC_NO_ERROR
            Dim strErr As String = ""
            Dim boStatus As Boolean

            strErr = MLString.ml_string(1018, "Scarico Elenco Guasti")
            Me.ConsoleMessage(strErr, False, Nothing)

            '*********************************
            '* Setta il numero di guasto max per comando nel dispositivo e il massimo numero di guasti disponibili
            '* sul dispositivo 
            '*********************************
            Me.m_oDeviceJUST868.SetNumberOfFailurePerTC = 4
            Me.m_oDeviceJUST868.SetTotalNumberOfFailureEntry = 23

            Me.pgbDownloadStatus.Enabled = True
            Me.lblDownloadStatus.Visible = True
            Me.pgbDownloadStatus.Visible = True
            Me.pgbDownloadStatus.Minimum = 0
            Me.pgbDownloadStatus.Value = 0
            Me.pgbDownloadStatus.Maximum = Me.m_oDeviceJUST868.NumberOfTC_DownloadFailure


            boStatus = Me.m_oDeviceJUST868.TC_5_6_DownloadFailuresList(m_CInterface.m_stChannel, astFailureList, False, retStatus, False)

            If Not boStatus Then
                strErr = MLString.ml_string(1020, "Scarico Elenco Guasti... Fallito per causa: ") & retStatus.ToString
                Me.ConsoleMessage(strErr, False, Nothing)
            Else
                strErr = MLString.ml_string(1021, "Scarico Elenco Guasti... OK")
                Me.ConsoleMessage(strErr, False, Nothing)
            End If

            Return boStatus

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        Finally
            ' Disabling the bar stops OnEventsRefreshReadProgressBar from moving it on later
            ' commands.
            Me.pgbDownloadStatus.Enabled = False
        End Try

    End Function
    ''' <summary>
    ''' Handles ExecutedNewTC. While the bar is enabled, each executed command adds one step, capped
    ''' at Maximum, and the label shows the rounded percentage. For example, Value 1 of 3 shows 33
    ''' %, and Value 3 of 12 shows 25 %.
    ''' </summary>
    Private Sub OnEventsRefreshReadProgressBar(ByVal numTc As Integer)

        If Me.pgbDownloadStatus.Enabled Then
            If Me.pgbDownloadStatus.Value < Me.pgbDownloadStatus.Maximum Then
                Me.pgbDownloadStatus.Value += 1
            End If
            Me.lblDownloadStatus.Text = CInt(Me.pgbDownloadStatus.Value / Me.pgbDownloadStatus.Maximum * 100).ToString & " %"
        End If


    End Sub
    ''' <summary>
    ''' Performs the device session for one start-up mode. ExecuteProcedure passes
    ''' m_stDeviceInfoRead by reference as stJUST868InfoRead, so both names refer to the same
    ''' storage, and the code below mixes them. The order is: open the link, store the descriptor,
    ''' check the firmware, poll, read configuration, status and metering status, erase a table (and
    ''' in backup mode upload the grid measures), then reset. Failures set
    ''' m_CauseOfParametrizationFailure where a cause is known and otherwise leave it UNKNOW.
    ''' </summary>
    Private Function RunProcedure(ByRef stJUST868InfoRead As CDeviceJUST868.t_JUST868_INFO_READ, ByVal StartUpMode As CDeviceJUST868.e_StartupMode) As Boolean
        Dim df As String
        Dim msg As String = MLString.ml_string(1392, "GIUSTO - Leggi Dispositivo")
        Dim boStatus As Boolean = True
        Dim strErr As String = ""
        Dim retStatus As CSeCommons.CTMTC.e_TMTC_ERRORCODES = CSeCommons.CTMTC.e_TMTC_ERRORCODES.TC_NO_ERROR

        Dim Application_u16_MeasuresOrigin As UInt64

        Dim au8Buffer() As Byte = Nothing
        Dim DevicestatusJUST868 As New CDeviceJUST868.t_JUST868_TM51_Status

        Dim oDeviceJUST868 As New CDeviceJUST868(New CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR)
        Dim Dev868 As New CSeCommons.CDevice868

        Dim retData As New CSeCommons.CTMTC.t_TM_HEADER_INFO
        Dim PollingTimestamp As DateTime
        Dim daFailureTimeStamp As New SEUTILS.t_TIMESTAMP

        Me.lblDownloadStatus.Visible = True
        Me.lblDownloadStatus.Text = ""

        Dim boForceBreakSession As Boolean = False
        Dim boResetDeviceState As Boolean = True
        Dim boClearNetworkTable As Boolean = False
        Dim stDeviceDescriptor As New CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR


        Dim tcStatus As CSeCommons.CTMTC.e_TMTC_ERRORCODES


        ' Starts the 60-second countdown shown by tmrWaitAssociation_Tick.
        m_AssociationDuration = 60000
        Me.lblAssociationSecondsLeft.Text = (m_AssociationDuration / 1000).ToString & MLString.ml_string(1023, " Secs Left")
        ' The execution date and mode are recorded before any device contact, so a failed run
        ' still carries them.
        stJUST868InfoRead.daExecutionDate = GetCurrentDate()
        stJUST868InfoRead.ReadProcedures = StartUpMode
        ' Cleared first, so the read counts as good only once the final reset succeeds.
        m_stDeviceInfoRead.boReadWasOk = False
        ' Clears the stop request left by an earlier Stop click.
        Me.m_CInterface.UserForceStopAction = False
        'Imposta il tipo di errore standard
        m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.UNKNOW

        If StartUpMode = CDeviceJUST868.e_StartupMode.USE_RADIO_ASSOCIATION Then
            '***********************************************************************
            '* Potrebbe essere che il device supporti solo la procedura di associazione
            '* In tal caso se non sono forzato ad usare solo la via seriale effettua 
            '* associazione verso il dispositivo
            '* Il Parametro TC_WORP = 0 
            '***********************************************************************
            Dev868.SetCurrentInterface = Me.m_CInterface
            ' Association fills the descriptor and the polling timestamp, and its result decides
            ' whether the run continues. The channel is then set up with a 3000 ms timeout and
            ' five retries, while USB uses 2000 ms and two retries.
            boStatus = Dev868.WSL868_StartAssociation(boForceBreakSession, boResetDeviceState, boClearNetworkTable, stDeviceDescriptor, PollingTimestamp, strErr, Me.lblStatus, Me.txtWORPassword.Text)
            Me.m_CInterface.m_stChannel.Port = Me.m_CInterface.CurrentInterface
            Me.m_CInterface.m_stChannel.Mode = Me.m_CInterface.CurrentMode
            Me.m_CInterface.m_stChannel.SrcNodeId = 65533
            Me.m_CInterface.m_stChannel.DestNodeId = 65534
            Me.m_CInterface.m_stChannel.NextHopNodeId = 65534
            Me.m_CInterface.m_stChannel.TimeoutMillisec = 3000
            Me.m_CInterface.m_stChannel.DisableTimeout = False
            Me.m_CInterface.m_stChannel.broadCastWaitTime = 200
            Me.m_CInterface.m_stChannel.NumOfRetry = 5
            Me.lblAssociationSecondsLeft.Visible = False

        ElseIf StartUpMode = CDeviceJUST868.e_StartupMode.AVOID_ACTION_TO_OPEN_LINK Then
            'Imposta un timeout ridottto verso il dispositivo 
            '
            Me.lblAssociationSecondsLeft.Visible = False
            Me.m_CInterface.m_stChannel.Port = Me.m_CInterface.CurrentInterface
            Me.m_CInterface.m_stChannel.Mode = Me.m_CInterface.CurrentMode
            Me.m_CInterface.m_stChannel.SrcNodeId = 65533
            Me.m_CInterface.m_stChannel.DestNodeId = 65534
            Me.m_CInterface.m_stChannel.NextHopNodeId = 65534
            Me.m_CInterface.m_stChannel.TimeoutMillisec = 2000
            Me.m_CInterface.m_stChannel.DisableTimeout = False
            Me.m_CInterface.m_stChannel.broadCastWaitTime = 200
            Me.m_CInterface.m_stChannel.NumOfRetry = 2


            '***********************************************************************
            '* Se devo usare dell'interfaccia USB allora la mia PANID e indirizzo MY 
            '* saranno 
            '***********************************************************************
            Application_u16_MeasuresOrigin = 0
            oDeviceJUST868.SetCurrentInterface = Me.m_CInterface

            Me.ConsoleMessage(MLString.ml_string(1306, "Accedi a Dispositivo...."), False, Me.lblStatus)
            ' On USB the device is reached with a descriptor read and then a polling test. The
            ' polling test runs only if the descriptor read worked, and both failures show a
            ' message box whatever HideInternalMessages says.
            If Not oDeviceJUST868.TC_1_3_DeviceDescriptor(stDeviceDescriptor, retStatus, daFailureTimeStamp, Nothing, False, 0) Then
                Me.ConsoleMessage(MLString.ml_string(1307, "Accedi a Dispositivo....FALLITO"), True, Me.lblStatus)
                boStatus = False
            Else
                Me.ConsoleMessage(MLString.ml_string(1308, "Accedi a Dispositivo....OK"), False, Me.lblStatus)
            End If
            If boStatus Then
                Me.ConsoleMessage(MLString.ml_string(1309, "Test Comunicazione..."), False, Me.lblStatus)
                oDeviceJUST868.SetCurrentInterface = Me.m_CInterface
                If Not oDeviceJUST868.TC_1_1_PollingTest(PollingTimestamp, retStatus, False) Then
                    Me.ConsoleMessage(MLString.ml_string(1316, "Test Comunicazione...FALLITO"), True, Me.lblStatus)
                    boStatus = False
                Else
                    Me.ConsoleMessage(MLString.ml_string(1311, "Test Comunicazione...OK"), False, Me.lblStatus)
                End If
            End If

        ElseIf StartUpMode = CDeviceJUST868.e_StartupMode.USE_RADIO_WAKEUP Then
            '************************************************
            '* Esegui il wakeup intanto a prescindere è necessario
            '* perchè in ogni caso devo svegliare il dispositivo é necessario
            '* che effettui almeno un risveglio per capire se è possibile comunicare
            '* su radio basso livello
            '************************************************
            If Not ExecuteWakeUpDevice() Then
                ' A failed wake-up returns at once without setting a cause, so
                ' m_CauseOfParametrizationFailure stays UNKNOW.
                MessageBox.Show(MLString.ml_string(1399, "Radio Wakeup from Serial Number don't find the device"))
                boStatus = False
                Return False
            End If

            If boStatus Then
                '***********************************************************************
                '* Se devo usare dell'interfaccia USB allora la mia PANID e indirizzo MY 
                '* saranno 
                '***********************************************************************
                Application_u16_MeasuresOrigin = 0
                oDeviceJUST868.SetCurrentInterface = Me.m_CInterface

                Me.ConsoleMessage(MLString.ml_string(1400, "Accedi a Dispositivo..."), False, Me.lblStatus)
                ' Same descriptor-then-polling sequence as USB, but the message boxes here follow
                ' HideInternalMessages.
                If Not oDeviceJUST868.TC_1_3_DeviceDescriptor(stDeviceDescriptor, retStatus, daFailureTimeStamp, Nothing, False, 0) Then
                    Me.ConsoleMessage(MLString.ml_string(1401, "Accedi a Dispositivo...FALLITO"), Not Me.m_boHideInternalMessages, Me.lblStatus)
                    boStatus = False
                Else
                    Me.ConsoleMessage(MLString.ml_string(1402, "Accedi a Dispositivo...OK"), False, Me.lblStatus)
                    boStatus = True
                End If
                If boStatus Then
                    Me.ConsoleMessage(MLString.ml_string(1309, "Test Comunicazione..."), False, Me.lblStatus)
                    oDeviceJUST868.SetCurrentInterface = Me.m_CInterface
                    If Not oDeviceJUST868.TC_1_1_PollingTest(PollingTimestamp, retStatus, False) Then
                        Me.ConsoleMessage(MLString.ml_string(1316, "Test Comunicazione...FALLITO"), Not Me.m_boHideInternalMessages, Me.lblStatus)
                        boStatus = False
                    Else
                        Me.ConsoleMessage(MLString.ml_string(1311, "Test Comunicazione...OK"), False, Me.lblStatus)
                        boStatus = True
                    End If
                End If
            End If

        Else
            MessageBox.Show(MLString.ml_string(1403, "Selected an invalid method for execute the connection with  GIUSTO"))
            Return False
        End If

        ' Lets pending UI messages, such as a Stop click, be handled before the link result is
        ' checked.
        System.Windows.Forms.Application.DoEvents()
        If Not boStatus Then
            ' After a failed link the panel is filled from an empty descriptor, and the cause is
            ' set to device not found.
            Call PopulateDevicePannel(New CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR)
            ConsoleMessage(MLString.ml_string(1404, "Impossibile connettersi al dispositivo, L'operazione verrà interrotta"), Not Me.m_boHideInternalMessages, Me.lblStatus)
            Me.m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.DISPOSITIVO_NON_TROVATO
            Return False
        End If

        ' Stored before the firmware check below, which reads the descriptor back through
        ' m_stDeviceInfoRead.
        stJUST868InfoRead.stDeviceDescriptor = stDeviceDescriptor

        ' Zero on the USB and wake-up paths. On the association path the variable is never
        ' assigned, so it also holds 0.
        stJUST868InfoRead.u64DestinationAddress = Application_u16_MeasuresOrigin

        Call PopulateDevicePannel(stDeviceDescriptor)

        Call PopulateDevicePannel(stDeviceDescriptor)

        ' Later commands and the configuration decode run against a device object built from the
        ' device's own descriptor.
        m_oDeviceJUST868 = New CDeviceJUST868(stDeviceDescriptor)
        Me.m_oDeviceJUST868.SetCurrentInterface = Me.m_CInterface

        'Effettua alcuni controlli di compatibilità della versione firmware con la funzione da eseguire 
        If CSeCommons.CDevice.GetModelNameFromProdDescription(Me.m_stDeviceInfoRead.stDeviceDescriptor, CSeCommons.CDevice.brand.UNDEF) = CSeCommons.CDevice.GIUSTO100R_DEVICE_STRING Or CSeCommons.CDevice.GetModelNameFromProdDescription(Me.m_stDeviceInfoRead.stDeviceDescriptor, CSeCommons.CDevice.brand.UNDEF) = CSeCommons.CDevice.GIUSTO100RE_DEVICE_STRING Then
            Dim fw_ver As String = m_stDeviceInfoRead.stDeviceDescriptor.FW_Ver.ToString & "." & m_stDeviceInfoRead.stDeviceDescriptor.FW_Rev.ToString & "." & m_stDeviceInfoRead.stDeviceDescriptor.FW_Pacth.ToString & " (" & m_stDeviceInfoRead.stDeviceDescriptor.BoardVersion.ToString & ")"
            If Not Me.m_BackupMeasuresMode Then
                '21062014 - Comando eseguibile su firmware ver 0.7.12
                If m_stDeviceInfoRead.stDeviceDescriptor.FW_Ver <= 0 And (m_stDeviceInfoRead.stDeviceDescriptor.FW_Rev < 7 Or (m_stDeviceInfoRead.stDeviceDescriptor.FW_Rev = 7 And m_stDeviceInfoRead.stDeviceDescriptor.FW_Pacth < 12)) Then
                    MessageBox.Show("Questo comando non è utilizzabile per dispositivi con firmware: " & fw_ver & vbCrLf & "Il comando è attivo solo sui dispositivi 100R con firmware 0.7.12 e successivi", "Comando Non Supportato", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.FUNCTION_NOT_SUPPORTED
                    boStatus = False
                    Return False
                End If
            Else
                '21062014 - Comando eseguibile su firmware ver 0.7.8 e successivi
                If m_stDeviceInfoRead.stDeviceDescriptor.FW_Ver <= 0 And m_stDeviceInfoRead.stDeviceDescriptor.FW_Rev < 8 Then
                    MessageBox.Show("Questo comando non è utilizzabile per dispositivi con firmware: " & fw_ver & vbCrLf & "Il comando è attivo solo sui dispositivi 100R con firmware 0.7.12 e successivi", "Comando Non Supportato", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.FUNCTION_NOT_SUPPORTED
                    boStatus = False
                    Return False
                End If
            End If
        End If

        'Inizia Le operazioni di determinazione dello stato e modifca della Tabella di configurazione
        If Not ExecutePolling(PollingTimestamp) Then
            MessageBox.Show(MLString.ml_string(1405, "Polling test Failed... due to ") & retStatus.ToString, msg)
            Me.m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.DISPOSITIVO_NON_TROVATO
            boStatus = False

            Return False
        End If

        stJUST868InfoRead.daDeviceTimestamp = PollingTimestamp

        ' Any exception in the configuration step is caught and ignored, and the run continues
        ' with the status read. A False from ReadConfiguration, by contrast, ends the run with the
        ' cause left at UNKNOW.
        Try
            Dim wNumFailure As UInt16 = 0
            Dim wTotalNumFailure As UInt16 = 0
            Dim wNumMeasuresOfConsumption As UInt16

            'Scarica la Tabella di Configurazione
            Me.ConsoleMessage(MLString.ml_string(1420, "Download Configuration Table..."), False, Me.lblStatus)
            If Not Me.m_oDeviceJUST868.ReadConfiguration(stDeviceDescriptor, wNumFailure, wTotalNumFailure, wNumMeasuresOfConsumption, au8Buffer, retStatus) Then
                Me.ConsoleMessage(MLString.ml_string(1421, "Download Configuration Table...Failed"), Not Me.m_boHideInternalMessages, Me.lblStatus)
                Return False
            End If

            Me.ConsoleMessage(MLString.ml_string(1422, "Download Configuration Table...OK!"), False, Me.lblStatus)
            ' The metadata and raw bytes are stored before decoding, so they are kept even when
            ' decoding fails.
            stJUST868InfoRead.stConfiguration.downloadDate = GetCurrentDate()
            stJUST868InfoRead.stConfiguration.boPreset = True
            stJUST868InfoRead.stConfiguration.au8Buffer = au8Buffer
            ' Decodes the buffer just stored, reading it through the shared record, and fills
            ' stConfig. A decode failure is only reported and does not end the run.
            If Not Me.m_oDeviceJUST868.ConvertByteArray_TO_CONFIGTABLE(Me.m_stDeviceInfoRead.stDeviceDescriptor, Me.m_stDeviceInfoRead.stConfiguration.au8Buffer, Me.m_stDeviceInfoRead.stConfiguration.stConfig) Then
                Me.ConsoleMessage(MLString.ml_string(1423, "Configurazione del dispositivo non disponibile!"), False, Me.lblStatus)
            End If
        Catch ex_config As Exception
        End Try

        ' Base of four steps for the bar. Backup mode adds one step for each measure block before
        ' uploading.
        Me.pgbDownloadStatus.Enabled = True
        Me.lblDownloadStatus.Visible = True
        Me.pgbDownloadStatus.Visible = True
        Me.pgbDownloadStatus.Minimum = 0
        Me.pgbDownloadStatus.Maximum = 4
        Me.pgbDownloadStatus.Value = 0


        df = MLString.ml_string(1346, "Leggi lo stato del Dispositivo...")
        Me.ConsoleMessage(df, False, Me.lblStatus)
        ' The device status goes into stStatus with its raw buffer and download time. A failure
        ' here ends the run.
        boStatus = Me.m_oDeviceJUST868.TC_5_1_GetStatus(CInt(255), CInt(255), DevicestatusJUST868, au8Buffer, retStatus, False, 0)
        If Not boStatus Then
            Me.ConsoleMessage(MLString.ml_string(1345, "Leggi lo stato del Dispositivo...ERRORE!"), Not Me.m_boHideInternalMessages, Me.lblStatus)
            Me.m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_STATO_DISPOSITIVO_FALLITA
            Return False
            'Esco dalla procedura
        Else
            Me.ConsoleMessage(MLString.ml_string(1347, "Leggi lo stato del Dispositivo...OK!"), False, Me.lblStatus)
            stJUST868InfoRead.stStatus.boPreset = True
            stJUST868InfoRead.stStatus.downloadDate = GetCurrentDate()
            stJUST868InfoRead.stStatus.au8Buffer = au8Buffer
            stJUST868InfoRead.stStatus.stStatusJUST868 = DevicestatusJUST868

            df = MLString.ml_string(1414, "Leggi Stato delle Misure del Dispositivo...")
            Me.ConsoleMessage(df, False, Me.lblStatus)
            Dim stStatusRegister As New CDeviceJUST868.t_JUST868_TM50_MeasureStatus
            ' au8Buffer is reused: after this call it holds the metering status bytes, which are
            ' stored beside the decoded registers.
            If Not Me.m_oDeviceJUST868.TC_5_0_GetMeteringStatus(stStatusRegister, au8Buffer, retStatus, retData, True, 0) Then
                Me.ConsoleMessage(MLString.ml_string(1415, "Leggi Stato delle Misure del Dispositivo...ERRORE!"), Not Me.m_boHideInternalMessages, Me.lblStatus)
                boStatus = False
                m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_STATO_DISPOSITIVO_FALLITA
                Return False
            Else
                Me.ConsoleMessage(MLString.ml_string(1416, "Leggi Stato delle Misure del Dispositivo...OK!"), False, Me.lblStatus)
                stJUST868InfoRead.stMeteringStatus.boPreset = True
                stJUST868InfoRead.stMeteringStatus.downloadDate = GetCurrentDate()
                stJUST868InfoRead.stMeteringStatus.au8Buffer = au8Buffer
                stJUST868InfoRead.stMeteringStatus.stRegisters = stStatusRegister
                If Not Me.m_BackupMeasuresMode Then
                    ' Outside backup mode, the failure table is erased only when chkClearFailure
                    ' is checked. Otherwise the run goes straight to the final reset.
                    If chkClearFailure.Checked Then
                        Me.ConsoleMessage(MLString.ml_string(1550, "Cancella Tabella Anomalie..."), False, Me.lblStatus)
                        If Not Me.m_oDeviceJUST868.TC_1_9_EraseConfigTable(CInt(CSeCommons.CDevice.E_PRODUCT_CONFIGURATION_ID.CfgInfo_FailureList), CType(99, CSeCommons.CTMTC.e_TMTC_ERRORCODES), 65535) Then
                            Me.ConsoleMessage(MLString.ml_string(1551, "Cancella Tabella Anomalie...ERRORE"), False, Me.lblStatus)
                            m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.ERASE_EVENTLOG_FAILURE
                            boStatus = False
                            Return False
                        End If
                        Me.ConsoleMessage(MLString.ml_string(1552, "Cancella Tabella Anomalie...OK"), False, Me.lblStatus)
                    End If
                Else
                    ' Backup mode always erases the device's measure table before writing the grid
                    ' contents back. It records the same cause code as a failed failure-table
                    ' erase.
                    If Not Me.m_oDeviceJUST868.TC_1_9_EraseConfigTable(CInt(CSeCommons.CDevice.E_PRODUCT_CONFIGURATION_ID.CfgInfo_MeasureList), CType(99, CSeCommons.CTMTC.e_TMTC_ERRORCODES), 65535) Then
                        Me.ConsoleMessage("Cancella Tabella Measurea...ERRORE", False, Me.lblStatus)
                        m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.ERASE_EVENTLOG_FAILURE
                        boStatus = False
                        Return False
                    End If
                    Me.ConsoleMessage("Cancella Tabella Measures...OK", False, Me.lblStatus)
                    Me.ConsoleMessage("Write measures on device", False, Me.lblStatus)

                    ' Replaces stMisure with the lists read back from the two grids, so the upload
                    ' matches what the grids show, including any edits.
                    Dim fl As Boolean = FillGridDataInMeasures(stJUST868InfoRead.stMisure)
                    If Not fl Then
                        boStatus = False
                        Return boStatus
                    End If

                    Dim i As Integer = 0

                    Dim vYear As Integer
                    Dim vMounth As Integer
                    Dim vDay As Integer
                    Dim vData As DateTime
                    Dim ldIndex As Integer

                    Dim clsDataPeriodI As CDeviceJUST868.CTc_5_5_Daily = Nothing
                    Dim lstDailyMeasExt As New List(Of CDeviceJUST868.CTc_5_5_Daily)
                    Dim ldBaseDay As Integer = 0


                    ' Daily measures are packed by calendar month into two blocks: days 1 to 16 go
                    ' in slots 0 to 15, and days 17 to 31 in slots 0 to 14. Each slot holds that
                    ' day's measure, or &HFFFF when there is none. The month comes from entry i,
                    ' and i advances once for each day that has a measure. For example, measures
                    ' on days 3 and 20 fill slot 2 of the first block and slot 3 of the second.
                    Do While i < Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned.Count
                        vYear = Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned(i).daValue.Year
                        vMounth = Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned(i).daValue.Month

                        'Prepara la lista per il caricamento delle misure giornaliere
                        For vDay = 1 To 31
                            '+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+
                            '+ Gestisce il metodo per la determinazione dell'intorno per la misura giornaliera
                            '+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+
                            If vDay = 1 Then
                                ' A block is created when day 1 or day 17 is reached, with that
                                ' day as its RefDate. ldBaseDay then turns the day into a slot
                                ' index.
                                ldBaseDay = 1
                                clsDataPeriodI = New CDeviceJUST868.CTc_5_5_Daily
                                vData = New DateTime(vYear, vMounth, 1)
                                clsDataPeriodI.RefDate = vData
                            ElseIf vDay = 17 Then
                                ldBaseDay = 17
                                clsDataPeriodI = New CDeviceJUST868.CTc_5_5_Daily
                                vData = New DateTime(vYear, vMounth, 17)
                                clsDataPeriodI.RefDate = vData

                            End If

                            ' The found value is the measure itself, despite the name ldIndex.
                            ' Days 29 to 31 of a 28-day month cannot be built as dates, so they
                            ' are not found and get &HFFFF.
                            If getMeasureWhereDate(vYear, _
                                                    vMounth, _
                                                    vDay, _
                                                    Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned, _
                                                    ldIndex) Then

                                clsDataPeriodI.ListOfMeasure(vDay - ldBaseDay) = ldIndex
                                i = i + 1
                            Else
                                clsDataPeriodI.ListOfMeasure(vDay - ldBaseDay) = &HFFFF
                            End If

                            ' Blocks are added after day 16 and after day 31, so each month
                            ' visited adds exactly two blocks.
                            If vDay = 16 Or vDay = 31 Then
                                lstDailyMeasExt.Add(clsDataPeriodI)
                            End If
                        Next
                    Loop

                    '+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+
                    '+ Insert Montly Measures On Dispositivo
                    '+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+
                    i = 0
                    ' Monthly and end-of-period entries are packed in list order, seven per block
                    ' (cnt_montly 0 to 6). Each slot carries a date, an origin type and a value.
                    ' For example, ten entries give one full block of seven and a trailing block
                    ' holding three.
                    Dim lstDailyMontlyExt As New List(Of CDeviceJUST868.CTc_5_5_Montly)
                    Dim clsDataPeriodI_montly As CDeviceJUST868.CTc_5_5_Montly = Nothing
                    Dim cnt_montly As Integer = 0

                    Do While i < Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Count
                        If IsNothing(clsDataPeriodI_montly) Then clsDataPeriodI_montly = New CDeviceJUST868.CTc_5_5_Montly

                        clsDataPeriodI_montly.RefDate(cnt_montly) = Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned(i).daValue
                        clsDataPeriodI_montly.Type(cnt_montly) = Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned(i).Origin
                        clsDataPeriodI_montly.Value(cnt_montly) = Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned(i).Measure


                        If cnt_montly = 6 Then
                            lstDailyMontlyExt.Add(clsDataPeriodI_montly)
                            clsDataPeriodI_montly = Nothing
                            cnt_montly = 0
                        Else
                            cnt_montly = cnt_montly + 1
                        End If
                        i = i + 1
                    Loop
                    ' the last block, partly filled (its unused slots stay 0xFFFF)
                    If Not IsNothing(clsDataPeriodI_montly) Then lstDailyMontlyExt.Add(clsDataPeriodI_montly)

                    ' Each block upload is one more step on the bar. For example, two months of
                    ' daily data (four blocks) and ten monthly entries (two blocks) add six steps
                    ' to the base of 4, giving a maximum of 10.
                    Me.pgbDownloadStatus.Maximum = Me.pgbDownloadStatus.Maximum + lstDailyMeasExt.Count + lstDailyMontlyExt.Count
                    ' Daily blocks are sent from the last built to the first, so when the list is
                    ' ordered newest first, the oldest month reaches the device first.
                    For zarg = lstDailyMeasExt.Count - 1 To 0 Step -1
                        If Not Me.m_oDeviceJUST868.TC_5_5_UploadConsumption(CDeviceJUST868.e_TC_5_5_Type.DAILY, _
                                                                            lstDailyMeasExt(zarg), _
                                                                            Nothing, _
                                                                            tcStatus) Then

                            Me.ConsoleMessage("Write measures on device...ERROR" & vbCrLf & tcStatus.ToString, False, Me.lblStatus)
                            m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.WRITE_MEASURES_FAILURE


                            boStatus = False
                            Return False
                        Else
                            Me.ConsoleMessage("Write measures on device...OK", False, Me.lblStatus)
                        End If

                    Next

                    'restituisce la tabella in ordine sequenziale
                    '17/1/2014
                    For zarg = lstDailyMontlyExt.Count - 1 To 0 Step -1
                        ' A failed monthly block ends the run with WRITE_MEASURES_FAILURE, and the
                        ' remaining blocks are not sent.
                        If Not Me.m_oDeviceJUST868.TC_5_5_UploadConsumption(CDeviceJUST868.e_TC_5_5_Type.MONTLY, _
                                                                            Nothing, _
                                                                            lstDailyMontlyExt(zarg), _
                                                                            tcStatus) Then

                            Me.ConsoleMessage("Write measures on device...ERROR" & vbCrLf & tcStatus.ToString, False, Me.lblStatus)
                            m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.WRITE_MEASURES_FAILURE
                            boStatus = False
                            Return False
                        End If
                        Me.ConsoleMessage("Write measures on device...OK", False, Me.lblStatus)
                    Next
                End If

                Me.ConsoleMessage(MLString.ml_string(1360, "Esegui reset Finale..."), False, Me.lblStatus)

                ' The final reset runs in both modes and is the only step that marks the read
                ' good. If it fails, the function reaches its end without a Return and yields
                ' False, the Boolean default.
                If Not Me.m_oDeviceJUST868.TC_1_6_ResetDevice(PollingTimestamp, CType(99, CSeCommons.CTMTC.e_TMTC_ERRORCODES), False) Then
                    Me.ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), Not Me.m_boHideInternalMessages, Me.lblStatus)
                    m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.IMPOSSIBILE_ESEGUIRE_RESET
                    boStatus = False
                Else
                    Me.ConsoleMessage(MLString.ml_string(1358, "Esegui reset Finale...OK!"), False, Me.lblStatus)
                    ' Sets the label to 100 % whatever count the progress events reached.
                    Me.lblDownloadStatus.Text = "100 %"
                    Me.pgbDownloadStatus.Enabled = False
                    Me.lblShowStatus.Visible = True

                    Me.prbWaitAssociation.Visible = False
                    Me.prbWaitAssociation.Enabled = False
                    Me.m_stDeviceInfoRead.boReadWasOk = True
                    ' The success message box is suppressed when CloseAfterAction is set, so an
                    ' automatic run can close without waiting for the operator.
                    Me.ConsoleMessage(MLString.ml_string(1396, "Lettura Completata con successo"), Not Me.CloseAfterAction, Me.lblStatus)

                    Return boStatus
                End If
            End If
        End If


    End Function
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Carica i valori di misura letti sul dispositivo e caricati sulla Datagrid 
    ''' nella tabella delle misure sulla struttura stJUST868Measures
    ''' Prima effettua verifiche sulla appartenenza al mese, qualora non sia determinabil
    ''' riferimento al campo origine 
    ''' - Origine contiene TC_5_5_Type.MONTHLY scrive nel registro delle misure mensili
    ''' - Origine contiene TC_5_5_Type.PERIOD_END scrive nel registro delle misure allineate
    '''   al periodo, le misure allineate  possono sovrapporsi con le misure mensili.
    ''' </summary>
    ''' <param name="stJUST868Measures"></param>
    ''' --------------------------------------------------------------------------------
    Private Function FillGridDataInMeasures(ByRef stJUST868Measures As CDeviceJUST868.t_JUST868_Measures) As Boolean
        ' Builds a new measures record holding only the two lists and assigns it over the caller's
        ' record, so the rest of stMisure takes the new record's defaults. A monthly row with an
        ' empty date cell is skipped. A conversion error in any cell returns False and leaves the
        ' caller's record unchanged, because the assignment happens last.
        Dim i As Integer

        Try

            Dim stJUST868Measure_inout As New CDeviceJUST868.t_JUST868_Measures
            stJUST868Measure_inout = New CDeviceJUST868.t_JUST868_Measures
            stJUST868Measure_inout.ListOfDailyMeasuresNotReAligned = New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
            stJUST868Measure_inout.ListOfMontlyMeasuresNotReAligned = New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)

            stJUST868Measure_inout.ListOfDailyMeasuresNotReAligned.Clear()
            stJUST868Measure_inout.ListOfMontlyMeasuresNotReAligned.Clear()

            Dim stDatasource As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
            For i = 0 To Me.dtgMeasuresD.RowCount - 1
                stDatasource = New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
                stDatasource.daValue = Me.dtgMeasuresD.Rows(i).Cells(0).Value
                stDatasource.Measure = Me.dtgMeasuresD.Rows(i).Cells(1).Value
                stJUST868Measure_inout.ListOfDailyMeasuresNotReAligned.Add(stDatasource)
            Next

            For i = 0 To Me.dtgMeasuresM.RowCount - 1
                If IsNothing(Me.dtgMeasuresM.Rows(i).Cells(0).Value) Then
                Else
                    stDatasource = New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
                    stDatasource.daValue = Me.dtgMeasuresM.Rows(i).Cells(0).Value
                    stDatasource.Measure = Me.dtgMeasuresM.Rows(i).Cells(1).Value
                    ' An Origin of M maps to monthly and anything else to end of period. These are
                    ' the E and M values that DEVICE_Read_OpenFile writes, so a loaded or
                    ' generated table round-trips.
                    stDatasource.Origin = IIf(Me.dtgMeasuresM.Rows(i).Cells(2).Value.ToString = "M", CDeviceJUST868.e_MEASURE_ORIGIN.MONTHLY_CALENDAR, CDeviceJUST868.e_MEASURE_ORIGIN.END_PERIOD_CALENDAR)
                    stJUST868Measure_inout.ListOfMontlyMeasuresNotReAligned.Add(stDatasource)
                End If
            Next
            stJUST868Measures = stJUST868Measure_inout
            Return True

        Catch ex As Exception
            Return False
        End Try

        Exit Function
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <param name="iYear"></param>
    ''' <param name="iMounth"></param>
    ''' <param name="iDay"></param>
    ''' <param name="vListOf"></param>
    ''' <param name="iMeasure">
    ''' iMeasure vale &amp;HFFFF qualora la misura non sia trovata
    ''' </param>
    ''' --------------------------------------------------------------------------------
    Private Function getMeasureWhereDate(ByVal iYear As Integer, ByVal iMounth As Integer, ByVal iDay As Integer, ByRef vListOf As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY), ByRef iMeasure As Integer) As Boolean
        ' Linear search for the first entry on the given day, comparing whole days so the time of
        ' day is ignored. An impossible date, such as day 31 of a 30-day month, makes New Date
        ' throw. The Catch then returns False with iMeasure as the caller passed it, and
        ' RunProcedure writes &HFFFF itself.
        Try
            Dim i As Integer
            Dim objData As Date
            Dim boFindCalendar As Boolean = False

            objData = New Date(iYear, iMounth, iDay)

            iMeasure = &HFFFF
            For i = 0 To vListOf.Count - 1
                If DateDiff(DateInterval.Day, vListOf(i).daValue.Date, objData) = 0 Then
                    iMeasure = vListOf(i).Measure
                    boFindCalendar = True
                    Exit For
                End If
            Next
            getMeasureWhereDate = boFindCalendar
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serializes the whole read record with BinaryFormatter into DefaultDataFolder, replacing any
    ''' file of the same name. The name is DEVICE_READ_, then the model, _SN and the trimmed serial,
    ''' an underscore, the yyMMddHHmmss time and .gClr. Returns False without writing when the read
    ''' is not marked good, and also on any exception, which is logged.
    ''' </summary>
    Private Function SaveToFile(ByVal stDeviceInstallInfo As CDeviceJUST868.t_JUST868_INFO_READ) As Boolean
        Try
            Dim filename As String
            Dim extension As String = FILE_EXTENSION

            If Not stDeviceInstallInfo.boReadWasOk Then
                Me.ConsoleMessage(MLString.ml_string(1394, "Impossibile salvare il file, perchè la lettura non è andata a buon fine"), False, Nothing)
                Return False
            End If


            filename = "DEVICE_READ_"

            filename = filename & CSeCommons.CDevice.GetModelNameFromDTF(stDeviceInstallInfo.stDeviceDescriptor.DeviceFamily, stDeviceInstallInfo.stDeviceDescriptor.DeviceType, stDeviceInstallInfo.stDeviceDescriptor.DeviceModel, CSeCommons.CDevice.brand.UNDEF)
            filename = filename & "_SN" & Trim(stDeviceInstallInfo.stDeviceDescriptor.SerialNumber) & "_"

            ' The time comes from GetCurrentDate at one-second resolution, so two saves in the
            ' same second produce the same name, and the second replaces the first.
            filename = filename & Format(GetCurrentDate, "yyMMddHHmmss")
            filename = filename & "." & extension
            Me.ConsoleMessage("Filename: " & filename, False, Nothing)

            filename = IO.Path.Combine(DefaultDataFolder, filename)
            If IO.File.Exists(filename) Then IO.File.Delete(filename)
            Using fileS As System.IO.FileStream = System.IO.File.Open(filename, IO.FileMode.OpenOrCreate)
                Dim binary As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                binary.Serialize(fileS, stDeviceInstallInfo)
            End Using

            ' The optional copy uses the given path plus .gClr, not the generated name, and that
            ' path is not combined with DefaultDataFolder.
            If Not Trim(Me.OptionalFilename) = "" Then
                Dim localFilename As New IO.FileInfo(Me.OptionalFilename)
                filename = Me.OptionalFilename & "." & "gClr"
                If IO.File.Exists(filename) Then IO.File.Delete(filename)
                Using fileS As System.IO.FileStream = System.IO.File.Open(filename, IO.FileMode.OpenOrCreate)
                    Dim binaryM As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    binaryM.Serialize(fileS, stDeviceInstallInfo)
                End Using
            End If
            Return True
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes the trace window, detaches the receive handler, closes an open link and drops the
    ''' interface. No result is assigned, so it returns False.
    ''' </summary>
    Private Function CloseConnection() As Boolean
        g_CTraceLog.CloseFormTraceLog(Me)
        If Not IsNothing(Me.m_CInterface) Then
            RemoveHandler Me.m_CInterface.onRxDataPacket, AddressOf Me.onRxDataPacketFunction_Marshal
            If Me.m_CInterface.IsConnetted Then
                Me.m_CInterface.CloseConnection()
            End If
        End If
        Me.m_CInterface = Nothing

    End Function

    Private Sub tsbuttRefreshConnections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbuttRefreshConnections.Click
        CSeCommons.CInterfaces.RefreshConnectionsPannel(Me.m_boForceInterface, m_ForcedInterface, CSeCommons.CInterfaces.t_INTERFACE_PORT.COMM_RADIO, m_ComList, Me.cboInterfaceList, Me.m_InterfaceDefaultPort, False, False)
    End Sub

    ''' <summary>
    ''' Loads a saved read into m_stDeviceInfoRead. With boOpenPannel it updates the panel and shows
    ''' this form modally, returning True once the dialog closes, whatever the load result. Without
    ''' it, a failed load shows a message, and a successful one sets m_boReadStatus so GetStatus
    ''' reports True.
    ''' </summary>
    Public Function OpenFile(ByVal filename As String, Optional ByVal boOpenPannel As Boolean = False) As Boolean

        If boOpenPannel Then
            GIUSTO_OpenFileRead(filename, m_stDeviceInfoRead)
            UpdatePannelFromStruct(filename)
            System.Windows.Forms.Application.DoEvents()
            Me.ShowDialog()
            OpenFile = True
        Else
            If Not GIUSTO_OpenFileRead(filename, m_stDeviceInfoRead) Then
                MessageBox.Show(MLString.ml_string(1053, "Impossibile caricare il file"), Me.m_ApplicationName)
                OpenFile = False
            Else
                Me.m_boReadStatus = True
                OpenFile = True
            End If
        End If


    End Function
    Private Sub ShowCurrentLogFile(ByVal filename As String)
        ' The viewer opens the session log m_CurrentLogFile together with the current descriptor.
        Dim f As New frmShowLogFile(Me.m_CInterface, Me)
        f.SourceFilename = m_CurrentLogFile
        f.DeviceDescriptor = Me.m_stDeviceInfoRead.stDeviceDescriptor
        f.ShowDialog()
        Exit Sub
    End Sub

    Private Sub tmrWaitAssociation_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrWaitAssociation.Tick

        ' Each one-second tick takes 1000 ms off the countdown: 60000 becomes 59000, and the label
        ' reads 59 with the localized suffix.
        m_AssociationDuration -= 1000

        lblAssociationSecondsLeft.Text = (m_AssociationDuration / 1000).ToString & MLString.ml_string(1023, " Secs Left")


    End Sub


    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbShowLog.Click
        g_CTraceLog.OpenFormTraceLog(Me)
    End Sub
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' SET_7A_TC_ACS_TC_WAKEUP
    ''' GET_7A_TC_WAKEUP_CONFIRM
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Private Function ExecuteWakeUpDevice() As Boolean
        ' Default used when waking by serial number; only node-id wake-up parses the text box. The
        ' network value and the channel are always parsed, and any parse error stops with a
        ' message. A failed wake-up is logged as serial number not found.
        Dim NodeIDInt As UInt16 = 65535
        Dim Pan As UInt16
        Dim channel As Byte

        ' AndAlso skips parsing when serial-number wake-up is chosen, so the node-id box may hold
        ' any text in that case.
        If (Me.rdbWORuseNodeID.Checked AndAlso Not SEUTILS.CUtils.ConvertString2Uint16(Me.txtWORNodeID.Text, NodeIDInt)) Then
            MessageBox.Show(MLString.ml_string(1389, "NID di risveglio non valido"))
            Return False
        End If

        Me.m_u16WorDeviceNodeID = NodeIDInt
        If (Not SEUTILS.CUtils.ConvertString2NodeId(Me.txtWORPanID.Text, Pan)) Then
            MessageBox.Show(MLString.ml_string(1210, "Invalid PanID Value"), Me.m_ApplicationName)

            Return False
        End If

        If (Not SEUTILS.CUtils.ConvertStringToByteValue(Me.txtWORCH.Text, channel)) Then
            MessageBox.Show(MLString.ml_string(1211, "Invalid Channel Value"), Me.m_ApplicationName)
            Return False
        End If

        If Not Me.m_CInterface.Execute_WakeUpFromSerialNumber(Me.AllowWakeupOnSerialNumber, _
                                                              Me.txtWORSerialNumber.Text, _
                                                              Me.m_u16WorDeviceNodeID, _
                                                              False, _
                                                              False, _
                                                              Me.txtWORPassword.Text, _
                                                              False, _
                                                              False, _
                                                              Pan, _
                                                              channel, _
                                                              8, _
                                                              8, _
                                                              Me.lblStatus, _
                                                              0) Then

            Me.ConsoleMessage(MLString.ml_string(1430, "Accedi a Dispositivo....SN non trovato"), False, Me.lblStatus)
            Return False
        End If
        Return True

    End Function

    Private Sub robUseAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles robUseAssociation.Click
        ' Association needs no wake-up fields, so their group is hidden; choosing radio wake-up
        ' shows it again.
        If Me.robUseAssociation.Checked Then
            Me.grpRadioWakeupDeviceInfo.Visible = False
        End If
    End Sub

    Private Sub robUseRadioWakeUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles robUseRadioWakeUp.Click
        If Me.robUseRadioWakeUp.Checked Then
            Me.grpRadioWakeupDeviceInfo.Visible = True
        End If
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Utilizzato per settare i parametri di rete sul dispositivo in 
    ''' modo tale che lo strumento possa effettuare le rpoprie interrogazioni
    ''' Imposta i seguenti parametri se validi 
    ''' 
    ''' txtWORPanID 
    ''' Viene forzato il valore in esadecimale
    '''  
    ''' txtWORCH
    ''' Viene forzato in valore di canale 
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Private Function WriteNetworkInfo() As Boolean
        ' Parses the network value and channel from the wake-up boxes, picks a random local
        ' address from 4096 to 4351, and sends all three to the interface. On success the boxes
        ' are rewritten from the interface's current values: the network value in two hex digits
        ' and the channel in decimal. An interface error shows a message but still returns True;
        ' only parse errors return False.
        Dim boStatus As Boolean = True
        Dim Pan As UInt16
        Dim channel As Byte
        Dim strMsgSponsor As String = Me.m_ApplicationName

        If (Not SEUTILS.CUtils.ConvertString2NodeId(Me.txtWORPanID.Text, Pan)) Then
            System.Windows.Forms.MessageBox.Show(MLString.ml_string(1210, "Invalid PanID Value"), strMsgSponsor)
            Return False
        End If

        If (Not SEUTILS.CUtils.ConvertStringToByteValue(Me.txtWORCH.Text, channel)) Then
            System.Windows.Forms.MessageBox.Show(MLString.ml_string(703, "Invalid Channel Value"), strMsgSponsor)
            Return False
        End If

        Dim rnd As System.Random = New Random()
        Me.m_u16WSL868_MyAddr = Convert.ToUInt16(rnd.Next(4096, 4352))

        If (Me.m_CInterface.SET_NetworkInfo(Pan, channel, Me.m_u16WSL868_MyAddr, 4000)) Then

            Me.txtWORPanID.Text = "0x" & Me.m_CInterface.CurrentPanID.ToString("X2")
            Me.txtWORCH.Text = Me.m_CInterface.CurrentChannel.ToString()
        Else
            Dim strDescr As String
            strDescr = MLString.ml_string(1433, "Errore Interno nella configurazione della WSL868")
            System.Windows.Forms.MessageBox.Show(strDescr, Me.m_ApplicationName)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Fills the two measure lists of m_stDeviceInfoRead, either from a saved read picked in a file
    ''' dialog or, when boIncremental is True, from generated values. Both lists are then turned
    ''' into DataTables for the grids: short-date strings, values, and for monthly rows an origin of
    ''' E or M. Any exception is logged and the method returns False.
    ''' </summary>
    Private Function DEVICE_Read_OpenFile(ByRef dtDay As DataTable, ByRef dtMonth As DataTable, Optional ByVal boIncremental As Boolean = False) As Boolean
        Dim filename As String = ""
        Dim managerName As String = MLString.ml_string(1434, "Apri File Lettura JUST868")
        Dim lcUtils As New SEUTILS.CUtils
        Dim defaultExtension As String = "gRd"

        Try
            Select Case boIncremental
                Case False

                    filename = ""
                    ' The file mode reads files with the gRd extension, not the gClr files this
                    ' form writes.
                    Me.OpenFileDialog1.DefaultExt = "*." & defaultExtension
                    Me.OpenFileDialog1.Filter = "File Lettura GIUSTO (*." & defaultExtension & ")|*." & defaultExtension & "|" & "All files (*.*)|*.*"

                    Me.OpenFileDialog1.Multiselect = False
                    Me.OpenFileDialog1.FileName = ""

                    If Me.OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        Return False
                    End If

                    filename = Me.OpenFileDialog1.FileName
                    Dim objFile As New IO.FileInfo(filename)

                    ' The chosen name is checked for existence before loading, and a missing file
                    ' shows the invalid-name message.
                    If IsNothing(filename) Then
                        System.Windows.Forms.MessageBox.Show(MLString.ml_string(1265, "Nome file invalido"), managerName)
                        Return False
                    Else
                        If objFile.Exists Then

                        Else
                            System.Windows.Forms.MessageBox.Show(MLString.ml_string(1265, "Nome file invalido"), managerName)
                            Return False
                        End If

                    End If

                    If Not GIUSTO_OpenFileRead(filename, m_stDeviceInfoRead) Then
                        MessageBox.Show(MLString.ml_string(1053, "Impossibile caricare il file"), Me.m_ApplicationName)
                        Return False
                    End If
                    UpdatePannelFromStruct(filename)
                    System.Windows.Forms.Application.DoEvents()


                Case True
                    ' Incremental mode discards the current record and starts from an empty one
                    ' with two empty lists, so the descriptor and configuration are reset as well.
                    Me.m_stDeviceInfoRead = New CDeviceJUST868.t_JUST868_INFO_READ
                    Me.m_stDeviceInfoRead.stMisure = New CDeviceJUST868.t_JUST868_Measures

                    Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned = New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
                    Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned = New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)

                    Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned.Clear()
                    Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Clear()


                    Dim cntD As Integer = 0
                    ' Generates 541 daily entries (cntD 0 to 540), newest first, from the day
                    ' after dtpkrFrom back to 539 days before it. Each value is the entry's day of
                    ' the year, so a From date on day 100 of a year gives 101, 100, 99 and so on.
                    Do
                        Dim oReadO As New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
                        oReadO.daValue = DateAdd(DateInterval.Day, (-cntD) + 1, Me.dtpkrFrom.Value.Date)
                        oReadO.Measure = oReadO.daValue.DayOfYear

                        Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned.Add(oReadO)

                        cntD += 1
                    Loop While cntD <= 540

                    ' oDataRif starts at the last day of the month before dtpkrFrom. objMeseE is
                    ' the same day number one month earlier, clipped to that month's length.
                    Dim oDataRif As Date
                    oDataRif = CType(Me.dtpkrFrom.Value.ToShortDateString, Date)
                    oDataRif = New Date(oDataRif.Year, oDataRif.Month, 1)
                    oDataRif = DateAdd(DateInterval.Day, -1, oDataRif)

                    Dim objMeseE As Date
                    objMeseE = DateAdd(DateInterval.Month, -1, oDataRif)


                    ' Generates 56 month-end entries (cntM 0 to 55), stepping back a month each
                    ' time by going to the first of the current month and subtracting a day. An
                    ' end-of-period entry follows when the dtpkrEop month and day, placed in
                    ' oDataRif's year, fall after objMeseE and before oDataRif. For example, day
                    ' 15 of month 6 is added when oDataRif is day 30 of month 6, since it lies
                    ' after day 30 of month 5.
                    Dim cntM As Integer = 0
                    Do
                        Dim oReadO As New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY

                        If cntM > 0 Then
                            If oDataRif.Month <> 1 Then
                                oDataRif = New Date(oDataRif.Year, oDataRif.Month, 1)
                            ElseIf oDataRif.Month = 1 Then
                                oDataRif = New Date(oDataRif.Year, 1, 1)
                            End If

                            oDataRif = DateAdd(DateInterval.Day, -1, oDataRif)
                            objMeseE = DateAdd(DateInterval.Month, -1, oDataRif)
                        End If
                        ' A month and day that do not exist in oDataRif's year, such as day 29 of
                        ' month 2 in a non-leap year, throw here and end the method through the
                        ' Catch.
                        Dim objE As Date = New Date(oDataRif.Year, Me.dtpkrEop.Value.Month, Me.dtpkrEop.Value.Day)

                        oReadO.daValue = oDataRif
                        oReadO.Measure = oReadO.daValue.DayOfYear
                        oReadO.Origin = CDeviceJUST868.e_MEASURE_ORIGIN.MONTHLY_CALENDAR
                        Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Add(oReadO)


                        If DateDiff(DateInterval.Day, objE, oDataRif) > 0 And DateDiff(DateInterval.Day, objE, objMeseE) < 0 Then
                            oReadO = New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
                            oReadO.daValue = objE
                            oReadO.Measure = oReadO.daValue.DayOfYear
                            oReadO.Origin = CDeviceJUST868.e_MEASURE_ORIGIN.END_PERIOD_CALENDAR
                            Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Add(oReadO)
                        End If
                        cntM += 1
                    Loop While cntM <= 55


            End Select

            dtDay = New DataTable
            dtDay.Columns.Add(New DataColumn)
            dtDay.Columns.Add(New DataColumn)
            Dim dr As DataRow
            Dim i As Integer
            For i = 0 To m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned.Count - 1
                dr = dtDay.NewRow
                dr(0) = m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned(i).daValue.ToShortDateString
                dr(1) = m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned(i).Measure
                dtDay.Rows.Add(dr)
            Next

            dtMonth = New DataTable
            dtMonth.Columns.Add(New DataColumn)
            dtMonth.Columns.Add(New DataColumn)
            dtMonth.Columns.Add(New DataColumn)

            For i = 0 To m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Count - 1
                dr = dtMonth.NewRow
                dr(0) = m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned(i).daValue.ToShortDateString
                dr(1) = m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned(i).Measure
                dr(2) = IIf(m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned(i).Origin = CDeviceJUST868.e_MEASURE_ORIGIN.END_PERIOD_CALENDAR, "E", "M")
                dtMonth.Rows.Add(dr)
            Next

            UpdatePannelFromStruct(filename)
            Return True

        Catch ex As Exception
            Me.m_filename = filename
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Deserializes a saved read through a binder given the expected record type. It then rebuilds
    ''' m_oDeviceJUST868 from the loaded descriptor and decodes the raw configuration bytes when
    ''' they are present. boReadWasOk is recomputed from the loaded status: any state other than
    ''' UNDEFINED counts as good. Returns False on any exception, including the one File.Open raises
    ''' for a missing file.
    ''' </summary>
    Private Function GIUSTO_OpenFileRead(ByVal filename As String, ByRef stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ) As Boolean

        Try
            Using fileS As System.IO.FileStream = System.IO.File.Open(filename, IO.FileMode.Open)
                Dim binary As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                binary.Binder = New CSavedStructureBinder(GetType(CDeviceJUST868.t_JUST868_INFO_READ))

                If Not IO.File.Exists(filename) Then
                    Return False
                Else
                    stDeviceInfoRead = binary.Deserialize(fileS)
                End If
            End Using
            m_oDeviceJUST868 = New CDeviceJUST868(stDeviceInfoRead.stDeviceDescriptor)
            If stDeviceInfoRead.stConfiguration.boPreset Then
                m_oDeviceJUST868.ConvertByteArray_TO_CONFIGTABLE(stDeviceInfoRead.stDeviceDescriptor, _
                                                                 stDeviceInfoRead.stConfiguration.au8Buffer, _
                                                                 stDeviceInfoRead.stConfiguration.stConfig)
            End If


            If CDeviceJUST868.DetermineCurrentDeviceState(stDeviceInfoRead.stStatus.stStatusJUST868.u8ApplicationState, _
                                                          stDeviceInfoRead.stStatus.stStatusJUST868.u16IBIT, _
                                                          stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT, _
                                                          stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.ErrorCode) <> CDeviceJUST868.e_OPERATIVE_MODES.UNDEFINED Then
                stDeviceInfoRead.boReadWasOk = True

            Else
                stDeviceInfoRead.boReadWasOk = False
            End If

            Return True
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Shows the loaded record. Any earlier File: part is cut from the title before the name, model
    ''' and serial are appended, so repeated loads do not stack. It also fills the device labels and
    ''' the wake-up boxes in hex. The status link is enabled when a status was stored, and the
    ''' failure icon when failures were present.
    ''' </summary>
    Private Function UpdatePannelFromStruct(ByVal filename As String) As Boolean
        Try
            Dim filenameDsr = filename & " - " & CSeCommons.CDevice.GetModelNameFromDTF(Me.m_stDeviceInfoRead.stDeviceDescriptor.DeviceFamily, Me.m_stDeviceInfoRead.stDeviceDescriptor.DeviceType, Me.m_stDeviceInfoRead.stDeviceDescriptor.DeviceModel, CSeCommons.CDevice.brand.UNDEF)
            filenameDsr = filenameDsr & " - SN " & Me.m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber
            If Me.Text.IndexOf(" File: ") >= 0 Then Me.Text = Me.Text.Substring(0, Me.Text.IndexOf(" File: "))
            Me.Text = Me.Text & " File: " & filenameDsr
            Call PopulateDevicePannel(Me.m_stDeviceInfoRead.stDeviceDescriptor)
            Me.txtWORSerialNumber.Text = Me.m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber
            Me.txtWORNodeID.Text = "0x" & Me.m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_MY.ToString("X4")
            Me.txtWORPanID.Text = "0x" & Me.m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_NA.ToString("X2")
            Me.txtWORCH.Text = "0x" & Me.m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_CH.ToString("X2")

            If Me.m_stDeviceInfoRead.stStatus.boPreset Then
                Me.lblShowStatus.Enabled = True
                Me.lblShowStatus.Visible = True
                If Me.m_stDeviceInfoRead.stFailure.boPresent Then
                    Me.pcbFailurePresent.Enabled = True
                    Me.pcbFailurePresent.Visible = True
                End If
            End If
            Me.m_filename = filename
            Return True
        Catch ex As Exception
            Me.m_filename = filename
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function

    Private Sub rdbWORuseNodeID_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWORuseNodeID.CheckedChanged
        ' The two wake-up radio buttons decide which text box is visible, node id or serial
        ' number, matching what ExecuteWakeUpDevice reads.
        If Me.rdbWORuseNodeID.Checked Then
            Me.txtWORNodeID.Visible = True
            Me.txtWORSerialNumber.Visible = False
        End If
    End Sub

    Private Sub rdbWORuseSerial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWORuseSerial.CheckedChanged
        If Me.rdbWORuseSerial.Checked Then
            Me.txtWORNodeID.Visible = False
            Me.txtWORSerialNumber.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Lets the operator force an interface type. OK with forcing on stores the chosen type; OK
    ''' with forcing off stores NONE. The value is written to the registry as a byte string, then
    ''' read back from the registry so the field matches what is stored, and the port list is
    ''' refreshed.
    ''' </summary>
    Private Sub tsbuttConnectionConfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbuttConnectionConfigure.Click
        With New CSeCommons.frmManagerConfiguration(Me.m_CInterface, Me)
            .IsForceInterface = Me.m_boForceInterface
            .ForcedInterface = Me.m_ForcedInterface
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                If .IsForceInterface Then
                    Me.m_boForceInterface = .IsForceInterface
                    Me.m_ForcedInterface = .ForcedInterface
                Else
                    Me.m_boForceInterface = False
                    Me.m_ForcedInterface = CSeCommons.CInterfaces.t_INTERFACE_PORT.NONE
                End If
                SEUTILS.CRegistry.SetValue(SEUTILS.CRegistry.ERegistry.TMTC_FORCE_INTERFACE, Convert.ToByte(Me.m_ForcedInterface).ToString)
            End If
        End With
        Me.m_ForcedInterface = CType(Val(SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.TMTC_FORCE_INTERFACE)), CSeCommons.CInterfaces.t_INTERFACE_PORT)
        CSeCommons.CInterfaces.RefreshConnectionsPannel(Me.m_boForceInterface, m_ForcedInterface, CSeCommons.CInterfaces.t_INTERFACE_PORT.COMM_RADIO, m_ComList, Me.cboInterfaceList, Me.m_InterfaceDefaultPort, False, False)
    End Sub


    ''' <summary>
    ''' Loads a saved read into the grids. A grid is rebound only when its table has rows, so an
    ''' empty or failed load leaves the earlier contents. Column order (date, value, origin) is what
    ''' FillGridDataInMeasures reads back.
    ''' </summary>
    Private Sub cmdLoadFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadFile.Click
        Dim dayt As DataTable = Nothing
        Dim montht As DataTable = Nothing
        Me.DEVICE_Read_OpenFile(dayt, montht, False)

        If Not IsNothing(dayt) Then
            If dayt.Rows.Count > 0 Then
                Me.dtgMeasuresD.DataSource = dayt
                Me.dtgMeasuresD.Columns(0).HeaderText = "Date"
                Me.dtgMeasuresD.Columns(1).HeaderText = "Value"
            End If
        End If

        If Not IsNothing(montht) Then
            If montht.Rows.Count > 0 Then
                Me.dtgMeasuresM.DataSource = montht
                Me.dtgMeasuresM.Columns(0).HeaderText = "Date"
                Me.dtgMeasuresM.Columns(1).HeaderText = "Value"
                Me.dtgMeasuresM.Columns(2).HeaderText = "Origin"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the history viewer on the current record, with no source file name.
    ''' </summary>
    Private Sub lblShowStatus_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblShowStatus.LinkClicked
        JUST868_ShowMisure(Me.m_stDeviceInfoRead, Nothing)
    End Sub

    ''' <summary>
    ''' Same binding as cmdLoadFile_Click, but the tables come from the generated sequences.
    ''' </summary>
    Private Sub cmdIncrementale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIncrementale.Click
        Dim dayt As DataTable = Nothing
        Dim montht As DataTable = Nothing
        Me.DEVICE_Read_OpenFile(dayt, montht, True)

        If Not IsNothing(dayt) Then
            If dayt.Rows.Count > 0 Then
                Me.dtgMeasuresD.DataSource = dayt
                Me.dtgMeasuresD.Columns(0).HeaderText = "Date"
                Me.dtgMeasuresD.Columns(1).HeaderText = "Value"
            End If
        End If

        If Not IsNothing(montht) Then
            If montht.Rows.Count > 0 Then
                Me.dtgMeasuresM.DataSource = montht
                Me.dtgMeasuresM.Columns(0).HeaderText = "Date"
                Me.dtgMeasuresM.Columns(1).HeaderText = "Value"
                Me.dtgMeasuresM.Columns(2).HeaderText = "Origin"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles clicks on both mode radios and keeps them exclusive. Incremental enables the
    ''' generate button and both date pickers; load enables the file button and disables the
    ''' pickers.
    ''' </summary>
    Private Sub rb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLoad.Click, rbIncremental.Click
        If Me.rbIncremental.Checked Then
            Me.rbLoad.Checked = False
            Me.rbIncremental.Checked = True

            Me.cmdLoadFile.Enabled = False
            Me.cmdIncrementale.Enabled = True

            Me.dtpkrEop.Enabled = True
            Me.dtpkrFrom.Enabled = True
        Else
            Me.rbLoad.Checked = True
            Me.rbIncremental.Checked = False

            Me.cmdLoadFile.Enabled = True
            Me.cmdIncrementale.Enabled = False


            Me.dtpkrEop.Enabled = False
            Me.dtpkrFrom.Enabled = False

        End If
    End Sub
#Region "Interfaccia Delegate per il Thread safe"
    ' ********************************************************************
    '''<summary>
    '''Interfaccia Delegata per la chiamata Thread Safe Sulla ricezione del messaggio
    '''</summary>
    ' ********************************************************************
    Private Delegate Sub onRxDataPacket_MarshalDelegate(ByVal TMTC_channel As CSeCommons.CInterfaces.t_CHANNEL, ByVal RxPacket As CSeCommons.CInterfaces.t_CommandInterfaceHandler, ByVal msg As String)

#End Region

End Class
