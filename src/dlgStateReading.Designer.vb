<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgStateReading
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgStateReading))
        Me.readStatus = New System.Windows.Forms.Label()
        Me.idDevice = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'readStatus
        '
        resources.ApplyResources(Me.readStatus, "readStatus")
        Me.readStatus.BackColor = System.Drawing.Color.Transparent
        Me.readStatus.Name = "readStatus"
        '
        'idDevice
        '
        resources.ApplyResources(Me.idDevice, "idDevice")
        Me.idDevice.BackColor = System.Drawing.Color.Transparent
        Me.idDevice.Name = "idDevice"
        '
        'dlgStateReading
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.idDevice)
        Me.Controls.Add(Me.readStatus)
        Me.Name = "dlgStateReading"
        Me.ShowIcon = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents readStatus As System.Windows.Forms.Label
    Friend WithEvents idDevice As System.Windows.Forms.Label
End Class
