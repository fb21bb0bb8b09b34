''' <summary>
''' wM-Bus (OMS) transmission settings of the 100N2 models: work mode, transmission interval,
''' hour window, active days/weeks/months and AES key, one control per field of t_GIUSTO_100N2.
''' In read-only mode the values are only shown. GetStInfoInstall returns the edited settings
''' after ShowDialog returned OK.
''' </summary>
Public Class dlgHcaOmsWmbus

    'variabili esterne
    Private m_stInfo As CDeviceJUST868.t_GIUSTO_100N2
    Private m_boReadOnly As Boolean
    Private m_boHideAESKey As Boolean = False
    Private m_boHidePnlHour As Boolean = False

    ' voci della combo, nello stesso ordine dei valori
    Private ReadOnly m_aWorkModes() As CDeviceJUST868.GIUSTO_100N_WORK_MODE = {CDeviceJUST868.GIUSTO_100N_WORK_MODE.TX_ONLY, _
                                                                              CDeviceJUST868.GIUSTO_100N_WORK_MODE.TX_STOP, _
                                                                              CDeviceJUST868.GIUSTO_100N_WORK_MODE.DISABLE}

    Private Const AES_KEY_BYTESIZE As Integer = 16

    Public Sub New(ByVal stInfo As CDeviceJUST868.t_GIUSTO_100N2, ByVal boReadOnly As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_stInfo = stInfo
        ' The key array is copied, so Cancel leaves the caller's array untouched.
        If stInfo.kau8_WMBUSAESKey IsNot Nothing Then
            m_stInfo.kau8_WMBUSAESKey = CType(stInfo.kau8_WMBUSAESKey.Clone, Byte())
        End If
        m_boReadOnly = boReadOnly
    End Sub

    Private Sub dlgHcaOmsWmbus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer

        ' assegnamenti
        cboWorkMode.Items.Clear()
        For i = 0 To m_aWorkModes.Length - 1
            cboWorkMode.Items.Add(m_aWorkModes(i).ToString & " (" & CInt(m_aWorkModes(i)).ToString & ")")
            If CInt(m_aWorkModes(i)) = m_stInfo.u8WMBUSWorkMode Then cboWorkMode.SelectedIndex = i
        Next

        txtTxSecDelay.Text = m_stInfo.u8WMBUSTxSecDelay.ToString
        txtStartHour.Text = m_stInfo.u8WMBUSstartHour.ToString
        txtEndHour.Text = m_stInfo.u8WMBUSendHour.ToString

        ' bit i della maschera = voce i della lista
        For i = 0 To clbDaysOfWeek.Items.Count - 1
            clbDaysOfWeek.SetItemChecked(i, (m_stInfo.u8WMBUSactDaysOfWeek And (1 << i)) <> 0)
        Next
        For i = 0 To clbWeeksOfMonth.Items.Count - 1
            clbWeeksOfMonth.SetItemChecked(i, (m_stInfo.u8WMBUSactWeeksOfMonth And (1 << i)) <> 0)
        Next
        For i = 0 To clbMonthsOfYear.Items.Count - 1
            clbMonthsOfYear.SetItemChecked(i, (m_stInfo.u16WMBUSactMonthsOfYear And (1 << i)) <> 0)
        Next

        txtAESKey.Text = ""
        If m_stInfo.kau8_WMBUSAESKey IsNot Nothing Then
            For Each u8Data As Byte In m_stInfo.kau8_WMBUSAESKey
                txtAESKey.Text = txtAESKey.Text & u8Data.ToString("X2")
            Next
        End If

        ' sola lettura: nessun controllo modificabile, il solo pulsante chiude
        If m_boReadOnly Then
            cboWorkMode.Enabled = False
            txtTxSecDelay.ReadOnly = True
            txtStartHour.ReadOnly = True
            txtEndHour.ReadOnly = True
            clbDaysOfWeek.Enabled = False
            clbWeeksOfMonth.Enabled = False
            clbMonthsOfYear.Enabled = False
            txtAESKey.ReadOnly = True
            Cancel_Button.Visible = False
        End If

    End Sub

    ' ================================================================
    '   eventi
    ' ================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim strTitle As String = "Configurazione wM-Bus"
        Dim u8TxSecDelay As Byte
        Dim u8StartHour As Byte
        Dim u8EndHour As Byte
        Dim u8Days As Byte = 0
        Dim u8Weeks As Byte = 0
        Dim u16Months As UInt16 = 0
        Dim au8Key(AES_KEY_BYTESIZE - 1) As Byte
        Dim i As Integer

        If m_boReadOnly Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If

        ' Each check shows its message and keeps the dialog open, so the value can be corrected.
        If cboWorkMode.SelectedIndex < 0 Then
            MessageBox.Show("Selezionare la modalità di lavoro", strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If Not Byte.TryParse(Trim(txtTxSecDelay.Text), u8TxSecDelay) OrElse u8TxSecDelay = 0 Then
            MessageBox.Show("Intervallo di trasmissione non valido. Il valore deve essere compreso tra 1 e 255 s", strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Hidden fields are not checked and keep the values passed to New.
        u8StartHour = m_stInfo.u8WMBUSstartHour
        u8EndHour = m_stInfo.u8WMBUSendHour
        If Not m_boHidePnlHour Then
            If Not Byte.TryParse(Trim(txtStartHour.Text), u8StartHour) OrElse u8StartHour > 23 Then
                MessageBox.Show("Ora di inizio non valida. Il valore deve essere compreso tra 0 e 23", strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            If Not Byte.TryParse(Trim(txtEndHour.Text), u8EndHour) OrElse u8EndHour > 23 Then
                MessageBox.Show("Ora di fine non valida. Il valore deve essere compreso tra 0 e 23", strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            If u8StartHour >= u8EndHour Then
                MessageBox.Show("L'ora di inizio deve essere minore dell'ora di fine", strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        For i = 0 To clbDaysOfWeek.Items.Count - 1
            If clbDaysOfWeek.GetItemChecked(i) Then u8Days = CByte(u8Days Or (1 << i))
        Next
        For i = 0 To clbWeeksOfMonth.Items.Count - 1
            If clbWeeksOfMonth.GetItemChecked(i) Then u8Weeks = CByte(u8Weeks Or (1 << i))
        Next
        For i = 0 To clbMonthsOfYear.Items.Count - 1
            If clbMonthsOfYear.GetItemChecked(i) Then u16Months = CUShort(u16Months Or (1 << i))
        Next

        If u8Days = 0 Or u8Weeks = 0 Or u16Months = 0 Then
            MessageBox.Show("Selezionare almeno un giorno, una settimana e un mese di trasmissione", strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' 16 byte, due cifre esadecimali ciascuno
        If m_boHideAESKey Then
            au8Key = m_stInfo.kau8_WMBUSAESKey
        Else
            Dim strKey As String = Trim(txtAESKey.Text)
            If strKey.Length <> AES_KEY_BYTESIZE * 2 Then
                MessageBox.Show("Chiave AES non valida: inserire 32 cifre esadecimali", strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            For i = 0 To AES_KEY_BYTESIZE - 1
                If Not Byte.TryParse(strKey.Substring(i * 2, 2), Globalization.NumberStyles.AllowHexSpecifier, Nothing, au8Key(i)) Then
                    MessageBox.Show("Chiave AES non valida: inserire 32 cifre esadecimali", strTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Next
        End If

        m_stInfo.u8WMBUSWorkMode = CByte(m_aWorkModes(cboWorkMode.SelectedIndex))
        m_stInfo.u8WMBUSTxSecDelay = u8TxSecDelay
        m_stInfo.u8WMBUSstartHour = u8StartHour
        m_stInfo.u8WMBUSendHour = u8EndHour
        m_stInfo.u8WMBUSactDaysOfWeek = u8Days
        m_stInfo.u8WMBUSactWeeksOfMonth = u8Weeks
        m_stInfo.u16WMBUSactMonthsOfYear = u16Months
        m_stInfo.kau8_WMBUSAESKey = au8Key

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ' ================================================================
    '   ACCESSORI
    ' ================================================================

    ''' <summary>
    ''' Hides the AES key, which the installation does not set: the key shown at load is handed
    ''' back unchanged on OK.
    ''' </summary>
    Public Sub HideControls()
        m_boHideAESKey = True
        lblAESKey.Visible = False
        txtAESKey.Visible = False
    End Sub

    ''' <summary>
    ''' Hides the hour window (start/end hour); its values are handed back unchanged on OK.
    ''' </summary>
    Public Sub HidePnlHour()
        m_boHidePnlHour = True
        pnlHour.Visible = False
    End Sub

    ''' <summary>
    ''' The settings as validated by OK; before OK, the settings passed to New.
    ''' </summary>
    Public Function GetStInfoInstall() As CDeviceJUST868.t_GIUSTO_100N2
        Return m_stInfo
    End Function

End Class
