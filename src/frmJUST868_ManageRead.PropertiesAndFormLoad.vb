Imports System.Threading
Imports CSeCommons
Imports SEUTILS

Partial Public Class frmJUST868_ManageRead

    Inherits System.Windows.Forms.Form

    '' Form usata come Form principale

    '' Defines the default brand
    '' Path della cartella di deposito delle letture

    '' Nome dell'applicazione: 


    '' Definizione della session corrente di lettura
    '' Dati connessione
    Private m_ComList As New CInterfaces.t_INTERFACE_PORT_LIST
    '' Defines the current log file

    '' Oggetto JUST868 
    Private m_stDeviceInfoRead As New CDeviceJUST868.t_JUST868_INFO_READ
    '' Dati di configurazione
    '' Definisce se l'interfaccia che si deve usare per la connessione è predefinita da codice e non da registro
    '' Definizione dell'interfaccia da scegliere
    '' Not Realign Reading
    '' Define if the internal message are hide
    '' Permette di capire se la lettura è stata fermata dall'utente!
    '' Legge solo il calendario visualizzato in questo momento
    '' Definisce se si vuole leggere solo lo stato

    ''definizione dell'interfaccia di default

    '' Variabili relative al WORND con il It200!!


    '' Execute Automatic reading
    '' Execute Multiple acquisition SINGLE / MULTIPLE

    '' Define if the reading is good
    '' Definisce lo stato della lattura in modo grafico


    ''Questo flag mi definisce se il debug fallure code è attivo oppure no.
    '' No Parametrization

    '' Never allow just to corrupt the reading

    '' Definisce il tipo di errore


    '' Definisce il valore di ritorno per la lettura qnd è andata male
    '' 0 vuol dire letture andata bene
    '' 1 vuol dire che devo ritentare la lettura NON sò perchè. Il giusto aveva 3 valori!!

    '' Definisce la potenza radio in modo da non avere cariche troppo grosse
    '' Define if is necessary to set a forced date to JUST
    Private m_daNewDeviceDate As Date = Date.MinValue

    Public Sub New(ByRef caller As Form, ByVal MODE_SUPERUSER As Boolean, ByVal MODE_DEBUG As Boolean, ByVal boNotRealign As Boolean, Optional ByVal brand As CDevice.brand = CDevice.brand.SAVE_ENERGY)

        ' This call is required by the designer.
        InitializeComponent()

        '' Definisce il brand e la cartella di archivio
        m_Brand = brand
        If m_Brand = CDevice.brand.CONTO Then
            m_strArchivePath = IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(m_Brand), "CONTO_READ")
            m_ApplicationName = MLString.ml_string(1718, "CONTO Lettura Completa")
        Else
            m_strArchivePath = IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(CDevice.brand.SAVE_ENERGY), "GIUSTO_READ")
            m_ApplicationName = MLString.ml_string(999, "GIUSTO Lettura Completa")
        End If

        m_caller = caller
        ELSALIN_globals.g_MODE_DEBUG = MODE_DEBUG
        ELSALIN_globals.g_MODE_SUPERUSER = MODE_SUPERUSER
        m_boNotRealign = boNotRealign
        m_boNotRealignByCaller = boNotRealign

        '' Crea l'interfaccia con le modalità correnti
        m_CInterface = New CInterfaces(g_MODE_SUPERUSER, g_MODE_DEBUG, e_BRAND.SAVE_ENERGY.ToString, False)

        Dim CRtuDevMng As New CRTUDeviceManager

        '' Initialize all default register
        CInitRegister.InitRegisters()
        '' Setta la variabile di stato come session
        m_CurrentSession = CInt(Val(CRegistry.GetValue(CRegistry.ERegistry.CURRENT_READ_SESSION)))
        ' The stored counter is raised and written back at once, so each form gets a new session
        ' number. A non-numeric registry value reads as 0.
        m_CurrentSession += 1
        Call CRegistry.SetValue(CRegistry.ERegistry.CURRENT_READ_SESSION, m_CurrentSession.ToString)

        '' Check all archive folders
        CRtuDevMng.CheckArchiveFolders()
        '' Read or set the log file name
        m_CurrentLogFile = IO.Path.Combine(DefaultDataFolder, "log_" & m_CurrentSession.ToString("0000") & "_" & GetCurrentDate().ToString("yyyyMMdd_HHmmss") & ".log")
        If IO.File.Exists(m_CurrentLogFile) Then
            ' The new name keeps the whole first name and appends a second date part, so it cannot
            ' equal the existing file.
            m_CurrentLogFile = m_CurrentLogFile & GetCurrentDate().ToString("2.yyyyMMdd_HHmmss") & ".log"
            IO.File.Delete(m_CurrentLogFile)
        End If
        ' The shared trace log is pointed at this session's file before logging is switched on, so
        ' no entry goes to an older file.
        ELSALIN_globals.g_CTraceLog.SetLogFilename = m_CurrentLogFile
        ELSALIN_globals.g_CTraceLog.LogOnFile = True
        ELSALIN_globals.g_CTraceLog.EnableLogging = True

        '' Apply the settings
        Me.m_CInterface.TraceLogConfiguration(m_CurrentLogFile, True, True)

        '' Leggo il valore di forzatura
        m_ForcedInterface = CByte(Val(CRegistry.GetValue(CRegistry.ERegistry.ForzaInterfaccia)))
        ' A stored value of 0 means no forced interface. Any other value is taken as the interface
        ' to use.
        If m_ForcedInterface = 0 Then
            m_boForceInterface = False
        Else
            m_boForceInterface = True
        End If

        ' Handlers must be attached after the rebuild above, or they would sit on the discarded
        ' instance.
        AddHandler Me.m_CInterface.onRxDataPacket, AddressOf Me.onRxDataPacketFunction_Marshal
        AddHandler Me.m_CInterface.ExecutedNewTC, AddressOf Me.OnEventsRefreshReadProgressBar
    End Sub

    '' Define the radio power level used for the connection
    Public Property RadioConnectionPowerLevel() As Integer
        Get
            Return m_RadioPowerLevel
        End Get
        Set(ByVal value As Integer)
            ' The value is stored as given, with no range check.
            m_RadioPowerLevel = value
        End Set
    End Property
    '' Define if is necessary to force a particular device date
    Public Property ForceNewDeviceDate() As Boolean
        Get
            Return m_boFoceNewDeviceDate
        End Get
        Set(ByVal value As Boolean)
            m_boFoceNewDeviceDate = value
        End Set
    End Property
    '' Define the new Device date when passed by the commad line
    Public Property NewDeviceDate() As Date
        Get
            Return m_daNewDeviceDate
        End Get
        Set(ByVal value As Date)
            ' The base time is taken when the date is assigned, so the elapsed time counts from
            ' this moment.
            m_daBaseReferenceTime = Now()
            m_daNewDeviceDate = value
        End Set
    End Property

    '' Define if is necessary to force a particular device date and the relative time reading

    '' Get the current date from the current set date and the base time
    Private Function GetCurrentDate() As Date
        ' With a forced date, the clock runs from NewDeviceDate at the PC's rate. If it was set 10
        ' minutes ago, this returns NewDeviceDate plus 10 minutes. Set NewDeviceDate as well as
        ' ForceNewDeviceDate, because the base time is only taken in its setter.
        If m_boFoceNewDeviceDate Then
            Dim stDeltaElapsed As TimeSpan = Now.Subtract(m_daBaseReferenceTime)
            Return m_daNewDeviceDate.Add(stDeltaElapsed)
        Else
            Return Now
        End If
    End Function
    '' Allow to define the optional filename where to save all information
    Public Property OptionalFilename() As String
        Get
            Return m_OptionalFilename
        End Get
        Set(ByVal value As String)
            m_OptionalFilename = value
        End Set
    End Property

    '' Define if is necessary to close the application
    Public Property CloseAfterAction() As Boolean
        Get
            Return m_CloseAfterAction
        End Get
        Set(ByVal value As Boolean)
            m_CloseAfterAction = value
        End Set
    End Property

    '' Define if the device was stopped by the user
    Public ReadOnly Property StopByUser() As Boolean
        Get
            Return m_stopByUser
        End Get
    End Property

    '' Defines the default data folder where all file will be saved / used
    Public Property DefaultDataFolder() As String
        Get
            Return m_strArchivePath
        End Get
        Set(ByVal value As String)
            ' The folder is created on assignment, so later log and archive writes find it.
            Me.m_strArchivePath = value
            '' Check if the dir exists
            If Not IO.Directory.Exists(m_strArchivePath) Then IO.Directory.CreateDirectory(m_strArchivePath)

        End Set
    End Property

    '' Define if the reading have to be done using the wakeup procedure
    Public Property AllowAssociation() As Boolean
        Get
            ' Reads and writes the radio button directly, so the value follows what the user
            ' selects on the form.
            Return robUseAssociation.Checked
        End Get
        Set(ByVal value As Boolean)
            robUseAssociation.Checked = value
        End Set
    End Property

    '' Return the last measure
    Public ReadOnly Property LastMeasure() As Integer
        Get
            ' The 16-bit consumption is widened to Integer, so the value is always between 0 and
            ' 65535.
            Return m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CurrentConsumption
        End Get
    End Property
    '' Return the measure date
    Public ReadOnly Property LastMeasureDate() As Date
        Get
            ' This is the device clock at read time, not the PC time, which is DataExecutionRead.
            Return m_stDeviceInfoRead.daDeviceTimestamp
        End Get
    End Property
    '' Read the current informations
    Public Property ReadInfo() As CDeviceJUST868.t_JUST868_INFO_READ
        Get
            Return Me.m_stDeviceInfoRead
        End Get
        Set(ByVal value As CDeviceJUST868.t_JUST868_INFO_READ)
            m_stDeviceInfoRead = value
        End Set
    End Property
    '' Define the Serial number of the current device
    Public Property SerialNumber() As String
        Get
            ' The getter returns the serial number from the last read, not the value put in the
            ' text box by the setter.
            Return Me.m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber
        End Get
        Set(ByVal value As String)
            ' The setter only fills the wake-up field; ReadInfo changes only after a read.
            Me.txtWORSerialNumber.Text = value
        End Set
    End Property

    '' Define the current identificativo
    Public ReadOnly Property Identificativo() As String
        Get
            Return Me.m_stDeviceInfoRead.stConfiguration.stConfig.RTU_IDENT
        End Get
    End Property
    '' Define the current codice utenza
    Public ReadOnly Property CodiceUtenza() As String
        Get
            Return Me.m_stDeviceInfoRead.stConfiguration.stConfig.RTU_UTEN
        End Get
    End Property

    '' Read if on the device was executed a reading status
    Public ReadOnly Property GetrReadStatus() As Boolean
        Get
            Return m_boReadStatus
        End Get
    End Property
    '' Return the name of device
    Public ReadOnly Property DeviceModel() As String
        Get
            Return CDevice.GetModelNameFromDTF(Me.m_stDeviceInfoRead.stDeviceDescriptor.DeviceFamily, Me.m_stDeviceInfoRead.stDeviceDescriptor.DeviceType, Me.m_stDeviceInfoRead.stDeviceDescriptor.DeviceModel, m_Brand)
        End Get
    End Property
    '' Return the firmware version
    Public ReadOnly Property DeviceFirmwareVersion() As String
        Get
            ' Built as version.revision.patch followed by the board version, so 1, 2, 3 and board
            ' 4 give "1.2.3 (4)".
            Return Me.m_stDeviceInfoRead.stDeviceDescriptor.FW_Ver.ToString & "." & Me.m_stDeviceInfoRead.stDeviceDescriptor.FW_Rev.ToString & "." & Me.m_stDeviceInfoRead.stDeviceDescriptor.FW_Pacth.ToString & " (" & Me.m_stDeviceInfoRead.stDeviceDescriptor.BoardVersion.ToString & ")"
        End Get
    End Property
    '' Return the current device state
    Public ReadOnly Property DeviceState() As CDeviceJUST868.e_OPERATIVE_MODES
        Get
            Return CDeviceJUST868.DetermineCurrentDeviceState(Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.u8ApplicationState, Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.u16IBIT, Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT, Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.ErrorCode)
        End Get
    End Property
    '' Return the current failure measure
    Public ReadOnly Property CurrentRead() As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
        Get
            Dim rtn As New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
            Dim m_datetime As Date = Nothing
            ' m_datetime starts as Date.MinValue and holds the converted time of the last failure.
            CUtils.ConvertTMTCTimeStampToDate2(Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.stTime, m_datetime)
            rtn.daFailureDate = m_datetime
            rtn.daValue = Me.m_stDeviceInfoRead.daDeviceTimestamp
            rtn.FailureCode = Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.ErrorCode
            rtn.Measure = Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CurrentConsumption
            Return rtn
        End Get
    End Property
    '' Restituisce la data e l'ora di lettura dell'orologio
    Public ReadOnly Property DataExecutionRead() As Date
        Get
            Return m_stDeviceInfoRead.daExecutionDate
        End Get
    End Property
    '' Read the battery level
    Public ReadOnly Property Vbatt() As Single
        Get
            ' The raw battery byte is returned as a Single with no scaling.
            Return CSng(m_stDeviceInfoRead.stStatus.stStatusJUST868.u8Vbatt)
        End Get
    End Property

    '' Prende solo la data dei restart del dispositivo
    '' Calcola l'ultima data di reset allineando la data al giorno attuale
    Public ReadOnly Property DeviceResetDate() As Date
        Get
            Dim dtRitorno As Date = Date.MinValue
            Dim dtResetOld As Date
            ' Month must be 1-12 and day 1-31 before the reset date is built; outside that range
            ' both results stay Date.MinValue. A day past the end of that month in the device's year
            ' (29/02 in a non-leap year, day 31 in a 30-day month) is taken as the month's last day.
            If Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_M > 0 And Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_M < 13 And Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_G > 0 And Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_G < 32 Then
                '' La data ricostruita da giusto è nel formato mm/dd

                dtResetOld = New Date(Me.m_stDeviceInfoRead.daDeviceTimestamp.Year, Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_M, Math.Min(CInt(Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_G), Date.DaysInMonth(Me.m_stDeviceInfoRead.daDeviceTimestamp.Year, Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_M)), 12, 0, 0)
                ' The reset day is shifted by the gap between the PC execution time and the device
                ' clock. If the device clock is 90 minutes behind, a reset at 12:00 becomes 13:30.
                Dim stDeltaElapsed As TimeSpan = Me.m_stDeviceInfoRead.daExecutionDate.Subtract(Me.m_stDeviceInfoRead.daDeviceTimestamp)
                dtRitorno = dtResetOld.Add(stDeltaElapsed)
            End If
            ' With realignment off the unshifted 12:00 reset date is returned. It is Date.MinValue
            ' when the device month or day is out of range.
            If m_boNotRealign Then
                Return dtResetOld
            Else
                Return dtRitorno
            End If
        End Get
    End Property
    '' Read all calendar measure 
    Public ReadOnly Property GetDailyMeasure() As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
        Get
            Dim stDeviceDescoJust868 As New CDeviceJUST868(Me.m_stDeviceInfoRead.stDeviceDescriptor)
            Dim lstRitorno As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)

            If m_boNotRealign Then
                Dim boIsPresentFailCode As Boolean = True

                If Not (Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT = 0) Then
                    ' BitArray over an Integer numbers bits from the least significant, so bit 14
                    ' is the 0x4000 flag of CBIT.
                    Dim bitCBIT As New BitArray(New Integer() {Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT})
                    ' When CBIT is zero or bit 14 is clear, the daily entries below are kept. When
                    ' bit 14 is set, they are kept only if DailyMeasure is Nothing.
                    boIsPresentFailCode = Not bitCBIT.Get(14)
                End If
                If boIsPresentFailCode Or IsNothing(Me.m_stDeviceInfoRead.stMisure.DailyMeasure) Then
                    '' Verifico se i dati devono essere inseriti oppure no
                    '' Ordino la lista in modo tale da avere una cosa sistemata
                    If Not (IsNothing(Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned)) Then
                        For i As Integer = 0 To Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned.Count - 1
                            '' Se la data della lettura è minore delle 24 periodo non faccio uscire la lettura ma non verrà pubblicata sul contratto
                            If DateDiff(DateInterval.Day, Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned(i).daValue, Now) > 0 Then lstRitorno.Add(Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned(i))
                        Next
                    End If
                End If

                ' Monthly entries are always added after the daily ones, without the day filter.
                If Not (IsNothing(Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned)) Then
                    For i As Integer = 0 To Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Count - 1
                        lstRitorno.Add(Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned(i))
                    Next
                End If
            Else
                ' Realigned lists are copied in full, daily first and then monthly.
                If Not (IsNothing(Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasures)) Then
                    For i As Integer = 0 To Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasures.Count - 1
                        lstRitorno.Add(Me.m_stDeviceInfoRead.stMisure.ListOfDailyMeasures(i))
                    Next
                End If
                If Not (IsNothing(Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasures)) Then
                    For i As Integer = 0 To Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasures.Count - 1
                        lstRitorno.Add(Me.m_stDeviceInfoRead.stMisure.ListOfMontlyMeasures(i))
                    Next
                End If
            End If

            '' Trasferisce i dati in una lista che poi andrò a popolare ed esportare
            m_CalendarMeasures = lstRitorno
            Return Me.m_CalendarMeasures
        End Get
    End Property
    '' Define the radiator costant
    '' KQ60
    Public ReadOnly Property Heater_kq60() As Single
        Get
            Return CSng(Me.m_stDeviceInfoRead.stConfiguration.stConfig.Kq60)
        End Get
    End Property
    '' Read calendar no. 1 K1
    Public ReadOnly Property Heater_kc1() As Single
        Get
            Return CSng(Me.m_stDeviceInfoRead.stConfiguration.stConfig.Kc1)
        End Get
    End Property
    '' Read calendar no. 1 K2
    Public ReadOnly Property Heater_kc2() As Single
        Get
            Return CSng(Me.m_stDeviceInfoRead.stConfiguration.stConfig.Kc2)
        End Get
    End Property
    '' Read calendar no. 1 exp
    Public ReadOnly Property Heater_exp() As Single
        Get
            Return CSng(Me.m_stDeviceInfoRead.stConfiguration.stConfig.EXP)
        End Get
    End Property
    '' Define the change period in day
    Public ReadOnly Property Heater_ChangePeriodDay() As Integer
        Get
            '' Recupera il valore delle durata del periodo giornaliero espresso in giorni che 
            '' specifica il periodo contrattuale in cui le previsioni di temperatura giornaliere conservano la loro validità
            If Me.DeviceResetDate = Date.MinValue Then
                ' DeviceResetDate is Date.MinValue when the device month or day is invalid, so the
                ' day returned is then 0.
                Return 0
            Else
                Return Me.DeviceResetDate.Day
            End If
        End Get
    End Property
    '' Extract the information about the Month in which the reset period is
    Public ReadOnly Property Heater_ChangePeriodMonth() As Integer
        Get
            If Me.DeviceResetDate = Date.MinValue Then
                ' For the same reason, an invalid reset date gives month 0 here.
                Return 0
            Else
                Return Me.DeviceResetDate.Month
            End If
        End Get
    End Property

    Public ReadOnly Property Radio_MyNodeID() As UShort
        Get
            Return Me.m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_MY
        End Get
    End Property
    Public ReadOnly Property Radio_CONCNodeID() As UShort
        Get
            Return Me.m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_DEST

        End Get
    End Property
    Public Property Radio_Pan() As Byte
        Get
            Return Me.m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_NA
        End Get
        Set(ByVal value As Byte)
            ' The pan is written as two hex digits, so 5 becomes "0x05". The getter returns the
            ' value read from the device, not this text.
            Me.txtWORPanID.Text = ("0x" & value.ToString("X2"))
        End Set
    End Property
    Public Property Radio_BaseID() As UShort
        Get
            Return Me.m_u16WSL868_MyAddr
        End Get
        Set(ByVal value As UShort)
            Me.m_u16WSL868_MyAddr = value
        End Set
    End Property
    '' Read or setup channel wireless
    Public Property Radio_Channel() As Byte
        Get
            Return Me.m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_CH
        End Get
        Set(ByVal value As Byte)
            ' The channel is written as two hex digits, so 12 becomes "0x0C". The getter returns
            ' the channel read from the device.
            Me.txtWORCH.Text = ("0x" & value.ToString("X2"))
        End Set
    End Property
    '' Read the current power level
    Public ReadOnly Property Radio_PowerLevel() As Integer
        Get
            Return Me.m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_PWR
        End Get
    End Property
    '' Allow to define the WOR procedure as Serial Number
    Public Property AllowWakeupOnSerialNumber() As Boolean
        Get
            Return rdbWORuseSerial.Checked
        End Get
        Set(ByVal value As Boolean)
            rdbWORuseSerial.Checked = value
        End Set
    End Property
    '' Allow to force the building password
    Public Property BuildingPassword() As String
        Get
            Return txtWORPassword.Text
        End Get
        Set(ByVal value As String)
            Me.txtWORPassword.Text = value
        End Set
    End Property
    '' Define the WORNode ID Radio
    Public Property DeviceNodeID() As UShort
        Get
            ' The getter returns the stored node ID, which this setter does not change. The setter
            ' only writes the text box.
            Return Me.m_u16WorDeviceNodeID
        End Get
        Set(ByVal value As UShort)
            ' The node ID is written as four hex digits, so 419 becomes "0x01A3".
            Me.txtWORNodeID.Text = ("0x" & value.ToString("X4"))
        End Set
    End Property

    '' Define if the Allow Show log
    Public Property AllowShowLog() As Boolean
        Get
            Return tsbShowLog.Visible
        End Get
        Set(ByVal value As Boolean)
            ' The log button can be shown only in debug mode. Otherwise it stays hidden whatever
            ' value is passed.
            If (ELSALIN_globals.g_MODE_DEBUG) Then
                Me.tsbShowLog.Visible = value
            Else
                Me.tsbShowLog.Visible = False
            End If
        End Set
    End Property
    '' Define if the Archive button is visible
    Public Property AllowShowArchive() As Boolean
        Get
            Return tlbuttOpenArchieve.Visible
        End Get
        Set(ByVal value As Boolean)
            tlbuttOpenArchieve.Visible = value
        End Set
    End Property
    '' Define if the RadioButton will be visible or not
    Public Property ShowConnectionTypes() As Boolean
        Get
            Return robUseAssociation.Visible
        End Get
        Set(ByVal value As Boolean)
            ' The two connection options and the password panel are shown or hidden together.
            robUseAssociation.Visible = value
            robUseRadioWakeUp.Visible = value
            panPassword.Visible = value
        End Set
    End Property

    '' Execute the automatic read
    Public Property ExecuteAutomaticRead() As Boolean
        Get
            Return m_ExecuteAutomaticRead
        End Get
        Set(ByVal value As Boolean)
            m_ExecuteAutomaticRead = value
        End Set
    End Property

    Public Property ExecuteMultipleReading() As Boolean
        Get
            Return m_ExecuteMultipleRead
        End Get
        Set(ByVal value As Boolean)
            m_ExecuteMultipleRead = value
        End Set
    End Property
    '' Define if the internal messages will be visible
    Public Property HideInternalMessages() As Boolean
        Get
            Return Me.m_boHideInternalMessages
        End Get
        Set(ByVal value As Boolean)
            Me.m_boHideInternalMessages = value
        End Set
    End Property

    '' Time deviation accepted before ask for an updating of the device
    Public Property TimeDeviationForDeviceTimeUpdtate() As Double
        Get
            Return m_NumberOfMinsToChangeDate
        End Get
        Set(ByVal value As Double)
            m_NumberOfMinsToChangeDate = value
        End Set
    End Property
    '' Define if the device timestamp may be updated when the deviation is too big
    Public Property AllowDeviceTimestamUpdate() As Boolean
        Get
            Return m_AllowDateWhenDeviationIsToBig
        End Get
        Set(ByVal value As Boolean)
            m_AllowDateWhenDeviationIsToBig = value
        End Set
    End Property
    Private Sub onRxDataPacketFunction_Marshal(ByVal TMTC_channel As CSeCommons.CInterfaces.t_CHANNEL, ByVal RxPacket As CSeCommons.CInterfaces.t_CommandInterfaceHandler, ByVal msg As String)
        Me.onRxDataPacketFunction = New onRxDataPacket_MarshalDelegate(AddressOf onRXPacketHandler)
        Dim params() As Object = New Object() {TMTC_channel, RxPacket, msg}
        ' Invoke runs the handler on the UI thread and blocks the interface thread until it
        ' returns. The form's handle must already exist when packets arrive.
        Me.Invoke(Me.onRxDataPacketFunction, params)
    End Sub


    Private Sub onRXPacketHandler(ByVal TMTC_channel As CSeCommons.CInterfaces.t_CHANNEL, ByVal RxPacket As CSeCommons.CInterfaces.t_CommandInterfaceHandler, ByVal msg As String)
    End Sub



    '' Marshal variable


    '' Funzione di chiusura della Form
    Private Sub frmJUST868_ManageRead_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '' We use this piece of code to close eventually open Thread
        If buttExecute.Tag.ToString = "Start" Then
            Me.buttExecute.Tag = "Stop"

            ELSALIN_globals.g_CTraceLog.CloseFormTraceLog(Me)
            If Not IsNothing(Me.m_CInterface) Then
                '' Definisce la nuova interfaccia
                Me.m_CInterface.StopCurrentAction = True
                ' The packet handler is removed before the connection is closed, so no packet is
                ' marshalled to a form that is going away.
                RemoveHandler Me.m_CInterface.onRxDataPacket, AddressOf Me.onRxDataPacketFunction_Marshal

                If Me.m_CInterface.IsConnetted Then
                    Me.m_CInterface.CloseConnection()
                End If

                ' The caller gets OK only when a read status was obtained; any other outcome
                ' returns Cancel.
                If Me.m_boReadStatus Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                End If
                ' Clearing the interface makes every later Nothing check skip it.
                Me.m_CInterface = Nothing
            End If
        Else
            ' Any other Tag means a read is running. The close then requests a stop of the current
            ' action, marks the stop as the user's and keeps the form open.
            e.Cancel = True
            Me.buttExecute.Tag = "Start"
            '' Azzero la variabile di stato lettura
            Me.m_boReadStatus = False
            Me.ConsoleMessage(MLString.ml_string(1772, "Operatore ferma la lettura..."), False, Nothing, False, Nothing)
            If Not IsNothing(Me.m_CInterface) Then
                Me.m_CInterface.StopCurrentAction = True
            End If
            '' Questa operazione ferma la letteur per bene
            Me.m_stopByUser = True
            Me.Stop_AdvancedReadInfoPannel()
        End If
    End Sub

    '' Usato per fermare il thread di associazione

    Private Sub Stop_AdvancedReadInfoPannel()
        ' Stopping the timer first keeps the countdown from updating controls that are being
        ' hidden.
        Me.tmrWaitAssociation.Enabled = False

        Me.prbWaitAssociation.Enabled = False
        Me.prbWaitAssociation.Visible = False
        Me.lblAssociationSecondsLeft.Visible = False
        ' The interface choice is enabled again only after the association wait ends.
        Me.cboInterfaceList.Enabled = True

        ' The log link is shown only in debug mode.
        If ELSALIN_globals.g_MODE_DEBUG Then
            Me.buttShowLog.Visible = True
            Me.buttShowLog.Enabled = True
        End If

        Call EnableLabel()
    End Sub

    ''' <summary>
    ''' Shared, so the change log can be read without creating the form.
    ''' </summary>
    Public Shared ReadOnly Property ChangeLog() As String
        Get
            Return My.Application.Info.Title.ToString + vbCrLf + vbCrLf + My.Resources.ChangeLog_JUST868_ReadComplete
        End Get
    End Property

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CRtuDevMng As New CRTUDeviceManager

        '' Apply the default icon
        tlbuttOpenArchieve.Image = My.Resources.LoadgInst
        tsbuttRefreshConnections.Image = My.Resources.ReloadNew
        tsbuttConnectionConfigure.Image = My.Resources.ConfigureNew

        '' Initialize all default register
        CInitRegister.InitRegisters()
        '' Setta la variabile di stato come session in modo tale da poter in seguito scrivere il file di log giusto senza interventi di altro genere
        m_CurrentSession = CInt(Val(CRegistry.GetValue(CRegistry.ERegistry.CURRENT_READ_SESSION)))
        '' Initialize the file of current log
        m_CurrentSession += 1
        Call CRegistry.SetValue(CRegistry.ERegistry.CURRENT_READ_SESSION, m_CurrentSession.ToString)

        '' Check all archive folders
        CRtuDevMng.CheckArchiveFolders()
        '' Read or set the log file name
        m_CurrentLogFile = IO.Path.Combine(DefaultDataFolder, "log_" & m_CurrentSession.ToString("0000") & "_" & GetCurrentDate().ToString("yyyyMMdd_HHmmss") & ".log")
        If IO.File.Exists(m_CurrentLogFile) Then
            m_CurrentLogFile = m_CurrentLogFile & GetCurrentDate().ToString("2.yyyyMMdd_HHmmss") & ".log"
            IO.File.Delete(m_CurrentLogFile)
        End If
        ELSALIN_globals.g_CTraceLog.SetLogFilename = m_CurrentLogFile
        ELSALIN_globals.g_CTraceLog.LogOnFile = True
        ELSALIN_globals.g_CTraceLog.EnableLogging = True

        '' Apply the settings
        Me.m_CInterface.TraceLogConfiguration(m_CurrentLogFile, True, True)

        '' Set the title
        Me.Text = MLString.ml_string(1654, "Lettura avanzata") & " - Ver: " & Me.ProductVersion.ToString
        '' Verifica messaggio MODE_DEBUG
        If (ELSALIN_globals.g_MODE_DEBUG) Then
            Me.Text &= " - DEBUG VERSION"
        End If
        ' The SUPERUSER mark is added after the DEBUG mark, so both can appear together.
        If (ELSALIN_globals.g_MODE_SUPERUSER) Then Me.Text &= " (SUPERUSER)"

        '' Leggo il valore di forzatura
        '' Assumo sempre che l'interfaccia la prenda sempre, anche automaticamente e sia connessa!!
        m_ForcedInterface = CInt(Val(CRegistry.GetValue(CRegistry.ERegistry.ForzaInterfaccia)))
        '' Verifico se si deve forzare l'interfaccia oppure no!
        If m_ForcedInterface = 0 Then
            '' Leggo se devo forzare l'interfaccia!
            m_boForceInterface = False
        Else
            ' Leggo se devo forzare l'interfaccia!
            m_boForceInterface = True
        End If
        ' The default port and the forcing values must be read before the interface list is
        ' filled, because the refresh uses them to choose the entry.
        m_InterfaceDefaultPort = CRegistry.GetValue(CRegistry.ERegistry.ComUsbPorta).ToString
        CInterfaces.RefreshConnectionsPannel(Me.m_boForceInterface, Me.m_ForcedInterface, CInterfaces.t_INTERFACE_PORT.JUST_PROTOCOL, Me.m_ComList, Me.cboInterfaceList, Me.m_InterfaceDefaultPort, False, False)

        '' Enable the refresh
        Me.timerUpdateStatusBar.Enabled = True
        '' Mostra/nasconde il mostra log
        If (ELSALIN_globals.g_MODE_DEBUG) Then
            Me.tsbShowLog.Visible = True
            Me.tsbExportLetture.Visible = True
            Me.chkClearFailure.Visible = True
        Else
            Me.tsbShowLog.Visible = False
            Me.tsbExportLetture.Visible = False
            Me.chkClearFailure.Visible = False
        End If
        ' In automatic mode the read runs from Load itself, before the form's first normal paint.
        If m_ExecuteAutomaticRead Then
            If Me.m_ExecuteMultipleRead Then
                Me.MultiReadingExecution()
            Else
                '' Show the current Form as the main one
                System.Windows.Forms.Application.DoEvents()
                Me.BringToFront()
                ' The form is made visible before the read so the status label can be drawn.
                Me.Visible = True
                If Start_GIUSTO_READ_PROCEDURE() Then
                    '' Termina con successo la lettura
                    If CloseAfterAction Then
                        '' Chiude con successo la form
                        System.Windows.Forms.Application.DoEvents()
                        ' DialogResult is set before Close so a caller using ShowDialog receives
                        ' it.
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                Else
                    '' Termina senza leggere
                    Me.ConsoleMessage(MLString.ml_string(1002, "Lettura interrotta"), Not Me.m_boHideInternalMessages, Me.lblStatus, True)
                    ' The form closes with Cancel after an interrupted read only when
                    ' CloseAfterAction is set; otherwise it stays open showing the message.
                    If CloseAfterAction Then
                        System.Windows.Forms.Application.DoEvents()
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel
                        Me.Close()
                    End If
                End If
            End If
        End If

    End Sub
    Private Sub StateReading()
        '' Questa piccola funzione mi permette di mostrare lo stato durante le operazioni di lettura
        Do While (m_StopReadingThreadActive)
            Me.statusReading.ShowDialog()
            Me.statusReading.Close()
        Loop

    End Sub

End Class
