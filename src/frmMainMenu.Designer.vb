<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainMenu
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
        Me.flpButtons = New System.Windows.Forms.FlowLayoutPanel
        Me.btnRead = New System.Windows.Forms.Button
        Me.btnReadConto = New System.Windows.Forms.Button
        Me.btnOpenRead = New System.Windows.Forms.Button
        Me.btnBatchRead = New System.Windows.Forms.Button
        Me.btnRadioRead = New System.Windows.Forms.Button
        Me.btnInstall = New System.Windows.Forms.Button
        Me.btnInstallConto = New System.Windows.Forms.Button
        Me.btnRadioInstall = New System.Windows.Forms.Button
        Me.btnConsumption = New System.Windows.Forms.Button
        Me.btnFactoryRestore = New System.Windows.Forms.Button
        Me.btn100RClear = New System.Windows.Forms.Button
        Me.btn100RRestore = New System.Windows.Forms.Button
        Me.btnErrorCodes = New System.Windows.Forms.Button
        Me.btnWalkByFloor = New System.Windows.Forms.Button
        Me.btnSupported = New System.Windows.Forms.Button
        Me.grpDevices = New System.Windows.Forms.GroupBox
        Me.lblAwakeningHH = New System.Windows.Forms.Label
        Me.nudAwakeningHH = New System.Windows.Forms.NumericUpDown
        Me.lblSleepyHH = New System.Windows.Forms.Label
        Me.nudSleepyHH = New System.Windows.Forms.NumericUpDown
        Me.lblNumAwakeningDDs = New System.Windows.Forms.Label
        Me.nudNumAwakeningDDs = New System.Windows.Forms.NumericUpDown
        Me.lblSleepyDD = New System.Windows.Forms.Label
        Me.nudSleepyDD = New System.Windows.Forms.NumericUpDown
        Me.flpButtons.SuspendLayout()
        Me.grpDevices.SuspendLayout()
        Me.SuspendLayout()
        '
        'flpButtons
        '
        Me.flpButtons.AutoSize = True
        Me.flpButtons.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpButtons.Controls.Add(Me.btnRead)
        Me.flpButtons.Controls.Add(Me.btnReadConto)
        Me.flpButtons.Controls.Add(Me.btnOpenRead)
        Me.flpButtons.Controls.Add(Me.btnBatchRead)
        Me.flpButtons.Controls.Add(Me.btnRadioRead)
        Me.flpButtons.Controls.Add(Me.btnInstall)
        Me.flpButtons.Controls.Add(Me.btnInstallConto)
        Me.flpButtons.Controls.Add(Me.btnRadioInstall)
        Me.flpButtons.Controls.Add(Me.btnConsumption)
        Me.flpButtons.Controls.Add(Me.btnFactoryRestore)
        Me.flpButtons.Controls.Add(Me.btn100RClear)
        Me.flpButtons.Controls.Add(Me.btn100RRestore)
        Me.flpButtons.Controls.Add(Me.btnErrorCodes)
        Me.flpButtons.Controls.Add(Me.btnWalkByFloor)
        Me.flpButtons.Controls.Add(Me.btnSupported)
        Me.flpButtons.Controls.Add(Me.grpDevices)
        Me.flpButtons.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpButtons.Location = New System.Drawing.Point(9, 9)
        Me.flpButtons.Name = "flpButtons"
        Me.flpButtons.TabIndex = 0
        Me.flpButtons.WrapContents = False
        '
        'btnRead
        '
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(300, 28)
        Me.btnRead.TabIndex = 0
        Me.btnRead.Text = "Lettura completa GIUSTO"
        Me.btnRead.UseVisualStyleBackColor = True
        '
        'btnReadConto
        '
        Me.btnReadConto.Name = "btnReadConto"
        Me.btnReadConto.Size = New System.Drawing.Size(300, 28)
        Me.btnReadConto.TabIndex = 1
        Me.btnReadConto.Text = "Lettura completa CONTO"
        Me.btnReadConto.UseVisualStyleBackColor = True
        '
        'btnOpenRead
        '
        Me.btnOpenRead.Name = "btnOpenRead"
        Me.btnOpenRead.Size = New System.Drawing.Size(300, 28)
        Me.btnOpenRead.TabIndex = 2
        Me.btnOpenRead.Text = "Apri file lettura (.gRd)"
        Me.btnOpenRead.UseVisualStyleBackColor = True
        '
        'btnBatchRead
        '
        Me.btnBatchRead.Name = "btnBatchRead"
        Me.btnBatchRead.Size = New System.Drawing.Size(300, 28)
        Me.btnBatchRead.TabIndex = 3
        Me.btnBatchRead.Text = "Lettura multipla"
        Me.btnBatchRead.UseVisualStyleBackColor = True
        '
        'btnRadioRead
        '
        Me.btnRadioRead.Name = "btnRadioRead"
        Me.btnRadioRead.Size = New System.Drawing.Size(300, 28)
        Me.btnRadioRead.TabIndex = 4
        Me.btnRadioRead.Text = "Lettura da dati di risveglio radio"
        Me.btnRadioRead.UseVisualStyleBackColor = True
        '
        'btnInstall
        '
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(300, 28)
        Me.btnInstall.TabIndex = 5
        Me.btnInstall.Text = "Parametrizzazione GIUSTO"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'btnInstallConto
        '
        Me.btnInstallConto.Name = "btnInstallConto"
        Me.btnInstallConto.Size = New System.Drawing.Size(300, 28)
        Me.btnInstallConto.TabIndex = 6
        Me.btnInstallConto.Text = "Parametrizzazione CONTO"
        Me.btnInstallConto.UseVisualStyleBackColor = True
        '
        'btnRadioInstall
        '
        Me.btnRadioInstall.Name = "btnRadioInstall"
        Me.btnRadioInstall.Size = New System.Drawing.Size(300, 28)
        Me.btnRadioInstall.TabIndex = 7
        Me.btnRadioInstall.Text = "Parametrizzazione da dati di risveglio radio"
        Me.btnRadioInstall.UseVisualStyleBackColor = True
        '
        'btnConsumption
        '
        Me.btnConsumption.Name = "btnConsumption"
        Me.btnConsumption.Size = New System.Drawing.Size(300, 28)
        Me.btnConsumption.TabIndex = 8
        Me.btnConsumption.Text = "Lettura consumi senza parametrizzazione"
        Me.btnConsumption.UseVisualStyleBackColor = True
        '
        'btnFactoryRestore
        '
        Me.btnFactoryRestore.Name = "btnFactoryRestore"
        Me.btnFactoryRestore.Size = New System.Drawing.Size(300, 28)
        Me.btnFactoryRestore.TabIndex = 9
        Me.btnFactoryRestore.Text = "Ripristino condizioni di fabbrica"
        Me.btnFactoryRestore.UseVisualStyleBackColor = True
        '
        'btn100RClear
        '
        Me.btn100RClear.Name = "btn100RClear"
        Me.btn100RClear.Size = New System.Drawing.Size(300, 28)
        Me.btn100RClear.TabIndex = 10
        Me.btn100RClear.Text = "100R - Rimozione anomalie e guasti"
        Me.btn100RClear.UseVisualStyleBackColor = True
        '
        'btn100RRestore
        '
        Me.btn100RRestore.Name = "btn100RRestore"
        Me.btn100RRestore.Size = New System.Drawing.Size(300, 28)
        Me.btn100RRestore.TabIndex = 11
        Me.btn100RRestore.Text = "100R - Ripristino misure"
        Me.btn100RRestore.UseVisualStyleBackColor = True
        '
        'btnErrorCodes
        '
        Me.btnErrorCodes.Name = "btnErrorCodes"
        Me.btnErrorCodes.Size = New System.Drawing.Size(300, 28)
        Me.btnErrorCodes.TabIndex = 12
        Me.btnErrorCodes.Text = "Codici guasto"
        Me.btnErrorCodes.UseVisualStyleBackColor = True
        '
        'btnWalkByFloor
        '
        Me.btnWalkByFloor.Name = "btnWalkByFloor"
        Me.btnWalkByFloor.Size = New System.Drawing.Size(300, 28)
        Me.btnWalkByFloor.TabIndex = 13
        Me.btnWalkByFloor.Text = "Lettura per piano"
        Me.btnWalkByFloor.UseVisualStyleBackColor = True
        '
        'btnSupported
        '
        Me.btnSupported.Name = "btnSupported"
        Me.btnSupported.Size = New System.Drawing.Size(300, 28)
        Me.btnSupported.TabIndex = 14
        Me.btnSupported.Text = "Dispositivi supportati"
        Me.btnSupported.UseVisualStyleBackColor = True
        '
        'grpDevices
        '
        Me.grpDevices.Controls.Add(Me.lblAwakeningHH)
        Me.grpDevices.Controls.Add(Me.nudAwakeningHH)
        Me.grpDevices.Controls.Add(Me.lblSleepyHH)
        Me.grpDevices.Controls.Add(Me.nudSleepyHH)
        Me.grpDevices.Controls.Add(Me.lblNumAwakeningDDs)
        Me.grpDevices.Controls.Add(Me.nudNumAwakeningDDs)
        Me.grpDevices.Controls.Add(Me.lblSleepyDD)
        Me.grpDevices.Controls.Add(Me.nudSleepyDD)
        Me.grpDevices.Name = "grpDevices"
        Me.grpDevices.Size = New System.Drawing.Size(300, 126)
        Me.grpDevices.TabIndex = 15
        Me.grpDevices.TabStop = False
        Me.grpDevices.Text = "Dispositivi"
        '
        'lblAwakeningHH
        '
        Me.lblAwakeningHH.AutoSize = True
        Me.lblAwakeningHH.Location = New System.Drawing.Point(8, 22)
        Me.lblAwakeningHH.Name = "lblAwakeningHH"
        Me.lblAwakeningHH.Text = "Ora di risveglio (HH)"
        '
        'nudAwakeningHH
        '
        Me.nudAwakeningHH.Location = New System.Drawing.Point(220, 20)
        Me.nudAwakeningHH.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.nudAwakeningHH.Name = "nudAwakeningHH"
        Me.nudAwakeningHH.Size = New System.Drawing.Size(70, 20)
        Me.nudAwakeningHH.TabIndex = 0
        '
        'lblSleepyHH
        '
        Me.lblSleepyHH.AutoSize = True
        Me.lblSleepyHH.Location = New System.Drawing.Point(8, 48)
        Me.lblSleepyHH.Name = "lblSleepyHH"
        Me.lblSleepyHH.Text = "Ora di sospensione (HH)"
        '
        'nudSleepyHH
        '
        Me.nudSleepyHH.Location = New System.Drawing.Point(220, 46)
        Me.nudSleepyHH.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.nudSleepyHH.Name = "nudSleepyHH"
        Me.nudSleepyHH.Size = New System.Drawing.Size(70, 20)
        Me.nudSleepyHH.TabIndex = 1
        '
        'lblNumAwakeningDDs
        '
        Me.lblNumAwakeningDDs.AutoSize = True
        Me.lblNumAwakeningDDs.Location = New System.Drawing.Point(8, 74)
        Me.lblNumAwakeningDDs.Name = "lblNumAwakeningDDs"
        Me.lblNumAwakeningDDs.Text = "Giorni tra i risvegli"
        '
        'nudNumAwakeningDDs
        '
        Me.nudNumAwakeningDDs.Location = New System.Drawing.Point(220, 72)
        Me.nudNumAwakeningDDs.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudNumAwakeningDDs.Name = "nudNumAwakeningDDs"
        Me.nudNumAwakeningDDs.Size = New System.Drawing.Size(70, 20)
        Me.nudNumAwakeningDDs.TabIndex = 2
        '
        'lblSleepyDD
        '
        Me.lblSleepyDD.AutoSize = True
        Me.lblSleepyDD.Location = New System.Drawing.Point(8, 100)
        Me.lblSleepyDD.Name = "lblSleepyDD"
        Me.lblSleepyDD.Text = "Giorno di sospensione (DD)"
        '
        'nudSleepyDD
        '
        Me.nudSleepyDD.Location = New System.Drawing.Point(220, 98)
        Me.nudSleepyDD.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nudSleepyDD.Name = "nudSleepyDD"
        Me.nudSleepyDD.Size = New System.Drawing.Size(70, 20)
        Me.nudSleepyDD.TabIndex = 3
        '
        'frmMainMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.flpButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMainMenu"
        Me.Padding = New System.Windows.Forms.Padding(9)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ELSALIN"
        Me.grpDevices.ResumeLayout(False)
        Me.grpDevices.PerformLayout()
        Me.flpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents flpButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents btnReadConto As System.Windows.Forms.Button
    Friend WithEvents btnOpenRead As System.Windows.Forms.Button
    Friend WithEvents btnBatchRead As System.Windows.Forms.Button
    Friend WithEvents btnRadioRead As System.Windows.Forms.Button
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents btnInstallConto As System.Windows.Forms.Button
    Friend WithEvents btnRadioInstall As System.Windows.Forms.Button
    Friend WithEvents btnConsumption As System.Windows.Forms.Button
    Friend WithEvents btnFactoryRestore As System.Windows.Forms.Button
    Friend WithEvents btn100RClear As System.Windows.Forms.Button
    Friend WithEvents btn100RRestore As System.Windows.Forms.Button
    Friend WithEvents btnErrorCodes As System.Windows.Forms.Button
    Friend WithEvents btnWalkByFloor As System.Windows.Forms.Button
    Friend WithEvents btnSupported As System.Windows.Forms.Button
    Friend WithEvents grpDevices As System.Windows.Forms.GroupBox
    Friend WithEvents lblAwakeningHH As System.Windows.Forms.Label
    Friend WithEvents nudAwakeningHH As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSleepyHH As System.Windows.Forms.Label
    Friend WithEvents nudSleepyHH As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblNumAwakeningDDs As System.Windows.Forms.Label
    Friend WithEvents nudNumAwakeningDDs As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSleepyDD As System.Windows.Forms.Label
    Friend WithEvents nudSleepyDD As System.Windows.Forms.NumericUpDown

End Class
