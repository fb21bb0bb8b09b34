' Tests of the viewers reached from the read form after a read (jobs 4-9): each test reads a stand-in device by
' wake-up as the user does, opens the viewer through its link or button and checks what it shows against devices.txt.
Imports System.Windows.Forms
Imports CSeCommons

''' <summary>
''' Every test here reads one device from devices.txt through ReadDevice and then puts a handler on
''' d.OnDialog. That handler copies what the opened viewer shows into local variables and closes the
''' viewer. The test then triggers the viewer with ClickLink or PerformClick, and the assertions run
''' only after the viewer has closed, comparing the copies with values parsed from devices.txt by
''' StandInSection and StandInDaily.
''' </summary>
Public Class ReadViewsTests

    ' devices.txt beside the test dll (under the console runner without app domains BaseDirectory is the runner's folder).
    Private Shared ReadOnly DevicesFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ReadViewsTests).Assembly.Location), "devices.txt")

    ''' <summary>Reads a stand-in device by wake-up on serial number, as from the menu's read form; returns the form, still open.</summary>
    Private Shared Function ReadDevice(d As DialogAnswerer, serial As String, pwd As String, debug As Boolean) As frmJUST868_ManageRead
        ' devices.txt is loaded again before every read, so each test starts from the device data
        ' the file describes.
        DeviceHost.CDeviceHost.Load(DevicesFile)
        ' The third constructor argument is the debug flag. Job4 passes True and later expects the
        ' status form's debug failure panel to be shown.
        Dim f As New frmJUST868_ManageRead(Nothing, False, debug, False, CDevice.brand.GIUSTO)
        f.DefaultDataFolder = f.DefaultDataFolder
        d.Ignore(f)
        f.Show()
        ' Wake-up on serial number is switched on before the serial, PAN, channel and password are
        ' typed, and then Start is pressed.
        f.AllowWakeupOnSerialNumber = True
        f.SerialNumber = serial
        f.Radio_Pan = &HA5
        f.Radio_Channel = 1
        f.BuildingPassword = pwd
        ' PerformClick runs the whole read before it returns. If the read fails, the test stops at
        ' the next assertion, and every dialog text collected so far appears in the failure
        ' message.
        f.buttExecute.PerformClick()
        Assert.Contains("Lettura Completata con successo", d.AllText)
        Return f
    End Function

    ''' <summary>Clicks a link label as the user does (raises its LinkClicked).</summary>
    Private Shared Sub ClickLink(link As LinkLabel)
        ' OnLinkClicked is protected, so it is called through reflection to raise LinkClicked. The
        ' Link passed in the event arguments is Nothing, so this works only with handlers that do
        ' not look at which link was clicked.
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(link, {New LinkLabelLinkClickedEventArgs(Nothing)})
    End Sub

    ''' <summary>The lines of one section ([daily], [memory]...) of one device in devices.txt.</summary>
    Private Shared Function StandInSection(serial As String, section As String) As List(Of String)
        ' Scans devices.txt line by line, keeping two values: the current section name and the
        ' serial of the last [device] block.
        Dim res As New List(Of String)
        Dim dev As String = "", sec As String = ""
        For Each raw In IO.File.ReadAllLines(DevicesFile)
            ' Anything after '#' is dropped and the rest trimmed; for example "serial = 00012345 #
            ' note" becomes "serial = 00012345".
            Dim l = raw.Split("#"c)(0).Trim
            If l.StartsWith("[") Then
                ' Section names are lowercased, so "[Daily]" matches the request "daily".
                sec = l.Trim("["c, "]"c).ToLowerInvariant
            ElseIf sec = "device" AndAlso l.StartsWith("serial") Then
                ' dev keeps this serial through every later section until another [device] block
                ' gives a new serial line.
                dev = l.Split("="c)(1).Trim
            ElseIf dev = serial AndAlso sec = section AndAlso l <> "" Then
                ' A line is collected only while both the device and the section match; blank
                ' lines are skipped.
                res.Add(l)
            End If
        Next
        ' Lines come back in file order. The result is empty if the serial or the section is
        ' absent.
        Return res
    End Function

    ''' <summary>The stand-in's daily values of a device by date.</summary>
    Private Shared Function StandInDaily(serial As String) As Dictionary(Of Date, Integer)
        Dim res As New Dictionary(Of Date, Integer)
        ' Each [daily] line has the form "yyyy-MM-dd = v1 v2 ...". The values belong to
        ' consecutive days starting at that date; for example "2026-12-01 = 5 6" gives 1 December
        ' = 5 and 2 December = 6.
        For Each l In StandInSection(serial, "daily")
            Dim day = Date.ParseExact(l.Split("="c)(0).Trim, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            For Each v In l.Split("="c)(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' The indexer assignment lets a later line overwrite an earlier one for the same
                ' day instead of throwing on a duplicate key.
                res(day) = CInt(v)
                day = day.AddDays(1)
            Next
        Next
        Return res
    End Function

    ''' <summary>
    ''' Walks the whole control tree depth first, each parent before its children. This finds
    ''' controls nested in panels, which a form's own Controls collection would not reach.
    ''' </summary>
    Private Shared Iterator Function AllControls(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In AllControls(x)
                Yield y
            Next
        Next
    End Function

    ''' <summary>Answers the Save As dialog: types this full path as file name and clicks Save; returns the proposed name.</summary>
    Private Shared Function AnswerSaveAs(v As Form, path As String) As String
        ' The exact type test skips controls derived from ComboBox. The first plain ComboBox in
        ' DropDown style is taken as the file-name box.
        Dim name = AllControls(v).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
        ' The name the form proposed is read before it is overwritten, so the caller can check it.
        Dim proposed = name.Text
        name.Text = path
        ' The "&" is removed because a button caption may carry a mnemonic, as in "&Save".
        AllControls(v).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
        Return proposed
    End Function

    <Fact>
    Public Sub Job4_status_view_shows_report_and_failures_of_the_read()
        Using d As New DialogAnswerer
            Dim f = ReadDevice(d, "00012345", "A1B2", True)
            Dim report As String = Nothing, title As String = Nothing, debugShown As Boolean, debugRows As Integer
            Dim rows As New List(Of DataGridViewRow)
            ' The status form is the only dialog expected, so any other form shown here throws an
            ' InvalidCastException and fails the test.
            d.OnDialog = Sub(v)
                             Dim s = DirectCast(v, frmJUST868_showStatus)
                             report = s.rtbReportStatus.Text
                             title = s.lblDeviceSerialNumber.Text & " " & s.lblDeviceFirmwareVersion.Text & " " & s.lblDeviceFTM_Model.Text
                             rows.AddRange(s.dgwUserFailures.Rows.Cast(Of DataGridViewRow))
                             ' Panel2 of splitFailure is the debug failure panel. It must be open
                             ' because this read was made with debug = True.
                             debugShown = Not s.splitFailure.Panel2Collapsed
                             debugRows = s.dgvDebugFailure.Rows.Count
                             v.Close()
                         End Sub
            ClickLink(f.lblShowStatus)

            Assert.Equal("00012345 0.10.5 (1) GIUSTO 100R", title)
            ' devices.txt: 4 resets, last failure 0x0004, counter 272, end period 31/05/2026 = 968, vbatt status 96 -> 85 + 0.15 * 96 %,
            ' wake-ups 37 + this one, 2 invalid (counted by tens from FW 0.8.18), temperatures, battery capacity 1250.
            For Each line In {" Number Of Reset = 4", " Last Failure = 0x0004 (28/11/2026 11:05:33)", " Current Consumption = 272",
                              " Last Period Consumption = 968", " Last Period Date = " & New Date(2026, 5, 31).ToShortDateString, " Vbatt (%) = 99",
                              " Application State = OPERATIVE", " Number of Valid Wakeup = 38", " Number of Invalid Wakeup = 20", " CBIT = 0x0000",
                              "Trad = " & 48.2.ToString & " °C", "Tamb = " & 21.5.ToString & " °C", "Battery Remaining = 1250  mAh"}
                ' CR characters are removed and LF is appended, so each expected line must run to
                ' a line end under either line ending. The leading space fixes where it starts.
                ' For example, Vbatt works out as 85 + 0.15 * 96 = 99.4, which is shown as 99.
                Assert.Contains(line & vbLf, report.Replace(vbCr, ""))
            Next
            ' The failure log, newest first; debug mode shows the dates of the device clock, not realigned.
            Assert.Equal({"0x0004 2026-11-28 11:05:33", "0x0010 2026-02-02 22:40:51", "0x0004 2026-01-12 03:14:07"},
                         rows.Select(Function(r) CStr(r.Cells("Failure Code").Value) & " " & CDate(r.Cells("Date").Value).ToString("yyyy-MM-dd HH:mm:ss")).ToArray)
            ' Every row of the user failure grid must be drawn in red, whatever its code.
            Assert.All(rows, Sub(r) Assert.Equal(Drawing.Color.Red, r.DefaultCellStyle.ForeColor))
            Assert.True(debugShown)
            ' The debug log was not downloaded: the user failures are not repeated in its grid.
            Assert.Equal(0, debugRows)
            f.Close()
        End Using
    End Sub

    ' Job 4: a failure whose time stamp is not a date is still listed, without a date.
    <Fact>
    Public Sub Job4_status_failure_grid_keeps_a_failure_whose_date_cannot_be_read()
        Dim log(1) As CDevice.t_FAILURE
        log(0).ErrorCode = 4
        log(0).stTime = SEUTILS.CUtils.ConvertDateToTimestamp(New Date(2026, 3, 5, 10, 0, 0))
        log(1).ErrorCode = 1    ' all-zero time stamp: month 0
        ' The form is built but never shown; ShowFailures is called on it directly, and Using
        ' disposes it.
        Using s As New frmJUST868_showStatus(Nothing, False, False, Nothing)
            Dim dt As Data.DataTable = Nothing
            ' ShowFailures must still return True, and the table must keep both entries in log
            ' order, even though the second time stamp is not a valid date.
            Assert.True(s.ShowFailures(Nothing, New CDeviceJUST868.t_JUST868_Failures With {.stFailures = log}, s.dgwUserFailures, dt))
            Assert.Equal({"0x0004", "0x0001"}, dt.Rows.Cast(Of Data.DataRow).Select(Function(r) CStr(r("Failure Code"))).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub Job5_history_grid_and_end_period_table_hold_the_stand_in_values()
        Using d As New DialogAnswerer
            Dim f = ReadDevice(d, "00012345", "A1B2", False)
            Dim daily = StandInDaily("00012345")
            Dim cells As New Dictionary(Of Date, DataGridViewCell)
            ' The end-of-period table is disposed when it closes: its rows are read while it is open.
            Dim periods As New List(Of String), eom As New List(Of Tuple(Of String, Date, Integer, Drawing.Color))
            d.OnDialog = Sub(v)
                             If TypeOf v Is frmJUST868_ShowHistory Then
                                 Dim h = DirectCast(v, frmJUST868_ShowHistory)
                                 For Each r As DataGridViewRow In h.dgwRTUDailyMeasure.Rows
                                     ' The first cell holds "MM/yyyy", and "01/" is put in front
                                     ' to get the first day of the month; for example "11/2026"
                                     ' becomes 2026-11-01.
                                     Dim month = Date.ParseExact("01/" & CStr(r.Cells(0).Value), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                                     For day = 1 To 31
                                         ' Columns 1 to 31 are the days of the month. DBNull cells
                                         ' are skipped, and column 17 of 11/2026 maps to
                                         ' 2026-11-17.
                                         If Not IsDBNull(r.Cells(day).Value) Then cells(month.AddDays(day - 1)) = r.Cells(day)
                                     Next
                                 Next
                                 ' The three period-change labels and the change-day label are
                                 ' copied while the history dialog is still open.
                                 periods.AddRange({h.lblResetDate0.Text & " " & h.lblConsumption0.Text, h.lblResetDate1.Text & " " & h.lblConsumption1.Text,
                                                   h.lblResetDate2.Text & " " & h.lblConsumption2.Text, h.lblChangeYear.Text})
                                 ' The end-of-period table is a dialog opened from this one: click once this dialog runs its loop.
                                 v.BeginInvoke(Sub()
                                                   ' PerformClick returns only after the end-of-period
                                                   ' dialog has been handled by the Else branch. Only
                                                   ' then does v.Close shut the history dialog.
                                                   h.ViewEOM_Button.PerformClick()
                                                   v.Close()
                                               End Sub)
                             Else
                                 ' Any dialog other than the history is taken to be
                                 ' dlgEndPeriodTable. Its rows are copied into tuples of plain
                                 ' values before Close disposes the grid.
                                 eom.AddRange(DirectCast(v, dlgEndPeriodTable).dgvEndPeriod.Rows.Cast(Of DataGridViewRow).Select(
                                              Function(r) Tuple.Create(CStr(r.Cells("dgvcEndPeriodType").Value), CDate(r.Cells("dgcvData").Value),
                                                                       CInt(r.Cells("dgvcMeasureValue").Value), r.DefaultCellStyle.BackColor)))
                                 v.Close()
                             End If
                         End Sub
            ClickLink(f.lblShowMeasure)

            ' The device keeps 18 months of days (07/2025 to yesterday): each shown day holds the stand-in's value.
            Dim kept = daily.Keys.Where(Function(x) x >= New Date(2025, 7, 1) AndAlso x < Date.Today).ToList
            ' The counts are equal and every kept day is found among the cells, so the grid shows
            ' exactly the kept days and no others.
            Assert.Equal(kept.Count, cells.Count)
            For Each day In kept
                Assert.Equal(daily(day).ToString, CStr(cells(day).Value))
            Next
            ' Each failure marks the days from its own to the next one's (the last one: to the day after) as red cells with a tooltip.
            Assert.StartsWith("Failure: 0010", cells(New Date(2026, 6, 15)).ToolTipText)
            ' 2026-06-15 falls between failure 0x0010 (2026-02-02) and the next one, so it carries
            ' 0010. 2026-11-29 is the day after the newest failure (2026-11-28) and is still
            ' marked.
            Assert.StartsWith("Failure: 0004", cells(New Date(2026, 11, 29)).ToolTipText)
            Assert.Equal(Drawing.Color.Red, cells(New Date(2026, 11, 29)).Style.ForeColor)
            ' 2026-12-01 lies beyond the day after the newest failure, so it has no tooltip.
            Assert.Equal("", cells(New Date(2026, 12, 1)).ToolTipText)
            ' 2025-10-01 comes before the oldest failure (2026-01-12), so it is drawn blue, not
            ' red.
            Assert.Equal(Drawing.Color.Blue, cells(New Date(2025, 10, 1)).Style.ForeColor)
            ' The last three period changes ([end period]) and the change day 31/05 of the configuration.
            Assert.Equal({"Cambio periodo: " & New Date(2026, 5, 31).ToShortDateString & " Consumo:968",
                          "Cambio periodo: " & New Date(2025, 5, 31).ToShortDateString & " Consumo:968",
                          "Cambio periodo: " & New Date(2024, 5, 31).ToShortDateString & " Consumo:974", "31/05"}, periods.ToArray)
            ' End-of-period table: the four period changes highlighted, the month ends with the [monthly] values.
            Dim ends = eom.Where(Function(r) r.Item1 = "END_PERIOD_CALENDAR").ToList
            ' The table lists four period changes, newest first, while the history labels show
            ' only the last three.
            Assert.Equal({"2026-05-31 968", "2025-05-31 968", "2024-05-31 974", "2023-05-31 968"},
                         ends.Select(Function(r) r.Item2.ToString("yyyy-MM-dd") & " " & r.Item3.ToString).ToArray)
            Assert.All(ends, Sub(r) Assert.Equal(Drawing.Color.DarkKhaki, r.Item4))
            ' What is left after removing the period rows are the month ends. ToDictionary would
            ' throw if two of them shared a date.
            Dim months = eom.Except(ends).ToDictionary(Function(r) r.Item2, Function(r) r.Item3)
            Assert.Equal(937, months(New Date(2026, 4, 30)))
            ' 2024-02-29 is the end of February in a leap year.
            Assert.Equal(759, months(New Date(2024, 2, 29)))
            Assert.Equal(182, months(New Date(2026, 11, 30)))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Job6_configuration_view_shows_the_table_in_hex_and_decimal_and_saves_it()
        Using d As New DialogAnswerer
            Dim f = ReadDevice(d, "00012345", "A1B2", True)
            ' A 256-byte buffer holds the [memory] section. An address above 255 in devices.txt
            ' would throw here.
            Dim memory(255) As Byte
            For Each l In StandInSection("00012345", "memory")
                ' Each [memory] line is "addr: b b ...", with a hex address and hex bytes at
                ' consecutive addresses; for example "A0: 01 02" sets memory(160) = 1 and
                ' memory(161) = 2.
                Dim a = Convert.ToInt32(l.Split(":"c)(0), 16)
                For Each b In l.Split(":"c)(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    memory(a) = Convert.ToByte(b, 16)
                    a += 1
                Next
            Next
            ' A fresh GUID-named folder keeps the saved file apart from other runs. It is deleted
            ' only if every assertion before the Delete passes.
            Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "read2_" & Guid.NewGuid.ToString("N"))
            IO.Directory.CreateDirectory(folder)
            Dim csv = IO.Path.Combine(folder, "config.csv")
            Dim hex As New List(Of String), dec As New List(Of String), proposed As String = Nothing
            d.OnDialog = Sub(v)
                             If TypeOf v Is frmJUST868_showConfig Then
                                 Dim c = DirectCast(v, frmJUST868_showConfig)
                                 hex.AddRange(c.dgwRTUConfigurations.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Address").Value) & "=" & CStr(r.Cells("Value").Value)))
                                 ' Checking the decimal option rewrites the Value column, so the
                                 ' same rows are read a second time.
                                 c.rdbShowDec.Checked = True
                                 dec.AddRange(c.dgwRTUConfigurations.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Address").Value) & "=" & CStr(r.Cells("Value").Value)))
                                 ' The save is queued with BeginInvoke so it runs after the config
                                 ' dialog is up. The Save As that it opens is then answered by the
                                 ' Else branch.
                                 v.BeginInvoke(Sub()
                                                   c.buttSaveTableToFile.PerformClick()
                                                   v.Close()
                                               End Sub)
                             Else
                                 proposed = AnswerSaveAs(v, csv)
                             End If
                         End Sub
            ClickLink(f.lblShowConfigurations)

            ' Layout 106..244 of SW10Z101_A__: one row per byte 0..243, every one shown in debug mode.
            Assert.Equal(Enumerable.Range(0, 244).Select(Function(a) "0x" & a.ToString("X4") & "=0x" & memory(a).ToString("X2")), hex)
            ' Rows cover addresses 0 to 243. In hex mode each shows "0x" plus two digits; in
            ' decimal mode it shows plain decimal.
            Assert.Equal(Enumerable.Range(0, 244).Select(Function(a) "0x" & a.ToString("X4") & "=" & memory(a).ToString), dec)
            Assert.Matches("^CONFIG_TABLE_F01T01M03_SW10Z101_A___FW001005_SN00012345_\d{12}\.csv$", proposed)
            Dim lines = IO.File.ReadAllLines(csv)
            Assert.Equal(245, lines.Length)
            Assert.Equal("0x0003;Serial number (factory) [3];8;STR;49", lines(4))
            Assert.Equal("0x00A0;", lines(&HA0 + 1).Substring(0, 7))
            Assert.EndsWith(";" & memory(&HA0).ToString, lines(&HA0 + 1))
            f.Close()
            IO.Directory.Delete(folder, True)
        End Using
    End Sub

    <Fact>
    Public Sub Job7_export_writes_one_sheet_row_per_daily_measure_and_the_text_report()
        Using d As New DialogAnswerer
            Dim f = ReadDevice(d, "00012345", "A1B2", True)
            Dim daily = StandInDaily("00012345")
            Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "read2_" & Guid.NewGuid.ToString("N"))
            IO.Directory.CreateDirectory(folder)
            Dim xls = IO.Path.Combine(folder, "export.xls")
            Dim proposed As String = Nothing
            ' Any dialog shown during the export is taken to be the Save As and answered with the
            ' .xls path.
            d.OnDialog = Sub(v) proposed = AnswerSaveAs(v, xls)
            ' "Open the file?" answered No: nothing is launched.
            d.Reply = Function(t) If(t.StartsWith("Aprire il File?"), "No", Nothing)
            f.tsbExportLetture.PerformClick()

            ' The proposed name is built from model, serial and today's date, so the expected
            ' value is computed at run time.
            Assert.Equal("Lettura_GIUSTO 100R_SN_00012345_Del_" & Date.Today.ToString("yyyyMMdd") & ".xls", proposed)
            Assert.Contains("Aprire il File? ", d.Messages)
            Dim ns As Xml.Linq.XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
            ' The .xls is read as an XML spreadsheet; each Row becomes a list of its Cell texts.
            Dim table = Xml.Linq.XDocument.Load(xls).Descendants(ns + "Row").Select(Function(r) r.Elements(ns + "Cell").Select(Function(c) c.Value).ToList).ToList
            Dim header = table(0)
            ' Columns are found by their header text, so the check does not depend on column
            ' order.
            Dim iSn = header.IndexOf("SN"), iDate = header.IndexOf("DATA LETTURA ATTUALE"), iValue = header.IndexOf("LETTURA ATTUALE")
            ' One row per day the device keeps (07/2025 to yesterday), each with the stand-in's value.
            Dim kept = daily.Keys.Where(Function(x) x >= New Date(2025, 7, 1) AndAlso x < Date.Today).ToList
            ' One row is subtracted for the header.
            Assert.Equal(kept.Count, table.Count - 1)
            For Each row In table.Skip(1)
                Assert.Equal("00012345", row(iSn))
                ' The date is parsed with the invariant culture. A date missing from devices.txt
                ' would throw KeyNotFoundException.
                Assert.Equal(daily(Date.Parse(row(iDate), Globalization.CultureInfo.InvariantCulture)).ToString, row(iValue))
            Next
            ' The text report is expected beside the sheet, with the same base name and a .txt
            ' extension.
            Dim txt = IO.File.ReadAllText(IO.Path.Combine(folder, "export.txt"))
            Assert.Contains("Serial Number = 00012345", txt)
            Assert.Contains("Lettura =272", txt)
            f.Close()
            IO.Directory.Delete(folder, True)
        End Using
    End Sub

    <Fact>
    Public Sub Job8_wmbus_view_shows_the_settings_of_a_100N2_read_only()
        Using d As New DialogAnswerer
            ' 00030001 is read with an empty password.
            Dim f = ReadDevice(d, "00030001", "", False)
            Dim shown As String = Nothing, editable As Boolean = True
            d.OnDialog = Sub(v)
                             Dim w = DirectCast(v, dlgHcaOmsWmbus)
                             shown = String.Join("|", w.cboWorkMode.Text, w.txtTxSecDelay.Text, w.txtStartHour.Text, w.txtEndHour.Text,
                                                 w.clbDaysOfWeek.CheckedIndices.Count, w.clbWeeksOfMonth.CheckedIndices.Count, w.clbMonthsOfYear.CheckedIndices.Count, w.txtAESKey.Text)
                             ' editable becomes True if any field can be changed or if Cancel is
                             ' offered. A read-only view must leave all of these off.
                             editable = w.cboWorkMode.Enabled OrElse Not w.txtTxSecDelay.ReadOnly OrElse w.clbDaysOfWeek.Enabled OrElse w.Cancel_Button.Visible
                             w.OK_Button.PerformClick()
                         End Sub
            Assert.True(f.lklViewWMbusConfigurazion.Visible)
            ' The expected text follows from the memory values: 0x1E = 30 s, hours 6 and 0x14 =
            ' 20, 7 bits set in 0x7F, 4 in 0x0F and 12 in 0x0FFF. A key of 16 bytes of 0xFF gives
            ' 32 "F" characters.
            ClickLink(f.lklViewWMbusConfigurazion)

            ' devices.txt memory 249..272: mode 1, every 0x1E s, 6 to 0x14 h, months 0x0FFF, weeks 0x0F, days 0x7F, key all 0xFF.
            Assert.Equal("TX_ONLY (1)|30|6|20|7|4|12|" & New String("F"c, 32), shown)
            Assert.False(editable)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Job9_log_view_shows_the_session_log_and_the_trace_window_opens()
        Using d As New DialogAnswerer
            Dim f = ReadDevice(d, "00012345", "A1B2", True)
            Dim logText As String = Nothing, logFile As String = Nothing, serial As String = Nothing
            d.OnDialog = Sub(v)
                             Dim l = DirectCast(v, frmShowLogFile)
                             logText = l.rtbReportLog.Text
                             logFile = l.lblFilename.Text
                             serial = l.lblDeviceSerialNumber.Text
                             l.OK_Button.PerformClick()
                         End Sub
            Assert.True(f.buttShowLog.Visible)
            ClickLink(f.buttShowLog)

            Assert.Equal("00012345", serial)
            ' The log file must sit directly in the read folder.
            Assert.Equal(IO.Path.Combine(f.DefaultDataFolder, IO.Path.GetFileName(logFile)), logFile)
            ' The shown text must equal the file's content, ignoring CR characters and trailing
            ' whitespace.
            Assert.Equal(IO.File.ReadAllText(logFile).Replace(vbCr, "").TrimEnd, logText.Replace(vbCr, "").TrimEnd)
            Assert.Contains("WAKEUP SN 00012345 woken, node 0x3001", logText)
            Assert.Contains("Lettura Completata con successo", logText)

            f.tsbShowLog.PerformClick()
            ' The trace window is found as the one open form owned by f. Single fails the test if
            ' there is none or more than one.
            Dim trace = Application.OpenForms.Cast(Of Form).Single(Function(x) x.Owner Is f)
            Dim lines = trace.Controls.OfType(Of ListBox).Single.Items.Cast(Of Object).Select(Function(x) x.ToString).ToList
            Assert.Contains(lines, Function(x) x.EndsWith("Lettura Completata con successo"))
            f.Close()
            ' Closing f must also dispose the trace window it owns.
            Assert.True(trace.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub Failure_marks_days_from_each_failure_to_the_next_in_time()
        ' The device lists its failures newest first, empty slots 0xFFFF.
        Dim log(2) As CDevice.t_FAILURE
        ' Entries run newest first: 5 March is placed before 3 March, and the 0xFFFF slot marks an
        ' empty entry.
        log(0).ErrorCode = 4 : log(0).stTime = SEUTILS.CUtils.ConvertDateToTimestamp(New Date(2026, 3, 5, 10, 0, 0))
        log(1).ErrorCode = 1 : log(1).stTime = SEUTILS.CUtils.ConvertDateToTimestamp(New Date(2026, 3, 3, 8, 0, 0))
        log(2).ErrorCode = &HFFFF
        Dim days As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
        ' There is one entry per day from 2 to 7 March, each with its day number as Measure.
        For d = 2 To 7
            days.Add(New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY With {.daValue = New Date(2026, 3, d), .Measure = d})
        Next
        ' The expected codes trace as follows. 2 March comes before any failure and gets 0; 3 and
        ' 4 March get 1. On 5 March code 1 ends and code 4 begins, giving 1 Or 4 = 5. 6 March gets
        ' 4, and 7 March gets 0.
        Assert.True(CDeviceJUST868.AppendFailureInfoToMeasure(days, log, Nothing))
        ' 3 March opens code 1 up to 5 March, which also opens code 4 up to the day after.
        Assert.Equal({0, 1, 1, 5, 4, 0}, days.Select(Function(x) x.FailureCode).ToArray)
        Assert.Equal(New Date(2026, 3, 3, 8, 0, 0), days(1).daFailureDate)
    End Sub
End Class
