Partial Class frmJUST868_ManageInstall
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJUST868_ManageInstall))
        Me.tsbTopBar = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cboInterfaceList = New System.Windows.Forms.ToolStripComboBox()
        Me.tsbuttRefreshConnections = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbuttConnectionConfigure = New System.Windows.Forms.ToolStripButton()
        Me.tsbShowLog = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbuttOpenArchieve = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlbuttEdit = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.prbWaitAssociation = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblAssociationSecondsLeft = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ttssbConnectionStatus = New System.Windows.Forms.ToolStripSplitButton()
        Me.ttssbCOMMport = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlslblTimestamp = New System.Windows.Forms.ToolStripStatusLabel()
        Me.timerUpdateStatusBar = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.dtpInstallDate = New System.Windows.Forms.DateTimePicker()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtInstallerCode = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.dtpResetDate = New System.Windows.Forms.DateTimePicker()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtWrite_Radio_ID = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtWrite_Radio_NA = New System.Windows.Forms.TextBox()
        Me.txtWrite_Radio_CH = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtWrite_Radio_PL = New System.Windows.Forms.TextBox()
        Me.grpJUST_Install_DatiRadiatore = New System.Windows.Forms.GroupBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtRadiatorName = New System.Windows.Forms.TextBox()
        Me.txtUnitCostCode = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtRadiatorIndex = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtRadiator_EXP = New System.Windows.Forms.TextBox()
        Me.txtRadiator_Kq60 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtRadiator_Kc2 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtRadiator_Kc1 = New System.Windows.Forms.TextBox()
        Me.panDetectedDevice = New System.Windows.Forms.Panel()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.lblDeviceModel = New System.Windows.Forms.Label()
        Me.lblFirmwareVersion = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.lblSerialNumber = New System.Windows.Forms.Label()
        Me.imlTbcControl = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.tmrWaitAssociation = New System.Windows.Forms.Timer(Me.components)
        Me.grpInstallInfo = New System.Windows.Forms.Panel()
        Me.buttWMbusSetting = New System.Windows.Forms.Button()
        Me.gbx100N_SpontaneousTrasmission = New System.Windows.Forms.GroupBox()
        Me.pnlSpontaneousTrasmission = New System.Windows.Forms.Panel()
        Me.gbxWorkMode = New System.Windows.Forms.GroupBox()
        Me.rdbTxOnly = New System.Windows.Forms.RadioButton()
        Me.rdbTxStop = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtNumTxEachBurst = New System.Windows.Forms.MaskedTextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtSecDelay = New System.Windows.Forms.MaskedTextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtBurstSecDelay = New System.Windows.Forms.MaskedTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkEnableSpontaneousTrasmission = New System.Windows.Forms.CheckBox()
        Me.buttRemoveDay = New System.Windows.Forms.Button()
        Me.buttAddDay = New System.Windows.Forms.Button()
        Me.listQueryConsumption = New System.Windows.Forms.ListBox()
        Me.chkAvoidCleanHystoryTable = New System.Windows.Forms.CheckBox()
        Me.chkAvoidCheckNewConfig = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkAvoidBackupOldConfig = New System.Windows.Forms.CheckBox()
        Me.cboDisplayUpdateValue = New System.Windows.Forms.ComboBox()
        Me.txtUpdatedHeatConsumption = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dtpSummerEnd = New System.Windows.Forms.DateTimePicker()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.dtpSummerStart = New System.Windows.Forms.DateTimePicker()
        Me.chkEnableSummerSwitchOff = New System.Windows.Forms.CheckBox()
        Me.grpC1comp = New System.Windows.Forms.GroupBox()
        Me.buttComputeC1Comps = New System.Windows.Forms.Button()
        Me.txtC1_CompsTRerrInput_4 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTRerrInput_3 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTRerrInput_2 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTRerrInput_1 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtC1_CompsTRerrInput_0 = New System.Windows.Forms.TextBox()
        Me.rdbC1Comp_AbsoluteHLK = New System.Windows.Forms.RadioButton()
        Me.rdbC1Comp_Normalized = New System.Windows.Forms.RadioButton()
        Me.rdbC1Comp_None = New System.Windows.Forms.RadioButton()
        Me.txtC1_CompsTRerr_4 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTR_4 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTRerr_3 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTR_3 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTRerr_2 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTR_2 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTRerr_1 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTR_1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtC1_CompsTRerr_0 = New System.Windows.Forms.TextBox()
        Me.txtC1_CompsTR_0 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.grpAdvancedOptions = New System.Windows.Forms.GroupBox()
        Me.lblDataRichiesta = New System.Windows.Forms.Label()
        Me.chkActivateTamperProtection = New System.Windows.Forms.CheckBox()
        Me.dtpReadQueryDay = New System.Windows.Forms.DateTimePicker()
        Me.chkWriteBuildingPassword = New System.Windows.Forms.CheckBox()
        Me.txtBuildingPassword = New System.Windows.Forms.TextBox()
        Me.prgProgress = New System.Windows.Forms.ProgressBar()
        Me.buttShowLog = New System.Windows.Forms.LinkLabel()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.buttExecute = New System.Windows.Forms.Button()
        Me.buttCloseOK = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblShowConfigAfter = New System.Windows.Forms.LinkLabel()
        Me.lblShowConfigBefore = New System.Windows.Forms.LinkLabel()
        Me.lblShowStatus = New System.Windows.Forms.LinkLabel()
        Me.panProgressBar = New System.Windows.Forms.Panel()
        Me.lblTCcntr = New System.Windows.Forms.Label()
        Me.panViewConfigurations = New System.Windows.Forms.Panel()
        Me.rboUseAssociation = New System.Windows.Forms.RadioButton()
        Me.rboUseRadioWakeUp = New System.Windows.Forms.RadioButton()
        Me.grpRadioWakeupRadioInfo = New System.Windows.Forms.GroupBox()
        Me.rdbWORuseSerial = New System.Windows.Forms.RadioButton()
        Me.rdbWORuseNodeID = New System.Windows.Forms.RadioButton()
        Me.txtWORNodeID = New System.Windows.Forms.TextBox()
        Me.txtWORSerialNumber = New System.Windows.Forms.TextBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.txtWORPanID = New System.Windows.Forms.TextBox()
        Me.txtWORCH = New System.Windows.Forms.TextBox()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtWORPassword = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboExpectedDeviceModel = New System.Windows.Forms.ComboBox()
        Me.panSelectModel = New System.Windows.Forms.Panel()
        Me.panPassword = New System.Windows.Forms.Panel()
        Me.tsbTopBar.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.grpJUST_Install_DatiRadiatore.SuspendLayout()
        Me.panDetectedDevice.SuspendLayout()
        Me.grpInstallInfo.SuspendLayout()
        Me.gbx100N_SpontaneousTrasmission.SuspendLayout()
        Me.pnlSpontaneousTrasmission.SuspendLayout()
        Me.gbxWorkMode.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpC1comp.SuspendLayout()
        Me.grpAdvancedOptions.SuspendLayout()
        Me.panProgressBar.SuspendLayout()
        Me.panViewConfigurations.SuspendLayout()
        Me.grpRadioWakeupRadioInfo.SuspendLayout()
        Me.panSelectModel.SuspendLayout()
        Me.panPassword.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsbTopBar
        '
        Me.tsbTopBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cboInterfaceList, Me.tsbuttRefreshConnections, Me.ToolStripSeparator4, Me.tsbuttConnectionConfigure, Me.tsbShowLog, Me.ToolStripSeparator1, Me.tlbuttOpenArchieve, Me.ToolStripSeparator2, Me.tlbuttEdit})
        resources.ApplyResources(Me.tsbTopBar, "tsbTopBar")
        Me.tsbTopBar.Name = "tsbTopBar"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        '
        'cboInterfaceList
        '
        Me.cboInterfaceList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInterfaceList.Name = "cboInterfaceList"
        resources.ApplyResources(Me.cboInterfaceList, "cboInterfaceList")
        '
        'tsbuttRefreshConnections
        '
        Me.tsbuttRefreshConnections.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbuttRefreshConnections.Image = My.Resources.Resources.ReloadNew
        resources.ApplyResources(Me.tsbuttRefreshConnections, "tsbuttRefreshConnections")
        Me.tsbuttRefreshConnections.Name = "tsbuttRefreshConnections"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'tsbuttConnectionConfigure
        '
        Me.tsbuttConnectionConfigure.Image = My.Resources.Resources.ConfigureNew
        resources.ApplyResources(Me.tsbuttConnectionConfigure, "tsbuttConnectionConfigure")
        Me.tsbuttConnectionConfigure.Name = "tsbuttConnectionConfigure"
        '
        'tsbShowLog
        '
        resources.ApplyResources(Me.tsbShowLog, "tsbShowLog")
        Me.tsbShowLog.Name = "tsbShowLog"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'tlbuttOpenArchieve
        '
        resources.ApplyResources(Me.tlbuttOpenArchieve, "tlbuttOpenArchieve")
        Me.tlbuttOpenArchieve.Name = "tlbuttOpenArchieve"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'tlbuttEdit
        '
        Me.tlbuttEdit.CheckOnClick = True
        Me.tlbuttEdit.Image = My.Resources.Resources.edit
        resources.ApplyResources(Me.tlbuttEdit, "tlbuttEdit")
        Me.tlbuttEdit.Name = "tlbuttEdit"
        '
        'StatusStrip
        '
        Me.StatusStrip.BackColor = System.Drawing.SystemColors.Control
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.prbWaitAssociation, Me.lblAssociationSecondsLeft, Me.ttssbConnectionStatus, Me.ttssbCOMMport, Me.tlslblTimestamp})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'prbWaitAssociation
        '
        Me.prbWaitAssociation.Name = "prbWaitAssociation"
        resources.ApplyResources(Me.prbWaitAssociation, "prbWaitAssociation")
        Me.prbWaitAssociation.Step = 5
        Me.prbWaitAssociation.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'lblAssociationSecondsLeft
        '
        Me.lblAssociationSecondsLeft.Name = "lblAssociationSecondsLeft"
        resources.ApplyResources(Me.lblAssociationSecondsLeft, "lblAssociationSecondsLeft")
        '
        'ttssbConnectionStatus
        '
        resources.ApplyResources(Me.ttssbConnectionStatus, "ttssbConnectionStatus")
        Me.ttssbConnectionStatus.Name = "ttssbConnectionStatus"
        '
        'ttssbCOMMport
        '
        Me.ttssbCOMMport.Name = "ttssbCOMMport"
        resources.ApplyResources(Me.ttssbCOMMport, "ttssbCOMMport")
        '
        'tlslblTimestamp
        '
        Me.tlslblTimestamp.Name = "tlslblTimestamp"
        resources.ApplyResources(Me.tlslblTimestamp, "tlslblTimestamp")
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.dtpInstallDate)
        Me.GroupBox7.Controls.Add(Me.Label33)
        Me.GroupBox7.Controls.Add(Me.Label32)
        Me.GroupBox7.Controls.Add(Me.txtInstallerCode)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'dtpInstallDate
        '
        Me.dtpInstallDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpInstallDate, "dtpInstallDate")
        Me.dtpInstallDate.Name = "dtpInstallDate"
        Me.dtpInstallDate.Tag = "INST_DATE"
        '
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'txtInstallerCode
        '
        Me.txtInstallerCode.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtInstallerCode, "txtInstallerCode")
        Me.txtInstallerCode.Name = "txtInstallerCode"
        Me.txtInstallerCode.Tag = "INST_CODE"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.dtpResetDate)
        Me.GroupBox6.Controls.Add(Me.Label23)
        Me.GroupBox6.Controls.Add(Me.Label26)
        Me.GroupBox6.Controls.Add(Me.txtWrite_Radio_ID)
        Me.GroupBox6.Controls.Add(Me.Label15)
        Me.GroupBox6.Controls.Add(Me.txtWrite_Radio_NA)
        Me.GroupBox6.Controls.Add(Me.txtWrite_Radio_CH)
        Me.GroupBox6.Controls.Add(Me.Label24)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'dtpResetDate
        '
        Me.dtpResetDate.CalendarTitleBackColor = System.Drawing.SystemColors.ControlText
        Me.dtpResetDate.CalendarTitleForeColor = System.Drawing.Color.LightSkyBlue
        resources.ApplyResources(Me.dtpResetDate, "dtpResetDate")
        Me.dtpResetDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpResetDate.Name = "dtpResetDate"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'txtWrite_Radio_ID
        '
        Me.txtWrite_Radio_ID.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtWrite_Radio_ID, "txtWrite_Radio_ID")
        Me.txtWrite_Radio_ID.Name = "txtWrite_Radio_ID"
        Me.txtWrite_Radio_ID.Tag = "RADIO1_MY"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'txtWrite_Radio_NA
        '
        Me.txtWrite_Radio_NA.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtWrite_Radio_NA, "txtWrite_Radio_NA")
        Me.txtWrite_Radio_NA.Name = "txtWrite_Radio_NA"
        Me.txtWrite_Radio_NA.Tag = "RADIO1_NA"
        '
        'txtWrite_Radio_CH
        '
        Me.txtWrite_Radio_CH.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtWrite_Radio_CH, "txtWrite_Radio_CH")
        Me.txtWrite_Radio_CH.Name = "txtWrite_Radio_CH"
        Me.txtWrite_Radio_CH.Tag = "RADIO1_CH"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'txtWrite_Radio_PL
        '
        Me.txtWrite_Radio_PL.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtWrite_Radio_PL, "txtWrite_Radio_PL")
        Me.txtWrite_Radio_PL.Name = "txtWrite_Radio_PL"
        Me.txtWrite_Radio_PL.Tag = "RADIO1_PL"
        '
        'grpJUST_Install_DatiRadiatore
        '
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.Label19)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.txtRadiatorName)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.txtUnitCostCode)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.Label21)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.txtRadiatorIndex)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.Label22)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.txtRadiator_EXP)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.txtRadiator_Kq60)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.Label28)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.Label30)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.txtRadiator_Kc2)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.Label29)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.Label31)
        Me.grpJUST_Install_DatiRadiatore.Controls.Add(Me.txtRadiator_Kc1)
        resources.ApplyResources(Me.grpJUST_Install_DatiRadiatore, "grpJUST_Install_DatiRadiatore")
        Me.grpJUST_Install_DatiRadiatore.Name = "grpJUST_Install_DatiRadiatore"
        Me.grpJUST_Install_DatiRadiatore.TabStop = False
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'txtRadiatorName
        '
        Me.txtRadiatorName.AcceptsReturn = True
        Me.txtRadiatorName.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtRadiatorName, "txtRadiatorName")
        Me.txtRadiatorName.Name = "txtRadiatorName"
        Me.txtRadiatorName.Tag = "RTU_IDENT"
        '
        'txtUnitCostCode
        '
        Me.txtUnitCostCode.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtUnitCostCode, "txtUnitCostCode")
        Me.txtUnitCostCode.Name = "txtUnitCostCode"
        Me.txtUnitCostCode.Tag = "RTU_UTEN"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'txtRadiatorIndex
        '
        Me.txtRadiatorIndex.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtRadiatorIndex, "txtRadiatorIndex")
        Me.txtRadiatorIndex.Name = "txtRadiatorIndex"
        Me.txtRadiatorIndex.Tag = "u8RTUidx"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'txtRadiator_EXP
        '
        Me.txtRadiator_EXP.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtRadiator_EXP, "txtRadiator_EXP")
        Me.txtRadiator_EXP.Name = "txtRadiator_EXP"
        Me.txtRadiator_EXP.Tag = "EXP"
        '
        'txtRadiator_Kq60
        '
        Me.txtRadiator_Kq60.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtRadiator_Kq60, "txtRadiator_Kq60")
        Me.txtRadiator_Kq60.Name = "txtRadiator_Kq60"
        Me.txtRadiator_Kq60.Tag = "Kq60"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'txtRadiator_Kc2
        '
        Me.txtRadiator_Kc2.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtRadiator_Kc2, "txtRadiator_Kc2")
        Me.txtRadiator_Kc2.Name = "txtRadiator_Kc2"
        Me.txtRadiator_Kc2.Tag = "Kc2"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'txtRadiator_Kc1
        '
        Me.txtRadiator_Kc1.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtRadiator_Kc1, "txtRadiator_Kc1")
        Me.txtRadiator_Kc1.Name = "txtRadiator_Kc1"
        Me.txtRadiator_Kc1.Tag = "Kc1"
        '
        'panDetectedDevice
        '
        Me.panDetectedDevice.Controls.Add(Me.Label36)
        Me.panDetectedDevice.Controls.Add(Me.Label60)
        Me.panDetectedDevice.Controls.Add(Me.lblDeviceModel)
        Me.panDetectedDevice.Controls.Add(Me.lblFirmwareVersion)
        Me.panDetectedDevice.Controls.Add(Me.Label57)
        Me.panDetectedDevice.Controls.Add(Me.lblSerialNumber)
        resources.ApplyResources(Me.panDetectedDevice, "panDetectedDevice")
        Me.panDetectedDevice.Name = "panDetectedDevice"
        '
        'Label36
        '
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        '
        'Label60
        '
        resources.ApplyResources(Me.Label60, "Label60")
        Me.Label60.ForeColor = System.Drawing.Color.Black
        Me.Label60.Name = "Label60"
        '
        'lblDeviceModel
        '
        Me.lblDeviceModel.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblDeviceModel, "lblDeviceModel")
        Me.lblDeviceModel.Name = "lblDeviceModel"
        '
        'lblFirmwareVersion
        '
        resources.ApplyResources(Me.lblFirmwareVersion, "lblFirmwareVersion")
        Me.lblFirmwareVersion.ForeColor = System.Drawing.Color.Black
        Me.lblFirmwareVersion.Name = "lblFirmwareVersion"
        '
        'Label57
        '
        resources.ApplyResources(Me.Label57, "Label57")
        Me.Label57.ForeColor = System.Drawing.Color.Black
        Me.Label57.Name = "Label57"
        '
        'lblSerialNumber
        '
        resources.ApplyResources(Me.lblSerialNumber, "lblSerialNumber")
        Me.lblSerialNumber.ForeColor = System.Drawing.Color.Black
        Me.lblSerialNumber.Name = "lblSerialNumber"
        '
        'imlTbcControl
        '
        Me.imlTbcControl.ImageStream = CType(resources.GetObject("imlTbcControl.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTbcControl.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTbcControl.Images.SetKeyName(0, "letture.ico")
        Me.imlTbcControl.Images.SetKeyName(1, "configurazione.ico")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        '
        'Label41
        '
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        '
        'Label42
        '
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        '
        'Label45
        '
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.Name = "Label45"
        '
        'Label46
        '
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Name = "Label46"
        '
        'Label47
        '
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.Name = "Label47"
        '
        'Label48
        '
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        '
        'tmrWaitAssociation
        '
        Me.tmrWaitAssociation.Interval = 200
        '
        'grpInstallInfo
        '
        Me.grpInstallInfo.Controls.Add(Me.buttWMbusSetting)
        Me.grpInstallInfo.Controls.Add(Me.gbx100N_SpontaneousTrasmission)
        Me.grpInstallInfo.Controls.Add(Me.buttRemoveDay)
        Me.grpInstallInfo.Controls.Add(Me.buttAddDay)
        Me.grpInstallInfo.Controls.Add(Me.listQueryConsumption)
        Me.grpInstallInfo.Controls.Add(Me.chkAvoidCleanHystoryTable)
        Me.grpInstallInfo.Controls.Add(Me.chkAvoidCheckNewConfig)
        Me.grpInstallInfo.Controls.Add(Me.Label10)
        Me.grpInstallInfo.Controls.Add(Me.chkAvoidBackupOldConfig)
        Me.grpInstallInfo.Controls.Add(Me.cboDisplayUpdateValue)
        Me.grpInstallInfo.Controls.Add(Me.txtUpdatedHeatConsumption)
        Me.grpInstallInfo.Controls.Add(Me.GroupBox1)
        Me.grpInstallInfo.Controls.Add(Me.grpC1comp)
        Me.grpInstallInfo.Controls.Add(Me.grpAdvancedOptions)
        Me.grpInstallInfo.Controls.Add(Me.GroupBox7)
        Me.grpInstallInfo.Controls.Add(Me.grpJUST_Install_DatiRadiatore)
        Me.grpInstallInfo.Controls.Add(Me.GroupBox6)
        resources.ApplyResources(Me.grpInstallInfo, "grpInstallInfo")
        Me.grpInstallInfo.Name = "grpInstallInfo"
        '
        'buttWMbusSetting
        '
        resources.ApplyResources(Me.buttWMbusSetting, "buttWMbusSetting")
        Me.buttWMbusSetting.Name = "buttWMbusSetting"
        Me.buttWMbusSetting.UseVisualStyleBackColor = True
        '
        'gbx100N_SpontaneousTrasmission
        '
        Me.gbx100N_SpontaneousTrasmission.Controls.Add(Me.pnlSpontaneousTrasmission)
        Me.gbx100N_SpontaneousTrasmission.Controls.Add(Me.chkEnableSpontaneousTrasmission)
        resources.ApplyResources(Me.gbx100N_SpontaneousTrasmission, "gbx100N_SpontaneousTrasmission")
        Me.gbx100N_SpontaneousTrasmission.Name = "gbx100N_SpontaneousTrasmission"
        Me.gbx100N_SpontaneousTrasmission.TabStop = False
        '
        'pnlSpontaneousTrasmission
        '
        Me.pnlSpontaneousTrasmission.Controls.Add(Me.gbxWorkMode)
        Me.pnlSpontaneousTrasmission.Controls.Add(Me.Label14)
        Me.pnlSpontaneousTrasmission.Controls.Add(Me.txtNumTxEachBurst)
        Me.pnlSpontaneousTrasmission.Controls.Add(Me.Label12)
        Me.pnlSpontaneousTrasmission.Controls.Add(Me.txtSecDelay)
        Me.pnlSpontaneousTrasmission.Controls.Add(Me.Label13)
        Me.pnlSpontaneousTrasmission.Controls.Add(Me.Label11)
        Me.pnlSpontaneousTrasmission.Controls.Add(Me.txtBurstSecDelay)
        Me.pnlSpontaneousTrasmission.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.pnlSpontaneousTrasmission, "pnlSpontaneousTrasmission")
        Me.pnlSpontaneousTrasmission.Name = "pnlSpontaneousTrasmission"
        '
        'gbxWorkMode
        '
        Me.gbxWorkMode.Controls.Add(Me.rdbTxOnly)
        Me.gbxWorkMode.Controls.Add(Me.rdbTxStop)
        resources.ApplyResources(Me.gbxWorkMode, "gbxWorkMode")
        Me.gbxWorkMode.Name = "gbxWorkMode"
        Me.gbxWorkMode.TabStop = False
        '
        'rdbTxOnly
        '
        resources.ApplyResources(Me.rdbTxOnly, "rdbTxOnly")
        Me.rdbTxOnly.Name = "rdbTxOnly"
        Me.rdbTxOnly.UseVisualStyleBackColor = True
        '
        'rdbTxStop
        '
        resources.ApplyResources(Me.rdbTxStop, "rdbTxStop")
        Me.rdbTxStop.Checked = True
        Me.rdbTxStop.Name = "rdbTxStop"
        Me.rdbTxStop.TabStop = True
        Me.rdbTxStop.UseVisualStyleBackColor = True
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'txtNumTxEachBurst
        '
        resources.ApplyResources(Me.txtNumTxEachBurst, "txtNumTxEachBurst")
        Me.txtNumTxEachBurst.Name = "txtNumTxEachBurst"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'txtSecDelay
        '
        resources.ApplyResources(Me.txtSecDelay, "txtSecDelay")
        Me.txtSecDelay.Name = "txtSecDelay"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'txtBurstSecDelay
        '
        resources.ApplyResources(Me.txtBurstSecDelay, "txtBurstSecDelay")
        Me.txtBurstSecDelay.Name = "txtBurstSecDelay"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'chkEnableSpontaneousTrasmission
        '
        resources.ApplyResources(Me.chkEnableSpontaneousTrasmission, "chkEnableSpontaneousTrasmission")
        Me.chkEnableSpontaneousTrasmission.Name = "chkEnableSpontaneousTrasmission"
        Me.chkEnableSpontaneousTrasmission.UseVisualStyleBackColor = True
        '
        'buttRemoveDay
        '
        resources.ApplyResources(Me.buttRemoveDay, "buttRemoveDay")
        Me.buttRemoveDay.Name = "buttRemoveDay"
        Me.buttRemoveDay.Tag = "Start"
        Me.buttRemoveDay.UseVisualStyleBackColor = True
        '
        'buttAddDay
        '
        resources.ApplyResources(Me.buttAddDay, "buttAddDay")
        Me.buttAddDay.Name = "buttAddDay"
        Me.buttAddDay.Tag = "Start"
        Me.buttAddDay.UseVisualStyleBackColor = True
        '
        'listQueryConsumption
        '
        Me.listQueryConsumption.FormattingEnabled = True
        resources.ApplyResources(Me.listQueryConsumption, "listQueryConsumption")
        Me.listQueryConsumption.Name = "listQueryConsumption"
        '
        'chkAvoidCleanHystoryTable
        '
        resources.ApplyResources(Me.chkAvoidCleanHystoryTable, "chkAvoidCleanHystoryTable")
        Me.chkAvoidCleanHystoryTable.Name = "chkAvoidCleanHystoryTable"
        Me.chkAvoidCleanHystoryTable.UseVisualStyleBackColor = True
        '
        'chkAvoidCheckNewConfig
        '
        resources.ApplyResources(Me.chkAvoidCheckNewConfig, "chkAvoidCheckNewConfig")
        Me.chkAvoidCheckNewConfig.Name = "chkAvoidCheckNewConfig"
        Me.chkAvoidCheckNewConfig.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'chkAvoidBackupOldConfig
        '
        resources.ApplyResources(Me.chkAvoidBackupOldConfig, "chkAvoidBackupOldConfig")
        Me.chkAvoidBackupOldConfig.Name = "chkAvoidBackupOldConfig"
        Me.chkAvoidBackupOldConfig.UseVisualStyleBackColor = True
        '
        'cboDisplayUpdateValue
        '
        Me.cboDisplayUpdateValue.FormattingEnabled = True
        resources.ApplyResources(Me.cboDisplayUpdateValue, "cboDisplayUpdateValue")
        Me.cboDisplayUpdateValue.Name = "cboDisplayUpdateValue"
        '
        'txtUpdatedHeatConsumption
        '
        Me.txtUpdatedHeatConsumption.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtUpdatedHeatConsumption, "txtUpdatedHeatConsumption")
        Me.txtUpdatedHeatConsumption.Name = "txtUpdatedHeatConsumption"
        Me.txtUpdatedHeatConsumption.Tag = "Kc1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dtpSummerEnd)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.dtpSummerStart)
        Me.GroupBox1.Controls.Add(Me.chkEnableSummerSwitchOff)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'dtpSummerEnd
        '
        Me.dtpSummerEnd.CalendarTitleBackColor = System.Drawing.SystemColors.ControlText
        Me.dtpSummerEnd.CalendarTitleForeColor = System.Drawing.Color.LightSkyBlue
        resources.ApplyResources(Me.dtpSummerEnd, "dtpSummerEnd")
        Me.dtpSummerEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSummerEnd.Name = "dtpSummerEnd"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'dtpSummerStart
        '
        Me.dtpSummerStart.CalendarTitleBackColor = System.Drawing.SystemColors.ControlText
        Me.dtpSummerStart.CalendarTitleForeColor = System.Drawing.Color.LightSkyBlue
        resources.ApplyResources(Me.dtpSummerStart, "dtpSummerStart")
        Me.dtpSummerStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSummerStart.Name = "dtpSummerStart"
        '
        'chkEnableSummerSwitchOff
        '
        resources.ApplyResources(Me.chkEnableSummerSwitchOff, "chkEnableSummerSwitchOff")
        Me.chkEnableSummerSwitchOff.Name = "chkEnableSummerSwitchOff"
        Me.chkEnableSummerSwitchOff.UseVisualStyleBackColor = True
        '
        'grpC1comp
        '
        resources.ApplyResources(Me.grpC1comp, "grpC1comp")
        Me.grpC1comp.Controls.Add(Me.buttComputeC1Comps)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerrInput_4)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerrInput_3)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerrInput_2)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerrInput_1)
        Me.grpC1comp.Controls.Add(Me.Label7)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerrInput_0)
        Me.grpC1comp.Controls.Add(Me.rdbC1Comp_AbsoluteHLK)
        Me.grpC1comp.Controls.Add(Me.rdbC1Comp_Normalized)
        Me.grpC1comp.Controls.Add(Me.rdbC1Comp_None)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerr_4)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTR_4)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerr_3)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTR_3)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerr_2)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTR_2)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerr_1)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTR_1)
        Me.grpC1comp.Controls.Add(Me.Label6)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTRerr_0)
        Me.grpC1comp.Controls.Add(Me.txtC1_CompsTR_0)
        Me.grpC1comp.Controls.Add(Me.Label5)
        Me.grpC1comp.Name = "grpC1comp"
        Me.grpC1comp.TabStop = False
        '
        'buttComputeC1Comps
        '
        resources.ApplyResources(Me.buttComputeC1Comps, "buttComputeC1Comps")
        Me.buttComputeC1Comps.Name = "buttComputeC1Comps"
        Me.buttComputeC1Comps.UseVisualStyleBackColor = True
        '
        'txtC1_CompsTRerrInput_4
        '
        Me.txtC1_CompsTRerrInput_4.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerrInput_4, "txtC1_CompsTRerrInput_4")
        Me.txtC1_CompsTRerrInput_4.Name = "txtC1_CompsTRerrInput_4"
        Me.txtC1_CompsTRerrInput_4.Tag = "EXP"
        '
        'txtC1_CompsTRerrInput_3
        '
        Me.txtC1_CompsTRerrInput_3.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerrInput_3, "txtC1_CompsTRerrInput_3")
        Me.txtC1_CompsTRerrInput_3.Name = "txtC1_CompsTRerrInput_3"
        Me.txtC1_CompsTRerrInput_3.Tag = "EXP"
        '
        'txtC1_CompsTRerrInput_2
        '
        Me.txtC1_CompsTRerrInput_2.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerrInput_2, "txtC1_CompsTRerrInput_2")
        Me.txtC1_CompsTRerrInput_2.Name = "txtC1_CompsTRerrInput_2"
        Me.txtC1_CompsTRerrInput_2.Tag = "EXP"
        '
        'txtC1_CompsTRerrInput_1
        '
        Me.txtC1_CompsTRerrInput_1.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerrInput_1, "txtC1_CompsTRerrInput_1")
        Me.txtC1_CompsTRerrInput_1.Name = "txtC1_CompsTRerrInput_1"
        Me.txtC1_CompsTRerrInput_1.Tag = "EXP"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'txtC1_CompsTRerrInput_0
        '
        Me.txtC1_CompsTRerrInput_0.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerrInput_0, "txtC1_CompsTRerrInput_0")
        Me.txtC1_CompsTRerrInput_0.Name = "txtC1_CompsTRerrInput_0"
        Me.txtC1_CompsTRerrInput_0.Tag = "EXP"
        '
        'rdbC1Comp_AbsoluteHLK
        '
        resources.ApplyResources(Me.rdbC1Comp_AbsoluteHLK, "rdbC1Comp_AbsoluteHLK")
        Me.rdbC1Comp_AbsoluteHLK.Name = "rdbC1Comp_AbsoluteHLK"
        Me.rdbC1Comp_AbsoluteHLK.Tag = "Usa la modalitù di risveglio che prevede di premere il bottone sul Ripartitore"
        Me.rdbC1Comp_AbsoluteHLK.UseVisualStyleBackColor = True
        '
        'rdbC1Comp_Normalized
        '
        resources.ApplyResources(Me.rdbC1Comp_Normalized, "rdbC1Comp_Normalized")
        Me.rdbC1Comp_Normalized.Name = "rdbC1Comp_Normalized"
        Me.rdbC1Comp_Normalized.Tag = "Usa la modalitù di risveglio che prevede di premere il bottone sul Ripartitore"
        Me.rdbC1Comp_Normalized.UseVisualStyleBackColor = True
        '
        'rdbC1Comp_None
        '
        resources.ApplyResources(Me.rdbC1Comp_None, "rdbC1Comp_None")
        Me.rdbC1Comp_None.Checked = True
        Me.rdbC1Comp_None.Name = "rdbC1Comp_None"
        Me.rdbC1Comp_None.TabStop = True
        Me.rdbC1Comp_None.Tag = "Usa la modalitù di risveglio che prevede di premere il bottone sul Ripartitore"
        Me.rdbC1Comp_None.UseVisualStyleBackColor = True
        '
        'txtC1_CompsTRerr_4
        '
        Me.txtC1_CompsTRerr_4.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerr_4, "txtC1_CompsTRerr_4")
        Me.txtC1_CompsTRerr_4.Name = "txtC1_CompsTRerr_4"
        Me.txtC1_CompsTRerr_4.Tag = "EXP"
        '
        'txtC1_CompsTR_4
        '
        Me.txtC1_CompsTR_4.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTR_4, "txtC1_CompsTR_4")
        Me.txtC1_CompsTR_4.Name = "txtC1_CompsTR_4"
        Me.txtC1_CompsTR_4.Tag = "Kq60"
        '
        'txtC1_CompsTRerr_3
        '
        Me.txtC1_CompsTRerr_3.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerr_3, "txtC1_CompsTRerr_3")
        Me.txtC1_CompsTRerr_3.Name = "txtC1_CompsTRerr_3"
        Me.txtC1_CompsTRerr_3.Tag = "EXP"
        '
        'txtC1_CompsTR_3
        '
        Me.txtC1_CompsTR_3.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTR_3, "txtC1_CompsTR_3")
        Me.txtC1_CompsTR_3.Name = "txtC1_CompsTR_3"
        Me.txtC1_CompsTR_3.Tag = "Kq60"
        '
        'txtC1_CompsTRerr_2
        '
        Me.txtC1_CompsTRerr_2.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerr_2, "txtC1_CompsTRerr_2")
        Me.txtC1_CompsTRerr_2.Name = "txtC1_CompsTRerr_2"
        Me.txtC1_CompsTRerr_2.Tag = "EXP"
        '
        'txtC1_CompsTR_2
        '
        Me.txtC1_CompsTR_2.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTR_2, "txtC1_CompsTR_2")
        Me.txtC1_CompsTR_2.Name = "txtC1_CompsTR_2"
        Me.txtC1_CompsTR_2.Tag = "Kq60"
        '
        'txtC1_CompsTRerr_1
        '
        Me.txtC1_CompsTRerr_1.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerr_1, "txtC1_CompsTRerr_1")
        Me.txtC1_CompsTRerr_1.Name = "txtC1_CompsTRerr_1"
        Me.txtC1_CompsTRerr_1.Tag = "EXP"
        '
        'txtC1_CompsTR_1
        '
        Me.txtC1_CompsTR_1.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTR_1, "txtC1_CompsTR_1")
        Me.txtC1_CompsTR_1.Name = "txtC1_CompsTR_1"
        Me.txtC1_CompsTR_1.Tag = "Kq60"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'txtC1_CompsTRerr_0
        '
        Me.txtC1_CompsTRerr_0.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTRerr_0, "txtC1_CompsTRerr_0")
        Me.txtC1_CompsTRerr_0.Name = "txtC1_CompsTRerr_0"
        Me.txtC1_CompsTRerr_0.Tag = "EXP"
        '
        'txtC1_CompsTR_0
        '
        Me.txtC1_CompsTR_0.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtC1_CompsTR_0, "txtC1_CompsTR_0")
        Me.txtC1_CompsTR_0.Name = "txtC1_CompsTR_0"
        Me.txtC1_CompsTR_0.Tag = "Kq60"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'grpAdvancedOptions
        '
        Me.grpAdvancedOptions.Controls.Add(Me.lblDataRichiesta)
        Me.grpAdvancedOptions.Controls.Add(Me.Label25)
        Me.grpAdvancedOptions.Controls.Add(Me.chkActivateTamperProtection)
        Me.grpAdvancedOptions.Controls.Add(Me.txtWrite_Radio_PL)
        Me.grpAdvancedOptions.Controls.Add(Me.dtpReadQueryDay)
        Me.grpAdvancedOptions.Controls.Add(Me.chkWriteBuildingPassword)
        Me.grpAdvancedOptions.Controls.Add(Me.txtBuildingPassword)
        resources.ApplyResources(Me.grpAdvancedOptions, "grpAdvancedOptions")
        Me.grpAdvancedOptions.Name = "grpAdvancedOptions"
        Me.grpAdvancedOptions.TabStop = False
        '
        'lblDataRichiesta
        '
        resources.ApplyResources(Me.lblDataRichiesta, "lblDataRichiesta")
        Me.lblDataRichiesta.Name = "lblDataRichiesta"
        '
        'chkActivateTamperProtection
        '
        resources.ApplyResources(Me.chkActivateTamperProtection, "chkActivateTamperProtection")
        Me.chkActivateTamperProtection.Name = "chkActivateTamperProtection"
        Me.chkActivateTamperProtection.UseVisualStyleBackColor = True
        '
        'dtpReadQueryDay
        '
        Me.dtpReadQueryDay.Checked = False
        Me.dtpReadQueryDay.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpReadQueryDay, "dtpReadQueryDay")
        Me.dtpReadQueryDay.Name = "dtpReadQueryDay"
        Me.dtpReadQueryDay.ShowCheckBox = True
        Me.dtpReadQueryDay.Tag = "INST_DATE"
        Me.dtpReadQueryDay.Value = New Date(2009, 10, 15, 0, 0, 0, 0)
        '
        'chkWriteBuildingPassword
        '
        resources.ApplyResources(Me.chkWriteBuildingPassword, "chkWriteBuildingPassword")
        Me.chkWriteBuildingPassword.Name = "chkWriteBuildingPassword"
        Me.chkWriteBuildingPassword.UseVisualStyleBackColor = True
        '
        'txtBuildingPassword
        '
        Me.txtBuildingPassword.BackColor = System.Drawing.Color.LightSteelBlue
        resources.ApplyResources(Me.txtBuildingPassword, "txtBuildingPassword")
        Me.txtBuildingPassword.Name = "txtBuildingPassword"
        Me.txtBuildingPassword.Tag = "BUILDING PASSWORD"
        '
        'prgProgress
        '
        resources.ApplyResources(Me.prgProgress, "prgProgress")
        Me.prgProgress.Name = "prgProgress"
        '
        'buttShowLog
        '
        resources.ApplyResources(Me.buttShowLog, "buttShowLog")
        Me.buttShowLog.Name = "buttShowLog"
        Me.buttShowLog.TabStop = True
        '
        'lblProgress
        '
        resources.ApplyResources(Me.lblProgress, "lblProgress")
        Me.lblProgress.BackColor = System.Drawing.Color.Transparent
        Me.lblProgress.Name = "lblProgress"
        '
        'buttExecute
        '
        resources.ApplyResources(Me.buttExecute, "buttExecute")
        Me.buttExecute.Name = "buttExecute"
        Me.buttExecute.Tag = "Start"
        Me.buttExecute.UseVisualStyleBackColor = True
        '
        'buttCloseOK
        '
        resources.ApplyResources(Me.buttCloseOK, "buttCloseOK")
        Me.buttCloseOK.Name = "buttCloseOK"
        Me.buttCloseOK.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Name = "lblStatus"
        '
        'lblShowConfigAfter
        '
        resources.ApplyResources(Me.lblShowConfigAfter, "lblShowConfigAfter")
        Me.lblShowConfigAfter.Name = "lblShowConfigAfter"
        Me.lblShowConfigAfter.TabStop = True
        '
        'lblShowConfigBefore
        '
        resources.ApplyResources(Me.lblShowConfigBefore, "lblShowConfigBefore")
        Me.lblShowConfigBefore.Name = "lblShowConfigBefore"
        Me.lblShowConfigBefore.TabStop = True
        '
        'lblShowStatus
        '
        resources.ApplyResources(Me.lblShowStatus, "lblShowStatus")
        Me.lblShowStatus.Name = "lblShowStatus"
        Me.lblShowStatus.TabStop = True
        '
        'panProgressBar
        '
        Me.panProgressBar.BackColor = System.Drawing.Color.Transparent
        Me.panProgressBar.Controls.Add(Me.lblTCcntr)
        Me.panProgressBar.Controls.Add(Me.lblStatus)
        Me.panProgressBar.Controls.Add(Me.buttExecute)
        Me.panProgressBar.Controls.Add(Me.lblProgress)
        Me.panProgressBar.Controls.Add(Me.prgProgress)
        resources.ApplyResources(Me.panProgressBar, "panProgressBar")
        Me.panProgressBar.Name = "panProgressBar"
        '
        'lblTCcntr
        '
        resources.ApplyResources(Me.lblTCcntr, "lblTCcntr")
        Me.lblTCcntr.BackColor = System.Drawing.Color.Transparent
        Me.lblTCcntr.Name = "lblTCcntr"
        '
        'panViewConfigurations
        '
        Me.panViewConfigurations.Controls.Add(Me.lblShowStatus)
        Me.panViewConfigurations.Controls.Add(Me.lblShowConfigBefore)
        Me.panViewConfigurations.Controls.Add(Me.lblShowConfigAfter)
        Me.panViewConfigurations.Controls.Add(Me.buttShowLog)
        resources.ApplyResources(Me.panViewConfigurations, "panViewConfigurations")
        Me.panViewConfigurations.Name = "panViewConfigurations"
        '
        'rboUseAssociation
        '
        resources.ApplyResources(Me.rboUseAssociation, "rboUseAssociation")
        Me.rboUseAssociation.Name = "rboUseAssociation"
        Me.rboUseAssociation.Tag = "Usa la modalitù di risveglio che prevede di premere il bottone sul Ripartitore"
        Me.rboUseAssociation.UseVisualStyleBackColor = True
        '
        'rboUseRadioWakeUp
        '
        resources.ApplyResources(Me.rboUseRadioWakeUp, "rboUseRadioWakeUp")
        Me.rboUseRadioWakeUp.Checked = True
        Me.rboUseRadioWakeUp.Name = "rboUseRadioWakeUp"
        Me.rboUseRadioWakeUp.TabStop = True
        Me.rboUseRadioWakeUp.Tag = "Use la modalità di risveglio via radio"
        Me.rboUseRadioWakeUp.UseVisualStyleBackColor = True
        '
        'grpRadioWakeupRadioInfo
        '
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.rdbWORuseSerial)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.rdbWORuseNodeID)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.txtWORNodeID)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.txtWORSerialNumber)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.Label78)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.txtWORPanID)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.txtWORCH)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.lblChannel)
        resources.ApplyResources(Me.grpRadioWakeupRadioInfo, "grpRadioWakeupRadioInfo")
        Me.grpRadioWakeupRadioInfo.Name = "grpRadioWakeupRadioInfo"
        Me.grpRadioWakeupRadioInfo.TabStop = False
        '
        'rdbWORuseSerial
        '
        resources.ApplyResources(Me.rdbWORuseSerial, "rdbWORuseSerial")
        Me.rdbWORuseSerial.Checked = True
        Me.rdbWORuseSerial.Name = "rdbWORuseSerial"
        Me.rdbWORuseSerial.TabStop = True
        Me.rdbWORuseSerial.UseVisualStyleBackColor = True
        '
        'rdbWORuseNodeID
        '
        resources.ApplyResources(Me.rdbWORuseNodeID, "rdbWORuseNodeID")
        Me.rdbWORuseNodeID.Name = "rdbWORuseNodeID"
        Me.rdbWORuseNodeID.UseVisualStyleBackColor = True
        '
        'txtWORNodeID
        '
        resources.ApplyResources(Me.txtWORNodeID, "txtWORNodeID")
        Me.txtWORNodeID.Name = "txtWORNodeID"
        '
        'txtWORSerialNumber
        '
        resources.ApplyResources(Me.txtWORSerialNumber, "txtWORSerialNumber")
        Me.txtWORSerialNumber.Name = "txtWORSerialNumber"
        '
        'Label78
        '
        resources.ApplyResources(Me.Label78, "Label78")
        Me.Label78.Name = "Label78"
        '
        'txtWORPanID
        '
        resources.ApplyResources(Me.txtWORPanID, "txtWORPanID")
        Me.txtWORPanID.Name = "txtWORPanID"
        '
        'txtWORCH
        '
        resources.ApplyResources(Me.txtWORCH, "txtWORCH")
        Me.txtWORCH.Name = "txtWORCH"
        '
        'lblChannel
        '
        resources.ApplyResources(Me.lblChannel, "lblChannel")
        Me.lblChannel.Name = "lblChannel"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtWORPassword
        '
        Me.txtWORPassword.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtWORPassword, "txtWORPassword")
        Me.txtWORPassword.Name = "txtWORPassword"
        Me.txtWORPassword.Tag = "BUILDING PASSWORD"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'cboExpectedDeviceModel
        '
        Me.cboExpectedDeviceModel.FormattingEnabled = True
        resources.ApplyResources(Me.cboExpectedDeviceModel, "cboExpectedDeviceModel")
        Me.cboExpectedDeviceModel.Name = "cboExpectedDeviceModel"
        '
        'panSelectModel
        '
        Me.panSelectModel.Controls.Add(Me.cboExpectedDeviceModel)
        Me.panSelectModel.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.panSelectModel, "panSelectModel")
        Me.panSelectModel.Name = "panSelectModel"
        '
        'panPassword
        '
        Me.panPassword.Controls.Add(Me.Label2)
        Me.panPassword.Controls.Add(Me.txtWORPassword)
        resources.ApplyResources(Me.panPassword, "panPassword")
        Me.panPassword.Name = "panPassword"
        '
        'frmJUST868_ManageInstall
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.panPassword)
        Me.Controls.Add(Me.panSelectModel)
        Me.Controls.Add(Me.rboUseRadioWakeUp)
        Me.Controls.Add(Me.panViewConfigurations)
        Me.Controls.Add(Me.grpInstallInfo)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.panProgressBar)
        Me.Controls.Add(Me.rboUseAssociation)
        Me.Controls.Add(Me.panDetectedDevice)
        Me.Controls.Add(Me.grpRadioWakeupRadioInfo)
        Me.Controls.Add(Me.tsbTopBar)
        Me.Controls.Add(Me.buttCloseOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmJUST868_ManageInstall"
        Me.tsbTopBar.ResumeLayout(False)
        Me.tsbTopBar.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.grpJUST_Install_DatiRadiatore.ResumeLayout(False)
        Me.grpJUST_Install_DatiRadiatore.PerformLayout()
        Me.panDetectedDevice.ResumeLayout(False)
        Me.panDetectedDevice.PerformLayout()
        Me.grpInstallInfo.ResumeLayout(False)
        Me.grpInstallInfo.PerformLayout()
        Me.gbx100N_SpontaneousTrasmission.ResumeLayout(False)
        Me.gbx100N_SpontaneousTrasmission.PerformLayout()
        Me.pnlSpontaneousTrasmission.ResumeLayout(False)
        Me.pnlSpontaneousTrasmission.PerformLayout()
        Me.gbxWorkMode.ResumeLayout(False)
        Me.gbxWorkMode.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpC1comp.ResumeLayout(False)
        Me.grpC1comp.PerformLayout()
        Me.grpAdvancedOptions.ResumeLayout(False)
        Me.grpAdvancedOptions.PerformLayout()
        Me.panProgressBar.ResumeLayout(False)
        Me.panProgressBar.PerformLayout()
        Me.panViewConfigurations.ResumeLayout(False)
        Me.panViewConfigurations.PerformLayout()
        Me.grpRadioWakeupRadioInfo.ResumeLayout(False)
        Me.grpRadioWakeupRadioInfo.PerformLayout()
        Me.panSelectModel.ResumeLayout(False)
        Me.panSelectModel.PerformLayout()
        Me.panPassword.ResumeLayout(False)
        Me.panPassword.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
