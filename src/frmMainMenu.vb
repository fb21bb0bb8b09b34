Imports CSeCommons
Imports SEUTILS

''' <summary>
''' Main menu: one button for each entry-point form, each shown modal with this form as caller.
''' The modes are taken from the globals when the menu is built, because some constructors (e.g.
''' frm100R_RemoveFailures) switch the globals off.
''' </summary>
Public Class frmMainMenu

    ''' <summary>
    ''' Field initializers run when the menu is constructed, so these keep the mode values from
    ''' before any form opened from here changes the globals.
    ''' </summary>
    Private ReadOnly m_SuperUser As Boolean = ELSALIN_globals.g_MODE_SUPERUSER
    Private ReadOnly m_Debug As Boolean = ELSALIN_globals.g_MODE_DEBUG

    Private Sub frmMainMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '' Measure restore only for the super user, or in debug
        btn100RRestore.Visible = m_SuperUser Or m_Debug
    End Sub

    ''' <summary>
    ''' Every read form gets the captured modes and this menu as caller, and the button chooses the
    ''' brand.
    ''' </summary>
    Private Function NewManageRead(ByVal brand As CDevice.brand) As frmJUST868_ManageRead
        Dim f As New frmJUST868_ManageRead(Me, m_SuperUser, m_Debug, False, brand)
        ' The constructor does not create the read folder; the setter does.
        f.DefaultDataFolder = f.DefaultDataFolder
        f.AllowShowLog = True
        Return f
    End Function

    ''' <summary>
    ''' The four power-save values come from this menu's numeric boxes. CByte throws if a box holds
    ''' a value outside 0-255.
    ''' </summary>
    Private Function NewManageInstall(ByVal brand As CDevice.brand) As frmJUST868_ManageInstall
        Dim f As New frmJUST868_ManageInstall(Me, m_SuperUser, m_Debug, brand)
        ' Load fills the panel from InstallationInfo, so it must be set before showing.
        Dim info As CDeviceJUST868.t_JUST868_CONFIG_INFO = f.NewInstallInfo
        '' Awakening configuration of the power-save allocators, from the group "Dispositivi" (0 = not set)
        info.uAwakeningHH = CByte(nudAwakeningHH.Value)
        info.uSleepyHH = CByte(nudSleepyHH.Value)
        info.uNumAwakeningDDs = CByte(nudNumAwakeningDDs.Value)
        info.uSleepyDD = CByte(nudSleepyDD.Value)
        ' The edited copy is assigned back through the property, so the form receives all four
        ' values together.
        f.InstallationInfo = info
        f.AllowShowLog = True
        Return f
    End Function

    '' A form closed after ShowDialog is not disposed: dispose it here, once its pending messages are handled
    Private Sub ShowAndDispose(ByVal f As Form)
        f.ShowDialog(Me)
        Application.DoEvents()
        f.Dispose()
    End Sub

    Private Sub btnRead_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRead.Click, btnReadConto.Click
        ' btnReadConto selects CONTO, and every other sender selects GIUSTO.
        ShowAndDispose(NewManageRead(If(sender Is btnReadConto, CDevice.brand.CONTO, CDevice.brand.GIUSTO)))
    End Sub

    Private Sub btnOpenRead_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpenRead.Click
        Using dlg As New OpenFileDialog
            dlg.Filter = "Letture (*.gRd)|*.gRd"
            ' The read form is built for GIUSTO only and handed straight to OpenFile with True; it
            ' does not go through ShowAndDispose.
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then NewManageRead(CDevice.brand.GIUSTO).OpenFile(dlg.FileName, True)
        End Using
    End Sub

    Private Sub btnBatchRead_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBatchRead.Click
        Dim d As New dlgDevicesList
        Dim pan, ch As Byte
        If d.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
        ' PAN and channel must both parse as bytes, and either failure stops before any form is
        ' created.
        If Not CUtils.ConvertStringToByteValue(d.GetPanId, pan) OrElse Not CUtils.ConvertStringToByteValue(d.GetChId, ch) Then
            MessageBox.Show("PAN o canale non validi", btnBatchRead.Text)
            Return
        End If
        ' Serial numbers, PAN, channel and password come from the device-list dialog, and the
        ' automatic and multiple-reading flags are set before the form is shown.
        Dim f As frmJUST868_ManageRead = NewManageRead(CDevice.brand.GIUSTO)
        f.SerialNumbers = d.GetListSerialNumber
        f.Radio_Pan = pan
        f.Radio_Channel = ch
        f.BuildingPassword = d.GetBuildingPasword
        f.ExecuteAutomaticRead = True
        f.ExecuteMultipleReading = True
        '' Load hides the form for the batch; changing these in Load makes Mono rebuild the window and run Load again
        f.ShowInTaskbar = False
        f.Opacity = 0
        f.MaximizeBox = False
        ShowAndDispose(f)
        ' Results are read from the form object after it is disposed, and a missing dictionary
        ' counts as zero. Example: 3 of 5 serial numbers read gives "Letture riuscite: 3/5"
        ' followed by the three keys, one per line.
        Dim read As New List(Of String)
        If f.GetReadingDict IsNot Nothing Then read.AddRange(f.GetReadingDict.Keys)
        MessageBox.Show("Letture riuscite: " & read.Count & "/" & d.GetListSerialNumber.Count & vbNewLine & String.Join(vbNewLine, read), btnBatchRead.Text)
    End Sub

    Private Sub btnInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInstall.Click, btnInstallConto.Click
        ' btnInstallConto selects SAVE_ENERGY, not CONTO as in btnRead_Click.
        Dim f As frmJUST868_ManageInstall = NewManageInstall(If(sender Is btnInstallConto, CDevice.brand.SAVE_ENERGY, CDevice.brand.GIUSTO))
        f.AllowEdit = True
        f.AllowShowArchive = True
        ShowAndDispose(f)
    End Sub

    Private Sub btnConsumption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConsumption.Click
        Dim f As frmJUST868_ManageInstall = NewManageInstall(CDevice.brand.GIUSTO)
        f.OnlyDonwloadConsumption = True
        ShowAndDispose(f)
        '' The form leaves the consumption read to its caller
        If f.GetInstallationStatus Then
            ' The dated line appears only when Force_ReadRequestDate is set; the current
            ' consumption line always appears.
            MessageBox.Show(If(f.Force_ReadRequestDate, "Consumo al " & f.PreParamRequestConsumptionDate.ToShortDateString & ": " & f.PreParamRequestConsumptionValue & " (rettificato " & f.PreParamRequestConsumptionValue_Retified & ")" & vbNewLine, "") & _
                            "Consumo attuale: " & f.PreParamActualConsumptionValue & " (rettificato " & f.PreParamActualConsumptionValue_Retified & ")", btnConsumption.Text)
        End If
    End Sub

    Private Sub btnFactoryRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFactoryRestore.Click
        '' The minimal panel hides the wake-up fields: the wake-up data come from the radio dialog
        Dim r As New frmRadioConfig
        If r.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
        Dim f As frmJUST868_ManageInstall = NewManageInstall(CDevice.brand.GIUSTO)
        f.ForceFactoryRestore = True
        f.ShowMinimalPannel = True
        ' Node-address mode sets the radio button and the NID; any other mode passes the serial
        ' number.
        If r.WakeupMode = CDevice868.e_TC_WAKEUP_FROM_WOR_TYPE.BY_NODE_ADDRESS Then
            f.rdbWORuseNodeID.Checked = True
            f.DeviceNodeID = r.NID
        Else
            f.SerialNumber = r.SerialNumber
        End If
        f.Radio_Pan = r.Pan
        f.Radio_Channel = r.Channel
        f.BuildingPassword = r.DevicePassword
        ' Only ever switched on here; otherwise the form keeps its own value.
        If r.UseFactoryRestorePassword Then f.UseFactoryRestorePassword = True
        ShowAndDispose(f)
    End Sub

    Private Sub btn100R_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn100RClear.Click, btn100RRestore.Click
        Dim f As New frm100R_RemoveFailures(Me)
        ' One handler serves both buttons, with restore mode only for btn100RRestore.
        f.BackupMeasuresMode = (sender Is btn100RRestore)
        f.AllowShowLog = True
        ShowAndDispose(f)
    End Sub

    Private Sub btnRadioRead_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRadioRead.Click
        Dim r As New frmRadioConfig
        If r.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
        Dim f As frmJUST868_ManageRead = NewManageRead(CDevice.brand.GIUSTO)
        If r.WakeupMode = CDevice868.e_TC_WAKEUP_FROM_WOR_TYPE.BY_NODE_ADDRESS Then
            f.rdbWORuseNodeID.Checked = True
            f.DeviceNodeID = r.NID
        Else
            f.SerialNumber = r.SerialNumber
        End If
        f.Radio_Pan = r.Pan
        f.Radio_Channel = r.Channel
        f.BuildingPassword = r.DevicePassword
        ' Unlike the batch read, only the automatic flag is set, for the single device chosen in
        ' the dialog.
        f.ExecuteAutomaticRead = True
        ShowAndDispose(f)
    End Sub

    Private Sub btnRadioInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRadioInstall.Click
        Dim w As New frmGIUSTO_SelectWORInfo
        If w.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return
        Dim f As frmJUST868_ManageInstall = NewManageInstall(CDevice.brand.GIUSTO)
        ' This dialog uses a different wake-up enum value from frmRadioConfig and also supplies
        ' the base ID.
        If w.WakeupMode = CDevice868.e_TC_WAKEUP_FROM_WOR_TYPE.TC_WAKEUP_FROM_WOR_NodeID Then
            f.rdbWORuseNodeID.Checked = True
            f.DeviceNodeID = w.u16NodeId
        Else
            f.SerialNumber = w.SerialNumber
        End If
        f.Radio_Pan = w.u8Na
        f.Radio_Channel = w.u8Ch
        f.Radio_BaseID = w.u16MyAddr
        ShowAndDispose(f)
    End Sub

    Private Sub btnErrorCodes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnErrorCodes.Click
        ShowAndDispose(New dlgErrorCode())
    End Sub

    Private Sub btnWalkByFloor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWalkByFloor.Click
        ShowAndDispose(New frmGIUSTO_WalkByFloor())
    End Sub

    Private Sub btnSupported_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSupported.Click
        ' Shows the supported-device text in a message box titled with the button text.
        MessageBox.Show(CSupportedDevice.GetAllSupportedDevices(), btnSupported.Text)
    End Sub

End Class
