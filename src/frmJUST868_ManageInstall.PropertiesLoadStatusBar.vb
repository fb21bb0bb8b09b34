' Partial form code for installing and parametrizing a JUST868 device, holding its public
' settings, load and close logic, status bar refresh and progress counting. Most properties write
' through to m_stDeviceInstallInfo, and many also update a control, so the struct and the form
' agree before an install starts. UseFactoryRestorePassword creates m_CInterface and hooks its
' packet and command events; Load then calls into m_CInterface without a guard, so the setter must
' run first. Load sets up the session counter, log file, interface list and combos, and may run
' the automatic install. A timer and the interface events then keep the status bar and progress
' bar current.
Imports System.IO.Ports
Imports ELSALIN.CDeviceJUST868
Imports ELSALIN.ELSALIN_globals
Imports ELSALIN.MLString
Imports CSeCommons.CDevice
Imports CSeCommons.CInterfaces
Imports SEUTILS.CRegistry

Imports CSeCommons

Partial Public Class frmJUST868_ManageInstall
    Inherits System.Windows.Forms.Form

#Region "Property for changing HMI efficiency and TraceLogging"
    ''' <summary>
    ''' Gets or sets whether a specific measure date is requested for the read.
    ''' </summary>
    Public Property Force_ReadRequestDate() As Boolean
        Get
            Return m_boForceReadRequestDate
        End Get
        Set(ByVal value As Boolean)
            ' The setter updates three places in one step: the backing field, the checked state of
            ' the date picker, and the request flag in the install info struct that the procedure
            ' reads.
            m_boForceReadRequestDate = value
            Me.dtpReadQueryDay.Checked = m_boForceReadRequestDate
            m_stDeviceInstallInfo.boRequestMeasureDate = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the date requested for the consumption read.
    ''' </summary>
    Public Property PreParamRequestConsumptionDate() As Date
        Get
            Return m_daReadRequestDate
        End Get
        Set(ByVal value As Date)
            ' As with the flag above, the field, the picker value and the struct date are set
            ' together, so code that reads any one of them sees the same date.
            m_daReadRequestDate = value
            Me.dtpReadQueryDay.Value = m_daReadRequestDate
            m_stDeviceInstallInfo.daRequestMeasureDate = m_daReadRequestDate
        End Set
    End Property

    ''' <summary>
    ''' Returns the requested consumption value held before parametrization; it has no setter here.
    ''' </summary>
    Public ReadOnly Property PreParamRequestConsumptionValue() As UInt16
        Get
            Return m_u16RequestConsumption
        End Get
    End Property

    '' <summary>
    '' Retrieve current consumption value before parametrization
    '' </summary>
    Public ReadOnly Property PreParamActualConsumptionValue() As UInt16
        Get
            ' Reads the consumption straight from the device status captured before
            ' parametrization, without any correction.
            Return m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.u16CurrentConsumption
        End Get
    End Property



    ' ''' <summary>
    ' ''' Retrieve requested counsimption value (corrected by parameter values) before parametrization
    ' ''' </summary>
    ' ''' <returns>Rectified requested consumption, 0 if any error occurs</returns>
    Public ReadOnly Property PreParamRequestConsumptionValue_Retified() As UInt16 'Brand_t14
        Get

            ' A correction is returned only when the pre-install configuration was read
            ' (boPreset). It combines the new Kq60, Kc2, Kc1 and Cover from stInputInfo with the
            ' old Kq60, Kc2 and Kc1 from stConfigurationBefore, and applies them to the requested
            ' value.
            If AllInstallationInfo.stConfigurationBefore.boPreset Then
                Return GetConsumptionCorrectionFromFactoryDefaultValues(m_stDeviceInstallInfo.stInputInfo.Kq60, _
                                                                        m_stDeviceInstallInfo.stInputInfo.Kc2, _
                                                                        m_stDeviceInstallInfo.stInputInfo.Kc1, _
                                                                        m_stDeviceInstallInfo.stInputInfo.Cover, _
                                                                        AllInstallationInfo.stConfigurationBefore.stConfig.Kq60, _
                                                                        AllInstallationInfo.stConfigurationBefore.stConfig.Kc2, _
                                                                        AllInstallationInfo.stConfigurationBefore.stConfig.Kc1, _
                                                                        PreParamRequestConsumptionValue _
                                                                        )

            Else
                ' With no earlier configuration there are no old factors to correct from, so 0 is
                ' returned.
                Return 0
            End If

        End Get
    End Property

    '' <summary>
    '' Retrieve current consumption value (corrected by parameter values) before parametrization
    '' </summary>
    '' <returns>Rectified current consumption, 0 if any error occurs</returns>
    Public ReadOnly Property PreParamActualConsumptionValue_Retified() As UInt16 'Brand_t14
        Get

            ' Uses the same check and the same factor pairs as the requested value above, but
            ' applies them to the current consumption from the pre-install status.
            If AllInstallationInfo.stConfigurationBefore.boPreset Then
                Return GetConsumptionCorrectionFromFactoryDefaultValues(m_stDeviceInstallInfo.stInputInfo.Kq60, _
                                                                        m_stDeviceInstallInfo.stInputInfo.Kc2, _
                                                                        m_stDeviceInstallInfo.stInputInfo.Kc1, _
                                                                        m_stDeviceInstallInfo.stInputInfo.Cover, _
                                                                        AllInstallationInfo.stConfigurationBefore.stConfig.Kq60, _
                                                                        AllInstallationInfo.stConfigurationBefore.stConfig.Kc2, _
                                                                        AllInstallationInfo.stConfigurationBefore.stConfig.Kc1, _
                                                                        m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.u16CurrentConsumption _
                                                                        )

            Else
                Return 0
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns the consumption read back from the status captured after parametrization.
    ''' </summary>
    Public ReadOnly Property DisplayValueAfterParametrization() As UInt16 'Brand_t14
        Get
            Return m_stDeviceInstallInfo.stStatusAfter.stStatusJUST868.u16CurrentConsumption

        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the mask applied to CBIT failures, kept in the install input struct.
    ''' </summary>
    Public Property MaskInvalidFailure() As UInt16
        Get
            Return m_stDeviceInstallInfo.stInputInfo.u16MaskInvalidCBIT
        End Get
        Set(ByVal value As UInt16)
            m_stDeviceInstallInfo.stInputInfo.u16MaskInvalidCBIT = value
        End Set
    End Property
