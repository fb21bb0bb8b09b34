<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm100R_RemoveFailures
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm100R_RemoveFailures))
        Me.timerUpdateStatusBar = New System.Windows.Forms.Timer(Me.components)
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
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cboInterfaceList = New System.Windows.Forms.ToolStripComboBox()
        Me.tsbuttRefreshConnections = New System.Windows.Forms.ToolStripButton()
        Me.tsbShowLog = New System.Windows.Forms.ToolStripButton()
        Me.tsbuttConnectionConfigure = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.prbWaitAssociation = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblAssociationSecondsLeft = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ttssbConnectionStatus = New System.Windows.Forms.ToolStripSplitButton()
        Me.ttssbCOMMport = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ttssbPAN = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ttssbCH = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ttssbMYNodeID = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ttssbMode = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlslblTimestamp = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ttssbPhoneNumber = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpAccessMode = New System.Windows.Forms.GroupBox()
        Me.panPassword = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtWORPassword = New System.Windows.Forms.TextBox()
        Me.robUseAssociation = New System.Windows.Forms.RadioButton()
        Me.robUseRadioWakeUp = New System.Windows.Forms.RadioButton()
        Me.grpRadioWakeupDeviceInfo = New System.Windows.Forms.GroupBox()
        Me.rdbWORuseSerial = New System.Windows.Forms.RadioButton()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.rdbWORuseNodeID = New System.Windows.Forms.RadioButton()
        Me.txtWORPanID = New System.Windows.Forms.TextBox()
        Me.txtWORNodeID = New System.Windows.Forms.TextBox()
        Me.txtWORCH = New System.Windows.Forms.TextBox()
        Me.txtWORSerialNumber = New System.Windows.Forms.TextBox()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.pcbFailurePresent = New System.Windows.Forms.PictureBox()
        Me.lblShowStatus = New System.Windows.Forms.LinkLabel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pgbDownloadStatus = New System.Windows.Forms.ProgressBar()
        Me.lblDownloadStatus = New System.Windows.Forms.Label()
        Me.chkClearFailure = New System.Windows.Forms.CheckBox()
        Me.grpDescription = New System.Windows.Forms.GroupBox()
        Me.lblDeviceSerialNumber = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDeviceFirmwareVersion = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblDeviceFTM_Model = New System.Windows.Forms.Label()
        Me.cmdLoadFile = New System.Windows.Forms.Button()
        Me.buttExecute = New System.Windows.Forms.Button()
        Me.cmdIncrementale = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbIncremental = New System.Windows.Forms.RadioButton()
        Me.rbLoad = New System.Windows.Forms.RadioButton()
        Me.dtpkrFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtpkrEop = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dtgMeasuresM = New System.Windows.Forms.DataGridView()
        Me.dtgMeasuresD = New System.Windows.Forms.DataGridView()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.grpAccessMode.SuspendLayout()
        Me.panPassword.SuspendLayout()
        Me.grpRadioWakeupDeviceInfo.SuspendLayout()
        CType(Me.pcbFailurePresent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDescription.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dtgMeasuresM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtgMeasuresD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        resources.ApplyResources(Me.OpenFileDialog1, "OpenFileDialog1")
        '
        'SaveFileDialog1
        '
        resources.ApplyResources(Me.SaveFileDialog1, "SaveFileDialog1")
        '
        'Label38
        '
        Me.Label38.AccessibleDescription = Nothing
        Me.Label38.AccessibleName = Nothing
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Font = Nothing
        Me.Label38.Name = "Label38"
        '
        'Label39
        '
        Me.Label39.AccessibleDescription = Nothing
        Me.Label39.AccessibleName = Nothing
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Font = Nothing
        Me.Label39.Name = "Label39"
        '
        'Label40
        '
        Me.Label40.AccessibleDescription = Nothing
        Me.Label40.AccessibleName = Nothing
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Font = Nothing
        Me.Label40.Name = "Label40"
        '
        'Label41
        '
        Me.Label41.AccessibleDescription = Nothing
        Me.Label41.AccessibleName = Nothing
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Font = Nothing
        Me.Label41.Name = "Label41"
        '
        'Label42
        '
        Me.Label42.AccessibleDescription = Nothing
        Me.Label42.AccessibleName = Nothing
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Font = Nothing
        Me.Label42.Name = "Label42"
        '
        'Label43
        '
        Me.Label43.AccessibleDescription = Nothing
        Me.Label43.AccessibleName = Nothing
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Font = Nothing
        Me.Label43.Name = "Label43"
        '
        'Label44
        '
        Me.Label44.AccessibleDescription = Nothing
        Me.Label44.AccessibleName = Nothing
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Font = Nothing
        Me.Label44.Name = "Label44"
        '
        'Label45
        '
        Me.Label45.AccessibleDescription = Nothing
        Me.Label45.AccessibleName = Nothing
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.Font = Nothing
        Me.Label45.Name = "Label45"
        '
        'Label46
        '
        Me.Label46.AccessibleDescription = Nothing
        Me.Label46.AccessibleName = Nothing
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Font = Nothing
        Me.Label46.Name = "Label46"
        '
        'Label47
        '
        Me.Label47.AccessibleDescription = Nothing
        Me.Label47.AccessibleName = Nothing
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.Font = Nothing
        Me.Label47.Name = "Label47"
        '
        'Label48
        '
        Me.Label48.AccessibleDescription = Nothing
        Me.Label48.AccessibleName = Nothing
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Font = Nothing
        Me.Label48.Name = "Label48"
        '
        'Label49
        '
        Me.Label49.AccessibleDescription = Nothing
        Me.Label49.AccessibleName = Nothing
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Font = Nothing
        Me.Label49.Name = "Label49"
        '
        'tmrWaitAssociation
        '
        Me.tmrWaitAssociation.Interval = 200
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AccessibleDescription = Nothing
        Me.ToolStrip1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.BackgroundImage = Nothing
        Me.ToolStrip1.Font = Nothing
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cboInterfaceList, Me.tsbuttRefreshConnections, Me.tsbShowLog, Me.tsbuttConnectionConfigure})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.AccessibleDescription = Nothing
        Me.ToolStripLabel1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        Me.ToolStripLabel1.BackgroundImage = Nothing
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        '
        'cboInterfaceList
        '
        Me.cboInterfaceList.AccessibleDescription = Nothing
        Me.cboInterfaceList.AccessibleName = Nothing
        resources.ApplyResources(Me.cboInterfaceList, "cboInterfaceList")
        Me.cboInterfaceList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInterfaceList.Name = "cboInterfaceList"
        '
        'tsbuttRefreshConnections
        '
        Me.tsbuttRefreshConnections.AccessibleDescription = Nothing
        Me.tsbuttRefreshConnections.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbuttRefreshConnections, "tsbuttRefreshConnections")
        Me.tsbuttRefreshConnections.BackgroundImage = Nothing
        Me.tsbuttRefreshConnections.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbuttRefreshConnections.Name = "tsbuttRefreshConnections"
        '
        'tsbShowLog
        '
        Me.tsbShowLog.AccessibleDescription = Nothing
        Me.tsbShowLog.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbShowLog, "tsbShowLog")
        Me.tsbShowLog.BackgroundImage = Nothing
        Me.tsbShowLog.Name = "tsbShowLog"
        '
        'tsbuttConnectionConfigure
        '
        Me.tsbuttConnectionConfigure.AccessibleDescription = Nothing
        Me.tsbuttConnectionConfigure.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbuttConnectionConfigure, "tsbuttConnectionConfigure")
        Me.tsbuttConnectionConfigure.BackgroundImage = Nothing
        Me.tsbuttConnectionConfigure.Name = "tsbuttConnectionConfigure"
        '
        'StatusStrip
        '
        Me.StatusStrip.AccessibleDescription = Nothing
        Me.StatusStrip.AccessibleName = Nothing
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.BackgroundImage = Nothing
        Me.StatusStrip.Font = Nothing
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.prbWaitAssociation, Me.lblAssociationSecondsLeft, Me.ttssbConnectionStatus, Me.ttssbCOMMport, Me.ttssbPAN, Me.ttssbCH, Me.ToolStripStatusLabel1, Me.ttssbMYNodeID, Me.ttssbMode, Me.tlslblTimestamp, Me.ttssbPhoneNumber})
        Me.StatusStrip.Name = "StatusStrip"
        '
        'prbWaitAssociation
        '
        Me.prbWaitAssociation.AccessibleDescription = Nothing
        Me.prbWaitAssociation.AccessibleName = Nothing
        resources.ApplyResources(Me.prbWaitAssociation, "prbWaitAssociation")
        Me.prbWaitAssociation.Name = "prbWaitAssociation"
        Me.prbWaitAssociation.Step = 5
        Me.prbWaitAssociation.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'lblAssociationSecondsLeft
        '
        Me.lblAssociationSecondsLeft.AccessibleDescription = Nothing
        Me.lblAssociationSecondsLeft.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAssociationSecondsLeft, "lblAssociationSecondsLeft")
        Me.lblAssociationSecondsLeft.BackgroundImage = Nothing
        Me.lblAssociationSecondsLeft.Name = "lblAssociationSecondsLeft"
        '
        'ttssbConnectionStatus
        '
        Me.ttssbConnectionStatus.AccessibleDescription = Nothing
        Me.ttssbConnectionStatus.AccessibleName = Nothing
        resources.ApplyResources(Me.ttssbConnectionStatus, "ttssbConnectionStatus")
        Me.ttssbConnectionStatus.BackgroundImage = Nothing
        Me.ttssbConnectionStatus.Name = "ttssbConnectionStatus"
        '
        'ttssbCOMMport
        '
        Me.ttssbCOMMport.AccessibleDescription = Nothing
        Me.ttssbCOMMport.AccessibleName = Nothing
        resources.ApplyResources(Me.ttssbCOMMport, "ttssbCOMMport")
        Me.ttssbCOMMport.BackgroundImage = Nothing
        Me.ttssbCOMMport.Name = "ttssbCOMMport"
        '
        'ttssbPAN
        '
        Me.ttssbPAN.AccessibleDescription = Nothing
        Me.ttssbPAN.AccessibleName = Nothing
        resources.ApplyResources(Me.ttssbPAN, "ttssbPAN")
        Me.ttssbPAN.BackgroundImage = Nothing
        Me.ttssbPAN.Name = "ttssbPAN"
        '
        'ttssbCH
        '
        Me.ttssbCH.AccessibleDescription = Nothing
        Me.ttssbCH.AccessibleName = Nothing
        resources.ApplyResources(Me.ttssbCH, "ttssbCH")
        Me.ttssbCH.BackgroundImage = Nothing
        Me.ttssbCH.Name = "ttssbCH"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AccessibleDescription = Nothing
        Me.ToolStripStatusLabel1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripStatusLabel1, "ToolStripStatusLabel1")
        Me.ToolStripStatusLabel1.BackgroundImage = Nothing
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        '
        'ttssbMYNodeID
        '
        Me.ttssbMYNodeID.AccessibleDescription = Nothing
        Me.ttssbMYNodeID.AccessibleName = Nothing
        resources.ApplyResources(Me.ttssbMYNodeID, "ttssbMYNodeID")
        Me.ttssbMYNodeID.BackgroundImage = Nothing
        Me.ttssbMYNodeID.Name = "ttssbMYNodeID"
        '
        'ttssbMode
        '
        Me.ttssbMode.AccessibleDescription = Nothing
        Me.ttssbMode.AccessibleName = Nothing
        resources.ApplyResources(Me.ttssbMode, "ttssbMode")
        Me.ttssbMode.BackgroundImage = Nothing
        Me.ttssbMode.Name = "ttssbMode"
        '
        'tlslblTimestamp
        '
        Me.tlslblTimestamp.AccessibleDescription = Nothing
        Me.tlslblTimestamp.AccessibleName = Nothing
        resources.ApplyResources(Me.tlslblTimestamp, "tlslblTimestamp")
        Me.tlslblTimestamp.BackgroundImage = Nothing
        Me.tlslblTimestamp.Name = "tlslblTimestamp"
        '
        'ttssbPhoneNumber
        '
        Me.ttssbPhoneNumber.AccessibleDescription = Nothing
        Me.ttssbPhoneNumber.AccessibleName = Nothing
        resources.ApplyResources(Me.ttssbPhoneNumber, "ttssbPhoneNumber")
        Me.ttssbPhoneNumber.BackgroundImage = Nothing
        Me.ttssbPhoneNumber.Name = "ttssbPhoneNumber"
        '
        'grpAccessMode
        '
        Me.grpAccessMode.AccessibleDescription = Nothing
        Me.grpAccessMode.AccessibleName = Nothing
        resources.ApplyResources(Me.grpAccessMode, "grpAccessMode")
        Me.grpAccessMode.BackgroundImage = Nothing
        Me.grpAccessMode.Controls.Add(Me.panPassword)
        Me.grpAccessMode.Controls.Add(Me.robUseAssociation)
        Me.grpAccessMode.Controls.Add(Me.robUseRadioWakeUp)
        Me.grpAccessMode.Controls.Add(Me.grpRadioWakeupDeviceInfo)
        Me.grpAccessMode.Font = Nothing
        Me.grpAccessMode.Name = "grpAccessMode"
        Me.grpAccessMode.TabStop = False
        '
        'panPassword
        '
        Me.panPassword.AccessibleDescription = Nothing
        Me.panPassword.AccessibleName = Nothing
        resources.ApplyResources(Me.panPassword, "panPassword")
        Me.panPassword.BackgroundImage = Nothing
        Me.panPassword.Controls.Add(Me.Label1)
        Me.panPassword.Controls.Add(Me.txtWORPassword)
        Me.panPassword.Font = Nothing
        Me.panPassword.Name = "panPassword"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'txtWORPassword
        '
        Me.txtWORPassword.AccessibleDescription = Nothing
        Me.txtWORPassword.AccessibleName = Nothing
        resources.ApplyResources(Me.txtWORPassword, "txtWORPassword")
        Me.txtWORPassword.BackColor = System.Drawing.Color.White
        Me.txtWORPassword.BackgroundImage = Nothing
        Me.txtWORPassword.Font = Nothing
        Me.txtWORPassword.Name = "txtWORPassword"
        Me.txtWORPassword.Tag = "BUILDING PASSWORD"
        '
        'robUseAssociation
        '
        Me.robUseAssociation.AccessibleDescription = Nothing
        Me.robUseAssociation.AccessibleName = Nothing
        resources.ApplyResources(Me.robUseAssociation, "robUseAssociation")
        Me.robUseAssociation.BackgroundImage = Nothing
        Me.robUseAssociation.Font = Nothing
        Me.robUseAssociation.Name = "robUseAssociation"
        Me.robUseAssociation.UseVisualStyleBackColor = True
        '
        'robUseRadioWakeUp
        '
        Me.robUseRadioWakeUp.AccessibleDescription = Nothing
        Me.robUseRadioWakeUp.AccessibleName = Nothing
        resources.ApplyResources(Me.robUseRadioWakeUp, "robUseRadioWakeUp")
        Me.robUseRadioWakeUp.BackgroundImage = Nothing
        Me.robUseRadioWakeUp.Checked = True
        Me.robUseRadioWakeUp.Font = Nothing
        Me.robUseRadioWakeUp.Name = "robUseRadioWakeUp"
        Me.robUseRadioWakeUp.TabStop = True
        Me.robUseRadioWakeUp.UseVisualStyleBackColor = True
        '
        'grpRadioWakeupDeviceInfo
        '
        Me.grpRadioWakeupDeviceInfo.AccessibleDescription = Nothing
        Me.grpRadioWakeupDeviceInfo.AccessibleName = Nothing
        resources.ApplyResources(Me.grpRadioWakeupDeviceInfo, "grpRadioWakeupDeviceInfo")
        Me.grpRadioWakeupDeviceInfo.BackgroundImage = Nothing
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.rdbWORuseSerial)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.Label78)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.rdbWORuseNodeID)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORPanID)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORNodeID)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORCH)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORSerialNumber)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.lblChannel)
        Me.grpRadioWakeupDeviceInfo.Font = Nothing
        Me.grpRadioWakeupDeviceInfo.Name = "grpRadioWakeupDeviceInfo"
        Me.grpRadioWakeupDeviceInfo.TabStop = False
        '
        'rdbWORuseSerial
        '
        Me.rdbWORuseSerial.AccessibleDescription = Nothing
        Me.rdbWORuseSerial.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbWORuseSerial, "rdbWORuseSerial")
        Me.rdbWORuseSerial.BackgroundImage = Nothing
        Me.rdbWORuseSerial.Checked = True
        Me.rdbWORuseSerial.Font = Nothing
        Me.rdbWORuseSerial.Name = "rdbWORuseSerial"
        Me.rdbWORuseSerial.TabStop = True
        Me.rdbWORuseSerial.UseVisualStyleBackColor = True
        '
        'Label78
        '
        Me.Label78.AccessibleDescription = Nothing
        Me.Label78.AccessibleName = Nothing
        resources.ApplyResources(Me.Label78, "Label78")
        Me.Label78.Font = Nothing
        Me.Label78.Name = "Label78"
        '
        'rdbWORuseNodeID
        '
        Me.rdbWORuseNodeID.AccessibleDescription = Nothing
        Me.rdbWORuseNodeID.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbWORuseNodeID, "rdbWORuseNodeID")
        Me.rdbWORuseNodeID.BackgroundImage = Nothing
        Me.rdbWORuseNodeID.Font = Nothing
        Me.rdbWORuseNodeID.Name = "rdbWORuseNodeID"
        Me.rdbWORuseNodeID.UseVisualStyleBackColor = True
        '
        'txtWORPanID
        '
        Me.txtWORPanID.AccessibleDescription = Nothing
        Me.txtWORPanID.AccessibleName = Nothing
        resources.ApplyResources(Me.txtWORPanID, "txtWORPanID")
        Me.txtWORPanID.BackgroundImage = Nothing
        Me.txtWORPanID.Font = Nothing
        Me.txtWORPanID.Name = "txtWORPanID"
        '
        'txtWORNodeID
        '
        Me.txtWORNodeID.AccessibleDescription = Nothing
        Me.txtWORNodeID.AccessibleName = Nothing
        resources.ApplyResources(Me.txtWORNodeID, "txtWORNodeID")
        Me.txtWORNodeID.BackgroundImage = Nothing
        Me.txtWORNodeID.Font = Nothing
        Me.txtWORNodeID.Name = "txtWORNodeID"
        '
        'txtWORCH
        '
        Me.txtWORCH.AccessibleDescription = Nothing
        Me.txtWORCH.AccessibleName = Nothing
        resources.ApplyResources(Me.txtWORCH, "txtWORCH")
        Me.txtWORCH.BackgroundImage = Nothing
        Me.txtWORCH.Font = Nothing
        Me.txtWORCH.Name = "txtWORCH"
        '
        'txtWORSerialNumber
        '
        Me.txtWORSerialNumber.AccessibleDescription = Nothing
        Me.txtWORSerialNumber.AccessibleName = Nothing
        resources.ApplyResources(Me.txtWORSerialNumber, "txtWORSerialNumber")
        Me.txtWORSerialNumber.BackgroundImage = Nothing
        Me.txtWORSerialNumber.Font = Nothing
        Me.txtWORSerialNumber.Name = "txtWORSerialNumber"
        '
        'lblChannel
        '
        Me.lblChannel.AccessibleDescription = Nothing
        Me.lblChannel.AccessibleName = Nothing
        resources.ApplyResources(Me.lblChannel, "lblChannel")
        Me.lblChannel.Font = Nothing
        Me.lblChannel.Name = "lblChannel"
        '
        'pcbFailurePresent
        '
        Me.pcbFailurePresent.AccessibleDescription = Nothing
        Me.pcbFailurePresent.AccessibleName = Nothing
        resources.ApplyResources(Me.pcbFailurePresent, "pcbFailurePresent")
        Me.pcbFailurePresent.BackgroundImage = Nothing
        Me.pcbFailurePresent.Font = Nothing
        Me.pcbFailurePresent.ImageLocation = Nothing
        Me.pcbFailurePresent.Name = "pcbFailurePresent"
        Me.pcbFailurePresent.TabStop = False
        '
        'lblShowStatus
        '
        Me.lblShowStatus.AccessibleDescription = Nothing
        Me.lblShowStatus.AccessibleName = Nothing
        resources.ApplyResources(Me.lblShowStatus, "lblShowStatus")
        Me.lblShowStatus.Font = Nothing
        Me.lblShowStatus.Name = "lblShowStatus"
        Me.lblShowStatus.TabStop = True
        '
        'lblStatus
        '
        Me.lblStatus.AccessibleDescription = Nothing
        Me.lblStatus.AccessibleName = Nothing
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Font = Nothing
        Me.lblStatus.Name = "lblStatus"
        '
        'pgbDownloadStatus
        '
        Me.pgbDownloadStatus.AccessibleDescription = Nothing
        Me.pgbDownloadStatus.AccessibleName = Nothing
        resources.ApplyResources(Me.pgbDownloadStatus, "pgbDownloadStatus")
        Me.pgbDownloadStatus.BackgroundImage = Nothing
        Me.pgbDownloadStatus.Font = Nothing
        Me.pgbDownloadStatus.Name = "pgbDownloadStatus"
        '
        'lblDownloadStatus
        '
        Me.lblDownloadStatus.AccessibleDescription = Nothing
        Me.lblDownloadStatus.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDownloadStatus, "lblDownloadStatus")
        Me.lblDownloadStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblDownloadStatus.Font = Nothing
        Me.lblDownloadStatus.Name = "lblDownloadStatus"
        '
        'chkClearFailure
        '
        Me.chkClearFailure.AccessibleDescription = Nothing
        Me.chkClearFailure.AccessibleName = Nothing
        resources.ApplyResources(Me.chkClearFailure, "chkClearFailure")
        Me.chkClearFailure.BackgroundImage = Nothing
        Me.chkClearFailure.Checked = True
        Me.chkClearFailure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClearFailure.Font = Nothing
        Me.chkClearFailure.Name = "chkClearFailure"
        Me.chkClearFailure.UseVisualStyleBackColor = True
        '
        'grpDescription
        '
        Me.grpDescription.AccessibleDescription = Nothing
        Me.grpDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.grpDescription, "grpDescription")
        Me.grpDescription.BackColor = System.Drawing.Color.White
        Me.grpDescription.BackgroundImage = Nothing
        Me.grpDescription.Controls.Add(Me.lblDeviceSerialNumber)
        Me.grpDescription.Controls.Add(Me.Label3)
        Me.grpDescription.Controls.Add(Me.lblDeviceFirmwareVersion)
        Me.grpDescription.Controls.Add(Me.Label17)
        Me.grpDescription.Controls.Add(Me.Label18)
        Me.grpDescription.Controls.Add(Me.lblDeviceFTM_Model)
        Me.grpDescription.Font = Nothing
        Me.grpDescription.Name = "grpDescription"
        Me.grpDescription.TabStop = False
        '
        'lblDeviceSerialNumber
        '
        Me.lblDeviceSerialNumber.AccessibleDescription = Nothing
        Me.lblDeviceSerialNumber.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDeviceSerialNumber, "lblDeviceSerialNumber")
        Me.lblDeviceSerialNumber.Font = Nothing
        Me.lblDeviceSerialNumber.Name = "lblDeviceSerialNumber"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'lblDeviceFirmwareVersion
        '
        Me.lblDeviceFirmwareVersion.AccessibleDescription = Nothing
        Me.lblDeviceFirmwareVersion.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDeviceFirmwareVersion, "lblDeviceFirmwareVersion")
        Me.lblDeviceFirmwareVersion.Font = Nothing
        Me.lblDeviceFirmwareVersion.Name = "lblDeviceFirmwareVersion"
        '
        'Label17
        '
        Me.Label17.AccessibleDescription = Nothing
        Me.Label17.AccessibleName = Nothing
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Font = Nothing
        Me.Label17.Name = "Label17"
        '
        'Label18
        '
        Me.Label18.AccessibleDescription = Nothing
        Me.Label18.AccessibleName = Nothing
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Font = Nothing
        Me.Label18.Name = "Label18"
        '
        'lblDeviceFTM_Model
        '
        Me.lblDeviceFTM_Model.AccessibleDescription = Nothing
        Me.lblDeviceFTM_Model.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDeviceFTM_Model, "lblDeviceFTM_Model")
        Me.lblDeviceFTM_Model.Font = Nothing
        Me.lblDeviceFTM_Model.Name = "lblDeviceFTM_Model"
        '
        'cmdLoadFile
        '
        Me.cmdLoadFile.AccessibleDescription = Nothing
        Me.cmdLoadFile.AccessibleName = Nothing
        resources.ApplyResources(Me.cmdLoadFile, "cmdLoadFile")
        Me.cmdLoadFile.BackgroundImage = Nothing
        Me.cmdLoadFile.Font = Nothing
        Me.cmdLoadFile.Name = "cmdLoadFile"
        Me.cmdLoadFile.UseVisualStyleBackColor = True
        '
        'buttExecute
        '
        Me.buttExecute.AccessibleDescription = Nothing
        Me.buttExecute.AccessibleName = Nothing
        resources.ApplyResources(Me.buttExecute, "buttExecute")
        Me.buttExecute.BackgroundImage = Nothing
        Me.buttExecute.Font = Nothing
        Me.buttExecute.Name = "buttExecute"
        Me.buttExecute.Tag = "Start"
        Me.buttExecute.UseVisualStyleBackColor = True
        '
        'cmdIncrementale
        '
        Me.cmdIncrementale.AccessibleDescription = Nothing
        Me.cmdIncrementale.AccessibleName = Nothing
        resources.ApplyResources(Me.cmdIncrementale, "cmdIncrementale")
        Me.cmdIncrementale.BackgroundImage = Nothing
        Me.cmdIncrementale.Font = Nothing
        Me.cmdIncrementale.Name = "cmdIncrementale"
        Me.cmdIncrementale.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = Nothing
        Me.GroupBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackgroundImage = Nothing
        Me.GroupBox1.Controls.Add(Me.rbIncremental)
        Me.GroupBox1.Controls.Add(Me.cmdIncrementale)
        Me.GroupBox1.Controls.Add(Me.rbLoad)
        Me.GroupBox1.Controls.Add(Me.dtpkrFrom)
        Me.GroupBox1.Controls.Add(Me.dtpkrEop)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cmdLoadFile)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.dtgMeasuresM)
        Me.GroupBox1.Controls.Add(Me.dtgMeasuresD)
        Me.GroupBox1.Font = Nothing
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'rbIncremental
        '
        Me.rbIncremental.AccessibleDescription = Nothing
        Me.rbIncremental.AccessibleName = Nothing
        resources.ApplyResources(Me.rbIncremental, "rbIncremental")
        Me.rbIncremental.BackgroundImage = Nothing
        Me.rbIncremental.Font = Nothing
        Me.rbIncremental.Name = "rbIncremental"
        Me.rbIncremental.UseVisualStyleBackColor = True
        '
        'rbLoad
        '
        Me.rbLoad.AccessibleDescription = Nothing
        Me.rbLoad.AccessibleName = Nothing
        resources.ApplyResources(Me.rbLoad, "rbLoad")
        Me.rbLoad.BackgroundImage = Nothing
        Me.rbLoad.Checked = True
        Me.rbLoad.Font = Nothing
        Me.rbLoad.Name = "rbLoad"
        Me.rbLoad.TabStop = True
        Me.rbLoad.UseVisualStyleBackColor = True
        '
        'dtpkrFrom
        '
        Me.dtpkrFrom.AccessibleDescription = Nothing
        Me.dtpkrFrom.AccessibleName = Nothing
        resources.ApplyResources(Me.dtpkrFrom, "dtpkrFrom")
        Me.dtpkrFrom.BackgroundImage = Nothing
        Me.dtpkrFrom.CalendarFont = Nothing
        Me.dtpkrFrom.Font = Nothing
        Me.dtpkrFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpkrFrom.Name = "dtpkrFrom"
        Me.dtpkrFrom.Value = New Date(2011, 11, 18, 0, 0, 0, 0)
        '
        'dtpkrEop
        '
        Me.dtpkrEop.AccessibleDescription = Nothing
        Me.dtpkrEop.AccessibleName = Nothing
        resources.ApplyResources(Me.dtpkrEop, "dtpkrEop")
        Me.dtpkrEop.BackgroundImage = Nothing
        Me.dtpkrEop.CalendarFont = Nothing
        Me.dtpkrEop.Font = Nothing
        Me.dtpkrEop.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpkrEop.Name = "dtpkrEop"
        Me.dtpkrEop.Value = New Date(2010, 9, 15, 0, 0, 0, 0)
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Font = Nothing
        Me.Label6.Name = "Label6"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'dtgMeasuresM
        '
        Me.dtgMeasuresM.AccessibleDescription = Nothing
        Me.dtgMeasuresM.AccessibleName = Nothing
        Me.dtgMeasuresM.AllowUserToAddRows = False
        Me.dtgMeasuresM.AllowUserToResizeColumns = False
        Me.dtgMeasuresM.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dtgMeasuresM, "dtgMeasuresM")
        Me.dtgMeasuresM.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dtgMeasuresM.BackgroundImage = Nothing
        Me.dtgMeasuresM.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtgMeasuresM.Font = Nothing
        Me.dtgMeasuresM.Name = "dtgMeasuresM"
        Me.dtgMeasuresM.RowHeadersVisible = False
        '
        'dtgMeasuresD
        '
        Me.dtgMeasuresD.AccessibleDescription = Nothing
        Me.dtgMeasuresD.AccessibleName = Nothing
        Me.dtgMeasuresD.AllowUserToAddRows = False
        Me.dtgMeasuresD.AllowUserToResizeColumns = False
        Me.dtgMeasuresD.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dtgMeasuresD, "dtgMeasuresD")
        Me.dtgMeasuresD.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dtgMeasuresD.BackgroundImage = Nothing
        Me.dtgMeasuresD.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtgMeasuresD.Font = Nothing
        Me.dtgMeasuresD.Name = "dtgMeasuresD"
        Me.dtgMeasuresD.RowHeadersVisible = False
        '
        'frm100R_RemoveFailures
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.buttExecute)
        Me.Controls.Add(Me.grpAccessMode)
        Me.Controls.Add(Me.pcbFailurePresent)
        Me.Controls.Add(Me.lblShowStatus)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.pgbDownloadStatus)
        Me.Controls.Add(Me.lblDownloadStatus)
        Me.Controls.Add(Me.chkClearFailure)
        Me.Controls.Add(Me.grpDescription)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "frm100R_RemoveFailures"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.grpAccessMode.ResumeLayout(False)
        Me.grpAccessMode.PerformLayout()
        Me.panPassword.ResumeLayout(False)
        Me.panPassword.PerformLayout()
        Me.grpRadioWakeupDeviceInfo.ResumeLayout(False)
        Me.grpRadioWakeupDeviceInfo.PerformLayout()
        CType(Me.pcbFailurePresent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDescription.ResumeLayout(False)
        Me.grpDescription.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dtgMeasuresM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtgMeasuresD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents timerUpdateStatusBar As System.Windows.Forms.Timer
    Friend WithEvents imlTbcControl As System.Windows.Forms.ImageList
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents tmrWaitAssociation As System.Windows.Forms.Timer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboInterfaceList As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsbuttRefreshConnections As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbShowLog As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbuttConnectionConfigure As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents prbWaitAssociation As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblAssociationSecondsLeft As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ttssbConnectionStatus As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ttssbCOMMport As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ttssbPAN As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ttssbCH As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ttssbMYNodeID As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ttssbMode As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlslblTimestamp As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ttssbPhoneNumber As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents grpAccessMode As System.Windows.Forms.GroupBox
    Friend WithEvents panPassword As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtWORPassword As System.Windows.Forms.TextBox
    Friend WithEvents robUseAssociation As System.Windows.Forms.RadioButton
    Friend WithEvents robUseRadioWakeUp As System.Windows.Forms.RadioButton
    Friend WithEvents grpRadioWakeupDeviceInfo As System.Windows.Forms.GroupBox
    Friend WithEvents rdbWORuseSerial As System.Windows.Forms.RadioButton
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents rdbWORuseNodeID As System.Windows.Forms.RadioButton
    Friend WithEvents txtWORPanID As System.Windows.Forms.TextBox
    Friend WithEvents txtWORNodeID As System.Windows.Forms.TextBox
    Friend WithEvents txtWORCH As System.Windows.Forms.TextBox
    Friend WithEvents txtWORSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel As System.Windows.Forms.Label
    Friend WithEvents pcbFailurePresent As System.Windows.Forms.PictureBox
    Friend WithEvents lblShowStatus As System.Windows.Forms.LinkLabel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pgbDownloadStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents lblDownloadStatus As System.Windows.Forms.Label
    Friend WithEvents chkClearFailure As System.Windows.Forms.CheckBox
    Friend WithEvents grpDescription As System.Windows.Forms.GroupBox
    Friend WithEvents lblDeviceSerialNumber As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFirmwareVersion As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFTM_Model As System.Windows.Forms.Label
    Friend WithEvents cmdLoadFile As System.Windows.Forms.Button
    Friend WithEvents buttExecute As System.Windows.Forms.Button
    Friend WithEvents cmdIncrementale As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtgMeasuresM As System.Windows.Forms.DataGridView
    Friend WithEvents dtgMeasuresD As System.Windows.Forms.DataGridView
    Friend WithEvents rbIncremental As System.Windows.Forms.RadioButton
    Friend WithEvents rbLoad As System.Windows.Forms.RadioButton
    Friend WithEvents dtpkrFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpkrEop As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
