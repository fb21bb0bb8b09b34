' Tests of the read jobs (1-3): full read of one device, batch read, opening a saved read.
Imports System.Windows.Forms
Imports CSeCommons

Public Class ReadTests

    ''' <summary>Fresh stand-in from the example devices beside the test dll.</summary>
    Private Shared Sub LoadStandIn()
        DeviceHost.CDeviceHost.Load(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ReadTests).Assembly.Location), "devices.txt"))
    End Sub

    ''' <summary>Files of the read folder before this test (the tests share the folder).</summary>
    Private m_OldFiles As HashSet(Of String)

    ''' <summary>The read form as frmMainMenu.NewManageRead builds it, shown.</summary>
    Private Function NewReadForm(d As DialogAnswerer) As frmJUST868_ManageRead
        Dim f As New frmJUST868_ManageRead(Nothing, False, False, False, CDevice.brand.GIUSTO)
        f.DefaultDataFolder = f.DefaultDataFolder
        ' Reads in the same second share a file name: start from a folder without earlier reads.
        If m_OldFiles Is Nothing Then
            Array.ForEach(IO.Directory.GetFiles(f.DefaultDataFolder, "DEVICE_READ_*"), AddressOf IO.File.Delete)
            m_OldFiles = New HashSet(Of String)(IO.Directory.GetFiles(f.DefaultDataFolder))
        End If
        d.Ignore(f)
        f.Show()
        Return f
    End Function

    ''' <summary>Types the wake-up data into the form and presses Start.</summary>
    Private Shared Sub ReadByWakeUp(f As frmJUST868_ManageRead, serial As String, pan As Byte, channel As Byte, password As String)
        f.SerialNumber = serial
        f.Radio_Pan = pan
        f.Radio_Channel = channel
        f.BuildingPassword = password
        f.buttExecute.PerformClick()
    End Sub

    ''' <summary>Files this test wrote in the read folder whose name has this serial number.</summary>
    Private Function ReadFiles(f As frmJUST868_ManageRead, serial As String) As String()
        Return IO.Directory.GetFiles(f.DefaultDataFolder, "DEVICE_READ_*_SN" & serial & "_*").Where(Function(x) Not m_OldFiles.Contains(x)).ToArray()
    End Function

    ''' <summary>The measure of that day (first entry with that date).</summary>
    Private Shared Function MeasureOn(list As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY), day As Date) As Integer
        Return list.First(Function(m) m.daValue.Date = day).Measure
    End Function

    ''' <summary>Days the read moves the device dates to reach the PC date (devices.txt clocks start 2026-12-15).</summary>
    Private Shared Function Shift(info As CDeviceJUST868.t_JUST868_INFO_READ) As TimeSpan
        Return info.stStatus.downloadDate.Date.Subtract(info.daDeviceTimestamp.Date)
    End Function

    <Fact>
    Public Sub Job1_full_read_by_wake_up_saves_the_read_and_fills_the_panel()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim f = NewReadForm(d)
            ReadByWakeUp(f, "00012345", &HA5, 1, "A1B2")

            Assert.True(f.GetrReadStatus, d.AllText)
            Assert.Contains("Lettura Completata con successo", d.Messages)
            ' Panel: identity, current consumption (counter 272), state, failure icon
            Assert.Equal("00012345", f.lblDeviceSerialNumber.Text)
            Assert.Equal("GIUSTO 100R", f.lblDeviceFTM_Model.Text)
            Assert.StartsWith("0.10.5", f.lblDeviceFirmwareVersion.Text)
            Assert.Contains("Lettura =272", f.lblLastReadValue.Text)
            Assert.Contains("Stato = OPERATIVE", f.lblLastReadValue.Text)
            Assert.True(f.pcbFailurePresent.Visible)
            ' Last period: [end period] 2026-05-31 = 968
            Dim info = f.ReadInfo
            Assert.Equal(968, CInt(info.stStatus.stStatusJUST868.u16LastPeriodConsumption))
            ' Failure log, newest first: [failures] of 00012345
            Dim fails = info.stFailureNotReAligned.stFailures.Where(Function(x) x.ErrorCode <> &HFFFF).ToList()
            Assert.Equal({&H4, &H10, &H4}, fails.Select(Function(x) CInt(x.ErrorCode)).ToArray())
            Dim t As Date
            Assert.True(SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(fails(1).stTime, t))
            Assert.Equal(New Date(2026, 2, 2, 22, 40, 51), t)
            ' Daily history by TC 5.7: [daily] 2026-11-17 = 130 and 2026-12-01 row, 14th value 266; monthly 2024-02 = 759
            Dim s = Shift(info)
            Assert.Equal(2, info.stMisure.Version)
            Assert.Equal(130, MeasureOn(f.GetDailyMeasure, New Date(2026, 11, 17).Add(s)))
            Assert.Equal(266, MeasureOn(f.GetDailyMeasure, New Date(2026, 12, 14).Add(s)))
            Assert.Equal(759, MeasureOn(info.stMisure.ListOfMontlyMeasures, New Date(2024, 2, 29)))
            ' Files: the .gRd and the .txt report
            Dim files = ReadFiles(f, "00012345")
            Assert.Single(files.Where(Function(x) x.EndsWith(".gRd")))
            Dim txt = IO.File.ReadAllText(files.Single(Function(x) x.EndsWith(".txt")))
            Assert.Contains("Serial Number = 00012345", txt)
            Assert.Contains("Last Period Consumption = 968", txt)
            Assert.Contains("|0x0010|", txt)

            ' A repeat read in the same form starts from an empty record: the 100N 00020001 has no failures
            d.Messages.Clear()
            ReadByWakeUp(f, "00020001", &HA5, 1, "7788")
            Assert.Equal({"Lettura Completata con successo"}, d.Messages.ToArray)
            Assert.False(f.pcbFailurePresent.Visible)
            Assert.DoesNotContain("|0x0010|", IO.File.ReadAllText(ReadFiles(f, "00020001").Single(Function(x) x.EndsWith(".txt"))))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Job1_wired_read_runs_the_production_sequence_when_answered_yes()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim f = NewReadForm(d)
            ' The wired link (COM4) reaches 00060001 without wake-up
            f.cboInterfaceList.SelectedIndex = f.cboInterfaceList.Items.Cast(Of String).ToList().FindIndex(Function(x) x.Contains("COM4"))
            d.Reply = Function(text) If(text = "Manda Dispositivo in Stato di Produzione", "Yes", Nothing)
            f.buttExecute.PerformClick()

            Assert.True(f.GetrReadStatus, d.AllText)
            Assert.Contains("Manda Dispositivo in Stato di Produzione", d.Messages)
            Assert.Equal("00060001", f.lblDeviceSerialNumber.Text)
            ' devices.txt has no resets for 00060001: the one counted is the reset through the serial line
            Assert.Equal(1, CInt(f.ReadInfo.stStatus.stStatusJUST868.u8NumberOfReset))
            Assert.Equal(2, ReadFiles(f, "00060001").Length)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Job1_association_reads_the_device_whose_button_answers()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim f = NewReadForm(d)
            f.AllowAssociation = True
            f.BuildingPassword = "C0N7"
            f.buttExecute.PerformClick()

            Assert.True(f.GetrReadStatus, d.AllText)
            ' 00040001 (associate = yes): CBIT 0x0004 active -> failed device; clock 7 minutes behind
            Assert.Equal("00040001", f.lblDeviceSerialNumber.Text)
            Assert.Contains("Stato = FAIL", f.lblLastReadValue.Text)
            Assert.True(f.panWarningUnprotected.Visible)
            Assert.True(f.pcbFailurePresent.Visible)
            Dim behind = f.ReadInfo.daExecutionDate.Subtract(f.ReadInfo.daDeviceTimestamp).TotalMinutes
            Assert.InRange(behind, 6.5, 7.5)
            Assert.Equal(2, ReadFiles(f, "00040001").Length)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Job1_measures_by_TC57_for_a_100N_and_by_TC52_53_before_fw_0_8()
        LoadStandIn()
        Using d As New DialogAnswerer
            ' 100N (M7) on firmware 0.1.5: TC 5.7 although the revision is below 8
            Dim f = NewReadForm(d)
            ReadByWakeUp(f, "00020001", &HA5, 1, "7788")
            Assert.True(f.GetrReadStatus, d.AllText)
            Assert.Equal("GIUSTO 100N", f.lblDeviceFTM_Model.Text)
            Assert.Equal(2, f.ReadInfo.stMisure.Version)
            Dim s = Shift(f.ReadInfo)
            Assert.Equal(62, MeasureOn(f.GetDailyMeasure, New Date(2026, 10, 31).Add(s)))
            Assert.Contains("Trasmissione Spontanea: ABILITATA", f.lblLastReadValue.Text)
            f.Close()

            ' 100R on firmware 0.7.3: calendar of the running period (TC 5.3) and period totals (TC 5.2)
            f = NewReadForm(d)
            ReadByWakeUp(f, "00012346", &HA5, 1, "")
            Assert.True(f.GetrReadStatus, d.AllText)
            Dim info = f.ReadInfo
            s = Shift(info)
            Assert.Equal(1, info.stMisure.Version)
            Assert.Equal(266, MeasureOn(info.stMisure.ListOfDailyMeasures, New Date(2026, 12, 14).Add(s)))
            Assert.Equal(0, MeasureOn(info.stMisure.ListOfDailyMeasures, New Date(2026, 6, 1).Add(s)))
            ' the calendar starts at the period change (31/5) and holds no day after today
            Assert.True(info.stMisure.ListOfDailyMeasures.All(Function(m) m.daValue.Date >= New Date(2026, 5, 31).Add(s) AndAlso m.daValue.Date <= Date.Today))
            Assert.Equal(368, MeasureOn(info.stMisure.ListOfMontlyMeasures, New Date(2025, 12, 31)))
            Assert.Equal(968, MeasureOn(info.stMisure.ListOfMontlyMeasures, New Date(2025, 5, 31)))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Job1_wrong_password_or_unknown_serial_fails_and_saves_nothing()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim f = NewReadForm(d)
            For Each attempt In {({"00012345", "ZZZZ"}), ({"00099999", "A1B2"})}
                d.Messages.Clear()
                ReadByWakeUp(f, attempt(0), &HA5, 1, attempt(1))
                Assert.False(f.GetrReadStatus)
                Assert.Equal({"Radio Wakeup from Serial Number don't find the device"}, d.Messages.ToArray())
                Assert.Equal("Lettura Invalida", f.lblLastReadValue.Text)
                Assert.Empty(ReadFiles(f, attempt(0)))
            Next
            ' the button invites a new read, and with the right data it succeeds
            ReadByWakeUp(f, "00012345", &HA5, 1, "A1B2")
            Assert.True(f.GetrReadStatus, d.AllText)
            f.Close()
        End Using
    End Sub

    ''' <summary>Batch read from the menu of these devices with PAN 0xA5, channel 1 and password A1B2; returns the read form.</summary>
    Private Shared Function BatchRead(d As DialogAnswerer, menu As frmMainMenu, ParamArray serials() As String) As frmJUST868_ManageRead
        Dim read As frmJUST868_ManageRead = Nothing
        d.OnDialog = Sub(v)
                         If TypeOf v Is dlgDevicesList Then
                             Dim l = DirectCast(v, dlgDevicesList)
                             For Each sn In serials
                                 l.deviceTable.Rows.Add(sn)
                             Next
                             l.buildingPassword.Text = "A1B2"
                             l.panId.Text = "0xA5"
                             l.chId.Text = "1"
                             l.OK.PerformClick()
                         ElseIf TypeOf v Is frmJUST868_ManageRead Then
                             read = DirectCast(v, frmJUST868_ManageRead)
                         End If
                         ' the progress window (dlgStateReading, own thread) is left to the batch
                     End Sub
        menu.btnBatchRead.PerformClick()
        Application.DoEvents()
        Return read
    End Function

    <Fact>
    Public Sub Job2_batch_read_from_the_devices_list_reads_each_device_once_and_keeps_the_daily_histories()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim menu As New frmMainMenu
            d.Ignore(menu)
            menu.Show()
            ' Each read form raises the session counter in its constructor and in Load: Load runs once
            Dim session = CInt(Val(SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.CURRENT_READ_SESSION)))
            ' 00012346 and 00030001 have no password, so A1B2 wakes all three
            Dim read = BatchRead(d, menu, "00012345", "00012346", "00030001")

            Assert.Equal(session + 2, CInt(Val(SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.CURRENT_READ_SESSION))))
            ' the batch hides the single read's boxes: only the final one
            Assert.Equal({"Letture riuscite: 3/3" & vbNewLine & "00012345" & vbNewLine & "00012346" & vbNewLine & "00030001"}, d.Messages.ToArray)
            Assert.True(menu.Visible AndAlso Not menu.IsDisposed)
            Dim dict = read.GetReadingDict
            Dim s = Date.Today.Subtract(New Date(2026, 12, 15))
            ' [daily] 2026-11-17 = 130 and 2026-12-14 = 266 for both; period change 31/5
            For Each sn In {"00012345", "00012346"}
                Assert.Equal(130, MeasureOn(dict(sn).daylimeasure, New Date(2026, 11, 17).Add(s)))
                Assert.Equal(266, MeasureOn(dict(sn).daylimeasure, New Date(2026, 12, 14).Add(s)))
                Assert.Equal(31, dict(sn).Heater_ChangePeriodDay)
                Assert.Equal(5, dict(sn).Heater_ChangePeriodMonth)
            Next
            ' only 00012345 keeps 18 months (TC 5.7): [daily] 2025-10-01 = 2
            Assert.Equal(2, MeasureOn(dict("00012345").daylimeasure, New Date(2025, 10, 1).Add(s)))
            menu.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Batch_read_goes_on_after_a_device_that_refuses_the_password()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim menu As New frmMainMenu
            d.Ignore(menu)
            menu.Show()
            ' 00020001 has the password 7788
            BatchRead(d, menu, "00012345", "00020001", "00012346")

            Assert.Equal({"Radio Wakeup from Serial Number don't find the device", "Lettura interrotta", "Letture riuscite: 2/3" & vbNewLine & "00012345" & vbNewLine & "00012346"}, d.Messages.ToArray)
            Assert.True(menu.Visible AndAlso Not menu.IsDisposed)
            menu.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Job3_saved_read_fills_the_panel_again_from_toolbar_and_menu()
        LoadStandIn()
        Dim file As String
        Using d As New DialogAnswerer
            Dim f = NewReadForm(d)
            ReadByWakeUp(f, "00012345", &HA5, 1, "A1B2")
            file = ReadFiles(f, "00012345").Single(Function(x) x.EndsWith(".gRd"))
            f.Close()
        End Using

        ' Answers the file dialog with the saved read; checks the read form shown by the menu
        Dim panel As String = Nothing
        Dim openDialog = Sub(v As Form)
                             If TypeOf v Is frmJUST868_ManageRead Then
                                 Dim r = DirectCast(v, frmJUST868_ManageRead)
                                 panel = r.lblDeviceSerialNumber.Text & "|" & r.lblDeviceFTM_Model.Text & "|" & r.pcbFailurePresent.Visible & "|" & r.lblLastReadValue.Text
                                 v.Close()
                                 Return
                             End If
                             v.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                             v.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                         End Sub

        ' Toolbar of the read form
        Using d As New DialogAnswerer
            d.OnDialog = openDialog
            Dim f = NewReadForm(d)
            f.tlbuttOpenArchieve.PerformClick()
            Assert.Empty(d.Messages)
            Assert.Equal("00012345", f.lblDeviceSerialNumber.Text)
            Assert.Equal("GIUSTO 100R", f.lblDeviceFTM_Model.Text)
            Assert.StartsWith("0.10.5", f.lblDeviceFirmwareVersion.Text)
            Assert.Contains("Lettura =272", f.lblLastReadValue.Text)
            Assert.True(f.pcbFailurePresent.Visible)
            Assert.True(f.lblShowStatus.Visible AndAlso f.lblShowMeasure.Visible)
            Assert.Equal("00012345", f.ReadInfo.stDeviceDescriptor.SerialNumber)
            ' A file that holds another type is refused before anything of it is built.
            Assert.False(f.OpenFile(CNotASavedStructure.WriteFile("gRd")))
            Assert.False(CNotASavedStructure.Built)
            f.Close()
        End Using

        ' Menu: OpenFile(file, True) shows the read form as a viewer
        Using d As New DialogAnswerer
            d.OnDialog = openDialog
            Dim menu As New frmMainMenu
            d.Ignore(menu)
            menu.Show()
            menu.btnOpenRead.PerformClick()
            Assert.NotNull(panel)
            Dim p = panel.Split("|"c)
            Assert.Equal({"00012345", "GIUSTO 100R", "True"}, p.Take(3).ToArray())
            Assert.Contains("Lettura =272", p(3))
            menu.Close()
        End Using
    End Sub
End Class
