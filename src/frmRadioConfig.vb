' Shows a modal dialog that collects wake-on-radio settings: PAN, channel, a four-character
' password, and a wake-up target given either as a device serial number or as a node ID. Callers
' preset values through the properties, show the form, and on an OK result read the values back.
' OK_Button_Click checks each text box in order and stores the parsed values in the backing
' fields. It closes with OK only when every check passes; on the first failure it shows a message
' and leaves the dialog open. The radio-button handlers switch which target box is shown and
' editable.
Imports SEUTILS
Imports CSeCommons

Public Class frmRadioConfig
    Inherits System.Windows.Forms.Form

    Private m_WakeupMode As CDevice868.e_TC_WAKEUP_FROM_WOR_TYPE
    Private m_SerialNumber As String
    Private m_u16NodeId As UShort
    Private m_PAnID As Byte
    Private m_Ch As Byte

    Private m_Password As String
    Private m_boUseSuperUserPassword As Boolean = False

    ''' <summary>
    ''' The getter rereads the radio buttons, so the mode chosen on screen wins over any value set
    ''' earlier. If neither button is checked, the last stored value is returned.
    ''' </summary>
    Public Property WakeupMode() As CDevice868.e_TC_WAKEUP_FROM_WOR_TYPE
        Get
            If Me.rdbWORuseSerial.Checked Then
                m_WakeupMode = CDevice868.e_TC_WAKEUP_FROM_WOR_TYPE.BY_SERIAL_NUMBER
            ElseIf Me.rdbWORuseNodeID.Checked Then
                m_WakeupMode = CDevice868.e_TC_WAKEUP_FROM_WOR_TYPE.BY_NODE_ADDRESS
            End If
            Return m_WakeupMode
        End Get
        Set(ByVal value As CDevice868.e_TC_WAKEUP_FROM_WOR_TYPE)
            m_WakeupMode = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live text box content, even if OK never validated it. The setter only
    ''' stores the field and does not fill the text box.
    ''' </summary>
    Public Property SerialNumber() As String
        Get
            m_SerialNumber = Me.txtWORSerialNumber.Text
            Return m_SerialNumber
        End Get
        Set(ByVal value As String)
            m_SerialNumber = value
        End Set
    End Property

    ''' <summary>
    ''' The setter also writes the ID into the text box as four hex digits, so 300 appears as
    ''' "0x012C" and can be parsed back on OK.
    ''' </summary>
    Public Property NID() As UShort
        Get
            Return m_u16NodeId
        End Get
        Set(ByVal value As UShort)
            m_u16NodeId = value
            Me.txtWORNodeID.Text = "0x" & value.ToString("X4")
        End Set
    End Property

    Public Property DevicePassword() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
        End Set
    End Property

    Public Property Channel() As Byte
        Get
            Return m_Ch
        End Get
        Set(ByVal value As Byte)
            m_Ch = value
        End Set
    End Property

    Public Property Pan() As Byte
        Get
            Return m_PAnID
        End Get
        Set(ByVal value As Byte)
            m_PAnID = value
        End Set
    End Property

    Public Property UseFactoryRestorePassword() As Boolean
        Get
            Return m_boUseSuperUserPassword
        End Get
        Set(ByVal value As Boolean)
            m_boUseSuperUserPassword = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim isOk As Boolean = True
        Const APP_MESSAGE_BOX_TITLE As String = "Parametri Configurazione WakeUp On Radio"
        ' Or does not short-circuit, so the converter still runs on blank text. Blank input is
        ' refused either way.
        If (Trim(Me.txtPanID.Text)).Length = 0 Or Not CUtils.ConvertStringToByteValue(Me.txtPanID.Text, m_PAnID) Then
            MessageBox.Show("Parametro PAN non valido", APP_MESSAGE_BOX_TITLE)
            isOk = False
            Exit Sub
        End If

        If (Trim(Me.txtCH.Text)).Length = 0 Or Not CUtils.ConvertStringToByteValue(Me.txtCH.Text, m_Ch) Then
            MessageBox.Show("Parametro CH non valido", APP_MESSAGE_BOX_TITLE)
            isOk = False
            Exit Sub
        End If

        ' Any four characters are accepted as the password. The length must match exactly.
        If Me.txtPassword.Text.Length <> 4 Then
            MessageBox.Show("Password non valida", APP_MESSAGE_BOX_TITLE)
            isOk = False
            Exit Sub
        Else
            m_Password = Me.txtPassword.Text
        End If

        ' The serial number is checked only in serial mode and must be exactly eight characters.
        ' In node-ID mode the serial box is ignored.
        If Me.rdbWORuseSerial.Checked Then
            If Me.txtWORSerialNumber.Text.Length <> 8 Then
                MessageBox.Show("Numero Seriale del dispositivo non valido", APP_MESSAGE_BOX_TITLE)
                isOk = False
                Exit Sub
            Else
                m_SerialNumber = txtWORSerialNumber.Text
            End If
        End If
        If Me.rdbWORuseNodeID.Checked Then
            ' Node-ID mode needs text that ConvertString2Uint16 accepts, such as the "0x" form the
            ' NID setter writes.
            If (Trim(Me.txtWORNodeID.Text)).Length = 0 Or Not CUtils.ConvertString2Uint16(Me.txtWORNodeID.Text, m_u16NodeId) Then
                MessageBox.Show("Parametro NID non valido", APP_MESSAGE_BOX_TITLE)
                isOk = False
                Exit Sub
            End If
        End If

        ' The checkbox is copied only after every field check has passed.
        m_boUseSuperUserPassword = Me.chkUseSuperUserPassword.Checked
        If isOk = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The Click handlers switch which target box is visible. The CheckedChanged handlers below
    ''' switch which one is enabled.
    ''' </summary>
    Private Sub rdbWORuseNodeID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWORuseNodeID.Click
        If (Me.rdbWORuseNodeID.Checked) Then
            Me.txtWORSerialNumber.Visible = False
            Me.txtWORNodeID.Visible = True
        End If
    End Sub

    Private Sub rdbWORuseSerial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWORuseSerial.Click
        If (Me.rdbWORuseSerial.Checked) Then
            Me.txtWORNodeID.Visible = False
            Me.txtWORSerialNumber.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Only the newly checked button acts here, so each change of selection is handled once.
    ''' </summary>
    Private Sub rdbWORuseSerial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWORuseSerial.CheckedChanged
        If (Me.rdbWORuseSerial.Checked) Then
            Me.txtWORSerialNumber.Enabled = True
            Me.txtWORNodeID.Enabled = False
        End If
    End Sub

    Private Sub rdbWORuseNodeID_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWORuseNodeID.CheckedChanged
        If (Me.rdbWORuseNodeID.Checked) Then
            Me.txtWORSerialNumber.Enabled = False
            Me.txtWORNodeID.Enabled = True
        End If
    End Sub

End Class
