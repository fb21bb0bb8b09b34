' Runs one complete read of a device from this form. It opens the link in one of three start-up
' modes, reads the product descriptor and checks communication, then downloads status, failures
' and metering status. When the matching check boxes are ticked it also downloads measures and the
' configuration, and it ends with a hard reset. Each result is copied into the ByRef info-read
' structure with a download date and a preset or present flag, so the caller can see which
' sections were filled. After the link check, direct device commands go through the form field
' m_oDeviceJUST868, which is rebuilt from the descriptor. Most failed steps log to lblStatus and
' return False at once; only a successful final reset sets m_stDeviceInfoRead.boReadWasOk and
' calls RealignStructure.
Option Strict Off
Option Explicit On

Imports CSeCommons.CSignalStrenghtUtility
Imports CSeCommons.CDevice
Imports CSeCommons.CTMTC
Imports ELSALIN.ELSALIN_globals
Imports CSeCommons
Imports SEUTILS.SwissTools
Imports System.text
Imports CSeCommons.CMeasureConversions
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports SEUTILS.frmGraph
Imports SEUTILS

Partial Public Class frmJUST868_ManageRead
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when every mandatory step and the final reset succeed. StartUpMode chooses
    ''' how the link is opened and is also stored in the result as ReadProcedures. Sections that are
    ''' skipped or not reached keep whatever values the caller's structure already held.
    ''' </summary>
    Private Function JUST868_ExecuteRead_Actions(ByRef stJUST868InfoRead As CDeviceJUST868.t_JUST868_INFO_READ, ByVal StartUpMode As CDeviceJUST868.e_StartupMode) As Boolean

        Dim tmCurrentDevice As DateTime
        Dim daTimestamp As SEUTILS.t_TIMESTAMP
        Dim SwVersion As UShort
        Dim stHdrResponse As CSeCommons.CTMTC.t_TM_HEADER_INFO
        Dim i32ErrorCode As Integer
        ' Each device command writes its error code here. The polling failure message reads this
        ' variable, so it shows whatever code the last command that took it left behind.
        Dim enTmTcError As CTMTC.e_TMTC_ERRORCODES = Nothing

        Dim stringModName As String = MLString.ml_string(1721, "GIUSTO - Leggi Dispositivo")
        Dim boResult As Boolean
        Dim strMsg As String = ""

        ' The button is disabled for the whole run. Only the radio-wakeup failure path and the
        ' common tail after the link stage turn it back on.
        buttExecute.Enabled = False
        lblDownloadStatus.Visible = True
        lblDownloadStatus.Text = ""

        ' This device object is created without a descriptor, because the descriptor is not known
        ' yet. It is used only to read that descriptor and run the link test; the real device
        ' object is built later from the result.
        Dim oDeviceInfo868 As New CDeviceJUST868(Nothing)
        Dim oGIUSTOCInterface As New CSeCommons.CDevice868
        Dim boDmaStopManageRF As Boolean
        Dim boSuspendDurationManageTime As Boolean
        Dim boUseWorOnlyAfterEgr As Boolean
        boDmaStopManageRF = False
        ' These three flags are passed unchanged to the association call in serial-number mode.
        boSuspendDurationManageTime = True
        boUseWorOnlyAfterEgr = False
        Dim stDevDes As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR = Nothing
        lblShowStatus.Enabled = False
        lblShowMeasure.Enabled = False
        lblShowConfigurations.Enabled = False
        ' The association time is in milliseconds. For example, 60000 / 1000 = 60, so the label
        ' reads "60 Secs Left".
        m_AssociationDuration = 60000
        lblAssociationSecondsLeft.Text = CStr(m_AssociationDuration / 1000) & MLString.ml_string(1722, " Secs Left")
        stJUST868InfoRead.daExecutionDate = GetCurrentDate()
        stJUST868InfoRead.ReadProcedures = StartUpMode
        ' The success flag is cleared first, so any early return leaves the shared read record
        ' marked as not read.
        m_stDeviceInfoRead.boReadWasOk = False

        ' Clears the interface's stop request before this run starts.
        m_CInterface.UserForceStopAction = False

        ' In serial-number mode the association call alone decides boResult. The channel is
        ' configured afterwards, with a 3000 ms timeout and 5 retries, for the commands that
        ' follow.
        If StartUpMode = CDeviceJUST868.e_StartupMode.USE_SERIAL_NUMBER_TO_OPEN_LINK Then
            oGIUSTOCInterface.SetCurrentInterface = m_CInterface
            boResult = oGIUSTOCInterface.WSL868_StartAssociation(boDmaStopManageRF, boSuspendDurationManageTime, boUseWorOnlyAfterEgr, stDevDes, tmCurrentDevice, strMsg, lblStatus, txtWORPassword.Text)
            m_CInterface.m_stChannel.Port = m_CInterface.CurrentInterface
            m_CInterface.m_stChannel.Mode = CType(m_CInterface.CurrentMode, CTMTC.e_MODES)
            m_CInterface.m_stChannel.SrcNodeId = CUShort(&HFFFD) 'masterID
            m_CInterface.m_stChannel.DestNodeId = &HFFFE
            m_CInterface.m_stChannel.NextHopNodeId = &HFFFE
            m_CInterface.m_stChannel.TimeoutMillisec = 3000
            m_CInterface.m_stChannel.DisableTimeout = False
            m_CInterface.m_stChannel.broadCastWaitTime = 200 ' [msec]
            m_CInterface.m_stChannel.NumOfRetry = 5
            lblAssociationSecondsLeft.Visible = False
        ElseIf StartUpMode = CDeviceJUST868.e_StartupMode.AVOID_ACTION_TO_OPEN_LINK Then
            lblAssociationSecondsLeft.Visible = False
            m_CInterface.m_stChannel.Port = m_CInterface.CurrentInterface
            m_CInterface.m_stChannel.Mode = CType(m_CInterface.CurrentMode, CTMTC.e_MODES)
            m_CInterface.m_stChannel.SrcNodeId = CUShort(&HFFFD) 'masterID
            m_CInterface.m_stChannel.DestNodeId = &HFFFE
            m_CInterface.m_stChannel.NextHopNodeId = &HFFFE
            m_CInterface.m_stChannel.TimeoutMillisec = 2000
            m_CInterface.m_stChannel.DisableTimeout = False
            m_CInterface.m_stChannel.broadCastWaitTime = 200 ' [msec]
            m_CInterface.m_stChannel.NumOfRetry = 2

            oDeviceInfo868.SetCurrentInterface = m_CInterface
            ' This optional serial sequence runs in order: production hold, then reset, then leave
            ' production. Each step runs only if the previous one succeeded. A failure is only
            ' logged, and the descriptor read below still decides the result.
            If MessageBox.Show(MLString.ml_string(1787, "Manda Dispositivo in Stato di Produzione"), m_ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                If m_CInterface.RS232Interface.DEVICE_PRODUCTION_HOLD(i32ErrorCode) Then
                    If m_CInterface.RS232Interface.DEVICE_RESET_VIA_SERIAL_PORT(i32ErrorCode) Then
                        If Not m_CInterface.RS232Interface.DEVICE_PRODUCTION_LEAVE(i32ErrorCode) Then
                            ConsoleMessage(MLString.ml_string(1788, "Impossibile accedere a seriale (exit from Production)"), True, lblStatus, False, Nothing)
                        End If
                    Else
                        ConsoleMessage(MLString.ml_string(1789, "Impossibile accedere a seriale (reset device)"), True, lblStatus, False, Nothing)
                    End If
                Else
                    ConsoleMessage(MLString.ml_string(1790, "Impossibile accedere a seriale (send to Production)"), True, lblStatus, False, Nothing)
                End If
            End If
            ConsoleMessage(MLString.ml_string(1306, "Accedi a Dispositivo...."), False, lblStatus, False, Nothing)
            ' Unlike the radio-wakeup path, this call passes tmCurrentDevice instead of Nothing as
            ' the device-time argument.
            If Not (oDeviceInfo868.TC_1_3_DeviceDescriptor(stDevDes, enTmTcError, daTimestamp, tmCurrentDevice, False, 0)) Then
                ConsoleMessage(MLString.ml_string(1307, "Accedi a Dispositivo....FALLITO"), True, lblStatus, False, Nothing)
                boResult = False
            Else
                ConsoleMessage(MLString.ml_string(1308, "Accedi a Dispositivo....OK"), False, lblStatus, False, Nothing)
                boResult = True
            End If
        ElseIf StartUpMode = CDeviceJUST868.e_StartupMode.USE_RADIO_WAKEUP Then

            ' If wake-up fails, m_stopByUser tells an operator cancel apart from a device that was
            ' not found. Either way the method re-enables the button and leaves before the common
            ' tail.
            If Not ExecuteWakeUpDevice() Then
                If m_stopByUser Then
                    ConsoleMessage(MLString.ml_string(1719, "Operazione annullata dall'operatore..."), m_boHideInternalMessages = False, lblStatus, False, Nothing)
                Else
                    MessageBox.Show(MLString.ml_string(1399, "Radio Wakeup from Serial Number don't find the device"))
                End If

                boResult = False
                buttExecute.Enabled = True
                Return False
            End If
            ' boResult is set to True here, so the following If always runs. From there the
            ' descriptor read and then the polling test decide the outcome.
            boResult = True

            If boResult Then
                oDeviceInfo868.SetCurrentInterface = m_CInterface
                ConsoleMessage(MLString.ml_string(1400, "Accedi a Dispositivo..."), False, lblStatus, False, Nothing)
                If Not (oDeviceInfo868.TC_1_3_DeviceDescriptor(stDevDes, enTmTcError, daTimestamp, Nothing, False, 0)) Then
                    ' The second argument is the comparison result. It is True only when
                    ' m_boHideInternalMessages is False.
                    ConsoleMessage(MLString.ml_string(1401, "Accedi a Dispositivo...FALLITO"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
                    boResult = False
                Else
                    ConsoleMessage(MLString.ml_string(1402, "Accedi a Dispositivo...OK"), False, lblStatus, False, Nothing)
                    boResult = True
                End If
                If boResult Then

                    ConsoleMessage(MLString.ml_string(1309, "Test Comunicazione..."), False, lblStatus, False, Nothing)
                    oDeviceInfo868.SetCurrentInterface = m_CInterface
                    If Not oDeviceInfo868.TC_1_1_PollingTest(tmCurrentDevice, enTmTcError, False) Then
                        ConsoleMessage(MLString.ml_string(1316, "Test Comunicazione...FALLITO"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
                        boResult = False
                    Else
                        ConsoleMessage(MLString.ml_string(1311, "Test Comunicazione...OK"), False, lblStatus, False, Nothing)
                        boResult = True
                    End If
                End If
            End If
        Else

            ' Any other start-up mode returns before the common tail runs.
            MessageBox.Show(MLString.ml_string(1403, "Selected an invalid method for execute the connection with  GIUSTO"))
            Return False
        End If

        ' Lets pending UI updates, such as the status label, repaint before the rest of the read.
        Application.DoEvents()
        buttExecute.Enabled = True
        ' On failure, the device panel is cleared by passing an empty descriptor.
        If Not boResult Then
            stDevDes = Nothing
            PopulateDevicePannel(stDevDes)
            ConsoleMessage(MLString.ml_string(1778, "Impossibile connettersi al dispositivo, L'operazione verrà interrotta"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
            Return False
        End If

        stJUST868InfoRead.stDeviceDescriptor = stDevDes
        PopulateDevicePannel(stDevDes)

        ' The real device object is built from the descriptor just read. It must share
        ' m_CInterface so its commands use the channel configured above.
        m_oDeviceJUST868 = New CDeviceJUST868(stDevDes)
        m_oDeviceJUST868.SetCurrentInterface = m_CInterface

        ' ExecutePolling refreshes tmCurrentDevice. That value becomes the stored device timestamp
        ' and the basis of the clock deviation below.
        If Not ExecutePolling(tmCurrentDevice) Then
            MessageBox.Show(MLString.ml_string(1405, "Polling test Failed... due to ") & enTmTcError.ToString, stringModName)
            Return False
        End If
        stJUST868InfoRead.daDeviceTimestamp = tmCurrentDevice
        pgbDownloadStatus.Enabled = True
        lblDownloadStatus.Visible = True
        pgbDownloadStatus.Visible = True
        pgbDownloadStatus.Minimum = 0
        pgbDownloadStatus.Maximum = 1
        pgbDownloadStatus.Value = 0

        Dim tmConsole As DateTime = Now()

        Dim durationDeviceTimeAndConsoleTime As TimeSpan
        ' The deviation is console time minus device time, so it is positive when the device clock
        ' is behind. For example, a device 40 minutes slow gives +40 minutes.
        durationDeviceTimeAndConsoleTime = Now().Subtract(stJUST868InfoRead.daDeviceTimestamp)

        Dim stStatus As CDeviceJUST868.t_JUST868_TM51_Status
        Dim au8BufStatus() As Byte
        ConsoleMessage(MLString.ml_string(1346, "Leggi lo stato del Dispositivo..."), False, lblStatus, False, Nothing)
        ' For power-save HCA devices the status buffer is sent pre-filled with one byte; for other
        ' devices it starts as Nothing. The same local buffer variable is later passed to the
        ' metering and configuration reads.
        If ELSALIN_globals.IsAnHcaPowerSave(stDevDes, m_Brand) Then
            au8BufStatus = {&H59}
        End If
        If Not m_oDeviceJUST868.TC_5_1_GetStatus(255, 255, stStatus, au8BufStatus, enTmTcError, False, 0) Then
            ConsoleMessage(MLString.ml_string(1345, "Leggi lo stato del Dispositivo...ERRORE!"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
            Return False
        End If
        ConsoleMessage(MLString.ml_string(1347, "Leggi lo stato del Dispositivo...OK!"), False, lblStatus, False, Nothing)

        stJUST868InfoRead.stStatus.boPreset = True
        stJUST868InfoRead.stStatus.downloadDate = GetCurrentDate()

        stJUST868InfoRead.stStatus.au8Buffer = au8BufStatus
        stJUST868InfoRead.stStatus.stStatusJUST868 = stStatus
        ' WOR counts every wake-up from WOR, valid or not. For example, 3 invalid plus 10 valid
        ' gives 13.
        stJUST868InfoRead.WOR = stStatus.u16NumberOfInvalidWakeUpfromWOR + stStatus.u16NumberOfWakeFromWOR
        lblDownloadStatus.Text = "100 %"
        Dim boFailureRealigned As Boolean
        ' Each read starts from the caller's setting.
        m_boNotRealign = m_boNotRealignByCaller
        ' Realignment stays allowed unless CBIT bit 14 is set. For example, u16CBIT = &H4000 sets
        ' bit 14, which makes boFailureRealigned False and m_boNotRealign True. u16CBIT = 1 leaves
        ' realignment on, and a CBIT of 0 skips the bit test.
        If Not m_boNotRealign Then
            boFailureRealigned = True
            If Not (stJUST868InfoRead.stStatus.stStatusJUST868.u16CBIT = 0) Then
                ' BitArray takes the value as a 32-bit Integer, and bit 0 is the least significant
                ' bit.
                Dim bitCBIT As BitArray = New BitArray(New Integer() {stJUST868InfoRead.stStatus.stStatusJUST868.u16CBIT})
                boFailureRealigned = Not (bitCBIT(14))

            End If
            m_boNotRealign = Not boFailureRealigned
        End If
        Dim sMessageAlert As String = String.Empty
        Dim sMsgBox = MLString.ml_string(1677, "Impossibile eseguire la lettura avanzata.")

        Dim bCanStop As Boolean = False
        ' Unparametrized and unit-scale devices are flagged here. They stop the read only when
        ' m_notAllowUnparaReading is set.
        If (stStatus.u8ApplicationState = CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED) Then
            sMessageAlert = MLString.ml_string(1676, "Dispositivo non parametrizzato")
            bCanStop = True
        ElseIf (stStatus.u8ApplicationState = CDeviceJUST868.e_OPERATIVE_MODES.UNIT_SCALE) Then
            sMessageAlert = MLString.ml_string(1758, "Dispositivo in Scala Unità")
            bCanStop = True
        End If

        If bCanStop AndAlso m_notAllowUnparaReading Then
            ' The format puts the alert, then a blank line, then the generic "cannot read" text.
            MsgBox(String.Format("{0}{2}{2}{1}", sMessageAlert, sMsgBox, vbCrLf))
            m_causeOfFailure = CDeviceJUST868.e_CauseOfReadFailure.UNPARA_UNIT
            ConsoleMessage(MLString.ml_string(1377, "Esegui reset finale..."), False, lblStatus, False, Nothing)
            ' The device is hard-reset even when the read is refused. The method returns False
            ' whether or not that reset succeeds, with m_causeOfFailure recording why.
            If Not m_oDeviceJUST868.TC_1_6_ResetDevice(tmCurrentDevice, TC_1_6_CMDTYPE.HARD_RESET, False) Then
                ConsoleMessage(String.Format("{0}{1}", MLString.ml_string(1377, "Esegui reset finale..."), MLString.ml_string(1757, "ERRORE!")), False, lblStatus, False, Nothing)
            Else
                ConsoleMessage(String.Format("{0}{1}", MLString.ml_string(1377, "Esegui reset finale..."), MLString.ml_string(1692, "OK!")), False, lblStatus, False, Nothing)
            End If
            Return False
        End If
        ' Debug mode always disables realignment, whatever the caller or CBIT decided.
        m_boNotRealign = m_boNotRealign Or g_MODE_DEBUG
        If m_AllowDateWhenDeviationIsToBig Then
            ConsoleMessage(MLString.ml_string(1398, "Verifica data nel dispositivo..."), False, lblStatus, False, Nothing)
            ' Math.Abs makes a fast clock count the same as a slow one. For example, with a
            ' 30-minute limit, both +45 and -45 minutes trigger the update.
            If Math.Abs(durationDeviceTimeAndConsoleTime.TotalMinutes) > m_NumberOfMinsToChangeDate Then
                ConsoleMessage("Forza aggiornamento della data nel dispositivo...", False, lblStatus, False, Nothing)
                panWarningInvalidDate.Visible = True
                ' The warning flag is set whenever the limit is exceeded, even when the device
                ' state prevents correcting the date.
                stJUST868InfoRead.boWarningInvalidDate = True
                ' The clock is written only in OPERATIVE state. In other states only the warning
                ' label explains why the date was left unchanged.
                If stJUST868InfoRead.stStatus.stStatusJUST868.u8ApplicationState = CDeviceJUST868.e_OPERATIVE_MODES.OPERATIVE Then
                    If Not m_oDeviceJUST868.TC_10_10_SetSystemTime(GetCurrentDate(), daTimestamp, enTmTcError) Then
                        ConsoleMessage("Forza aggiornamento della data nel dispositivo... FAILED", m_boHideInternalMessages = False, lblStatus, False, Nothing)
                        Return False
                    End If
                    ConsoleMessage("Forza aggiornamento della data nel dispositivo... OK", False, lblStatus, False, Nothing)
                    lblWarningInvalidDate.Text = MLString.ml_string(1535, "Data Dispositivo = ") & GetCurrentDate.ToLongDateString
                    ' After the device clock is set to console time, the deviation is reset to
                    ' roughly zero.
                    durationDeviceTimeAndConsoleTime = Now().Subtract(Now())
                Else
                    ConsoleMessage(MLString.ml_string(1408, "Dispositivo in Stato ") & stJUST868InfoRead.stStatus.stStatusJUST868.u8ApplicationState.ToString & MLString.ml_string(1409, " La data non può essere modificata"), False, lblStatus, False, Nothing)
                    lblWarningInvalidDate.Text = MLString.ml_string(1410, "Data Invalida -> NON CORRETTA (") & stJUST868InfoRead.stStatus.stStatusJUST868.u8ApplicationState.ToString & MLString.ml_string(1141, ")")
                End If
            End If
        End If
        Dim stFailure() As CSeCommons.CDevice.t_FAILURE = Nothing
        ' Failures are downloaded when the last-failure record reports any, or when CBIT is
        ' nonzero. Otherwise the section is marked absent and keeps a Nothing list.
        If (m_oDeviceJUST868.ThereIsFailure(stStatus.stLastFailures)) Or stStatus.u16CBIT > 0 Then
            pcbFailurePresent.Visible = True
            ConsoleMessage(MLString.ml_string(1411, "Leggi le Failure del Dispositivo... "), False, lblStatus, False, Nothing)
            If Not ExecuteDownloadFailures(stDevDes, stFailure, False) Then
                ConsoleMessage(MLString.ml_string(1412, "Leggi le Failure del Dispositivo...FAILED"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
                Return False
            Else
                ConsoleMessage(MLString.ml_string(1413, "Leggi le Failure del Dispositivo... OK!"), False, lblStatus, False, Nothing)
                stJUST868InfoRead.stFailureNotReAligned.downloadDate = GetCurrentDate()
                stJUST868InfoRead.stFailureNotReAligned.boPresent = True
                stJUST868InfoRead.stFailureNotReAligned.stFailures = stFailure
            End If
        Else
            stJUST868InfoRead.stFailureNotReAligned.boPresent = False
            stJUST868InfoRead.stFailureNotReAligned.stFailures = stFailure
        End If

        If m_boDownloadDebugFailure Then
            ' The debug log is read only from firmware revision 8. If the flag is set but the
            ' revision is lower, the debug section is left unchanged.
            If stJUST868InfoRead.stDeviceDescriptor.FW_Ver >= 0 And stJUST868InfoRead.stDeviceDescriptor.FW_Rev >= 8 Then
                Dim stDebugFailure() As CDevice.t_FAILURE = Nothing
                pcbFailurePresent.Visible = True
                ConsoleMessage("Leggi Debug Failure Log... ", False, lblStatus, False, Nothing)
                If Not ExecuteDownloadFailures(stDevDes, stDebugFailure, True) Then
                    ConsoleMessage("Leggi Debug Failure Log...FAILED", m_boHideInternalMessages = False, lblStatus, False, Nothing)
                    Return False
                Else
                    ConsoleMessage("Leggi Debug Failure Log... OK!", False, lblStatus, False, Nothing)
                    stJUST868InfoRead.stDebugFailureNotReAligned.downloadDate = GetCurrentDate()
                    stJUST868InfoRead.stDebugFailureNotReAligned.boPresent = True
                    stJUST868InfoRead.stDebugFailureNotReAligned.stFailures = stDebugFailure
                End If
            End If
        Else
            stJUST868InfoRead.stDebugFailureNotReAligned.boPresent = False
            stJUST868InfoRead.stDebugFailureNotReAligned.stFailures = Nothing
        End If

        Dim stTM50 As CDeviceJUST868.t_JUST868_TM50_MeasureStatus
        ConsoleMessage(MLString.ml_string(1414, "Leggi Stato delle Misure del Dispositivo..."), False, lblStatus, False, Nothing)
        stTM50 = Nothing
        ' The header of the response is returned in stHdrResponse, which this method does not use
        ' afterwards.
        If Not m_oDeviceJUST868.TC_5_0_GetMeteringStatus(stTM50, au8BufStatus, enTmTcError, stHdrResponse, True, 0) Then
            ConsoleMessage(MLString.ml_string(1415, "Leggi Stato delle Misure del Dispositivo...ERRORE!"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
            Return False
        End If
        ConsoleMessage(MLString.ml_string(1416, "Leggi Stato delle Misure del Dispositivo...OK!"), False, lblStatus, False, Nothing)
        stJUST868InfoRead.stMeteringStatus.boPreset = True
        stJUST868InfoRead.stMeteringStatus.downloadDate = GetCurrentDate()
        stJUST868InfoRead.stMeteringStatus.au8Buffer = au8BufStatus
        stJUST868InfoRead.stMeteringStatus.stRegisters = stTM50

        pgbDownloadStatus.Enabled = False
        lblShowStatus.Visible = True

        If chkDownloadMeasure.Checked Then
            Dim oListReadDailyMeasure As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
            Dim oListReadMontlyMeasure As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
            Dim stPeriodicConsumption As New CDeviceJUST868.t_JUST868_PERIODIC_CONSUMPTION
            Dim stDailyMeasure As New CDeviceJUST868.t_DAILY_MEASURES
            ' Firmware revision 8 and later, or one of the listed model strings, uses the
            ' list-based download stored as Version 2. Every other device uses the calendar
            ' download stored as Version 1.
            If (stDevDes.FW_Ver >= 0 And stDevDes.FW_Rev >= 8) OrElse GetModelNameFromProdDescription(stDevDes) = CSeCommons.CDevice.GIUSTO100N_DEVICE_STRING _
                    OrElse GetModelNameFromProdDescription(stDevDes) = CSeCommons.CDevice.GIUSTO100NE_DEVICE_STRING OrElse GetModelNameFromProdDescription(stDevDes) = CSeCommons.CDevice.CONTO100N_DEVICE_STRING _
                    OrElse GetModelNameFromProdDescription(stDevDes) = CSeCommons.CDevice.CONTO100NE_DEVICE_STRING OrElse GetModelNameFromProdDescription(stDevDes) = CSeCommons.CDevice.GIUSTO100NOMSWMBUS_DEVICE_STRING _
                    OrElse GetModelNameFromProdDescription(stDevDes) = CSeCommons.CDevice.GIUSTO100NEOMSWMBUS_DEVICE_STRING OrElse GetModelNameFromProdDescription(stDevDes) = CSeCommons.CDevice.CONTO100NOMSWMBUS_DEVICE_STRING OrElse GetModelNameFromProdDescription(stDevDes) = CSeCommons.CDevice.CONTO100NEOMSWMBUS_DEVICE_STRING Then
                ConsoleMessage(MLString.ml_string(1725, "Leggi Misure..."), False, lblStatus, False, Nothing)
                ' On this path only the two lists are filled. The daily and periodic structures
                ' stay as the empty instances created above but are still stored below.
                If Not ExecuteDownloadConsumption_FW_0_8(stDevDes, 18, True, True, oListReadDailyMeasure, oListReadMontlyMeasure, enTmTcError) Then
                    ConsoleMessage(MLString.ml_string(1726, "Leggi Misure...FAILED!"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
                    Return False
                End If
                ConsoleMessage(MLString.ml_string(1727, "Leggi Misure...OK!"), False, lblStatus, False, Nothing)
                stJUST868InfoRead.stMisure.downloadDate = GetCurrentDate()
                stJUST868InfoRead.stMisure.boPreset = True
                stJUST868InfoRead.stMisure.Version = 2
            Else

                ConsoleMessage(MLString.ml_string(1417, "Leggi Misure nel calendario..."), False, lblStatus, False, Nothing)
                ' On this path only the daily and periodic structures are filled. The two lists
                ' stay empty.
                If Not JUST868_ExecuteDownloadMeasures(stDevDes, stPeriodicConsumption, stDailyMeasure) Then
                    ConsoleMessage(MLString.ml_string(1418, "Leggi Misure nel calendario...FAILED!"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
                    Return False
                End If
                ConsoleMessage(MLString.ml_string(1419, "Leggi Misure nel calendario...OK!"), False, lblStatus, False, Nothing)
                stJUST868InfoRead.stMisure.downloadDate = GetCurrentDate()
                stJUST868InfoRead.stMisure.boPreset = True
                stJUST868InfoRead.stMisure.Version = 1
            End If
            ' All four measure fields are stored whichever path ran, so readers should check
            ' Version before using them.
            stJUST868InfoRead.stMisure.ListOfDailyMeasuresNotReAligned = oListReadDailyMeasure
            stJUST868InfoRead.stMisure.ListOfMontlyMeasuresNotReAligned = oListReadMontlyMeasure
            stJUST868InfoRead.stMisure.DailyMeasure = stDailyMeasure
            stJUST868InfoRead.stMisure.PeriodMeasure = stPeriodicConsumption

            lblShowMeasure.Visible = True
        End If


        Dim u16NumberOfTablesAvailableInDevice As UShort = 0
        Dim u16TableSizeInByte As UShort = 0
        If chkDownloadConfiguration.Checked Then
            pgbDownloadConfigurations.Enabled = True
            lblDownloadConfigurations.Visible = True
            pgbDownloadConfigurations.Visible = True
            pgbDownloadConfigurations.Minimum = 0
            ' The progress bar range is the number of configuration commands for this descriptor
            ' plus one. For example, 4 commands give a maximum of 5.
            pgbDownloadConfigurations.Maximum = m_oDeviceJUST868.ReadRTUConfigurationNumTC(stDevDes) + 1
            pgbDownloadConfigurations.Value = 0
            ConsoleMessage(MLString.ml_string(1420, "Download Configuration Table..."), False, lblStatus, False, Nothing)

            If Not (m_oDeviceJUST868.ReadConfiguration(stDevDes, u16NumberOfTablesAvailableInDevice, u16TableSizeInByte, SwVersion, au8BufStatus, enTmTcError)) Then
                ConsoleMessage(MLString.ml_string(1421, "Download Configuration Table...Failed"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
                Return False
            End If
            ConsoleMessage(MLString.ml_string(1422, "Download Configuration Table...OK!"), False, lblStatus, False, Nothing)
            stJUST868InfoRead.stConfiguration.downloadDate = GetCurrentDate()
            stJUST868InfoRead.stConfiguration.boPreset = True
            stJUST868InfoRead.stConfiguration.au8Buffer = au8BufStatus


            ' This conversion reads and writes the form's m_stDeviceInfoRead record, not the
            ' parameter. A failed conversion is only logged and does not stop the read.
            If Not (m_oDeviceJUST868.ConvertByteArray_TO_CONFIGTABLE(m_stDeviceInfoRead.stDeviceDescriptor, m_stDeviceInfoRead.stConfiguration.au8Buffer, m_stDeviceInfoRead.stConfiguration.stConfig)) Then

                ConsoleMessage(MLString.ml_string(1423, "Configurazione del dispositivo non disponibile!"), False, lblStatus, False, Nothing)
            End If


            ' The configuration label is shown only in debug mode.
            If g_MODE_DEBUG Then
                pgbDownloadConfigurations.Enabled = False
                lblShowConfigurations.Visible = True

            End If
        End If


        ' The failure table is erased only when failures exist and the operator ticked the box. An
        ' erase error aborts before the final reset.
        If m_oDeviceJUST868.ThereIsFailure(stStatus.stLastFailures) And chkClearFailure.Checked Then
            ConsoleMessage(MLString.ml_string(1728, "Cancella Tabella Anomalie..."), False, lblStatus, False, Nothing)
            If Not (m_oDeviceJUST868.TC_1_9_EraseConfigTable(CDeviceJUST868.JUST_TABLES_TYPE.FAILURES, enTmTcError, 65535)) Then
                ConsoleMessage(MLString.ml_string(1729, "Cancella Tabella Anomalie...ERRORE"), False, lblStatus, False, Nothing)
                Return False
            Else
                ConsoleMessage(MLString.ml_string(1730, "Cancella Tabella Anomalie...OK"), False, lblStatus, False, Nothing)
            End If
        End If

        ConsoleMessage(MLString.ml_string(1360, "Esegui reset Finale..."), False, lblStatus, False, Nothing)
        ' The final hard reset is the last device command. Only its success marks the read as OK
        ' and triggers realignment.
        If Not m_oDeviceJUST868.TC_1_6_ResetDevice(tmCurrentDevice, TC_1_6_CMDTYPE.HARD_RESET, False) Then
            ConsoleMessage(MLString.ml_string(1353, "Esegui reset Finale...ERRORE!"), m_boHideInternalMessages = False, lblStatus, False, Nothing)
            Return False
        Else
            ConsoleMessage(MLString.ml_string(1358, "Esegui reset Finale...OK!"), False, lblStatus, False, Nothing)
            prbWaitAssociation.Visible = False
            prbWaitAssociation.Enabled = False
            m_stDeviceInfoRead.boReadWasOk = True

            ' Whether this message gets the special display depends on CloseAfterAction. It is
            ' passed as True when the form is not set to close after the action.
            ConsoleMessage(MLString.ml_string(1396, "Lettura Completata con successo"), Not CloseAfterAction, lblStatus, False, Nothing)
            ' Realignment runs only on success and works on the fully filled structure passed in
            ' by the caller.
            RealignStructure(stJUST868InfoRead)
            EnableLabel()
            Return True
        End If
    End Function


End Class
