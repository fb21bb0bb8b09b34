' Tests of the install form frmJUST868_ManageInstall (jobs 10, 11, 13) against the device stand-in.
Imports System.Windows.Forms
Imports CSeCommons

Public Class InstallTests

    Private ReadOnly m_Before As New Dictionary(Of String, Date)

    Public Sub New()
        Dim folder As String = IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(CDevice.brand.none), "GIUSTO_INSTALL")
        If IO.Directory.Exists(folder) Then
            For Each x As String In IO.Directory.GetFiles(folder)
                m_Before(x) = IO.File.GetLastWriteTimeUtc(x)
            Next
        End If
        ' Beside the test dll: under the runner's -noappdomain, AppDomain.BaseDirectory is the runner's folder.
        DeviceHost.CDeviceHost.Load(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(InstallTests).Assembly.Location), "devices.txt"))
    End Sub

    ' The form as the menu creates it (frmMainMenu.NewManageInstall, then btnInstall_Click or btnFactoryRestore_Click).
    ' A caller sets the awakening of power-save HCAs in InstallationInfo (the form has no fields for it).
    Private Shared Function NewInstallForm(Optional factoryRestore As Boolean = False, Optional superUser As Boolean = False) As frmJUST868_ManageInstall
        Dim f As New frmJUST868_ManageInstall(Nothing, superUser, False, CDevice.brand.GIUSTO)
        Dim info As CDeviceJUST868.t_JUST868_CONFIG_INFO = f.NewInstallInfo
        info.uAwakeningHH = 6
        info.uSleepyHH = 22
        f.InstallationInfo = info
        If factoryRestore Then
            f.ForceFactoryRestore = True
            f.ShowMinimalPannel = True
        Else
            f.AllowEdit = True
            f.AllowShowArchive = True
        End If
        Return f
    End Function

    ' The wake-up data: interface (0 = COM3 radio dongle, 1 = COM4 wired link), serial, PAN, channel, building password.
    Private Shared Sub FillWakeUp(f As frmJUST868_ManageInstall, port As Integer, serial As String, password As String, Optional pan As String = "0xA5", Optional channel As Byte = 1)
        f.cboInterfaceList.SelectedIndex = port
        f.SerialNumber = serial
        f.txtWORPanID.Text = pan
        f.Radio_Channel = channel
        f.BuildingPassword = password
    End Sub

    ' What the operator types in edit mode: radiator, radio and installer data, and a new building password.
    Private Shared Sub FillPanel(f As frmJUST868_ManageInstall)
        f.tlbuttEdit.PerformClick()
        f.txtRadiatorName.Text = "Bagno"
        f.txtUnitCostCode.Text = "U0042"
        f.txtRadiator_EXP.Text = "1.25"
        f.txtRadiator_Kq60.Text = "850"
        f.txtRadiator_Kc1.Text = "0.9"
        f.txtRadiator_Kc2.Text = "1.1"
        f.txtWrite_Radio_CH.Text = "1"
        f.txtWrite_Radio_NA.Text = "0xA5"
        f.txtWrite_Radio_ID.Text = "0x3105"
        f.txtInstallerCode.Text = "IN07"
        f.dtpInstallDate.Value = New Date(2026, 12, 1, 10, 0, 0)
        f.dtpResetDate.Value = New Date(Now.Year, 6, 1)
        f.chkEnableSummerSwitchOff.Checked = True
        f.dtpSummerStart.Value = New Date(2026, 5, 15)
        f.dtpSummerEnd.Value = New Date(2026, 9, 30)
        f.chkActivateTamperProtection.Checked = True
        f.chkWriteBuildingPassword.Checked = True
        f.txtBuildingPassword.Text = "B7C9"
    End Sub

    ''' <summary>Reads a device the way the read does: wake-up (radio) or wired link, TC 1.3, then TC 5.1 and TC 13.2.</summary>
    Private Class CReadBack
        Public Config As CDeviceJUST868.t_JUST868_CONFIG_INFO
        Public Table As Byte()
        Public ConfigStart As UShort
        Public Status As CDeviceJUST868.t_JUST868_TM51_Status

        Public Sub New(port As Integer, serial As String, password As String)
            Dim link As New CInterfaces(False, False, "TORLATRA", False)
            Dim ports As New CInterfaces.t_INTERFACE_PORT_LIST
            CInterfaces.RefreshConnectionsPannel(False, CInterfaces.t_INTERFACE_PORT.NONE, CInterfaces.t_INTERFACE_PORT.COMMAND_INTERFACE_AUTO, ports, Nothing, "")
            Assert.True(link.Execute_OpenConnection(ports.PortList(port), True, True))
            If port = 0 Then
                Dim node As UShort = &HFFFF
                Assert.True(link.Execute_WakeUpFromSerialNumber(True, serial, node, False, False, password, False, False, &HA5, 1, 8, 8, Nothing))
            End If
            Dim dev As New CDeviceJUST868
            dev.SetCurrentInterface = link
            Dim desc As New CDevice.t_PRODUCT_DESCRIPTOR
            Dim err As CTMTC.e_TMTC_ERRORCODES
            Assert.True(dev.TC_1_3_DeviceDescriptor(desc, err, New SEUTILS.t_TIMESTAMP, Nothing, False, 0))
            Assert.Equal(serial, desc.SerialNumber.Trim)
            dev = New CDeviceJUST868(desc)
            dev.SetCurrentInterface = link
            Assert.True(dev.TC_5_1_GetStatus(&HFF, &HFF, Status, Nothing, err, True))
            Dim start, size As UShort
            Assert.True(dev.ReadConfiguration(desc, start, size, ConfigStart, Table, err))
            Assert.True(dev.ConvertByteArray_TO_CONFIGTABLE(desc, Table, Config))
            link.CloseConnection()
        End Sub

        Public ReadOnly Property State As CDeviceJUST868.e_OPERATIVE_MODES
            Get
                Return CDeviceJUST868.DetermineCurrentDeviceState(Status.u8ApplicationState, Status.u16IBIT, Status.u16CBIT, Status.stLastFailures.ErrorCode)
            End Get
        End Property
    End Class

    ' Install records saved by this test (the archive folder lives in the run's HOME, shared by all tests).
    Private Function SavedFiles(f As frmJUST868_ManageInstall, serial As String) As String()
        Return IO.Directory.GetFiles(f.DefaultDataFolder, "DEVICE_INSTALLED_*_SN" & serial & "_*." & frmJUST868_ManageInstall.JUST868_INSTALL_FILE_EXT).
            Where(Function(x) Not m_Before.ContainsKey(x) OrElse IO.File.GetLastWriteTimeUtc(x) <> m_Before(x)).ToArray
    End Function

    ' The saved record (.gInst) holds the result and its cause.
    Private Shared Sub AssertSavedResult(file As String, cause As CDeviceJUST868.e_CauseOfParametrizationFailure)
        Using s = IO.File.OpenRead(file)
            Dim saved = CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(s), CDeviceJUST868.t_JUST868_INSTALLATION)
            Assert.True(saved.boInstallationResult)
            Assert.Equal(cause, saved.CauseOfParametrizationFailure)
        End Using
    End Sub

    ' Runs the installation as the operator does and returns the form (shown, not yet closed).
    Private Shared Function RunInstall(d As DialogAnswerer, port As Integer, serial As String, password As String,
                                       Optional setup As Action(Of frmJUST868_ManageInstall) = Nothing) As frmJUST868_ManageInstall
        Dim f = NewInstallForm()
        d.Ignore(f)
        f.Show()
        FillWakeUp(f, port, serial, password)
        FillPanel(f)
        If setup IsNot Nothing Then setup(f)
        f.buttExecute.PerformClick()
        Return f
    End Function

    ' Job 10: radio wake-up of the not-installed 00050001, write, verify, save; a later read shows the new parameters.
    <Fact>
    Public Sub Install_by_radio_wakeup_writes_and_verifies_the_config_and_a_later_read_shows_it()
        Using d As New DialogAnswerer
            Dim f = RunInstall(d, 0, "00050001", "")
            Assert.True(f.GetInstallationStatus, d.AllText)
            Assert.Contains("Installazione Completata con successo", d.AllText)
            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.PARAMETRIZZAZIONE_OK, f.CauseOfParametrizationFailure)
            Assert.True(f.AllInstallationInfo.stConfigurationVerify.boPreset)
            Assert.Equal(CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED, f.DeviceStateBeforeInstall)
            AssertSavedResult(SavedFiles(f, "00050001").Single, CDeviceJUST868.e_CauseOfParametrizationFailure.PARAMETRIZZAZIONE_OK)
            f.Close()
        End Using

        ' The new building password is needed to wake it now.
        Dim r As New CReadBack(0, "00050001", "B7C9")
        Assert.Equal("Bagno", r.Config.RTU_IDENT.Trim)
        Assert.Equal("U0042", r.Config.RTU_UTEN.Trim)
        Assert.Equal("IN07", r.Config.CODICE_INST)
        Assert.Equal(1.25F, r.Config.EXP, 3)
        Assert.Equal(850.0F, r.Config.Kq60, 1)
        Assert.Equal(0.9F, r.Config.Kc1, 3)
        Assert.Equal(1.1F, r.Config.Kc2, 3)
        Assert.Equal(&H3105US, r.Config.RADIO1_MY)
        Assert.Equal(CByte(1), r.Config.ESE_G)
        Assert.Equal(CByte(6), r.Config.ESE_M)
        Assert.Equal("261201", r.Config.INST_DATE.Substring(0, 6))
        Assert.Equal(CUShort(New Date(2026, 5, 15).DayOfYear), r.Config.HEAT_stSum)
        Assert.Equal(CUShort(New Date(2026, 9, 30).DayOfYear), r.Config.HEAT_stWint)
        Assert.True(r.Config.boActivateTamperProtection)
        Assert.Equal(CDeviceJUST868.e_OPERATIVE_MODES.OPERATIVE, r.State)
    End Sub
    ' Job 10 from the menu for a power-save 100R (00012345, FW 0.10.5): with the group "Dispositivi" left at 0 the form
    ' refuses it; with an awakening configuration it installs it, and a later read shows that configuration.
    <Fact>
    Public Sub Menu_installs_a_power_save_100R_with_the_awakening_configuration_of_its_Dispositivi_group()
        Using d As New DialogAnswerer
            Dim menu As New frmMainMenu
            d.Ignore(menu)
            menu.Show()
            Dim f As frmJUST868_ManageInstall = Nothing
            d.OnDialog = Sub(x)
                             f = DirectCast(x, frmJUST868_ManageInstall)
                             x.BeginInvoke(Sub()
                                               FillWakeUp(f, 0, "00012345", "A1B2")
                                               f.buttExecute.PerformClick()
                                               f.Close()
                                           End Sub)
                         End Sub
            menu.btnInstall.PerformClick()
            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.MISSING_AWAKENING_COMFIG, f.CauseOfParametrizationFailure)

            menu.nudAwakeningHH.Value = 6
            menu.nudSleepyHH.Value = 22
            menu.nudNumAwakeningDDs.Value = 5
            menu.nudSleepyDD.Value = 28
            menu.btnInstall.PerformClick()
            Assert.True(f.GetInstallationStatus, d.AllText)
            menu.Close()
        End Using

        ' the device holds 6 << 18 | 22 << 12 | 5 << 6 | 28 = 0x19615C: 0x19 at 53, 0x5C 0x61 at 126-127 of its table
        Dim r As New CReadBack(0, "00012345", "A1B2")
        Assert.Equal({&H19, &H5C, &H61}, {53, 126, 127}.Select(Function(i) CInt(r.Table(r.ConfigStart + i))).ToArray)
    End Sub

    ' Job 10, the two other ways to reach the device: the wired link (no wake-up, no tamper check) and the radio
    ' association (the device whose button is pressed: 00040001, PAN 0xB2 CH 3, moved to the written PAN 0xA5 CH 1).
    <Fact>
    Public Sub Install_over_the_wired_link_and_by_association()
        Using d As New DialogAnswerer
            Dim f = RunInstall(d, 1, "", "")
            Assert.True(f.GetInstallationStatus, d.AllText)
            Assert.Single(SavedFiles(f, "00060001"))
            f.Close()

            f = RunInstall(d, 0, "", "C0N7", Sub(x) x.AllowAssociation = True)
            Assert.True(f.GetInstallationStatus, d.AllText)
            Assert.Equal("00040001", f.AllInstallationInfo.stDeviceDescriptor.SerialNumber.Trim)
            Assert.Single(SavedFiles(f, "00040001"))
            f.Close()
        End Using

        Dim r As New CReadBack(1, "00060001", "")
        Assert.Equal("Bagno", r.Config.RTU_IDENT.Trim)
        Assert.Equal(1.25F, r.Config.EXP, 3)
        ' 32 bytes of its table written back go in one TC 13.1, with no empty one after it.
        Dim link As New CInterfaces(False, False, "TORLATRA", False)
        Dim ports As New CInterfaces.t_INTERFACE_PORT_LIST
        CInterfaces.RefreshConnectionsPannel(False, CInterfaces.t_INTERFACE_PORT.NONE, CInterfaces.t_INTERFACE_PORT.COMMAND_INTERFACE_AUTO, ports, Nothing, "")
        Assert.True(link.Execute_OpenConnection(ports.PortList(1), True, True))
        Dim dev As New CDeviceJUST868 With {.SetCurrentInterface = link}
        Dim sent As Integer
        AddHandler link.ExecutedNewTC, Sub(n) sent += 1
        Assert.True(dev.JUST868_WriteConfigurationTable(r.ConfigStart, r.Table.Skip(r.ConfigStart).Take(32).ToArray))
        Assert.Equal(1, sent)
        link.CloseConnection()
        r = New CReadBack(0, "00040001", "B7C9")
        Assert.Equal("IN07", r.Config.CODICE_INST)
        Assert.Equal(850.0F, r.Config.Kq60, 1)
    End Sub

    ' Job 10 refusals once the device answers: a model the form does not install (the XBee 00090001), a model other
    ' than the expected one, a serial number already in ListOfSN, a power-save HCA without awakening settings.
    ' Nothing is written or saved.
    <Fact>
    Public Sub Install_refuses_unsupported_or_unexpected_model_and_listed_serial()
        Using d As New DialogAnswerer
            Dim f = NewInstallForm()
            d.Ignore(f)
            f.Show()
            FillWakeUp(f, 0, "00090001", "", "0x1234", 12)
            FillPanel(f)
            f.buttExecute.PerformClick()
            ' Its reset answers with the JUST TM 0x11, not the 868 TM 0x17: the form stops at "reset failed", silently.
            Assert.False(f.GetInstallationStatus)
            Assert.Contains("fallita", f.lblStatus.Text)
            Assert.Empty(SavedFiles(f, "00090001"))
            f.Close()

            d.Messages.Clear()
            f = RunInstall(d, 0, "00012346", "", Sub(x) x.cboExpectedDeviceModel.SelectedItem = CDeviceJUST868.e_SUPPORTED_DEVICES.GIUSTO_100N)
            Assert.False(f.GetInstallationStatus)
            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.CHECK_DEVICE_MODEL_MISSMATCH, f.CauseOfParametrizationFailure)
            Assert.Contains("dispositivo diverso da quello previsto", d.AllText)
            Assert.Empty(SavedFiles(f, "00012346"))
            f.Close()

            d.Messages.Clear()
            f = RunInstall(d, 0, "00050001", "", Sub(x) x.ListOfSN = New List(Of String) From {"00012345", "00050001"})
            Assert.False(f.GetInstallationStatus)
            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.CHECK_SN_ALREADY_EXISTING, f.CauseOfParametrizationFailure)
            Assert.Contains("già stato installato", d.AllText)
            Assert.Empty(SavedFiles(f, "00050001"))
            f.Close()

            ' A power-save 100R (FW >= 0.9.2) with no awakening set by the caller.
            d.Messages.Clear()
            f = RunInstall(d, 0, "00012345", "A1B2", Sub(x)
                                                         Dim info = x.InstallationInfo
                                                         info.uAwakeningHH = 0
                                                         info.uSleepyHH = 0
                                                         x.InstallationInfo = info
                                                     End Sub)
            Assert.False(f.GetInstallationStatus)
            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.MISSING_AWAKENING_COMFIG, f.CauseOfParametrizationFailure)
            Assert.Contains("configurazione di risveglio", d.AllText)
            f.Close()
        End Using
        Assert.Equal(CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED, New CReadBack(0, "00050001", "").State)
    End Sub

    ' Job 10: the form's own checks refuse an empty or wrong field before the device is contacted.
    <Fact>
    Public Sub Install_refuses_wrong_fields_before_any_TC()
        Dim cases As New List(Of Tuple(Of Action(Of frmJUST868_ManageInstall), String)) From {
            Tuple.Create(Of Action(Of frmJUST868_ManageInstall), String)(Sub(x) x.txtInstallerCode.Text = "IN7", "Codice Installatore non valida"),
            Tuple.Create(Of Action(Of frmJUST868_ManageInstall), String)(Sub(x) x.txtRadiator_EXP.Text = "2.5", "Exp ha un valore fuori limite"),
            Tuple.Create(Of Action(Of frmJUST868_ManageInstall), String)(Sub(x) x.txtRadiator_Kq60.Text = "", "Kq non è un valore valido"),
            Tuple.Create(Of Action(Of frmJUST868_ManageInstall), String)(Sub(x) x.txtBuildingPassword.Text = "B7C", "Password Non Valido"),
            Tuple.Create(Of Action(Of frmJUST868_ManageInstall), String)(Sub(x) x.cboInterfaceList.SelectedIndex = -1, "Selezionare una Interfaccia")}
        For Each c In cases
            Using d As New DialogAnswerer
                Dim f = RunInstall(d, 0, "00050001", "", c.Item1)
                Assert.False(f.GetInstallationStatus)
                Assert.Contains(c.Item2, d.AllText)
                Assert.Equal(1, d.Messages.Count)
                ' The execution date is stamped just before the device is contacted.
                Assert.Equal(Date.MinValue, f.AllInstallationInfo.daExecutionDate)
                ' the next click starts an installation again, not a stop
                Assert.Equal("Start", f.buttExecute.Tag.ToString)
                f.Close()
            End Using
        Next

        ' A setup step that fails at load (the data folder lies under a file) is shown, and no automatic install starts.
        Dim blocker As String = IO.Path.GetTempFileName()
        Using d As New DialogAnswerer
            Dim f = NewInstallForm()
            Assert.ThrowsAny(Of Exception)(Sub() f.DefaultDataFolder = IO.Path.Combine(blocker, "data"))
            f.ExecuteAutomaticInstall = True
            d.Ignore(f)
            f.Show()
            Assert.Equal(1, d.Messages.Count)
            Assert.Equal(Date.MinValue, f.AllInstallationInfo.daExecutionDate)
            f.Close()
        End Using
        IO.File.Delete(blocker)
    End Sub
    ' Job 11, as the menu's super-user button opens it (minimal red panel; the wake-up data set by the caller): the
    ' operator confirms, the config and measure tables are erased, and the device reads as not parametrized.
    <Fact>
    Public Sub Factory_restore_erases_config_and_measures_and_the_device_reads_unparametrized()
        Dim asked As Integer = 0
        Using d As New DialogAnswerer
            d.OnDialog = Sub(x)
                             asked += 1
                             x.DialogResult = DialogResult.Cancel
                         End Sub
            Dim f = NewInstallForm(factoryRestore:=True, superUser:=True)
            d.Ignore(f)
            f.Show()
            FillWakeUp(f, 0, "00012345", "A1B2")
            f.buttExecute.PerformClick()
            Assert.True(f.GetInstallationStatus, d.AllText)
            Assert.Contains("condizioni di fabbrica", d.Messages(0))
            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.RESTORE_TO_FACTORY_OK, f.CauseOfParametrizationFailure)
            Assert.Equal(CDeviceJUST868.e_OPERATIVE_MODES.OPERATIVE, f.DeviceStateBeforeInstall)
            Assert.False(f.AllInstallationInfo.stConfigurationWritten.boPreset)
            AssertSavedResult(SavedFiles(f, "00012345").Single, CDeviceJUST868.e_CauseOfParametrizationFailure.RESTORE_TO_FACTORY_OK)
            f.Close()
        End Using
        Assert.Equal(0, asked)

        ' No building password any more: the device wakes without one.
        Dim r As New CReadBack(0, "00012345", "")
        Assert.Equal(CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED, r.State)
        Assert.Equal(0US, r.Status.u16CurrentConsumption)
        Assert.True(r.Table.Skip(r.ConfigStart).All(Function(b) b = &HFF))
    End Sub

    ' Job 11 outside super-user mode: with no 4-character building password the form asks for it (dlgPassword); a
    ' cancelled prompt stops before any TC, the typed one wakes the device. With UseFactoryRestorePassword it asks nothing.
    <Fact>
    Public Sub Factory_restore_asks_the_building_password_only_when_needed()
        Dim typed As String = Nothing
        Dim asked As Integer = 0
        Using d As New DialogAnswerer
            d.OnDialog = Sub(x)
                             asked += 1
                             Dim p As dlgPassword = CType(x, dlgPassword)
                             If typed Is Nothing Then
                                 p.Cancel_Button.PerformClick()
                             Else
                                 p.txtPassword.Text = typed
                                 p.OK_Button.PerformClick()
                             End If
                         End Sub
            Dim f = NewInstallForm(factoryRestore:=True)
            d.Ignore(f)
            f.Show()
            FillWakeUp(f, 0, "00020001", "")
            f.buttExecute.PerformClick()
            Assert.Equal(1, asked)
            Assert.False(f.GetInstallationStatus)
            Assert.Equal(Date.MinValue, f.AllInstallationInfo.daExecutionDate)

            typed = "7788"
            f.buttExecute.PerformClick()
            Assert.Equal(2, asked)
            Assert.True(f.GetInstallationStatus, d.AllText)
            Assert.Equal(CDeviceJUST868.e_CauseOfParametrizationFailure.RESTORE_TO_FACTORY_OK, f.CauseOfParametrizationFailure)
            f.Close()

            ' The factory-restore password ("0000", accepted as super-user password) for a device with password C0N7.
            f = NewInstallForm(factoryRestore:=True)
            f.UseFactoryRestorePassword = True
            d.Ignore(f)
            f.Show()
            FillWakeUp(f, 0, "00040001", "", "0xB2", 3)
            f.buttExecute.PerformClick()
            Assert.Equal(2, asked)
            Assert.True(f.GetInstallationStatus, d.AllText)
            f.Close()
        End Using
        Assert.Equal(CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED, New CReadBack(0, "00020001", "").State)
    End Sub
    ' Clicks a link of the form as the operator does.
    Private Shared Sub ClickLink(l As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(l, New Object() {New LinkLabelLinkClickedEventArgs(l.Links(0))})
    End Sub

    ' Job 13: a saved .gInst (here of an install of 00012346, FW 0.7 layout) opened from the toolbar shows the file in
    ' the panel, and its links show the configuration before/after and the status of the file; OpenFile does the same
    ' (True: the form shown modal), or only loads it for a re-install (False).
    <Fact>
    Public Sub Open_saved_install_file_from_toolbar_and_through_OpenFile()
        Dim file As String
        Dim saved As CDeviceJUST868.t_JUST868_INSTALLATION
        Using d As New DialogAnswerer
            Dim f = RunInstall(d, 0, "00012346", "")
            Assert.True(f.GetInstallationStatus, d.AllText)
            saved = f.AllInstallationInfo
            file = SavedFiles(f, "00012346").Single
            f.Close()
        End Using

        Using d As New DialogAnswerer
            Dim shown As New List(Of Form)
            d.OnDialog = Sub(x)
                             shown.Add(x)
                             If TypeOf x Is frmJUST868_ManageInstall OrElse TypeOf x Is frmJUST868_showStatus Then
                                 x.DialogResult = DialogResult.OK
                                 Return
                             End If
                             ' The open-file dialog: type the name, press Open.
                             x.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = file
                             x.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                         End Sub
            Dim f = NewInstallForm()
            d.Ignore(f)
            f.Show()
            f.tlbuttOpenArchieve.PerformClick()
            Assert.Contains(IO.Path.GetFileName(file), f.Text)
            Assert.Equal("00012346", f.lblSerialNumber.Text)
            Assert.Equal("Bagno", f.txtRadiatorName.Text)
            Assert.Equal("IN07", f.txtInstallerCode.Text)
            Assert.Equal("0x3105", f.txtWrite_Radio_ID.Text)
            Assert.True(f.lblShowConfigBefore.Enabled AndAlso f.lblShowConfigAfter.Enabled AndAlso f.lblShowStatus.Enabled)

            ClickLink(f.lblShowConfigBefore)
            ClickLink(f.lblShowConfigAfter)
            Dim views = Application.OpenForms.OfType(Of frmJUST868_showConfig).ToList
            Assert.Equal(2, views.Count)
            Assert.Equal(saved.stConfigurationBefore.au8Buffer, views(0).ConfigurationTable.au8Buffer)
            Assert.Equal(saved.stConfigurationWritten.au8Buffer, views(1).ConfigurationTable.au8Buffer)
            Assert.True(views.All(Function(v) v.lblDeviceSerialNumber.Text = "00012346" AndAlso v.dgwRTUConfigurations.Rows.Count > 0))
            views.ForEach(Sub(v) v.Close())

            ClickLink(f.lblShowStatus)
            Dim status = CType(shown.Last, frmJUST868_showStatus)
            Assert.Equal("00012346", status.lblDeviceSerialNumber.Text)
            Assert.Equal(saved.stStatusBefore.au8Buffer, status.DeviceInfoRead.stStatus.au8Buffer)
            f.Close()

            f = NewInstallForm()
            Assert.True(f.OpenFile(file, True))
            Assert.Same(f, shown.Last)
            Assert.Equal("Bagno", f.txtRadiatorName.Text)
            Assert.True(f.lblShowConfigAfter.Enabled)
            f.Dispose()

            f = NewInstallForm()
            Assert.False(f.GetInstallationStatus)
            Assert.True(f.OpenFile(file))
            Assert.True(f.GetInstallationStatus)
            Assert.Equal("Bagno", f.InstallationInfo.RTU_IDENT)
            f.Dispose()
            Assert.Empty(d.Messages)

            ' A file that holds another type is refused before anything of it is built.
            f = NewInstallForm()
            Assert.False(f.OpenFile(CNotASavedStructure.WriteFile("gInst")))
            Assert.False(CNotASavedStructure.Built)
            f.Dispose()
        End Using
    End Sub
End Class
