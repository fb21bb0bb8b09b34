' Tests of the install form's options (jobs 12, 14, 15): consumption-only reading, C1 compensation factors and the
' wM-Bus settings of a 100N2, against the device stand-in.
Imports System.Windows.Forms
Imports CSeCommons

Public Class InstallOptionsTests

    Public Sub New()
        ' Beside the test dll: under the runner's -noappdomain, AppDomain.BaseDirectory is the runner's folder.
        DeviceHost.CDeviceHost.Load(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(InstallOptionsTests).Assembly.Location), "devices.txt"))
    End Sub

    ' The form as the menu creates it (frmMainMenu.NewManageInstall), before the caller's own properties.
    Private Shared Function NewInstallForm() As frmJUST868_ManageInstall
        Dim f As New frmJUST868_ManageInstall(Nothing, False, False, CDevice.brand.GIUSTO)
        f.InstallationInfo = f.NewInstallInfo
        Return f
    End Function

    ' Wake-up data the operator types: radio dongle, serial, PAN, channel, building password.
    Private Shared Sub FillWakeUp(f As frmJUST868_ManageInstall, serial As String, password As String)
        f.cboInterfaceList.SelectedIndex = 0  ' COM3, radio dongle
        f.SerialNumber = serial
        f.Radio_Pan = &HA5
        f.Radio_Channel = 1
        f.BuildingPassword = password
    End Sub

    ' The newest .gInst the form saved for this serial number.
    Private Shared Function LoadInstallFile(folder As String, serial As String) As CDeviceJUST868.t_JUST868_INSTALLATION
        Dim file As String = IO.Directory.GetFiles(folder, "DEVICE_INSTALLED_*_SN" & serial & "_*.gInst").OrderBy(Function(x) IO.File.GetLastWriteTime(x)).Last()
        Using s = IO.File.OpenRead(file)
            Return CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(s), CDeviceJUST868.t_JUST868_INSTALLATION)
        End Using
    End Function

    ' Job 12: the menu's "consumption only" button; the operator asks for the consumption of 10 days ago. The panel keeps
    ' the default factors (Kq60 1000, Kc2 1), so the readings are rescaled from the device's factors to those; the menu
    ' shows them when the form closes.
    <Fact>
    Public Sub Consumption_only_reads_requested_and_current_consumption_rescaled_and_saves_them()
        Using d As New DialogAnswerer
            Dim menu As New frmMainMenu
            d.Ignore(menu)
            menu.Show()
            Dim f As frmJUST868_ManageInstall = Nothing
            d.OnDialog = Sub(x)
                             f = DirectCast(x, frmJUST868_ManageInstall)
                             x.BeginInvoke(Sub()
                                               FillWakeUp(f, "00012346", "")
                                               f.dtpReadQueryDay.Checked = True
                                               f.dtpReadQueryDay.Value = Now.AddDays(-10)
                                               f.buttExecute.PerformClick()
                                               f.Close()
                                           End Sub)
                         End Sub
            menu.btnConsumption.PerformClick()

            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.ONLY_DOWNLOAD_MEASURE_OK, f.CauseOfParametrizationFailure)
            Assert.Contains("Lettura Consumi Completata con successo", d.AllText)
            ' devices.txt, 00012346: clock 2026-12-15, so 10 days ago is 2026-12-05, the 5th value of the 2026-12-01 row;
            ' display counter 272; configuration Kq60 1000, Kc2 2.5: factor (1000 / 1000) * (1 / 2.5) = 0.4,
            ' rectified 84.8 and 108.8
            Assert.Equal("Consumo al " & Now.AddDays(-10).ToShortDateString & ": 212 (rettificato 85)" & vbNewLine &
                         "Consumo attuale: 272 (rettificato 109)", d.Messages.Last)
            Dim inst As CDeviceJUST868.t_JUST868_INSTALLATION = LoadInstallFile(f.DefaultDataFolder, "00012346")
            Assert.Equal(212US, inst.stMeasureBefore.stDailyConsumptions.Daily(4))
            Assert.Equal(272US, inst.stStatusBefore.stStatusJUST868.u16CurrentConsumption)
            Assert.Equal(2.5F, inst.stConfigurationBefore.stConfig.Kc2)
            Assert.Equal(1.0F, inst.stInputInfo.Kc2)
            Assert.True(inst.boInstallationResult)
            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.ONLY_DOWNLOAD_MEASURE_OK, inst.CauseOfParametrizationFailure)
            menu.Close()
        End Using
    End Sub

    ' Job 14: in edit mode the operator picks a compensation mode, enters the TRerr column and the radiator data and
    ' presses the compute button; each mode also goes into the install data.
    <Fact>
    Public Sub C1_compensation_modes_compute_zeros_normalized_values_or_copies()
        ' Under the operators' culture, with a decimal comma, the modes' defaults keep their value.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Try
            Using d As New DialogAnswerer
                Dim f As frmJUST868_ManageInstall = NewInstallForm()
                f.AllowEdit = True
                d.Ignore(f)
                f.Show()
                f.tlbuttEdit.PerformClick()
                Dim trErr() As TextBox = {f.txtC1_CompsTRerr_0, f.txtC1_CompsTRerr_1, f.txtC1_CompsTRerr_2, f.txtC1_CompsTRerr_3, f.txtC1_CompsTRerr_4}
                Dim outs() As TextBox = {f.txtC1_CompsTRerrInput_0, f.txtC1_CompsTRerrInput_1, f.txtC1_CompsTRerrInput_2, f.txtC1_CompsTRerrInput_3, f.txtC1_CompsTRerrInput_4}
                Dim typed() As Double = {0.02, 0.01, 0, -0.03, -0.05}
                Dim enter = Sub()
                                For i As Integer = 0 To 4
                                    trErr(i).Text = typed(i).ToString
                                Next
                            End Sub
                f.txtRadiator_Kq60.Text = "850"
                f.txtRadiator_EXP.Text = "1.25"
                f.txtRadiator_Kc1.Text = "1.5"

                ' NORMALIZED_1: the radio loads the mode's default TRerr, the button scales the typed ones
                f.rdbC1Comp_Normalized.Checked = True
                Assert.Equal(CDeviceJUST868.E_C1CompMode.NORMALIZED_1, f.InstallationInfo.C1comp_TRcorrMode)
                Assert.Equal(0.018F.ToString, f.txtC1_CompsTRerr_0.Text)
                enter()
                f.buttComputeC1Comps.PerformClick()
                Dim factor As Double = 850 * (50 / 60) ^ 1.25 * (1 - (1 / 1.5) ^ (1 / 1.25))
                For i As Integer = 0 To 4
                    Assert.Equal((typed(i) * factor).ToString("0.000"), outs(i).Text)
                Next
                Assert.Equal((-9.374).ToString("0.000"), outs(4).Text)   ' -0.05 * 187.479, worked out by hand

                ' ABSOLUTE_HLK: the typed values are copied
                f.rdbC1Comp_AbsoluteHLK.Checked = True
                Assert.Equal(CDeviceJUST868.E_C1CompMode.ABSOLUTE_HLK, f.InstallationInfo.C1comp_TRcorrMode)
                enter()
                f.buttComputeC1Comps.PerformClick()
                For i As Integer = 0 To 4
                    Assert.Equal(typed(i).ToString("0.00"), outs(i).Text)
                Next

                ' NONE: zeros whatever the panel holds
                f.rdbC1Comp_None.Checked = True
                Assert.Equal(CDeviceJUST868.E_C1CompMode.NONE, f.InstallationInfo.C1comp_TRcorrMode)
                enter()
                f.buttComputeC1Comps.PerformClick()
                For i As Integer = 0 To 4
                    Assert.Equal(0.0F.ToString, outs(i).Text)
                Next
                Assert.Empty(d.Messages)
                f.Close()
                f.Dispose()
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ' Job 14 refusals: a radiator value or a TRerr that is not a number is named, and the outputs keep their text.
    <Fact>
    Public Sub C1_compensation_refuses_values_that_are_not_numbers()
        Using d As New DialogAnswerer
            Dim f As frmJUST868_ManageInstall = NewInstallForm()
            f.AllowEdit = True
            d.Ignore(f)
            f.Show()
            f.tlbuttEdit.PerformClick()
            f.rdbC1Comp_Normalized.Checked = True
            f.txtC1_CompsTRerrInput_0.Text = "keep"
            f.txtRadiator_Kq60.Text = "x"
            f.buttComputeC1Comps.PerformClick()
            f.txtRadiator_Kq60.Text = "850"
            f.txtRadiator_Kc1.Text = "x"
            f.buttComputeC1Comps.PerformClick()
            f.txtRadiator_Kc1.Text = "1.5"
            f.txtC1_CompsTRerr_0.Text = "x"
            f.buttComputeC1Comps.PerformClick()
            Assert.Equal({"Kq non è un valore valido", "Kc1 non è un numero", "c1 compensation, TR_Err[0] is not a number",
                          "parametri di compensazione non validi"}, d.Messages)
            Assert.Equal("keep", f.txtC1_CompsTRerrInput_0.Text)
            f.Close()
            f.Dispose()
        End Using
    End Sub

    ' Job 12 with the caller's list of requested days (ListOfRequestedConsumption): one TC 5.3 per half month, each
    ' day gets its raw and rescaled value.
    <Fact>
    Public Sub Consumption_only_fills_each_requested_day_of_the_list()
        Using d As New DialogAnswerer
            Dim f As frmJUST868_ManageInstall = NewInstallForm()
            f.OnlyDonwloadConsumption = True
            Dim days As New List(Of frmJUST868_ManageInstall.CConsumption)
            For Each back As Integer In {10, 25, 43, 25}
                days.Add(New frmJUST868_ManageInstall.CConsumption With {.QueryDate = Now.Date.AddDays(-back).AddHours(12)})
            Next
            f.ListOfRequestedConsumption = days
            d.Ignore(f)
            f.Show()
            FillWakeUp(f, "00012346", "")
            f.buttExecute.PerformClick()

            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.ONLY_DOWNLOAD_MEASURE_OK, f.CauseOfParametrizationFailure)
            ' devices.txt, 00012346 (clock 2026-12-15): 2026-12-05 = 212, 2026-11-20 = 142, 2026-11-02 = 70; factor 0.4
            Assert.Equal({212.0, 142.0, 70.0, 142.0}, days.Select(Function(c) c.ValueNotRettified))
            Assert.Equal({85.0, 57.0, 28.0, 57.0}, days.Select(Function(c) c.Value))
            Assert.All(days, Sub(c) Assert.Equal(frmJUST868_ManageInstall.CConsumption.E_Validity.OK, c.Validity))
            f.Close()
            f.Dispose()
        End Using
    End Sub

    ' Job 15: install of a 100N2 whose wM-Bus settings the operator edits first (button -> dlgHcaOmsWmbus): transmit-stop
    ' mode, 60 s, working days only, no transmission June to September. The install writes them and reads them back.
    <Fact>
    Public Sub WMbus_settings_edited_before_install_are_written_and_read_back()
        Using d As New DialogAnswerer
            Dim f As frmJUST868_ManageInstall = NewInstallForm()
            f.AllowEdit = True
            f.AllowShowArchive = True
            d.Ignore(f)
            f.Show()
            FillWakeUp(f, "00030001", "")
            f.tlbuttEdit.PerformClick()
            f.txtRadiatorName.Text = "Cucina"
            f.txtUnitCostCode.Text = "U0107"
            f.txtInstallerCode.Text = "IN07"
            f.cboExpectedDeviceModel.SelectedItem = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100N2
            Dim shown As String = Nothing
            d.OnDialog = Sub(w As Form)
                             Dim dlg As dlgHcaOmsWmbus = CType(w, dlgHcaOmsWmbus)
                             shown = dlg.cboWorkMode.Text & "|" & dlg.txtTxSecDelay.Text
                             dlg.cboWorkMode.SelectedIndex = 1           ' TX_STOP (2)
                             dlg.txtTxSecDelay.Text = "60"
                             dlg.clbDaysOfWeek.SetItemChecked(5, False)
                             dlg.clbDaysOfWeek.SetItemChecked(6, False)
                             For m As Integer = 5 To 8
                                 dlg.clbMonthsOfYear.SetItemChecked(m, False)
                             Next
                             dlg.OK_Button.PerformClick()
                         End Sub
            f.buttWMbusSetting.PerformClick()
            ' a device never set gets the defaults first: transmit only, 120 s
            Assert.Equal("TX_ONLY (1)|120", shown)
            f.buttExecute.PerformClick()

            Assert.True(f.GetInstallationStatus, f.lblStatus.Text & "|" & d.AllText)
            Dim inst As CDeviceJUST868.t_JUST868_INSTALLATION = LoadInstallFile(f.DefaultDataFolder, "00030001")
            For Each wm As CDeviceJUST868.t_GIUSTO_100N2 In {inst.stConfigurationWritten.stConfig.GIUSTO_100N2, inst.stConfigurationVerify.stConfig.GIUSTO_100N2}
                Assert.Equal(CByte(CDeviceJUST868.GIUSTO_100N_WORK_MODE.TX_STOP), wm.u8WMBUSWorkMode)
                Assert.Equal(60, wm.u8WMBUSTxSecDelay)
                Assert.Equal(8, wm.u8WMBUSstartHour)
                Assert.Equal(18, wm.u8WMBUSendHour)
                Assert.Equal(&H1F, wm.u8WMBUSactDaysOfWeek)
                Assert.Equal(&HF, wm.u8WMBUSactWeeksOfMonth)
                Assert.Equal(&HE1F, wm.u16WMBUSactMonthsOfYear)
            Next
            f.Close()
            f.Dispose()
        End Using
    End Sub

End Class
