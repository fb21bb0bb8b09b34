<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJUST868_showStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJUST868_showStatus))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.splStatus = New System.Windows.Forms.SplitContainer
        Me.rtbReportStatus = New System.Windows.Forms.RichTextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.splitFailure = New System.Windows.Forms.SplitContainer
        Me.dgwUserFailures = New System.Windows.Forms.DataGridView
        Me.lblUserFailure = New System.Windows.Forms.Label
        Me.dgvDebugFailure = New System.Windows.Forms.DataGridView
        Me.lblDebugFailure = New System.Windows.Forms.Label
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.lblDataLettura = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lbl = New System.Windows.Forms.Label
        Me.lblFilename = New System.Windows.Forms.Label
        Me.lblDeviceSerialNumber = New System.Windows.Forms.Label
        Me.lblDeviceFirmwareCode = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblDeviceFirmwareVersion = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.lblTitleFWcode = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblDeviceFTM_Model = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.splStatus.Panel1.SuspendLayout()
        Me.splStatus.Panel2.SuspendLayout()
        Me.splStatus.SuspendLayout()
        Me.splitFailure.Panel1.SuspendLayout()
        Me.splitFailure.Panel2.SuspendLayout()
        Me.splitFailure.SuspendLayout()
        CType(Me.dgwUserFailures, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvDebugFailure, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.splStatus.Panel1.Controls.Add(Me.rtbReportStatus)
        Me.splStatus.Panel1.Controls.Add(Me.Label7)
        '
        'splStatus.Panel2
        '
        resources.ApplyResources(Me.splStatus.Panel2, "splStatus.Panel2")
        Me.splStatus.Panel2.Controls.Add(Me.splitFailure)
        '
        'rtbReportStatus
        '
        resources.ApplyResources(Me.rtbReportStatus, "rtbReportStatus")
        Me.rtbReportStatus.Name = "rtbReportStatus"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Name = "Label7"
        '
        'splitFailure
        '
        resources.ApplyResources(Me.splitFailure, "splitFailure")
        Me.splitFailure.Name = "splitFailure"
        '
        'splitFailure.Panel1
        '
        resources.ApplyResources(Me.splitFailure.Panel1, "splitFailure.Panel1")
        Me.splitFailure.Panel1.Controls.Add(Me.dgwUserFailures)
        Me.splitFailure.Panel1.Controls.Add(Me.lblUserFailure)
        '
        'splitFailure.Panel2
        '
        resources.ApplyResources(Me.splitFailure.Panel2, "splitFailure.Panel2")
        Me.splitFailure.Panel2.Controls.Add(Me.dgvDebugFailure)
        Me.splitFailure.Panel2.Controls.Add(Me.lblDebugFailure)
        '
        'dgwUserFailures
        '
        resources.ApplyResources(Me.dgwUserFailures, "dgwUserFailures")
        Me.dgwUserFailures.AllowUserToAddRows = False
        Me.dgwUserFailures.AllowUserToDeleteRows = False
        Me.dgwUserFailures.AllowUserToResizeColumns = False
        Me.dgwUserFailures.AllowUserToResizeRows = False
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightCyan
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        Me.dgwUserFailures.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgwUserFailures.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgwUserFailures.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwUserFailures.Name = "dgwUserFailures"
        '
        'lblUserFailure
        '
        resources.ApplyResources(Me.lblUserFailure, "lblUserFailure")
        Me.lblUserFailure.BackColor = System.Drawing.Color.CornflowerBlue
        Me.lblUserFailure.ForeColor = System.Drawing.Color.White
        Me.lblUserFailure.Name = "lblUserFailure"
        '
        'dgvDebugFailure
        '
        resources.ApplyResources(Me.dgvDebugFailure, "dgvDebugFailure")
        Me.dgvDebugFailure.AllowUserToAddRows = False
        Me.dgvDebugFailure.AllowUserToDeleteRows = False
        Me.dgvDebugFailure.AllowUserToResizeColumns = False
        Me.dgvDebugFailure.AllowUserToResizeRows = False
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.LightCyan
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        Me.dgvDebugFailure.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvDebugFailure.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvDebugFailure.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDebugFailure.Name = "dgvDebugFailure"
        '
        'lblDebugFailure
        '
        resources.ApplyResources(Me.lblDebugFailure, "lblDebugFailure")
        Me.lblDebugFailure.BackColor = System.Drawing.Color.CornflowerBlue
        Me.lblDebugFailure.ForeColor = System.Drawing.Color.White
        Me.lblDebugFailure.Name = "lblDebugFailure"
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
        Me.GroupBox12.Controls.Add(Me.lblDeviceSerialNumber)
        Me.GroupBox12.Controls.Add(Me.lblDeviceFirmwareCode)
        Me.GroupBox12.Controls.Add(Me.Label3)
        Me.GroupBox12.Controls.Add(Me.lblDeviceFirmwareVersion)
        Me.GroupBox12.Controls.Add(Me.Label17)
        Me.GroupBox12.Controls.Add(Me.lblTitleFWcode)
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
        'lblDeviceSerialNumber
        '
        resources.ApplyResources(Me.lblDeviceSerialNumber, "lblDeviceSerialNumber")
        Me.lblDeviceSerialNumber.Name = "lblDeviceSerialNumber"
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
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'lblTitleFWcode
        '
        resources.ApplyResources(Me.lblTitleFWcode, "lblTitleFWcode")
        Me.lblTitleFWcode.Name = "lblTitleFWcode"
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
        'frmJUST868_showStatus
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.splStatus)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox12)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmJUST868_showStatus"
        Me.ShowInTaskbar = False
        Me.splStatus.Panel1.ResumeLayout(False)
        Me.splStatus.Panel2.ResumeLayout(False)
        Me.splStatus.ResumeLayout(False)
        Me.splitFailure.Panel1.ResumeLayout(False)
        Me.splitFailure.Panel2.ResumeLayout(False)
        Me.splitFailure.ResumeLayout(False)
        CType(Me.dgwUserFailures, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvDebugFailure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents rtbReportStatus As System.Windows.Forms.RichTextBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDeviceSerialNumber As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFirmwareCode As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFirmwareVersion As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblTitleFWcode As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFTM_Model As System.Windows.Forms.Label
    Friend WithEvents splStatus As System.Windows.Forms.SplitContainer
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblDataLettura As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents splitFailure As System.Windows.Forms.SplitContainer
    Friend WithEvents dgwUserFailures As System.Windows.Forms.DataGridView
    Friend WithEvents lblUserFailure As System.Windows.Forms.Label
    Friend WithEvents dgvDebugFailure As System.Windows.Forms.DataGridView
    Friend WithEvents lblDebugFailure As System.Windows.Forms.Label
End Class
