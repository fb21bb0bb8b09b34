' Performs one complete read of a radio-linked 868 device and fills a t_JUST868_INFO_READ
' structure with everything it collects. ExecuteAdvancedReading first closes any open link. Only
' in radio wake-up start mode does it call ExecuteWakeUpDevice, which parses the PAN ID and
' channel, loads the forced-interface settings via GetValue, opens the port chosen by
' GetSelectedInterface and wakes the device by serial number. With the link up, it reads the
' descriptor, polling time, status, failure logs, metering status, measures and configuration
' table. It then erases the failure log when needed and finishes with a device reset. Every return
' path calls CloseConnectedInterface, which acts on the shared m_CInterface, and the caller learns
' the outcome from the return value and boReadWasOk.
Option Explicit On
Imports SEUTILS.CUtils
Imports SEUTILS.CRegistry

Imports ELSALIN.ELSALIN_SHARED
Imports ELSALIN.CDeviceJUST868

Imports ELSALIN.CDeviceJUST868.E_ERRORS_JUST
Imports CSeCommons
Imports CSeCommons.CTMTC
Imports CSeCommons.CDevice
Imports CSeCommons.CDevice.CMeasures


Partial Public Class CDeviceJUST868
    Inherits CSeCommons.CDevice868

#Region "PUBLIC PROCEDURE\FUNCTION\SUBROUTINE"

    'Gestione della force a meno dell'interface 


