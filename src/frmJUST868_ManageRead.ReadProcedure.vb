Imports System.IO
Imports System.IO.FileInfo
Imports System.Threading

Imports ELSALIN.CTypesJust868

Imports CSeCommons
Imports SEUTILS

Partial Public Class frmJUST868_ManageRead
    Inherits Form

    '***************************************************************************************************************************
    ' METODI SPECIFICI PER FUNZIONAMENTO PER LETTURA MULTIPLA
    ' ATTENZIONE: non interagiscono con broker Giusto e pertanto non possono essere usati in ambiente GIUSTO
    ' Modificata l'esecuzione della lettura nel ambito multiplo dispositivo
    '***************************************************************************************************************************

    ''' <summary>
    '''  Run connection/reading on multiple devices
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MultiReadingExecution()

        '******
        ' attivazione flags specifici per Lettura - Loop - Dispositivi 
        HideInternalMessages = True   ' disable messages 
        ' These settings make the form invisible and self-closing for the device loop. No message
        ' boxes should come from the single-reading code paths.
        CloseAfterAction = True       ' close form at end reading 
        Opacity = 0                   ' trasparent form - non visibile 
        ShowInTaskbar = False      ' non presente su taskbar 
        MaximizeBox = False               ' non permettere maximize 
        StartPosition = FormStartPosition.CenterParent

        '************** FINE PER LOOP DI LETTURA

        ' blocco singolo comando st uso
        Dim MyDev868 As New CDeviceJUST868
        Console.WriteLine(MyDev868.SetCurrentInterface.UserForceStopAction)
        ' risultato conn 1 
        Dim stInfoRead As New CDeviceJUST868.t_JUST868_INFO_READ
        stInfoRead = Nothing
        '****  ciclo letture  ******

        ' pulisco lista letture precedenti
        m_listAdvancedReadings = Nothing
        For Each Thedevice In SerialNumbers
            '*
            '* inizializzo la finsstra con lo stato
            statusReading = New dlgStateReading
            statusReading.Text = "Lettura Avanzata"
            statusReading.readStatus.Text = "Lettura in corso:"
            ' mostro l'id del device in lettura nella maschera stati
            statusReading.idDevice.Text = Thedevice
            '' posizioniamola al centro
            statusReading.StartPosition = FormStartPosition.CenterScreen

            ' The status dialog runs on its own thread, because the reading below blocks this
            ' thread until the device answers or gives up.
            Dim StateReadingThread As New Threading.Thread(AddressOf StateReading)
            m_StopReadingThreadActive = True
            StateReadingThread.Start()
            ' The status dialog disables the other forms before it creates its window: this thread
            ' touches them again only after that.
            Do Until statusReading.IsHandleCreated
                Thread.Sleep(10)
            Loop

            ' Lets pending window messages run so that the form and the status dialog can paint
            ' before the blocking read.
            Application.DoEvents()

            ' il form padre lo porta in cim alla pila dei form del sistema
            Me.BringToFront()
            Me.Visible = True
            Dim AdvancedReadRetries As Integer = 0
            ' Every device in the list is opened with radio wake-up. Association is never tried in
            ' the multiple-reading path.
            Dim StartupMode As CDeviceJUST868.e_StartupMode = CDeviceJUST868.e_StartupMode.USE_RADIO_WAKEUP
            Dim boPanStatusIsOk As Boolean = False

            ' se dispositivo connesso effettuati lettura - altrimenti devo fare associazione prima 
            Dim boReadOutcomes As Boolean = MyDev868.ExecuteAdvancedReading(txtWORPanID.Text, txtWORCH.Text, Thedevice, _
                                              BuildingPassword, stInfoRead, True, StartupMode, _
                                              False, boPanStatusIsOk, AdvancedReadRetries, "")

            ' The status thread ends its loop and its dialog closes on its own thread (aborting a thread
            ' that runs a dialog breaks the windowing under Mono). Join waits until it has ended; only
            ' then does the next device create its own status dialog and thread.
            m_StopReadingThreadActive = False
            statusReading.Invoke(New MethodInvoker(AddressOf statusReading.Close))
            StateReadingThread.Join()

            If boReadOutcomes Then

                '* chiudo la finestra
                If CloseAfterAction Then
                    Application.DoEvents()
                    DialogResult = Windows.Forms.DialogResult.OK
                    Close()
                End If

                '* gestisco strttura lettura e archivio 
                ' Aggiorno risultati letti nel CACHE
                If m_listAdvancedReadings Is Nothing Then m_listAdvancedReadings = New Dictionary(Of String, CDeviceJUST868.t_ADVANCED_READING)
                Dim stRead868 As New CDeviceJUST868.t_ADVANCED_READING
                stRead868 = Nothing
                ReadInfo = stInfoRead
                stRead868.daylimeasure = GetDailyMeasure
                stRead868.Heater_ChangePeriodDay = Heater_ChangePeriodDay
                stRead868.Heater_ChangePeriodMonth = Heater_ChangePeriodMonth
                'aggiorno risultato letto
                m_listAdvancedReadings.Add(Thedevice, stRead868)

                ' lettura interrotta
            Else
                MessageBox.Show(MLString.ml_string(1002, "Lettura interrotta"))
                If CloseAfterAction Then
                    Application.DoEvents()
                    DialogResult = Windows.Forms.DialogResult.Cancel
                    Close()
                End If
            End If

        Next
        ' Also cleared when SerialNumbers is empty and the loop body never runs.
        m_StopReadingThreadActive = False
    End Sub

    ''' <summary>
    ''' Effettua stampa su  trace log, label ed eventulmante MSG BOX
    ''' accumula messaggio log e visualizza su console
    ''' </summary>
    ''' <param name="message"></param>
    ''' <param name="boMsgBox"></param>
    ''' <param name="lbl"></param>
    ''' <remarks></remarks>
    Private Sub ConsoleMessage(ByVal message As String, Optional ByVal boMsgBox As Boolean = False, Optional ByRef lbl As Label = Nothing, _
                               Optional ByVal boIsTMTCPacket As Boolean = False, Optional ByVal au8Payload() As Byte = Nothing)

        If Not IsNothing(lbl) Then
            lbl.Visible = True
            lbl.Text = message
            ' The label is repainted at once, because the caller usually keeps the UI thread busy
            ' until the action ends.
            lbl.Refresh()
        End If

        ' Without a trace log, nothing is logged and no message box appears, even when boMsgBox is
        ' True.
        If Not IsNothing(g_CTraceLog) Then
            Dim CombinedName As String
            If IsNothing(m_CInterface) Then
                ' With no interface, the log entry has an empty port name.
                CombinedName = ""
            Else
                CombinedName = m_CInterface.CommPortName & " " & m_CInterface.CurrentInterface.ToString
            End If
            g_CTraceLog.TraceLogMessage(GetCurrentDate, CombinedName, message, Color.Black, False, Color.White, 0, boIsTMTCPacket, au8Payload)
            If boMsgBox Then
                MessageBox.Show(message, m_ApplicationName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Modulo che aggiorna lo strip status (SET=C:\test> <timestamp>)da richiamare sempre quando si cambiano valori di stato modulo Giusto
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshStatusBar()
        ' stripconnect
        If IsNothing(m_CInterface) Then
            ' Without an interface, only the error text is shown, and the timestamp is not
            ' updated.
            ttssbConnectionStatus.Text = MLString.ml_string(1104, "Internal Error")
            Return
        End If
        ttssbConnectionStatus.Text = m_CInterface.ConnectionStatus.ToString
        ' While disconnected, the port, PAN and channel fields are cleared instead of showing
        ' stale values.
        Dim oldStatusImage As System.Drawing.Image = ttssbConnectionStatus.Image
        If Not m_CInterface.IsConnetted Then
            ttssbConnectionStatus.Image = My.Resources.not_connected.ToBitmap
            ttssbCOMMport.Text = ""
            ttssbPAN.Text = ""
            ttssbCH.Text = ""
        Else
            '***IMMAGINE
            If m_CInterface.IsConnetted Then
                ttssbConnectionStatus.Image = My.Resources.connected.ToBitmap
            Else
                ttssbConnectionStatus.Image = My.Resources.not_connected.ToBitmap
            End If
            '*** stato connessione
            ttssbConnectionStatus.Text = m_CInterface.ConnectionStatus.ToString
            '*** porta COM5 se attivo
            ttssbCOMMport.Text = "COM: " & m_CInterface.CommPortName
            '*** PAN WSL
            ttssbPAN.Text = "NA: " & "0x" & m_CInterface.CurrentPanID.ToString("X4")
            '*** CH device 
            ttssbCH.Text = "CH: " & "0x" & m_CInterface.CurrentChannel.ToString("X2")
        End If
        If Not IsNothing(oldStatusImage) Then oldStatusImage.Dispose()
        '*** imposto data
        tlslblTimestamp.Text = GetCurrentDate.ToString()
    End Sub

    ''' <summary>
    ''' loop on update label time e lable porte
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub timerUpdateStatusBar_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timerUpdateStatusBar.Tick
        ' Called on every timer tick, so the bar follows connection changes made anywhere in the
        ' form.
        RefreshStatusBar()
    End Sub

    ''' <summary>
    ''' Configurazione della CONessione
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButton7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbuttConnectionConfigure.Click
        Dim C_frmManagerConfiguration As New frmManagerConfiguration(m_CInterface, Me)

        C_frmManagerConfiguration.IsForceInterface = m_boForceInterface
        C_frmManagerConfiguration.ForcedInterface = m_ForcedInterface

        If C_frmManagerConfiguration.ShowDialog = Windows.Forms.DialogResult.OK Then
            If C_frmManagerConfiguration.IsForceInterface Then
                m_boForceInterface = C_frmManagerConfiguration.IsForceInterface
                m_ForcedInterface = C_frmManagerConfiguration.ForcedInterface
            Else
                ' Turning forcing off also resets the forced type to 0 before it is stored.
                m_boForceInterface = False
                m_ForcedInterface = 0
            End If
            ' Stored as the numeric text of the byte value, and read back with Val below.
            CRegistry.SetValue(CRegistry.ERegistry.FORCED_INTERFACE, CStr(CByte(m_ForcedInterface)))   ' Devo convertire in byte altrimenti mappa ASII tabella
        End If
        ' The value is reloaded from the registry whether or not the dialog was confirmed, so the
        ' stored value overrides the one held in memory.
        m_ForcedInterface = CByte(Val(CRegistry.GetValue(CRegistry.ERegistry.FORCED_INTERFACE)))
        CInterfaces.RefreshConnectionsPannel(m_boForceInterface, m_ForcedInterface, _
                      CInterfaces.t_INTERFACE_PORT.USB_WSL_868, m_ComList, _
                      cboInterfaceList, m_InterfaceDefaultPort, False, False)

    End Sub

    ''' <summary>
    ''' Modulo che pulisce tutti gli elementi del Pannello Visualizza letture
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearPannelReadMisure()

        '*** Sezione Device Status 
        lblDeviceFTM_Model.Text = "______"
        ' Placeholder text is put back so that no value from the previous device stays on screen.
        lblDeviceSerialNumber.Text = "________"
        lblDeviceFirmwareVersion.Text = "____________"
        lblDeviceFTM_Model.Visible = False
        lblDeviceSerialNumber.Visible = False
        lblDeviceFirmwareVersion.Visible = False
        Label3.Visible = False
        Label17.Visible = False
        Label18.Visible = False

        lblLastReadValue.Text = ""
        lblLastReadValue.Visible = False

        ' ---------------------------------------------------------------------
        ' sezione download progress widgets
        lblDownloadStatus.Visible = False
        pgbDownloadConfigurations.Visible = False
        lblDownloadConfigurations.Visible = False
        pgbDownloadMisure.Visible = False
        lblDownloadMeasure.Visible = False
        pgbDownloadStatus.Visible = False
        pcbFailurePresent.Visible = False
        lblShowConfigurations.Visible = False
        lblShowStatus.Visible = False
        lblShowMeasure.Visible = False
        panWarningInvalidDate.Visible = False
        panWarningActionFailed.Visible = False
        panWarningUnprotected.Visible = False
        panWarningBadMeasure.Visible = False
        ' ---------------------------------------------------------------------

    End Sub

    ''' <summary>
    '''  GIGCA View after Giusto Retrieve info Order API
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub buttExecuteRead_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttExecute.Click

        Start_GIUSTO_READ_PROCEDURE()

        Exit Sub

    End Sub

    ''' <summary>
    ''' avvia procedura di lettura vista giusto
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Start_GIUSTO_READ_PROCEDURE() As Boolean

        Try
            ' The button Tag holds the state. "Start" begins a read, and any other value is
            ' handled as a stop request.
            If buttExecute.Tag.ToString = "Start" Then

                '* gestisce GUI

                ConsoleMessage(MLString.ml_string(1439, "Lettura dati dal GIUSTO..."), False, Nothing)

                buttExecute.Text = "Stop"
                ' The Tag switches to "Stop" for as long as the read lasts, so a second click on
                ' the same button takes the stop branch.
                buttExecute.Tag = "Stop"
                cboInterfaceList.Enabled = False

                '* gestisce comunicazione

                prbWaitAssociation.Enabled = True
                prbWaitAssociation.Visible = True
                ' The interval is in milliseconds, so the timer ticks once a second.
                tmrWaitAssociation.Interval = 1000
                tmrWaitAssociation.Enabled = True
                lblAssociationSecondsLeft.Visible = True
                '*  gestisce comunicazione
                ' interfaccia STOP Bit a FALSO
                m_stopByUser = False
                ' The stop flags are cleared before the read so that a stop requested during an
                ' earlier read does not end this one at once.
                m_CInterface.stInterfaceInfo.boStopWaiting = False

                ' Estraggo dati installazione e faccio merge con dati dispositivo letto da esecuzione azione lettura
                m_boReadStatus = ExecuteActionRead()

                '* log

                If Not m_boReadStatus Then
                    ConsoleMessage(MLString.ml_string(1440, "Lettura non completata o con problemi!"), False, Nothing)
                Else
                    ConsoleMessage(MLString.ml_string(1441, "Lettura completata con successo!"), False, Nothing)
                End If

                '* gestisce GUI

                buttExecute.Text = MLString.ml_string(1770, "Ripeti lettura")
                ' Set back to "Start" so that the next click runs a new read.
                buttExecute.Tag = "Start"

                '* gestisce comunicazione

                tmrWaitAssociation.Enabled = False
                prbWaitAssociation.Enabled = False
                lblAssociationSecondsLeft.Visible = False
                cboInterfaceList.Enabled = True
                '*
                prbWaitAssociation.Enabled = False
                prbWaitAssociation.Visible = False

            Else '   Fase Stop lettura

                ' The button stays disabled while the stop is handled and is enabled again at the
                ' end of this branch.
                buttExecute.Enabled = False
                buttExecute.Text = MLString.ml_string(1655, "Ripeti lettura")

                buttExecute.Tag = "Start"
                ' A stopped read always reports False to the caller.
                m_boReadStatus = False
                '*  informo che stop action aggiornamento 
                ConsoleMessage(MLString.ml_string(1771, "Operatore ferma la lettura..."), False, Nothing)
                ' STOPPO CONNESSIONE
                If Not IsNothing(m_CInterface) Then
                    ' Both interface flags are raised so that the running action and any later
                    ' wait are ended.
                    m_CInterface.StopCurrentAction = True
                    m_CInterface.UserForceStopAction = True
                End If
                '* gestisce comunicazione
                m_stopByUser = True
                '* rimuove tabot modoifica
                Stop_AdvancedReadInfoPannel()

                buttExecute.Enabled = True
            End If
            Return m_boReadStatus
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)

            ' On an exception, the controls go back to the idle "Start" state so that the form is
            ' not left stuck in "Stop".
            buttExecute.Enabled = True
            buttExecute.Text = MLString.ml_string(1391, "&Inizia Lettura")

            buttExecute.Tag = "Start"
            tmrWaitAssociation.Enabled = False
            prbWaitAssociation.Enabled = False
            prbWaitAssociation.Visible = False
            lblAssociationSecondsLeft.Visible = False
            cboInterfaceList.Enabled = True
            Return m_boReadStatus
        End Try
    End Function

    ''' <summary>
    ''' Popola il pannello con i dati del dispositivo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateDevicePannel(ByVal DeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR)
        Dim obUtils As New CUtils
        ' The model name depends on the brand as well as on the family, type and model codes. The
        ' same name is used again to format the firmware text.
        Dim modelDesc As String = CDevice.GetModelNameFromDTF(DeviceDescriptor.DeviceFamily, _
                                                              DeviceDescriptor.DeviceType, _
                                                              DeviceDescriptor.DeviceModel, m_Brand)
        lblDeviceFTM_Model.Text = modelDesc
        lblDeviceFirmwareVersion.Text = GetMaskedFirmwarePatchAsString(DeviceDescriptor, modelDesc)
        ' Trimmed because the serial number can carry padding spaces from the device descriptor.
        lblDeviceSerialNumber.Text = Trim(DeviceDescriptor.SerialNumber)
        lblDeviceFTM_Model.Visible = True
        lblDeviceSerialNumber.Visible = True
        lblDeviceFirmwareVersion.Visible = True
        Label3.Visible = True
        Label17.Visible = True
        Label18.Visible = True
    End Sub

    ''' <summary>
    ''' pingo 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecutePolling(ByRef DeviceTimestamp As Date) As Boolean
        Dim polingLabel As String = MLString.ml_string(1436, " Polling Test")
        Dim polingRetval As CTMTC.e_TMTC_ERRORCODES = CTMTC.e_TMTC_ERRORCODES.NONE
        Dim returnMsg As String = ""
        Cursor.Current = Cursors.WaitCursor
        Dim TempTM As Date
        Dim DeviceDescriptor As New CDevice.t_PRODUCT_DESCRIPTOR, _
            oDevice As New CDeviceJUST868(DeviceDescriptor)

        ConsoleMessage(MLString.ml_string(1437, "Exectuting a Polling Test on Device... "), False, lblStatus)

        ' The interface must be set on the device object before any TC is sent.
        oDevice.SetCurrentInterface = m_CInterface

        ' The failure message is also shown in a message box, because True is passed to
        ' ConsoleMessage.
        If Not oDevice.TC_1_1_PollingTest(TempTM, polingRetval, False) Then
            returnMsg = MLString.ml_string(1405, "Polling test Failed... due to ") & polingRetval.ToString()
            ConsoleMessage(returnMsg, True, lblStatus)
            Return False
        Else
            returnMsg = MLString.ml_string(1438, "Polling test OK!")
            ConsoleMessage(returnMsg, False, lblStatus)
            ' DeviceTimestamp is written only when the test succeeds. On failure the caller's
            ' value is left unchanged.
            DeviceTimestamp = TempTM
            g_CTraceLog.TraceLogMessage(GetCurrentDate, m_CInterface.CommPortName.ToString, returnMsg, Color.Violet, True, Color.Bisque, 0, False, Nothing)
            Return True
        End If
    End Function

    ''' <summary>
    ''' get current selected interface
    ''' </summary>
    ''' <param name="ComEntry"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectedInterface(ByRef ComEntry As CInterfaces.t_PORT_LIST_ENTRY) As Boolean
        ' interactive connection
        If cboInterfaceList.Text = "" Then
            MessageBox.Show(MLString.ml_string(1256, "Impossibile procedere, Selezionare una Interfaccia"), m_ApplicationName)
            Return False
        End If
        ' get selected interface
        ComEntry = m_ComList.PortList(cboInterfaceList.SelectedIndex)
        If m_boForceInterface Then
            ' When forcing is on, the configured type replaces the type that came with the port
            ' list entry.
            ComEntry.InterfaceType = m_ForcedInterface
        End If
        Return True
    End Function


    ''' <summary>
    ''' Executes a reading vs a channel connected. This action will read all the information not
    ''' stored in the install characterization on the vendor, scale1 and scale2 data mgrs, if necessary
    ''' to grant data coverage even in case of replaced devices by the vendor or adjustments...
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>The channel is supposed to be in an open state</remarks>
    Private Function ExecuteActionRead() As Boolean

        Dim boReturnValue As Boolean
        Dim ComEntry As New CInterfaces.t_PORT_LIST_ENTRY
        Dim txtWarningMsg As String
        Dim rndgen As Random

        Try
            '*************************
            ' pulisce vista misure 06.10.11
            ClearPannelReadMisure()
            '**************
            ' each read starts from an empty record: nothing of the previous device is kept
            m_stDeviceInfoRead = New CDeviceJUST868.t_JUST868_INFO_READ

            ' make sure current target is closed 
            boReturnValue = m_CInterface.Execute_CloseConnection(True, False)

            ' get selected interface
            If Not GetSelectedInterface(ComEntry) Then
                ' -2 marks the failure to select or open an interface. The same code is used for
                ' every connection failure in this method.
                m_GIUSTO_READ_PROCEDURE_CommunicationError = -2
                Return False
            End If

            boReturnValue = m_CInterface.Execute_OpenConnection(ComEntry, True, True)

            If Not boReturnValue Then
                m_GIUSTO_READ_PROCEDURE_CommunicationError = -2
                Return False
            End If

            If ComEntry.InterfaceType = CInterfaces.t_INTERFACE_PORT.USB_WSL_868 Then

                ' Set Interface PowerLevel - Power Level
                If Not m_CInterface.WSL868Interface.WSL868_SetPowerLevel(m_RadioPowerLevel, 4000) Then
                    txtWarningMsg = MLString.ml_string(1194, "Connessione ") & m_CInterface.CurrentInterface.ToString() & MLString.ml_string(677, " Fallita") & vbCrLf
                    txtWarningMsg &= MLString.ml_string(1773, "Scollegare la chiavetta e ripetere l'operazione") & vbCrLf
                    MessageBox.Show(txtWarningMsg, m_ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ConsoleMessage(txtWarningMsg, False, Nothing)
                    m_CInterface.Execute_CloseConnection(True, False)
                    m_GIUSTO_READ_PROCEDURE_CommunicationError = -2
                    Return False
                End If

                If robUseAssociation.Checked Then
                    boReturnValue = JUST868_ExecuteRead_Actions(m_stDeviceInfoRead, CDeviceJUST868.e_StartupMode.USE_RADIO_ASSOCIATION)
                ElseIf robUseRadioWakeUp.Checked Then
                    boReturnValue = JUST868_ExecuteRead_Actions(m_stDeviceInfoRead, CDeviceJUST868.e_StartupMode.USE_RADIO_WAKEUP)
                End If

                rndgen = New Random
                ' Random.Next excludes its upper bound, so the third value lies between 1280 and
                ' 1535.
                If Not IsNothing(m_CInterface) Then m_CInterface.SET_NetworkInfo(211, 2, CUShort(rndgen.Next(1280, 1536)), 4000)

            ElseIf ComEntry.InterfaceType = CInterfaces.t_INTERFACE_PORT.USB_JUST Then
                ' On the wired interface the link is already open, so the read skips the radio
                ' start-up action.
                boReturnValue = JUST868_ExecuteRead_Actions(m_stDeviceInfoRead, CDeviceJUST868.e_StartupMode.AVOID_ACTION_TO_OPEN_LINK)
            Else        'if exec this code is a severe bug
                ' Only the radio and wired interface types are accepted. Any other type ends the
                ' read here.
                MessageBox.Show(MLString.ml_string(1293, "Selected a Bad Interface"), m_ApplicationName)
                m_GIUSTO_READ_PROCEDURE_CommunicationError = -2
                Return False
            End If

            If Not boReturnValue Then
                panWarningActionFailed.Visible = True
            Else
                panWarningActionFailed.Visible = False
                ' gestione coerenza letture
                If Not PostProcess_CheckInformationCoerency(m_stDeviceInfoRead) Then
                    panWarningBadMeasure.Visible = True
                    m_stDeviceInfoRead.boWarningIncoerentMeasures = True
                Else
                    panWarningBadMeasure.Visible = False
                    m_stDeviceInfoRead.boWarningIncoerentMeasures = False
                End If
            End If

            If Not IsNothing(m_CInterface) Then m_CInterface.Execute_CloseConnection(True, False)

            Return boReturnValue
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            If Not IsNothing(m_CInterface) Then m_CInterface.Execute_CloseConnection(True, False)
            Return boReturnValue
        Finally
            ' This block runs on every exit from the method, including the early returns after a
            ' failed connection and after an exception. The panel is refreshed and a file is saved
            ' with whatever m_stDeviceInfoRead holds at that point.
            ConsoleMessage(MLString.ml_string(1357, "Salvataggio File..."), False, lblStatus)
            UpdateGlobalInfoPannel(m_stDeviceInfoRead)
            If SaveToFile(m_stDeviceInfoRead) Then
                ConsoleMessage(MLString.ml_string(1356, "Salvataggio File...OK!"), False, lblStatus)
            Else
                ConsoleMessage(MLString.ml_string(1355, "Salvataggio File...FAILED!"), False, lblStatus)
            End If
            ' The log button and the configuration link are shown only in debug mode.
            If g_MODE_DEBUG Then
                buttShowLog.Visible = True
                lblShowConfigurations.Visible = True
            End If
        End Try

    End Function

    ''' <summary>
    ''' opens a form in which the device state is shown
    ''' </summary>
    ''' <param name="stDeviceInfoRead"></param>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JUST868_ShowStatus(ByVal stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ, ByVal filename As String) As Boolean
        Dim Diag As New frmJUST868_showStatus(m_CInterface, g_MODE_SUPERUSER, g_MODE_DEBUG, Me, m_boNotRealign, m_Brand)

        Diag.DeviceInfoRead = stDeviceInfoRead
        Diag.SourceFilename = filename
        Diag.ShowDialog()

    End Function

    ''' <summary>
    ''' opens a form in which the measurement values are shown
    ''' </summary>
    ''' <param name="stDeviceInfoRead"></param>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JUST868_ShowMisure(ByVal stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ, ByVal filename As String) As Boolean
        Dim Diag As New frmJUST868_ShowHistory(m_CInterface, Me, m_boNotRealign, m_Brand)

        Diag.DeviceInfoRead = stDeviceInfoRead
        Diag.SourceFilename = filename
        Diag.ShowDialog()

    End Function

    ''' <summary>
    ''' opens a form in which the device configuration is shown
    ''' </summary>
    ''' <param name="stDeviceInfoRead"></param>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JUST868_ShowConfig(ByVal stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ, ByVal filename As String) As Boolean
        Dim Diag As New frmJUST868_showConfig(m_CInterface, Me)

        ' The configuration form receives only the descriptor and the configuration table, not the
        ' whole reading record.
        Diag.DeviceDescriptor = stDeviceInfoRead.stDeviceDescriptor
        Diag.ConfigurationTable = stDeviceInfoRead.stConfiguration
        Diag.SourceFilename = filename
        Diag.ShowDialog()

    End Function

    ''' <summary>
    ''' Executes daily and monthly/annual measures upload
    ''' </summary>
    ''' <param name="stProductDesct"></param>
    ''' <param name="PeriodMeasure"></param>
    ''' <param name="DailyMeasure"></param>
    ''' <returns></returns>
    ''' <remarks>The channel must be open and the CTMTC class must be instantiated</remarks>
    Public Function JUST868_ExecuteDownloadMeasures( _
                   ByRef stProductDesct As CDevice.t_PRODUCT_DESCRIPTOR, _
                   ByRef PeriodMeasure As CDeviceJUST868.t_JUST868_PERIODIC_CONSUMPTION, _
                   ByRef DailyMeasure As CDeviceJUST868.t_DAILY_MEASURES _
                   ) As Boolean
        Dim boReturnValue As Boolean
        Dim TcRetcode As CTMTC.e_TMTC_ERRORCODES = CTMTC.e_TMTC_ERRORCODES.NONE
        Dim Retcode As CTMTC.e_TMTC_ERRORCODES = CTMTC.e_TMTC_ERRORCODES.NONE, _
            returnMsg As String = ""


        Try

            MLString.ml_string(1011, "Scarico Consumi")

            ' download di consumi mensili/annuali e scrive
            ConsoleMessage(MLString.ml_string(1012, "Scarico Consumi Mensili/Annuali"), False, Nothing)
            '* GUI
            pgbDownloadMisure.Enabled = True
            lblDownloadMeasure.Visible = True
            pgbDownloadMisure.Visible = True
            pgbDownloadMisure.Minimum = 0
            ' Each progress event adds one step. The bar therefore covers the yearly TCs and the
            ' daily TCs together and reaches 100 % only after both downloads.
            pgbDownloadMisure.Maximum = CDeviceJUST868.NumberOfTC_DownloadYearMeasures + CDeviceJUST868.NumberOfTC_DownloadDailyMeasures
            pgbDownloadMisure.Value = 0

            ' A failed yearly download is only logged. The value this function returns comes from
            ' the daily download alone.
            If Not m_oDeviceJUST868.TC_5_2_DownloadYearMeasures(m_CInterface.m_stChannel, PeriodMeasure, TcRetcode, False) Then
                returnMsg = MLString.ml_string(1013, "Scarico Consumi Fallito per causa :  ") & TcRetcode.ToString
                ConsoleMessage(returnMsg, False, lblStatus)
            Else
                returnMsg = MLString.ml_string(1014, "Scarico Consumi Mensili/Annuali... OK")
                ConsoleMessage(returnMsg, False, lblStatus)
            End If

            ConsoleMessage(MLString.ml_string(1015, "Scarico Consumi Giornalieri"), False, lblStatus)

            boReturnValue = m_oDeviceJUST868.TC_DownloadDailyMeasures(DailyMeasure, Retcode)

            If Not boReturnValue Then
                ConsoleMessage(MLString.ml_string(1016, "Scarico consumi giornalieri fallito per causa: ") & Retcode.ToString, False, lblStatus)
            Else
                ConsoleMessage(MLString.ml_string(1017, "Scarico Consumi Giornalieri... OK"), False, lblStatus)
            End If

            Return boReturnValue
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        Finally
            ' The progress handler chooses which bar to advance by its Enabled flag, so this bar
            ' must be disabled when the download ends. Otherwise later failure or configuration
            ' progress events would go on moving the measure bar.
            pgbDownloadMisure.Enabled = False
        End Try
    End Function

    ''' <summary>
    ''' download dei guasti e visualizzazzione su form denominato showStatus e salavo con estensione .dms
    ''' </summary>
    ''' <param name="stDeviceDescriptor"></param>
    ''' <param name="astFailureList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecuteDownloadFailures(ByVal stDeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR, _
                    ByRef astFailureList() As CDevice.t_FAILURE, ByVal boReadDebugLog As Boolean) As Boolean

        Try
            MLString.ml_string(1018, "Scarico Elenco Guasti")
            Dim Retcode As CTMTC.e_TMTC_ERRORCODES = CTMTC.e_TMTC_ERRORCODES.NONE
            ConsoleMessage(MLString.ml_string(1018, "Scarico Elenco Guasti"), False, Nothing)
            ' These values are set on the device object before the download and before the TC
            ' count is read for the progress maximum.
            m_oDeviceJUST868.SetNumberOfFailurePerTC = 4
            m_oDeviceJUST868.SetTotalNumberOfFailureEntry = 23

            '* GUI
            pgbDownloadStatus.Enabled = True
            lblDownloadStatus.Visible = True
            pgbDownloadStatus.Visible = True
            pgbDownloadStatus.Minimum = 0
            pgbDownloadStatus.Value = 0
            pgbDownloadStatus.Maximum = m_oDeviceJUST868.NumberOfTC_DownloadFailure

            Dim boReturnValue = m_oDeviceJUST868.TC_5_6_DownloadFailuresList(m_CInterface.m_stChannel, astFailureList, boReadDebugLog, Retcode, False)

            If Not boReturnValue Then
                ConsoleMessage(MLString.ml_string(1020, "Scarico Elenco Guasti... Fallito per causa: ") & Retcode.ToString, False, Nothing)
            Else
                ConsoleMessage(MLString.ml_string(1021, "Scarico Elenco Guasti... OK"), False, Nothing)
            End If
            Return boReturnValue
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        Finally
            ' Disabled on every exit so that later progress events fall through to the
            ' configuration bar instead of this one.
            pgbDownloadStatus.Enabled = False
        End Try

    End Function

    ''' <summary>
    ''' refresh su gui stato avanzamento scari guasti/misure/
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnEventsRefreshReadProgressBar(ByVal numTc As Integer)
        ' Only the first enabled bar advances, checked in the order measures, failures,
        ' configurations. One event always adds exactly one step, and numTc is not used.
        If pgbDownloadMisure.Enabled Then
            If pgbDownloadMisure.Value < pgbDownloadMisure.Maximum Then pgbDownloadMisure.Value = pgbDownloadMisure.Value + 1
            ' CInt rounds half to even. For example, 1 of 8 gives 12.5 and shows "12 %", while 3
            ' of 8 gives 37.5 and shows "38 %". Maximum must be above zero, because 0/0 is NaN as
            ' a Double and CInt cannot convert it.
            lblDownloadMeasure.Text = CInt((pgbDownloadMisure.Value / pgbDownloadMisure.Maximum) * 100).ToString & " %"
        ElseIf pgbDownloadStatus.Enabled Then
            If pgbDownloadStatus.Value < pgbDownloadStatus.Maximum Then pgbDownloadStatus.Value = pgbDownloadStatus.Value + 1
            lblDownloadStatus.Text = CInt((pgbDownloadStatus.Value / pgbDownloadStatus.Maximum) * 100).ToString() & " %"
        ElseIf pgbDownloadConfigurations.Enabled Then
            If pgbDownloadConfigurations.Value < pgbDownloadConfigurations.Maximum Then pgbDownloadConfigurations.Value = pgbDownloadConfigurations.Value + 1
            lblDownloadConfigurations.Text = CInt((pgbDownloadConfigurations.Value / pgbDownloadConfigurations.Maximum) * 100).ToString() & " %"
        End If
    End Sub


End Class
