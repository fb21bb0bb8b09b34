<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGIUSTO_WalkByFloor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGIUSTO_WalkByFloor))
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.panSelectionBox = New System.Windows.Forms.GroupBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rdbSubSelectionWithAndWithoutFailure = New System.Windows.Forms.RadioButton()
        Me.rdbSubSelectionWithFailure = New System.Windows.Forms.RadioButton()
        Me.rdbSubSelectionWithoutFailure = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cboSubSelectionDeviceStatus = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdbSubSelectionAll = New System.Windows.Forms.RadioButton()
        Me.rdbSubSelectionRead = New System.Windows.Forms.RadioButton()
        Me.rdbSubSelectionMissing = New System.Windows.Forms.RadioButton()
        Me.panSelectFloors = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboSelectFloor = New System.Windows.Forms.ComboBox()
        Me.cboSelectStair = New System.Windows.Forms.ComboBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.rdbSelectFloorsAllFloors = New System.Windows.Forms.RadioButton()
        Me.rdbSelectFloorsOnlyThis = New System.Windows.Forms.RadioButton()
        Me.rdbSelectFloorsMoreTwo = New System.Windows.Forms.RadioButton()
        Me.rdbSelectFloorsMoreOne = New System.Windows.Forms.RadioButton()
        Me.panSelectSingleSN = New System.Windows.Forms.Panel()
        Me.buttSelectSerialNumberSearch = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSelectSingleSN = New System.Windows.Forms.TextBox()
        Me.rdbSelectAll = New System.Windows.Forms.RadioButton()
        Me.panSelectApartment = New System.Windows.Forms.Panel()
        Me.lsvSelectApartment = New System.Windows.Forms.ListBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboSelectApartmentFloor = New System.Windows.Forms.ComboBox()
        Me.cboSelectApartmentStair = New System.Windows.Forms.ComboBox()
        Me.rdbSelectApartment = New System.Windows.Forms.RadioButton()
        Me.rdbSelectSingleDevice = New System.Windows.Forms.RadioButton()
        Me.rdbSelectByFloor = New System.Windows.Forms.RadioButton()
        Me.panStartActions = New System.Windows.Forms.GroupBox()
        Me.panQueryDate = New System.Windows.Forms.Panel()
        Me.lblQueryDate = New System.Windows.Forms.Label()
        Me.dtpQueuedDate = New System.Windows.Forms.DateTimePicker()
        Me.lblToday = New System.Windows.Forms.Label()
        Me.lblCurrentDate = New System.Windows.Forms.Label()
        Me.buttStop = New System.Windows.Forms.Button()
        Me.lblWaitTime = New System.Windows.Forms.Label()
        Me.prbWaitDevicesTelemetries = New System.Windows.Forms.ProgressBar()
        Me.buttStart = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblBuilingInfo = New System.Windows.Forms.Label()
        Me.lblBuilingName = New System.Windows.Forms.Label()
        Me.dgwSelectedDevices = New System.Windows.Forms.DataGridView()
        Me.cmsGridActions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsbSelectDevices = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowStatusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdvancedReadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForzaParametrizzazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForzaGiàParametrizzatoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TentaRecuperoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowEOMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.panTitles = New System.Windows.Forms.Panel()
        Me.lblSelectedStatistic = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.tabControls = New System.Windows.Forms.TabControl()
        Me.tablBuildingView = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dgwBuilding = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.picSoftwareUsage = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblAllDeviceTitleExpected = New System.Windows.Forms.Label()
        Me.lblAllDeviceMissing = New System.Windows.Forms.Label()
        Me.lblAllDeviceRead = New System.Windows.Forms.Label()
        Me.lblAllDeviceExpected = New System.Windows.Forms.Label()
        Me.lblAllDeviceTitleMissing = New System.Windows.Forms.Label()
        Me.lblAllDeviceTitleRead = New System.Windows.Forms.Label()
        Me.lblAllDeviceTitleFailed = New System.Windows.Forms.Label()
        Me.lblAllDeviceFailed = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSoftwareUsage = New System.Windows.Forms.Label()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        Me.cmsLogActions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cboInterfaceList = New System.Windows.Forms.ToolStripComboBox()
        Me.tsbuttRefreshConnections = New System.Windows.Forms.ToolStripButton()
        Me.tsbuttConnectionConfigure = New System.Windows.Forms.ToolStripButton()
        Me.tsbShowLog = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbuttOpenFile = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbImportExcel = New System.Windows.Forms.ToolStripButton()
        Me.tlbuttOpenArchieve = New System.Windows.Forms.ToolStripButton()
        Me.tsbExportXML = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSyncToLastSession = New System.Windows.Forms.ToolStripButton()
        Me.tsbuttNewSession = New System.Windows.Forms.ToolStripButton()
        Me.tsbuttRefreshForm = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbLoadLastFile = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ttssbConnectionStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ttssbCOMMport = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ttssbPAN = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsbNID = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlslblTimestamp = New System.Windows.Forms.ToolStripStatusLabel()
        Me.timerUpdateStatusBar = New System.Windows.Forms.Timer(Me.components)
        Me.ImageListA = New System.Windows.Forms.ImageList(Me.components)
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.imageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrAcquistionTick = New System.Windows.Forms.Timer(Me.components)
        Me.imglistSoftwareUsage = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.panSelectionBox.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.panSelectFloors.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.panSelectSingleSN.SuspendLayout()
        Me.panSelectApartment.SuspendLayout()
        Me.panStartActions.SuspendLayout()
        Me.panQueryDate.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dgwSelectedDevices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsGridActions.SuspendLayout()
        Me.panTitles.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.tabControls.SuspendLayout()
        Me.tablBuildingView.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgwBuilding, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.picSoftwareUsage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.cmsLogActions.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer4
        '
        resources.ApplyResources(Me.SplitContainer4, "SplitContainer4")
        Me.SplitContainer4.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.BackColor = System.Drawing.Color.SteelBlue
        Me.SplitContainer4.Panel1.Controls.Add(Me.panSelectionBox)
        Me.SplitContainer4.Panel1.Controls.Add(Me.panStartActions)
        Me.SplitContainer4.Panel1.Controls.Add(Me.GroupBox3)
        Me.SplitContainer4.Panel1.ForeColor = System.Drawing.Color.White
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.dgwSelectedDevices)
        Me.SplitContainer4.Panel2.Controls.Add(Me.panTitles)
        '
        'panSelectionBox
        '
        Me.panSelectionBox.BackColor = System.Drawing.Color.Transparent
        Me.panSelectionBox.Controls.Add(Me.Panel3)
        Me.panSelectionBox.Controls.Add(Me.panSelectFloors)
        Me.panSelectionBox.Controls.Add(Me.panSelectSingleSN)
        Me.panSelectionBox.Controls.Add(Me.rdbSelectAll)
        Me.panSelectionBox.Controls.Add(Me.panSelectApartment)
        Me.panSelectionBox.Controls.Add(Me.rdbSelectApartment)
        Me.panSelectionBox.Controls.Add(Me.rdbSelectSingleDevice)
        Me.panSelectionBox.Controls.Add(Me.rdbSelectByFloor)
        resources.ApplyResources(Me.panSelectionBox, "panSelectionBox")
        Me.panSelectionBox.ForeColor = System.Drawing.Color.White
        Me.panSelectionBox.Name = "panSelectionBox"
        Me.panSelectionBox.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox5)
        Me.Panel3.Controls.Add(Me.GroupBox4)
        Me.Panel3.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rdbSubSelectionWithAndWithoutFailure)
        Me.GroupBox5.Controls.Add(Me.rdbSubSelectionWithFailure)
        Me.GroupBox5.Controls.Add(Me.rdbSubSelectionWithoutFailure)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'rdbSubSelectionWithAndWithoutFailure
        '
        resources.ApplyResources(Me.rdbSubSelectionWithAndWithoutFailure, "rdbSubSelectionWithAndWithoutFailure")
        Me.rdbSubSelectionWithAndWithoutFailure.Checked = True
        Me.rdbSubSelectionWithAndWithoutFailure.Name = "rdbSubSelectionWithAndWithoutFailure"
        Me.rdbSubSelectionWithAndWithoutFailure.TabStop = True
        Me.rdbSubSelectionWithAndWithoutFailure.UseVisualStyleBackColor = True
        '
        'rdbSubSelectionWithFailure
        '
        resources.ApplyResources(Me.rdbSubSelectionWithFailure, "rdbSubSelectionWithFailure")
        Me.rdbSubSelectionWithFailure.Name = "rdbSubSelectionWithFailure"
        Me.rdbSubSelectionWithFailure.UseVisualStyleBackColor = True
        '
        'rdbSubSelectionWithoutFailure
        '
        resources.ApplyResources(Me.rdbSubSelectionWithoutFailure, "rdbSubSelectionWithoutFailure")
        Me.rdbSubSelectionWithoutFailure.Name = "rdbSubSelectionWithoutFailure"
        Me.rdbSubSelectionWithoutFailure.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboSubSelectionDeviceStatus)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'cboSubSelectionDeviceStatus
        '
        Me.cboSubSelectionDeviceStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubSelectionDeviceStatus.FormattingEnabled = True
        resources.ApplyResources(Me.cboSubSelectionDeviceStatus, "cboSubSelectionDeviceStatus")
        Me.cboSubSelectionDeviceStatus.Name = "cboSubSelectionDeviceStatus"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdbSubSelectionAll)
        Me.GroupBox2.Controls.Add(Me.rdbSubSelectionRead)
        Me.GroupBox2.Controls.Add(Me.rdbSubSelectionMissing)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'rdbSubSelectionAll
        '
        resources.ApplyResources(Me.rdbSubSelectionAll, "rdbSubSelectionAll")
        Me.rdbSubSelectionAll.Checked = True
        Me.rdbSubSelectionAll.Name = "rdbSubSelectionAll"
        Me.rdbSubSelectionAll.TabStop = True
        Me.rdbSubSelectionAll.UseVisualStyleBackColor = True
        '
        'rdbSubSelectionRead
        '
        resources.ApplyResources(Me.rdbSubSelectionRead, "rdbSubSelectionRead")
        Me.rdbSubSelectionRead.Name = "rdbSubSelectionRead"
        Me.rdbSubSelectionRead.UseVisualStyleBackColor = True
        '
        'rdbSubSelectionMissing
        '
        resources.ApplyResources(Me.rdbSubSelectionMissing, "rdbSubSelectionMissing")
        Me.rdbSubSelectionMissing.Name = "rdbSubSelectionMissing"
        Me.rdbSubSelectionMissing.UseVisualStyleBackColor = True
        '
        'panSelectFloors
        '
        Me.panSelectFloors.Controls.Add(Me.Label11)
        Me.panSelectFloors.Controls.Add(Me.Label10)
        Me.panSelectFloors.Controls.Add(Me.cboSelectFloor)
        Me.panSelectFloors.Controls.Add(Me.cboSelectStair)
        Me.panSelectFloors.Controls.Add(Me.Panel4)
        resources.ApplyResources(Me.panSelectFloors, "panSelectFloors")
        Me.panSelectFloors.Name = "panSelectFloors"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'cboSelectFloor
        '
        Me.cboSelectFloor.FormattingEnabled = True
        resources.ApplyResources(Me.cboSelectFloor, "cboSelectFloor")
        Me.cboSelectFloor.Name = "cboSelectFloor"
        '
        'cboSelectStair
        '
        Me.cboSelectStair.FormattingEnabled = True
        resources.ApplyResources(Me.cboSelectStair, "cboSelectStair")
        Me.cboSelectStair.Name = "cboSelectStair"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.rdbSelectFloorsAllFloors)
        Me.Panel4.Controls.Add(Me.rdbSelectFloorsOnlyThis)
        Me.Panel4.Controls.Add(Me.rdbSelectFloorsMoreTwo)
        Me.Panel4.Controls.Add(Me.rdbSelectFloorsMoreOne)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'rdbSelectFloorsAllFloors
        '
        resources.ApplyResources(Me.rdbSelectFloorsAllFloors, "rdbSelectFloorsAllFloors")
        Me.rdbSelectFloorsAllFloors.Name = "rdbSelectFloorsAllFloors"
        Me.rdbSelectFloorsAllFloors.UseVisualStyleBackColor = True
        '
        'rdbSelectFloorsOnlyThis
        '
        resources.ApplyResources(Me.rdbSelectFloorsOnlyThis, "rdbSelectFloorsOnlyThis")
        Me.rdbSelectFloorsOnlyThis.Checked = True
        Me.rdbSelectFloorsOnlyThis.Name = "rdbSelectFloorsOnlyThis"
        Me.rdbSelectFloorsOnlyThis.TabStop = True
        Me.rdbSelectFloorsOnlyThis.UseVisualStyleBackColor = True
        '
        'rdbSelectFloorsMoreTwo
        '
        resources.ApplyResources(Me.rdbSelectFloorsMoreTwo, "rdbSelectFloorsMoreTwo")
        Me.rdbSelectFloorsMoreTwo.Name = "rdbSelectFloorsMoreTwo"
        Me.rdbSelectFloorsMoreTwo.UseVisualStyleBackColor = True
        '
        'rdbSelectFloorsMoreOne
        '
        resources.ApplyResources(Me.rdbSelectFloorsMoreOne, "rdbSelectFloorsMoreOne")
        Me.rdbSelectFloorsMoreOne.Name = "rdbSelectFloorsMoreOne"
        Me.rdbSelectFloorsMoreOne.UseVisualStyleBackColor = True
        '
        'panSelectSingleSN
        '
        Me.panSelectSingleSN.Controls.Add(Me.buttSelectSerialNumberSearch)
        Me.panSelectSingleSN.Controls.Add(Me.Label1)
        Me.panSelectSingleSN.Controls.Add(Me.txtSelectSingleSN)
        resources.ApplyResources(Me.panSelectSingleSN, "panSelectSingleSN")
        Me.panSelectSingleSN.Name = "panSelectSingleSN"
        '
        'buttSelectSerialNumberSearch
        '
        resources.ApplyResources(Me.buttSelectSerialNumberSearch, "buttSelectSerialNumberSearch")
        Me.buttSelectSerialNumberSearch.ForeColor = System.Drawing.Color.SteelBlue
        Me.buttSelectSerialNumberSearch.Name = "buttSelectSerialNumberSearch"
        Me.buttSelectSerialNumberSearch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtSelectSingleSN
        '
        resources.ApplyResources(Me.txtSelectSingleSN, "txtSelectSingleSN")
        Me.txtSelectSingleSN.Name = "txtSelectSingleSN"
        '
        'rdbSelectAll
        '
        resources.ApplyResources(Me.rdbSelectAll, "rdbSelectAll")
        Me.rdbSelectAll.Name = "rdbSelectAll"
        Me.rdbSelectAll.UseVisualStyleBackColor = True
        '
        'panSelectApartment
        '
        Me.panSelectApartment.Controls.Add(Me.lsvSelectApartment)
        Me.panSelectApartment.Controls.Add(Me.Label14)
        Me.panSelectApartment.Controls.Add(Me.Label15)
        Me.panSelectApartment.Controls.Add(Me.Label5)
        Me.panSelectApartment.Controls.Add(Me.cboSelectApartmentFloor)
        Me.panSelectApartment.Controls.Add(Me.cboSelectApartmentStair)
        resources.ApplyResources(Me.panSelectApartment, "panSelectApartment")
        Me.panSelectApartment.Name = "panSelectApartment"
        '
        'lsvSelectApartment
        '
        Me.lsvSelectApartment.FormattingEnabled = True
        resources.ApplyResources(Me.lsvSelectApartment, "lsvSelectApartment")
        Me.lsvSelectApartment.Name = "lsvSelectApartment"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'cboSelectApartmentFloor
        '
        Me.cboSelectApartmentFloor.FormattingEnabled = True
        resources.ApplyResources(Me.cboSelectApartmentFloor, "cboSelectApartmentFloor")
        Me.cboSelectApartmentFloor.Name = "cboSelectApartmentFloor"
        '
        'cboSelectApartmentStair
        '
        Me.cboSelectApartmentStair.FormattingEnabled = True
        resources.ApplyResources(Me.cboSelectApartmentStair, "cboSelectApartmentStair")
        Me.cboSelectApartmentStair.Name = "cboSelectApartmentStair"
        '
        'rdbSelectApartment
        '
        resources.ApplyResources(Me.rdbSelectApartment, "rdbSelectApartment")
        Me.rdbSelectApartment.Name = "rdbSelectApartment"
        Me.rdbSelectApartment.UseVisualStyleBackColor = True
        '
        'rdbSelectSingleDevice
        '
        resources.ApplyResources(Me.rdbSelectSingleDevice, "rdbSelectSingleDevice")
        Me.rdbSelectSingleDevice.Name = "rdbSelectSingleDevice"
        Me.rdbSelectSingleDevice.UseVisualStyleBackColor = True
        '
        'rdbSelectByFloor
        '
        resources.ApplyResources(Me.rdbSelectByFloor, "rdbSelectByFloor")
        Me.rdbSelectByFloor.Checked = True
        Me.rdbSelectByFloor.Name = "rdbSelectByFloor"
        Me.rdbSelectByFloor.TabStop = True
        Me.rdbSelectByFloor.UseVisualStyleBackColor = True
        '
        'panStartActions
        '
        Me.panStartActions.BackColor = System.Drawing.Color.Transparent
        Me.panStartActions.Controls.Add(Me.panQueryDate)
        Me.panStartActions.Controls.Add(Me.lblToday)
        Me.panStartActions.Controls.Add(Me.lblCurrentDate)
        Me.panStartActions.Controls.Add(Me.buttStop)
        Me.panStartActions.Controls.Add(Me.lblWaitTime)
        Me.panStartActions.Controls.Add(Me.prbWaitDevicesTelemetries)
        Me.panStartActions.Controls.Add(Me.buttStart)
        resources.ApplyResources(Me.panStartActions, "panStartActions")
        Me.panStartActions.ForeColor = System.Drawing.Color.White
        Me.panStartActions.Name = "panStartActions"
        Me.panStartActions.TabStop = False
        '
        'panQueryDate
        '
        Me.panQueryDate.Controls.Add(Me.lblQueryDate)
        Me.panQueryDate.Controls.Add(Me.dtpQueuedDate)
        resources.ApplyResources(Me.panQueryDate, "panQueryDate")
        Me.panQueryDate.Name = "panQueryDate"
        '
        'lblQueryDate
        '
        resources.ApplyResources(Me.lblQueryDate, "lblQueryDate")
        Me.lblQueryDate.Name = "lblQueryDate"
        '
        'dtpQueuedDate
        '
        resources.ApplyResources(Me.dtpQueuedDate, "dtpQueuedDate")
        Me.dtpQueuedDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpQueuedDate.Name = "dtpQueuedDate"
        Me.ToolTip1.SetToolTip(Me.dtpQueuedDate, resources.GetString("dtpQueuedDate.ToolTip"))
        '
        'lblToday
        '
        resources.ApplyResources(Me.lblToday, "lblToday")
        Me.lblToday.Name = "lblToday"
        '
        'lblCurrentDate
        '
        resources.ApplyResources(Me.lblCurrentDate, "lblCurrentDate")
        Me.lblCurrentDate.Name = "lblCurrentDate"
        '
        'buttStop
        '
        Me.buttStop.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.buttStop, "buttStop")
        Me.buttStop.Name = "buttStop"
        Me.buttStop.UseVisualStyleBackColor = True
        '
        'lblWaitTime
        '
        resources.ApplyResources(Me.lblWaitTime, "lblWaitTime")
        Me.lblWaitTime.ForeColor = System.Drawing.Color.White
        Me.lblWaitTime.Name = "lblWaitTime"
        '
        'prbWaitDevicesTelemetries
        '
        resources.ApplyResources(Me.prbWaitDevicesTelemetries, "prbWaitDevicesTelemetries")
        Me.prbWaitDevicesTelemetries.Name = "prbWaitDevicesTelemetries"
        Me.prbWaitDevicesTelemetries.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'buttStart
        '
        Me.buttStart.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.buttStart, "buttStart")
        Me.buttStart.Name = "buttStart"
        Me.buttStart.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.SteelBlue
        Me.GroupBox3.Controls.Add(Me.lblBuilingInfo)
        Me.GroupBox3.Controls.Add(Me.lblBuilingName)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'lblBuilingInfo
        '
        resources.ApplyResources(Me.lblBuilingInfo, "lblBuilingInfo")
        Me.lblBuilingInfo.Name = "lblBuilingInfo"
        '
        'lblBuilingName
        '
        resources.ApplyResources(Me.lblBuilingName, "lblBuilingName")
        Me.lblBuilingName.ForeColor = System.Drawing.Color.Azure
        Me.lblBuilingName.Name = "lblBuilingName"
        '
        'dgwSelectedDevices
        '
        Me.dgwSelectedDevices.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dgwSelectedDevices.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwSelectedDevices.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgwSelectedDevices.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwSelectedDevices.ContextMenuStrip = Me.cmsGridActions
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgwSelectedDevices.DefaultCellStyle = DataGridViewCellStyle8
        resources.ApplyResources(Me.dgwSelectedDevices, "dgwSelectedDevices")
        Me.dgwSelectedDevices.Name = "dgwSelectedDevices"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwSelectedDevices.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        '
        'cmsGridActions
        '
        Me.cmsGridActions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSelectDevices, Me.ShowStatusToolStripMenuItem, Me.AdvancedReadToolStripMenuItem, Me.ForzaParametrizzazioneToolStripMenuItem, Me.ForzaGiàParametrizzatoToolStripMenuItem, Me.TentaRecuperoToolStripMenuItem, Me.ShowEOMToolStripMenuItem})
        Me.cmsGridActions.Name = "cmsActions"
        resources.ApplyResources(Me.cmsGridActions, "cmsGridActions")
        '
        'tsbSelectDevices
        '
        resources.ApplyResources(Me.tsbSelectDevices, "tsbSelectDevices")
        Me.tsbSelectDevices.Name = "tsbSelectDevices"
        '
        'ShowStatusToolStripMenuItem
        '
        resources.ApplyResources(Me.ShowStatusToolStripMenuItem, "ShowStatusToolStripMenuItem")
        Me.ShowStatusToolStripMenuItem.Name = "ShowStatusToolStripMenuItem"
        '
        'AdvancedReadToolStripMenuItem
        '
        resources.ApplyResources(Me.AdvancedReadToolStripMenuItem, "AdvancedReadToolStripMenuItem")
        Me.AdvancedReadToolStripMenuItem.Name = "AdvancedReadToolStripMenuItem"
        '
        'ForzaParametrizzazioneToolStripMenuItem
        '
        Me.ForzaParametrizzazioneToolStripMenuItem.Name = "ForzaParametrizzazioneToolStripMenuItem"
        resources.ApplyResources(Me.ForzaParametrizzazioneToolStripMenuItem, "ForzaParametrizzazioneToolStripMenuItem")
        '
        'ForzaGiàParametrizzatoToolStripMenuItem
        '
        Me.ForzaGiàParametrizzatoToolStripMenuItem.Name = "ForzaGiàParametrizzatoToolStripMenuItem"
        resources.ApplyResources(Me.ForzaGiàParametrizzatoToolStripMenuItem, "ForzaGiàParametrizzatoToolStripMenuItem")
        '
        'TentaRecuperoToolStripMenuItem
        '
        Me.TentaRecuperoToolStripMenuItem.Name = "TentaRecuperoToolStripMenuItem"
        resources.ApplyResources(Me.TentaRecuperoToolStripMenuItem, "TentaRecuperoToolStripMenuItem")
        '
        'ShowEOMToolStripMenuItem
        '
        Me.ShowEOMToolStripMenuItem.Name = "ShowEOMToolStripMenuItem"
        resources.ApplyResources(Me.ShowEOMToolStripMenuItem, "ShowEOMToolStripMenuItem")
        '
        'panTitles
        '
        Me.panTitles.BackColor = System.Drawing.Color.SteelBlue
        Me.panTitles.Controls.Add(Me.lblSelectedStatistic)
        Me.panTitles.Controls.Add(Me.Label13)
        resources.ApplyResources(Me.panTitles, "panTitles")
        Me.panTitles.ForeColor = System.Drawing.Color.White
        Me.panTitles.Name = "panTitles"
        '
        'lblSelectedStatistic
        '
        resources.ApplyResources(Me.lblSelectedStatistic, "lblSelectedStatistic")
        Me.lblSelectedStatistic.ForeColor = System.Drawing.Color.Yellow
        Me.lblSelectedStatistic.Name = "lblSelectedStatistic"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.ForeColor = System.Drawing.Color.Azure
        Me.Label13.Name = "Label13"
        '
        'SplitContainer3
        '
        resources.ApplyResources(Me.SplitContainer3, "SplitContainer3")
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.tabControls)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        '
        'tabControls
        '
        Me.tabControls.Controls.Add(Me.tablBuildingView)
        resources.ApplyResources(Me.tabControls, "tabControls")
        Me.tabControls.Name = "tabControls"
        Me.tabControls.SelectedIndex = 0
        '
        'tablBuildingView
        '
        Me.tablBuildingView.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.tablBuildingView, "tablBuildingView")
        Me.tablBuildingView.Name = "tablBuildingView"
        Me.tablBuildingView.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgwBuilding)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.rtbLog)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        '
        'dgwBuilding
        '
        Me.dgwBuilding.AllowUserToAddRows = False
        Me.dgwBuilding.AllowUserToDeleteRows = False
        Me.dgwBuilding.AllowUserToResizeColumns = False
        Me.dgwBuilding.AllowUserToResizeRows = False
        Me.dgwBuilding.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.dgwBuilding.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwBuilding.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.dgwBuilding.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgwBuilding.DefaultCellStyle = DataGridViewCellStyle11
        resources.ApplyResources(Me.dgwBuilding, "dgwBuilding")
        Me.dgwBuilding.Name = "dgwBuilding"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwBuilding.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.dgwBuilding.Tag = ""
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel1.Controls.Add(Me.picSoftwareUsage)
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.lblTitle)
        Me.Panel1.Controls.Add(Me.lblSoftwareUsage)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.ForeColor = System.Drawing.Color.White
        Me.Panel1.Name = "Panel1"
        '
        'picSoftwareUsage
        '
        resources.ApplyResources(Me.picSoftwareUsage, "picSoftwareUsage")
        Me.picSoftwareUsage.Name = "picSoftwareUsage"
        Me.picSoftwareUsage.TabStop = False
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.lblAllDeviceTitleExpected, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAllDeviceMissing, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAllDeviceRead, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAllDeviceExpected, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAllDeviceTitleMissing, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAllDeviceTitleRead, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAllDeviceTitleFailed, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAllDeviceFailed, 3, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'lblAllDeviceTitleExpected
        '
        resources.ApplyResources(Me.lblAllDeviceTitleExpected, "lblAllDeviceTitleExpected")
        Me.lblAllDeviceTitleExpected.ForeColor = System.Drawing.Color.Azure
        Me.lblAllDeviceTitleExpected.Name = "lblAllDeviceTitleExpected"
        '
        'lblAllDeviceMissing
        '
        resources.ApplyResources(Me.lblAllDeviceMissing, "lblAllDeviceMissing")
        Me.lblAllDeviceMissing.ForeColor = System.Drawing.Color.Azure
        Me.lblAllDeviceMissing.Name = "lblAllDeviceMissing"
        '
        'lblAllDeviceRead
        '
        resources.ApplyResources(Me.lblAllDeviceRead, "lblAllDeviceRead")
        Me.lblAllDeviceRead.ForeColor = System.Drawing.Color.Azure
        Me.lblAllDeviceRead.Name = "lblAllDeviceRead"
        '
        'lblAllDeviceExpected
        '
        resources.ApplyResources(Me.lblAllDeviceExpected, "lblAllDeviceExpected")
        Me.lblAllDeviceExpected.ForeColor = System.Drawing.Color.Azure
        Me.lblAllDeviceExpected.Name = "lblAllDeviceExpected"
        '
        'lblAllDeviceTitleMissing
        '
        resources.ApplyResources(Me.lblAllDeviceTitleMissing, "lblAllDeviceTitleMissing")
        Me.lblAllDeviceTitleMissing.ForeColor = System.Drawing.Color.Azure
        Me.lblAllDeviceTitleMissing.Name = "lblAllDeviceTitleMissing"
        '
        'lblAllDeviceTitleRead
        '
        resources.ApplyResources(Me.lblAllDeviceTitleRead, "lblAllDeviceTitleRead")
        Me.lblAllDeviceTitleRead.ForeColor = System.Drawing.Color.Azure
        Me.lblAllDeviceTitleRead.Name = "lblAllDeviceTitleRead"
        '
        'lblAllDeviceTitleFailed
        '
        resources.ApplyResources(Me.lblAllDeviceTitleFailed, "lblAllDeviceTitleFailed")
        Me.lblAllDeviceTitleFailed.ForeColor = System.Drawing.Color.Azure
        Me.lblAllDeviceTitleFailed.Name = "lblAllDeviceTitleFailed"
        '
        'lblAllDeviceFailed
        '
        resources.ApplyResources(Me.lblAllDeviceFailed, "lblAllDeviceFailed")
        Me.lblAllDeviceFailed.ForeColor = System.Drawing.Color.Azure
        Me.lblAllDeviceFailed.Name = "lblAllDeviceFailed"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.Color.Azure
        Me.Label7.Name = "Label7"
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.ForeColor = System.Drawing.Color.Azure
        Me.lblTitle.Name = "lblTitle"
        '
        'lblSoftwareUsage
        '
        Me.lblSoftwareUsage.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblSoftwareUsage, "lblSoftwareUsage")
        Me.lblSoftwareUsage.ForeColor = System.Drawing.Color.Yellow
        Me.lblSoftwareUsage.Name = "lblSoftwareUsage"
        '
        'rtbLog
        '
        Me.rtbLog.ContextMenuStrip = Me.cmsLogActions
        resources.ApplyResources(Me.rtbLog, "rtbLog")
        Me.rtbLog.Name = "rtbLog"
        '
        'cmsLogActions
        '
        Me.cmsLogActions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3})
        Me.cmsLogActions.Name = "cmsActions"
        resources.ApplyResources(Me.cmsLogActions, "cmsLogActions")
        '
        'ToolStripMenuItem2
        '
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        'ToolStripMenuItem3
        '
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel2.Controls.Add(Me.Label17)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.ForeColor = System.Drawing.Color.Azure
        Me.Label17.Name = "Label17"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cboInterfaceList, Me.tsbuttRefreshConnections, Me.tsbuttConnectionConfigure, Me.tsbShowLog, Me.ToolStripSeparator4, Me.tsbuttOpenFile, Me.tsbSave, Me.tsbImportExcel, Me.tlbuttOpenArchieve, Me.tsbExportXML, Me.ToolStripSeparator5, Me.tsbSyncToLastSession, Me.tsbuttNewSession, Me.tsbuttRefreshForm, Me.ToolStripSeparator3, Me.tsbLoadLastFile})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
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
        Me.cboInterfaceList.Name = "cboInterfaceList"
        resources.ApplyResources(Me.cboInterfaceList, "cboInterfaceList")
        '
        'tsbuttRefreshConnections
        '
        Me.tsbuttRefreshConnections.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbuttRefreshConnections, "tsbuttRefreshConnections")
        Me.tsbuttRefreshConnections.Name = "tsbuttRefreshConnections"
        '
        'tsbuttConnectionConfigure
        '
        resources.ApplyResources(Me.tsbuttConnectionConfigure, "tsbuttConnectionConfigure")
        Me.tsbuttConnectionConfigure.Name = "tsbuttConnectionConfigure"
        '
        'tsbShowLog
        '
        resources.ApplyResources(Me.tsbShowLog, "tsbShowLog")
        Me.tsbShowLog.Name = "tsbShowLog"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'tsbuttOpenFile
        '
        resources.ApplyResources(Me.tsbuttOpenFile, "tsbuttOpenFile")
        Me.tsbuttOpenFile.Name = "tsbuttOpenFile"
        '
        'tsbSave
        '
        resources.ApplyResources(Me.tsbSave, "tsbSave")
        Me.tsbSave.Name = "tsbSave"
        '
        'tsbImportExcel
        '
        resources.ApplyResources(Me.tsbImportExcel, "tsbImportExcel")
        Me.tsbImportExcel.Name = "tsbImportExcel"
        '
        'tlbuttOpenArchieve
        '
        resources.ApplyResources(Me.tlbuttOpenArchieve, "tlbuttOpenArchieve")
        Me.tlbuttOpenArchieve.Name = "tlbuttOpenArchieve"
        '
        'tsbExportXML
        '
        resources.ApplyResources(Me.tsbExportXML, "tsbExportXML")
        Me.tsbExportXML.Name = "tsbExportXML"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'tsbSyncToLastSession
        '
        resources.ApplyResources(Me.tsbSyncToLastSession, "tsbSyncToLastSession")
        Me.tsbSyncToLastSession.Name = "tsbSyncToLastSession"
        '
        'tsbuttNewSession
        '
        resources.ApplyResources(Me.tsbuttNewSession, "tsbuttNewSession")
        Me.tsbuttNewSession.Name = "tsbuttNewSession"
        '
        'tsbuttRefreshForm
        '
        resources.ApplyResources(Me.tsbuttRefreshForm, "tsbuttRefreshForm")
        Me.tsbuttRefreshForm.Name = "tsbuttRefreshForm"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'tsbLoadLastFile
        '
        resources.ApplyResources(Me.tsbLoadLastFile, "tsbLoadLastFile")
        Me.tsbLoadLastFile.Name = "tsbLoadLastFile"
        '
        'StatusStrip
        '
        Me.StatusStrip.BackColor = System.Drawing.SystemColors.Control
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ttssbConnectionStatus, Me.ttssbCOMMport, Me.ttssbPAN, Me.tsbNID, Me.tlslblTimestamp})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'ttssbConnectionStatus
        '
        Me.ttssbConnectionStatus.BackColor = System.Drawing.SystemColors.Control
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
        'tsbNID
        '
        Me.tsbNID.Name = "tsbNID"
        resources.ApplyResources(Me.tsbNID, "tsbNID")
        '
        'tlslblTimestamp
        '
        Me.tlslblTimestamp.Name = "tlslblTimestamp"
        resources.ApplyResources(Me.tlslblTimestamp, "tlslblTimestamp")
        '
        'ImageListA
        '
        Me.ImageListA.ImageStream = CType(resources.GetObject("ImageListA.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListA.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListA.Images.SetKeyName(0, "OpenFldr.ico")
        Me.ImageListA.Images.SetKeyName(1, "folderopen.ico")
        '
        'imageList1
        '
        Me.imageList1.ImageStream = CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList1.Images.SetKeyName(0, "compass")
        Me.imageList1.Images.SetKeyName(1, "down")
        Me.imageList1.Images.SetKeyName(2, "user")
        Me.imageList1.Images.SetKeyName(3, "find")
        Me.imageList1.Images.SetKeyName(4, "folder")
        Me.imageList1.Images.SetKeyName(5, "movie")
        Me.imageList1.Images.SetKeyName(6, "music")
        Me.imageList1.Images.SetKeyName(7, "no")
        Me.imageList1.Images.SetKeyName(8, "readonly")
        Me.imageList1.Images.SetKeyName(9, "public")
        Me.imageList1.Images.SetKeyName(10, "recycle")
        Me.imageList1.Images.SetKeyName(11, "spanner")
        Me.imageList1.Images.SetKeyName(12, "star")
        Me.imageList1.Images.SetKeyName(13, "tick")
        Me.imageList1.Images.SetKeyName(14, "archive")
        Me.imageList1.Images.SetKeyName(15, "system")
        Me.imageList1.Images.SetKeyName(16, "hidden")
        Me.imageList1.Images.SetKeyName(17, "temporary")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'imageList2
        '
        Me.imageList2.ImageStream = CType(resources.GetObject("imageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList2.Images.SetKeyName(0, "user")
        Me.imageList2.Images.SetKeyName(1, "compass")
        Me.imageList2.Images.SetKeyName(2, "down")
        Me.imageList2.Images.SetKeyName(3, "find")
        Me.imageList2.Images.SetKeyName(4, "folder")
        Me.imageList2.Images.SetKeyName(5, "movie")
        Me.imageList2.Images.SetKeyName(6, "music")
        Me.imageList2.Images.SetKeyName(7, "no")
        Me.imageList2.Images.SetKeyName(8, "readonly")
        Me.imageList2.Images.SetKeyName(9, "public")
        Me.imageList2.Images.SetKeyName(10, "recycle")
        Me.imageList2.Images.SetKeyName(11, "spanner")
        Me.imageList2.Images.SetKeyName(12, "star")
        Me.imageList2.Images.SetKeyName(13, "tick")
        Me.imageList2.Images.SetKeyName(14, "archive")
        Me.imageList2.Images.SetKeyName(15, "system")
        Me.imageList2.Images.SetKeyName(16, "hidden")
        Me.imageList2.Images.SetKeyName(17, "temporary")
        '
        'tmrAcquistionTick
        '
        Me.tmrAcquistionTick.Interval = 400
        '
        'imglistSoftwareUsage
        '
        Me.imglistSoftwareUsage.ImageStream = CType(resources.GetObject("imglistSoftwareUsage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglistSoftwareUsage.TransparentColor = System.Drawing.Color.Transparent
        Me.imglistSoftwareUsage.Images.SetKeyName(0, "BUILDING_FULL_COMMISSING")
        Me.imglistSoftwareUsage.Images.SetKeyName(1, "BUILIDNG_ENABLE_PROTECTION")
        Me.imglistSoftwareUsage.Images.SetKeyName(2, "BUILDING_CHECK_MANUMISSION")
        Me.imglistSoftwareUsage.Images.SetKeyName(3, "BUILDING_READ")
        Me.imglistSoftwareUsage.Images.SetKeyName(4, "transparent_16x16.ico")
        '
        'frmGIUSTO_WalkByFloor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer3)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmGIUSTO_WalkByFloor"
        Me.ShowInTaskbar = False
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.panSelectionBox.ResumeLayout(False)
        Me.panSelectionBox.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.panSelectFloors.ResumeLayout(False)
        Me.panSelectFloors.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.panSelectSingleSN.ResumeLayout(False)
        Me.panSelectSingleSN.PerformLayout()
        Me.panSelectApartment.ResumeLayout(False)
        Me.panSelectApartment.PerformLayout()
        Me.panStartActions.ResumeLayout(False)
        Me.panStartActions.PerformLayout()
        Me.panQueryDate.ResumeLayout(False)
        Me.panQueryDate.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.dgwSelectedDevices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsGridActions.ResumeLayout(False)
        Me.panTitles.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.tabControls.ResumeLayout(False)
        Me.tablBuildingView.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgwBuilding, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picSoftwareUsage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.cmsLogActions.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboInterfaceList As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsbuttRefreshConnections As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbuttConnectionConfigure As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbShowLog As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbImportExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlbuttOpenArchieve As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbuttNewSession As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents buttStop As System.Windows.Forms.Button
    Friend WithEvents buttStart As System.Windows.Forms.Button
    Friend WithEvents lblWaitTime As System.Windows.Forms.Label
    Friend WithEvents prbWaitDevicesTelemetries As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ttssbConnectionStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ttssbCOMMport As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ttssbPAN As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tlslblTimestamp As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents timerUpdateStatusBar As System.Windows.Forms.Timer
    Friend WithEvents lblAllDeviceFailed As System.Windows.Forms.Label
    Friend WithEvents lblAllDeviceRead As System.Windows.Forms.Label
    Friend WithEvents lblAllDeviceExpected As System.Windows.Forms.Label
    Friend WithEvents tsbuttOpenFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblQueryDate As System.Windows.Forms.Label
    Friend WithEvents dtpQueuedDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblAllDeviceMissing As System.Windows.Forms.Label
    Friend WithEvents ImageListA As System.Windows.Forms.ImageList
    Private WithEvents imageList2 As System.Windows.Forms.ImageList
    Private WithEvents imageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tabControls As System.Windows.Forms.TabControl
    Friend WithEvents tablBuildingView As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgwSelectedDevices As System.Windows.Forms.DataGridView
    Friend WithEvents panTitles As System.Windows.Forms.Panel
    Friend WithEvents panSelectionBox As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSelectByFloor As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSelectFloorsMoreTwo As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSelectFloorsMoreOne As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSelectApartment As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboSelectFloor As System.Windows.Forms.ComboBox
    Friend WithEvents cboSelectStair As System.Windows.Forms.ComboBox
    Friend WithEvents rdbSelectAll As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSelectSingleDevice As System.Windows.Forms.RadioButton
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblSelectedStatistic As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgwBuilding As System.Windows.Forms.DataGridView
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents rdbSelectFloorsOnlyThis As System.Windows.Forms.RadioButton
    Friend WithEvents panSelectFloors As System.Windows.Forms.Panel
    Friend WithEvents lblBuilingName As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cboSelectApartmentFloor As System.Windows.Forms.ComboBox
    Friend WithEvents cboSelectApartmentStair As System.Windows.Forms.ComboBox
    Friend WithEvents panSelectApartment As System.Windows.Forms.Panel
    Friend WithEvents tmrAcquistionTick As System.Windows.Forms.Timer
    Friend WithEvents tsbuttRefreshForm As System.Windows.Forms.ToolStripButton
    Friend WithEvents rtbLog As System.Windows.Forms.RichTextBox
    Friend WithEvents lblBuilingInfo As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents panSelectSingleSN As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSelectSingleSN As System.Windows.Forms.TextBox
    Friend WithEvents cmsGridActions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowStatusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbSelectDevices As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvancedReadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowEOMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents buttSelectSerialNumberSearch As System.Windows.Forms.Button
    Friend WithEvents lblAllDeviceTitleFailed As System.Windows.Forms.Label
    Friend WithEvents lblAllDeviceTitleRead As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblAllDeviceTitleExpected As System.Windows.Forms.Label
    Friend WithEvents lblAllDeviceTitleMissing As System.Windows.Forms.Label
    Friend WithEvents cmsLogActions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lsvSelectApartment As System.Windows.Forms.ListBox
    Friend WithEvents imglistSoftwareUsage As System.Windows.Forms.ImageList
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents picSoftwareUsage As System.Windows.Forms.PictureBox
    Friend WithEvents panStartActions As System.Windows.Forms.GroupBox
    Friend WithEvents ForzaParametrizzazioneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForzaGiàParametrizzatoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCurrentDate As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tsbLoadLastFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblSoftwareUsage As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboSubSelectionDeviceStatus As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSubSelectionAll As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSubSelectionRead As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSubSelectionMissing As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSubSelectionWithAndWithoutFailure As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSubSelectionWithFailure As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSubSelectionWithoutFailure As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSelectFloorsAllFloors As System.Windows.Forms.RadioButton
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TentaRecuperoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbExportXML As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSyncToLastSession As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbNID As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblToday As System.Windows.Forms.Label
    Friend WithEvents panQueryDate As System.Windows.Forms.Panel

End Class