#Region "ADVANCE READING PROCEDURE"



    ''' <summary>
    ''' Procedura per leggere tutto il possibile nel dispositivo,
    ''' Questa è da utilizzare per la lettura del sistema nel momento
    ''' in qui il dispositivo dovrà procedere al logout.
    ''' </summary>
    ''' <param name="WORPanID"></param>
    ''' <param name="WORCH"></param>
    ''' <param name="WORSerialNumber"></param>
    ''' <param name="WORPassword"></param>
    ''' <param name="stJUST868InfoRead"></param>
    '''  
    ''' <param name="AllowWakeupOnSerialNumber"></param>
    ''' <param name="StartUpMode"></param>
    ''' <param name="m_boNotRealign">If m_boNotRealign= True the allarms log
    ''' is downloaded and cleaned, without to re-align the status
    ''' At the end of the reading operation the power back off
    ''' </param>
    ''' <param name="m_notAllowUnparaReading">If m_notAllowUnparaReading = True 
    ''' at the end of the reading operation the power back off
    ''' </param>
    ''' <param name="result"></param>
    ''' <param name="LogFolder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecuteAdvancedReading(ByVal WORPanID As String, ByVal WORCH As String, ByVal WORSerialNumber As String, ByVal WORPassword As String, ByRef stJUST868InfoRead As CDeviceJUST868.t_JUST868_INFO_READ,
                                           ByVal AllowWakeupOnSerialNumber As Boolean, ByVal StartUpMode As CDeviceJUST868.e_StartupMode, ByVal m_boNotRealign As Boolean,
                                           ByVal m_notAllowUnparaReading As Boolean, ByRef result As Integer, Optional ByRef LogFolder As String = "") As Boolean

        Dim stTimestamp As SEUTILS.t_TIMESTAMP
        Dim boRealigning As Boolean = False
        Dim boFunctionReturnValue As Boolean
        Dim boAborted As Boolean = False
        Dim boUpdateDate As Boolean = False
        ' Tolerance is in minutes: 60 * 24 * 2 = 2880, two days. It is compared with the absolute
        ' PC-minus-device difference in the date check further down.
        Dim boUpdateDateTollerance As Double = 60 * 24 * 2
        Dim stResetTime As New Date
        Dim stStatus As t_JUST868_TM51_Status = New t_JUST868_TM51_Status
        Dim stDeviceDescriptor As New CDevice.t_PRODUCT_DESCRIPTOR
        Dim au8Buffer() As Byte = Nothing
        Dim stTM_HEADER_INFO As CTMTC.t_TM_HEADER_INFO
        Dim boResultError As e_TMTC_ERRORCODES
        ' Gate for the connection phase. Each step below sets it False on failure and True on
        ' success, and the check after DoEvents decides from it alone whether the read continues.
        Dim m_boTC_1_8_AllowReset As Boolean = True
        Dim CurrentTimeDate As Date

        ' After this assignment, the expression m_boHideInternalMessages = False passed to every
        ' ConsoleMessage call below evaluates to False.
        m_boHideInternalMessages = True
        ' Clears any earlier stop request before a new session starts. CloseConnectedInterface
        ' then drops a link left over from a previous operation, so the wake-up opens its own
        ' connection.
        Me.SetCurrentInterface.UserForceStopAction = False
        CloseConnectedInterface()
        ' boReadWasOk starts False and is set True only after the final reset succeeds. Any early
        ' return therefore leaves the structure marked as not read.
        stJUST868InfoRead.daExecutionDate = Now
        stJUST868InfoRead.ReadProcedures = StartUpMode
        stJUST868InfoRead.boReadWasOk = False
        ' The combo box is local and is not used after this call. The refresh receives the
        ' forced-interface fields and m_ComList, whose entry 0 GetSelectedInterface later takes as
        ' the port to open.
        Dim cmbComPorts As New System.Windows.Forms.ToolStripComboBox
        CInterfaces.RefreshConnectionsPannel(m_boForceInterface, m_ForcedInterface, CInterfaces.t_INTERFACE_PORT.WSL_868, m_ComList, cmbComPorts, m_InterfaceDefaultPort, False, False)
        '-----------------------------------------------------------------
        If StartUpMode = CDeviceJUST868.e_StartupMode.USE_RADIO_WAKEUP Then

            '! Modalita non plug-in 
            If ExecuteWakeUpDevice(WORPanID, WORCH, WORSerialNumber, WORPassword, AllowWakeupOnSerialNumber, result) = False Then
                ' Wake-up failed. Whether result carries an error code depends on where
                ' ExecuteWakeUpDevice stopped: it writes OpenInterface_Fail only for
                ' interface-open and power-level failures. Invalid PAN ID or channel, a failed
                ' close, or a device that is not found leave result unchanged.
                If boAborted = True Then
                    ConsoleMessage(MLString.ml_string(1970, "Operazione annullata dall'operatore..."), m_boHideInternalMessages = False)
                Else
                    ConsoleMessage(MLString.ml_string(3445, "Radio Wakeup da Serial Number, dispositivo non trovato"), m_boHideInternalMessages = False)
                End If
                m_boTC_1_8_AllowReset = False
                CloseConnectedInterface()
                Return False
            Else
                m_boTC_1_8_AllowReset = True
                Console.WriteLine("Connessione con device tutto ok")
            End If
            '
            If m_boTC_1_8_AllowReset = True Then
                '----------------------------------------------
                '-- Read device descriptor and access device --
                '----------------------------------------------

                Me.SetCurrentInterface = m_CInterface
                ' The descriptor read here is the one copied into stJUST868InfoRead after the gate
                ' check. Later firmware and model decisions and the configuration conversion all
                ' depend on it.
                ConsoleMessage(MLString.ml_string(1400, "Accedi a Dispositivo..."), m_boHideInternalMessages = False)
                If (TC_1_3_DeviceDescriptor(stDeviceDescriptor, boResultError, stTimestamp) = False) Then
                    ConsoleMessage(MLString.ml_string(1401, "Accedi a Dispositivo...FALLITO"), m_boHideInternalMessages = False)
                    m_boTC_1_8_AllowReset = False
                Else
                    ConsoleMessage(MLString.ml_string(1402, "Accedi a Dispositivo...OK"), m_boHideInternalMessages = False)
                    m_boTC_1_8_AllowReset = True
                End If
                '-----------------------------------------
                '-- Execute Communication Test          --
                '-------------------------------------

                If m_boTC_1_8_AllowReset = True Then
                    ' The communication test runs only if the descriptor read succeeded. It fills
                    ' stResetTime, which ExecutePolling refreshes again below.
                    ConsoleMessage(MLString.ml_string(1309, "Test Comunicazione..."), m_boHideInternalMessages = False)
                    Me.SetCurrentInterface = m_CInterface
                    If (TC_1_1_PollingTest(stResetTime, boResultError, False) = False) Then
                        m_boTC_1_8_AllowReset = False
                        ConsoleMessage(MLString.ml_string(1316, "Test Comunicazione...FALLITO"), m_boHideInternalMessages = False)
                    Else
                        m_boTC_1_8_AllowReset = True
                        ConsoleMessage(MLString.ml_string(1311, "Test Comunicazione...OK"), m_boHideInternalMessages = False)
                    End If
                End If
            End If

        Else
            ' Any start mode other than USE_RADIO_WAKEUP is rejected before a connection is
            ' attempted.
            ConsoleMessage(MLString.ml_string(3446, "Selected an invalid method for execute the connection with GIUSTO"), m_boHideInternalMessages = False)
            CloseConnectedInterface()
            Return False
        End If


        ' Lets the UI process pending messages before the long blocking sequence of device
        ' commands continues.
        Application.DoEvents()
        If m_boTC_1_8_AllowReset = False Then
            ' On a failed connection phase the descriptor is discarded and is not stored in the
            ' result.
            stDeviceDescriptor = Nothing
            CloseConnectedInterface()
            Return False
        Else
            ' Stored before any further reads, because the debug-failure firmware check and
            ' ConvertByteArray_TO_CONFIGTABLE read the descriptor from stJUST868InfoRead rather
            ' than from the local variable.
            stJUST868InfoRead.stDeviceDescriptor = stDeviceDescriptor  '! Nella lettura avanzata è necessaria
            '----------------------------------------------------
            '-- Execute Polling Test for detect Comunication ---
            '-------------------------------------------------
            If (ExecutePolling(stResetTime) = False) Then
                ' The boResultError appended to the message is whatever the last TC call left in
                ' it, since ExecutePolling does not receive that variable.
                ConsoleMessage(MLString.ml_string(1405, "Polling test Failed... due to ") & boResultError.ToString,
                               m_boHideInternalMessages = False)
                CloseConnectedInterface()
                Return False
            End If
            ' dsDiff is PC time minus device time. For example, a device clock three days behind
            ' gives +4320 minutes, which exceeds the 2880-minute tolerance.
            stJUST868InfoRead.daDeviceTimestamp = stResetTime
            CurrentTimeDate = Now
            Dim dsDiff As TimeSpan = CurrentTimeDate.Subtract(stJUST868InfoRead.daDeviceTimestamp)
            '------------------------------------
            '-- Execute TC_5_, get status      --
            '------------------------------------
            ConsoleMessage(MLString.ml_string(1346, "Leggi lo stato del Dispositivo..."), m_boHideInternalMessages = False)
            'aggiunto il 28-01-09
            If IsAnHcaPowerSave(stDeviceDescriptor, m_Brand) Then
                ' On HCA power-save devices a one-byte buffer is sent with the status request. For
                ' any other device au8Buffer is still Nothing when TC_5_1_GetStatus is called.
                ReDim au8Buffer(0)
                au8Buffer(0) = 89 ' bit0=1->abilita accensione in modo Anticipato 
            End If
            '
            If TC_5_1_GetStatus(&HFF, &HFF, stStatus, au8Buffer, boResultError,) = False Then
                ConsoleMessage(MLString.ml_string(1345, "Leggi lo stato del Dispositivo...ERRORE!"), m_boHideInternalMessages = False)
                CloseConnectedInterface()
                Return False
            Else
                ConsoleMessage(MLString.ml_string(1347, "Leggi lo stato del Dispositivo...OK!"), m_boHideInternalMessages = False)
                stJUST868InfoRead.stStatus.boPreset = True
                stJUST868InfoRead.stStatus.downloadDate = GetCurrentDate()
                stJUST868InfoRead.stStatus.au8Buffer = au8Buffer
                stJUST868InfoRead.stStatus.stStatusJUST868 = stStatus
                ' WOR is the sum of invalid and valid wake-ups from WOR. For example, 3 invalid
                ' plus 12 valid gives 15.
                stJUST868InfoRead.WOR = stStatus.u16NumberOfInvalidWakeUpfromWOR + stStatus.u16NumberOfWakeFromWOR
                'Altrimenti si salva sempre come NON PARAMETRIZZATO
                If m_boNotRealign = False Then
                    ' boPrimoBit stays True unless CBIT is non-zero. In that case bit 14 of CBIT
                    ' decides it: CBIT = &H4000 (16384) sets bit 14, so boPrimoBit becomes False
                    ' and m_boNotRealign becomes True. CBIT = 1 leaves bit 14 clear, so
                    ' m_boNotRealign stays False.
                    Dim boPrimoBit As Boolean
                    Dim BitArray As Collections.BitArray
                    boPrimoBit = True
                    'C_BIT 
                    If stJUST868InfoRead.stStatus.stStatusJUST868.u16CBIT <> 0 Then
                        BitArray = New Collections.BitArray(New Integer() {stJUST868InfoRead.stStatus.stStatusJUST868.u16CBIT})
                        boPrimoBit = BitArray(14) = False
                    End If
                    'Questa è la condizione per abilitare operazioni di reset nel dispositivo.
                    m_boNotRealign = boPrimoBit = False
                End If 'm_boNotRealign = False Then

                Dim m_ErrorMessage As String = String.Empty
                Dim m_ErrorMsg As String = MLString.ml_string(1677, "Impossibile eseguire la lettura avanzata.")
                Dim m_boNotCompatibleCondition As Boolean = False
                'Introdotti Gli stati di Unparametrizato
                'Scala Unità ed Added Change Main
                If stStatus.u8ApplicationState = e_OPERATIVE_MODES.UNPARAMETRIZED Then
                    m_ErrorMessage = MLString.ml_string(1676, "Dispositivo non parametrizzato")
                    m_boNotCompatibleCondition = True
                ElseIf stStatus.u8ApplicationState = e_OPERATIVE_MODES.UNIT_SCALE Then

                    m_ErrorMessage = MLString.ml_string(1758, "Dispositivo in Scala Unità")
                    m_boNotCompatibleCondition = True
                End If

                If m_boNotCompatibleCondition = True AndAlso m_notAllowUnparaReading = True Then
                    ' The message box blocks until the operator closes it. A final reset is then
                    ' attempted and False is returned whether or not the reset succeeds, so no
                    ' data beyond the status is collected.
                    MsgBox(String.Format("{0}{2}{2}{1}", m_ErrorMessage, m_ErrorMsg, vbCrLf))
                    ' si esegue un reset finale   
                    'Non disabilitare il reset
                    ConsoleMessage(MLString.ml_string(1377, "Esegui reset finale..."), m_boHideInternalMessages = False)
                    If TC_1_6_ResetDevice(stResetTime, 99, False) = False Then
                        ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), m_boHideInternalMessages = False)
                    Else
                        ConsoleMessage(MLString.ml_string(1358, "Esegui reset Finale...OK!"), m_boHideInternalMessages = False)
                    End If
                    CloseConnectedInterface()
                    Return False
                End If
                ' boRealigning is still False at this point, so from here m_boNotRealign equals
                ' g_MODE_DEBUG.
                m_boNotRealign = boRealigning Or g_MODE_DEBUG
                ' The date check runs only when boUpdateDate is True and the clocks differ by more
                ' than 2880 minutes. Even then the device time is written only in the OPERATIVE
                ' state. In other states only boWarningInvalidDate is raised and the state is
                ' logged.
                If boUpdateDate = True Then
                    '----------------------------------------
                    '--- Execute TC_10_10_check for date  ---
                    '----------------------------------------
                    ConsoleMessage(MLString.ml_string(1398, "Verifica data nel dispositivo..."), m_boHideInternalMessages = False)
                    If Math.Abs(dsDiff.TotalMinutes) > boUpdateDateTollerance Then
                        ConsoleMessage("Forza aggiornamento della data nel dispositivo...", m_boHideInternalMessages = False)
                        stJUST868InfoRead.boWarningInvalidDate = True
                        If stJUST868InfoRead.stStatus.stStatusJUST868.u8ApplicationState = e_OPERATIVE_MODES.OPERATIVE Then
                            ' A failed time write aborts the whole read, unlike the non-operative
                            ' case, which continues.
                            If TC_10_10_SetSystemTime(GetCurrentDate(), stTimestamp, boResultError) = False Then
                                ConsoleMessage("Forza aggiornamento della data nel dispositivo... FAILED", m_boHideInternalMessages = False)
                                CloseConnectedInterface()
                                Return False
                            Else
                                ConsoleMessage("Forza aggiornamento della data nel dispositivo... OK", m_boHideInternalMessages = False)


                                ' After a successful time write, dsDiff is recomputed to roughly
                                ' zero, because both operands are taken from Now.
                                CurrentTimeDate = Now
                                'Asegno alla differenza di tempo zero
                                dsDiff = CurrentTimeDate.Subtract(Now)
                            End If
                        Else
                            ConsoleMessage(MLString.ml_string(1408, "Dispositivo in Stato ") _
                                          & stJUST868InfoRead.stStatus.stStatusJUST868.u8ApplicationState.ToString _
                                          & MLString.ml_string(1409, " La data non può essere modificata"), m_boHideInternalMessages = False)
                        End If
                    End If
                End If
                'Array per contenere lista delle failure
                Dim stLocalFailure() As t_FAILURE = Nothing

                ' The failure log is downloaded when the status reports last failures or when CBIT
                ' is non-zero. A failed download aborts the read.
                If (ThereIsFailure(stStatus.stLastFailures) Or stStatus.u16CBIT > 0) Then
                    ConsoleMessage(MLString.ml_string(1411, "Leggi le Failure del Dispositivo... "), m_boHideInternalMessages = False)
                    '-----------------------------------------
                    '--- Execute TC_5_3, get last failure  ---
                    '-----------------------------------------
                    If ExecuteDownloadFailures(stDeviceDescriptor, stLocalFailure, False) = False Then
                        ConsoleMessage(MLString.ml_string(1412, "Leggi le Failure del Dispositivo...FAILED"), m_boHideInternalMessages = False)
                        CloseConnectedInterface()
                        Return False
                    Else
                        ConsoleMessage(MLString.ml_string(1413, "Leggi le Failure del Dispositivo... OK!"), m_boHideInternalMessages = False)
                        stJUST868InfoRead.stFailureNotReAligned.downloadDate = GetCurrentDate()
                        stJUST868InfoRead.stFailureNotReAligned.boPresent = True
                        stJUST868InfoRead.stFailureNotReAligned.stFailures = stLocalFailure
                    End If
                Else
                    ' No failures reported: stLocalFailure is still Nothing here, so stFailures is
                    ' stored as Nothing.
                    stJUST868InfoRead.stFailureNotReAligned.boPresent = False
                    stJUST868InfoRead.stFailureNotReAligned.stFailures = stLocalFailure
                End If

                '! il download delle failure di debug e eseguito solamente quando le condizioni contenute 
                '! in questo if vengono rispettate.
                If m_boDownloadDebugFailure Then
                    ' The debug log is read only when m_boDownloadDebugFailure is set and firmware
                    ' revision is at least 8. If the flag is set but the revision is lower,
                    ' stDebugFailureNotReAligned keeps whatever the caller passed in.
                    If ((stJUST868InfoRead.stDeviceDescriptor.FW_Ver >= 0) And (stJUST868InfoRead.stDeviceDescriptor.FW_Rev >= 8)) Then
                        Dim stLocalDebugFailure() As t_FAILURE = Nothing
                        ConsoleMessage("Leggi Debug Failure Log... ", m_boHideInternalMessages = False)
                        ' The same download routine as the normal failure log, called with its
                        ' last argument True instead of False.
                        If ExecuteDownloadFailures(stDeviceDescriptor, stLocalDebugFailure, True) = False Then
                            ConsoleMessage("Leggi Debug Failure Log...FAILED", m_boHideInternalMessages = False)
                            CloseConnectedInterface()
                            Return False
                        End If
                        ConsoleMessage("Leggi Debug Failure Log...OK", m_boHideInternalMessages = False)
                        stJUST868InfoRead.stDebugFailureNotReAligned.downloadDate = GetCurrentDate()
                        stJUST868InfoRead.stDebugFailureNotReAligned.boPresent = True
                        stJUST868InfoRead.stDebugFailureNotReAligned.stFailures = stLocalDebugFailure
                    End If
                Else
                    stJUST868InfoRead.stDebugFailureNotReAligned.boPresent = False
                    stJUST868InfoRead.stDebugFailureNotReAligned.stFailures = Nothing

                End If
                ' Metering status is read after the failure logs. au8Buffer is reused here, and
                ' the same variable is passed again to ReadConfiguration below.
                Dim stLocalRegisters As CDeviceJUST868.t_JUST868_TM50_MeasureStatus
                ConsoleMessage(MLString.ml_string(1414, "Leggi Stato delle Misure del Dispositivo..."), m_boHideInternalMessages = False)
                'le misure devono essere realineate
                stLocalRegisters = New CDeviceJUST868.t_JUST868_TM50_MeasureStatus
                If TC_5_0_GetMeteringStatus(stLocalRegisters, au8Buffer, boResultError, stTM_HEADER_INFO,) = False Then
                    ConsoleMessage(MLString.ml_string(3447, "Leggi Stato delle Misure del Dispositivo...FAILED"), m_boHideInternalMessages = False)
                    CloseConnectedInterface()
                    Return False
                Else
                    ConsoleMessage(MLString.ml_string(3448, "Leggi Stato delle Misure del Dispositivo...OK!"), m_boHideInternalMessages = False)
                    stJUST868InfoRead.stMeteringStatus.boPreset = True
                    stJUST868InfoRead.stMeteringStatus.downloadDate = GetCurrentDate()
                    stJUST868InfoRead.stMeteringStatus.au8Buffer = au8Buffer
                    stJUST868InfoRead.stMeteringStatus.stRegisters = stLocalRegisters
                    Dim ListOfDailyMeasures As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
                    Dim ListOfMontlyMeasures As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
                    Dim PeriodMeasure As New t_JUST868_PERIODIC_CONSUMPTION
                    Dim DailyMeasure As New t_DAILY_MEASURES

                    'Modificato il 28-11-08
                    If ((stDeviceDescriptor.FW_Ver >= 0) And (stDeviceDescriptor.FW_Rev >= 8)) _
                      OrElse (GetModelNameFromProdDescription(stDeviceDescriptor, CDevice.brand.ZENBETO_JUST) = GIUSTO100N_DEVICE_STRING _
                      Or GetModelNameFromProdDescription(stDeviceDescriptor, CDevice.brand.ZENBETO_JUST) = GIUSTO100NE_DEVICE_STRING _
                      Or GetModelNameFromProdDescription(stDeviceDescriptor, CDevice.brand.ZENBETO_JUST) = CONTO100N_DEVICE_STRING _
                      Or GetModelNameFromProdDescription(stDeviceDescriptor, CDevice.brand.ZENBETO_JUST) = CONTO100NE_DEVICE_STRING) _
                    Then
                        ConsoleMessage(MLString.ml_string(1996, "Leggi Misure..."), m_boHideInternalMessages = False)
                        If ExecuteDownloadConsumption_FW_0_8(stDeviceDescriptor, 18, True, True, ListOfDailyMeasures, ListOfMontlyMeasures, boResultError) = False Then
                            ConsoleMessage(MLString.ml_string(3449, "Leggi Misure...FAILED"), m_boHideInternalMessages = False)
                            CloseConnectedInterface()

                            Return False
                        Else
                            stJUST868InfoRead.stMisure.downloadDate = GetCurrentDate()
                            stJUST868InfoRead.stMisure.boPreset = True
                            stJUST868InfoRead.stMisure.Version = 2
                            ConsoleMessage(MLString.ml_string(3450, "Leggi Misure...OK"), m_boHideInternalMessages = False)
                        End If
                    Else
                        ConsoleMessage(MLString.ml_string(3451, "Leggi Misure nel calendario...!"), m_boHideInternalMessages = False)
                        If JUST868_ExecuteDownloadMeasures(stDeviceDescriptor, PeriodMeasure, DailyMeasure) = False Then
                            ConsoleMessage(MLString.ml_string(3452, "Leggi Misure nel calendario...FAILED!"), m_boHideInternalMessages = False)
                            CloseConnectedInterface()
                            Return False
                        Else
                            stJUST868InfoRead.stMisure.downloadDate = GetCurrentDate()
                            stJUST868InfoRead.stMisure.boPreset = True
                            stJUST868InfoRead.stMisure.Version = 1
                            ConsoleMessage(MLString.ml_string(3453, "Leggi Misure nel calendario...OK!"), m_boHideInternalMessages = False)

                        End If
                    End If
                    ' Both the lists and the calendar structures are stored whichever path ran.
                    ' The pair not filled by that path stays as newly created, so the lists are
                    ' empty or the structures are default.
                    stJUST868InfoRead.stMisure.ListOfDailyMeasuresNotReAligned = ListOfDailyMeasures
                    stJUST868InfoRead.stMisure.ListOfMontlyMeasuresNotReAligned = ListOfMontlyMeasures

                    stJUST868InfoRead.stMisure.DailyMeasure = DailyMeasure
                    stJUST868InfoRead.stMisure.PeriodMeasure = PeriodMeasure
                    ' Both counters start at 0, are passed to ReadConfiguration and are not read
                    ' afterwards in this method.
                    Dim u16PointInTable As UShort = 0
                    Dim u16PointUnitScale As UShort = 0

                    '-----------------------------
                    ' Read Configuration Table --
                    ' -----------------------------
                    ConsoleMessage(MLString.ml_string(1420, "Download Configuration Table..."), m_boHideInternalMessages = False)

                    ' A failed table download aborts the read. A failed conversion of the
                    ' downloaded bytes at the next step is only logged, leaving stConfig
                    ' unconverted while the raw buffer is kept.
                    If ReadConfiguration(stDeviceDescriptor, u16PointInTable, u16PointUnitScale, 0, au8Buffer, boResultError) = False Then
                        ConsoleMessage(MLString.ml_string(1421, "Download Configuration Table...Failed"), m_boHideInternalMessages = False)
                        CloseConnectedInterface()
                        Return False
                    End If
                    stJUST868InfoRead.stConfiguration.downloadDate = GetCurrentDate()
                    stJUST868InfoRead.stConfiguration.boPreset = True
                    stJUST868InfoRead.stConfiguration.au8Buffer = au8Buffer

                    If ConvertByteArray_TO_CONFIGTABLE(stJUST868InfoRead.stDeviceDescriptor, stJUST868InfoRead.stConfiguration.au8Buffer, stJUST868InfoRead.stConfiguration.stConfig) = False Then
                        ConsoleMessage(MLString.ml_string(1423, "Configurazione del dispositivo non disponibile!"), m_boHideInternalMessages = False)
                    End If

                    '-- Cancella la tabella delle anomalie --
                    If ThereIsFailure(stStatus.stLastFailures) Then            '! c'è stata almeno una anomalia

                        ConsoleMessage(MLString.ml_string(1550, "Cancella Tabella Anomalie..."), m_boHideInternalMessages = False)
                        If TC_1_9_EraseConfigTable(JUST_TABLES_TYPE.FAILURE_LOG, 99, 65535) = False Then
                            ConsoleMessage(MLString.ml_string(1551, "Cancella Tabella Anomalie...ERRORE"), m_boHideInternalMessages = False)
                            CloseConnectedInterface()
                            Return False
                        Else
                            ConsoleMessage(MLString.ml_string(1552, "Cancella Tabella Anomalie...OK"), m_boHideInternalMessages = False)
                        End If
                    End If    '! if ThereIsFailure(stJUSTState) then

                    ' si esegue un reset finale   
                    'Non disabilitare il reset
                    ConsoleMessage(MLString.ml_string(1360, "Esegui reset Finale..."), m_boHideInternalMessages = False)
                    ' The final reset runs on every path that reached this point. If it fails, the
                    ' collected data stays in stJUST868InfoRead but boReadWasOk remains False and
                    ' the function returns False.
                    If TC_1_6_ResetDevice(stResetTime, 99, False) = False Then
                        ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), m_boHideInternalMessages = False)
                        CloseConnectedInterface()
                        boFunctionReturnValue = False
                    Else
                        ConsoleMessage(MLString.ml_string(3454, "Esegui reset Finale...OK!"), m_boHideInternalMessages = False)
                        '=================================================
                        stJUST868InfoRead.boReadWasOk = True
                        ConsoleMessage(MLString.ml_string(1396, "Lettura Completata con successo"), m_boHideInternalMessages = False)

                        RealignStructure(stJUST868InfoRead)
                        CloseConnectedInterface()
                        '=================================================
                        boFunctionReturnValue = True
                    End If

                End If
            End If
        End If
        ' Only the final-reset branches reach this line. Every other path has already returned
        ' False, so the value here is the reset outcome.
        Return boFunctionReturnValue
    End Function


