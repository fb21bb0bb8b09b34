' Collects wake-on-radio settings in a modal dialog: the wake-up mode chosen by two radio buttons,
' a serial number or node ID, and PanID, channel and own-address values. OK parses the text boxes
' into the backing fields and closes with DialogResult OK only when all four parse; otherwise it
' shows a message and closes with Cancel. The caller reads the results through the public
' properties after the dialog closes, and the radio Click handlers swap which identifier box is
' shown.
Imports CSeCommons.CDevice868
Imports SEUTILS

Public Class frmGIUSTO_SelectWORInfo

    Private m_WakeupMode As e_TC_WAKEUP_FROM_WOR_TYPE
    Private m_SerialNumber As String

    Private m_u16NodeId As UInt16
    Private m_PAnID As Byte
    Private m_Ch As Byte
    Private m_MyAddr As UInt16

    Public Property WakeupMode() As e_TC_WAKEUP_FROM_WOR_TYPE
        Get
            ' The mode is re-derived from the radio buttons on every read, so a value given to the
            ' setter comes back only while neither button is checked.
            If rdbWORuseSerial.Checked Then
                m_WakeupMode = e_TC_WAKEUP_FROM_WOR_TYPE.TC_WAKEUP_FROM_WOR_WORSerial
            ElseIf rdbWORuseNodeID.Checked Then
                m_WakeupMode = e_TC_WAKEUP_FROM_WOR_TYPE.TC_WAKEUP_FROM_WOR_NodeID
            End If

            Return m_WakeupMode
        End Get
        Set(ByVal Value As e_TC_WAKEUP_FROM_WOR_TYPE)
            m_WakeupMode = Value
        End Set
    End Property
    Public Property SerialNumber() As String
        Get
            ' Returns the text box contents at read time, so a value given to the setter is
            ' replaced on the next read.
            m_SerialNumber = txtWORSerialNumber.Text

            Return m_SerialNumber

        End Get
        Set(ByVal Value As String)
            m_SerialNumber = Value
        End Set
    End Property

    Public Property u16NodeId() As UInt16
        Get
            Return m_u16NodeId
        End Get
        Set(ByVal Value As UInt16)
            m_u16NodeId = Value
        End Set
    End Property

    Public Property u16MyAddr() As UInt16
        Get
            Return m_MyAddr
        End Get

        Set(ByVal Value As UInt16)
            m_MyAddr = Value
        End Set
    End Property


    Public Property u8Ch() As Byte
        Get
            Return m_Ch
        End Get
        Set(ByVal Value As Byte)
            m_Ch = Value
        End Set
    End Property

    Public Property u8Na() As Byte
        Get
            Return m_PAnID
        End Get
        Set(ByVal Value As Byte)
            m_PAnID = Value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object,
                                ByVal e As System.EventArgs) Handles OK_Button.Click

        Dim ErrMsg As String = "Parametri Configurazione WakeUp On Radio"

        ' The node ID is checked even in serial mode, so bad text in the hidden node-ID box still
        ' cancels the dialog. Each failure closes at once and skips the later checks.
        If Not CUtils.ConvertString2Uint16(txtWORNodeID.Text, m_u16NodeId) Then
            MessageBox.Show("Invalid NodeID")
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
            Exit Sub
        End If

        If Not CUtils.ConvertStringToByteValue(txtPanID.Text, m_PAnID) Then
            MessageBox.Show("Invalid PanID Value", ErrMsg)
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
            Exit Sub
        End If

        If Not CUtils.ConvertStringToByteValue(txtCH.Text, m_Ch) Then
            MessageBox.Show("Invalid Channel Value", ErrMsg)
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
            Exit Sub
        End If

        ' Unlike the node ID above, MyAddr goes through ConvertString2NodeId rather than
        ' ConvertString2Uint16.
        If Not CUtils.ConvertString2NodeId(txtMyAddr.Text, m_MyAddr) Then
            MessageBox.Show("Invalid MyAddr Value", ErrMsg)
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
            Exit Sub
        End If

        ' Reached only when all four values parsed.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()

    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()

    End Sub


    Private Sub rdbWORuseNodeID_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbWORuseNodeID.CheckedChanged


    End Sub

    ''' <summary>
    ''' Visibility changes here on Click, not in the empty CheckedChanged handler, so before any
    ''' click the boxes keep their designer state.
    ''' </summary>
    Private Sub rdbWORuseNodeID_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rdbWORuseNodeID.Click

        If rdbWORuseNodeID.Checked = True Then
            txtWORSerialNumber.Visible = False
            txtWORNodeID.Visible = True

        End If

    End Sub

    Private Sub rdbWORuseSerial_Click(ByVal sender As Object, ByVal e As EventArgs) Handles rdbWORuseSerial.Click

        ' Shows only the serial-number box, mirroring the node-ID handler above.
        If rdbWORuseSerial.Checked = True Then
            txtWORNodeID.Visible = False
            txtWORSerialNumber.Visible = True
        End If


    End Sub

    Private Sub frmGIUSTO_SelectWORInfo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
