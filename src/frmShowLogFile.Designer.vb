<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowLogFile
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmShowLogFile))
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.rtbReportLog = New System.Windows.Forms.RichTextBox
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.lblDataLettura = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lbl = New System.Windows.Forms.Label
        Me.lblFilename = New System.Windows.Forms.Label
        Me.lblDeviceXbee64BitAddr = New System.Windows.Forms.Label
        Me.lblDeviceSerialNumber = New System.Windows.Forms.Label
        Me.lblDeviceBoardVersion = New System.Windows.Forms.Label
        Me.lblDeviceFirmwareCode = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblDeviceFirmwareVersion = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblDeviceFTM_Model = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox12.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.AccessibleDescription = Nothing
        Me.OK_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.BackgroundImage = Nothing
        Me.OK_Button.Font = Nothing
        Me.OK_Button.Name = "OK_Button"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AccessibleDescription = Nothing
        Me.Cancel_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.BackgroundImage = Nothing
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Font = Nothing
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'rtbReportLog
        '
        Me.rtbReportLog.AccessibleDescription = Nothing
        Me.rtbReportLog.AccessibleName = Nothing
        resources.ApplyResources(Me.rtbReportLog, "rtbReportLog")
        Me.rtbReportLog.BackgroundImage = Nothing
        Me.rtbReportLog.Font = Nothing
        Me.rtbReportLog.Name = "rtbReportLog"
        '
        'GroupBox12
        '
        Me.GroupBox12.AccessibleDescription = Nothing
        Me.GroupBox12.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox12, "GroupBox12")
        Me.GroupBox12.BackColor = System.Drawing.SystemColors.MenuBar
        Me.GroupBox12.BackgroundImage = Nothing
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
        Me.GroupBox12.Font = Nothing
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabStop = False
        '
        'lblDataLettura
        '
        Me.lblDataLettura.AccessibleDescription = Nothing
        Me.lblDataLettura.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDataLettura, "lblDataLettura")
        Me.lblDataLettura.Font = Nothing
        Me.lblDataLettura.Name = "lblDataLettura"
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Font = Nothing
        Me.Label6.Name = "Label6"
        '
        'lbl
        '
        Me.lbl.AccessibleDescription = Nothing
        Me.lbl.AccessibleName = Nothing
        resources.ApplyResources(Me.lbl, "lbl")
        Me.lbl.Font = Nothing
        Me.lbl.Name = "lbl"
        '
        'lblFilename
        '
        Me.lblFilename.AccessibleDescription = Nothing
        Me.lblFilename.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFilename, "lblFilename")
        Me.lblFilename.Font = Nothing
        Me.lblFilename.Name = "lblFilename"
        '
        'lblDeviceXbee64BitAddr
        '
        Me.lblDeviceXbee64BitAddr.AccessibleDescription = Nothing
        Me.lblDeviceXbee64BitAddr.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDeviceXbee64BitAddr, "lblDeviceXbee64BitAddr")
        Me.lblDeviceXbee64BitAddr.Font = Nothing
        Me.lblDeviceXbee64BitAddr.Name = "lblDeviceXbee64BitAddr"
        '
        'lblDeviceSerialNumber
        '
        Me.lblDeviceSerialNumber.AccessibleDescription = Nothing
        Me.lblDeviceSerialNumber.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDeviceSerialNumber, "lblDeviceSerialNumber")
        Me.lblDeviceSerialNumber.Font = Nothing
        Me.lblDeviceSerialNumber.Name = "lblDeviceSerialNumber"
        '
        'lblDeviceBoardVersion
        '
        Me.lblDeviceBoardVersion.AccessibleDescription = Nothing
        Me.lblDeviceBoardVersion.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDeviceBoardVersion, "lblDeviceBoardVersion")
        Me.lblDeviceBoardVersion.Font = Nothing
        Me.lblDeviceBoardVersion.Name = "lblDeviceBoardVersion"
        '
        'lblDeviceFirmwareCode
        '
        Me.lblDeviceFirmwareCode.AccessibleDescription = Nothing
        Me.lblDeviceFirmwareCode.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDeviceFirmwareCode, "lblDeviceFirmwareCode")
        Me.lblDeviceFirmwareCode.Font = Nothing
        Me.lblDeviceFirmwareCode.Name = "lblDeviceFirmwareCode"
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
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'Label17
        '
        Me.Label17.AccessibleDescription = Nothing
        Me.Label17.AccessibleName = Nothing
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Font = Nothing
        Me.Label17.Name = "Label17"
        '
        'Label20
        '
        Me.Label20.AccessibleDescription = Nothing
        Me.Label20.AccessibleName = Nothing
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Font = Nothing
        Me.Label20.Name = "Label20"
        '
        'Label16
        '
        Me.Label16.AccessibleDescription = Nothing
        Me.Label16.AccessibleName = Nothing
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Font = Nothing
        Me.Label16.Name = "Label16"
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
        'Label7
        '
        Me.Label7.AccessibleDescription = Nothing
        Me.Label7.AccessibleName = Nothing
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Name = "Label7"
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.Controls.Add(Me.Cancel_Button)
        Me.Panel1.Controls.Add(Me.OK_Button)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'frmShowLogFile
        '
        Me.AcceptButton = Me.OK_Button
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.rtbReportLog)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox12)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmShowLogFile"
        Me.ShowInTaskbar = False
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents rtbReportLog As System.Windows.Forms.RichTextBox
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
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblDataLettura As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region
End Class