#End Region

#End Region

#Region "PRIVATE PROCEDURE\FUNCTION\SUBROUTINE"



    ''' <summary>
    ''' Sets StopCurrentAction whenever m_CInterface exists, even if not connected, but closes the
    ''' connection only when it reports connected. It does nothing when m_CInterface is Nothing and
    ''' always returns True.
    ''' </summary>
    Private Function CloseConnectedInterface() As Boolean
        If Not IsNothing(m_CInterface) Then
            m_CInterface.StopCurrentAction = True
            If m_CInterface.IsConnetted = True Then
                m_CInterface.CloseConnection()
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Validates the PAN ID and channel, loads the forced-interface settings, and closes then
    ''' reopens m_CInterface on the port from GetSelectedInterface. On WSL_868 it sets the radio
    ''' power level, then wakes the device by serial number. The optional error code is written only
    ''' when opening the interface or setting the power level fails.
    ''' </summary>
    Private Function ExecuteWakeUpDevice(txtWORPanID As String, txtWORCH As String, txtWORSerialNumber As String,
                                         txtWORPassword As String, AllowWakeupOnSerialNumber As Boolean,
                                         Optional ByRef m_GIUSTO_READ_PROCEDURE_CommunicationError As Integer = e_GIUSTO_READ_PROCEDURE.Correctly) As Boolean
        ' This node id is stored in m_u16WorDeviceNodeID before the wake-up, which receives that
        ' field rather than the local.
        Dim u16DeviceNodeId As UShort = &HFFFF
        lblStatus.Text = "ciao"
        Dim u16PanId As UShort
        Dim u8Channel As Byte
        Dim SelectedInterface As New CInterfaces.t_PORT_LIST_ENTRY
        '! questo dato viene settato nella pagina SetParamdevice quando questra procedura viene utilizzata per eseguire un reset

        m_u16WorDeviceNodeID = u16DeviceNodeId
        ' Invalid PAN ID or channel text shows a message box and returns False before any
        ' connection change. The error code is not set.
        If Not (ConvertString2NodeId(txtWORPanID, u16PanId)) Then
            MessageBox.Show(MLString.ml_string(1210, "Invalid PanID Value"), m_ApplicationName)
            Return False
        ElseIf Not (ConvertStringToByteValue(txtWORCH, u8Channel)) Then
            MessageBox.Show(MLString.ml_string(1211, "Invalid Channel Value"), m_ApplicationName)
            Return False
        End If

        '! gestione della forzatura dell'interface
        m_ForcedInterface = Val(GetValue(ERegistry.e_ForcedCommunication))
        If m_ForcedInterface = 0 Then
            m_boForceInterface = False
        Else
            m_boForceInterface = True
        End If
        m_InterfaceDefaultPort = GetValue(ERegistry.e_WSL868COMPort).ToString

        ' Any existing connection is closed before opening, and a failed close returns False
        ' without an error code.
        If (m_CInterface.Execute_CloseConnection(True, False) = False) Then
            Return (False)
        End If
        ' No usable port entry, or a failed open, reports OpenInterface_Fail to the caller through
        ' the ByRef parameter.
        If (GetSelectedInterface(SelectedInterface) = False) Then
            m_GIUSTO_READ_PROCEDURE_CommunicationError = e_GIUSTO_READ_PROCEDURE.OpenInterface_Fail
            Return (False)
        End If
        If (m_CInterface.Execute_OpenConnection(SelectedInterface, True, True) = False) Then
            m_GIUSTO_READ_PROCEDURE_CommunicationError = e_GIUSTO_READ_PROCEDURE.OpenInterface_Fail
            Return (False)
        End If

        ' The power level is set only on a WSL_868 interface. On failure the operator is told to
        ' unplug the key and retry, and OpenInterface_Fail is reported.
        If SelectedInterface.InterfaceType = CInterfaces.t_INTERFACE_PORT.WSL_868 Then
            If m_CInterface.WSL868Interface.WSL868_SetPowerLevel(m_RadioPowerLevel, 4000) = False Then
                MessageBox.Show(MLString.ml_string(1194, "Connessione ") & m_CInterface.CurrentInterface.ToString & _
                                MLString.ml_string(677, " Fallita") & vbCrLf & _
                                MLString.ml_string(1773, "Scollegare la chiavetta e ripetere l'operazione") & vbCrLf, _
                                                   m_ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                m_GIUSTO_READ_PROCEDURE_CommunicationError = e_GIUSTO_READ_PROCEDURE.OpenInterface_Fail
                Return (False)
            End If
        End If
        Console.WriteLine(" Fine set power level")

        ' The wake-up uses the parsed PAN ID and channel and the same power level for both power
        ' arguments. On failure a message box is shown here, and the caller then logs its own
        ' "device not found" message.
        If Not (m_CInterface.Execute_WakeUpFromSerialNumber(AllowWakeupOnSerialNumber, _
                                                                txtWORSerialNumber, m_u16WorDeviceNodeID, False, False, _
                                                                txtWORPassword, False, False, _
                                                                u16PanId, u8Channel, m_RadioPowerLevel, m_RadioPowerLevel, lblStatus, 0)) Then

            MessageBox.Show("Radio Wakeup from Serial Number don't find the device")
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Takes entry 0 of m_ComList.PortList as the port. Any exception while reading it returns
    ''' False, and ComEntry is left as passed.
    ''' </summary>
    Private Function GetSelectedInterface(ByRef ComEntry As CInterfaces.t_PORT_LIST_ENTRY) As Boolean
        Dim intDefaultInterface As CInterfaces.t_INTERFACE_PORT = CInterfaces.t_INTERFACE_PORT.WSL_868
        Try
            ComEntry = m_ComList.PortList(0)
        Catch ex As Exception
            Return (False)
        End Try

        ' verifica se l'interface è forzata
        If m_boForceInterface = True Then
            ComEntry.InterfaceType = intDefaultInterface
            ComEntry.Description = "Contoso - WSL868 Serial Link (COM4)"
            ComEntry.Number = "COM4"
        End If
        Return True
    End Function


#End Region

End Class
