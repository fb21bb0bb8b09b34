<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJUST868_showConfig
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJUST868_showConfig))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.splStatus = New System.Windows.Forms.SplitContainer()
        Me.buttSaveTableToFile = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox30 = New System.Windows.Forms.GroupBox()
        Me.rdbShowDec = New System.Windows.Forms.RadioButton()
        Me.rdbShowHex = New System.Windows.Forms.RadioButton()
        Me.dgwRTUConfigurations = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.lblDataLettura = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbl = New System.Windows.Forms.Label()
        Me.lblFilename = New System.Windows.Forms.Label()
        Me.lblDeviceXbee64BitAddr = New System.Windows.Forms.Label()
        Me.lblDeviceSerialNumber = New System.Windows.Forms.Label()
        Me.lblDeviceBoardVersion = New System.Windows.Forms.Label()
        Me.lblDeviceFirmwareCode = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDeviceFirmwareVersion = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblDeviceFTM_Model = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.splStatus.Panel1.SuspendLayout()
        Me.splStatus.Panel2.SuspendLayout()
        Me.splStatus.SuspendLayout()
        Me.GroupBox30.SuspendLayout()
        CType(Me.dgwRTUConfigurations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox12.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'splStatus
        '
        resources.ApplyResources(Me.splStatus, "splStatus")
        Me.splStatus.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splStatus.Name = "splStatus"
        '
        'splStatus.Panel1
        '
        resources.ApplyResources(Me.splStatus.Panel1, "splStatus.Panel1")
        Me.splStatus.Panel1.Controls.Add(Me.buttSaveTableToFile)
        Me.splStatus.Panel1.Controls.Add(Me.Label7)
        Me.splStatus.Panel1.Controls.Add(Me.GroupBox30)
        '
        'splStatus.Panel2
        '
        resources.ApplyResources(Me.splStatus.Panel2, "splStatus.Panel2")
        Me.splStatus.Panel2.Controls.Add(Me.dgwRTUConfigurations)
        Me.splStatus.Panel2.Controls.Add(Me.Label2)
        '
        'buttSaveTableToFile
        '
        resources.ApplyResources(Me.buttSaveTableToFile, "buttSaveTableToFile")
        Me.buttSaveTableToFile.Name = "buttSaveTableToFile"
        Me.buttSaveTableToFile.UseVisualStyleBackColor = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Name = "Label7"
        '
        'GroupBox30
        '
        resources.ApplyResources(Me.GroupBox30, "GroupBox30")
        Me.GroupBox30.Controls.Add(Me.rdbShowDec)
        Me.GroupBox30.Controls.Add(Me.rdbShowHex)
        Me.GroupBox30.Name = "GroupBox30"
        Me.GroupBox30.TabStop = False
        '
        'rdbShowDec
        '
        resources.ApplyResources(Me.rdbShowDec, "rdbShowDec")
        Me.rdbShowDec.Name = "rdbShowDec"
        Me.rdbShowDec.UseVisualStyleBackColor = True
        '
        'rdbShowHex
        '
        resources.ApplyResources(Me.rdbShowHex, "rdbShowHex")
        Me.rdbShowHex.Checked = True
        Me.rdbShowHex.Name = "rdbShowHex"
        Me.rdbShowHex.TabStop = True
        Me.rdbShowHex.UseVisualStyleBackColor = True
        '
        'dgwRTUConfigurations
        '
        resources.ApplyResources(Me.dgwRTUConfigurations, "dgwRTUConfigurations")
        Me.dgwRTUConfigurations.AllowUserToAddRows = False
        Me.dgwRTUConfigurations.AllowUserToDeleteRows = False
        Me.dgwRTUConfigurations.AllowUserToResizeColumns = False
        Me.dgwRTUConfigurations.AllowUserToResizeRows = False
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightCyan
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.dgwRTUConfigurations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgwRTUConfigurations.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
        Me.dgwRTUConfigurations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwRTUConfigurations.Name = "dgwRTUConfigurations"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Name = "Label2"
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'GroupBox12
        '
        resources.ApplyResources(Me.GroupBox12, "GroupBox12")
        Me.GroupBox12.BackColor = System.Drawing.SystemColors.MenuBar
        Me.GroupBox12.Controls.Add(Me.lblDataLettura)
        Me.GroupBox12.Controls.Add(Me.Label6)
        Me.GroupBox12.Controls.Add(Me.lbl)
        Me.GroupBox12.Controls.Add(Me.lblFilename)
        Me.GroupBox12.Controls.Add(Me.lblDeviceXbee64BitAddr)
        Me.GroupBox12.Controls.Add(Me.lblDeviceSerialNumber)
        Me.GroupBox12.Controls.Add(Me.lblDeviceBoardVersion)
        Me.GroupBox12.Controls.Add(Me.lblDeviceFirmwareCode)
        Me.GroupBox12.Controls.Add(Me.Label3)
        Me.GroupBox12.Controls.Add(Me.lblDeviceFirmwareVersion)
        Me.GroupBox12.Controls.Add(Me.Label1)
        Me.GroupBox12.Controls.Add(Me.Label17)
        Me.GroupBox12.Controls.Add(Me.Label20)
        Me.GroupBox12.Controls.Add(Me.Label16)
        Me.GroupBox12.Controls.Add(Me.Label18)
        Me.GroupBox12.Controls.Add(Me.lblDeviceFTM_Model)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabStop = False
        '
        'lblDataLettura
        '
        resources.ApplyResources(Me.lblDataLettura, "lblDataLettura")
        Me.lblDataLettura.Name = "lblDataLettura"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'lbl
        '
        resources.ApplyResources(Me.lbl, "lbl")
        Me.lbl.Name = "lbl"
        '
        'lblFilename
        '
        resources.ApplyResources(Me.lblFilename, "lblFilename")
        Me.lblFilename.Name = "lblFilename"
        '
        'lblDeviceXbee64BitAddr
        '
        resources.ApplyResources(Me.lblDeviceXbee64BitAddr, "lblDeviceXbee64BitAddr")
        Me.lblDeviceXbee64BitAddr.Name = "lblDeviceXbee64BitAddr"
        '
        'lblDeviceSerialNumber
        '
        resources.ApplyResources(Me.lblDeviceSerialNumber, "lblDeviceSerialNumber")
        Me.lblDeviceSerialNumber.Name = "lblDeviceSerialNumber"
        '
        'lblDeviceBoardVersion
        '
        resources.ApplyResources(Me.lblDeviceBoardVersion, "lblDeviceBoardVersion")
        Me.lblDeviceBoardVersion.Name = "lblDeviceBoardVersion"
        '
        'lblDeviceFirmwareCode
        '
        resources.ApplyResources(Me.lblDeviceFirmwareCode, "lblDeviceFirmwareCode")
        Me.lblDeviceFirmwareCode.Name = "lblDeviceFirmwareCode"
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
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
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
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.Cancel_Button)
        Me.Panel1.Controls.Add(Me.OK_Button)
        Me.Panel1.Name = "Panel1"
        '
        'SaveFileDialog1
        '
        resources.ApplyResources(Me.SaveFileDialog1, "SaveFileDialog1")
        '
        'frmJUST868_showConfig
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.splStatus)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmJUST868_showConfig"
        Me.ShowInTaskbar = False
        Me.splStatus.Panel1.ResumeLayout(False)
        Me.splStatus.Panel2.ResumeLayout(False)
        Me.splStatus.ResumeLayout(False)
        Me.GroupBox30.ResumeLayout(False)
        Me.GroupBox30.PerformLayout()
        CType(Me.dgwRTUConfigurations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDeviceXbee64BitAddr As System.Windows.Forms.Label
    Friend WithEvents lblDeviceSerialNumber As System.Windows.Forms.Label
    Friend WithEvents lblDeviceBoardVersion As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFirmwareCode As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFirmwareVersion As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFTM_Model As System.Windows.Forms.Label
    Friend WithEvents splStatus As System.Windows.Forms.SplitContainer
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblDataLettura As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents buttSaveTableToFile As System.Windows.Forms.Button
    Friend WithEvents GroupBox30 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbShowDec As System.Windows.Forms.RadioButton
    Friend WithEvents rdbShowHex As System.Windows.Forms.RadioButton
    Friend WithEvents dgwRTUConfigurations As System.Windows.Forms.DataGridView
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

End Class
