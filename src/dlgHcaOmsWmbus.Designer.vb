<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgHcaOmsWmbus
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

    'NOTA: la procedura che segue è richiesta per Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.lblWorkMode = New System.Windows.Forms.Label
        Me.cboWorkMode = New System.Windows.Forms.ComboBox
        Me.lblTxSecDelay = New System.Windows.Forms.Label
        Me.txtTxSecDelay = New System.Windows.Forms.TextBox
        Me.pnlHour = New System.Windows.Forms.Panel
        Me.lblStartHour = New System.Windows.Forms.Label
        Me.txtStartHour = New System.Windows.Forms.TextBox
        Me.lblEndHour = New System.Windows.Forms.Label
        Me.txtEndHour = New System.Windows.Forms.TextBox
        Me.grpDaysOfWeek = New System.Windows.Forms.GroupBox
        Me.clbDaysOfWeek = New System.Windows.Forms.CheckedListBox
        Me.grpWeeksOfMonth = New System.Windows.Forms.GroupBox
        Me.clbWeeksOfMonth = New System.Windows.Forms.CheckedListBox
        Me.grpMonthsOfYear = New System.Windows.Forms.GroupBox
        Me.clbMonthsOfYear = New System.Windows.Forms.CheckedListBox
        Me.lblAESKey = New System.Windows.Forms.Label
        Me.txtAESKey = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlHour.SuspendLayout()
        Me.grpDaysOfWeek.SuspendLayout()
        Me.grpWeeksOfMonth.SuspendLayout()
        Me.grpMonthsOfYear.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(262, 392)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Annulla"
        '
        'lblWorkMode
        '
        Me.lblWorkMode.AutoSize = True
        Me.lblWorkMode.Location = New System.Drawing.Point(12, 15)
        Me.lblWorkMode.Name = "lblWorkMode"
        Me.lblWorkMode.Size = New System.Drawing.Size(100, 13)
        Me.lblWorkMode.Text = "Modalità di lavoro"
        '
        'cboWorkMode
        '
        Me.cboWorkMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWorkMode.FormattingEnabled = True
        Me.cboWorkMode.Location = New System.Drawing.Point(200, 12)
        Me.cboWorkMode.Name = "cboWorkMode"
        Me.cboWorkMode.Size = New System.Drawing.Size(208, 21)
        Me.cboWorkMode.TabIndex = 0
        '
        'lblTxSecDelay
        '
        Me.lblTxSecDelay.AutoSize = True
        Me.lblTxSecDelay.Location = New System.Drawing.Point(12, 45)
        Me.lblTxSecDelay.Name = "lblTxSecDelay"
        Me.lblTxSecDelay.Size = New System.Drawing.Size(160, 13)
        Me.lblTxSecDelay.Text = "Intervallo tra le trasmissioni [s]"
        '
        'txtTxSecDelay
        '
        Me.txtTxSecDelay.Location = New System.Drawing.Point(200, 42)
        Me.txtTxSecDelay.MaxLength = 3
        Me.txtTxSecDelay.Name = "txtTxSecDelay"
        Me.txtTxSecDelay.Size = New System.Drawing.Size(60, 20)
        Me.txtTxSecDelay.TabIndex = 1
        '
        'pnlHour
        '
        Me.pnlHour.Controls.Add(Me.lblStartHour)
        Me.pnlHour.Controls.Add(Me.txtStartHour)
        Me.pnlHour.Controls.Add(Me.lblEndHour)
        Me.pnlHour.Controls.Add(Me.txtEndHour)
        Me.pnlHour.Location = New System.Drawing.Point(12, 70)
        Me.pnlHour.Name = "pnlHour"
        Me.pnlHour.Size = New System.Drawing.Size(396, 28)
        Me.pnlHour.TabIndex = 2
        '
        'lblStartHour
        '
        Me.lblStartHour.AutoSize = True
        Me.lblStartHour.Location = New System.Drawing.Point(0, 6)
        Me.lblStartHour.Name = "lblStartHour"
        Me.lblStartHour.Size = New System.Drawing.Size(90, 13)
        Me.lblStartHour.Text = "Ora inizio (0-23)"
        '
        'txtStartHour
        '
        Me.txtStartHour.Location = New System.Drawing.Point(188, 3)
        Me.txtStartHour.MaxLength = 2
        Me.txtStartHour.Name = "txtStartHour"
        Me.txtStartHour.Size = New System.Drawing.Size(40, 20)
        Me.txtStartHour.TabIndex = 0
        '
        'lblEndHour
        '
        Me.lblEndHour.AutoSize = True
        Me.lblEndHour.Location = New System.Drawing.Point(250, 6)
        Me.lblEndHour.Name = "lblEndHour"
        Me.lblEndHour.Size = New System.Drawing.Size(80, 13)
        Me.lblEndHour.Text = "Ora fine (0-23)"
        '
        'txtEndHour
        '
        Me.txtEndHour.Location = New System.Drawing.Point(356, 3)
        Me.txtEndHour.MaxLength = 2
        Me.txtEndHour.Name = "txtEndHour"
        Me.txtEndHour.Size = New System.Drawing.Size(40, 20)
        Me.txtEndHour.TabIndex = 1
        '
        'grpDaysOfWeek
        '
        Me.grpDaysOfWeek.Controls.Add(Me.clbDaysOfWeek)
        Me.grpDaysOfWeek.Location = New System.Drawing.Point(12, 105)
        Me.grpDaysOfWeek.Name = "grpDaysOfWeek"
        Me.grpDaysOfWeek.Size = New System.Drawing.Size(130, 230)
        Me.grpDaysOfWeek.TabIndex = 3
        Me.grpDaysOfWeek.TabStop = False
        Me.grpDaysOfWeek.Text = "Giorni della settimana"
        '
        'clbDaysOfWeek
        '
        Me.clbDaysOfWeek.CheckOnClick = True
        Me.clbDaysOfWeek.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clbDaysOfWeek.FormattingEnabled = True
        Me.clbDaysOfWeek.IntegralHeight = False
        Me.clbDaysOfWeek.Items.AddRange(New Object() {"Lunedì", "Martedì", "Mercoledì", "Giovedì", "Venerdì", "Sabato", "Domenica"})
        Me.clbDaysOfWeek.Name = "clbDaysOfWeek"
        Me.clbDaysOfWeek.TabIndex = 0
        '
        'grpWeeksOfMonth
        '
        Me.grpWeeksOfMonth.Controls.Add(Me.clbWeeksOfMonth)
        Me.grpWeeksOfMonth.Location = New System.Drawing.Point(148, 105)
        Me.grpWeeksOfMonth.Name = "grpWeeksOfMonth"
        Me.grpWeeksOfMonth.Size = New System.Drawing.Size(120, 230)
        Me.grpWeeksOfMonth.TabIndex = 4
        Me.grpWeeksOfMonth.TabStop = False
        Me.grpWeeksOfMonth.Text = "Settimane del mese"
        '
        'clbWeeksOfMonth
        '
        Me.clbWeeksOfMonth.CheckOnClick = True
        Me.clbWeeksOfMonth.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clbWeeksOfMonth.FormattingEnabled = True
        Me.clbWeeksOfMonth.IntegralHeight = False
        Me.clbWeeksOfMonth.Items.AddRange(New Object() {"1ª settimana", "2ª settimana", "3ª settimana", "4ª settimana"})
        Me.clbWeeksOfMonth.Name = "clbWeeksOfMonth"
        Me.clbWeeksOfMonth.TabIndex = 0
        '
        'grpMonthsOfYear
        '
        Me.grpMonthsOfYear.Controls.Add(Me.clbMonthsOfYear)
        Me.grpMonthsOfYear.Location = New System.Drawing.Point(274, 105)
        Me.grpMonthsOfYear.Name = "grpMonthsOfYear"
        Me.grpMonthsOfYear.Size = New System.Drawing.Size(134, 230)
        Me.grpMonthsOfYear.TabIndex = 5
        Me.grpMonthsOfYear.TabStop = False
        Me.grpMonthsOfYear.Text = "Mesi dell'anno"
        '
        'clbMonthsOfYear
        '
        Me.clbMonthsOfYear.CheckOnClick = True
        Me.clbMonthsOfYear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clbMonthsOfYear.FormattingEnabled = True
        Me.clbMonthsOfYear.IntegralHeight = False
        Me.clbMonthsOfYear.Items.AddRange(New Object() {"Gennaio", "Febbraio", "Marzo", "Aprile", "Maggio", "Giugno", "Luglio", "Agosto", "Settembre", "Ottobre", "Novembre", "Dicembre"})
        Me.clbMonthsOfYear.Name = "clbMonthsOfYear"
        Me.clbMonthsOfYear.TabIndex = 0
        '
        'lblAESKey
        '
        Me.lblAESKey.AutoSize = True
        Me.lblAESKey.Location = New System.Drawing.Point(12, 343)
        Me.lblAESKey.Name = "lblAESKey"
        Me.lblAESKey.Size = New System.Drawing.Size(200, 13)
        Me.lblAESKey.Text = "Chiave AES (32 cifre esadecimali)"
        '
        'txtAESKey
        '
        Me.txtAESKey.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtAESKey.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.txtAESKey.Location = New System.Drawing.Point(12, 360)
        Me.txtAESKey.MaxLength = 32
        Me.txtAESKey.Name = "txtAESKey"
        Me.txtAESKey.Size = New System.Drawing.Size(396, 20)
        Me.txtAESKey.TabIndex = 6
        '
        'dlgHcaOmsWmbus
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(420, 433)
        Me.Controls.Add(Me.txtAESKey)
        Me.Controls.Add(Me.lblAESKey)
        Me.Controls.Add(Me.grpMonthsOfYear)
        Me.Controls.Add(Me.grpWeeksOfMonth)
        Me.Controls.Add(Me.grpDaysOfWeek)
        Me.Controls.Add(Me.pnlHour)
        Me.Controls.Add(Me.txtTxSecDelay)
        Me.Controls.Add(Me.lblTxSecDelay)
        Me.Controls.Add(Me.cboWorkMode)
        Me.Controls.Add(Me.lblWorkMode)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgHcaOmsWmbus"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configurazione wM-Bus (OMS)"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pnlHour.ResumeLayout(False)
        Me.pnlHour.PerformLayout()
        Me.grpDaysOfWeek.ResumeLayout(False)
        Me.grpWeeksOfMonth.ResumeLayout(False)
        Me.grpMonthsOfYear.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblWorkMode As System.Windows.Forms.Label
    Friend WithEvents cboWorkMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblTxSecDelay As System.Windows.Forms.Label
    Friend WithEvents txtTxSecDelay As System.Windows.Forms.TextBox
    Friend WithEvents pnlHour As System.Windows.Forms.Panel
    Friend WithEvents lblStartHour As System.Windows.Forms.Label
    Friend WithEvents txtStartHour As System.Windows.Forms.TextBox
    Friend WithEvents lblEndHour As System.Windows.Forms.Label
    Friend WithEvents txtEndHour As System.Windows.Forms.TextBox
    Friend WithEvents grpDaysOfWeek As System.Windows.Forms.GroupBox
    Friend WithEvents clbDaysOfWeek As System.Windows.Forms.CheckedListBox
    Friend WithEvents grpWeeksOfMonth As System.Windows.Forms.GroupBox
    Friend WithEvents clbWeeksOfMonth As System.Windows.Forms.CheckedListBox
    Friend WithEvents grpMonthsOfYear As System.Windows.Forms.GroupBox
    Friend WithEvents clbMonthsOfYear As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblAESKey As System.Windows.Forms.Label
    Friend WithEvents txtAESKey As System.Windows.Forms.TextBox

End Class
