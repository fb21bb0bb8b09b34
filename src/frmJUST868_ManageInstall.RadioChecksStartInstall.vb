' Validates the installation panel of this form and runs the installation of a JUST868 device over
' the interface chosen in the panel. A click on the execute button toggles on the button's Tag: a
' start runs GIUSTO_StartInstall, and a stop raises stop flags on m_CInterface and unlocks the
' panel. GIUSTO_StartInstall runs three panel checks in order, each writing accepted values into
' m_stDeviceInstallInfo, then copies three skip options and calls ExecuteInstall. ExecuteInstall
' locks the panel, reopens the connection, runs the install actions in a mode chosen by interface
' type and radio buttons, closes the connection and shows the outcome in lblStatus.
' m_boInstallationStatus is updated at each step and is the value every step returns.
Imports CSeCommons
Imports SEUTILS.CUtils
Imports ELSALIN.ELSALIN_globals
Imports ELSALIN.CDeviceJUST868
Imports CSeCommons.CInterfaces
Imports CSeCommons.CDevice868

Partial Public Class frmJUST868_ManageInstall

#Region "Installation Procedure"

  ''' <summary>
  ''' Reads five TR/TR error pairs from the txtC1_CompsTR_n and txtC1_CompsTRerr_n boxes, n = 0 to
  ''' 4, and adds them to a new list in index order. At the first box that does not convert it
  ''' reports on lblStatus and returns False. Exceptions are traced and also give False.
  ''' </summary>
  Private Function GetC1CompsParamFromPannel(ByRef C1comp_TRcorr As List(Of t_C1comp_TRcorr)) As Boolean
    Dim myComp As t_C1comp_TRcorr
    Dim fValue As Single = 0
    Try
      ' Because the parameter is ByRef, the caller's reference is replaced by this new list even
      ' when a later box fails. The list then holds only the pairs added before the failure.
      C1comp_TRcorr = New List(Of t_C1comp_TRcorr)


      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_0.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerr_0.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      ' One entry per index, so list position n always corresponds to the pair of boxes with
      ' suffix n.
      C1comp_TRcorr.Add(myComp)

      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_1.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerr_1.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      C1comp_TRcorr.Add(myComp)

      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_2.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerr_2.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      C1comp_TRcorr.Add(myComp)

      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_3.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerr_3.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      C1comp_TRcorr.Add(myComp)

      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_4.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerr_4.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      C1comp_TRcorr.Add(myComp)
      Return True
    Catch ex As Exception
      g_CTraceLog.TraceException(ex, True)
      Return False
    End Try
  End Function


  ''' <summary>
  ''' Works like GetC1CompsParamFromPannel and reads the same TR boxes. The error values come from
  ''' the txtC1_CompsTRerrInput_n boxes instead, so the two functions differ only in which error
  ''' column feeds fTRerr.
  ''' </summary>
  Private Function GetC1CompsValueParamFromPannel(ByRef C1comp_TRcorr As List(Of t_C1comp_TRcorr)) As Boolean
    Dim myComp As t_C1comp_TRcorr
    Dim fValue As Single = 0
    Try
      ' The caller's list is replaced here, so after a failure it keeps only the entries added
      ' before that failure.
      C1comp_TRcorr = New List(Of t_C1comp_TRcorr)


      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_0.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerrInput_0.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      C1comp_TRcorr.Add(myComp)

      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_1.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerrInput_1.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      C1comp_TRcorr.Add(myComp)

      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_2.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerrInput_2.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      C1comp_TRcorr.Add(myComp)

      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_3.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerrInput_3.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      C1comp_TRcorr.Add(myComp)

      If (CUtils.ConvertStringToFloat(txtC1_CompsTR_4.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTR = fValue
      End If

      If (CUtils.ConvertStringToFloat(txtC1_CompsTRerrInput_4.Text, fValue) = False) Then
        ConsoleMessage("c1 compensation, TR_Err[0] is not a number", True, lblStatus, False, Nothing)
        Return False
      Else
        myComp.fTRerr = fValue
      End If
      C1comp_TRcorr.Add(myComp)
      Return True
    Catch ex As Exception
      g_CTraceLog.TraceException(ex, True)
      Return False
    End Try
  End Function


  ''' <summary>
  ''' Fills the spontaneous-transmission settings of the install info, but only when the full panel
  ''' is shown. With the minimal panel it returns True and leaves those fields as they were. A False
  ''' return can leave the work mode already written while a delay or count field is still
  ''' unchanged.
  ''' </summary>
  Private Function CheckPRFPSFields(ByRef stInstallDeviceInfo As t_JUST868_INSTALLATION) As Boolean
    If (Me.m_ShowMinimalPannel = False) Then
      ' With spontaneous transmission unchecked the mode becomes DISABLE and each numeric field
      ' gets the largest value its width allows (65535, 255, 255). The text boxes are not read at
      ' all in this case.
      If (Me.chkEnableSpontaneousTrasmission.Checked = False) Then
        stInstallDeviceInfo.stInputInfo.u8PRFPS30WorkMode = GIUSTO_100N_WORK_MODE.DISABLE
        stInstallDeviceInfo.stInputInfo.u16PRFPS30BurstSecDelay = 65535
        stInstallDeviceInfo.stInputInfo.u8PRFPS30TxEachBurst = 255
        stInstallDeviceInfo.stInputInfo.u8PRFPS30TxSecDelay = 255
        Return True
      End If
      ' The work mode comes from the two radio buttons. If neither is checked, the field keeps the
      ' value it already had.
      If (rdbTxStop.Checked = True) Then stInstallDeviceInfo.stInputInfo.u8PRFPS30WorkMode = GIUSTO_100N_WORK_MODE.TX_STOP
      If (rdbTxOnly.Checked = True) Then stInstallDeviceInfo.stInputInfo.u8PRFPS30WorkMode = GIUSTO_100N_WORK_MODE.TX_ONLY

      ' Non-numeric or negative text is reported as an invalid value. The limits are 65535 for the
      ' 16-bit delay and 255 for the 8-bit counts.
      Dim u32Value As UInteger
      If (UInteger.TryParse(txtBurstSecDelay.Text.ToString, u32Value) = False OrElse u32Value > 65535) Then
        ConsoleMessage("'Burst Seconds Delay' is an invalid value", True, Nothing, False, Nothing)
        Return False
      Else
        ' The text is converted a second time instead of reusing u32Value. This point is reached
        ' only after TryParse accepted it and the range check passed.
        stInstallDeviceInfo.stInputInfo.u16PRFPS30BurstSecDelay = CUInt(txtBurstSecDelay.Text.ToString)
      End If

      ' Example: "300" parses as a UInteger but is above 255, so the count is refused and the
      ' function returns False.
      If (UInteger.TryParse(txtNumTxEachBurst.Text.ToString, u32Value) = False OrElse u32Value > 255) Then
        ConsoleMessage("'Num. Tx Each Burst' is an invalid value", True, Nothing, False, Nothing)
        Return False
      Else
        stInstallDeviceInfo.stInputInfo.u8PRFPS30TxEachBurst = CInt(txtNumTxEachBurst.Text.ToString)
      End If

      If (UInteger.TryParse(txtSecDelay.Text.ToString, u32Value) = False OrElse u32Value > 255) Then
        ConsoleMessage("'Tx Seconds Delay' is an invalid value", True, Nothing, False, Nothing)
        Return False
      Else
        stInstallDeviceInfo.stInputInfo.u8PRFPS30TxSecDelay = CInt(txtSecDelay.Text.ToString)
      End If
    End If
    Return True
  End Function

  ''' <summary>
  ''' Validates the radio settings in this order: channel, network address, power level, building
  ''' password, device address. Each accepted value is stored into stInputInfo, and the first
  ''' failure returns False. The expected model and the read-date properties of the form are set
  ''' before the later checks, so they change even when a later field fails.
  ''' </summary>
  Private Function CheckFields_DatiRadio(ByRef stInstallDeviceInfo As t_JUST868_INSTALLATION) As Boolean
    Dim u8NewValue As Byte
    Dim u16NewValue As UInt16
    Dim oCUtils As New CUtils()

    Me.ExpectedDeviceModel = cboExpectedDeviceModel.SelectedItem()

    ' Each byte field passes two stages: the text must convert to a byte, then CDevice868 must
    ' accept it as an allowed radio value. Only after both does the value reach the install info.
    If (CUtils.ConvertStringToByteValue(Me.txtWrite_Radio_CH.Text, u8NewValue) = False) Then
      ConsoleMessage(ml_string(1277, "Channel is an invalid value"), True, lblStatus, False, Nothing)
      Return False
    End If
    If (CDevice868.IsAllowedRadioChannel(u8NewValue) = False) Then
      ConsoleMessage(ml_string(1278, "Channel is an allowed value"), True, lblStatus, False, Nothing)
      Return False
    Else
      stInstallDeviceInfo.stInputInfo.RADIO1_CH = u8NewValue
    End If

    If (CUtils.ConvertStringToByteValue(Me.txtWrite_Radio_NA.Text, u8NewValue) = False) Then
      ConsoleMessage(ml_string(1279, "Network Address is an invalid value"), True, lblStatus, False, Nothing)
      Return False
    End If
    If (CDevice868.IsAllowedRadioAddress(u8NewValue) = False) Then
      ConsoleMessage(ml_string(1280, "Network Address is an allowed value"), True, lblStatus, False, Nothing)
      ' A network address outside the allowed set can be kept only in debug mode, when the
      ' operator answers Yes. No or Cancel aborts, and outside debug mode the address is always
      ' refused.
      If (g_MODE_DEBUG = True) Then
        If (MessageBox.Show(ml_string(1281, "Selected a Reserved Network Address, Continue anyway?"), ml_string(392, "Configurazione Radio"), MessageBoxButtons.YesNoCancel) = Windows.Forms.DialogResult.Yes) Then
          'Continua con una configurazione non permessa...
        Else
          Return False
        End If
      Else
        Return False
      End If
    End If
    ' Reached either with an allowed address or with a debug-mode override, so the stored value
    ' may be one CDevice868 does not allow.
    stInstallDeviceInfo.stInputInfo.RADIO1_NA = u8NewValue

    If (CUtils.ConvertStringToByteValue(Me.txtWrite_Radio_PL.Text, u8NewValue) = False) Then
      ConsoleMessage(ml_string(1282, "Power Level is an invalid value"), True, lblStatus, False, Nothing)
      Return False
    End If
    If (CDevice868.IsAllowedRadioPowerLevel(u8NewValue) = False) Then
      ConsoleMessage(ml_string(1283, "Power Level is an allowed value"), True, lblStatus, False, Nothing)
      Return False
    Else
      stInstallDeviceInfo.stInputInfo.RADIO1_PWR = u8NewValue
    End If

    stInstallDeviceInfo.stInputInfo.boActivateTamperProtection = Me.chkActivateTamperProtection.Checked
    stInstallDeviceInfo.stInputInfo.boWriteBuildingPassword = Me.chkWriteBuildingPassword.Checked
    ' The password text is stored as entered. Its length is checked below only when writing it is
    ' enabled.
    stInstallDeviceInfo.stInputInfo.au8BuildingPassword = Me.txtBuildingPassword.Text

    ' The date picker's check box decides whether the read date is forced. Its date value is
    ' copied even when it is unchecked.
    Me.Force_ReadRequestDate = Me.dtpReadQueryDay.Checked
    Me.PreParamRequestConsumptionDate = Me.dtpReadQueryDay.Value

    If (stInstallDeviceInfo.stInputInfo.boWriteBuildingPassword = True) Then
      ' Exactly four characters are required, so "12345" or "" aborts. With the write option
      ' unchecked, text of any length passes.
      If (stInstallDeviceInfo.stInputInfo.au8BuildingPassword.Length <> 4) Then
        ConsoleMessage(ml_string(1284, "Lunghezzza della Password Non Valido, Operazione Annullata"), True, lblStatus, False, Nothing)
        Return False
      End If
    End If

    ' The device address is a 16-bit value. A conversion failure is shown in a message box, unlike
    ' the other fields, which report on lblStatus.
    If (CUtils.ConvertString2Uint16(Me.txtWrite_Radio_ID.Text, u16NewValue) = False) Then
      MessageBox.Show(ml_string(1285, "Device Address is not valid"), m_ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return False
    End If

    If (CDevice868.IsAllowedRadioMyAddress(u16NewValue) = False) Then
      ConsoleMessage(ml_string(1286, "My Address is not an allowed value"), True, lblStatus, False, Nothing)
      Return False
    Else
      stInstallDeviceInfo.stInputInfo.RADIO1_MY = u16NewValue
    End If

    Return True
  End Function

  ''' <summary>
  ''' Delegates to the start/stop toggle. The returned status is not used here; the outcome is shown
  ''' through lblStatus.
  ''' </summary>
  Private Sub buttJUST_Install_Execute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttExecute.Click
    Start_GIUSTO_INSTALLATION_PROCEDURE()
  End Sub

  ''' <summary>
  ''' Decides between start and stop from buttExecute.Tag rather than from the button text. Starting
  ''' sets Tag to "Stop" first, so a second click that is processed while the install runs (for
  ''' example during Application.DoEvents) takes the stop branch.
  ''' </summary>
  Private Function Start_GIUSTO_INSTALLATION_PROCEDURE() As Boolean
    Dim stSelectedInterface As CSeCommons.CInterfaces.t_PORT_LIST_ENTRY = New CSeCommons.CInterfaces.t_PORT_LIST_ENTRY

    '''verifica dei dati inseriti a pannello e richiesta del passaggio a altra classe deputata alla esecuzione del processo di Associazione/Installazione del Dispositivo JUST868. 
    lblStatus.ForeColor = Color.Black
    Me.m_boInstallationStatus = False

    Try
      ConsoleMessage(ml_string(1287, "Operatore Preme Bottone Installa"), False, Nothing, False, Nothing)
      If buttExecute.Tag.ToString = "Start" Then
        buttExecute.Tag = "Stop"
        ' The interface selection is checked before any panel data. A failure restores Tag to
        ' "Start" so the button still starts on the next click.
        If (GetSelectedInterface(stSelectedInterface) = False) Then
          buttExecute.Tag = "Start"
          Me.m_boInstallationStatus = False
          Return False
        End If
        ' Clears a previous user stop so the new run is not treated as stopped.
        m_stopByUser = False
        Me.m_boInstallationStatus = GIUSTO_StartInstall()
        ' Also after a refused panel check, the next click starts a new installation
        buttExecute.Tag = "Start"
      Else
        ' Stop branch: sets both stop flags on the interface object, when one exists, to ask the
        ' running action to end. It then restores the idle panel state.
        buttExecute.Tag = "Start"
        Me.m_boInstallationStatus = False
        ConsoleMessage(ml_string(839, "Operatore Ferma Installazione..."), False, Nothing, False, Nothing)
        If (IsNothing(Me.m_CInterface) = False) Then
          Me.m_CInterface.StopCurrentAction = True
          Me.m_CInterface.UserForceStopAction = True
        End If
        m_stopByUser = True
        Stop_InstallationInfoPannel()

        m_boBusy = True 'Fase di Parallelizzazione ,verra tolto... quando saremo in grado di gestire l'utilizzo dell'oggetto m_CInterface
      End If
      Return Me.m_boInstallationStatus

    Catch ex As Exception
      ' Exceptions are traced, and whatever status was set before the exception is returned.
      g_CTraceLog.TraceException(ex, True)
      Return Me.m_boInstallationStatus
    End Try
  End Function

  ''' <summary>
  ''' Locks the input group, the interface list and the edit and close buttons while an install
  ''' runs. It also starts the one-second association timer with its progress bar and seconds-left
  ''' label, and switches the button text and Tag to "Stop" so the next click stops the run.
  ''' </summary>
  Private Sub Start_InstallationInfoPannel()
    grpInstallInfo.Enabled = False
    cboInterfaceList.Enabled = False
    tmrWaitAssociation.Enabled = True
    tmrWaitAssociation.Interval = 1000
    prbWaitAssociation.Enabled = True
    prbWaitAssociation.Visible = True
    lblAssociationSecondsLeft.Visible = True
    cboInterfaceList.Enabled = False
    tlbuttEdit.Enabled = False
    buttCloseOK.Enabled = False
    Me.buttExecute.Text = "Stop"
    Me.buttExecute.Tag = "Stop"
  End Sub

  ''' <summary>
  ''' Reverses Start_InstallationInfoPannel and shows the result links. The "configuration before"
  ''' link is always visible but enabled only when a previous configuration was saved (boPreset).
  ''' </summary>
  Private Sub Stop_InstallationInfoPannel()
    Me.buttExecute.Tag = "Start"
    Me.buttExecute.Text = ml_string(552, "Installa")
    tmrWaitAssociation.Enabled = False
    prbWaitAssociation.Enabled = False
    prbWaitAssociation.Visible = False
    lblAssociationSecondsLeft.Visible = False
    cboInterfaceList.Enabled = True
    tlbuttEdit.Enabled = True
    buttCloseOK.Enabled = True
    If (g_MODE_DEBUG) Then
      buttShowLog.Visible = True
      buttShowLog.Enabled = True
    End If

    If (Me.m_stDeviceInstallInfo.stConfigurationBefore.boPreset = True) Then
      lblShowConfigBefore.Visible = True
      lblShowConfigBefore.Enabled = True
    Else
      lblShowConfigBefore.Visible = True
      lblShowConfigBefore.Enabled = False
    End If
    lblShowConfigAfter.Visible = True
    lblShowConfigAfter.Enabled = True
    lblShowStatus.Visible = True
    lblShowStatus.Enabled = True
  End Sub


  ''' <summary>
  ''' Runs the three panel checks in order and stops at the first refusal. m_stDeviceInstallInfo may
  ''' then be partly updated by the checks that passed. Only when all pass does it read the skip
  ''' options and start ExecuteInstall.
  ''' </summary>
  Private Function GIUSTO_StartInstall() As Boolean
    Try
      ConsoleMessage(ml_string(1288, "Verifica dati a pannello installazione..."), False, Nothing, False, Nothing)
      Me.m_boInstallationStatus = False


      If (CheckFields_DatiRadiatore(Me.m_stDeviceInstallInfo) = False) Then
        Me.m_boInstallationStatus = False
        Return Me.m_boInstallationStatus
      End If

      If (CheckFields_DatiRadio(Me.m_stDeviceInstallInfo) = False) Then
        Me.m_boInstallationStatus = False
        Return Me.m_boInstallationStatus
      End If

      If (CheckPRFPSFields(Me.m_stDeviceInstallInfo) = False) Then
        Me.m_boInstallationStatus = False
        Return Me.m_boInstallationStatus
      End If


      ConsoleMessage(ml_string(1289, "Verifica dati a pannello installazione... OK!"), False, Nothing, False, Nothing)


      ' The three skip options are read only after every check has passed, so a refused panel
      ' leaves the previous values of these properties in place.
      Me.AvoidBackupOldConfig = Me.chkAvoidBackupOldConfig.Checked

      Me.AvoidCheckNewConfig = Me.chkAvoidCheckNewConfig.Checked

      Me.AvoidEraseHistoryTable = Me.chkAvoidCleanHystoryTable.Checked


      Me.m_boInstallationStatus = ExecuteInstall(Me.m_stDeviceInstallInfo)
      ' The panel is unlocked after ExecuteInstall whatever its result, which also covers
      ' ExecuteInstall's early returns.
      Stop_InstallationInfoPannel()
      Return Me.m_boInstallationStatus

    Catch ex As Exception
      ' On an exception the failure cause is set to an internal error and the connection is closed
      ' before returning False.
      Me.m_boInstallationStatus = False
      Me.m_CauseOfParametrizationFailure = e_CauseOfParametrizationFailure.INTERNAL_ERROR_00001
      g_CTraceLog.TraceException(ex, True)
      Me.m_CInterface.Execute_CloseConnection(True, False)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Performs the installation on the selected interface and returns m_boInstallationStatus. Early
  ''' returns skip the closing and result display below; the caller still unlocks the panel
  ''' afterwards.
  ''' </summary>
  Private Function ExecuteInstall(ByRef stJUST868_InstallInfo As t_JUST868_INSTALLATION) As Boolean
    Dim stSelectedInterface As t_PORT_LIST_ENTRY = New t_PORT_LIST_ENTRY

    '''verifica dei dati inseriti a pannello e richiesta del passaggio a altra classe deputata alla esecuzione del processo 
    '''di associazione/installazione dispositivo JUST868
    Start_InstallationInfoPannel()
    ' Any connection left open is closed first, so the open below always uses the interface
    ' currently selected in the panel.
    Me.m_CInterface.Execute_CloseConnection(True, False)

    If (GetSelectedInterface(stSelectedInterface) = False) Then
      Me.m_boInstallationStatus = False
      Return False
    End If

    ' The status takes the result of opening the connection. A failed open returns False with no
    ' install action run.
    Me.m_boInstallationStatus = Me.m_CInterface.Execute_OpenConnection(stSelectedInterface, True, True)
    If (Me.m_boInstallationStatus = False) Then
      Return False
    End If

    If (stSelectedInterface.InterfaceType = t_INTERFACE_PORT.SERIAL_WSL868) Then
      ' For a WSL868 serial key the radio power level is set before any install action, with 4000
      ' as the second argument. A failure shows a message advising to unplug the key, closes the
      ' connection and returns False.
      If (Me.m_CInterface.WSL868Interface.WSL868_SetPowerLevel(Me.m_RadioPowerLevel, 4000) = False) Then
        Dim str As String
        str = String.Format("{0} {1} {2}{3}", ml_string(1761, "Connessione"), Me.m_CInterface.CurrentInterface.ToString, _
                                                             ml_string(1762, "fallita"), vbCrLf)
        str += ml_string(1769, "Scollegare la chiavetta e ripetere l'operazione.") & vbCrLf
        MessageBox.Show(str, Me.m_ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ConsoleMessage(str, False, Nothing, False, Nothing)
        Me.m_CInterface.Execute_CloseConnection(True, False)
        Return False
      End If
      Dim gen As Random
      ' The association or wake-up mode for the install actions is chosen by the two radio
      ' buttons.
      If (rboUseAssociation.Checked = True) Then
        'modalita association
        Me.m_boInstallationStatus = ExecuteInstallation_Actions(stJUST868_InstallInfo, e_StartupMode.USE_RADIO_ASSOCIATION)
      ElseIf (rboUseRadioWakeUp.Checked = True) Then
        'modalita wakeup
        Me.m_boInstallationStatus = ExecuteInstallation_Actions(stJUST868_InstallInfo, e_StartupMode.USE_RADIO_WAKEUP)
      End If

      ' Runs after the install actions whatever their result. Unless the current interface is the
      ' JUST868 radio protocol one, it sends SET_NetworkInfo with fixed values 211 and 2 and a
      ' random third value from 1280 to 1535, because Random.Next excludes its upper bound. A
      ' failure here is only logged and does not change the installation status.
      ConsoleMessage(ml_string(1290, "Imposta WSL868 in stato safe..."), False, lblStatus, False, Nothing)
      gen = New Random
      ' Lets pending window messages, such as a stop click, be handled before the safe-state
      ' command is sent.
      Application.DoEvents()
      If (IsNothing(Me.m_CInterface) = False) Then
        If (Me.m_CInterface.CurrentInterface <> t_INTERFACE_PORT.PROTO_RF_JUST868_GIUSTO_100N) Then
          'eseguo una SET_NETWORK_INFO su configurazione di sicurezza a fine procedura
          If (Me.m_CInterface.SET_NetworkInfo(211, 2, Convert.ToUInt16(gen.Next(1280, 1536)), 4000) = False) Then
            ConsoleMessage(ml_string(1291, "Imposta WSL868 in stato safe... ..."), False, lblStatus, False, Nothing)
          Else
            ConsoleMessage(ml_string(1292, "Imposta WSL868 in stato safe...OK"), False, lblStatus, False, Nothing)
          End If
        End If
      Else
        Stop
      End If

      ' Clears the waiting-stop flag on the interface so later waits on it are not cut short.
      Me.m_CInterface.stInterfaceInfo.boStopWaiting = False
    ElseIf (stSelectedInterface.InterfaceType = t_INTERFACE_PORT.PROTO_RF_JUST868_GIUSTO_100N) Then
      ' On the JUST868 radio protocol interface the actions run in the mode that skips opening the
      ' radio link. No power level or safe-state step is done on this path.
      Me.m_boInstallationStatus = ExecuteInstallation_Actions(stJUST868_InstallInfo, e_StartupMode.AVOID_ACTION_TO_OPEN_LINK)
    Else
      ' Any other interface type is refused, with the connection still open at this point.
      MessageBox.Show(ml_string(1750, "Selezionata intrefaccia non supportata"), Me.m_ApplicationName)
      Me.m_boInstallationStatus = False
      Return False
    End If

    ' Copies the form's failure cause into the caller's install info so it travels with the
    ' result.
    stJUST868_InstallInfo.CauseOfParametrizationFailure = Me.m_CauseOfParametrizationFailure
    ' Every path that reaches this line closes the connection, whether the install succeeded or
    ' not.
    Me.m_CInterface.Execute_CloseConnection(True, False)
    If (g_MODE_DEBUG) Then
      buttShowLog.Visible = True
      buttShowLog.Enabled = True
    End If

    If (Me.m_stDeviceInstallInfo.stConfigurationBefore.boPreset = True) Then
      lblShowConfigBefore.Visible = True
      lblShowConfigBefore.Enabled = True
    Else
      lblShowConfigBefore.Visible = True
      lblShowConfigBefore.Enabled = False
    End If
    lblShowConfigAfter.Visible = True
    lblShowConfigAfter.Enabled = True
    lblShowStatus.Visible = True
    lblShowStatus.Enabled = True
    prgProgress.Visible = True
    prgProgress.Enabled = True
    lblProgress.Visible = True
    lblProgress.Enabled = True

    ' Success shows a green "OK" message. A failure shows the failed message in red unless a
    ' factory restore was forced, in which case the label keeps its current colour.
    If (Me.m_boInstallationStatus = True) Then
      Me.lblStatus.ForeColor = Color.Green
      Me.lblStatus.Text = String.Format("{0} {1}!", ml_string(1763, "Parametrizzazione"), "OK")
    Else
      If (Me.m_boForceFactoryRestore = False) Then
        Me.lblStatus.ForeColor = Color.Red
      End If
      Me.lblStatus.Text = String.Format("{0} {1}!", ml_string(1753, "Parametrizzazione"), ml_string(1762, "fallita"))
    End If
    Return Me.m_boInstallationStatus
  End Function

#End Region '*** Installation Procedure ***


End Class
