' Replacement for the maker's CSeCommons library (absent): dialog that chooses whether the interface type is
' forced and which one. The callers read IsForceInterface/ForcedInterface after OK and keep them in the registry.
Imports System.Drawing
Imports System.Windows.Forms

Namespace CSeCommons

    Public Class frmManagerConfiguration
        Inherits Form

        ' The interface types that can be forced, in the order of the combo items.
        Private Shared ReadOnly s_Types As CInterfaces.t_INTERFACE_PORT() =
            {CInterfaces.t_INTERFACE_PORT.WSL_868, CInterfaces.t_INTERFACE_PORT.USB_JUST}
        Private Shared ReadOnly s_TypeNames As String() = {"WSL868 radio dongle", "USB wired link"}

        Private WithEvents chkForceInterface As New CheckBox
        Private cboInterfaceType As New ComboBox
        Private lblCurrent As New Label
        Private WithEvents btnOK As New Button
        Private btnCancel As New Button

        Public Sub New(oInterface As CInterfaces, owner As Form)
            Me.Text = "Interface configuration"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(320, 130)
            Me.Owner = owner

            chkForceInterface.Text = "Force the interface type"
            chkForceInterface.Location = New Point(12, 12)
            chkForceInterface.AutoSize = True

            cboInterfaceType.DropDownStyle = ComboBoxStyle.DropDownList
            cboInterfaceType.Items.AddRange(s_TypeNames)
            cboInterfaceType.SelectedIndex = 0
            cboInterfaceType.Location = New Point(12, 40)
            cboInterfaceType.Width = 296
            cboInterfaceType.Enabled = False

            lblCurrent.Location = New Point(12, 70)
            lblCurrent.AutoSize = True
            If oInterface IsNot Nothing AndAlso oInterface.IsConnetted Then
                lblCurrent.Text = "Current: " & oInterface.CommPortName & " " & oInterface.CurrentInterface.ToString
            Else
                lblCurrent.Text = "Current: not connected"
            End If

            btnOK.Text = "OK"
            btnOK.Location = New Point(152, 95)
            btnCancel.Text = "Cancel"
            btnCancel.Location = New Point(233, 95)
            btnCancel.DialogResult = DialogResult.Cancel

            Me.Controls.AddRange(New Control() {chkForceInterface, cboInterfaceType, lblCurrent, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        ''' <summary>True = the interface type of every port is ForcedInterface.</summary>
        Public Property IsForceInterface As Boolean
            Get
                Return chkForceInterface.Checked
            End Get
            Set(value As Boolean)
                chkForceInterface.Checked = value
            End Set
        End Property

        ''' <summary>The forced interface type; NONE when forcing is off.</summary>
        Public Property ForcedInterface As CInterfaces.t_INTERFACE_PORT
            Get
                If Not chkForceInterface.Checked Then Return CInterfaces.t_INTERFACE_PORT.NONE
                Return s_Types(cboInterfaceType.SelectedIndex)
            End Get
            Set(value As CInterfaces.t_INTERFACE_PORT)
                Dim index As Integer = Array.IndexOf(s_Types, value)
                If index >= 0 Then cboInterfaceType.SelectedIndex = index
            End Set
        End Property

        Private Sub chkForceInterface_CheckedChanged(sender As Object, e As EventArgs) Handles chkForceInterface.CheckedChanged
            cboInterfaceType.Enabled = chkForceInterface.Checked
        End Sub

        Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

    End Class

End Namespace