#End Region
#Region "Form Load, Close, ConsoleMessage, RefreshStatusBar, PopulateParamterView"

    ''' <summary>
    ''' When boShowMinimalPannel is set, hides the configuration groups, stacks the detected-device
    ''' panel, the progress panel and the status strip from the top, and sizes a fixed tool window
    ''' to fit them. Otherwise only the top bar visibility and the panel enable state change.
    ''' </summary>
    Private Function ReformatPannelView(ByVal boShowMinimalPannel As Boolean) As Boolean

        tsbTopBar.Visible = m_AllowShowTopBar

        If boShowMinimalPannel Then
            grpInstallInfo.Visible = False
            panViewConfigurations.Visible = False
            grpRadioWakeupRadioInfo.Visible = False
            panSelectModel.Visible = False
            Me.ShowConnectionTypes = False



            ' The detected-device panel starts just under the top bar if that bar is shown, and at
            ' 0 if it is not.
            If tsbTopBar.Visible Then
                panDetectedDevice.Top = tsbTopBar.Top + tsbTopBar.Height
            Else
                panDetectedDevice.Top = 0
            End If

            panDetectedDevice.Left = 0

            panProgressBar.Top = panDetectedDevice.Top + panDetectedDevice.Height
            StatusStrip.Dock = DockStyle.Bottom


            StatusStrip.Width = panDetectedDevice.Width + 20

            StatusStrip.Top = panProgressBar.Top + panProgressBar.Height

            'In current configuration, these function cannot be used in order to reformat the width of the form
            StatusStrip.Width = panDetectedDevice.Width + 20

            panProgressBar.Width = panDetectedDevice.Width
            panProgressBar.Left = 0

            lblStatus.AutoSize = False
            lblStatus.Width = panDetectedDevice.Width
            lblStatus.Left = 0
            lblStatus.TextAlign = ContentAlignment.MiddleCenter

            ' Centres the progress bar in its panel. For example, a 400-wide panel and a 200-wide
            ' bar give Left = 100.
            prgProgress.Left = (panProgressBar.Width - prgProgress.Width) / 2

            lblProgress.Left = prgProgress.Left + prgProgress.Width + 5


            buttExecute.Left = (panProgressBar.Width - buttExecute.Width) / 2

            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.AutoScroll = False
            Me.Width = panDetectedDevice.Width + 20
            ' The form height adds the top offset, the device panel, the progress panel, the
            ' status strip height twice, and a 20-pixel margin.
            Me.Height = panDetectedDevice.Top + panDetectedDevice.Height + panProgressBar.Height + StatusStrip.Height + StatusStrip.Height + 20
            Me.StartPosition = FormStartPosition.CenterScreen

            ' In factory-restore mode the minimal layout is painted red.
            If m_boForceFactoryRestore Then
                ToolStripSeparator2.Visible = False
                panProgressBar.BackColor = Color.Red
                BackColor = Color.Red
            End If
        End If

        ' Runs in both modes, so the device panel is always enabled after a reformat.
        panDetectedDevice.Enabled = True
    End Function

    '' <summary>
    '' Retrieve device state identifier before PARAMETRIZATIO procedure
    '' </summary>
    '' <returns>Actual state of device</returns>
    Public ReadOnly Property DeviceStateBeforeInstall() As CDeviceJUST868.e_OPERATIVE_MODES
        Get
            ' Without a status read before install there is nothing to derive a state from, so
            ' UNDEFINED is returned.
            If m_stDeviceInstallInfo.stStatusBefore.boPreset Then
                ' Derives the state from the pre-install application state, the IBIT and CBIT
                ' words, and the last failure code.
                Return CDeviceJUST868.DetermineCurrentDeviceState _
                        (m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.u8ApplicationState, _
                        m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.u16IBIT, _
                        m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.u16CBIT, _
                        m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.stLastFailures.ErrorCode)

            Else
                Return CDeviceJUST868.e_OPERATIVE_MODES.UNDEFINED
            End If

        End Get
    End Property

    '' <summary>
    '' Retrieve device state identifier after PARAMETRIZATIO procedure
    '' </summary>
    '' <returns>Actual state of device</returns>
    Public ReadOnly Property DeviceState() As CDeviceJUST868.e_OPERATIVE_MODES
        Get
            ' When association mode is not selected, the state is the application state byte read
            ' after parametrization, converted to the enum.
            If Me.AllowAssociation = False Then
                Return m_stDeviceInstallInfo.stStatusAfter.stStatusJUST868.u8ApplicationState
            End If

            ' After a successful install the state is predicted from the written configuration.
            ' Config 0 gives UNPARAMETRIZED. Otherwise tamper protection with a building password
            ' gives OPERATIVE, and tamper protection alone gives OPERATIVE2. A password alone
            ' depends on firmware, and neither gives UNPROTECTED.
            If (m_boInstallationStatus) Then
                'up to now, in case of J4 or J5, device will be demanded to PROGRAMMED
                'Ths is like voluntary destroied uBat with Valvola Close Strategy 
                If m_stDeviceInstallInfo.stConfigurationWritten.stConfig.boUserConfig = 0 Then '- J4
                    Return CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED
                ElseIf (m_stDeviceInstallInfo.stConfigurationWritten.stConfig.boActivateTamperProtection And m_stDeviceInstallInfo.stConfigurationWritten.stConfig.boWriteBuildingPassword) Then '- J9a
                    Return CDeviceJUST868.e_OPERATIVE_MODES.OPERATIVE
                ElseIf (m_stDeviceInstallInfo.stConfigurationWritten.stConfig.boActivateTamperProtection And Not m_stDeviceInstallInfo.stConfigurationWritten.stConfig.boWriteBuildingPassword) Then '- J9b
                    Return CDeviceJUST868.e_OPERATIVE_MODES.OPERATIVE2
                ElseIf (Not m_stDeviceInstallInfo.stConfigurationWritten.stConfig.boActivateTamperProtection And m_stDeviceInstallInfo.stConfigurationWritten.stConfig.boWriteBuildingPassword) Then '- J4
                    ' If this point is attained, device is in Programmed status only if SW AppVer is > 1.1.7

                    Dim strReleaseId As String = String.Format("{0}_{1}_{2}", _
                                                               m_stDeviceInstallInfo.stDeviceDescriptor.DeviceFamily, _
                                                               m_stDeviceInstallInfo.stDeviceDescriptor.DeviceType, _
                                                               m_stDeviceInstallInfo.stDeviceDescriptor.DeviceModel)

                    ' Since VB And/Or evaluate both sides, this is true when FW_Rev is 8 or more
                    ' with a non-negative FW_Ver, or when the descriptor string is "1_1_7" or
                    ' "1_1_8". For example, family 1, type 1 and model 7 form "1_1_7" and give
                    ' PROGRAMMED.
                    If (m_stDeviceInstallInfo.stDeviceDescriptor.FW_Ver >= 0 And m_stDeviceInstallInfo.stDeviceDescriptor.FW_Rev >= 8) _
                        Or (strReleaseId = "1_1_7" Or strReleaseId = "1_1_8") Then
                        Return CDeviceJUST868.e_OPERATIVE_MODES.PROGRAMMED
                    Else
                        Return CDeviceJUST868.e_OPERATIVE_MODES.UNPROTECTED
                    End If
                ElseIf (Not m_stDeviceInstallInfo.stConfigurationWritten.stConfig.boActivateTamperProtection And Not m_stDeviceInstallInfo.stConfigurationWritten.stConfig.boWriteBuildingPassword) Then '- JA
                    Return CDeviceJUST868.e_OPERATIVE_MODES.UNPROTECTED

                End If
            Else
                ' Without a completed install, the state falls back to what was read before, as in
                ' DeviceStateBeforeInstall.
                Return CDeviceJUST868.DetermineCurrentDeviceState _
                        (m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.u8ApplicationState, _
                        m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.u16IBIT, _
                        m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.u16CBIT, _
                        m_stDeviceInstallInfo.stStatusBefore.stStatusJUST868.stLastFailures.ErrorCode)
            End If


        End Get
    End Property

#End Region

#Region "GUI Creation"

    ''' <summary>
    ''' Reads and writes the association radio button directly, so this value is the live UI
    ''' selection; DeviceState depends on it.
    ''' </summary>
    Public Property AllowAssociation() As Boolean
        Get
            Return rboUseAssociation.Checked
        End Get
        Set(ByVal value As Boolean)
            rboUseAssociation.Checked = value
        End Set
    End Property


    ''' <summary>
    ''' A single flag shows or hides both connection-type radio buttons and the password panel
    ''' together. The getter reports only the association button's visibility.
    ''' </summary>
    Public Property ShowConnectionTypes() As Boolean
        Get
            Return rboUseAssociation.Visible
        End Get
        Set(ByVal value As Boolean)
            rboUseAssociation.Visible = value
            rboUseRadioWakeUp.Visible = value

            panPassword.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' The setter shows the PAN as two hex digits (5 gives "0x05") and stores it in the
    ''' configuration that will be written.
    ''' </summary>
    Public Property Radio_Pan() As Byte
        Get
            Return Me.m_stDeviceInstallInfo.stConfigurationWritten.stConfig.RADIO1_NA
        End Get
        Set(ByVal value As Byte)
            txtWORPanID.Text = "0x" + value.ToString("X2")
            Me.m_stDeviceInstallInfo.stConfigurationWritten.stConfig.RADIO1_NA = value
        End Set
    End Property

    ''' <summary>
    ''' Kept only in the field; no control shows it.
    ''' </summary>
    Public Property Radio_BaseID() As UInt16
        Get
            Return m_u16WSL868_MyAddr
        End Get
        Set(ByVal value As UInt16)
            m_u16WSL868_MyAddr = value
        End Set
    End Property

    ''' <summary>
    ''' Like Radio_Pan, the channel is both shown in hex and stored in the configuration to be
    ''' written.
    ''' </summary>
    Public Property Radio_Channel() As Byte
        Get
            Return Me.m_stDeviceInstallInfo.stConfigurationWritten.stConfig.RADIO1_CH
        End Get
        Set(ByVal value As Byte)
            txtWORCH.Text = "0x" + value.ToString("X2")
            Me.m_stDeviceInstallInfo.stConfigurationWritten.stConfig.RADIO1_CH = value
        End Set
    End Property

    Public Property AllowWakeupOnSerialNumber() As Boolean
        Get
            Return rdbWORuseSerial.Checked
        End Get
        Set(ByVal value As Boolean)
            rdbWORuseSerial.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The password lives only in the text box, so reading it returns whatever the user typed last.
    ''' </summary>
    Public Property BuildingPassword() As String
        Get
            Return txtWORPassword.Text
        End Get
        Set(ByVal value As String)
            txtWORPassword.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Each assignment builds a new CInterfaces with the given flag and attaches the packet and
    ''' command-executed handlers. These events are what drive onRxDataPacketFunction_Marshal and
    ''' the progress bar.
    ''' </summary>
    Public Property UseFactoryRestorePassword() As Boolean
        Get
            Return m_boUseSuperUserPassword
        End Get
        Set(ByVal value As Boolean)
            m_boUseSuperUserPassword = value

            m_CInterface = New ObriNix.CInterfaces(g_MODE_SUPERUSER, g_MODE_DEBUG, e_BRAND.SAVE_ENERGY.ToString, value)
            AddHandler m_CInterface.onRxDataPacket, AddressOf onRxDataPacketFunction_Marshal
            AddHandler m_CInterface.ExecutedNewTC, AddressOf OnEventsRefreshReadProgressBar

        End Set
    End Property

    Public Property DeviceNodeID() As UInt16
        Get
            Return m_u16WorDeviceNodeID
        End Get
        Set(ByVal value As UInt16)
            m_u16WorDeviceNodeID = value
            ' Shown as four hex digits: 300 gives "0x012C".
            txtWORNodeID.Text = "0x" + value.ToString("X4")
        End Set
    End Property


    ''' <summary>
    ''' Setting the model also selects it in the combo, but only takes effect there if Load has
    ''' already added it to the items.
    ''' </summary>
    Public Property ExpectedDeviceModel() As CDeviceJUST868.e_SUPPORTED_DEVICES
        Get
            Return m_ExcectedDeviceModel
        End Get
        Set(ByVal value As CDeviceJUST868.e_SUPPORTED_DEVICES)
            m_ExcectedDeviceModel = value
            cboExpectedDeviceModel.SelectedItem = value

        End Set
    End Property


    Public Property ListOfSN() As List(Of String)
        Get
            Return m_ListOfSN
        End Get
        Set(ByVal value As List(Of String))
            m_ListOfSN = value
        End Set
    End Property

    Public ReadOnly Property CauseOfParametrizationFailure() As CDeviceJUST868.e_CauseOfParametrizationFailure
        Get
            Return m_CauseOfParametrizationFailure
        End Get
    End Property

    ''' <summary>
    ''' Interface events can arrive off the UI thread, so Invoke runs onRXPacketHandler on the
    ''' form's thread and waits until it returns.
    ''' </summary>
    Private Sub onRxDataPacketFunction_Marshal(ByVal TMTC_channel As t_CHANNEL, ByVal RxPacket As t_CommandInterfaceHandler, ByVal msg As String)


        onRxDataPacketFunction = New onRxDataPacket_MarshalDelegate(AddressOf onRXPacketHandler)
        Me.Invoke(onRxDataPacketFunction, New Object() {TMTC_channel, RxPacket, msg})
    End Sub

    Private Sub onRXPacketHandler(ByVal TMTC_channel As t_CHANNEL, ByVal RxPacket As t_CommandInterfaceHandler, ByVal msg As String)
    End Sub

    Private Sub frmJUST868_ManageInstall_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        ' Only closes not started by the user are handled here. The button Tag tells which path
        ' runs: with "Start", logging closes and the interface is stopped, unhooked, disconnected
        ' and released; with any other tag, the run in progress is stopped.
        If e.CloseReason <> CloseReason.UserClosing Then
            If buttExecute.Tag.ToString = "Start" Then
                buttExecute.Tag = "Stop"
                g_CTraceLog.CloseFormTraceLog(Me)
                If Not IsNothing(m_CInterface) Then

                    m_CInterface.StopCurrentAction = True
                    RemoveHandler m_CInterface.onRxDataPacket, AddressOf onRxDataPacketFunction_Marshal
                    If m_CInterface.IsConnetted Then
                        m_CInterface.CloseConnection()
                    End If
                    m_CInterface = Nothing
                End If
            Else
                ' This path marks the installation as failed and sets m_stopByUser, so later logic
                ' can tell an operator stop from a device error.
                buttExecute.Tag = "Start"
                m_boInstallationStatus = False

                ConsoleMessage(MLString.ml_string(554, "Operatore Ferma la parametrizazione..."), _
                                                      False, _
                                                      Nothing)

                If Not IsNothing(m_CInterface) Then
                    m_CInterface.StopCurrentAction = True
                End If

                m_stopByUser = True

                Stop_InstallationInfoPannel()
                m_boBusy = True
            End If

        End If

    End Sub


    ''' <summary>
    ''' Joins the application title, a blank line and the change log resource text.
    ''' </summary>
    Public Shared ReadOnly Property ChangeLog() As String
        Get
            Return My.Application.Info.Title.ToString + ControlChars.CrLf + ControlChars.CrLf + My.Resources.ChangeLog_JUST868_Install
        End Get
    End Property

    Private Sub frmManagerJUST_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Both handlers are detached so that filling the combo and resetting the checkbox below do
        ' not fire them. They are re-attached at the end when setup succeeds.
        RemoveHandler cboExpectedDeviceModel.SelectedIndexChanged, AddressOf cboExpectedDeviceModel_SelectedIndexChanged
        RemoveHandler chkEnableSpontaneousTrasmission.CheckedChanged, AddressOf chkEnableSpontaneousTrasmission_CheckedChanged

        chkEnableSpontaneousTrasmission.Checked = False
        pnlSpontaneousTrasmission.Enabled = False
        ' An exception during setup is shown, and the form stays open without the automatic
        ' install.
        Try

            Me.Cursor = Cursors.WaitCursor

            ' Applies a default archive path and application name only when no path was set
            ' beforehand, chosen by brand.
            If String.IsNullOrEmpty(m_strArchivePath) Then

                If m_Brand = CDevice.brand.save_energy Then
                    Me.m_ApplicationName = "CONTO Installazione"
                    m_strArchivePath = IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(CDevice.brand.save_energy), "CONTO_INSTALL")
                Else
                    Me.m_ApplicationName = MLString.ml_string(1254, "GIUSTO Installazione")
                    m_strArchivePath = IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(CDevice.brand.none), "GIUSTO_INSTALL")
                End If
            End If

            'here because win7 crash if structure allticoms are empty
            Dim ComDevicesList As New CRTUDeviceManager

            CInitRegister.InitRegisters()

            ' Val yields 0 for a value with no leading number, so an absent counter starts the
            ' sessions at 1. The incremented value is saved back at once, so each load gets a new
            ' number.
            m_CurrentSession = CInt(Val(CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.iSessionId)))
            m_CurrentSession += 1
            CRegistry.SetValue(SEUTILS.CRegistry.ERegistry.iSessionId, m_CurrentSession.ToString)

            If IO.Directory.Exists(DefaultDataFolder) = False Then
                IO.Directory.CreateDirectory(DefaultDataFolder)
            End If

            ' Session 12 gives "log_0012_" plus the timestamp, on a 24-hour clock: 15:05:07 gives
            ' "150507".
            Me.m_CurrentLogFile = IO.Path.Combine(DefaultDataFolder, _
                                                  "log_" & _
                                                  m_CurrentSession.ToString("0000") & _
                                                  "_" & _
                                                  Now.ToString("yyyyMMdd_HHmmss") & _
                                                  ".log")

            'In case file exist (very rare case)
            If IO.File.Exists(m_CurrentLogFile) Then
                ' The new name is the whole previous path, ".log" included, followed by "2." plus
                ' the timestamp and ".log" again. Any file with that name is deleted, so the log
                ' starts empty.
                Me.m_CurrentLogFile = m_CurrentLogFile & Now.ToString("2.yyyyMMdd_HHmmss") & ".log"
                IO.File.Delete(m_CurrentLogFile)
            End If
            ELSALIN_globals.g_CTraceLog.SetLogFilename = m_CurrentLogFile


            ELSALIN_globals.g_CTraceLog.EnableLogging = True
            ELSALIN_globals.g_CTraceLog.LogOnFile = True

            ' m_CInterface must already exist at this point. If it is Nothing, the Catch below
            ' shows the exception and Load stops before the handlers are attached again.
            m_CInterface.TraceLogConfiguration(m_CurrentLogFile, True, True)

            ' Preset program title
            If (OnlyDonwloadConsumption) Then
                Me.Text = MLString.ml_string(1720, "Lettura Consumi - Ver:") & Me.ProductVersion.ToString
            ElseIf (Not m_boForceFactoryRestore) Then
                Me.Text = MLString.ml_string(802, "Parametrizzazione - Ver:") & Me.ProductVersion.ToString
            Else
                Me.Text = MLString.ml_string(1255, "Ripristino condizioni di fabbrica - Ver:") & Me.ProductVersion.ToString
            End If
            If g_MODE_DEBUG Then
                Me.Text += " - DEBUG VERSION"
            End If
            If g_MODE_SUPERUSER Then
                Me.Text += " - SUPER USER VERSION"
            End If


            'Concatenate forced comlist if exists

            Me.m_ForcedInterface = CByte(Val(CRegistry.GetValue(ERegistry.eForcedInterfaces)))

            ' A stored value of 0 means no forced interface; any other value forces that interface
            ' when the port list is built.
            If m_ForcedInterface = 0 Then
                m_boForceInterface = False
            Else
                m_boForceInterface = True
            End If
            m_InterfaceDefaultPort = CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.iCom).ToString

            ' Fills m_ComList and cboInterfaceList together, so their indexes match;
            ' GetSelectedInterface depends on this.
            RefreshConnectionsPannel(m_boForceInterface, m_ForcedInterface, CInterfaces.t_INTERFACE_PORT.COMMAND_INTERFACE_AUTO, m_ComList, Me.cboInterfaceList, m_InterfaceDefaultPort, False, False)

            Me.timerUpdateStatusBar.Enabled = True

            ' The install panel is filled from the input struct and then locked, with edit mode
            ' off, until the user enables editing.
            Populate_InstallPannelFromStruct(Me.m_stDeviceInstallInfo.stInputInfo)
            Me.grpInstallInfo.Enabled = False
            Me.tlbuttEdit.Checked = False
            Me.SetEditMode(Me.tlbuttEdit.Checked)

            Me.cboExpectedDeviceModel.DataSource = Nothing
            Me.cboExpectedDeviceModel.Items.Clear()
            For Each item In [Enum].GetValues(GetType(CDeviceJUST868.e_SUPPORTED_DEVICES))
                ' Models whose names start with "CONTO" are listed only in the minimal panel, and
                ' the Contains check skips enum values that share a name.
                If Me.ShowMinimalPannel OrElse Not item.ToString.StartsWith("CONTO") Then
                    If Not Me.cboExpectedDeviceModel.Items.Contains(item) Then
                        Me.cboExpectedDeviceModel.Items.Add(item)
                    End If
                End If
            Next

            Me.cboExpectedDeviceModel.SelectedItem = Me.ExpectedDeviceModel

            Me.cboDisplayUpdateValue.DataSource = Nothing
            Me.cboDisplayUpdateValue.Items.Clear()
            Dim values As System.Array = [Enum].GetValues(GetType(e_DISPLAY_UPDATE_MODE))
            ' The display-update combo is bound to the enum value array, so its items are the enum
            ' values themselves and the SelectedItem assignment below matches on them.
            Me.cboDisplayUpdateValue.DataSource = values

            Me.cboDisplayUpdateValue.SelectedItem = Me.m_UpdateHeatConsumption

            If IsNothing(m_listOfRequestedConsumption) Then
                m_listOfRequestedConsumption = New List(Of CConsumption)
            End If
            ' Each requested consumption adds its query date as a short date string to the list
            ' box, in list order.
            For Index As Integer = 0 To Me.m_listOfRequestedConsumption.Count - 1
                listQueryConsumption.Items.Add(ListOfRequestedConsumption(Index).QueryDate.ToShortDateString)



            Next

            ReformatPannelView(m_ShowMinimalPannel)
            Me.Refresh()
            Me.Update()
            Windows.Forms.Application.DoEvents()

        Catch ex As Exception

            Me.Cursor = Cursors.Default
            g_CTraceLog.TraceException(ex, True)
            Exit Sub

        End Try

        ' An automatic install closes the form with OK on success. On failure it reports the stop
        ' (unless internal messages are hidden), sets Cancel and leaves the form open.
        If (m_ExecuteAutomaticInstall) Then
            Windows.Forms.Application.DoEvents()
            Me.BringToFront()
            Me.Visible = True

            If Start_GIUSTO_INSTALLATION_PROCEDURE() Then
                Windows.Forms.Application.DoEvents()
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                If Not m_boHideInternalMessages Then
                    ConsoleMessage(MLString.ml_string(804, "Parametrizzazione Interrotta"), _
                                                     True, _
                                                     Me.lblStatus)
                End If
                Me.DialogResult = Windows.Forms.DialogResult.Cancel

            End If


        End If

        Me.Cursor = Cursors.Default
        ' Spontaneous transmission can be enabled only when the selected model is one of the four
        ' GIUSTO_100N variants (N, NE, N2, N2E), compared by enum name.
        Me.chkEnableSpontaneousTrasmission.Enabled = Me.cboExpectedDeviceModel.SelectedItem.ToString = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100N.ToString _
                                                        OrElse Me.cboExpectedDeviceModel.SelectedItem.ToString = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100NE.ToString _
                                                        OrElse Me.cboExpectedDeviceModel.SelectedItem.ToString = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100N2.ToString _
                                                        OrElse Me.cboExpectedDeviceModel.SelectedItem.ToString = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100N2E.ToString
        AddHandler cboExpectedDeviceModel.SelectedIndexChanged, AddressOf cboExpectedDeviceModel_SelectedIndexChanged
        AddHandler chkEnableSpontaneousTrasmission.CheckedChanged, AddressOf chkEnableSpontaneousTrasmission_CheckedChanged

    End Sub

    Private Sub ConsoleMessage(ByVal message As String, _
                               Optional ByVal boMsgBox As Boolean = False, _
                                Optional ByRef lbl As Label = Nothing, _
                               Optional ByVal boIsTMTCPacket As Boolean = False, _
                               Optional ByVal au8Payload() As Byte = Nothing)

        ' The label passed in, if any, shows the message at once; Refresh repaints it even while
        ' the caller is still busy.
        If Not IsNothing(lbl) Then
            lbl.Visible = True
            lbl.Text = message
            lbl.Refresh()
        End If

        ' Both the trace log entry and the message box depend on g_CTraceLog existing; without it
        ' only the label is updated.
        If Not IsNothing(g_CTraceLog) Then
            Dim origin As String

            ' The log origin is the port name and the interface type, or empty when there is no
            ' interface.
            If IsNothing(m_CInterface) Then
                origin = ""
            Else
                origin = m_CInterface.CommPortName & " " & m_CInterface.CurrentInterface.ToString
            End If

            g_CTraceLog.TraceLogMessage(Now, origin, message, System.Drawing.Color.Black, False, Color.White, 0, boIsTMTCPacket, au8Payload)

            If boMsgBox Then
                MessageBox.Show(message, m_ApplicationName)
            End If

        End If


    End Sub

    Private Sub RefreshStatusBar()

        ' With no interface object, the status bar shows an internal error and the other panels
        ' keep their old text.
        If IsNothing(m_CInterface) Then
            Me.ttssbConnectionStatus.Text = MLString.ml_string(1104, "Internal Error")
            Exit Sub
        End If

        Me.ttssbConnectionStatus.Text = m_CInterface.ConnectionStatus.ToString

        If m_CInterface.IsConnetted Then
            Me.ttssbCOMMport.Text = ""
        End If

        ' The previous image is disposed only after the new one is in place, so each tick does not
        ' hold an extra bitmap.
        Dim oldStatusImage As System.Drawing.Image = ttssbConnectionStatus.Image
        If (m_CInterface.IsConnetted = True) Then
            ttssbConnectionStatus.Image = My.Resources.connected.ToBitmap
        Else
            ttssbConnectionStatus.Image = My.Resources.not_connected.ToBitmap
        End If
        If Not IsNothing(oldStatusImage) Then
            oldStatusImage.Dispose()
        End If

        Me.ttssbConnectionStatus.Text = m_CInterface.ConnectionStatus.ToString
        Me.ttssbCOMMport.Text = "COM: " & m_CInterface.CommPortName

        Me.tlslblTimestamp.Text = Now.ToString

    End Sub

    ''' <summary>
    ''' Runs on the timer enabled in Load, so the status bar is rebuilt on every tick while the form
    ''' is open.
    ''' </summary>
    Private Sub timerUpdateStatusBar_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerUpdateStatusBar.Tick

        RefreshStatusBar()

    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbuttConnectionConfigure.Click
        Dim frm As frmManagerConfiguration
        ' The configuration dialog gets the current interface and the current forced-interface
        ' settings.
        frm = New frmManagerConfiguration(Me.m_CInterface, Me)
        frm.IsForceInterface = m_boForceInterface
        frm.ForcedInterface = m_ForcedInterface
        If frm.ShowDialog = DialogResult.OK Then
            ' On OK, the result of the dialog is written to the registry; turning forcing off
            ' stores COMMAND_INTERFACE_NONE.
            If frm.IsForceInterface Then
                m_boForceInterface = frm.IsForceInterface
                m_ForcedInterface = frm.ForcedInterface
            Else
                m_boForceInterface = False
                m_ForcedInterface = CInterfaces.t_INTERFACE_PORT.COMMAND_INTERFACE_NONE
            End If
            CRegistry.SetValue(ERegistry.eForcedInterfaces, Convert.ToByte(m_ForcedInterface).ToString)
        End If

        'Concatenate forced comlist if exists
        Me.m_ForcedInterface = CByte(Val(CRegistry.GetValue(ERegistry.eForcedInterfaces)))

        ' Whether or not the dialog was confirmed, the port list is rebuilt from the value
        ' reloaded from the registry.
        RefreshConnectionsPannel( _
            m_boForceInterface, _
            Me.m_ForcedInterface, _
            CInterfaces.t_INTERFACE_PORT.COMMAND_INTERFACE_AUTO, _
            m_ComList, _
            Me.cboInterfaceList, _
            m_InterfaceDefaultPort, _
            False, _
            False)


    End Sub

    ''' <summary>
    ''' Returns False with a message when no interface is chosen, leaving ComEntry unchanged.
    ''' Otherwise it takes the PortList entry at the combo's selected index, which relies on the two
    ''' lists having the same order.
    ''' </summary>
    Private Function GetSelectedInterface(ByRef ComEntry As t_PORT_LIST_ENTRY) As Boolean
        If Me.cboInterfaceList.Text = "" Then
            MessageBox.Show(ml_string(1256, "Impossibile procedere, Selezionare una Interfaccia"), m_ApplicationName)
            Return False
        Else
            ComEntry = m_ComList.PortList(Me.cboInterfaceList.SelectedIndex)
            Return True
        End If

    End Function

    ''' <summary>
    ''' Handles each executed-command event: it increments the counter label and, while the bar is
    ''' enabled, advances it by one without passing its maximum. Any exception is dropped, so a
    ''' display error cannot stop the command sequence.
    ''' </summary>
    Private Sub OnEventsRefreshReadProgressBar(ByVal numTc As Integer)

        Try
            Me.lblTCcntr.Text = (CInt(Val(lblTCcntr.Text)) + 1).ToString

            If Me.prgProgress.Enabled Then
                If (prgProgress.Value < prgProgress.Maximum) Then
                    prgProgress.Value += 1
                End If
                ' The percentage is rounded from Value/Maximum. For example, 30 of 120 shows "25
                ' %", and 1 of 3 shows "33 %".
                lblProgress.Text = CInt((CDbl(prgProgress.Value) / CDbl(prgProgress.Maximum)) * 100).ToString & " %"

            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region
End Class
