' Jobs 16 and 17: frm100R_RemoveFailures (clear the failure log of a 100R, restore measures into a 100R).
Imports System.Windows.Forms
Imports CSeCommons

Public Class RemoveFailuresTests

    Private Shared Sub FreshHost()
        ' Under the console runner without app domains BaseDirectory is the runner's folder: take the test dll's one.
        DeviceHost.CDeviceHost.Load(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(RemoveFailuresTests).Assembly.Location), "devices.txt"))
    End Sub

    ''' <summary>The form as the menu opens it (btn100RClear / btn100RRestore), shown, with the port chosen.</summary>
    Private Shared Function NewForm(d As DialogAnswerer, backup As Boolean, port As String) As frm100R_RemoveFailures
        ' The form is built with a new Form as its owner, and BackupMeasuresMode picks what it
        ' does: False clears the failure log (job 16) and True restores measures (job 17), as the
        ' tests below use it.
        Dim f As New frm100R_RemoveFailures(New Form)
        f.BackupMeasuresMode = backup
        ' Registered before Show, so the answerer's timer never treats the test's own form as a
        ' dialog to answer.
        d.Ignore(f)
        f.Show()
        ' Every entry whose text contains the port is selected in turn, so the last match wins;
        ' with no match the form's own selection stays.
        For i As Integer = 0 To f.cboInterfaceList.Items.Count - 1
            If f.cboInterfaceList.Items(i).ToString.Contains(port) Then f.cboInterfaceList.SelectedIndex = i
        Next
        Return f
    End Function

    ''' <summary>
    ''' Sets up the radio wake-up link from the serial number, PAN, channel and building password;
    ''' the job then uses these values when it connects.
    ''' </summary>
    Private Shared Sub WakeUpMode(f As frm100R_RemoveFailures, serial As String, pan As Byte, ch As Byte, password As String)
        f.robUseRadioWakeUp.Checked = True
        f.AllowWakeupOnSerialNumber = True
        f.SerialNumber = serial
        f.Radio_Pan = pan
        f.Radio_Channel = ch
        f.BuildingPassword = password
    End Sub

    ''' <summary>A separate link to the device (wired when serial is Nothing), as a later read opens it.</summary>
    Private Shared Function Connect(port As String, serial As String, pan As UShort, ch As Byte, password As String) As CInterfaces
        ' Opens its own link, separate from the form's, so a test can check the device before and
        ' after a job.
        Dim ci As New CInterfaces(False, False, "SAVE_ENERGY", False)
        Dim list As New CInterfaces.t_INTERFACE_PORT_LIST
        CInterfaces.RefreshConnectionsPannel(False, CInterfaces.t_INTERFACE_PORT.NONE, CInterfaces.t_INTERFACE_PORT.COMM_RADIO, list, Nothing, port)
        ' First throws if the port is not in the refreshed list, and the assertion fails the test
        ' if the port cannot be opened.
        Assert.True(ci.Execute_OpenConnection(list.PortList.Cast(Of CInterfaces.t_PORT_LIST_ENTRY)().First(Function(x) x.Number = port), True, True))
        If serial IsNot Nothing Then
            ' The byte PAN and channel widen to the wake-up call's parameters. With a wired link
            ' (serial Nothing) the PAN, channel and password are not used.
            Assert.True(ci.Execute_WakeUpFromSerialNumber(True, serial, 0, False, False, password, False, False, pan, ch, 8, 8, Nothing, 0))
        End If
        Return ci
    End Function

    ''' <summary>Failures in the device's log, read with TC 5.6 as the read does (23 entries, 4 a TC).</summary>
    Private Shared Function ReadFailures(ci As CInterfaces) As Integer
        Dim dev As New CDeviceJUST868(New CDevice.t_PRODUCT_DESCRIPTOR)
        dev.SetCurrentInterface = ci
        dev.SetNumberOfFailurePerTC = 4
        dev.SetTotalNumberOfFailureEntry = 23
        Dim list() As CDevice.t_FAILURE = Nothing
        Dim err As CTMTC.e_TMTC_ERRORCODES
        Assert.True(dev.TC_5_6_DownloadFailuresList(ci.m_stChannel, list, False, err, True))
        ' Entries whose ErrorCode is &HFFFF are not counted.
        Return list.Count(Function(x) x.ErrorCode <> &HFFFF)
    End Function

    ''' <summary>
    ''' Each case names the link mode, the device's serial and how many failures devices.txt gives
    ''' that device before the job runs.
    ''' </summary>
    <Theory>
    <InlineData("wakeup", "00012345", 3)>
    <InlineData("association", "00040001", 1)>
    <InlineData("wired", "00060001", 0)>
    Public Sub Job16_clears_the_failure_log_and_saves_gClr(mode As String, serial As String, failuresBefore As Integer)
        FreshHost()
        Dim wired As Boolean = (mode = "wired")
        ' Association uses its own PAN (&HB2), channel 3 and password; wake-up uses &HA5, channel
        ' 1 and "A1B2"; wired passes no serial, so these values go unused.
        Dim pan As Byte = If(mode = "association", CByte(&HB2), CByte(&HA5))
        Dim ch As Byte = If(mode = "association", CByte(3), CByte(1))
        Dim password As String = If(mode = "association", "C0N7", If(mode = "wakeup", "A1B2", ""))
        Dim ci As CInterfaces = Connect(If(wired, "COM4", "COM3"), If(wired, Nothing, serial), pan, ch, password)
        ' Checks the precondition: the log must start non-empty, except in the wired case where it
        ' holds 0.
        Assert.Equal(failuresBefore, ReadFailures(ci))
        ' Closed before the form opens its own link on the same port.
        ci.CloseConnection()

        Using d As New DialogAnswerer
            Dim f As frm100R_RemoveFailures = NewForm(d, False, If(wired, "COM4", "COM3"))
            If mode = "association" Then
                f.robUseAssociation.Checked = True
                f.BuildingPassword = password
            ElseIf mode = "wakeup" Then
                WakeUpMode(f, serial, pan, ch, password)
            End If
            ' Removes gClr files from earlier runs for this serial, so the Assert.Single below
            ' counts only the file this run saves.
            Array.ForEach(IO.Directory.GetFiles(f.DefaultDataFolder, "DEVICE_READ_*_SN" & serial & "_*.gClr"), AddressOf IO.File.Delete)
            f.buttExecute.PerformClick()

            ' AllText as the failure message shows every message box the job raised.
            Assert.True(f.GetStatus, d.AllText)
            Assert.Equal(serial, f.SerialNumber.Trim)
            Dim saved = IO.Directory.GetFiles(f.DefaultDataFolder, "DEVICE_READ_*_SN" & serial & "_*.gClr")
            Assert.Single(saved)
            Assert.Equal("100_CLEAR_EVENTLOG", IO.Path.GetFileName(f.DefaultDataFolder))
            f.Close()
            f.Dispose()
        End Using

        ' A fresh link reads the log again after the job: it must now hold 0 failures.
        ci = Connect(If(wired, "COM4", "COM3"), If(wired, Nothing, serial), pan, ch, password)
        Assert.Equal(0, ReadFailures(ci))
        ci.CloseConnection()
    End Sub

    <Fact>
    Public Sub Job16_refuses_a_100R_below_0_7_12_and_erases_nothing()
        FreshHost()
        Using d As New DialogAnswerer
            Dim f As frm100R_RemoveFailures = NewForm(d, False, "COM3")
            WakeUpMode(f, "00012347", &HA5, 1, "")
            f.buttExecute.PerformClick()

            Assert.False(f.GetStatus)
            ' The refusal message must quote the device's firmware and the minimum version the job
            ' accepts.
            Assert.Contains(d.Messages, Function(m) m.Contains("firmware: 0.6.14") AndAlso m.Contains("0.7.12"))
            Assert.Empty(IO.Directory.GetFiles(f.DefaultDataFolder, "*_SN00012347_*.gClr"))
            f.Close()
            f.Dispose()
        End Using
        Dim ci As CInterfaces = Connect("COM3", "00012347", &HA5, 1, "")
        ' The device still holds its 2 failures, so nothing was erased.
        Assert.Equal(2, ReadFailures(ci))
        ci.CloseConnection()
    End Sub

    ''' <summary>Measures of one TC 5.7 answer (DAILY: index = 2 x months back + half; MONTLY: 0 = newest).</summary>
    Private Shared Function ReadMeasures(ci As CInterfaces, type As CDeviceJUST868.e_TC_5_7_Reading_Type, index As Integer) As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
        Dim dev As New CDeviceJUST868(New CDevice.t_PRODUCT_DESCRIPTOR)
        dev.SetCurrentInterface = ci
        Dim tm As New CDeviceJUST868.t_TM_57_PERIODICS
        Dim err As CTMTC.e_TMTC_ERRORCODES
        ' err.ToString is the failure message, so a failed download shows the TMTC error code.
        Assert.True(dev.TC_5_7_DownloadMeasures(type, index, tm, err), err.ToString)
        Return tm.ListOfMeasures
    End Function

    <Fact>
    Public Sub Job17_restores_the_incremental_series_into_a_100R()
        FreshHost()
        ' devices.txt: 00012345's clock is 2026-12-15; the series gives each day and month end its day of the year.
        Using d As New DialogAnswerer
            Dim f As frm100R_RemoveFailures = NewForm(d, True, "COM3")
            f.rbIncremental.PerformClick()
            ' The period runs from the device's clock date back to the end of period.
            f.dtpkrFrom.Value = New Date(2026, 12, 15)
            f.dtpkrEop.Value = New Date(2026, 5, 31)
            ' Builds the series before the device panel is filled in, because building it clears
            ' that panel.
            f.cmdIncrementale.PerformClick()
            ' the series clears the device panel: the device to restore into is entered after it
            WakeUpMode(f, "00012345", &HA5, 1, "A1B2")
            f.buttExecute.PerformClick()
            Assert.True(f.GetStatus, d.AllText)
            f.Close()
            f.Dispose()
        End Using

        ' Read back: 1-15 December (up to the device's day), 17-30 November, 1-16 October; the month ends from November back.
        Dim ci As CInterfaces = Connect("COM3", "00012345", &HA5, 1, "A1B2")
        ' With index = 2 × months back + half, 0 is the first half of December, 3 = 2×1+1 the
        ' second half of November and 4 = 2×2+0 the first half of October. Entries whose Measure
        ' is &HFFFF are dropped.
        Dim days = {0, 3, 4}.SelectMany(Function(i) ReadMeasures(ci, CDeviceJUST868.e_TC_5_7_Reading_Type.DAILY, i)).Where(Function(m) m.Measure <> &HFFFF).ToList
        Dim months = ReadMeasures(ci, CDeviceJUST868.e_TC_5_7_Reading_Type.MONTLY, 0)
        ' the oldest values of the series, in its last, partly filled block: month ends 04-07/2022 and end of period 31/05/2022
        Dim oldest = ReadMeasures(ci, CDeviceJUST868.e_TC_5_7_Reading_Type.MONTLY, 48).Where(Function(m) m.daValue >= New Date(2022, 4, 1) AndAlso m.daValue < New Date(2022, 8, 1) AndAlso m.Measure <> &HFFFF).ToList
        ci.CloseConnection()
        ' The 5 values are the four month ends from April to July 2022 plus the end of period.
        Assert.Equal(5, oldest.Count)
        Assert.All(oldest, Sub(m) Assert.Equal(m.daValue.DayOfYear, CInt(m.Measure)))
        ' 15 days in December, 14 in November (17-30) and 16 in October (1-16) make 45.
        Assert.Equal(15 + 14 + 16, days.Count)
        Assert.All(days, Sub(m) Assert.Equal(m.daValue.DayOfYear, CInt(m.Measure)))
        ' The newest monthly-calendar value is the end of November, because at the device's clock
        ' December has not ended.
        Assert.Equal(New Date(2026, 11, 30), months.First(Function(m) m.Origin = CDeviceJUST868.e_MEASURE_ORIGIN.MONTHLY_CALENDAR).daValue)
        Assert.All(months, Sub(m) Assert.Equal(m.daValue.DayOfYear, CInt(m.Measure)))
    End Sub

    <Fact>
    Public Sub Job17_restores_a_saved_read_into_another_100R()
        FreshHost()
        Dim saved As String
        Using d As New DialogAnswerer
            Dim r As New frmJUST868_ManageRead(New Form, False, False, False, CDevice.brand.GIUSTO)
            r.DefaultDataFolder = r.DefaultDataFolder
            ' Deletes earlier .gRd reads of this serial, so Single below finds only the file this
            ' read saves.
            Array.ForEach(IO.Directory.GetFiles(r.DefaultDataFolder, "*00012345*.gRd"), AddressOf IO.File.Delete)
            d.Ignore(r)
            r.Show()
            r.SerialNumber = "00012345"
            r.Radio_Pan = &HA5
            r.Radio_Channel = 1
            r.BuildingPassword = "A1B2"
            r.buttExecute.PerformClick()
            saved = IO.Directory.GetFiles(r.DefaultDataFolder, "*00012345*.gRd").Single
            r.Close()
            r.Dispose()
        End Using
        Dim src As CDeviceJUST868.t_JUST868_INFO_READ
        Using s As IO.Stream = IO.File.OpenRead(saved)
            ' The saved read is kept as the reference that the restored values are compared with.
            src = New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(s)
        End Using

        Using d As New DialogAnswerer
            ' Walks the dialog's control tree breadth-first, because the file name box and the
            ' Open button can sit inside nested containers.
            d.OnDialog = Sub(dlg)
                             Dim all As New List(Of Control)
                             Dim q As New Queue(Of Control)(dlg.Controls.Cast(Of Control))
                             While q.Count > 0
                                 Dim c = q.Dequeue : all.Add(c)
                                 For Each x As Control In c.Controls : q.Enqueue(x) : Next
                             End While
                             ' Mono's file dialog: the file name is the editable combo box
                             all.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = saved
                             ' The ampersand that marks an access key is removed before the
                             ' caption is compared.
                             all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                         End Sub
            ' COM4 is the wired link to 00060001, so the radio wake-up fields are left unset.
            Dim f As frm100R_RemoveFailures = NewForm(d, True, "COM4")
            f.rbLoad.PerformClick()
            f.cmdLoadFile.PerformClick()
            f.buttExecute.PerformClick()
            Assert.True(f.GetStatus, d.AllText)
            Assert.Equal("00060001", f.SerialNumber.Trim)
            ' A file that holds another type is refused before anything of it is built.
            Assert.False(f.OpenFile(CNotASavedStructure.WriteFile("gRd")))
            Assert.False(CNotASavedStructure.Built)
            f.Close()
            f.Dispose()
        End Using

        ' The wired 00060001 (clock 2026-12-15) now shows the values saved from 00012345: 1-14 December, 17-30 November
        ' and 1-16 October (which it had none of), and its month ends.
        Dim ci As CInterfaces = Connect("COM4", Nothing, 0, 0, "")
        Dim days = {0, 3, 4}.SelectMany(Function(i) ReadMeasures(ci, CDeviceJUST868.e_TC_5_7_Reading_Type.DAILY, i)).Where(Function(m) m.Measure <> &HFFFF).ToList
        Dim months = ReadMeasures(ci, CDeviceJUST868.e_TC_5_7_Reading_Type.MONTLY, 0)
        ' Single fails the test if the monthly block at index 26 does not hold exactly one entry
        ' for 29/02/2024.
        Dim leap = ReadMeasures(ci, CDeviceJUST868.e_TC_5_7_Reading_Type.MONTLY, 26).Single(Function(m) m.daValue = New Date(2024, 2, 29))
        ci.CloseConnection()
        ' the month end 29/02/2024 of 00012345 (759) is stored as well
        Assert.Equal(759, CInt(leap.Measure))
        ' Only 1-14 December, not 15, because the saved read holds December up to the 14th; 14 +
        ' 14 + 16 gives 44 days.
        Assert.Equal(14 + 14 + 16, days.Count)
        Assert.Equal(15, months.Count)
        ' Each day read back must match exactly one daily entry of the saved read with the same
        ' date, and each month end must match one with the same date and origin.
        Assert.All(days, Sub(m) Assert.Equal(src.stMisure.ListOfDailyMeasuresNotReAligned.Single(Function(x) x.daValue.Date = m.daValue).Measure, m.Measure))
        Assert.All(months, Sub(m) Assert.Equal(src.stMisure.ListOfMontlyMeasuresNotReAligned.Single(Function(x) x.daValue.Date = m.daValue AndAlso x.Origin = m.Origin).Measure, m.Measure))
    End Sub

End Class
