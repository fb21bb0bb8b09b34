<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgErrorCode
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgErrorCode))
        Me.buttClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtErrorCode = New System.Windows.Forms.MaskedTextBox()
        Me.buttShowList = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'buttClose
        '
        resources.ApplyResources(Me.buttClose, "buttClose")
        Me.buttClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.buttClose.Name = "buttClose"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtErrorCode
        '
        Me.txtErrorCode.HidePromptOnLeave = True
        resources.ApplyResources(Me.txtErrorCode, "txtErrorCode")
        Me.txtErrorCode.Name = "txtErrorCode"
        '
        'buttShowList
        '
        resources.ApplyResources(Me.buttShowList, "buttShowList")
        Me.buttShowList.Name = "buttShowList"
        '
        'dlgErrorCode
        '
        Me.AcceptButton = Me.buttClose
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.buttClose
        Me.Controls.Add(Me.buttShowList)
        Me.Controls.Add(Me.txtErrorCode)
        Me.Controls.Add(Me.buttClose)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgErrorCode"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtErrorCode As System.Windows.Forms.MaskedTextBox
    Friend WithEvents buttShowList As System.Windows.Forms.Button
End Class
