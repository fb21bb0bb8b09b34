' Event handlers and helpers for the installation form. They cover the association countdown,
' saving the installation record to a timestamped binary file, filling the detected-device panel,
' switching input fields between edit and read-only, radio wake-up and C1 compensation. Most
' handlers read or write the shared m_stDeviceInstallInfo structure and pass m_CInterface and
' m_CurrentLogFile to child forms. The three C1 mode radios each store the selected mode in
' stInputInfo and reload the default TR/TRerr table. The compute button then reads that table back
' through GetC1CompsParamFromPannel and writes the derived values into the TRerrInput boxes.
#Region "Imports"

Imports ELSALIN.CDeviceJUST868

Imports CSeCommons.CInterfaces
Imports SEUTILS


Imports ELSALIN.ELSALIN_globals
Imports System.ComponentModel

#End Region ' Imports

Partial Public Class frmJUST868_ManageInstall
    Inherits Form

#Region "Timers"

	''' <summary>
	''' Countdown per associazione
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub tmrWaitAssociation_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrWaitAssociation.Tick

        ' Counts down by 1000 per tick. The label shows the remaining value divided by 1000, so
        ' 30000 becomes 29000 and displays "29" followed by the localized suffix. The "/" operator
        ' always divides in floating point, so a value that is not a multiple of 1000, such as
        ' 2500, would display a fraction such as 1.5.
        m_AssociationDuration -= 1000
        lblAssociationSecondsLeft.Text = (m_AssociationDuration / 1000).ToString + MLString.ml_string(857, " secs rimanenti")

    End Sub

