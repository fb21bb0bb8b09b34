Option Explicit On

Imports CSeCommons
Imports CSeCommons.CInterfaces
Imports SEUTILS
Imports CSeCommons.CDevice
Imports CSeCommons.knowledge
Imports CSeCommons.CDevice.CRecoveryMessageDefinitions
Imports ELSALIN.CDeviceJUST868
Imports System.Windows.Forms

''' <summary>
''' Each public command opens the chosen interface, sends one TC through m_100R, then closes the
''' interface. It reports a Boolean plus an E_ERROR_CODE, and outputs are written when the command
''' succeeds.
''' </summary>
Public Class C100R
    Inherits CDeviceJUST868

    Dim m_ApplicationName As String

    Public Enum T_INTERFACE_TYPE
        RS232 = 0
        WSL868 = 1
    End Enum

    Public Enum e_MEMORY_TABLE As Byte
        MEASURE = 0
        CONFIG = 1
        EVENTS = 5
        BATTERY = 6
    End Enum

    ''' <summary>
    ''' Codes 100 to 104 are raised by this class. Command failures are cast in from
    ''' CTMTC.e_TMTC_ERRORCODES and share the same numeric space.
    ''' </summary>
    Public Enum E_ERROR_CODE As UInt16
        'Questi codici di errore sono associati al software. 
        'Il codice 0x41xx è riservato per il comando caricamento FW
        OK = 0
        GENERIC_ERROR = 1
        OPEN_CONNECTION_FAILED = 100
        CLOSE_CONNECTION_FAILED = 101
        WRITE_SN_ERROR = 102
        CANNOT_CONFIGURE_RADIO_WSL = 103
        WAIT_ASYNCHRONOUS_TM_TIMEOUT = 104
    End Enum

    'Receiver per le interfacce
    Private WithEvents m_rs232 As CRS232
    Private onRxDataPacketFunction As onRxDataPacket_MarshalDelegate

    Private Delegate Sub onRxDataPacket_MarshalDelegate(ByVal TMTC_channel As t_CHANNEL, ByVal RxPacket As t_CommandInterfaceHandler, ByVal msg As String)
    ''' <summary>
    ''' Creates a fresh delegate on each call and invokes it synchronously on the calling thread.
    ''' </summary>
    Private Sub onRxDataPacketFunction_Marshal(ByVal TMTC_channel As t_CHANNEL, ByVal RxPacket As t_CommandInterfaceHandler, ByVal msg As String)
        onRxDataPacketFunction = New onRxDataPacket_MarshalDelegate(AddressOf onRXPacketHandler)
        onRxDataPacketFunction(TMTC_channel, RxPacket, msg)
    End Sub

    'Variabili per la lettura dei TM registrati
    Dim m_ListOfTMProduction As List(Of t_PRODUCTION_TEST_TM)
    '_____________________

    'Questo routine è asincrona e potrebbe essere che chiamata sulaa porta rs-232 vada in conclisione (Tx + REsponse o TimeOut) mentre è in corso
    'una pressione sul pulsante
    'in questo caso la ricezione d relativo TM avviene in modo anonimo quindi bisogna usare la porta seriale
    Private Sub onRXPacketHandler(ByVal TMTC_channel As t_CHANNEL, ByVal RxPacket As t_CommandInterfaceHandler, ByVal msg As String)
        Dim u8RecPayload() As Byte = Nothing
        Dim stTM As t_PRODUCTION_TEST_TM

        'Ricezione di una del TM altrimenti parte il timer.
        If m_WaitAsynchProfuctionTm = True Then
            'Questa routine deve essere continuamente rischedulata se non arriva un TM-50 entro  100ms la funzione va in errore
            u8RecPayload = Nothing
            'Se il TM è corretto accoda un nuovo record nella lista, altrimenti non lo accoda e segnala l'errore

            If CTMTC.TMTC_ValidateProcessTM(&H1D, RxPacket.stPackage.RFdata, u8RecPayload, True) = CTMTC.e_TMTC_ERRORCODES.TM_OK Then
                'Valido il TM
                If ConvertByteArray2ProductTestTM(stTM, u8RecPayload) = True Then m_ListOfTMProduction.Add(stTM)
            End If
        End If
    End Sub

    Public Function GetTMRxFromButtonPressed(ByVal boClearList As Boolean) As Generic.List(Of t_PRODUCTION_TEST_TM)
        ' Returns a copy taken under the lock, so the caller can enumerate it while new records
        ' arrive. With boClearList True the copy and the clear happen together, so no record is
        ' returned twice.
        SyncLock m_ListOfTMProduction
            Dim RetDaynamicListOfRecord As New List(Of t_PRODUCTION_TEST_TM)
            RetDaynamicListOfRecord.AddRange(m_ListOfTMProduction)
            If boClearList = True Then m_ListOfTMProduction.Clear()
            Return RetDaynamicListOfRecord
        End SyncLock
    End Function


    ''' <summary>
    ''' Opens the interface and collects TMs through the receive handler. It returns the fields of
    ''' the newest one, or WAIT_ASYNCHRONOUS_TM_TIMEOUT if none arrives in time.
    ''' </summary>
    Public Function GetAsynchProductionTestTmAfterReset(ByVal interfaceType As T_INTERFACE_TYPE, ByVal timeoutMilliSeconds As Integer, ByRef Trad As Double, ByRef Tamb As Double, ByRef IBIT As Integer, ByRef CBIT As Integer, ByRef Vbatt As Integer, ByRef ButtonPressed As Boolean, _
                                      ByRef TamperOpen As Boolean, ByRef Cfg1_High As Boolean, ByRef Cfg2_High As Boolean, ByRef AppStatus As Integer, ByRef ChipRevID As Integer, ByRef daDateTime As Date, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim retPollingInterval As Integer = 100
        Dim retListCount As Integer = 0

        'ricezione TM
        Dim stTM As t_PRODUCTION_TEST_TM
        ' Polling runs every retPollingInterval ms, so the timeout becomes a tick count: 2000 ms
        ' gives 20 ticks. CInt rounds half to even, so 250 ms gives 2 ticks and 350 ms gives 4.
        Dim timeoutCounterTimeoutMilliSeconds As Integer = CInt(timeoutMilliSeconds / retPollingInterval)
        Dim myStartCicleDate As Date
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        Dim stTMtemp As t_TM50_ButtonAndFlag
        ' Records from an earlier capture are dropped before the flag is raised, so only TMs that
        ' arrive during this wait can be returned.
        m_ListOfTMProduction.Clear()
        'Resetto le acquisizione dei TM ricevuti
        m_WaitAsynchProfuctionTm = True
        myStartCicleDate = Now

WAIT_TM_SLEEP:
        System.Threading.Thread.Sleep(retPollingInterval)
        ' The tick is spent before the list is checked, so N ticks allow only N-1 checks. A count
        ' of 1 or less, meaning a timeout under 150 ms, times out after the first sleep without
        ' ever looking at the list.
        timeoutCounterTimeoutMilliSeconds -= 1
        If timeoutCounterTimeoutMilliSeconds <= 0 Then
            ErrorCode = E_ERROR_CODE.WAIT_ASYNCHRONOUS_TM_TIMEOUT
            GoTo EXIT_PRD_TEST
        End If

        ' Keeps the Windows Forms message loop running during the blocking wait, so the calling
        ' form stays responsive. The wait itself runs on the caller's thread.
        Windows.Forms.Application.DoEvents()
        retListCount = GetTMRxFromButtonPressed(False).Count
        If retListCount <= 0 Then
            GoTo WAIT_TM_SLEEP
        End If

        ' Takes the newest record counted at the last check. The handler only appends, so the
        ' second snapshot can only be longer and the index stays valid, as long as nothing clears
        ' the list in between.
        stTM = GetTMRxFromButtonPressed(False).Item(retListCount - 1)

        ErrorCode = E_ERROR_CODE.OK

        'OK ho ricevuto il TM
        Trad = CDbl(stTM.u16Trad / 100)
        Tamb = CDbl(stTM.u16Tamb / 100)
        IBIT = stTM.u16IBITreg
        CBIT = stTM.u16CBITreg
        Vbatt = stTM.u16Vbatt
        ChipRevID = stTM.u16RevID

        stTMtemp = ConvertIORegisterToStruct(stTM.u8Button, True)
        TamperOpen = stTMtemp.TamperOpen
        ButtonPressed = stTMtemp.ButtonPressed
        Cfg1_High = stTMtemp.Cfg1_High
        Cfg2_High = stTMtemp.Cfg2_High

        AppStatus = stTM.u8AppGlobalStatus

EXIT_PRD_TEST:
        'Basta devo smettere di leggere il buffer del canale UART
        m_WaitAsynchProfuctionTm = False
        CloseConnetion(interfaceType, ErrorCode)

        ' Success needs ErrorCode to still be OK after CloseConnetion. A close failure overwrites
        ' it with CLOSE_CONNECTION_FAILED and turns a received TM into False. On timeout the
        ' outputs keep the values the caller passed.
        If ErrorCode = E_ERROR_CODE.OK Then Return True Else Return False

    End Function

    'Impostazione delle interfacce

    'Interfaccia seriale
    Dim m_RS232CommPort As CSeCommons.CInterfaces.t_PORT_LIST_ENTRY
    Public Property RS232Connection() As CSeCommons.CInterfaces
        Get
            Return m_rs232.connection
        End Get
        Set(ByVal value As CSeCommons.CInterfaces)
            m_rs232.connection = value
        End Set
    End Property


    'Interfaccia WSL868
    Private m_wsl868 As CSeCommons.CWSL868
    Dim m_WSL868CommPort As CSeCommons.CInterfaces.t_PORT_LIST_ENTRY

    Public Property WSL868Connection() As CSeCommons.CInterfaces
        Get
            Return m_wsl868.connection
        End Get
        Set(ByVal value As CSeCommons.CInterfaces)
            m_wsl868.connection = value
        End Set
    End Property
    'Interfaccia device
    Private m_100R As CDeviceJUST868

    ''' <summary>
    ''' Creates the serial and radio interfaces, the device the TCs go through and the list of
    ''' production TMs; TMs received on the serial interface reach onRXPacketHandler.
    ''' </summary>
    Public Sub New()
        m_rs232 = New CRS232
        m_rs232.connection = New CInterfaces(g_MODE_SUPERUSER, g_MODE_DEBUG, ELSALIN_globals.e_BRAND.TORLATRA.ToString, False)
        m_wsl868 = New CSeCommons.CWSL868
        m_wsl868.connection = New CInterfaces(g_MODE_SUPERUSER, g_MODE_DEBUG, ELSALIN_globals.e_BRAND.TORLATRA.ToString, False)
        m_100R = New CDeviceJUST868()
        m_ListOfTMProduction = New List(Of t_PRODUCTION_TEST_TM)
        AddHandler m_rs232.connection.onRxDataPacket, AddressOf onRxDataPacketFunction_Marshal
    End Sub

    ''' <summary>
    ''' Shared between the caller and the receive handler. True means button TMs are being collected
    ''' into m_ListOfTMProduction.
    ''' </summary>
    Dim m_WaitAsynchProfuctionTm As Boolean

    Public ReadOnly Property WaitTMfromButton() As Boolean
        Get
            Return m_WaitAsynchProfuctionTm
        End Get
    End Property

    ''' <summary>
    ''' Delay between transmitted bytes, applied to the RS232 interface on each open.
    ''' </summary>
    Dim m_rs232_DelayBetweenTxByte As Integer
    '---------------------------------
    'Interfaccia radio verso il device comandato
    Dim m_MyNA As Byte
    Dim m_MyCH As Byte
    Dim m_MyNID As UInt16
    Dim m_MyPowerLevel As Byte

    ''' <summary>
    ''' The device NID is the destination and next hop in GetDeviceDescriptor. The device power
    ''' level is only read back through Device_PL.
    ''' </summary>
    Dim m_DevNID As UInt16
    Dim m_DevPowerLevel As Byte

    Public Property Device_NID() As UInt16
        Get
            Return m_DevNID
        End Get
        Set(ByVal value As UInt16)
            m_DevNID = value
        End Set
    End Property

    Public Property Device_PL() As Byte
        Get
            Return m_DevPowerLevel
        End Get
        Set(ByVal value As Byte)
            m_DevPowerLevel = value
        End Set
    End Property

    Public Property WSL_NA() As Byte
        Get
            Return m_MyNA
        End Get
        Set(ByVal value As Byte)
            m_MyNA = value
        End Set
    End Property

    Public Property WSL_CH() As Byte
        Get
            Return m_MyCH
        End Get
        Set(ByVal value As Byte)
            m_MyCH = value
        End Set
    End Property

    Public Property WSL_NID() As UInt16
        Get
            Return m_MyNID
        End Get
        Set(ByVal value As UInt16)
            m_MyNID = value
        End Set
    End Property

    Public Property WSL_PL() As Byte
        Get
            Return m_MyPowerLevel
        End Get
        Set(ByVal value As Byte)
            m_MyPowerLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Any T_INTERFACE_TYPE other than RS232 takes the WSL868 path. ErrorCode is written only on
    ''' the named failures. An exception returns False and leaves ErrorCode as the caller passed it.
    ''' </summary>
    Public Function OpenConnetion(ByVal interfaceType As T_INTERFACE_TYPE, ByRef ErrorCode As E_ERROR_CODE) As Boolean
        Try
            If interfaceType = T_INTERFACE_TYPE.RS232 Then
                'Configurazione seriale per il Debug
                If m_rs232.OpenConnetion(m_RS232CommPort, True) = False Then
                    'Errore condifgurazione porta seriale
                    ErrorCode = E_ERROR_CODE.OPEN_CONNECTION_FAILED
                    Return False
                End If
                m_100R.SetCurrentInterface = m_rs232.connection
                ' The byte delay is applied on every open, after the interface is selected, so it
                ' lands on the interface the device will use.
                m_100R.SetCurrentInterface.RS232Interface.TxDelayBetweenBytes = m_rs232_DelayBetweenTxByte

            Else
                'Configurazione WSL per il tarsporto verso il device
                If m_wsl868.OpenConnetion(m_WSL868CommPort) = False Then
                    'Errore condifgurazione porta seriale
                    ErrorCode = E_ERROR_CODE.OPEN_CONNECTION_FAILED
                    Return False
                End If
                ' The device is pointed at the radio bridge first. The bridge's own network info
                ' and power level are then set from the WSL_* properties. A failure in either step
                ' closes the port just opened and returns.
                m_100R.SetCurrentInterface = m_wsl868.connection
                'Configura le info e verifica che il setup vada nella tabella della WSL
                If m_wsl868.connection.SET_NetworkInfo(WSL_NA, WSL_CH, WSL_NID, 4000) = False Then
                    ErrorCode = E_ERROR_CODE.CANNOT_CONFIGURE_RADIO_WSL
                    m_wsl868.CloseConnection()
                    Return False
                End If
                If m_wsl868.connection.WSL868Interface.WSL868_SetPowerLevel(WSL_PL, 4000) = False Then
                    ErrorCode = E_ERROR_CODE.CANNOT_CONFIGURE_RADIO_WSL
                    m_wsl868.CloseConnection()
                    Return False
                End If
            End If


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' As in OpenConnetion, ErrorCode changes only on a reported close failure. An exception
    ''' returns False with ErrorCode untouched.
    ''' </summary>
    Public Function CloseConnetion(ByVal interfaceType As T_INTERFACE_TYPE, ByRef ErrorCode As E_ERROR_CODE) As Boolean
        Try
            If interfaceType = T_INTERFACE_TYPE.RS232 Then
                If m_rs232.CloseConnection() = False Then
                    ErrorCode = E_ERROR_CODE.CLOSE_CONNECTION_FAILED
                    Return False
                End If
            Else
                If m_wsl868.CloseConnection() = False Then
                    ErrorCode = E_ERROR_CODE.CLOSE_CONNECTION_FAILED
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ResetDevice(ByVal interfaceType As T_INTERFACE_TYPE, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False
        Dim myOpDate As Date


        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False


        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES
        If m_100R.TC_1_6_ResetDevice(myOpDate, stErrCode, False) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ' The protocol error is passed through numerically, so callers can receive values that
            ' have no name in E_ERROR_CODE.
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        ' Each command opens and closes its own connection. A close failure forces False and
        ' replaces the command's ErrorCode, so a device error can be hidden behind
        ' CLOSE_CONNECTION_FAILED.
        boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
        'ATTENZIONE: il reset del device porta a valore false il parametro altrimenti (comportamento usale) non completerrebbe la procedura
        'di update dell'FW
        If boRetConnectionCloser = False Then boRet = False

        Return boRet
    End Function

    Public Function PollingTest(ByVal interfaceType As T_INTERFACE_TYPE, ByRef daDeviceTime As Date, ByRef ErrorCode As E_ERROR_CODE) As Boolean
        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES
        If m_100R.TC_1_1_PollingTest(daDeviceTime, stErrCode, False) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False

        Return boRet
    End Function

    Public Function GetDeviceDescriptor(ByVal interfaceType As T_INTERFACE_TYPE, ByRef Model As String, ByRef FWVersion As String, ByRef BoardVersion As String, ByRef FWCode As String, ByRef SerialNumber As String, ByRef daDeviceTime As Date, ByRef ErrorCode As E_ERROR_CODE) As Boolean
        Dim deviceDesc As CDevice.t_PRODUCT_DESCRIPTOR = Nothing
        Dim boRet = False

        If GetDeviceDescriptor(interfaceType, deviceDesc, daDeviceTime, ErrorCode) = True Then

            ' Outputs are written only when the descriptor was read. On failure the caller's
            ' values stay as passed.
            Model = CDevice.GetModelNameFromDTF(deviceDesc.DeviceFamily, deviceDesc.DeviceType, deviceDesc.DeviceModel, CDevice.brand.NotSet)
            ' The three parts are joined with dots: 1, 4 and 12 give "1.4.12".
            FWVersion = deviceDesc.FW_Ver.ToString + "." + deviceDesc.FW_Rev.ToString + "." + deviceDesc.FW_Pacth.ToString
            BoardVersion = deviceDesc.BoardVersion.ToString
            FWCode = deviceDesc.FirmwareCode
            SerialNumber = Trim(deviceDesc.SerialNumber)
            boRet = True
        Else
            boRet = False
        End If
        Return boRet
    End Function

    Public Function GetDeviceDescriptor(ByVal interfaceType As T_INTERFACE_TYPE, ByRef stDeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR, ByRef daDeviceTime As Date, ByRef ErrorCode As E_ERROR_CODE) As Boolean
        Dim tStamp As t_TIMESTAMP
        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Mi reindirizzo sul device e configuro l'indirizzamento in rete
        If m_100R.SetCurrentInterface.CurrentInterface = t_INTERFACE_PORT.WSL868 Then
            Dim channel As t_CHANNEL = m_100R.SetCurrentInterface.Channel
            channel.SrcNodeId = m_MyNID
            channel.DestNodeId = m_DevNID
            channel.NextHopNodeId = m_DevNID
            m_100R.SetCurrentInterface.Channel = channel
        End If

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES

        If m_100R.TC_1_3_DeviceDescriptor(stDeviceDescriptor, stErrCode, tStamp, daDeviceTime, False, 0) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If
        boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False

        Return boRet
    End Function


    Public ReadOnly Property LastRSSIValue() As Double
        Get
            Return m_100R.SetCurrentInterface.LastRSSI
        End Get
    End Property

    'Gestione ricezione pacchetti over the air e lettura del valore di RSSI/LQI
    Public Function GetDeviceReceivedLastRSSI(ByVal interfaceType As T_INTERFACE_TYPE, ByVal radioOn As Boolean, ByVal RadioNA As Byte, ByVal RadioCH As Byte, ByVal RadioNID As UInt16, ByVal RadioPL As Byte, ByRef RSSI As Double, ByRef LQI As Double, ByRef ErrorCode As E_ERROR_CODE) As Boolean
        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False
        Dim d_stTM14 As New t_PRODUCTION_TEST_TM
        Dim d_stTC14 As New t_PRODUCTION_TEST_TC

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Attivazione della radio del device al livello indicato
        d_stTC14.boForceSleep = False
        d_stTC14.boForceTMbutton = False
        d_stTC14.boLCDon = False
        d_stTC14.boWriteFactoryTable = False
        d_stTC14.SerialNumber = ""
        d_stTC14.TambOffset = CInt(0)
        d_stTC14.TradOffset = CInt(0)
        ' The LCD array always has six entries, 0 to 5, even when the display is off.
        ReDim d_stTC14.LCDchars(5)

        d_stTC14.boRadioOn = radioOn
        d_stTC14.u16RadioNID = RadioNID
        ' These are stored before the command runs, so they persist even when it fails. RadioNA
        ' and RadioCH go into the station-side fields that the next WSL868 OpenConnetion sends to
        ' the bridge. RadioPL only updates Device_PL. None of NA, CH or PL is sent in this TC.
        m_DevNID = RadioNID
        m_MyNA = RadioNA
        m_MyCH = RadioCH
        m_DevPowerLevel = RadioPL

        ' Always False here. This ends any capture left running by
        ' ForceToSendTMwhenButtonIsPressed, so button TMs stop being collected.
        m_WaitAsynchProfuctionTm = d_stTC14.boForceTMbutton

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES

        If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode, d_stTM14) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
            ' The device reports RSSI as a positive byte, so it is negated: 72 becomes -72.
            RSSI = d_stTM14.u8RadioRSSI * (-1)
            LQI = d_stTM14.u8RadioLQI
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function

    Public Function GetProductionTempAndStatusAndIO(ByVal interfaceType As T_INTERFACE_TYPE, ByRef Trad As Double, ByRef Tamb As Double, ByRef IBIT As Integer, ByRef CBIT As Integer, ByRef Vbatt As Integer, ByRef ButtonPressed As Boolean, _
                                      ByRef TamperOpen As Boolean, ByRef Cfg1_High As Boolean, ByRef Cfg2_High As Boolean, ByRef ChipRevID As Integer, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False
        Dim d_stTM14 As New t_PRODUCTION_TEST_TM
        Dim d_stTC14 As New t_PRODUCTION_TEST_TC

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Solo per leggere "TAMP" disattivo le radio
        d_stTC14.boForceSleep = False
        d_stTC14.boForceTMbutton = False
        d_stTC14.boLCDon = False
        d_stTC14.boRadioOn = False
        d_stTC14.boWriteFactoryTable = False
        d_stTC14.SerialNumber = ""
        d_stTC14.TambOffset = CInt(0)
        d_stTC14.TradOffset = CInt(0)
        ReDim d_stTC14.LCDchars(5)

        m_WaitAsynchProfuctionTm = d_stTC14.boForceTMbutton

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES

        If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode, d_stTM14) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
            Trad = CDbl(d_stTM14.u16Trad / 100)
            Tamb = CDbl(d_stTM14.u16Tamb / 100)
            IBIT = d_stTM14.u16IBITreg
            CBIT = d_stTM14.u16CBITreg
            Vbatt = d_stTM14.u16Vbatt
            ChipRevID = d_stTM14.u16RevID
            Dim stTMtemp As t_TM50_ButtonAndFlag = ConvertIORegisterToStruct(d_stTM14.u8Button, True)
            TamperOpen = stTMtemp.TamperOpen
            ButtonPressed = stTMtemp.ButtonPressed
            Cfg1_High = stTMtemp.Cfg1_High
            Cfg2_High = stTMtemp.Cfg2_High
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function

    Public Function WriteSerialNumber(ByVal interfaceType As T_INTERFACE_TYPE, ByVal Sn As String, ByRef ErrorCode As E_ERROR_CODE) As Boolean
        Dim d_stTM14 As New t_PRODUCTION_TEST_TM
        Dim d_stTC14 As New t_PRODUCTION_TEST_TC
        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES
        Dim boRet As Boolean = False

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Solo per leggere "TAMP" disattivo le radio
        d_stTC14.boForceSleep = False
        d_stTC14.boForceTMbutton = False
        d_stTC14.boLCDon = False
        d_stTC14.boRadioOn = False
        d_stTC14.boWriteFactoryTable = True
        d_stTC14.SerialNumber = Sn
        d_stTC14.TambOffset = CInt(0)
        d_stTC14.TradOffset = CInt(0)
        ReDim d_stTC14.LCDchars(5)

        m_WaitAsynchProfuctionTm = d_stTC14.boForceTMbutton

        If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode, d_stTM14) = True Then
            'Ricevuta la response devo controllare la risposta
            If d_stTM14.boWriteFactoryStatus = t_PRODUCTION_TEST_TM.IO_REQ_TO_NOT_PROGRAMMED_AREA.SUCCESSFULLY_PRODUCTION_DATA_WRITTEN Then
                'Risposta al set SN
                ErrorCode = E_ERROR_CODE.OK
                boRet = True
            Else
                'Hanno scritto su un altra area
                ErrorCode = E_ERROR_CODE.WRITE_SN_ERROR
                boRet = False
            End If
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        Dim boRetConnectionCloser As Boolean = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function


    Public Function GetProductionIO(ByVal interfaceType As T_INTERFACE_TYPE, ByRef ButtonPressed As Boolean, _
                                      ByRef TamperOpen As Boolean, ByRef Cfg1_High As Boolean, ByRef Cfg2_High As Boolean, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False
        Dim d_stTM14 As New t_PRODUCTION_TEST_TM
        Dim d_stTC14 As New t_PRODUCTION_TEST_TC

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Solo per leggere "TAMP" disattivo le radio
        d_stTC14.boForceSleep = False
        d_stTC14.boForceTMbutton = False
        d_stTC14.boLCDon = False
        d_stTC14.boRadioOn = False
        d_stTC14.boWriteFactoryTable = False
        d_stTC14.SerialNumber = ""
        d_stTC14.TambOffset = CInt(0)
        d_stTC14.TradOffset = CInt(0)
        ReDim d_stTC14.LCDchars(5)

        m_WaitAsynchProfuctionTm = d_stTC14.boForceTMbutton

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES

        If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode, d_stTM14) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
            Dim stTMtemp As t_TM50_ButtonAndFlag = ConvertIORegisterToStruct(d_stTM14.u8Button, True)
            TamperOpen = stTMtemp.TamperOpen
            ButtonPressed = stTMtemp.ButtonPressed
            Cfg1_High = stTMtemp.Cfg1_High
            Cfg2_High = stTMtemp.Cfg2_High
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function


    Public Function PrintLCD(ByVal interfaceType As T_INTERFACE_TYPE,
                    ByVal digit1 As e_LCD_CHAR_MAP, ByVal digit2 As e_LCD_CHAR_MAP, ByVal digit3 As e_LCD_CHAR_MAP, ByVal digit4 As e_LCD_CHAR_MAP, _
                    ByVal digit5 As e_LCD_CHAR_MAP, ByVal digit6 As e_LCD_CHAR_MAP, ByVal LCDDot1 As Boolean, ByVal LCDDot2 As Boolean, ByVal LCDDot3 As Boolean, _
                    ByVal LCDDot4 As Boolean, ByVal LCDDot5 As Boolean, ByVal LCDDot6 As Boolean, _
                    ByRef ErrorCode As E_ERROR_CODE) As Boolean


        Dim d_stTM14 As New t_PRODUCTION_TEST_TM
        Dim d_stTC14 As New t_PRODUCTION_TEST_TC
        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES
        Dim boRet As Boolean = False

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Solo per leggere "TAMP" disattivo le radio
        d_stTC14.boForceSleep = False
        d_stTC14.boForceTMbutton = False
        d_stTC14.boLCDon = True
        d_stTC14.boRadioOn = False
        d_stTC14.boWriteFactoryTable = False
        d_stTC14.SerialNumber = ""
        d_stTC14.TambOffset = CInt(0)
        d_stTC14.TradOffset = CInt(0)
        ReDim d_stTC14.LCDchars(5)

        m_WaitAsynchProfuctionTm = d_stTC14.boForceTMbutton

        'COme primo scace i caratteri associati agli argomenti della routine
        d_stTC14.LCDchars(0) = digit1
        d_stTC14.LCDchars(1) = digit2
        d_stTC14.LCDchars(2) = digit3
        d_stTC14.LCDchars(3) = digit4
        d_stTC14.LCDchars(4) = digit5
        d_stTC14.LCDchars(5) = digit6

        ' One bit per dot, with dot 1 in bit 0. Dots 1 and 3 give 1 + 4 = 5, and all six dots give
        ' 63.
        Dim LCDPointMap As Integer = 0
        If LCDDot1 = True Then LCDPointMap += 1
        If LCDDot2 = True Then LCDPointMap += 2
        If LCDDot3 = True Then LCDPointMap += 4
        If LCDDot4 = True Then LCDPointMap += 8
        If LCDDot5 = True Then LCDPointMap += 16
        If LCDDot6 = True Then LCDPointMap += 32
        d_stTC14.LCDPoints = LCDPointMap

        If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode, d_stTM14) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        Dim boRetConnectionCloser As Boolean = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function

    Public Function ForceToSleep(ByVal interfaceType As T_INTERFACE_TYPE, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False
        Dim d_stTM14 As New t_PRODUCTION_TEST_TM
        Dim d_stTC14 As New t_PRODUCTION_TEST_TC


        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Solo per leggere "TAMP" disattivo le radio
        d_stTC14.boForceSleep = True
        d_stTC14.boForceTMbutton = False
        d_stTC14.boLCDon = False
        d_stTC14.boRadioOn = False
        d_stTC14.boWriteFactoryTable = False
        d_stTC14.SerialNumber = ""
        d_stTC14.TambOffset = CInt(0)
        d_stTC14.TradOffset = CInt(0)
        ReDim d_stTC14.LCDchars(5)

        m_WaitAsynchProfuctionTm = d_stTC14.boForceTMbutton

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES

        If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode, d_stTM14) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function


    Public Function SetupDeviceSideRadio(ByVal interfaceType As T_INTERFACE_TYPE, ByVal boEnableRadio As Boolean, ByVal RadioNA As Byte, ByVal RadioCH As Byte, ByVal RadioNID As UInt16, ByVal RadioPL As Byte, _
                    ByRef ErrorCode As E_ERROR_CODE) As Boolean
        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False
        Dim d_stTM14 As New t_PRODUCTION_TEST_TM
        Dim d_stTC14 As New t_PRODUCTION_TEST_TC

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Reset indentificativo radio button and LCD
        If boEnableRadio = True Then
            ' When enabling, this first TC is sent with the radio off, before the one below
            ' switches it on with the new settings.
            d_stTC14.boForceSleep = False
            d_stTC14.boForceTMbutton = False
            d_stTC14.boLCDon = False
            d_stTC14.boRadioOn = False
            d_stTC14.boWriteFactoryTable = False
            d_stTC14.SerialNumber = ""
            ReDim d_stTC14.LCDchars(5)
            Dim stErrCode14 As CTMTC.e_TMTC_ERRORCODES
            ' If this first TC fails, the method closes the connection and returns.
            If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode14, d_stTM14) = False Then
                ErrorCode = CType(stErrCode14, E_ERROR_CODE)
                CloseConnetion(interfaceType, ErrorCode)
                Return False
            End If
        End If


        'Attivazione della radio del device al livello indicato
        d_stTC14.boForceSleep = False
        d_stTC14.boForceTMbutton = False
        d_stTC14.boLCDon = False

        ' The TC object from the first step is reused. Offsets are never set in this method and
        ' keep their initial values.
        d_stTC14.boRadioOn = boEnableRadio
        d_stTC14.u16RadioNID = RadioNID
        d_stTC14.u8RadioNA = RadioNA
        d_stTC14.u8RadioCH = RadioCH
        d_stTC14.u16RadioPL = RadioPL

        d_stTC14.boWriteFactoryTable = False
        d_stTC14.SerialNumber = ""
        ReDim d_stTC14.LCDchars(5)

        m_WaitAsynchProfuctionTm = d_stTC14.boForceTMbutton
        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES


        If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode, d_stTM14) = True Then
            'Aspetto 100 miilisecondi per avere la certezza che la radio transponder sia attiva
            System.Threading.Thread.Sleep(100)
            ' Stored only after the device accepted the settings. RadioNA and RadioCH go into the
            ' station-side fields that the next WSL868 OpenConnetion sends to the bridge.
            m_DevNID = RadioNID
            m_MyNA = RadioNA
            m_MyCH = RadioCH
            m_DevPowerLevel = RadioPL
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function

    Public Function ForceToSendTMwhenButtonIsPressed(ByVal interfaceType As T_INTERFACE_TYPE, ByRef ErrorCode As E_ERROR_CODE,
                                                     ByVal KeepConnectionOpen As Boolean) As Boolean
        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False
        Dim d_stTM14 As New t_PRODUCTION_TEST_TM
        Dim d_stTC14 As New t_PRODUCTION_TEST_TC


        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Solo per leggere "TAMP" disattivo le radio
        d_stTC14.boForceSleep = False
        d_stTC14.boForceTMbutton = True
        d_stTC14.boLCDon = False
        d_stTC14.boRadioOn = False
        d_stTC14.boWriteFactoryTable = False
        d_stTC14.SerialNumber = ""
        d_stTC14.TambOffset = CInt(0)
        d_stTC14.TradOffset = CInt(0)
        ReDim d_stTC14.LCDchars(5)

        ' Raised before the TC is sent, so the button TMs that follow are collected. It stays True
        ' even if the TC fails, until another production-test call or
        ' GetAsynchProductionTestTmAfterReset lowers it.
        m_WaitAsynchProfuctionTm = d_stTC14.boForceTMbutton

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES

        If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode, d_stTM14) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        ' With KeepConnectionOpen True the port stays open so button TMs can arrive. The caller
        ' must close it later with CloseConnetion.
        If KeepConnectionOpen = False Then
            boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
            'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
            'quando la frimware version è verificata correttamente.
            If boRetConnectionCloser = False Then boRet = False
        End If
        Return boRet
    End Function

    Public Function GetStatus(ByVal interfaceType As T_INTERFACE_TYPE, ByVal QueryDate As Date, ByRef u16CurrentConsumption As UInt16, ByRef u16NumberOfInvalidWakeUpfromWOR As UInt32, ByRef u16NumberOfWakeFromWOR As UInt16, ByRef u8NumberOfReset As Byte, ByRef u8PORreg As Byte, ByRef u8StackPtrReg As Byte, ByRef QueriedConsumption As UInt16, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim myStatus As t_JUST868_TM51_Status = Nothing
        Dim u8HistorySampleData() As Byte = Nothing
        Dim myErrCode As CTMTC.e_TMTC_ERRORCODES

        Dim boRet As Boolean = False


        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        ' Only the month and day of QueryDate are sent. The year and time of day are ignored.
        If m_100R.TC_5_1_GetStatus(CByte(QueryDate.Month), CByte(QueryDate.Day), myStatus, u8HistorySampleData, myErrCode, False, 0) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
            u16CurrentConsumption = myStatus.u16CurrentConsumption
            u16NumberOfInvalidWakeUpfromWOR = myStatus.u16NumberOfInvalidWakeUpfromWOR
            u16NumberOfWakeFromWOR = myStatus.u16NumberOfWakeFromWOR
            u8NumberOfReset = myStatus.u8NumberOfReset
            u8PORreg = myStatus.u8PORreg
            u8StackPtrReg = myStatus.u8StackPtrReg
            QueriedConsumption = myStatus.u16WorRequiredMeasure

        Else
            ErrorCode = CType(myErrCode, E_ERROR_CODE)
            boRet = False
        End If
        'Disconettendomi dal canale seriale imposto il default del protocollo INFO=CHANNEL0
        Dim boRetConnectionCloser As Boolean = CloseConnetion(interfaceType, ErrorCode)

        'ATTENZIONE: il reset del device porta a valore false il parametro altrimenti (comportamento usale) non 
        'completerrebbe la procedura
        If boRetConnectionCloser = False Then boRet = False

        Return boRet
    End Function

    Public Function GetInternalStatus(ByVal interfaceType As T_INTERFACE_TYPE, ByRef oInternalStatus As CDevice.CInternalStatus, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim boRet As Boolean = False
        Dim myErrCode As CTMTC.e_TMTC_ERRORCODES

        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        Dim u8DebugData() As Byte = Nothing
        Dim myDebugStatus As t_TM58 = Nothing
        ' Created before the command, so a failed command gives the caller an empty
        ' CInternalStatus rather than Nothing. If the open fails, the reference is not touched.
        oInternalStatus = New CDevice.CInternalStatus

        If m_100R.TC_5_8_GetDebugStatus(myDebugStatus, u8DebugData, myErrCode, False, 0) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
            oInternalStatus.m_SerialNumber = myDebugStatus.SerialNumber
            oInternalStatus.m_u8DeviceFamily = myDebugStatus.u8DeviceFamily
            oInternalStatus.m_u8DeviceType = myDebugStatus.u8DeviceType
            oInternalStatus.m_u8DeviceModel = myDebugStatus.u8DeviceModel
            oInternalStatus.m_u8FwMajor = myDebugStatus.u8FwMajor
            oInternalStatus.m_u8FwMinor = myDebugStatus.u8FwMinor
            oInternalStatus.m_u8FwPatch = myDebugStatus.u8FwPatch
            oInternalStatus.m_u8ApplicationState = CByte(myDebugStatus.u8ApplicationState)
            oInternalStatus.m_u16CBIT = myDebugStatus.u16CBIT
            oInternalStatus.m_stUserFailures = myDebugStatus.stUserFailures
            oInternalStatus.m_stDebugFailures = myDebugStatus.stDebugFailures
            oInternalStatus.m_u16FailureMask = myDebugStatus.u16FailureMask
            oInternalStatus.m_u16FailureMaskUI = myDebugStatus.u16FailureMaskUI
            oInternalStatus.m_u8Buttons = myDebugStatus.u8Buttons
            oInternalStatus.m_u16BatteryCapacity = myDebugStatus.u16BatteryCapacity
            oInternalStatus.m_u8PORreg = myDebugStatus.u8PORreg
            oInternalStatus.m_u8StackPtrReg = myDebugStatus.u8StackPtrReg
            ' Already negated by the TM 5.8 parser, like the RSSI in GetDeviceReceivedLastRSSI: a reported 72 becomes -72.
            oInternalStatus.m_RX_RSSI = myDebugStatus.RX_RSSI
            oInternalStatus.m_Measure1 = myDebugStatus.Measure1
        Else
            ErrorCode = CType(myErrCode, E_ERROR_CODE)
            boRet = False
        End If

        Dim boRetConnectionCloser As Boolean = CloseConnetion(interfaceType, ErrorCode)
        If boRetConnectionCloser = False Then boRet = False

        Return boRet
    End Function


    'Gestione Media Management
    Public Function ClearMemory(ByVal interfaceType As T_INTERFACE_TYPE, ByVal TypeOfMemory As e_MEMORY_TABLE, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim boRet As Boolean = False
        Dim myErrCode As CTMTC.e_TMTC_ERRORCODES
        Dim FactoryTabletype As JUST_TABLES_TYPE

        'Pulivo la RAM prima di iniziare le compensazioni
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        ' A value outside the four cases leaves FactoryTabletype at its default, and that table
        ' type is still sent.
        Select Case TypeOfMemory
            Case e_MEMORY_TABLE.MEASURE
                FactoryTabletype = JUST_TABLES_TYPE.MEASURE
            Case e_MEMORY_TABLE.CONFIG
                FactoryTabletype = JUST_TABLES_TYPE.CONFIG
            Case e_MEMORY_TABLE.EVENTS
                FactoryTabletype = JUST_TABLES_TYPE.EVENTS
            Case e_MEMORY_TABLE.BATTERY
                FactoryTabletype = JUST_TABLES_TYPE.BATTERY
        End Select


        If m_100R.TC_1_9_EraseConfigTable(FactoryTabletype, myErrCode, 65535) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ErrorCode = CType(myErrCode, E_ERROR_CODE)
            boRet = False
        End If
        'Disconnessione dal canale seriale 
        Dim boRetConnectionCloser As Boolean = CloseConnetion(interfaceType, ErrorCode)

        'ATTENZIONE: il reset del device porta a valore false il parametro altrimenti (comportamento usale) non 
        'completerrebbe la procedura
        If boRetConnectionCloser = False Then boRet = False

        Return boRet
    End Function

    'Gestione Media Management
    Public Function WriteFailureMask(ByVal interfaceType As T_INTERFACE_TYPE, ByVal u16FailureMask As UInt16, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim boRet As Boolean = False
        Dim myErrCode As CTMTC.e_TMTC_ERRORCODES

        'Pulivo la RAM prima di iniziare le compensazioni
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        ' The failure mask is written through the erase command with the FAILURE_MASK table. The
        ' mask travels in the same argument that ClearMemory fills with 65535.
        If m_100R.TC_1_9_EraseConfigTable(JUST_TABLES_TYPE.FAILURE_MASK, myErrCode, u16FailureMask) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ErrorCode = CType(myErrCode, E_ERROR_CODE)
            boRet = False
        End If

        'Disconnessione dal canale seriale 
        Dim boRetConnectionCloser As Boolean = CloseConnetion(interfaceType, ErrorCode)

        'ATTENZIONE: il reset del device porta a valore false il parametro altrimenti (comportamento usale) non 
        'completerrebbe la procedura
        If boRetConnectionCloser = False Then boRet = False

        Return boRet
    End Function

    ''' <summary>
    ''' The TC is sent as constructed, with only its six LCD characters sized; CommandMode is not used.
    ''' </summary>
    Public Function GetSetICT_Test(ByVal interfaceType As T_INTERFACE_TYPE, ByVal CommandMode As Byte, ByRef Trad As Double, ByRef Tamb As Double, ByRef IBIT As Integer, ByRef CBIT As Integer, ByRef Vbatt As Integer, ByRef ButtonPressed As Boolean, _
                                                 ByRef TamperOpen As Boolean, ByRef Cfg1_High As Boolean, ByRef Cfg2_High As Boolean, ByRef ChipRevID As Integer, ByRef ErrorCode As E_ERROR_CODE) As Boolean


        Dim boRet As Boolean = False
        Dim d_stTM14 As New t_PRODUCTION_TEST_TM
        Dim d_stTC14 As New t_PRODUCTION_TEST_TC

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Modalità di impostazione del comando e della struttura usata come payload:
        'Non verificata impostazaione attivtà del MC@
        ReDim d_stTC14.LCDchars(5)

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES

        If m_100R.TC_1_14_ProductionTest(d_stTC14, stErrCode, d_stTM14) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
            Trad = CDbl(d_stTM14.u16Trad / 100)
            Tamb = CDbl(d_stTM14.u16Tamb / 100)
            IBIT = d_stTM14.u16IBITreg
            CBIT = d_stTM14.u16CBITreg
            Vbatt = d_stTM14.u16Vbatt
            ChipRevID = d_stTM14.u16RevID
            Dim stTMtemp As t_TM50_ButtonAndFlag = ConvertIORegisterToStruct(d_stTM14.u8Button, True)
            TamperOpen = stTMtemp.TamperOpen
            ButtonPressed = stTMtemp.ButtonPressed
            Cfg1_High = stTMtemp.Cfg1_High
            Cfg2_High = stTMtemp.Cfg2_High

        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        Dim boRetConnectionCloser As Boolean = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function

    Public Function GetSetICTCommand(ByVal interfaceType As T_INTERFACE_TYPE, ByVal boCmdExecute As Boolean, ByVal boRTCCEnable As Boolean, ByVal boRTCCE_IRQ_Enable As Boolean, ByVal RadioState As Integer, ByVal MCUState As Integer, ByVal boGetAnalog As Boolean, ByVal u16RadioNID As UInt16, ByVal u8RadioNA As Byte, ByVal u8RadioCH As Byte, ByVal u8RadioPL As Byte, ByVal u8RadioTXNumOfPacket As Byte,
        ByRef RetCmdExecute As UInt16, ByRef RetGetAnalog As Byte, ByRef Trad As Double, ByRef Tamb As Double, ByRef IBIT As Integer, ByRef CBIT As Integer, ByRef Vbatt As Integer, ByRef ButtonPressed As Boolean, _
                                   ByRef TamperOpen As Boolean, ByRef Cfg1_High As Boolean, ByRef Cfg2_High As Boolean, ByRef AppStatus As Integer, ByRef RadioStatus As Integer, ByRef RadioRSSI As Integer, ByRef RadioLQI As Integer, ByRef ChipRevID As Integer, ByRef daDateTime As Date, ByRef ErrorCode As E_ERROR_CODE) As Boolean
        Dim boRet As Boolean = False
        Dim d_stTM14 As New t_ICT_TEST_TM
        Dim d_stTC14 As New t_ICT_TEST_TC

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Modalità di impostazione del comando e della struttura usata come payload:

        d_stTC14.boCmdExecute = boCmdExecute
        d_stTC14.boRTCCEnable = boRTCCEnable
        d_stTC14.boRTCCE_IRQ_Enable = boRTCCE_IRQ_Enable
        d_stTC14.RadioState = RadioState
        d_stTC14.MCUState = MCUState
        d_stTC14.boGetAnalog = boGetAnalog
        d_stTC14.u16RadioNID = u16RadioNID
        d_stTC14.u8RadioNA = u8RadioNA
        d_stTC14.u8RadioCH = u8RadioCH
        d_stTC14.u8RadioPL = u8RadioPL
        d_stTC14.u8RadioTXNumOfPacket = u8RadioTXNumOfPacket

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES
        Dim myDevice As Date

        If m_100R.TC_1_15_ICTTest(d_stTC14, stErrCode, d_stTM14, myDevice) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
            daDateTime = myDevice
            RetCmdExecute = d_stTM14.CmdExecuted
            RetGetAnalog = d_stTM14.GetAnalog

            Trad = CDbl(d_stTM14.u16Trad / 100)
            Tamb = CDbl(d_stTM14.u16Tamb / 100)
            IBIT = d_stTM14.u16IBIT
            CBIT = d_stTM14.u16CBIT
            Vbatt = d_stTM14.u16Vbatt
            ChipRevID = d_stTM14.u16RevID


            ' The ICT TM carries the inputs in u8GPIO and not u8Button, but they are decoded the
            ' same way.
            Dim stTMtemp As t_TM50_ButtonAndFlag = ConvertIORegisterToStruct(d_stTM14.u8GPIO, True)
            TamperOpen = stTMtemp.TamperOpen
            ButtonPressed = stTMtemp.ButtonPressed
            Cfg1_High = stTMtemp.Cfg1_High
            Cfg2_High = stTMtemp.Cfg2_High

            AppStatus = d_stTM14.u8AppStatus
            RadioStatus = d_stTM14.u16RadioStatus
            RadioLQI = d_stTM14.u8RadioLQI
            ' Returned as the device reports it, without the sign change applied in
            ' GetDeviceReceivedLastRSSI and GetInternalStatus.
            RadioRSSI = d_stTM14.u8RadioRSSI

        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If

        Dim boRetConnectionCloser As Boolean = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function

    Public Function GetSetICTResultCommand(ByVal interfaceType As T_INTERFACE_TYPE,
                                           ByRef ICTTestVersion As Integer,
                                             ByRef ICTTestResult As Integer, ByRef ICTTrackingCode_Fixture_SN As String, ByRef ICTTrackingCode_ICT_Board_SN As Integer, ByRef ICTTrackingCode_Board_Slot As Byte, ByRef ICTTrackingCode_Progressive As Long, ByRef ICTTestNotes As String, ByRef daDateTime As Date, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim boRet As Boolean = False
        Dim d_stTM14 As New t_ICT_RESULT_TM
        Dim d_stTC14 As New t_ICT_RESULT_TM

        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False

        'Modalità di impostazione del comando e della struttura usata come payload:

        d_stTC14.ICTTestVersion = CType(ICTTestVersion, UInt16)
        d_stTC14.ICTTestResult = CType(ICTTestResult, UInt16)
        d_stTC14.ICTTrackingCode_Fixture_SN = ICTTrackingCode_Fixture_SN
        d_stTC14.ICTTrackingCode_ICT_Board_SN = ICTTrackingCode_ICT_Board_SN
        d_stTC14.ICTTrackingCode_Board_Slot = ICTTrackingCode_Board_Slot
        d_stTC14.ICTTrackingCode_Progressive = ICTTrackingCode_Progressive
        d_stTC14.ICTTestNotes = ICTTestNotes

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES
        Dim myDevice As Date

        If m_100R.TC_13_10_ICT_Result(d_stTC14, stErrCode, d_stTM14, myDevice) = True Then
            ' On success every ByRef value is replaced by what the device returned. On failure
            ' they keep the caller's inputs.
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
            'I valori ritornati devono essere quelli che il device usa per il test
            ICTTestVersion = d_stTM14.ICTTestVersion
            ICTTestResult = d_stTM14.ICTTestResult
            ICTTrackingCode_Fixture_SN = d_stTM14.ICTTrackingCode_Fixture_SN
            ICTTrackingCode_ICT_Board_SN = d_stTM14.ICTTrackingCode_ICT_Board_SN
            ICTTrackingCode_Board_Slot = d_stTM14.ICTTrackingCode_Board_Slot
            ICTTrackingCode_Progressive = d_stTM14.ICTTrackingCode_Progressive
            ICTTestNotes = d_stTM14.ICTTestNotes

            daDateTime = myDevice

        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If
        Dim boRetConnectionCloser As Boolean = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False
        Return boRet
    End Function

    Public Function WriteDeviceDescriptor(ByVal interfaceType As T_INTERFACE_TYPE, ByVal DevFamily As Byte, ByVal DevType As Byte, ByVal DevModel As Byte, ByVal FwCode As String, ByRef daDeviceTime As Date, ByRef ErrorCode As E_ERROR_CODE) As Boolean

        Dim boRetConnectionCloser As Boolean = False
        Dim boRet As Boolean = False


        'Tipo di interfaccia da aprire
        If OpenConnetion(interfaceType, ErrorCode) = False Then Return False
        ' The length check runs after the port is opened. A code over 12 characters shows a
        ' message box, closes the connection and returns False, setting ErrorCode only if the
        ' close fails. A Nothing FwCode throws here.
        If FwCode.Length > 12 Then
            MessageBox.Show("FW Code troppo lungo", m_ApplicationName)
            CloseConnetion(interfaceType, ErrorCode)
            Return False
        End If

        Dim stErrCode As CTMTC.e_TMTC_ERRORCODES

        If m_100R.TC_13_11_WRITE_FACTORY_DESCRIPTOR(DevFamily, DevType, DevModel, FwCode, stErrCode, daDeviceTime) = True Then
            ErrorCode = E_ERROR_CODE.OK
            boRet = True
        Else
            ErrorCode = CType(stErrCode, E_ERROR_CODE)
            boRet = False
        End If
        boRetConnectionCloser = CloseConnetion(interfaceType, ErrorCode)
        'Mantengo il controllo in rif. al cambio della configurazione del modello per la visualizzazione solo
        'quando la frimware version è verificata correttamente.
        If boRetConnectionCloser = False Then boRet = False

        Return boRet
    End Function

End Class
