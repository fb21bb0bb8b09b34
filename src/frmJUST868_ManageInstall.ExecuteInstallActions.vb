' Runs the whole on-site installation of one metering device from an operator form. It collects
' the access passwords, opens the link in one of three startup modes and identifies the device. It
' then rejects unsupported models, unexpected models, already installed serial numbers and a
' tamper state that does not match the requested protection. Next it stores metering, status,
' configuration and requested consumptions, and ends in one of three ways: a consumption-only
' download, a factory restore that only erases tables, or an erase, write and verify of a new
' configuration followed by a display consumption update and a status read. Each successful ending
' finishes with a device reset and a saved record. The form fields m_CInterface, m_oDeviceJUST868,
' m_CauseOfParametrizationFailure and m_boInstallationStatus are shared with the rest of the form,
' and the ByRef record collects everything read or written for saving.
#Region "Imports"

Imports System.IO

Imports ELSALIN.ELSALIN_globals
Imports ELSALIN.CDeviceJUST868

Imports CSeCommons.CTMTC
Imports SEUTILS
Imports SEUTILS.CUtils
Imports CPacket = CSeCommons.CTMTC.CPacket
Imports CSeCommons

Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Math

#End Region

Partial Public Class frmJUST868_ManageInstall
  Inherits System.Windows.Forms.Form