#End Region 'Timers

    ''' <summary>
	''' Save on file acquired info for verification purposes
	''' </summary>
	''' <param name="stDeviceInstallInfo"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function FileSave(ByVal stDeviceInstallInfo As t_JUST868_INSTALLATION) As Boolean

		' Stays False unless serialization completes without an exception, so callers can treat
		' False as "no file written".
		Dim boRetVal As Boolean

        Dim theCUtils As New CUtils

		Try

            Dim strFileExt As String = JUST868_INSTALL_FILE_EXT
            Dim strFilename As String

			Dim strTotalFilename As String
            ' The name takes the form DEVICE_INSTALLED_<model>_SN<trimmed
            ' serial>_<yyMMddHHmmss>.<ext>. A serial of " 123 " therefore contributes "_SN123_".
            strFilename = "DEVICE_INSTALLED_"
            strFilename &= CSeCommons.CDevice.GetModelNameFromDTF(stDeviceInstallInfo.stDeviceDescriptor.DeviceFamily, stDeviceInstallInfo.stDeviceDescriptor.DeviceType, stDeviceInstallInfo.stDeviceDescriptor.DeviceModel)
            strFilename &= "_SN" & Trim(stDeviceInstallInfo.stDeviceDescriptor.SerialNumber) & "_"
            ' The timestamp resolves only to the second, so two saves for the same device within
            ' one second produce the same file name.
            strFilename &= Format(Now, "yyMMddHHmmss")
            strFilename &= "." & strFileExt

            ConsoleMessage("Filename: " & strFilename)

            strTotalFilename = System.IO.Path.Combine(DefaultDataFolder, strFilename)

            ' FileMode.OpenOrCreate does not truncate an existing file. Deleting first ensures
            ' that a shorter new record cannot leave trailing bytes from an older, longer one.
            If System.IO.File.Exists(strTotalFilename) Then
                System.IO.File.Delete(strTotalFilename)
            End If

            ' Using closes the stream even when Serialize throws. The exception then reaches the
            ' Catch, which logs it and returns False.
            Using f As System.IO.Stream = System.IO.File.Open(strTotalFilename, System.IO.FileMode.OpenOrCreate)

                ' Serializzazione binary formatter
                Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()

                '' Serializzazione negli stream
                formatter.Serialize(f, stDeviceInstallInfo)

            End Using

			' Reached only after the whole structure graph has been serialized. BinaryFormatter
			' throws if any part of it is not serializable.
			boRetVal = True

		Catch ex As Exception
			g_CTraceLog.TraceException(ex, True)
			boRetVal = False
		End Try

		Return boRetVal
	End Function

	' -------------------------------------------------------------
	' Definisce i valori del pannello come campo meter
	' -------------------------------------------------------------
	Private Sub PopulateDevicePannel(ByVal DeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, ByVal forecolor As Color)

        Dim theCUtils As New CUtils

        ' Unlike FileSave, this passes m_Brand to the model-name lookup, so the name on screen may
        ' differ from the one used in the saved file name.
        Dim strDeviceModel As String = CSeCommons.CDevice.GetModelNameFromDTF(DeviceDescriptor.DeviceFamily, DeviceDescriptor.DeviceType, DeviceDescriptor.DeviceModel, Me.m_Brand)

		lblDeviceModel.Text = strDeviceModel
        ' The firmware text depends on both the descriptor and the model name just resolved, so
        ' the model must be computed first.
        lblFirmwareVersion.Text = GetMaskedFirmwarePatchAsString(DeviceDescriptor, strDeviceModel)
		lblSerialNumber.Text = Trim(DeviceDescriptor.SerialNumber)
        lblDeviceModel.ForeColor = forecolor
        lblFirmwareVersion.ForeColor = forecolor
        lblSerialNumber.ForeColor = forecolor

    End Sub

    Private Sub cboInterfaceList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboInterfaceList.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected. This guard keeps -1 from being used as an
        ' index into PortList.
        If cboInterfaceList.SelectedIndex = -1 Then
            Exit Sub
        End If

        Dim strPortName As String
        ' Assumes the combo box items are in the same order as m_ComList.PortList, since the same
        ' index selects from both.
        strPortName = Me.m_ComList.PortList(cboInterfaceList.SelectedIndex)
    End Sub

    Private Sub buttJUST_Install_ShowLog_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles buttShowLog.LinkClicked
        ' Opens a modal log viewer for the log file of the current installation session.
        ShowCurrentLogFile(m_CurrentLogFile)
    End Sub

    Private Sub ShowCurrentLogFile(ByVal filename As String)
        ' The viewer receives the current interface, this form, and the descriptor of the device
        ' being installed, so it can show the log in that device's context.
        Dim frmShowWANLog As New frmShowLogFile(Me.m_CInterface, Me)
        frmShowWANLog.SourceFilename = m_CurrentLogFile
        frmShowWANLog.DeviceDescriptor = Me.m_stDeviceInstallInfo.stDeviceDescriptor
        frmShowWANLog.ShowDialog()
    End Sub

    Private Sub buttCloseOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttCloseOK.Click
        'Stop any ongoing operation
        If Not IsNothing(Me.m_CInterface) Then
            ' Raises the interface's stop flag so that any action in progress can stop before the
            ' form closes.
            Me.m_CInterface.StopCurrentAction = True
        End If
        ' Force awaiting devices to stop listening
        Stop_InstallationInfoPannel()
        ' Set Dialog result and Close
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' DialogResult is set to OK before Close, so a caller using ShowDialog sees OK rather than
        ' Cancel.
        Me.Close()
    End Sub


    ''' <summary>
    ''' Setta modalità di sola lettura. Mette i componenti in modalità sola lettura o scrivibile a seconda del parametro
    ''' ricevuto.
    ''' </summary>
    ''' <param name="boEditMode">se TRUE le caselle sono scrivibili con sfondo bianco, altrimenti in sola lettura con sfondo grigio</param>
    ''' <returns></returns>
    ''' <remarks>Routine di inizializzazione</remarks>
    Private Function SetEditMode(ByVal boEditMode As Boolean) As Boolean
        ' Returns the Boolean default, False, because nothing assigns it.
        Dim boRetVal As Boolean

        Dim BorderStyle_ As BorderStyle = BorderStyle.Fixed3D
        Dim backcolor As Color
        Dim ReadOnlyMode As Boolean

        ' Both branches use Fixed3D. Only the background colour (white or light grey) and ReadOnly
        ' differ between edit and view mode.
        If boEditMode Then
            BorderStyle_ = BorderStyle.Fixed3D
            backcolor = Color.White
            ReadOnlyMode = False
        Else
            BorderStyle_ = BorderStyle.Fixed3D
            backcolor = Color.LightGray
            ReadOnlyMode = True
        End If

        'Radiator Input Pannel
        Me.grpInstallInfo.Enabled = True
        Me.txtRadiatorName.BorderStyle = BorderStyle_
        Me.txtUnitCostCode.BorderStyle = BorderStyle_
        Me.txtRadiatorName.BorderStyle = BorderStyle_
        Me.txtRadiatorIndex.BorderStyle = BorderStyle_

        Me.txtRadiator_EXP.BorderStyle = BorderStyle_
        Me.txtRadiator_Kc1.BorderStyle = BorderStyle_
        Me.txtRadiator_Kc2.BorderStyle = BorderStyle_
        Me.txtRadiator_Kq60.BorderStyle = BorderStyle_

        Me.txtWrite_Radio_CH.BorderStyle = BorderStyle_
        Me.txtWrite_Radio_ID.BorderStyle = BorderStyle_
        Me.txtWrite_Radio_NA.BorderStyle = BorderStyle_
        Me.txtWrite_Radio_PL.BorderStyle = BorderStyle_

        Me.txtInstallerCode.BorderStyle = BorderStyle_

        Me.txtRadiatorName.BackColor = backcolor
        Me.txtUnitCostCode.BackColor = backcolor
        Me.txtRadiatorName.BackColor = backcolor
        Me.txtRadiatorIndex.BackColor = backcolor

        Me.txtRadiator_EXP.BackColor = backcolor
        Me.txtRadiator_Kc1.BackColor = backcolor
        Me.txtRadiator_Kc2.BackColor = backcolor
        Me.txtRadiator_Kq60.BackColor = backcolor

        Me.txtWrite_Radio_CH.BackColor = backcolor
        Me.txtWrite_Radio_ID.BackColor = backcolor
        Me.txtWrite_Radio_NA.BackColor = backcolor
        Me.txtWrite_Radio_PL.BackColor = backcolor
        Me.txtInstallerCode.BackColor = backcolor

        Me.txtRadiatorName.ReadOnly = ReadOnlyMode
        Me.txtUnitCostCode.ReadOnly = ReadOnlyMode
        Me.txtRadiatorName.ReadOnly = ReadOnlyMode
        Me.txtRadiatorIndex.ReadOnly = ReadOnlyMode

        Me.txtRadiator_EXP.ReadOnly = ReadOnlyMode
        Me.txtRadiator_Kc1.ReadOnly = ReadOnlyMode
        Me.txtRadiator_Kc2.ReadOnly = ReadOnlyMode
        Me.txtRadiator_Kq60.ReadOnly = ReadOnlyMode

        Me.txtWrite_Radio_CH.ReadOnly = ReadOnlyMode
        Me.txtWrite_Radio_ID.ReadOnly = ReadOnlyMode
        Me.txtWrite_Radio_NA.ReadOnly = ReadOnlyMode
        Me.txtWrite_Radio_PL.ReadOnly = ReadOnlyMode

        Me.txtInstallerCode.ReadOnly = ReadOnlyMode

        ' Date pickers have no ReadOnly property, so Enabled is used to lock them outside edit
        ' mode.
        Me.dtpResetDate.Enabled = boEditMode
        Me.dtpInstallDate.Enabled = boEditMode

        ' Advanced Options Pannel
        Me.grpAdvancedOptions.Visible = boEditMode
        Me.grpAdvancedOptions.Enabled = True
        ' Compensation panel
        Me.grpC1comp.Visible = boEditMode
        Me.grpC1comp.Enabled = True
        ' setting C1 compensations factors
        Me.txtBuildingPassword.BackColor = backcolor
        Me.txtBuildingPassword.ReadOnly = ReadOnlyMode
        ' Covers only TextBoxes placed directly in grpC1comp, which includes the TR, TRerr and
        ' TRerrInput columns. Boxes nested inside a child container of the group would not be
        ' reached.
        For Each ctr As Control In Me.grpC1comp.Controls
            If TypeOf ctr Is TextBox Then
                Dim txt As TextBox = CType(ctr, TextBox)
                txt.BackColor = backcolor
                txt.ReadOnly = ReadOnlyMode
                txt.BorderStyle = BorderStyle_
            End If
        Next
        ' update consumption
        Me.txtUpdatedHeatConsumption.BackColor = backcolor
        Me.txtUpdatedHeatConsumption.ReadOnly = ReadOnlyMode

        Return boRetVal

    End Function

    Private Sub tlbuttEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlbuttEdit.Click
        ' The toggle state of the toolbar button selects the mode: checked means editable,
        ' unchecked means read-only. The device panel and the green labels are set the same way in
        ' both cases.
        SetEditMode(tlbuttEdit.Checked)
        Me.panDetectedDevice.Enabled = True
        Me.lblSerialNumber.ForeColor = Color.Green
        Me.Label57.ForeColor = Color.Green
    End Sub

    Private Sub lblShowConfigBefore_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblShowConfigBefore.LinkClicked
        Dim configview As New frmJUST868_showConfig(Me.m_CInterface, Me)

        ' boPreset marks whether the configuration was read before writing. Without it, the viewer
        ' would be given an empty table, so a message is shown instead.
        If Me.m_stDeviceInstallInfo.stConfigurationBefore.boPreset Then
            configview.DeviceDescriptor = Me.m_stDeviceInstallInfo.stDeviceDescriptor
            configview.ConfigurationTable = Me.m_stDeviceInstallInfo.stConfigurationBefore
            configview.SourceFilename = Me.m_CurrentLogFile
            ' Show, not ShowDialog, so the configuration viewer stays open alongside this form.
            configview.Show()
        Else
            ConsoleMessage("Non è stato eseguito il backup della configurazione, funzione non disponibile", True)
        End If

    End Sub

    Private Sub lblShowConfigAfter_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblShowConfigAfter.LinkClicked
        Dim configview As New frmJUST868_showConfig(Me.m_CInterface, Me)
        configview.DeviceDescriptor = Me.m_stDeviceInstallInfo.stDeviceDescriptor
        ' Unlike the "before" link, this does not check boPreset, so it opens even if no
        ' configuration has been written yet.
        configview.ConfigurationTable = Me.m_stDeviceInstallInfo.stConfigurationWritten
        configview.SourceFilename = Me.m_CurrentLogFile
        configview.Show()
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbShowLog.Click
        ' Opens the global trace-log form, owned by this form.
        g_CTraceLog.OpenFormTraceLog(Me)
    End Sub

    Private Function ExecuteWakeUpDevice() As Boolean
        Dim boRetVal As Boolean

        ' &HFFFF is kept as the node ID whenever serial-number wake-up is selected. It is replaced
        ' only when the node-ID radio is checked and the text parses.
        Dim u16NodeId As UInt16 = &HFFFF
        Dim u16SerialNumber As UInt16
        Dim u16PanId As UInt16
        Dim u08Channel As Byte

        If rdbWORuseNodeID.Checked Then
            If Not CUtils.ConvertString2Uint16(txtWORNodeID.Text, u16NodeId) Then
                MessageBox.Show(MLString.ml_string(1389, "NID di risveglio non valido"))
                Return False
            End If
        End If
        ' Stored in the field because the wake-up call below reads it from there.
        m_u16WorDeviceNodeID = u16NodeId

        ' The PAN ID is parsed with the node-ID converter. The function returns False and does not
        ' attempt wake-up if either the PAN ID or the channel is invalid.
        If Not CUtils.ConvertString2NodeId(txtWORPanID.Text, u16PanId) Then
            MessageBox.Show(MLString.ml_string(1210, "Invalid PanID Value"), m_ApplicationName)
            boRetVal = False
            Return False
        End If
        If Not CUtils.ConvertStringToByteValue(txtWORCH.Text, u08Channel) Then
            MessageBox.Show(MLString.ml_string(1211, "Invalid Channel Value"), m_ApplicationName)
            boRetVal = False
            Return False
        End If

        ' Passes the serial number, node ID, password, PAN ID and channel from the wake-up panel,
        ' and lblStatus for progress text. A False result means the device was not reached, and
        ' the status label reports it.
        boRetVal = m_CInterface.Execute_WakeUpFromSerialNumber(AllowWakeupOnSerialNumber, _
                                                               txtWORSerialNumber.Text, _
                                                               m_u16WorDeviceNodeID, _
                                                               False, False, _
                                                               txtWORPassword.Text, _
                                                               False, False, _
                                                               u16PanId, _
                                                               u08Channel, 8, 8, _
                                                               lblStatus)

        If Not boRetVal Then
            ConsoleMessage("Accedi a Dispositivo....SN non trovato", False, lblStatus)
            Return False
        End If

        Return True

    End Function


    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblShowStatus.LinkClicked

        ' Builds a read-info record from the stored descriptor and the status captured before
        ' installation, then shows it modally. An empty SourceFilename is passed rather than the
        ' session log.
        Dim frmShowStatus As New frmJUST868_showStatus(Me.m_CInterface, g_MODE_SUPERUSER, g_MODE_DEBUG, Me)


        Dim DeviceStatus As New CDeviceJUST868.t_JUST868_INFO_READ

        DeviceStatus.stDeviceDescriptor = m_stDeviceInstallInfo.stDeviceDescriptor
        DeviceStatus.stStatus = m_stDeviceInstallInfo.stStatusBefore

        frmShowStatus.DeviceInfoRead = DeviceStatus
        frmShowStatus.SourceFilename = ""
        frmShowStatus.ShowDialog()


    End Sub

    Private Sub robUseRadioWakeUp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rboUseRadioWakeUp.CheckedChanged
        ' CheckedChanged also fires on the radio being unchecked. Acting only when Checked is True
        ' lets each radio of the pair set the group's visibility without the two handlers
        ' overriding each other.
        If rboUseRadioWakeUp.Checked Then
            Me.grpRadioWakeupRadioInfo.Visible = True
        End If
    End Sub

    Private Sub robUseAssociation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rboUseAssociation.CheckedChanged
        If Me.rboUseAssociation.Checked Then
            Me.grpRadioWakeupRadioInfo.Visible = False
        End If
    End Sub

    Private Sub rdbWORuseNodeID_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbWORuseNodeID.CheckedChanged
        ' Shows exactly one of the node-ID or serial-number boxes, matching the radio selected.
        ' ExecuteWakeUpDevice reads the node ID only when this radio is checked.
        If rdbWORuseNodeID.Checked Then
            txtWORNodeID.Visible = True
            txtWORSerialNumber.Visible = False
        End If

    End Sub

    Private Sub rdbWORuseSerial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbWORuseSerial.CheckedChanged
        If rdbWORuseSerial.Checked Then
            txtWORNodeID.Visible = False
            txtWORSerialNumber.Visible = True
        End If
    End Sub

    Private Sub grpC1comp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grpC1comp.Enter

    End Sub

    ''' <summary>
    ''' All three C1 mode handlers share this body. Each one derives the mode from whichever radio
    ''' is checked, not from the sender. When switching, the radio being unchecked and the one being
    ''' checked both fire, so the table is reloaded twice with the same result. If no radio is
    ''' checked, the stored mode is left unchanged.
    ''' </summary>
    Private Sub rdbC1Comp_Normalized_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbC1Comp_Normalized.CheckedChanged
        If rdbC1Comp_None.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.NONE
        ElseIf rdbC1Comp_Normalized.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.NORMALIZED_1
        ElseIf rdbC1Comp_AbsoluteHLK.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.ABSOLUTE_HLK
        End If
        Load_C1_CompensationTable(Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode)
    End Sub

    ''' <summary>
    ''' Overwrites the TR and TRerr boxes with the defaults for the given mode. Any values typed
    ''' into those boxes are lost when the mode changes. The return value is always False because
    ''' nothing assigns boRetVal.
    ''' </summary>
    Private Function Load_C1_CompensationTable(ByVal C1comp_TRcorrMode As CDeviceJUST868.E_C1CompMode) As Boolean
        Dim boRetVal As Boolean

        ' The TR points 0, 32, 55, 80 and 110 are the same in every mode; only the TRerr column
        ' differs. Nonzero defaults are parsed with the invariant culture; ToString uses the
        ' current culture.
        Select Case C1comp_TRcorrMode
            Case E_C1CompMode.NONE
                With Me
                    Me.txtC1_CompsTR_0.Text = Single.Parse("0.0").ToString
                    Me.txtC1_CompsTR_1.Text = Single.Parse("32.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTR_2.Text = Single.Parse("55.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTR_3.Text = Single.Parse("80.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTR_4.Text = Single.Parse("110.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTRerr_0.Text = Single.Parse("0.0").ToString
                    Me.txtC1_CompsTRerr_1.Text = Single.Parse("0.0").ToString
                    Me.txtC1_CompsTRerr_2.Text = Single.Parse("0.0").ToString
                    Me.txtC1_CompsTRerr_3.Text = Single.Parse("0.0").ToString
                    Me.txtC1_CompsTRerr_4.Text = Single.Parse("0.0").ToString
                End With

            ' Normalized defaults for the TRerr column: 0.018, 0.018, 0, -0.04 and -0.04.
            Case E_C1CompMode.NORMALIZED_1
                With Me
                    Me.txtC1_CompsTR_0.Text = Single.Parse("0.0").ToString
                    Me.txtC1_CompsTR_1.Text = Single.Parse("32.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTR_2.Text = Single.Parse("55.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTR_3.Text = Single.Parse("80.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTR_4.Text = Single.Parse("110.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTRerr_0.Text = Single.Parse("0.018", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTRerr_1.Text = Single.Parse("0.018", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTRerr_2.Text = Single.Parse("0.00").ToString
                    Me.txtC1_CompsTRerr_3.Text = Single.Parse("-0.04", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTRerr_4.Text = Single.Parse("-0.04", System.Globalization.CultureInfo.InvariantCulture).ToString
                End With

            ' Absolute defaults for the TRerr column: 0.3, 0.3, 0, -0.5 and -0.5. These are larger
            ' than the normalized set and are later copied without scaling.
            Case E_C1CompMode.ABSOLUTE_HLK
                With Me
                    Me.txtC1_CompsTR_0.Text = Single.Parse("0.0").ToString
                    Me.txtC1_CompsTR_1.Text = Single.Parse("32.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTR_2.Text = Single.Parse("55.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTR_3.Text = Single.Parse("80.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTR_4.Text = Single.Parse("110.0", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTRerr_0.Text = Single.Parse("0.3", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTRerr_1.Text = Single.Parse("0.3", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTRerr_2.Text = Single.Parse("0.0").ToString
                    Me.txtC1_CompsTRerr_3.Text = Single.Parse("-0.5", System.Globalization.CultureInfo.InvariantCulture).ToString
                    Me.txtC1_CompsTRerr_4.Text = Single.Parse("-0.5", System.Globalization.CultureInfo.InvariantCulture).ToString
                End With
        End Select

        Return boRetVal

    End Function


    Private Sub rdbC1Comp_None_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbC1Comp_None.CheckedChanged
        If rdbC1Comp_None.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.NONE
        ElseIf rdbC1Comp_Normalized.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.NORMALIZED_1
        ElseIf rdbC1Comp_AbsoluteHLK.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.ABSOLUTE_HLK
        End If
        Load_C1_CompensationTable(m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode)
    End Sub

    Private Sub rdbC1Comp_AbsoluteHLK_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbC1Comp_AbsoluteHLK.CheckedChanged
        If rdbC1Comp_None.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.NONE
        ElseIf rdbC1Comp_Normalized.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.NORMALIZED_1
        ElseIf rdbC1Comp_AbsoluteHLK.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.ABSOLUTE_HLK
        End If
        Load_C1_CompensationTable(m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode)
    End Sub

	Private Sub buttComputeC1Comps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttComputeC1Comps.Click
        ' Re-reads the radios before computing, so the current selection is used even if the
        ' stored mode was not updated.
        If rdbC1Comp_None.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.NONE
        ElseIf rdbC1Comp_Normalized.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.NORMALIZED_1
        ElseIf rdbC1Comp_AbsoluteHLK.Checked Then
            Me.m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = E_C1CompMode.ABSOLUTE_HLK
        End If
        ComputeC1CompensationFactors(m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode)
    End Sub

	Private Function ComputeC1CompensationFactors(ByVal CompMode As E_C1CompMode) As Boolean
		Dim boRetVal As Boolean

		' Filled from the panel's table. The code below reads indices 0 to 4, so it needs at least
		' five entries whenever the mode is not NONE.
		Dim listOfC1CompsTRerr As New List(Of CDeviceJUST868.t_C1comp_TRcorr)

		' If the panel values cannot be read, nothing in the input column changes and the function
		' returns False.
		If Not GetC1CompsParamFromPannel(listOfC1CompsTRerr) Then
            ConsoleMessage(MLString.ml_string(1276, "parametri di compensazione non validi"), True, lblStatus)
			boRetVal = False
		Else

			Select Case CompMode
				Case E_C1CompMode.NONE
					' With no compensation, the input column is simply zeroed and the table values
					' are ignored.
					Me.txtC1_CompsTRerrInput_0.Text = Single.Parse("0.0").ToString
					Me.txtC1_CompsTRerrInput_1.Text = Single.Parse("0.0").ToString
					Me.txtC1_CompsTRerrInput_2.Text = Single.Parse("0.0").ToString
					Me.txtC1_CompsTRerrInput_3.Text = Single.Parse("0.0").ToString
					Me.txtC1_CompsTRerrInput_4.Text = Single.Parse("0.0").ToString

				Case E_C1CompMode.NORMALIZED_1
					Dim Kq As Single
					' Leggo i parametri di alimentazione
					If Not CUtils.ConvertStringToFloat(Me.txtRadiator_Kq60.Text, Kq) Then
                        ConsoleMessage(MLString.ml_string(1269, "Kq non è un valore valido"), True, lblStatus)
						boRetVal = False
						Return boRetVal
					End If

                    Dim Exp As Single
					If Not CUtils.ConvertStringToFloat(Me.txtRadiator_EXP.Text, Exp) Then
                        ConsoleMessage(MLString.ml_string(1271, "Exp non è un valore valido"), True, lblStatus)
						boRetVal = False
						Return boRetVal
					End If

					Dim Kc1 As Single
					If Not CUtils.ConvertStringToFloat(Me.txtRadiator_Kc1.Text, Kc1) Then
                        ConsoleMessage(MLString.ml_string(1273, "Kc1 non è un numero"), True, lblStatus)
						boRetVal = False
						Return boRetVal
					End If

					' fk = Kq·(50/60)^Exp and fTscal = 1 − (1/Kc1)^(1/Exp), computed in Double and
					' narrowed to Single. For example, Kq=1, Exp=1 and Kc1=2 give fk≈0.8333 and
					' fTscal=0.5. A TRerr of -0.04 then becomes -0.04·0.8333·0.5 ≈ -0.0167, shown
					' as "-0.017".
					Dim fk As Single = CSng(Kq * (50 / 60) ^ Exp)
					Dim fTscal As Single = CSng(1 - (1 / Kc1) ^ (1 / Exp))

					' Each of the five TRerr values is scaled by the same fk·fTscal product and
					' formatted to three decimals in the current culture.
					Me.txtC1_CompsTRerrInput_0.Text = (listOfC1CompsTRerr(0).fTRerr * fk * fTscal).ToString("0.000")
					Me.txtC1_CompsTRerrInput_1.Text = (listOfC1CompsTRerr(1).fTRerr * fk * fTscal).ToString("0.000")
					Me.txtC1_CompsTRerrInput_2.Text = (listOfC1CompsTRerr(2).fTRerr * fk * fTscal).ToString("0.000")
					Me.txtC1_CompsTRerrInput_3.Text = (listOfC1CompsTRerr(3).fTRerr * fk * fTscal).ToString("0.000")
					Me.txtC1_CompsTRerrInput_4.Text = (listOfC1CompsTRerr(4).fTRerr * fk * fTscal).ToString("0.000")

				Case E_C1CompMode.ABSOLUTE_HLK
					' Absolute mode copies the TRerr values unscaled, rounded to two decimals. A
					' table value of 0.3 therefore appears as "0.30".
					Me.txtC1_CompsTRerrInput_0.Text = listOfC1CompsTRerr(0).fTRerr.ToString("0.00")
					Me.txtC1_CompsTRerrInput_1.Text = listOfC1CompsTRerr(1).fTRerr.ToString("0.00")
					Me.txtC1_CompsTRerrInput_2.Text = listOfC1CompsTRerr(2).fTRerr.ToString("0.00")
					Me.txtC1_CompsTRerrInput_3.Text = listOfC1CompsTRerr(3).fTRerr.ToString("0.00")
					Me.txtC1_CompsTRerrInput_4.Text = listOfC1CompsTRerr(4).fTRerr.ToString("0.00")

			End Select

			' Reached only when every conversion succeeded and the input column has been written.
			boRetVal = True
		End If

		Return boRetVal
	End Function

	Private Sub chkEnableSummerSwitchOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableSummerSwitchOff.CheckedChanged
		' Both summer date pickers follow the checkbox. The flag stored for later use is the same
		' checked state.
		Me.dtpSummerEnd.Enabled = chkEnableSummerSwitchOff.Checked
		Me.dtpSummerStart.Enabled = chkEnableSummerSwitchOff.Checked
		m_boActivateSummerProtection = chkEnableSummerSwitchOff.Checked
	End Sub

	Private Sub cboDisplayUpdateValue_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDisplayUpdateValue.SelectedIndexChanged
        ' Requires every item to convert with CInt so it can be compared with the display-update
        ' enum. Only FORCE_TARGET_VALUE shows the target box and makes it writable; any other mode
        ' just hides it.
        If CInt(cboDisplayUpdateValue.SelectedItem) = e_DISPLAY_UPDATE_MODE.FORCE_TARGET_VALUE Then
            txtUpdatedHeatConsumption.Enabled = True
            txtUpdatedHeatConsumption.ReadOnly = False
            txtUpdatedHeatConsumption.Visible = True
        Else
            txtUpdatedHeatConsumption.Visible = False
        End If
	End Sub

    Private Sub cboExpectedDeviceModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboExpectedDeviceModel.SelectedIndexChanged
        ' Comparison is by enum name, so the combo items must be the exact ToString text of
        ' e_SUPPORTED_DEVICES values. SelectedItem must not be Nothing when this runs, or ToString
        ' throws.
        Dim selecteditem As String = cboExpectedDeviceModel.SelectedItem.ToString
        ' This device is a GIUSTO_N100 only
        chkEnableSpontaneousTrasmission.Enabled = (selecteditem = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100N.ToString _
                                                   OrElse selecteditem = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100NE.ToString _
                                                   OrElse selecteditem = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100N2.ToString _
                                                    OrElse selecteditem = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100N2E.ToString)

    End Sub

    Private Sub chkEnableSpontaneousTrasmission_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableSpontaneousTrasmission.CheckedChanged
        ' The spontaneous-transmission settings can be edited only while the checkbox is ticked.
        ' Disabling the checkbox above does not untick it by itself.
        pnlSpontaneousTrasmission.Enabled = chkEnableSpontaneousTrasmission.Checked
    End Sub

#Region "Class Constructor"

	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
	End Sub

#End Region


End Class
