' Tests of the older JUST (XBee) device class CDeviceJUST (job 28), driven as a caller would: radio port opened,
' device 00090001 woken, the class handed the connection, against the stand-in's JUST device of devices.txt.
Imports CSeCommons
Imports CSeCommons.CTMTC

Public Class DeviceJustTests

    Private Const JUST_SN As String = "00090001"

    ''' <summary>Fresh stand-in from the example devices beside the test dll.</summary>
    Private Shared Sub LoadStandIn()
        DeviceHost.CDeviceHost.Load(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(DeviceJustTests).Assembly.Location), "devices.txt"))
    End Sub

    ''' <summary>
    ''' Opens the radio port (COM3), wakes 00090001 (PAN 0x1234, channel 12, no password) as the 868 forms do, reads
    ''' its descriptor with the library's TC 1.3 and builds the class on that descriptor and connection.
    ''' </summary>
    Private Shared Function OpenJust(ByRef ci As CInterfaces, ByRef desc As CDevice.t_PRODUCT_DESCRIPTOR) As CDeviceJUST
        LoadStandIn()
        ci = New CInterfaces(False, False, CDevice.brand.JUST.ToString, False)
        Dim port As New CInterfaces.t_PORT_LIST_ENTRY With {.Number = "COM3", .InterfaceType = CInterfaces.t_INTERFACE_PORT.WSL_868}
        Assert.True(ci.Execute_OpenConnection(port, False, False))
        Dim node As UShort = 0
        Assert.True(ci.Execute_WakeUpFromSerialNumber(True, JUST_SN, node, False, False, "", False, False, &H1234US, 12, 8, 8, Nothing))
        Assert.Equal(&H42, CInt(node))

        Dim err As e_TMTC_ERRORCODES
        Dim ts As SEUTILS.t_TIMESTAMP
        Dim lib868 As New CDevice868 With {.SetCurrentInterface = ci}
        Assert.True(lib868.TC_1_3_DeviceDescriptor(desc, err, ts))
        Assert.Equal(CDeviceJUST.JUST_FIRMWARE_CODE, desc.FirmwareCode)

        Dim dev As New CDeviceJUST(desc)
        dev.SetCurrentInterface = ci
        Return dev
    End Function

    ''' <summary>Whole config table by TC 13.2, decoded.</summary>
    Private Shared Function ReadConfig(dev As CDeviceJUST, desc As CDevice.t_PRODUCT_DESCRIPTOR, ByRef table As Byte()) As CDeviceJUST.t_CONFIG_INFO
        Dim start, size, tableAddr As UInt16
        Assert.Equal(e_TMTC_ERRORCODES.NO_ERROR, dev.JUST_ReadConfigurationTable(desc, start, size, tableAddr, table))
        Assert.Equal(256, table.Length)
        Dim cfg As CDeviceJUST.t_CONFIG_INFO
        Assert.True(dev.ConvetByteArray_TO_CONFIGTABLE(desc, table, cfg))
        Return cfg
    End Function

    <Fact>
    Public Sub Job28_year_and_daily_measures_and_failure_list()
        Using d As New DialogAnswerer
            Dim ci As CInterfaces = Nothing, desc As CDevice.t_PRODUCT_DESCRIPTOR
            Dim dev = OpenJust(ci, desc)

            ' TC 5.2 (selectors 0 and 1): running period and the two closed ones. devices.txt: end period 31 May,
            ' 2026-05-31 = 968; monthly 2026-01.. = 585 753 877 937 968 0 0 0 0 62 182, 2025-12 = 368.
            Dim year As CDeviceJUST.t_DEVICE_RTU_PERIODIC_MEASURES
            Assert.Equal(e_TMTC_ERRORCODES.NO_ERROR, dev.TC_5_2_DownloadYearMeasures_Version02(ci.m_stChannel, year))
            Assert.Equal(New UShort() {62, 182}, {year.stCurrentPeriod.Monthy(9), year.stCurrentPeriod.Monthy(10)})
            Dim closed = year.stLastsPeriods(0)
            Assert.Equal(New Byte() {26, 5, 31}, {closed.DataEsercizio.Year, closed.DataEsercizio.Month, closed.DataEsercizio.Day})
            Assert.Equal(968, CInt(closed.Period))
            Assert.Equal(New UShort() {585, 753, 877, 937}, closed.Monthy.Take(4).ToArray())
            Assert.Equal(368, CInt(closed.Monthy(11)))
            Assert.Equal(&HFFFF, CInt(year.stLastsPeriods(1).Period))
            ' TC 5.2 without selector: the two closed period totals first.
            Dim year1 As CDeviceJUST.t_DEVICE_RTU_PERIODIC_MEASURES
            Assert.Equal(e_TMTC_ERRORCODES.NO_ERROR, dev.TC_5_2_DownloadYearMeasures_Version01(ci.m_stChannel, year1))
            Assert.Equal(New UShort() {968, &HFFFF}, year1.stCurrentPeriod.Periods)
            Assert.Equal(182, CInt(year1.stCurrentPeriod.Monthy(10)))

            ' TC 5.3 x 12: slot (month - 1) * 31 + day - 1, the most recent such day (device today 2026-12-15).
            Dim daily As CDeviceJUST.t_DAILY_MEASURES
            Assert.Equal(e_TMTC_ERRORCODES.NO_ERROR, dev.TC_5_3_DownloadDailyMeasures(ci.m_stChannel, daily))
            Assert.Equal(375, CInt(daily.Daily(0)))              ' 2026-01-01
            Assert.Equal(130, CInt(daily.Daily(10 * 31 + 16)))   ' 2026-11-17
            Assert.Equal(266, CInt(daily.Daily(11 * 31 + 13)))   ' 2026-12-14
            Assert.Equal(&HFFFF, CInt(daily.Daily(11 * 31 + 14))) ' today: no value yet

            ' TC 5.6: 23 entries, 5 per TC, newest first; [failures] 2026-03-09 10:00:00 = 0x0002.
            dev.SetTotalNumberOfFailureEntry = CDeviceJUST.JUST_NUMBER_OF_EVENTS_ENTRIES
            dev.SetNumberOfFailurePerTC = 5
            Dim fails() As CDevice.t_FAILURE = Nothing
            Assert.Equal(e_TMTC_ERRORCODES.NO_ERROR, dev.TC_5_6_DownloadFailuresList(ci.m_stChannel, fails))
            Assert.Equal(23, fails.Length)
            Assert.Equal(2, CInt(fails(0).ErrorCode))
            Assert.Equal(New Byte() {26, 3, 9, 10}, {fails(0).stTime.Year, fails(0).stTime.Month, fails(0).stTime.Day, fails(0).stTime.Hour})
            Assert.True(fails.Skip(1).All(Function(x) x.ErrorCode = &HFFFF AndAlso x.stTime.Year = &HFF))
            Assert.Empty(d.Messages)
            ci.CloseConnection()
        End Using
    End Sub

    <Fact>
    Public Sub Job28_status_reports_the_device_state()
        Using d As New DialogAnswerer
            Dim ci As CInterfaces = Nothing, desc As CDevice.t_PRODUCT_DESCRIPTOR
            Dim dev = OpenJust(ci, desc)

            Dim st As CDeviceJUST.t_JUST_TM51_Status
            Dim raw() As Byte = Nothing
            Dim err As e_TMTC_ERRORCODES
            Assert.True(dev.TC_5_1_GetStatus(st, raw, err, True), err.ToString)
            Assert.Equal(56, raw.Length)
            ' devices.txt: state 4, counter 272 (182 at the end of November, 266 on 14 December), 21.00 / 42.00 degrees,
            ' DTF 1-1-1, FW 0.1.2, last failure 0x0002, clock 2026-12-15.
            Assert.Equal(CDeviceJUST.e_OPERATIVE_MODES.MODE_OPERATIVE, st.CurrentMode)
            Assert.Equal(272, CInt(st.u16current_period_counter))
            Assert.Equal(90, CInt(st.u16current_month_counter))
            Assert.Equal(6, CInt(st.u32current_day_counter))
            Assert.Equal({2100, 4200}, {CInt(st.u16environment_temp), CInt(st.u16radiator_temp)})
            Assert.Equal(New Byte() {1, 1, 1, 0, 1, 2}, {st.u8DeviceFamily, st.u8DeviceType, st.u8DeviceModel, st.u8FwMajor, st.u8FwMinor, st.u8FwPatch})
            Assert.Equal(New Byte() {26, 12, 15}, {st.CSTime.Year, st.CSTime.Month, st.CSTime.Day})
            Assert.Equal(2, CInt(st.LastFailures.ErrorCode))
            Assert.True(dev.ThereIsFailure(st.LastFailures))
            Dim report As String = ""
            Assert.True(dev.FormatRTUStatusToString(raw, report))
            Assert.Contains("Vbat (mV) = 3600", report)          ' vbatt default 225 x 16 mV
            Assert.Contains("CurrentMode = MODE_OPERATIVE", report)
            Assert.Empty(d.Messages)
            ci.CloseConnection()
        End Using
    End Sub

    <Fact>
    Public Sub Job28_config_table_read_and_write_with_memory_map_and_Taylor_series()
        Using d As New DialogAnswerer
            Dim ci As CInterfaces = Nothing, desc As CDevice.t_PRODUCT_DESCRIPTOR
            Dim dev = OpenJust(ci, desc)

            ' TC 13.2 x 4: devices.txt [memory] of 00090001.
            Dim table() As Byte = Nothing
            Dim cfg = ReadConfig(dev, desc, table)
            Assert.Equal({JUST_SN, "Soggiorno", "Int. 4"}, {cfg.RTU_SN, cfg.RTU_IDENT, cfg.RTU_UTEN})
            Assert.Equal(&H1234, CInt(cfg.RADIO1_NA))
            Assert.Equal(12, CInt(cfg.RADIO1_CH))
            Assert.Equal({1.3F, 1000.0F, 1.0F, 2.5F}, {cfg.EXP, cfg.Kq60, cfg.Kc1, cfg.Kc2})
            Assert.Equal(New Byte() {31, 5, 26}, {cfg.ESE_G, cfg.ESE_M, cfg.ESE_Y})

            ' Memory map resource of the descriptor: one row per byte, filled from the table.
            Dim dt As System.Data.DataTable = Nothing
            Assert.True(CDeviceJUST.GetConfigTableFromDeviceDescriptor(desc, dt))
            Assert.Equal(256, dt.Rows.Count)
            Assert.True(dev.PopulateTable(dt, 0, 256, table, True))
            Assert.Equal({"RADIO1_NA", "0x34"}, {dt.Rows(68)("Name").ToString, dt.Rows(68)("Value").ToString})
            Assert.Equal({"RADIO1_CH", "0x0C"}, {dt.Rows(71)("Name").ToString, dt.Rows(71)("Value").ToString})

            ' TC 13.1 x 4: exponent 1.65 with its Taylor series from the resource, another dwelling; read back.
            Dim x0 As Single, f() As Single = Nothing, u16X0 As UInt16, u16F() As UInt16 = Nothing
            Assert.True(dev.getTaylorSeriesFromDescr(desc, 1.65F, x0, f, u16X0, u16F))
            Assert.Equal(500, CInt(u16X0))
            Assert.Equal(New UShort() {3186, 10515, 6835, 63941, 1076, 64524, 1130, 64132}, u16F)
            cfg.EXP = 1.65F : cfg.u16X0 = u16X0 : cfg.u16F = u16F : cfg.RTU_UTEN = "Int. 7"
            Dim buf() As Byte = Nothing, addr As UInt16
            Assert.True(dev.GetConfigStreamFromStruct(desc, cfg, buf, addr))
            Dim err As e_TMTC_ERRORCODES
            Assert.True(dev.JUST_WriteConfigurationTable(desc, addr, buf, err), err.ToString)
            Dim back = ReadConfig(dev, desc, table)
            Assert.Equal(buf, table)
            Assert.Equal(1.65F, back.EXP)
            Assert.Equal("Int. 7", back.RTU_UTEN)
            Assert.Equal(u16F, back.u16F)
            Assert.Equal(500, CInt(back.u16X0))
            Assert.Empty(d.Messages)
            ci.CloseConnection()
        End Using
    End Sub

    <Fact>
    Public Sub Job28_erase_measures_and_config_then_reset()
        Using d As New DialogAnswerer
            Dim ci As CInterfaces = Nothing, desc As CDevice.t_PRODUCT_DESCRIPTOR
            Dim dev = OpenJust(ci, desc)
            Dim err As e_TMTC_ERRORCODES
            Dim st As CDeviceJUST.t_JUST_TM51_Status
            Dim raw() As Byte = Nothing

            ' TC 1.9 [A5, 0]: histories and counter cleared (answered with the polling-test TM 0x11).
            Assert.True(dev.TC_1_9_EraseConfigTable(CDeviceJUST.JUST_TABLES_TYPE.MEASURE, err), err.ToString)
            Dim daily As CDeviceJUST.t_DAILY_MEASURES
            Assert.Equal(e_TMTC_ERRORCODES.NO_ERROR, dev.TC_5_3_DownloadDailyMeasures(ci.m_stChannel, daily))
            Assert.True(daily.Daily.All(Function(v) v = &HFFFF))
            Assert.True(dev.TC_5_1_GetStatus(st, raw, err, True))
            Assert.Equal(0, CInt(st.u16current_period_counter))

            ' TC 1.9 [A5, 1]: the whole 256-byte table erased, the device no longer programmed.
            Dim saved() As Byte = Nothing
            ReadConfig(dev, desc, saved)
            Assert.True(dev.TC_1_9_EraseConfigTable(CDeviceJUST.JUST_TABLES_TYPE.CONFIG, err), err.ToString)
            Dim start, size, tableAddr As UInt16
            Dim table() As Byte = Nothing
            Assert.Equal(e_TMTC_ERRORCODES.NO_ERROR, dev.JUST_ReadConfigurationTable(desc, start, size, tableAddr, table))
            Assert.True(table.All(Function(b) b = &HFF))
            Assert.True(dev.TC_5_1_GetStatus(st, raw, err, True))
            Assert.Equal(CDeviceJUST.e_OPERATIVE_MODES.MODE_UNPROGRAMMED, st.CurrentMode)

            ' TC 1.6: answered with the polling-test TM; its header carries the device clock (2026-12-15).
            Dim t As DateTime
            Assert.True(dev.TC_1_6_ResetDevice(t, err), err.ToString)
            Assert.Equal(New Date(2026, 12, 15), t.Date)

            ' The saved table written back: programmed and operative again.
            Assert.True(dev.JUST_WriteConfigurationTable(desc, start, saved, err), err.ToString)
            Assert.True(dev.TC_5_1_GetStatus(st, raw, err, True))
            Assert.Equal(CDeviceJUST.e_OPERATIVE_MODES.MODE_OPERATIVE, st.CurrentMode)
            Assert.Empty(d.Messages)
            ci.CloseConnection()
        End Using
    End Sub

End Class
