<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRadioConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRadioConfig))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.grpRadioWakeupRadioInfo = New System.Windows.Forms.GroupBox
        Me.Label78 = New System.Windows.Forms.Label
        Me.txtPanID = New System.Windows.Forms.TextBox
        Me.txtCH = New System.Windows.Forms.TextBox
        Me.lblChannel = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Label79 = New System.Windows.Forms.Label
        Me.grpRadioWakeupDeviceInfo = New System.Windows.Forms.GroupBox
        Me.rdbWORuseSerial = New System.Windows.Forms.RadioButton
        Me.rdbWORuseNodeID = New System.Windows.Forms.RadioButton
        Me.txtWORNodeID = New System.Windows.Forms.TextBox
        Me.txtWORSerialNumber = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.chkUseSuperUserPassword = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grpRadioWakeupRadioInfo.SuspendLayout()
        Me.grpRadioWakeupDeviceInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AccessibleDescription = Nothing
        Me.TableLayoutPanel1.AccessibleName = Nothing
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.BackgroundImage = Nothing
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Font = Nothing
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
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
        'grpRadioWakeupRadioInfo
        '
        Me.grpRadioWakeupRadioInfo.AccessibleDescription = Nothing
        Me.grpRadioWakeupRadioInfo.AccessibleName = Nothing
        resources.ApplyResources(Me.grpRadioWakeupRadioInfo, "grpRadioWakeupRadioInfo")
        Me.grpRadioWakeupRadioInfo.BackgroundImage = Nothing
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.Label78)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.txtPanID)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.txtCH)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.lblChannel)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.txtPassword)
        Me.grpRadioWakeupRadioInfo.Controls.Add(Me.Label79)
        Me.grpRadioWakeupRadioInfo.Font = Nothing
        Me.grpRadioWakeupRadioInfo.Name = "grpRadioWakeupRadioInfo"
        Me.grpRadioWakeupRadioInfo.TabStop = False
        '
        'Label78
        '
        Me.Label78.AccessibleDescription = Nothing
        Me.Label78.AccessibleName = Nothing
        resources.ApplyResources(Me.Label78, "Label78")
        Me.Label78.Font = Nothing
        Me.Label78.Name = "Label78"
        '
        'txtPanID
        '
        Me.txtPanID.AccessibleDescription = Nothing
        Me.txtPanID.AccessibleName = Nothing
        resources.ApplyResources(Me.txtPanID, "txtPanID")
        Me.txtPanID.BackgroundImage = Nothing
        Me.txtPanID.Font = Nothing
        Me.txtPanID.Name = "txtPanID"
        '
        'txtCH
        '
        Me.txtCH.AccessibleDescription = Nothing
        Me.txtCH.AccessibleName = Nothing
        resources.ApplyResources(Me.txtCH, "txtCH")
        Me.txtCH.BackgroundImage = Nothing
        Me.txtCH.Font = Nothing
        Me.txtCH.Name = "txtCH"
        '
        'lblChannel
        '
        Me.lblChannel.AccessibleDescription = Nothing
        Me.lblChannel.AccessibleName = Nothing
        resources.ApplyResources(Me.lblChannel, "lblChannel")
        Me.lblChannel.Font = Nothing
        Me.lblChannel.Name = "lblChannel"
        '
        'txtPassword
        '
        Me.txtPassword.AccessibleDescription = Nothing
        Me.txtPassword.AccessibleName = Nothing
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.BackgroundImage = Nothing
        Me.txtPassword.Font = Nothing
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'Label79
        '
        Me.Label79.AccessibleDescription = Nothing
        Me.Label79.AccessibleName = Nothing
        resources.ApplyResources(Me.Label79, "Label79")
        Me.Label79.Font = Nothing
        Me.Label79.Name = "Label79"
        '
        'grpRadioWakeupDeviceInfo
        '
        Me.grpRadioWakeupDeviceInfo.AccessibleDescription = Nothing
        Me.grpRadioWakeupDeviceInfo.AccessibleName = Nothing
        resources.ApplyResources(Me.grpRadioWakeupDeviceInfo, "grpRadioWakeupDeviceInfo")
        Me.grpRadioWakeupDeviceInfo.BackgroundImage = Nothing
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.rdbWORuseSerial)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.rdbWORuseNodeID)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORNodeID)
        Me.grpRadioWakeupDeviceInfo.Controls.Add(Me.txtWORSerialNumber)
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
        'txtWORNodeID
        '
        Me.txtWORNodeID.AccessibleDescription = Nothing
        Me.txtWORNodeID.AccessibleName = Nothing
        resources.ApplyResources(Me.txtWORNodeID, "txtWORNodeID")
        Me.txtWORNodeID.BackgroundImage = Nothing
        Me.txtWORNodeID.Font = Nothing
        Me.txtWORNodeID.Name = "txtWORNodeID"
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
        'lblDescription
        '
        Me.lblDescription.AccessibleDescription = Nothing
        Me.lblDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Font = Nothing
        Me.lblDescription.Name = "lblDescription"
        '
        'chkUseSuperUserPassword
        '
        Me.chkUseSuperUserPassword.AccessibleDescription = Nothing
        Me.chkUseSuperUserPassword.AccessibleName = Nothing
        resources.ApplyResources(Me.chkUseSuperUserPassword, "chkUseSuperUserPassword")
        Me.chkUseSuperUserPassword.BackgroundImage = Nothing
        Me.chkUseSuperUserPassword.Font = Nothing
        Me.chkUseSuperUserPassword.Name = "chkUseSuperUserPassword"
        Me.chkUseSuperUserPassword.UseVisualStyleBackColor = True
        '
        'frmRadioConfig
        '
        Me.AcceptButton = Me.OK_Button
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.chkUseSuperUserPassword)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.grpRadioWakeupRadioInfo)
        Me.Controls.Add(Me.grpRadioWakeupDeviceInfo)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRadioConfig"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.grpRadioWakeupRadioInfo.ResumeLayout(False)
        Me.grpRadioWakeupRadioInfo.PerformLayout()
        Me.grpRadioWakeupDeviceInfo.ResumeLayout(False)
        Me.grpRadioWakeupDeviceInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents grpRadioWakeupRadioInfo As System.Windows.Forms.GroupBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents txtPanID As System.Windows.Forms.TextBox
    Friend WithEvents txtCH As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents grpRadioWakeupDeviceInfo As System.Windows.Forms.GroupBox
    Friend WithEvents rdbWORuseSerial As System.Windows.Forms.RadioButton
    Friend WithEvents rdbWORuseNodeID As System.Windows.Forms.RadioButton
    Friend WithEvents txtWORNodeID As System.Windows.Forms.TextBox
    Friend WithEvents txtWORSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents chkUseSuperUserPassword As System.Windows.Forms.CheckBox

End Class
