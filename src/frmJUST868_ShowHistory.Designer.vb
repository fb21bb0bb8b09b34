<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJUST868_ShowHistory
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJUST868_ShowHistory))
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.lblDataLettura = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lbl = New System.Windows.Forms.Label
        Me.lblFilename = New System.Windows.Forms.Label
        Me.lblDeviceSerialNumber = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblDeviceFirmwareVersion = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblDeviceFTM_Model = New System.Windows.Forms.Label
        Me.lblChangeYear = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblFirstYear = New System.Windows.Forms.Label
        Me.lblSecondYear = New System.Windows.Forms.Label
        Me.dgwRTUDailyMeasure = New System.Windows.Forms.DataGridView
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ViewEOM_Button = New System.Windows.Forms.Button
        Me.lblConsumption0 = New System.Windows.Forms.Label
        Me.lblResetDate0 = New System.Windows.Forms.Label
        Me.lblConsumption1 = New System.Windows.Forms.Label
        Me.lblResetDate1 = New System.Windows.Forms.Label
        Me.lblConsumption2 = New System.Windows.Forms.Label
        Me.lblResetDate2 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblWarningBadMeasure = New System.Windows.Forms.Panel
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox12.SuspendLayout()
        CType(Me.dgwRTUDailyMeasure, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.lblWarningBadMeasure.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.GroupBox12.BackColor = System.Drawing.SystemColors.MenuBar
        Me.GroupBox12.Controls.Add(Me.lblDataLettura)
        Me.GroupBox12.Controls.Add(Me.Label6)
        Me.GroupBox12.Controls.Add(Me.lbl)
        Me.GroupBox12.Controls.Add(Me.lblFilename)
        Me.GroupBox12.Controls.Add(Me.lblDeviceSerialNumber)
        Me.GroupBox12.Controls.Add(Me.Label3)
        Me.GroupBox12.Controls.Add(Me.lblDeviceFirmwareVersion)
        Me.GroupBox12.Controls.Add(Me.Label17)
        Me.GroupBox12.Controls.Add(Me.Label18)
        Me.GroupBox12.Controls.Add(Me.lblDeviceFTM_Model)
        resources.ApplyResources(Me.GroupBox12, "GroupBox12")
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
        'lblChangeYear
        '
        resources.ApplyResources(Me.lblChangeYear, "lblChangeYear")
        Me.lblChangeYear.BackColor = System.Drawing.Color.CornflowerBlue
        Me.lblChangeYear.Name = "lblChangeYear"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Label4.Name = "Label4"
        '
        'lblFirstYear
        '
        resources.ApplyResources(Me.lblFirstYear, "lblFirstYear")
        Me.lblFirstYear.BackColor = System.Drawing.Color.CornflowerBlue
        Me.lblFirstYear.Name = "lblFirstYear"
        '
        'lblSecondYear
        '
        resources.ApplyResources(Me.lblSecondYear, "lblSecondYear")
        Me.lblSecondYear.BackColor = System.Drawing.Color.CornflowerBlue
        Me.lblSecondYear.Name = "lblSecondYear"
        '
        'dgwRTUDailyMeasure
        '
        Me.dgwRTUDailyMeasure.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgwRTUDailyMeasure, "dgwRTUDailyMeasure")
        Me.dgwRTUDailyMeasure.Name = "dgwRTUDailyMeasure"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.CornflowerBlue
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Name = "Label2"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ViewEOM_Button)
        Me.Panel1.Controls.Add(Me.lblConsumption0)
        Me.Panel1.Controls.Add(Me.lblResetDate0)
        Me.Panel1.Controls.Add(Me.lblConsumption1)
        Me.Panel1.Controls.Add(Me.lblResetDate1)
        Me.Panel1.Controls.Add(Me.lblConsumption2)
        Me.Panel1.Controls.Add(Me.lblResetDate2)
        Me.Panel1.Controls.Add(Me.Cancel_Button)
        Me.Panel1.Controls.Add(Me.OK_Button)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'ViewEOM_Button
        '
        resources.ApplyResources(Me.ViewEOM_Button, "ViewEOM_Button")
        Me.ViewEOM_Button.Name = "ViewEOM_Button"
        '
        'lblConsumption0
        '
        resources.ApplyResources(Me.lblConsumption0, "lblConsumption0")
        Me.lblConsumption0.BackColor = System.Drawing.SystemColors.Control
        Me.lblConsumption0.Name = "lblConsumption0"
        '
        'lblResetDate0
        '
        resources.ApplyResources(Me.lblResetDate0, "lblResetDate0")
        Me.lblResetDate0.BackColor = System.Drawing.SystemColors.Control
        Me.lblResetDate0.Name = "lblResetDate0"
        '
        'lblConsumption1
        '
        resources.ApplyResources(Me.lblConsumption1, "lblConsumption1")
        Me.lblConsumption1.BackColor = System.Drawing.SystemColors.Control
        Me.lblConsumption1.Name = "lblConsumption1"
        '
        'lblResetDate1
        '
        resources.ApplyResources(Me.lblResetDate1, "lblResetDate1")
        Me.lblResetDate1.BackColor = System.Drawing.SystemColors.Control
        Me.lblResetDate1.Name = "lblResetDate1"
        '
        'lblConsumption2
        '
        resources.ApplyResources(Me.lblConsumption2, "lblConsumption2")
        Me.lblConsumption2.BackColor = System.Drawing.SystemColors.Control
        Me.lblConsumption2.Name = "lblConsumption2"
        '
        'lblResetDate2
        '
        resources.ApplyResources(Me.lblResetDate2, "lblResetDate2")
        Me.lblResetDate2.BackColor = System.Drawing.SystemColors.Control
        Me.lblResetDate2.Name = "lblResetDate2"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblWarningBadMeasure)
        Me.Panel2.Controls.Add(Me.lblFirstYear)
        Me.Panel2.Controls.Add(Me.lblSecondYear)
        Me.Panel2.Controls.Add(Me.lblChangeYear)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'lblWarningBadMeasure
        '
        Me.lblWarningBadMeasure.BackColor = System.Drawing.Color.White
        Me.lblWarningBadMeasure.Controls.Add(Me.PictureBox2)
        Me.lblWarningBadMeasure.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.lblWarningBadMeasure, "lblWarningBadMeasure")
        Me.lblWarningBadMeasure.Name = "lblWarningBadMeasure"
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
        'frmJUST868_ShowHistory
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.dgwRTUDailyMeasure)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox12)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmJUST868_ShowHistory"
        Me.ShowInTaskbar = False
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.dgwRTUDailyMeasure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.lblWarningBadMeasure.ResumeLayout(False)
        Me.lblWarningBadMeasure.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDeviceSerialNumber As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFirmwareVersion As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblDeviceFTM_Model As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblDataLettura As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents dgwRTUDailyMeasure As System.Windows.Forms.DataGridView
    Friend WithEvents lblChangeYear As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblFirstYear As System.Windows.Forms.Label
    Friend WithEvents lblSecondYear As System.Windows.Forms.Label
    Friend WithEvents lblConsumption0 As System.Windows.Forms.Label
    Friend WithEvents lblResetDate0 As System.Windows.Forms.Label
    Friend WithEvents lblConsumption1 As System.Windows.Forms.Label
    Friend WithEvents lblResetDate1 As System.Windows.Forms.Label
    Friend WithEvents lblConsumption2 As System.Windows.Forms.Label
    Friend WithEvents lblResetDate2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblWarningBadMeasure As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ViewEOM_Button As System.Windows.Forms.Button
End Class
