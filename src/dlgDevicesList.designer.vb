<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgDevicesList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgDevicesList))
        Me.deviceTable = New System.Windows.Forms.DataGridView
        Me.SerialNumber = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OK = New System.Windows.Forms.Button
        Me.lblName = New System.Windows.Forms.Label
        Me.CANCEL = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.buildingPassword = New System.Windows.Forms.TextBox
        Me.Label78 = New System.Windows.Forms.Label
        Me.panId = New System.Windows.Forms.TextBox
        Me.chId = New System.Windows.Forms.TextBox
        Me.lblChannel = New System.Windows.Forms.Label
        CType(Me.deviceTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'deviceTable
        '
        Me.deviceTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.deviceTable.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SerialNumber})
        resources.ApplyResources(Me.deviceTable, "deviceTable")
        Me.deviceTable.Name = "deviceTable"
        '
        'SerialNumber
        '
        resources.ApplyResources(Me.SerialNumber, "SerialNumber")
        Me.SerialNumber.Name = "SerialNumber"
        '
        'OK
        '
        resources.ApplyResources(Me.OK, "OK")
        Me.OK.Name = "OK"
        Me.OK.UseVisualStyleBackColor = True
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'CANCEL
        '
        resources.ApplyResources(Me.CANCEL, "CANCEL")
        Me.CANCEL.Name = "CANCEL"
        Me.CANCEL.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'buildingPassword
        '
        Me.buildingPassword.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.buildingPassword, "buildingPassword")
        Me.buildingPassword.Name = "buildingPassword"
        Me.buildingPassword.Tag = "BUILDING PASSWORD"
        '
        'Label78
        '
        resources.ApplyResources(Me.Label78, "Label78")
        Me.Label78.Name = "Label78"
        '
        'panId
        '
        resources.ApplyResources(Me.panId, "panId")
        Me.panId.Name = "panId"
        '
        'chId
        '
        resources.ApplyResources(Me.chId, "chId")
        Me.chId.Name = "chId"
        '
        'lblChannel
        '
        resources.ApplyResources(Me.lblChannel, "lblChannel")
        Me.lblChannel.Name = "lblChannel"
        '
        'dlgDevicesList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.buildingPassword)
        Me.Controls.Add(Me.Label78)
        Me.Controls.Add(Me.panId)
        Me.Controls.Add(Me.chId)
        Me.Controls.Add(Me.lblChannel)
        Me.Controls.Add(Me.CANCEL)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.deviceTable)
        Me.Name = "dlgDevicesList"
        Me.ShowIcon = False
        CType(Me.deviceTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents deviceTable As System.Windows.Forms.DataGridView
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents CANCEL As System.Windows.Forms.Button
    Friend WithEvents SerialNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents buildingPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents panId As System.Windows.Forms.TextBox
    Friend WithEvents chId As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel As System.Windows.Forms.Label
End Class