#Region "Install Procedure"

  ''' <summary>
  ''' Returns True only when the sequence reaches a successful final reset, in install, factory
  ''' restore or consumption-only mode. Any exit that does not assign the function name returns
  ''' False, the Boolean default. Everything read from the device (descriptor, timestamps, metering,
  ''' status, configurations before, written and verified) is written into the ByRef
  ''' stDeviceInstallInfo. The failure reason goes into m_CauseOfParametrizationFailure and the
  ''' overall flag into m_boInstallationStatus, which callers can inspect after a False result.
  ''' </summary>
  Private Function ExecuteInstallation_Actions(ByRef stDeviceInstallInfo As t_JUST868_INSTALLATION, ByVal StartUpMode As e_StartupMode) As Boolean


    MLString.ml_string(1294, "Installa Dispositivo")

    ' boCommand_Ret carries the outcome of the connect phase into the common check after the
    ' Select Case. Every branch that falls through to that check must assign it, or its default
    ' False makes the device look not found.
    Dim boCommand_Ret As Boolean, boCommand_Ret2 As Boolean
    Dim strError As String = ""
    Dim e_errcode_tmp As e_TMTC_ERRORCODES = 0
    Dim stTM_HEADER_INFO As CTMTC.t_TM_HEADER_INFO
    Dim au8TMPayLoad() As Byte = Nothing
    Dim stJUST868STATUS As t_JUST868_TM51_Status = New t_JUST868_TM51_Status()
    Dim oDeviceToInstall As New CDeviceJUST868

    Dim i As Integer
    Dim daDevice_TimeStamp As Date
    Dim stTimeStamp As t_TIMESTAMP = New t_TIMESTAMP
    Dim strTMP As String
    Dim PCISlave_When_Associated As Boolean = False
    Dim LastOperationAs_Install As Boolean = True
    Dim ProtusConfigured As Boolean = False
    Dim DescrIsRead As Boolean = False
    Dim stDev_Descriptor As t_PRODUCT_DESCRIPTOR = New t_PRODUCT_DESCRIPTOR
    ' Drives both password prompt loops. True repeats the dialog after the operator chose Retry on
    ' an invalid entry, and False leaves the loop. Each pass sets it explicitly, so the initial
    ' value does not decide anything.
    Dim leaveloop As Boolean = True
    ' Passed to the configuration download and to GetConfigStreamFromStruct, then used as the
    ' offset where configuration bytes start. Positions below it are filled with 0xFF in the
    ' written buffer and are skipped in the byte-by-byte verification.
    Dim u16Sigfox As UInt16
    Dim s32Rssi As Int32


    ' A forced factory restore asks for confirmation before any device communication. Any answer
    ' but Yes (No, Cancel or closing the box) ends the run with
    ' USER_ANNULLA_OPERAZIONE_DI_DISPOSITIVO_GIA_PARAMETRIZZATO and a False result.
    If m_boForceFactoryRestore = True Then
      strTMP = MLString.ml_string(1295, "Il dispositivo verrà riportato in condizioni di fabbrica: ") & vbNewLine
      strTMP = strTMP & MLString.ml_string(1296, "Per proseguire è necessario chiudere il dispositivo nel suo involucro") & vbNewLine
      strTMP = strTMP & MLString.ml_string(1297, "Sei sicuro di voler continuare?")
      ConsoleMessage(strTMP, False, lblStatus)

      If MessageBox.Show(strTMP, m_ApplicationName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning) <> Windows.Forms.DialogResult.Yes Then
        ConsoleMessage(MLString.ml_string(1298, "Operazione annulata dall'operatore"), False, Nothing)
        m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.USER_ANNULLA_OPERAZIONE_DI_DISPOSITIVO_GIA_PARAMETRIZZATO
        m_boInstallationStatus = False
        ExecuteInstallation_Actions = False
        Exit Function
      End If
    End If

    'ASK THE USER THE DEVICE PASSWORD
    If Not g_MODE_SUPERUSER Then



      ' Superuser mode skips both prompts. The building password is requested only when one must
      ' be written and the stored value is not exactly 4 characters long.
      Dim tmpPwd As String
      If stDeviceInstallInfo.stInputInfo.au8BuildingPassword.Length <> 4 And stDeviceInstallInfo.stInputInfo.boWriteBuildingPassword = True Then
        Do
          Dim dlgPwd As New dlgPassword

          dlgPwd.SetTitle = MLString.ml_string(1299, "Inserisci Password per Accedere Al Ripartitore")
          dlgPwd.SetName = MLString.ml_string(1089, "Inserisci Password")
          dlgPwd.SetDescription = "(se il dispositivo non è ancora stato protetto, scrivere 4 caratteri a caso)"

          ' Cancelling the dialog returns False at once, without setting a failure cause or
          ' changing m_boInstallationStatus.
          If dlgPwd.ShowDialog() <> DialogResult.OK Then

            ExecuteInstallation_Actions = False
            Exit Function
          End If
          tmpPwd = dlgPwd.GetInput()

          stDeviceInstallInfo.stInputInfo.au8BuildingPassword = tmpPwd 'saved to the site  the settings
          'AND verify if the format of the password of the protus is ok

          If stDeviceInstallInfo.stInputInfo.au8BuildingPassword.Length <> 4 Then
            ' An entry that is not 4 characters brings up Abort/Retry/Ignore. Retry shows the
            ' dialog again. Abort or Ignore leave the loop with the invalid value still stored,
            ' and the length check after the loop then turns it into a cancellation; for example,
            ' "12345" followed by Abort ends the run as cancelled.
            strTMP = MLString.ml_string(1301, "Password dispositivo non valida! Operazione non Valida") & vbNewLine
            If MessageBox.Show(strTMP, m_ApplicationName, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Retry Then
              leaveloop = True
            Else
              leaveloop = False
            End If

          Else
            leaveloop = False
          End If


        Loop While leaveloop = True

        ' Only a value that is still not 4 characters reaches this branch, meaning the operator
        ' left the loop without a valid entry.
        If stDeviceInstallInfo.stInputInfo.au8BuildingPassword.Length <> 4 Then
          ConsoleMessage(MLString.ml_string(1302, "Operazione annulata dall'operatore "))
          m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.USER_ANNULLA_OPERAZIONE_DI_DISPOSITIVO_GIA_PARAMETRIZZATO
          m_boInstallationStatus = False
          ExecuteInstallation_Actions = False
          Exit Function
        End If
      End If


      ' Chooses the access password for the link. The superuser password flag forces a fixed
      ' 4-character value into txtWORPassword. Otherwise the prompt below runs only during a
      ' forced factory restore when the text box does not already hold 4 characters; in every
      ' other case txtWORPassword is used as it stands.
      If m_boUseSuperUserPassword = True Then
        txtWORPassword.Text = "0000"
        tmpPwd = "0000"
      ElseIf txtWORPassword.Text.Length <> 4 And m_boForceFactoryRestore = True Then
        Do
          Dim dlgPwd As New dlgPassword

          dlgPwd.SetTitle = MLString.ml_string(1299, "Inserisci Password per Accedere Al Ripartitore")
          dlgPwd.SetName = MLString.ml_string(1089, "Inserisci Password")
          dlgPwd.SetDescription = "(se il dispositivo non è ancora stato protetto, scrivere 4 caratteri a caso)"

          If dlgPwd.ShowDialog() <> DialogResult.OK Then
            ExecuteInstallation_Actions = False
            Exit Function
          End If
          tmpPwd = dlgPwd.GetInput()

          If tmpPwd.Length <> 4 Then
            strTMP = MLString.ml_string(1303, "Password di accesso non valida! Operazione non Valida") & vbNewLine
            If MessageBox.Show(strTMP, m_ApplicationName, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Retry Then
              leaveloop = True
            Else
              leaveloop = False
            End If

          Else
            leaveloop = False
          End If


        Loop While leaveloop = True

        ' tmpPwd holds the last dialog entry here. Only a 4-character entry is copied into
        ' txtWORPassword, which WSL868_StartAssociation receives in the PCI startup path.
        If tmpPwd.Length <> 4 Then
          ConsoleMessage(MLString.ml_string(1302, "Operazione annulata dall'operatore "))
          m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.USER_ANNULLA_OPERAZIONE_DI_DISPOSITIVO_GIA_PARAMETRIZZATO
          m_boInstallationStatus = False
          ExecuteInstallation_Actions = False
          Exit Function
        Else
          txtWORPassword.Text = tmpPwd
        End If
      End If
    End If

    If g_MODE_DEBUG Then
      buttShowLog.Visible = True
      buttShowLog.Enabled = False
    End If

    ' The configuration and status links are shown disabled for the length of the run; this method
    ' does not enable them again.
    lblShowConfigBefore.Visible = True
    lblShowConfigBefore.Enabled = False
    lblShowConfigAfter.Visible = True
    lblShowConfigAfter.Enabled = False
    lblShowStatus.Visible = True
    lblShowStatus.Enabled = False

    ' Progress starts with a base of 10 steps for the connect phase. The maximum is extended once
    ' the device is identified and the number of configuration read and write commands is known.
    prgProgress.Visible = True
    prgProgress.Enabled = True
    lblProgress.Visible = True
    lblProgress.Enabled = True
    lblProgress.Text = "0 %"
    prgProgress.Value = 0
    prgProgress.Minimum = 0
    prgProgress.Maximum = 10
    prgProgress.Value = 0
    lblTCcntr.Text = "0"

    ' Clearing the packet statistics and the user stop flag keeps counts and an earlier stop
    ' request from carrying into this run. Without an interface, only the cause and message are
    ' set here and execution continues; each startup branch below checks m_CInterface again.
    If Not IsNothing(m_CInterface) Then
      m_boInstallationStatus = False
      m_CInterface.ClearPacketCounterStatistic()
      m_CInterface.UserForceStopAction = False
    Else
      m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.WAKEUP_INTERROTTO
      ConsoleMessage(MLString.ml_string(1305, "Operazione Annullata, Riprovare"), Not m_boHideInternalMessages, lblStatus)
    End If

    ' Association timeout in milliseconds. The label shows it in seconds: 60000 / 1000.0 gives "60
    ' secs rimanenti".
    m_AssociationDuration = 60000

    ' The execution date and a False result are stamped before any device access, so a record
    ' saved later always carries the run time and a result that is True only after an explicit
    ' success.
    stDeviceInstallInfo.daExecutionDate = Now()
    stDeviceInstallInfo.boInstallationResult = False

    m_boInstallationStatus = False


    lblAssociationSecondsLeft.Text = String.Format("{0} {1}", ((m_AssociationDuration) / 1000.0).ToString, MLString.ml_string(1764, "secs rimanenti"))

    m_boBusy = True


    ' Each startup mode must leave boCommand_Ret, stDev_Descriptor and daDevice_TimeStamp ready
    ' for the common code after End Select. The two non-PCI paths also fill stTimeStamp through
    ' TC_1_3_DeviceDescriptor, and that value is passed to SetAndCheckTime later.
    Select Case StartUpMode


      Case e_StartupMode.USE_PCI_WAKEUP
        ' PCI path: one association call returns the descriptor, the device timestamp and the
        ' status flags, using the password in txtWORPassword. The interface is checked only after
        ' the call, because an interrupted association can leave m_CInterface empty.
        oDeviceToInstall.SetCurrentInterface = m_CInterface
        boCommand_Ret = oDeviceToInstall.WSL868_StartAssociation(PCISlave_When_Associated, LastOperationAs_Install, ProtusConfigured, stDev_Descriptor, daDevice_TimeStamp, strError, lblStatus, txtWORPassword.Text)


        If IsNothing(m_CInterface) Then
          m_boInstallationStatus = False
          m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.ASSOCIAZIONE_INTERROTTA
          ConsoleMessage(MLString.ml_string(1751, "Operazione di Associazione Interrotta."), Not m_boHideInternalMessages, lblStatus)
          ExecuteInstallation_Actions = False
          Exit Function
        Else
          ' Channel parameters for all later commands in this path: a 4000 ms timeout with 3
          ' retries, compared with 2000 ms and 2 retries in the already-open-link path.
          m_CInterface.m_stChannel.Port = m_CInterface.CurrentInterface
          m_CInterface.m_stChannel.Mode = m_CInterface.CurrentMode
          m_CInterface.m_stChannel.SrcNodeId = 65533
          m_CInterface.m_stChannel.DestNodeId = 65534
          m_CInterface.m_stChannel.NextHopNodeId = 65534
          m_CInterface.m_stChannel.TimeoutMillisec = 4000
          m_CInterface.m_stChannel.DisableTimeout = False
          m_CInterface.m_stChannel.NumOfRetry = 3


          lblAssociationSecondsLeft.Visible = False

          prgProgress.Maximum = 10

        End If

      ' Link already open: there is no wakeup or association. The descriptor read (TC_1_3) runs
      ' first, and the polling test (TC_1_1) runs only if that read succeeded. Either failure sets
      ' DISPOSITIVO_NON_TROVATO.
      Case e_StartupMode.AVOID_ACTION_TO_OPEN_LINK
        lblAssociationSecondsLeft.Visible = False

        If IsNothing(m_CInterface) Then
          m_boInstallationStatus = False
          ExecuteInstallation_Actions = False
          Exit Function
        End If

        m_CInterface.m_stChannel.Port = m_CInterface.CurrentInterface
        m_CInterface.m_stChannel.Mode = m_CInterface.CurrentMode
        m_CInterface.m_stChannel.SrcNodeId = 65533
        m_CInterface.m_stChannel.DestNodeId = 65534
        m_CInterface.m_stChannel.NextHopNodeId = 65534
        m_CInterface.m_stChannel.TimeoutMillisec = 2000
        m_CInterface.m_stChannel.DisableTimeout = False
        m_CInterface.m_stChannel.NumOfRetry = 2

        oDeviceToInstall.SetCurrentInterface = m_CInterface

        ConsoleMessage(MLString.ml_string(1306, "Accedi a Dispositivo...."), False, lblStatus)

        If oDeviceToInstall.TC_1_3_DeviceDescriptor(stDev_Descriptor, e_errcode_tmp, stTimeStamp, Nothing, False, s32Rssi) = False Then
          ConsoleMessage(MLString.ml_string(1307, "Accedi a Dispositivo....FALLITO"), True, lblStatus)
          m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.DISPOSITIVO_NON_TROVATO
          boCommand_Ret = False
        Else
          ConsoleMessage(MLString.ml_string(1308, "Accedi a Dispositivo....OK"), False, lblStatus)
          boCommand_Ret = True '<- oDeviceToInstall.TC_1_3_DeviceDescriptor

        End If

        If (boCommand_Ret = True) Then
          ConsoleMessage(MLString.ml_string(1309, "Test Comunicazione..."), False, lblStatus)
          ' The polling test also supplies daDevice_TimeStamp, the device time that later steps
          ' use as the reference for time shifts and consumption dates.
          If oDeviceToInstall.TC_1_1_PollingTest(daDevice_TimeStamp, e_errcode_tmp) = False Then
            ConsoleMessage(MLString.ml_string(1310, "Test Comunicazione...FALLITO dovuto a ") & e_errcode_tmp.ToString, True, lblStatus)
            m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.DISPOSITIVO_NON_TROVATO
            boCommand_Ret = False
          Else
            ConsoleMessage(MLString.ml_string(1311, "Test Comunicazione...OK"), False, lblStatus)
            boCommand_Ret = True
          End If

        End If

        prgProgress.Maximum = 10


      Case e_StartupMode.USE_RADIO_WAKEUP

        ' Before the wakeup, the device panel shows the expected identity. The serial comes from
        ' txtWORSerialNumber, and family, type and model come from bytes 0, 1 and 2 of the array
        ' GetDTFFromModelName returns for ExpectedDeviceModel. The panel is drawn in GreenYellow
        ' and redrawn in black with the real or an empty descriptor once the connect phase ends.
        Dim stdevdescInit As t_PRODUCT_DESCRIPTOR = New t_PRODUCT_DESCRIPTOR

        stdevdescInit.SerialNumber = txtWORSerialNumber.Text
        Dim dtfini() As Byte = CDevice.GetDTFFromModelName(CDeviceJUST868.GetModelNameFromDevice(ExpectedDeviceModel))
        stdevdescInit.DeviceFamily = dtfini(0)
        stdevdescInit.DeviceType = dtfini(1)
        stdevdescInit.DeviceModel = dtfini(2)
        PopulateDevicePannel(stdevdescInit, Color.GreenYellow)

        ConsoleMessage(MLString.ml_string(1312, "Inizio Risveglio via Wakeup"), False, lblStatus)
        ' A failed wakeup returns False straight away, bypassing the common failure handling after
        ' End Select. Neither the cause nor the panel is updated on this path.
        If ExecuteWakeUpDevice() = False Then
          ConsoleMessage(MLString.ml_string(1313, "Il dispositivio selezionato non è raggiungibile."), Not HideInternalMessages, lblStatus)
          boCommand_Ret = False


          Return False
        Else

          boCommand_Ret = True


          If IsNothing(m_CInterface) Then
            m_boInstallationStatus = False
            m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.WAKEUP_INTERROTTO
            ConsoleMessage(MLString.ml_string(1314, "Operazione di Wakeup Interrotta"), Not m_boHideInternalMessages, lblStatus)
            ExecuteInstallation_Actions = False
            Exit Function
          Else

            ' boCommand_Ret is always True at this point. The block repeats the open-link
            ' sequence: descriptor read, then polling test. Here errors are shown unless
            ' m_boHideInternalMessages is set.
            If boCommand_Ret = True Then
              oDeviceToInstall.SetCurrentInterface = m_CInterface

              ConsoleMessage(MLString.ml_string(1306, "Accedi a Dispositivo...."), False, lblStatus)


              If oDeviceToInstall.TC_1_3_DeviceDescriptor(stDev_Descriptor, e_errcode_tmp, stTimeStamp, Nothing, False, s32Rssi) = False Then
                ConsoleMessage(MLString.ml_string(1307, "Accedi a Dispositivo....FALLITO"), Not m_boHideInternalMessages, lblStatus)
                m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.DISPOSITIVO_NON_TROVATO
                boCommand_Ret = False
              Else
                ConsoleMessage(MLString.ml_string(1308, "Accedi a Dispositivo....OK"), False, lblStatus)
                boCommand_Ret = True
              End If

              If boCommand_Ret = True Then
                ConsoleMessage(MLString.ml_string(1309, "Test Comunicazione..."), False, lblStatus)
                oDeviceToInstall.SetCurrentInterface = m_CInterface
                If oDeviceToInstall.TC_1_1_PollingTest(daDevice_TimeStamp, e_errcode_tmp) = False Then
                  ConsoleMessage(MLString.ml_string(1316, "Test Comunicazione...FALLITO"), Not m_boHideInternalMessages, lblStatus)
                  m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.DISPOSITIVO_NON_TROVATO

                  boCommand_Ret = False
                Else
                  ConsoleMessage(MLString.ml_string(1311, "Test Comunicazione...OK"), False, lblStatus)
                  boCommand_Ret = True
                End If

              End If

              prgProgress.Maximum = 10

            End If
          End If
        End If

      ' An unknown startup mode returns False and leaves m_CauseOfParametrizationFailure as it
      ' was.
      Case Else

        m_boInstallationStatus = False
        ConsoleMessage(MLString.ml_string(1317, "Impossibile connettersi al dispositivo, selezionato metodo di Associazione non valido"), True, lblStatus)

        Return False

    End Select

    ' Common connect failure: the descriptor is replaced by an empty structure and displayed, so
    ' no earlier identity stays on screen, and the result is False. Nothing else runs, because
    ' every later step sits in the Else branch.
    If boCommand_Ret = False Then
      stDev_Descriptor = New t_PRODUCT_DESCRIPTOR
      m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.DISPOSITIVO_NON_TROVATO
      PopulateDevicePannel(stDev_Descriptor, Color.Black)


      ConsoleMessage(MLString.ml_string(1765, "Impossibile connettersi al dispositivo, l' operazione verrà interrotta"), Not m_boHideInternalMessages, lblStatus)
      m_boInstallationStatus = False
      ExecuteInstallation_Actions = False
    Else

      ' The descriptor and device timestamp are copied into the record. daDeviceTimestamp is the
      ' reference used later to shift the last-failure time and to map requested consumption
      ' dates. DoEvents lets the panel repaint before the long command sequence.
      stDeviceInstallInfo.stDeviceDescriptor = stDev_Descriptor
      stDeviceInstallInfo.daDeviceTimestamp = daDevice_TimeStamp
      PopulateDevicePannel(stDev_Descriptor, Color.Black)
      Application.DoEvents()


      'Stima dei TCs da fare
      Dim tmp_max_prgBar As Integer = prgProgress.Maximum

      ' The maximum grows by one configuration read for the backup, one write and one read for the
      ' verify, each skipped when its Avoid flag is set; one step is removed when history erase is
      ' avoided. For example, a base of 10 plus read 5, write 5 and read 5 gives 25.
      If AvoidBackupOldConfig = False Then
        prgProgress.Maximum = prgProgress.Maximum + oDeviceToInstall.NumberOfTC_ReadConfiguration(stDev_Descriptor)
      End If

      prgProgress.Maximum = prgProgress.Maximum + oDeviceToInstall.NumberOfTC_WriteConfiguration(stDev_Descriptor)

      If AvoidCheckNewConfig = False Then
        prgProgress.Maximum = prgProgress.Maximum + oDeviceToInstall.NumberOfTC_ReadConfiguration(stDev_Descriptor)
      End If

      If AvoidEraseHistoryTable = True Then
        prgProgress.Maximum = prgProgress.Maximum - 1
      End If

      ' A second device object, built from the real descriptor, runs all later commands. It shares
      ' m_CInterface with oDeviceToInstall, which is still used for SetAndCheckTime.
      m_oDeviceJUST868 = New CDeviceJUST868(stDev_Descriptor)
      m_oDeviceJUST868.SetCurrentInterface = m_CInterface

      ' Advances by the ratio of the new maximum to the old one, rounded. With 25 and 10 the ratio
      ' 2.5 rounds to 2, because Math.Round sends halves to the even neighbour, so Value moves
      ' from 0 to 2.
      prgProgress.Value = prgProgress.Value + CInt(Round(Round(prgProgress.Maximum / tmp_max_prgBar, 0)))

      Dim strModelName As String = GetModelNameFromProdDescription(stDeviceInstallInfo.stDeviceDescriptor, m_Brand)


      ' Model whitelist: a name matching none of the twelve listed device strings is rejected. The
      ' device is reset first. If the reset fails, only the reset error is shown and the cause is
      ' not set to CHECK_MODEL_NOT_SUPPORTED.
      If strModelName <> CDevice.GIUSTO100R_DEVICE_STRING And _
         strModelName <> CDevice.GIUSTO100RE_DEVICE_STRING And _
         strModelName <> CDevice.CONTO100R_DEVICE_STRING And _
         strModelName <> CDevice.CONTO100RE_DEVICE_STRING And _
         strModelName <> CDevice.GIUSTO100N_DEVICE_STRING And _
         strModelName <> CDevice.GIUSTO100NE_DEVICE_STRING And _
         strModelName <> CDevice.CONTO100N_DEVICE_STRING And _
         strModelName <> CDevice.CONTO100NE_DEVICE_STRING And _
         strModelName <> CDevice.GIUSTO100NOMSWMBUS_DEVICE_STRING And _
         strModelName <> CDevice.GIUSTO100NEOMSWMBUS_DEVICE_STRING And _
         strModelName <> CDevice.CONTO100NOMSWMBUS_DEVICE_STRING And _
         strModelName <> CDevice.CONTO100NEOMSWMBUS_DEVICE_STRING Then

        'INTERRUZIONE
        ConsoleMessage(MLString.ml_string(1377, "Esegui reset finale..."), False, lblStatus)
        If m_oDeviceJUST868.TC_1_6_ResetDevice(daDevice_TimeStamp, 99) = False Then
          ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), False, lblStatus)
          ExecuteInstallation_Actions = False
        Else
          ConsoleMessage(MLString.ml_string(1358, "Esegui reset Finale...OK!"), False, lblStatus)

          strTMP = MLString.ml_string(1315, " Trovato Dispositivo Tipo: ") & strModelName & vbNewLine & _
                   " SN " & stDeviceInstallInfo.stDeviceDescriptor.SerialNumber & vbNewLine & _
                   MLString.ml_string(1318, "L'installazione non puo' continuare perchè è stato identificato un ") & _
                   MLString.ml_string(1319, "dispositivo non valido")

          ConsoleMessage(strTMP, Not HideUserErrorMessages, lblStatus)
          m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.CHECK_MODEL_NOT_SUPPORTED
          m_boInstallationStatus = False
          ExecuteInstallation_Actions = False
        End If


      ElseIf ExpectedDeviceModel <> e_SUPPORTED_DEVICES.GENERIC AndAlso strModelName <> GetModelNameFromDevice(ExpectedDeviceModel) Then

        'plaese notice that the generic managemendt is not affected by the following
        '"wrong device model check"
        ' this is due to the already effected validation check in the device selection step

        'INTERRUZIONE
        m_boInstallationStatus = False

        ConsoleMessage(MLString.ml_string(1377, "Esegui reset finale..."), False, lblStatus)
        If m_oDeviceJUST868.TC_1_6_ResetDevice(daDevice_TimeStamp, 99) = False Then
          ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), False, lblStatus)
          ExecuteInstallation_Actions = False
        Else
          ConsoleMessage(MLString.ml_string(1358, "Esegui reset Finale...OK!"), False, lblStatus)


          strTMP = MLString.ml_string(1318, "L'installazione non puo' continuare perchè è stato identificato un ") & _
                   MLString.ml_string(1320, "dispositivo diverso da quello previsto") & vbNewLine & _
                   MLString.ml_string(1321, "Atteso un: ") & ExpectedDeviceModel.ToString & _
                   MLString.ml_string(1322, ", Il Dispositivo Rilevato è di tipo: ") & strModelName & vbNewLine & _
                   " SN " & stDeviceInstallInfo.stDeviceDescriptor.SerialNumber & vbNewLine


          m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.WRITE_MEASURES_FAILURE

          ConsoleMessage(strTMP, Not HideUserErrorMessages, lblStatus)
          ExecuteInstallation_Actions = False
        End If
      Else
        'CHECK IF DEVICE IT IS ALREADY IN LIST OF INSTALLED

        If IsNothing(ListOfSN) = False Then
          If ListOfSN.Count > 0 Then
            For i = 0 To ListOfSN.Count - 1
              If stDeviceInstallInfo.stDeviceDescriptor.SerialNumber = ListOfSN(i) Then
                'ALREADY PROGRAMMED


                strTMP = MLString.ml_string(1323, " Il Dispositivo Rilevato: ") & strModelName & vbNewLine & _
                         MLString.ml_string(1324, " ha un SN ") & stDeviceInstallInfo.stDeviceDescriptor.SerialNumber & vbNewLine
                strTMP = strTMP & MLString.ml_string(1325, "corrispondente ad un dispositivo già stato installato. Impossibile continuare")

                ConsoleMessage(strTMP, Not m_boHideInternalMessages, lblStatus)
                m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.CHECK_SN_ALREADY_EXISTING
                m_boInstallationStatus = False
                ExecuteInstallation_Actions = False
                Exit Function
              End If
            Next

          End If
        End If


        ' Outside a factory restore, firmware that supports power save needs a wake schedule.
        ' NoAlertIfMissing is True only when all four schedule fields are 0 or 255, meaning none
        ' was entered. Note that these fields are read from the form-level m_stDeviceInstallInfo,
        ' not from the parameter.
        If m_boForceFactoryRestore = False Then
          Dim NoAlertIfMissing As Boolean = (m_stDeviceInstallInfo.stInputInfo.uAwakeningHH = Byte.MaxValue OrElse m_stDeviceInstallInfo.stInputInfo.uAwakeningHH = 0) And _
                               (m_stDeviceInstallInfo.stInputInfo.uSleepyHH = Byte.MaxValue OrElse m_stDeviceInstallInfo.stInputInfo.uSleepyHH = 0) And _
                               (m_stDeviceInstallInfo.stInputInfo.uSleepyDD = Byte.MaxValue OrElse m_stDeviceInstallInfo.stInputInfo.uSleepyDD = 0) And _
                               (m_stDeviceInstallInfo.stInputInfo.uNumAwakeningDDs = Byte.MaxValue OrElse m_stDeviceInstallInfo.stInputInfo.uNumAwakeningDDs = 0)


          ' And binds tighter than OrElse, so the test reads ((R model And R version) OrElse (N
          ' model And N version)) And NoAlertIfMissing. EndsWith matches only these exact
          ' suffixes: a name ending in "100N2E" matches neither "100N" nor "100NE" and skips the
          ' check.
          If ((strModelName.EndsWith("100R") Or strModelName.EndsWith("100RE")) And _
              New Version(stDev_Descriptor.FW_Ver, stDev_Descriptor.FW_Rev, stDev_Descriptor.FW_Pacth) >= CSupportedDevice.MIN_100R_HCA_VERSION_POWERSAVE_SUPPORTED _
              OrElse (strModelName.EndsWith("100N") Or strModelName.EndsWith("100NE")) And _
              New Version(stDev_Descriptor.FW_Ver, stDev_Descriptor.FW_Rev, stDev_Descriptor.FW_Pacth) >= CSupportedDevice.MIN_100N_HCA_VERSION_POWERSAVE_SUPPORTED) _
          And _
          NoAlertIfMissing Then

            ' The error box blocks until OK is pressed. The run then returns False with
            ' MISSING_AWAKENING_COMFIG, and the device is not reset.
            MessageBox.Show("Impossibile continuare! Spostarsi in scheda 'Dispositivi' e specificare una configurazione di risveglio del ripartitore.", _
                            "Avviso!",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

            m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.MISSING_AWAKENING_COMFIG
            'COMMAND IS FINISHED
            ExecuteInstallation_Actions = False
            Exit Function

          End If
          ' For models ending in "100N2E" with firmware exactly 0.3.1 or 0.2.0, the wireless M-Bus
          ' AES key in the form-level m_stDeviceInstallInfo is replaced with 16 bytes of 0xFF.
          ' Other versions keep the key that was entered.
          Dim ver As Version = New Version(stDev_Descriptor.FW_Ver, stDev_Descriptor.FW_Rev, stDev_Descriptor.FW_Pacth)
          If (strModelName.EndsWith("100N2E")) Then

            If ver = New Version(0, 3, 1) OrElse ver = New Version(0, 2, 0) Then

              m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.kau8_WMBUSAESKey = New Byte() {255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255}

            End If
          End If


        End If


        'CHECK IF PROTECTIONS ARE ACTIVED
        ConsoleMessage(MLString.ml_string(1326, "Verifica stato protezioni.."), False, lblStatus)

        ' Metering status read before any change. It fills MeteringBefore and the raw payload,
        ' both stored in stMeteringStatus. MeteringBefore later serves as the source value when
        ' the display heat consumption is rewritten or converted.
        Dim MeteringBefore As t_JUST868_TM50_MeasureStatus = New t_JUST868_TM50_MeasureStatus


        ' A failure records CANNOT_READ_METERING_INFO. Every later step sits in the Else branch,
        ' so nothing else is sent and the device is not reset.
        If m_oDeviceJUST868.TC_5_0_GetMeteringStatus(MeteringBefore, au8TMPayLoad, e_errcode_tmp, stTM_HEADER_INFO, m_boHideInternalMessages, s32Rssi) = False Then
          ConsoleMessage(MLString.ml_string(1327, "Verifica Stato Protezioni..ERRORE!"), Not HideUserErrorMessages, lblStatus)
          m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.CANNOT_READ_METERING_INFO
          ExecuteInstallation_Actions = False
        Else

          ConsoleMessage(MLString.ml_string(1328, "Verifica Stato Protezioni...OK!"), False, lblStatus)

          stDeviceInstallInfo.stMeteringStatus.boPreset = True
          stDeviceInstallInfo.stMeteringStatus.downloadDate = Now()
          stDeviceInstallInfo.stMeteringStatus.au8Buffer = au8TMPayLoad
          stDeviceInstallInfo.stMeteringStatus.stRegisters = MeteringBefore

          ' s32Rssi is refreshed from the last signal strength the interface received.
          s32Rssi = m_CInterface.LastRSSI

          ' leave decides whether installation proceeds. In the open-link mode the tamper check is
          ' skipped. Otherwise, with tamper protection requested, the run continues only when
          ' TamperOpen is False and Cfg1_High is True. For example, TamperOpen False with
          ' Cfg1_High False still fails with CHECK_TAMPER_OPEN after a reset.
          Dim leave As Boolean = False

          'DEVELOPMENT Section
          If StartUpMode = e_StartupMode.AVOID_ACTION_TO_OPEN_LINK Then
            leave = True
          Else
            'PRODUCTION part

            'TamperOpen: 0 - Anomalia di manomissione non attiva; 1 - Anomalia di manomissione attiva

            If stDeviceInstallInfo.stInputInfo.boActivateTamperProtection = True Then
              If stDeviceInstallInfo.stMeteringStatus.stRegisters.stButtAndIo.TamperOpen = True Or _
                   stDeviceInstallInfo.stMeteringStatus.stRegisters.stButtAndIo.Cfg1_High = False Then
                leave = False
              Else
                leave = True
              End If
            Else
              leave = True
            End If
          End If

          ' Tamper state not as required: the device is reset, then the message is shown. The
          ' cause is stored in both the form field and the record, but only if the reset
          ' succeeded.
          If leave = False Then
            ConsoleMessage(MLString.ml_string(1377, "Esegui reset finale..."), False, lblStatus)
            If m_oDeviceJUST868.TC_1_6_ResetDevice(daDevice_TimeStamp, 99) = False Then
              ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), False, lblStatus)
              ExecuteInstallation_Actions = False
            Else

              ConsoleMessage(MLString.ml_string(1358, "Esegui reset Finale...OK!"), False, lblStatus)

              strTMP = MLString.ml_string(1329, "Lo stato delle protezioni non è conforme alla parametrizzazione") & vbNewLine & _
                       MLString.ml_string(1330, "Verificare che il montaggio del dispositivo sia corretto") & vbNewLine & _
                       MLString.ml_string(1348, "e che la protezione di antimanomissione sia stata armata") & vbNewLine

              ConsoleMessage(strTMP, Not HideUserErrorMessages, lblStatus)
              m_boInstallationStatus = False
              m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.CHECK_TAMPER_OPEN
              stDeviceInstallInfo.CauseOfParametrizationFailure = m_CauseOfParametrizationFailure
              ExecuteInstallation_Actions = False
            End If
          Else


            ConsoleMessage(MLString.ml_string(1349, "Stato Protezione Tampering...OK!"), False, lblStatus)


            '/******** TAYLOR SERIES Determination  *******
            ' - the investiment is using EXP parameter exponential and find the coefficently
            '  - when a device configuration is changed, this function could be called
            '*********************************************/

            ConsoleMessage(MLString.ml_string(1350, "Inizio Determinazione Parametri Taylor: ") + Now.ToString, False, lblStatus)

            ' Taylor parameters are looked up from the descriptor and the radiator exponent EXP.
            ' The offset and the 8 coefficients (upper bound 7) go into X0 and F of the input
            ' info, which is passed to GetConfigStreamFromStruct below. A failed lookup returns
            ' False with ESPONENTE_RADIATORE_NON_SUPPORTATO and no reset.
            Dim TaylorOFFSET As Single = Nothing , TaylorCOEFF() As Single = New [Single](7) {}
            Dim TaylorIntegrationTime As UInt16 = Nothing
            Dim TaylorScalingFactor() As UInt16 = New UInt16(7) {}

            If m_oDeviceJUST868.getTaylorSeriesFromDescr(stDev_Descriptor, stDeviceInstallInfo.stInputInfo.EXP, TaylorOFFSET, TaylorCOEFF, TaylorIntegrationTime, TaylorScalingFactor) Then

              stDeviceInstallInfo.stInputInfo.X0 = TaylorOFFSET
              stDeviceInstallInfo.stInputInfo.F = TaylorCOEFF

              ConsoleMessage(MLString.ml_string(1351, "Fine Determinazione Parametri Taylor: ") & Now.ToString, False, lblStatus)
            Else
              'goto because you cannot have the parameters
              ConsoleMessage(MLString.ml_string(1352, "Errore Interno, impossibile trovare i parametri Taylor: ") & Now.ToString, False, lblStatus)
              m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.ESPONENTE_RADIATORE_NON_SUPPORTATO
              m_boInstallationStatus = False
              Return False

            End If

            '******** end of  TAYLOR SERIES Determination

            'imposta valori betac1,betac2 per protocollo
            stDeviceInstallInfo.stInputInfo.Betac1 = CSng(Math.Pow(CType(stDeviceInstallInfo.stInputInfo.Kc1, System.Double), CType(1.0F / stDeviceInstallInfo.stInputInfo.EXP, System.Double)))
            ' Each Betac value is Kc raised to 1/EXP, computed in Double and narrowed to Single.
            ' With Kc1 = 4 and EXP = 2, Betac1 = 4^0.5 = 2; with EXP = 1, Betac equals Kc
            ' unchanged.
            stDeviceInstallInfo.stInputInfo.Betac2 = CSng(Math.Pow(CType(stDeviceInstallInfo.stInputInfo.Kc2, System.Double), CType(1.0F / stDeviceInstallInfo.stInputInfo.EXP, System.Double)))

            stDeviceInstallInfo.stInputInfo.boUserConfig = 1 'Forzatura

            ' Radiator compensation table. Because And binds tighter than Or, the firmware test
            ' applies only to 100R/100RE, while 100N and 100NE always get the table. The test
            ' checks each component on its own: 0.7.0 and 0.8.2 pass, but 1.3.0 fails because its
            ' Rev of 3 is below 7. The mode is set to NONE while the list is filled.
            Dim strDevModel As String = GetModelNameFromProdDescription(stDev_Descriptor, m_Brand)

            If (strDevModel = CDevice.GIUSTO100N_DEVICE_STRING) Or
               (strDevModel = CDevice.GIUSTO100NE_DEVICE_STRING) Or
                ((strDevModel = CDevice.GIUSTO100R_DEVICE_STRING) Or (strDevModel = CDevice.GIUSTO100RE_DEVICE_STRING)) And
                (stDev_Descriptor.FW_Ver >= 0 And
                 stDev_Descriptor.FW_Rev >= 7 And
                 stDev_Descriptor.FW_Pacth >= 0) Then


              stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.NONE

              stDeviceInstallInfo.stInputInfo.C1comp_TRcorr = New List(Of t_C1comp_TRcorr)

              ' Each entry pairs the values at the same index in c1_comp_RefRadiator_Model and
              ' c2_comp_RefRadiator_Model, divided by 100: a stored 125 becomes 1.25. The loop
              ' bound comes from the c1 array, so the c2 array must be at least as long.
              For i = 0 To c1_comp_RefRadiator_Model.Length - 1
                Dim Ci As t_C1comp_TRcorr
                Ci.fTR = c1_comp_RefRadiator_Model(i) / 100.0F
                Ci.fTRerr = c2_comp_RefRadiator_Model(i) / 100.0F
                stDeviceInstallInfo.stInputInfo.C1comp_TRcorr.Add(Ci)
              Next

            End If

            ConsoleMessage(MLString.ml_string(1346, "Leggi lo stato del Dispositivo..."), False, lblStatus)

            ' Status read before the write. A failure records GET_STATO_DISPOSITIVO_FALLITA and
            ' clears m_boInstallationStatus but does not stop the run: later steps still execute,
            ' and a successful final reset sets the status back to True.
            If m_oDeviceJUST868.TC_5_1_GetStatus(&HFF, &HFF, stJUST868STATUS, au8TMPayLoad, e_errcode_tmp, m_boHideInternalMessages, s32Rssi) = False Then
              ConsoleMessage( _
                                MLString.ml_string(1345, "Leggi lo stato del Dispositivo...ERRORE!"), True, lblStatus)
              m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_STATO_DISPOSITIVO_FALLITA
              m_boInstallationStatus = False
            Else

              ConsoleMessage(MLString.ml_string(1347, "Leggi lo stato del Dispositivo...OK!"), False, lblStatus)

              stDeviceInstallInfo.stStatusBefore.boPreset = True
              stDeviceInstallInfo.stStatusBefore.downloadDate = Now()
              stDeviceInstallInfo.stStatusBefore.au8Buffer = au8TMPayLoad

              ' The last-failure time is shifted by the gap between the PC clock now and the
              ' device timestamp taken at connect. With a device time of 10:00:00 and a PC time of
              ' 10:00:05, a last failure at 09:30:00 is stored as 09:30:05. If the conversion
              ' fails, the value stays as read.
              Dim tmp1 As Date = Now()
              Dim diff As TimeSpan = tmp1.Subtract(stDeviceInstallInfo.daDeviceTimestamp)


              Dim RelTimestampBefore As DateTime
              If CUtils.ConvertTMTCTimeStampToDate2(stJUST868STATUS.stLastFailures.stTime, RelTimestampBefore) = True Then
                RelTimestampBefore = RelTimestampBefore.Add(diff)
                stJUST868STATUS.stLastFailures.stTime = CUtils.ConvertDateToTimestamp(RelTimestampBefore)

              End If


              stDeviceInstallInfo.stStatusBefore.stStatusJUST868 = stJUST868STATUS


              Dim Rssi As Int32 = m_CInterface.LastRSSI

            End If

            ' The configuration backup runs unless it is skipped, and it is forced whenever a
            ' later step needs it. The CONVERTED display update and the requested consumptions
            ' both use stConfigurationBefore.stConfig for the old Kq60, Kc2 and Kc1. The
            ' Force_ReadRequestDate and OnlyDonwloadConsumption flags also force it.
            If AvoidBackupOldConfig = False Or _
                m_UpdateHeatConsumption = e_DISPLAY_UPDATE_MODE.CONVERTED Or _
                m_listOfRequestedConsumption.Count > 0 Or _
                Force_ReadRequestDate = True Or _
                OnlyDonwloadConsumption = True Then

              ConsoleMessage(MLString.ml_string(1338, "Esegui backup della Configurazione..."), False, lblStatus)

              If ExecuteDownloadConfiguration(stDev_Descriptor, u16Sigfox, au8TMPayLoad) = False Then
                'error

                ConsoleMessage(MLString.ml_string(1337, "Esegui backup della Configurazione...FAILED!"), True, lblStatus)
                m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_CONFIGURAZIONE_FALLITA
                m_boInstallationStatus = False
                ExecuteInstallation_Actions = False
                Exit Function
              Else

                ConsoleMessage(MLString.ml_string(1336, "Esegui backup della Configurazione...OK!"), False, lblStatus)

                stDeviceInstallInfo.stConfigurationBefore.downloadDate = Now()
                stDeviceInstallInfo.stConfigurationBefore.au8Buffer = au8TMPayLoad
                stDeviceInstallInfo.stConfigurationBefore.boPreset = True


                ' Decoding the downloaded bytes is what detects an unsupported configuration
                ' layout. On failure the run stops before any write, with
                ' GET_CONFIGURAZIONE_FALLITA.
                If m_oDeviceJUST868.ConvertByteArray_TO_CONFIGTABLE(stDeviceInstallInfo.stDeviceDescriptor, stDeviceInstallInfo.stConfigurationBefore.au8Buffer, stDeviceInstallInfo.stConfigurationBefore.stConfig) = False Then

                  'error in version
                  strTMP = MLString.ml_string(1335, "Verifica dell'installazione Fallita. ") & vbNewLine & _
                           MLString.ml_string(1334, " Versione di Ripartitore non è supportata. ") & vbNewLine & _
                           MLString.ml_string(1333, "L'operazione verrà interrotta. Fornirsi di una versione ") & vbNewLine & _
                           MLString.ml_string(1332, "più aggiornata del Software di Installazione")

                  ConsoleMessage(strTMP, True, lblStatus)
                  m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_CONFIGURAZIONE_FALLITA
                  m_boInstallationStatus = False
                  ExecuteInstallation_Actions = False
                  Exit Function
                End If

              End If

            Else

              ConsoleMessage(MLString.ml_string(1384, "Esegui backup della Configurazione...Skipped"), False, lblStatus)

            End If

            ' Each requested consumption is first marked MISSING, then mapped, relative to the
            ' device timestamp, to a reference period and a day index within that period. Requests
            ' that are never matched later stay MISSING.
            If m_listOfRequestedConsumption.Count > 0 Then
              'HERE WE HAVE TO CHECK IF THE REQUESTED CONSUMPTIONS ARE COHERENT WITH TO THE INSTALL PARAM
              Dim actual_date As Date = stDeviceInstallInfo.daDeviceTimestamp
              Dim foundreference As Boolean = False
              Dim list_couple As List(Of frmJUST868_ManageInstall.CT53Couple) = New List(Of CT53Couple)

              For i = 0 To m_listOfRequestedConsumption.Count - 1

                m_listOfRequestedConsumption.Item(i).Validity = CConsumption.E_Validity.MISSING


                Dim couple As CT53Couple = New CT53Couple

                Dim RequestedConsumptionDay As DateTime
                Dim MinDateFromRequestedDDHH As DateTime
                Dim DDIndexFromRequestedDDHH As Int32
                Dim ReferencePeriodFromRequestedDDHH As Byte

                GetRequestData(actual_date, m_listOfRequestedConsumption.Item(i).QueryDate, Now(), RequestedConsumptionDay)


                GetTM53ReferencePeriodFromDate(RequestedConsumptionDay, MinDateFromRequestedDDHH, DDIndexFromRequestedDDHH, ReferencePeriodFromRequestedDDHH)

                couple.DayIndex = DDIndexFromRequestedDDHH
                couple.u8ReferencePeriod = ReferencePeriodFromRequestedDDHH
                couple.startingDate = MinDateFromRequestedDDHH
                couple.QueryDate = m_listOfRequestedConsumption.Item(i).QueryDate

                couple.ConsumptionValue = 0
                list_couple.Add(couple)

              Next

              ' Distinct reference periods are collected by linear search so each period is
              ' downloaded only once. Requests that fall in periods 3, 3 and 5 give {3, 5} and
              ' therefore two TC_5_3 calls.
              Dim ListReferencePeriods As List(Of Byte) = New List(Of Byte)

              'find unique reference periods
              For i = 0 To list_couple.Count - 1

                If ListReferencePeriods.Count = 0 Then

                  ListReferencePeriods.Add(list_couple.Item(i).u8ReferencePeriod)


                Else

                  foundreference = False
                  For j = 0 To ListReferencePeriods.Count - 1

                    If list_couple.Item(i).u8ReferencePeriod = ListReferencePeriods.Item(j) Then
                      foundreference = True
                    End If
                  Next
                  If foundreference = False Then
                    ListReferencePeriods.Add(list_couple.Item(i).u8ReferencePeriod)
                  End If
                End If
              Next

              'now execute the download for every reference period
              tmp_max_prgBar = prgProgress.Maximum
              ' The maximum grows by one step per period, and the value advances by the rounded
              ' ratio plus one. Going from 25 to 27 with two periods, 27/25 = 1.08 rounds to 1, so
              ' Value rises by 2.
              prgProgress.Maximum = prgProgress.Maximum + ListReferencePeriods.Count
              prgProgress.Value = prgProgress.Value + CInt(Round(Round(prgProgress.Maximum / tmp_max_prgBar, 0))) + 1

              For i = 0 To ListReferencePeriods.Count - 1

                Dim consummations() As UInt16 = Nothing

                ConsoleMessage(String.Format("Leggi i consumi richiesti {0}/{1}....", i + 1, ListReferencePeriods.Count), False, lblStatus)

                ' Any failed period download ends the run with GET_CONSUMO_FALLITA. No request is
                ' marked OK in that case, since validity is set only after every period has been
                ' read.
                If m_oDeviceJUST868.TC_5_3_DailyConsumption(ListReferencePeriods.Item(i), consummations, e_errcode_tmp, m_boHideInternalMessages) = False Then

                  ConsoleMessage(String.Format("Leggi i consumi richiesti {0}/{1}... FAILED", i + 1, ListReferencePeriods.Count), False, lblStatus)

                  m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_CONSUMO_FALLITA
                  m_boInstallationStatus = False
                  ExecuteInstallation_Actions = False
                  Exit Function

                Else

                  ConsoleMessage(String.Format("Leggi i consumi richiesti {0}/{1}... OK", i + 1, ListReferencePeriods.Count), False, lblStatus)

                  ' Every couple in this period takes the value at its day index in the returned
                  ' array. The assignment changes the CT53Couple object held in the list, which
                  ' the matching loop below reads.
                  For k = 0 To list_couple.Count - 1

                    If list_couple.Item(k).u8ReferencePeriod = ListReferencePeriods.Item(i) Then
                      list_couple.Item(k).ConsumptionValue = consummations(list_couple.Item(k).DayIndex)
                    End If

                  Next

                End If

              Next

              ' Requests are matched to couples by exact QueryDate equality. A match marks the
              ' request OK, keeps the raw value and sets the scale type from DeviceState: unit
              ' scale for UNIT_SCALE or UNPARAMETRIZED, production scale otherwise. The value is
              ' then converted using the new Kq60, Kc2, Kc1 and Cover against the old
              ' configuration's Kq60, Kc2 and Kc1.
              For i = 0 To m_listOfRequestedConsumption.Count - 1

                For j = 0 To list_couple.Count - 1

                  If Date.Compare(m_listOfRequestedConsumption.Item(i).QueryDate, list_couple.Item(j).QueryDate) = 0 Then
                    m_listOfRequestedConsumption.Item(i).Validity = CConsumption.E_Validity.OK
                    m_listOfRequestedConsumption.Item(i).ValueNotRettified = list_couple.Item(j).ConsumptionValue
                    m_listOfRequestedConsumption.Item(i).type = CConsumption.E_ConsumptionType.PRODUCTION_SCALE
                    If DeviceState = CDeviceJUST868.e_OPERATIVE_MODES.UNIT_SCALE Or DeviceState = CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED Then
                      m_listOfRequestedConsumption.Item(i).type = CConsumption.E_ConsumptionType.UNIT_SCALE
                    Else
                      m_listOfRequestedConsumption.Item(i).type = CConsumption.E_ConsumptionType.PRODUCTION_SCALE
                    End If
                    m_listOfRequestedConsumption.Item(i).Value = CDeviceJUST868.GetConsumptionCorrectionFromFactoryDefaultValues(stDeviceInstallInfo.stInputInfo.Kq60, _
                                                                                                                                stDeviceInstallInfo.stInputInfo.Kc2, _
                                                                                                                                stDeviceInstallInfo.stInputInfo.Kc1, _
                                                                                                                                stDeviceInstallInfo.stInputInfo.Cover, _
                                                                                                                                stDeviceInstallInfo.stConfigurationBefore.stConfig.Kq60, _
                                                                                                                                stDeviceInstallInfo.stConfigurationBefore.stConfig.Kc2, _
                                                                                                                                stDeviceInstallInfo.stConfigurationBefore.stConfig.Kc1, _
                                                                                                                                Convert.ToUInt16(m_listOfRequestedConsumption.Item(i).ValueNotRettified))

                  End If

                Next

              Next

            End If

            ' Single-date read: the pre-parametrization date is mapped to one reference period.
            ' The whole daily array is stored in stMeasureBefore with its reference, and the value
            ' at the computed day index goes into m_u16RequestConsumption. A failed read ends the
            ' run with GET_STATO_DISPOSITIVO_FALLITA.
            If Force_ReadRequestDate = True Then

              Dim consummations() As UInt16 = Nothing
              Dim ConsumptionDay As DateTime
              Dim MinDateFromRequestedDDHH As DateTime
              Dim DDIndexFromRequestedDDHH As Int32
              Dim ReferencePeriodFromRequestedDDHH As Byte

              GetRequestData(stDeviceInstallInfo.daDeviceTimestamp, PreParamRequestConsumptionDate, Now(), ConsumptionDay)
              GetTM53ReferencePeriodFromDate(ConsumptionDay, MinDateFromRequestedDDHH, DDIndexFromRequestedDDHH, ReferencePeriodFromRequestedDDHH)


              ConsoleMessage(MLString.ml_string(1344, "Leggi i consumi del giorno richiesto.."), False, lblStatus)

              If m_oDeviceJUST868.TC_5_3_DailyConsumption(ReferencePeriodFromRequestedDDHH, consummations, e_errcode_tmp, m_boHideInternalMessages) = False Then

                ConsoleMessage(MLString.ml_string(1343, "Leggi i consumi del giorno richiesto..FAILED"), False, lblStatus)

                m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_STATO_DISPOSITIVO_FALLITA
                m_boInstallationStatus = False
                ExecuteInstallation_Actions = False
                Exit Function
              Else
                ConsoleMessage(MLString.ml_string(1342, "Leggi i consumi del giorno richiesto..OK!"), False, lblStatus)


              End If

              stDeviceInstallInfo.stMeasureBefore.boPreset = True
              stDeviceInstallInfo.stMeasureBefore.stDailyConsumptions.Daily = New UInt16(consummations.Length - 1) {}
              stDeviceInstallInfo.stMeasureBefore.stDailyConsumptions.u8Reference = ReferencePeriodFromRequestedDDHH


              stDeviceInstallInfo.stMeasureBefore.downloadDate = Date.Now
              stDeviceInstallInfo.stMeasureBefore.stDailyConsumptions.Daily = consummations

              m_u16RequestConsumption = consummations(DDIndexFromRequestedDDHH)

            End If

            ' Consumption-only mode ends here after the reads: the device is reset and the record
            ' is saved with ONLY_DOWNLOAD_MEASURE_OK and a True result. No time setting, erase or
            ' write takes place. A failed file save is only reported, and the method still returns
            ' True.
            If OnlyDonwloadConsumption = True Then
              ConsoleMessage(MLString.ml_string(1377, "Esegui reset finale..."), False, lblStatus)
              If m_oDeviceJUST868.TC_1_6_ResetDevice(daDevice_TimeStamp, 99) = False Then
                ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), True, lblStatus)
                m_boInstallationStatus = False
                m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.IMPOSSIBILE_ESEGUIRE_RESET
                ExecuteInstallation_Actions = False
              Else
                ConsoleMessage(MLString.ml_string(1358, "Esegui reset Finale...OK!"), False, lblStatus)
                m_boInstallationStatus = True
                prgProgress.Value = prgProgress.Maximum

                ' Value equals Maximum here, so the label shows 100 %; for example, 27 / 27 * 100
                ' = 100.
                lblProgress.Text = (CInt(prgProgress.Value / prgProgress.Maximum * 100)).ToString & " %"

                m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.ONLY_DOWNLOAD_MEASURE_OK
                stDeviceInstallInfo.CauseOfParametrizationFailure = m_CauseOfParametrizationFailure
                stDeviceInstallInfo.boInstallationResult = True
                ConsoleMessage(MLString.ml_string(1357, "Salvataggio File..."), False, lblStatus)
                If FileSave(stDeviceInstallInfo) = True Then
                  'File saved

                  ConsoleMessage(MLString.ml_string(1356, "Salvataggio File...OK!"), False, lblStatus)

                Else
                  'File saved failed


                  ConsoleMessage(MLString.ml_string(1355, "Salvataggio File...FAILED!"), False, lblStatus)
                End If
                ConsoleMessage("Lettura Consumi Completata con successo", Not HideInternalMessages, lblStatus)
                ExecuteInstallation_Actions = m_boInstallationStatus
              End If

            Else

              ' The time is set before any erase, so a failure here returns False with
              ' SETTIME_IS_FAILED and leaves the device configuration untouched.
              ConsoleMessage(MLString.ml_string(1341, "Imposta Data..."), False, lblStatus)


              If oDeviceToInstall.SetAndCheckTime(stTimeStamp, stDev_Descriptor, e_errcode_tmp) = False Then
                ConsoleMessage(MLString.ml_string(1340, "Imposta Data...FALLITO!"), True, lblStatus)
                m_boInstallationStatus = False
                m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.SETTIME_IS_FAILED
                ExecuteInstallation_Actions = False
              Else

                ConsoleMessage(MLString.ml_string(1339, "Imposta Data...OK!"), False, lblStatus)

                ConsoleMessage(MLString.ml_string(1385, "Cancella Configurazione Iniziale..."), False, lblStatus)

                ' The configuration table is erased before the new stream is built. Any failure
                ' from here until the write (history erase, stream build, decode) leaves the
                ' device with an erased configuration table.
                If m_oDeviceJUST868.TC_1_9_EraseConfigTable(CDeviceJUST868.JUST_TABLES_TYPE.CONFIG_TABLE, 99, System.UInt16.MaxValue) = False Then
                  ConsoleMessage(MLString.ml_string(1386, "Cancella Configurazione Iniziale...ERRORE"), True, lblStatus)
                  m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.ERASE_CONFIG_FAILURE
                  m_boInstallationStatus = False
                  ExecuteInstallation_Actions = False
                Else
                  ConsoleMessage(MLString.ml_string(1387, "Cancella Configurazione Iniziale...OK"), False, lblStatus)

                  'erase History Table
                  If m_boAvoidCleanHystoryTable = False Then


                    ConsoleMessage(MLString.ml_string(1388, "Cancella Tabella Consumi..."), False, lblStatus)

                    If m_oDeviceJUST868.TC_1_9_EraseConfigTable(CDeviceJUST868.JUST_TABLES_TYPE.MEASURE_TABLE, 99, System.UInt16.MaxValue) = False Then
                      ConsoleMessage(MLString.ml_string(1376, "Cancella Tabella Consumi...ERRORE"), True, lblStatus)
                      m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.ERASE_HISTORY_FAILURE
                      m_boInstallationStatus = False
                      ExecuteInstallation_Actions = False
                      Exit Function
                    Else

                      ConsoleMessage(MLString.ml_string(1378, "Cancella Tabella Consumi...OK"), False, lblStatus)

                    End If
                  Else

                    ConsoleMessage(MLString.ml_string(1717, "Cancella Tabella Consumi...Skipped"), False, lblStatus)

                  End If

                  ' Factory restore stops after the erase: reset, counter increment, then the
                  ' record is saved with RESTORE_TO_FACTORY_OK. Exit Function runs after either
                  ' reset outcome, so this mode never writes a configuration.
                  If m_boForceFactoryRestore = True Then
                    ConsoleMessage(MLString.ml_string(1377, "Esegui reset finale..."), False, lblStatus)
                    If m_oDeviceJUST868.TC_1_6_ResetDevice(daDevice_TimeStamp, 99) = False Then
                      ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), True, lblStatus)
                      m_boInstallationStatus = False
                      m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.IMPOSSIBILE_ESEGUIRE_RESET
                      ExecuteInstallation_Actions = False
                    Else
                      ConsoleMessage(MLString.ml_string(1358, "Esegui reset Finale...OK!"), False, lblStatus)
                      m_boInstallationStatus = True
                      prgProgress.Value = prgProgress.Maximum

                      lblProgress.Text = (CInt(prgProgress.Value / prgProgress.Maximum * 100)).ToString & " %"

                      If m_boInstallationStatus = True Then
                        ' The counter is incremented only after a successful reset.
                        m_CInterface.WSL868_IncrementCounter(0)
                      End If


                      m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.RESTORE_TO_FACTORY_OK
                      stDeviceInstallInfo.CauseOfParametrizationFailure = m_CauseOfParametrizationFailure
                      stDeviceInstallInfo.boInstallationResult = True
                      ConsoleMessage(MLString.ml_string(1357, "Salvataggio File..."), False, lblStatus)
                      If FileSave(stDeviceInstallInfo) = True Then
                        'File saved

                        ConsoleMessage(MLString.ml_string(1356, "Salvataggio File...OK!"), False, lblStatus)

                      Else
                        'File saved failed


                        ConsoleMessage(MLString.ml_string(1355, "Salvataggio File...FAILED!"), False, lblStatus)
                      End If

                      ' When internal messages are hidden, DoEvents only lets the form refresh
                      ' instead of showing the completion message.
                      If HideInternalMessages = False Then
                        ConsoleMessage(MLString.ml_string(1354, "Installazione Completata con successo"), Not HideInternalMessages, lblStatus)
                      Else
                        Application.DoEvents()
                      End If

                      ExecuteInstallation_Actions = m_boInstallationStatus

                    End If

                    Exit Function

                  End If

                  ' GetConfigStreamFromStruct builds the byte stream from the descriptor and the
                  ' input info, which now hold the Taylor, Betac and compensation values set
                  ' above. It also receives u16Sigfox. Failure is reported as an unsupported
                  ' firmware version.
                  Dim au8cfg() As Byte = Nothing
                  '*******
                  ' WRITE CONFIGURATION IN BYTE STREAM
                  '******
                  If m_oDeviceJUST868.GetConfigStreamFromStruct(stDev_Descriptor, stDeviceInstallInfo.stInputInfo, au8cfg, u16Sigfox) = False Then

                    'error in version
                    strTMP = MLString.ml_string(1379, "La versione del dispositivo non è supportata. ") & vbNewLine & _
                             MLString.ml_string(1333, "L'operazione verrà interrotta. Fornirsi di una versione ") & vbNewLine & _
                             MLString.ml_string(1332, "più aggiornata del Software di Installazione")

                    ConsoleMessage(strTMP, True, lblStatus)

                    m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.VERSIONE_FIRMWARE_NON_SUPPORTATA
                    m_boInstallationStatus = False
                    ExecuteInstallation_Actions = False
                    Exit Function

                  End If


                  ConsoleMessage(MLString.ml_string(1369, "Scrivi Configurazione nel Dispositivo..."), False, lblStatus)


                  'Write configuration
                  stDeviceInstallInfo.stConfigurationWritten.boPreset = True
                  stDeviceInstallInfo.stConfigurationWritten.downloadDate = Now()
                  ' The written buffer holds u16Sigfox bytes of 0xFF followed by the stream. With
                  ' u16Sigfox = 4 and a 100-byte stream it has 104 bytes: indices 0–3 are 0xFF and
                  ' 4–103 hold au8cfg(0)–au8cfg(99). When u16Sigfox is 0, the first loop does not
                  ' run and the buffer equals the stream.
                  Dim tmp_arr(u16Sigfox - 1 + au8cfg.Length) As Byte

                  'initialize the new part to FF
                  For i = 0 To u16Sigfox - 1
                    tmp_arr(i) = Byte.MaxValue
                  Next

                  'copy the old part
                  For i = u16Sigfox To tmp_arr.Length - 1
                    tmp_arr(i) = au8cfg(i - u16Sigfox)
                  Next

                  ' The buffer is stored in the record before the write, so the record keeps the
                  ' intended configuration even if the write fails.
                  stDeviceInstallInfo.stConfigurationWritten.au8Buffer = tmp_arr


                  'unpack always in order to detect the right version
                  If m_oDeviceJUST868.ConvertByteArray_TO_CONFIGTABLE(stDeviceInstallInfo.stDeviceDescriptor, stDeviceInstallInfo.stConfigurationWritten.au8Buffer, stDeviceInstallInfo.stConfigurationWritten.stConfig) = False Then
                    'error in version
                    strTMP = MLString.ml_string(1335, "Verifica dell'installazione Fallita. ") & vbNewLine & _
                             MLString.ml_string(1334, " Versione di Ripartitore non è supportata. ") & vbNewLine & _
                             MLString.ml_string(1333, "L'operazione verrà interrotta. Fornirsi di una versione ") & vbNewLine & _
                             MLString.ml_string(1332, "più aggiornata del Software di Installazione")

                    ConsoleMessage(strTMP, True, lblStatus)

                    m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_CONFIGURAZIONE_FALLITA
                    m_boInstallationStatus = False
                    ExecuteInstallation_Actions = False
                    Exit Function

                  End If

                  ConsoleMessage(MLString.ml_string(1371, "Scrivi Configurazione nel Dispositivo..."), False, lblStatus)

                  ' Only au8cfg and the u16Sigfox offset are sent, not the padded buffer.
                  ' ProbabilyConfigured is set after both outcomes of the write.
                  If m_oDeviceJUST868.JUST868_WriteConfigurationTable(u16Sigfox, au8cfg, e_errcode_tmp, m_boHideInternalMessages) = False Then
                    ConsoleMessage(MLString.ml_string(1370, "Scrivi Configurazione nel Dispositivo...ERRORE"), True, lblStatus)
                    m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.WRITE_CONFIGURAZIONE_FALLITO
                    m_boInstallationStatus = False
                    ProbabilyConfigured = True
                    ExecuteInstallation_Actions = False
                  Else
                    ConsoleMessage(MLString.ml_string(1371, "Scrivi Configurazione nel Dispositivo...OK!"), False, lblStatus)

                    ProbabilyConfigured = True

                    If AvoidCheckNewConfig = False Then
                      'Verify configuration

                      ConsoleMessage(MLString.ml_string(1372, "Verifica Configurazione..."), False, lblStatus)

                      ' Verification reads the configuration back with the same download routine
                      ' used for the backup. It overwrites au8TMPayLoad, and that payload becomes
                      ' stConfigurationVerify.
                      If ExecuteDownloadConfiguration(stDev_Descriptor, u16Sigfox, au8TMPayLoad) = False Then
                        'error
                        ConsoleMessage(MLString.ml_string(1373, "Verifica Configurazione...FAILED!"), True, lblStatus)
                        m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_CONFIGURAZIONE_FALLITA
                        m_boInstallationStatus = False
                        ExecuteInstallation_Actions = False
                        Exit Function
                      End If

                      ConsoleMessage(MLString.ml_string(1374, "Salvataggio Configurazione di Verifica...OK!"), False, lblStatus)
                      stDeviceInstallInfo.stConfigurationVerify.downloadDate = Now()
                      stDeviceInstallInfo.stConfigurationVerify.au8Buffer = au8TMPayLoad
                      stDeviceInstallInfo.stConfigurationVerify.boPreset = True

                      'copy the date in THE TABLE
                      If m_oDeviceJUST868.ConvertByteArray_TO_CONFIGTABLE(stDeviceInstallInfo.stDeviceDescriptor, stDeviceInstallInfo.stConfigurationVerify.au8Buffer, stDeviceInstallInfo.stConfigurationVerify.stConfig) = False Then

                        'error in version
                        strTMP = MLString.ml_string(1335, "Verifica dell'installazione Fallita. ") & vbNewLine & _
                                 MLString.ml_string(1375, " La versione di ripartitore non è supportata. ") & vbNewLine & _
                                 MLString.ml_string(1333, "L'operazione verrà interrotta. Fornirsi di una versione ") & vbNewLine & _
                                 MLString.ml_string(1332, "più aggiornata del Software di Installazione")

                        ConsoleMessage(strTMP, True, lblStatus)

                        m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.VERSIONE_FIRMWARE_NON_SUPPORTATA
                        m_boInstallationStatus = False
                        ExecuteInstallation_Actions = False
                        Exit Function


                      End If

                      Dim res1 As Boolean = True

                      ConsoleMessage(MLString.ml_string(1362, "Inzio Verifica Configurazione..."), False, lblStatus)

                      ' Comparison runs from index u16Sigfox to the end of the read-back buffer,
                      ' so the 0xFF prefix is never compared. The first difference stops the run
                      ' with CHECK_PARAMETRIZZAZIONE_FALLITO and shows the index formatted with
                      ' "X4": index 42 appears as 0x002A.
                      For i = u16Sigfox To stDeviceInstallInfo.stConfigurationVerify.au8Buffer.Length - 1
                        'check only the difference
                        If stDeviceInstallInfo.stConfigurationWritten.au8Buffer(i) <> stDeviceInstallInfo.stConfigurationVerify.au8Buffer(i) Then
                          'parametrisation failure
                          strTMP = MLString.ml_string(1363, "Installazione Fallita. ") & vbNewLine & _
                                   MLString.ml_string(1364, "Errore nella tabella di configurazione all'indirizzo 0x") & i.ToString(MLString.ml_string(1093, "X4")) & vbNewLine & _
                                   MLString.ml_string(1365, "Riprovare")

                          ConsoleMessage(strTMP, True, lblStatus)
                          m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.CHECK_PARAMETRIZZAZIONE_FALLITO
                          res1 = False
                          Exit For
                        End If
                      Next

                      If res1 = True Then
                        ConsoleMessage(MLString.ml_string(1366, "Fine Verifica Configurazione...OK!"), False, lblStatus)

                      Else

                        ' A verification mismatch returns False without a reset, unlike the model
                        ' and tamper rejections.
                        m_boInstallationStatus = False
                        ExecuteInstallation_Actions = False
                        Exit Function

                      End If

                    Else

                      ConsoleMessage(MLString.ml_string(1367, "Verifica Configurazione...Skipped"), False, lblStatus)

                    End If

                    ' Display heat consumption update, when requested. FORCED writes the
                    ' operator's value. LEAVE_SAME_VALUE writes back the value read before
                    ' installation. CONVERTED rescales that value from the old configuration
                    ' factors to the new ones.
                    If m_UpdateHeatConsumption <> e_DISPLAY_UPDATE_MODE.NONE Then

                      prgProgress.Maximum = prgProgress.Maximum + 1

                      Dim HeatCons As UInt16

                      If m_UpdateHeatConsumption = e_DISPLAY_UPDATE_MODE.FORCED Then

                        HeatCons = stDeviceInstallInfo.stInputInfo.HeatConsumptionOnDisplay

                      ElseIf m_UpdateHeatConsumption = e_DISPLAY_UPDATE_MODE.LEAVE_SAME_VALUE Then

                        HeatCons = MeteringBefore.u16HeatCounsumtion

                      ElseIf m_UpdateHeatConsumption = e_DISPLAY_UPDATE_MODE.CONVERTED Then

                        ' CONVERTED depends on the backup made above. Without it, the debugger is
                        ' signalled and the run returns False with the configuration already
                        ' written.
                        If stDeviceInstallInfo.stConfigurationBefore.boPreset = False Then
                          System.Diagnostics.Debugger.Break()
                          ExecuteInstallation_Actions = False
                          Exit Function
                        End If


                        HeatCons = GetConsumptionCorrectionFromFactoryDefaultValues(stDeviceInstallInfo.stInputInfo.Kq60, _
                                                                                    stDeviceInstallInfo.stInputInfo.Kc2, _
                                                                                    stDeviceInstallInfo.stInputInfo.Kc1, _
                                                                                    stDeviceInstallInfo.stInputInfo.Cover, _
                                                                                    stDeviceInstallInfo.stConfigurationBefore.stConfig.Kq60, _
                                                                                    stDeviceInstallInfo.stConfigurationBefore.stConfig.Kc2, _
                                                                                    stDeviceInstallInfo.stConfigurationBefore.stConfig.Kc1, _
                                                                                    MeteringBefore.u16HeatCounsumtion)
                      End If

                      ConsoleMessage(MLString.ml_string(1775, "Aggiorna consumo calore nel dispositivo"), False, lblStatus)

                      'FORCE WRITE
                      If m_oDeviceJUST868.TC_X_5_0_ForceWriteDisplayConsumption(HeatCons, MeteringBefore, au8TMPayLoad, e_errcode_tmp, stTM_HEADER_INFO, m_boHideInternalMessages, s32Rssi) = False Then
                        ' A failed write ends the run after the configuration was already written,
                        ' reusing CANNOT_READ_METERING_INFO as the cause. On success,
                        ' MeteringBefore and the payload are stored as
                        ' stLoadConsumptionMeteringStatus.
                        ConsoleMessage(String.Format("{0}... {1}", MLString.ml_string(1776, "Aggiorna consumo calore nel dispositivo"), MLString.ml_string(1777, "ERRORE!")), True, lblStatus)
                        m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.CANNOT_READ_METERING_INFO
                        ExecuteInstallation_Actions = False
                        Exit Function
                      Else
                        ConsoleMessage(String.Format("{0}... {1}", MLString.ml_string(1555, "Aggiorna consumo calore nel dispositivo"), "OK!"), False, lblStatus)


                        stDeviceInstallInfo.stLoadConsumptionMeteringStatus.boPreset = True
                        stDeviceInstallInfo.stLoadConsumptionMeteringStatus.downloadDate = Now()
                        stDeviceInstallInfo.stLoadConsumptionMeteringStatus.au8Buffer = au8TMPayLoad
                        stDeviceInstallInfo.stLoadConsumptionMeteringStatus.stRegisters = MeteringBefore

                      End If

                    End If


                    ConsoleMessage(MLString.ml_string(1368, "Leggi lo stato del Dispositivo dopo la Parametrizzazione..."), False, lblStatus)

                    ' Status read after the write, with retries: one attempt, then after 1 s up to
                    ' three more, with a 2 s pause after each failure (retry goes 2, 1, 0), so
                    ' four attempts at most. A final failure records GET_STATO_DISPOSITIVO_FALLITA
                    ' but does not prevent the final reset.
                    Dim statusOk As Boolean = m_oDeviceJUST868.TC_5_1_GetStatus(&HFF, &HFF, stJUST868STATUS, au8TMPayLoad, e_errcode_tmp)
                    If statusOk = False Then

                      CUtils.waitTime(1000)
                      Dim retry As Int32 = 2

                      Dim ris As Boolean = False
                      While retry >= 0 AndAlso ris = False
                        ' Here the status read is called with hidden messages, so failed retries
                        ' do not show errors.
                        ris = m_oDeviceJUST868.TC_5_1_GetStatus(&HFF, &HFF, stJUST868STATUS, au8TMPayLoad, e_errcode_tmp, True)
                        If ris Then Exit While
                        retry = retry - 1
                        CUtils.waitTime(2000)
                      End While
                      statusOk = ris
                    End If

                    If statusOk = False Then
                      ConsoleMessage(MLString.ml_string(1361, "Leggi lo stato del Dispositivo dopo la Parametrizzazione....ERRORE!"), True, lblStatus)
                      m_boInstallationStatus = False
                      m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.GET_STATO_DISPOSITIVO_FALLITA
                    Else

                      ConsoleMessage(MLString.ml_string(1359, "Leggi lo stato del Dispositivo dopo la Parametrizzazione....OK!"), False, lblStatus)
                      stDeviceInstallInfo.stStatusAfter.downloadDate = Now()
                      stDeviceInstallInfo.stStatusAfter.au8Buffer = au8TMPayLoad
                      stDeviceInstallInfo.stStatusAfter.stStatusJUST868 = stJUST868STATUS
                    End If

                    ConsoleMessage(MLString.ml_string(1360, "Esegui reset Finale..."), False, lblStatus)
                    ' The final reset uses the same retry pattern, four attempts at most. Its
                    ' success is what makes the installation succeed, and it replaces any cause
                    ' recorded by an earlier failed status read.
                    Dim resetOk As Boolean = m_oDeviceJUST868.TC_1_6_ResetDevice(daDevice_TimeStamp, 99)
                    If resetOk = False Then
                      CUtils.waitTime(1000)
                      Dim retry As Int32 = 2

                      Dim ris As Boolean = False
                      While retry >= 0 AndAlso ris = False
                        ris = m_oDeviceJUST868.TC_1_6_ResetDevice(daDevice_TimeStamp, 99)
                        If ris Then Exit While
                        retry = retry - 1
                        CUtils.waitTime(2000)

                      End While
                      resetOk = ris
                    End If

                    If resetOk = False Then
                      ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), True, lblStatus)
                      m_boInstallationStatus = False
                      m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.IMPOSSIBILE_ESEGUIRE_RESET

                      ExecuteInstallation_Actions = False
                    Else
                      ConsoleMessage(MLString.ml_string(1358, "Esegui reset Finale...OK!"), False, lblStatus)

                      ' A successful reset sets status True, increments the counter, and records
                      ' PARAMETRIZZAZIONE_OK in both the field and the record before saving.
                      m_boInstallationStatus = True
                      If m_boInstallationStatus = True Then
                        m_CInterface.WSL868_IncrementCounter(0)
                      End If

                      m_CauseOfParametrizationFailure = CDeviceJUST868.e_CauseOfParametrizationFailure.PARAMETRIZZAZIONE_OK
                      stDeviceInstallInfo.CauseOfParametrizationFailure = m_CauseOfParametrizationFailure
                      stDeviceInstallInfo.boInstallationResult = True
                      ConsoleMessage(MLString.ml_string(1357, "Salvataggio File..."), False, lblStatus)
                      ' A failed save is only reported. The returned value stays True because it
                      ' comes from m_boInstallationStatus.
                      If FileSave(stDeviceInstallInfo) = True Then
                        'File saved

                        ConsoleMessage(MLString.ml_string(1356, "Salvataggio File...OK!"), False, lblStatus)

                      Else
                        'File saved failed


                        ConsoleMessage(MLString.ml_string(1355, "Salvataggio File...FAILED!"), False, lblStatus)
                      End If

                      If HideInternalMessages = False Then
                        ConsoleMessage(MLString.ml_string(1354, "Installazione Completata con successo"), Not HideInternalMessages, lblStatus)
                      Else
                        Application.DoEvents()

                      End If



                      ExecuteInstallation_Actions = m_boInstallationStatus

                    End If

                  End If


                End If


              End If
            End If

          End If
        End If
      End If


    End If


  End Function

#End Region 'Routines

End Class
