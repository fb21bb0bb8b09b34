Partial Class frmJUST868_ManageRead
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJUST868_ManageRead))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.cboInterfaceList = New System.Windows.Forms.ToolStripComboBox
        Me.tsbuttRefreshConnections = New System.Windows.Forms.ToolStripButton
        Me.tsbShowLog = New System.Windows.Forms.ToolStripButton
        Me.tsbuttConnectionConfigure = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.tlbuttOpenArchieve = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbExportLetture = New System.Windows.Forms.ToolStripButton
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.prbWaitAssociation = New System.Windows.Forms.ToolStripProgressBar
        Me.lblAssociationSecondsLeft = New System.Windows.Forms.ToolStripStatusLabel
        Me.ttssbConnectionStatus = New System.Windows.Forms.ToolStripSplitButton
        Me.ttssbCOMMport = New System.Windows.Forms.ToolStripStatusLabel
        Me.ttssbPAN = New System.Windows.Forms.ToolStripStatusLabel
        Me.ttssbCH = New System.Windows.Forms.ToolStripStatusLabel
        Me.tlslblTimestamp = New System.Windows.Forms.ToolStripStatusLabel
        Me.timerUpdateStatusBar = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.lblDeviceSerialNumber = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblDeviceFirmwareVersion = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblDeviceFTM_Model = New System.Windows.Forms.Label
        Me.buttShowLog = New System.Windows.Forms.LinkLabel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.pcbFailurePresent = New System.Windows.Forms.PictureBox
        Me.lblShowConfigurations = New System.Windows.Forms.LinkLabel
        Me.lblShowMeasure = New System.Windows.Forms.LinkLabel
        Me.lblShowStatus = New System.Windows.Forms.LinkLabel
        Me.pgbDownloadStatus = New System.Windows.Forms.ProgressBar
        Me.lblDownloadStatus = New System.Windows.Forms.Label
        Me.chkExecuteStatus = New System.Windows.Forms.CheckBox
        Me.lblDownloadConfigurations = New System.Windows.Forms.Label
        Me.pgbDownloadConfigurations = New System.Windows.Forms.ProgressBar
        Me.lblDownloadMeasure = New System.Windows.Forms.Label
        Me.chkDownloadConfiguration = New System.Windows.Forms.CheckBox
        Me.chkDownloadMeasure = New System.Windows.Forms.CheckBox
        Me.pgbDownloadMisure = New System.Windows.Forms.ProgressBar
        Me.lblLastReadValue = New System.Windows.Forms.Label
        Me.buttExecute = New System.Windows.Forms.Button
        Me.imlTbcControl = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblDeviceReadFileInfo = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label44 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.Label49 = New System.Windows.Forms.Label
        Me.tmrWaitAssociation = New System.Windows.Forms.Timer(Me.components)
        Me.robUseRadioWakeUp = New System.Windows.Forms.RadioButton
        Me.robUseAssociation = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label78 = New System.Windows.Forms.Label
        Me.txtWORPanID = New System.Windows.Forms.TextBox
        Me.txtWORCH = New System.Windows.Forms.TextBox
        Me.lblChannel = New System.Windows.Forms.Label
        Me.txtWORPassword = New System.Windows.Forms.TextBox
        Me.grpRadioWakeupDeviceInfo = New System.Windows.Forms.GroupBox
        Me.rdbWORuseSerial = New System.Windows.Forms.RadioButton
        Me.rdbWORuseNodeID = New System.Windows.Forms.RadioButton
        Me.txtWORNodeID = New System.Windows.Forms.TextBox
        Me.txtWORSerialNumber = New System.Windows.Forms.TextBox
        Me.pcbWarningInvalidDate = New System.Windows.Forms.PictureBox
        Me.lblWarningInvalidDate = New System.Windows.Forms.Label
        Me.panWarningInvalidDate = New System.Windows.Forms.Panel
        Me.panWarningBadMeasure = New System.Windows.Forms.Panel
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.panWarningActionFailed = New System.Windows.Forms.Panel
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.panWarningUnprotected = New System.Windows.Forms.Panel
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.lblWarningStatus = New System.Windows.Forms.Label
        Me.panPassword = New System.Windows.Forms.Panel
        Me.chkClearFailure = New System.Windows.Forms.CheckBox
        Me.lklViewWMbusConfigurazion = New System.Windows.Forms.LinkLabel
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pcbFailurePresent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.grpRadioWakeupDeviceInfo.SuspendLayout()
        CType(Me.pcbWarningInvalidDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panWarningInvalidDate.SuspendLayout()
        Me.panWarningBadMeasure.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panWarningActionFailed.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panWarningUnprotected.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panPassword.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cboInterfaceList, Me.tsbuttRefreshConnections, Me.tsbShowLog, Me.tsbuttConnectionConfigure, Me.ToolStripSeparator4, Me.tlbuttOpenArchieve, Me.ToolStripSeparator1, Me.tsbExportLetture})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        '
        'cboInterfaceList
        '
        Me.cboInterfaceList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboInterfaceList, "cboInterfaceList")
        Me.cboInterfaceList.Name = "cboInterfaceList"
        '
        'tsbuttRefreshConnections
        '
        Me.tsbuttRefreshConnections.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbuttRefreshConnections.Image = My.Resources.Resources.ReloadNew
        resources.ApplyResources(Me.tsbuttRefreshConnections, "tsbuttRefreshConnections")
        Me.tsbuttRefreshConnections.Name = "tsbuttRefreshConnections"
        '
        'tsbShowLog
        '
        resources.ApplyResources(Me.tsbShowLog, "tsbShowLog")
        Me.tsbShowLog.Name = "tsbShowLog"
        '
        'tsbuttConnectionConfigure
        '
        Me.tsbuttConnectionConfigure.Image = My.Resources.Resources.ConfigureNew
        resources.ApplyResources(Me.tsbuttConnectionConfigure, "tsbuttConnectionConfigure")
        Me.tsbuttConnectionConfigure.Name = "tsbuttConnectionConfigure"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'tlbuttOpenArchieve
        '
        Me.tlbuttOpenArchieve.Image = My.Resources.Resources.LoadgInst
        resources.ApplyResources(Me.tlbuttOpenArchieve, "tlbuttOpenArchieve")
        Me.tlbuttOpenArchieve.Name = "tlbuttOpenArchieve"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'tsbExportLetture
        '
        resources.ApplyResources(Me.tsbExportLetture, "tsbExportLetture")
        Me.tsbExportLetture.Name = "tsbExportLetture"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.prbWaitAssociation, Me.lblAssociationSecondsLeft, Me.ttssbConnectionStatus, Me.ttssbCOMMport, Me.ttssbPAN, Me.ttssbCH, Me.tlslblTimestamp})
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
        'ttssbPAN
        '
        Me.ttssbPAN.Name = "ttssbPAN"
        resources.ApplyResources(Me.ttssbPAN, "ttssbPAN")
        '
        'ttssbCH
        '
        Me.ttssbCH.Name = "ttssbCH"
        resources.ApplyResources(Me.ttssbCH, "ttssbCH")
        '
        'tlslblTimestamp
        '
        Me.tlslblTimestamp.Name = "tlslblTimestamp"
        resources.ApplyResources(Me.tlslblTimestamp, "tlslblTimestamp")
        '
        'GroupBox12
        '
        Me.GroupBox12.BackColor = System.Drawing.Color.White
        Me.GroupBox12.Controls.Add(Me.lblDeviceSerialNumber)
        Me.GroupBox12.Controls.Add(Me.Label3)
        Me.GroupBox12.Controls.Add(Me.lblDeviceFirmwareVersion)
        Me.GroupBox12.Controls.Add(Me.Label17)
        Me.GroupBox12.Controls.Add(Me.lblStatus)
        Me.GroupBox12.Controls.Add(Me.Label18)
        Me.GroupBox12.Controls.Add(Me.lblDeviceFTM_Model)
        resources.ApplyResources(Me.GroupBox12, "GroupBox12")
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabStop = False
        '
        'lblDeviceSerialNumber
        '
        resources.ApplyResources(Me.lblDeviceSerialNumber, "lblDeviceSerialNumber")
        Me.lblDeviceSerialNumber.Name = "lblDeviceSerialNumber"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblDeviceFirmwareVersion
        '
        resources.ApplyResources(Me.lblDeviceFirmwareVersion, "lblDeviceFirmwareVersion")
        Me.lblDeviceFirmwareVersion.Name = "lblDeviceFirmwareVersion"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'lblDeviceFTM_Model
        '
        resources.ApplyResources(Me.lblDeviceFTM_Model, "lblDeviceFTM_Model")
        Me.lblDeviceFTM_Model.Name = "lblDeviceFTM_Model"
        '
        'buttShowLog
        '
        resources.ApplyResources(Me.buttShowLog, "buttShowLog")
        Me.buttShowLog.Name = "buttShowLog"
        Me.buttShowLog.TabStop = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Controls.Add(Me.pcbFailurePresent)
        Me.GroupBox2.Controls.Add(Me.lblShowConfigurations)
        Me.GroupBox2.Controls.Add(Me.lblShowMeasure)
        Me.GroupBox2.Controls.Add(Me.lblShowStatus)
        Me.GroupBox2.Controls.Add(Me.pgbDownloadStatus)
        Me.GroupBox2.Controls.Add(Me.lblDownloadStatus)
        Me.GroupBox2.Controls.Add(Me.chkExecuteStatus)
        Me.GroupBox2.Controls.Add(Me.lblDownloadConfigurations)
        Me.GroupBox2.Controls.Add(Me.pgbDownloadConfigurations)
        Me.GroupBox2.Controls.Add(Me.lblDownloadMeasure)
        Me.GroupBox2.Controls.Add(Me.chkDownloadConfiguration)
        Me.GroupBox2.Controls.Add(Me.chkDownloadMeasure)
        Me.GroupBox2.Controls.Add(Me.pgbDownloadMisure)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'pcbFailurePresent
        '
        resources.ApplyResources(Me.pcbFailurePresent, "pcbFailurePresent")
        Me.pcbFailurePresent.Name = "pcbFailurePresent"
        Me.pcbFailurePresent.TabStop = False
        '
        'lblShowConfigurations
        '
        resources.ApplyResources(Me.lblShowConfigurations, "lblShowConfigurations")
        Me.lblShowConfigurations.Name = "lblShowConfigurations"
        Me.lblShowConfigurations.TabStop = True
        '
        'lblShowMeasure
        '
        resources.ApplyResources(Me.lblShowMeasure, "lblShowMeasure")
        Me.lblShowMeasure.Name = "lblShowMeasure"
        Me.lblShowMeasure.TabStop = True
        '
        'lblShowStatus
        '
        resources.ApplyResources(Me.lblShowStatus, "lblShowStatus")
        Me.lblShowStatus.Name = "lblShowStatus"
        Me.lblShowStatus.TabStop = True
        '
        'pgbDownloadStatus
        '
        resources.ApplyResources(Me.pgbDownloadStatus, "pgbDownloadStatus")
        Me.pgbDownloadStatus.Name = "pgbDownloadStatus"
        '
        'lblDownloadStatus
        '
        resources.ApplyResources(Me.lblDownloadStatus, "lblDownloadStatus")
        Me.lblDownloadStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblDownloadStatus.Name = "lblDownloadStatus"
        '
        'chkExecuteStatus
        '
        resources.ApplyResources(Me.chkExecuteStatus, "chkExecuteStatus")
        Me.chkExecuteStatus.Checked = True
        Me.chkExecuteStatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExecuteStatus.Name = "chkExecuteStatus"
        Me.chkExecuteStatus.UseVisualStyleBackColor = True
        '
        'lblDownloadConfigurations
        '
        resources.ApplyResources(Me.lblDownloadConfigurations, "lblDownloadConfigurations")
        Me.lblDownloadConfigurations.BackColor = System.Drawing.Color.Transparent
        Me.lblDownloadConfigurations.Name = "lblDownloadConfigurations"
        '
        'pgbDownloadConfigurations
        '
        resources.ApplyResources(Me.pgbDownloadConfigurations, "pgbDownloadConfigurations")
        Me.pgbDownloadConfigurations.Name = "pgbDownloadConfigurations"
        '
        'lblDownloadMeasure
        '
        resources.ApplyResources(Me.lblDownloadMeasure, "lblDownloadMeasure")
        Me.lblDownloadMeasure.BackColor = System.Drawing.Color.Transparent
        Me.lblDownloadMeasure.Name = "lblDownloadMeasure"
        '
        'chkDownloadConfiguration
        '
        resources.ApplyResources(Me.chkDownloadConfiguration, "chkDownloadConfiguration")
        Me.chkDownloadConfiguration.Checked = True
        Me.chkDownloadConfiguration.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDownloadConfiguration.Name = "chkDownloadConfiguration"
        Me.chkDownloadConfiguration.UseVisualStyleBackColor = True
        '
        'chkDownloadMeasure
        '
        resources.ApplyResources(Me.chkDownloadMeasure, "chkDownloadMeasure")
        Me.chkDownloadMeasure.Checked = True
        Me.chkDownloadMeasure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDownloadMeasure.Name = "chkDownloadMeasure"
        Me.chkDownloadMeasure.UseVisualStyleBackColor = True
        '
        'pgbDownloadMisure
        '
        resources.ApplyResources(Me.pgbDownloadMisure, "pgbDownloadMisure")
        Me.pgbDownloadMisure.Name = "pgbDownloadMisure"
        '
        'lblLastReadValue
        '
        resources.ApplyResources(Me.lblLastReadValue, "lblLastReadValue")
        Me.lblLastReadValue.BackColor = System.Drawing.Color.Transparent
        Me.lblLastReadValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLastReadValue.Name = "lblLastReadValue"
        '
        'buttExecute
        '
        resources.ApplyResources(Me.buttExecute, "buttExecute")
        Me.buttExecute.Name = "buttExecute"
        Me.buttExecute.Tag = "Start"
        Me.buttExecute.UseVisualStyleBackColor = True
        '
        'imlTbcControl
        '
        Me.imlTbcControl.ImageStream = CType(resources.GetObject("imlTbcControl.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTbcControl.TransparentColor = System.Drawing.Color.Transparent
        Me.imlTbcControl.Images.SetKeyName(0, "letture.ico")
        Me.imlTbcControl.Images.SetKeyName(1, "configurazione.ico")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.buttExecute)
        Me.Panel1.Controls.Add(Me.buttShowLog)
        Me.Panel1.Controls.Add(Me.lblDeviceReadFileInfo)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'lblDeviceReadFileInfo
        '
        resources.ApplyResources(Me.lblDeviceReadFileInfo, "lblDeviceReadFileInfo")
        Me.lblDeviceReadFileInfo.Name = "lblDeviceReadFileInfo"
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
        'robUseRadioWakeUp
        '
        resources.ApplyResources(Me.robUseRadioWakeUp, "robUseRadioWakeUp")
        Me.robUseRadioWakeUp.Checked = True
        Me.robUseRadioWakeUp.Name = "robUseRadioWakeUp"
        Me.robUseRadioWakeUp.TabStop = True
        Me.robUseRadioWakeUp.UseVisualStyleBackColor = True
        '
        'robUseAssociation
        '
        resources.ApplyResources(Me.robUseAssociation, "robUseAssociation")
        Me.robUseAssociation.Name = "robUseAssociation"
        Me.robUseAssociation.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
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
        'txtWORPassword
        '
        Me.txtWORPassword.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtWORPassword, "txtWORPassword")
        Me.txtWORPassword.Name = "txtWORPassword"
        Me.txtWORPassword.Tag = "BUILDING PASSWORD"
        '
        'grpRadioWakeupDeviceInfo
        '
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.rdbWORuseSerial)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.Label78)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.rdbWORuseNodeID)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORPanID)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORNodeID)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORCH)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORSerialNumber)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.lblChannel)
        resources.ApplyResources(Me.grpRadioWakeupDeviceInfo, "grpRadioWakeupDeviceInfo")
        Me.grpRadioWakeupDeviceInfo.Name = "grpRadioWakeupDeviceInfo"
        Me.grpRadioWakeupDeviceInfo.TabStop = False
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
        'pcbWarningInvalidDate
        '
        resources.ApplyResources(Me.pcbWarningInvalidDate, "pcbWarningInvalidDate")
        Me.pcbWarningInvalidDate.Name = "pcbWarningInvalidDate"
        Me.pcbWarningInvalidDate.TabStop = False
        '
        'lblWarningInvalidDate
        '
        resources.ApplyResources(Me.lblWarningInvalidDate, "lblWarningInvalidDate")
        Me.lblWarningInvalidDate.ForeColor = System.Drawing.Color.Red
        Me.lblWarningInvalidDate.Name = "lblWarningInvalidDate"
        '
        'panWarningInvalidDate
        '
        Me.panWarningInvalidDate.BackColor = System.Drawing.Color.White
        Me.panWarningInvalidDate.Controls.Add(Me.pcbWarningInvalidDate)
        Me.panWarningInvalidDate.Controls.Add(Me.lblWarningInvalidDate)
        resources.ApplyResources(Me.panWarningInvalidDate, "panWarningInvalidDate")
        Me.panWarningInvalidDate.Name = "panWarningInvalidDate"
        '
        'panWarningBadMeasure
        '
        Me.panWarningBadMeasure.BackColor = System.Drawing.Color.White
        Me.panWarningBadMeasure.Controls.Add(Me.PictureBox2)
        Me.panWarningBadMeasure.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.panWarningBadMeasure, "panWarningBadMeasure")
        Me.panWarningBadMeasure.Name = "panWarningBadMeasure"
        '
        'PictureBox2
        '
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Name = "Label1"
        '
        'panWarningActionFailed
        '
        Me.panWarningActionFailed.BackColor = System.Drawing.Color.White
        Me.panWarningActionFailed.Controls.Add(Me.PictureBox3)
        Me.panWarningActionFailed.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.panWarningActionFailed, "panWarningActionFailed")
        Me.panWarningActionFailed.Name = "panWarningActionFailed"
        '
        'PictureBox3
        '
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Name = "Label2"
        '
        'panWarningUnprotected
        '
        Me.panWarningUnprotected.BackColor = System.Drawing.Color.White
        Me.panWarningUnprotected.Controls.Add(Me.PictureBox4)
        Me.panWarningUnprotected.Controls.Add(Me.lblWarningStatus)
        resources.ApplyResources(Me.panWarningUnprotected, "panWarningUnprotected")
        Me.panWarningUnprotected.Name = "panWarningUnprotected"
        '
        'PictureBox4
        '
        resources.ApplyResources(Me.PictureBox4, "PictureBox4")
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.TabStop = False
        '
        'lblWarningStatus
        '
        resources.ApplyResources(Me.lblWarningStatus, "lblWarningStatus")
        Me.lblWarningStatus.ForeColor = System.Drawing.Color.Red
        Me.lblWarningStatus.Name = "lblWarningStatus"
        '
        'panPassword
        '
        Me.panPassword.Controls.Add(Me.Label4)
        Me.panPassword.Controls.Add(Me.txtWORPassword)
        resources.ApplyResources(Me.panPassword, "panPassword")
        Me.panPassword.Name = "panPassword"
        '
        'chkClearFailure
        '
        resources.ApplyResources(Me.chkClearFailure, "chkClearFailure")
        Me.chkClearFailure.Name = "chkClearFailure"
        Me.chkClearFailure.UseVisualStyleBackColor = True
        '
        'lklViewWMbusConfigurazion
        '
        resources.ApplyResources(Me.lklViewWMbusConfigurazion, "lklViewWMbusConfigurazion")
        Me.lklViewWMbusConfigurazion.Name = "lklViewWMbusConfigurazion"
        Me.lklViewWMbusConfigurazion.TabStop = True
        '
        'frmJUST868_ManageRead
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lklViewWMbusConfigurazion)
        Me.Controls.Add(Me.chkClearFailure)
        Me.Controls.Add(Me.panPassword)
        Me.Controls.Add(Me.panWarningUnprotected)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.panWarningActionFailed)
        Me.Controls.Add(Me.panWarningBadMeasure)
        Me.Controls.Add(Me.panWarningInvalidDate)
        Me.Controls.Add(Me.grpRadioWakeupDeviceInfo)
        Me.Controls.Add(Me.robUseAssociation)
        Me.Controls.Add(Me.robUseRadioWakeUp)
        Me.Controls.Add(Me.lblLastReadValue)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "frmJUST868_ManageRead"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pcbFailurePresent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grpRadioWakeupDeviceInfo.ResumeLayout(False)
        Me.grpRadioWakeupDeviceInfo.PerformLayout()
        CType(Me.pcbWarningInvalidDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panWarningInvalidDate.ResumeLayout(False)
        Me.panWarningInvalidDate.PerformLayout()
        Me.panWarningBadMeasure.ResumeLayout(False)
        Me.panWarningBadMeasure.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panWarningActionFailed.ResumeLayout(False)
        Me.panWarningActionFailed.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panWarningUnprotected.ResumeLayout(False)
        Me.panWarningUnprotected.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panPassword.ResumeLayout(False)
        Me.panPassword.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip

End Class
