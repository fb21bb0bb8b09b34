' Tests of the production-station API (C100R) and of the CDeviceJUST868 calls that only the larger program makes,
' against the device stand-in: the wired device 00060001 on COM4, the radio dongle on COM3.
Imports System.IO
Imports ELSALIN.CDeviceJUST868
Imports RS = ELSALIN.C100R.T_INTERFACE_TYPE
Imports E = ELSALIN.C100R.E_ERROR_CODE

Public Class ProductionTests

    Private Const WIRED_SN As String = "00060001"

    ' devices.txt beside the test dll (the runner's -noappdomain makes BaseDirectory the runner's folder).
    Private Shared Sub FreshStandIn()
        DeviceHost.CDeviceHost.Load(Path.Combine(Path.GetDirectoryName(GetType(ProductionTests).Assembly.Location), "devices.txt"))
    End Sub

    ' A production station as the larger program sets it up: dongle on PAN 0xA5, channel 1, own id 0x0001, PL 3.
    Private Shared Function NewStation() As C100R
        FreshStandIn()
        Dim c As New C100R
        c.WSL_NA = &HA5
        c.WSL_CH = 1
        c.WSL_NID = &H1
        c.WSL_PL = 3
        ' Node id the station addresses over radio; tests that pass &H3106 to radio set-up calls
        ' check that it changes to that value.
        c.Device_NID = &H3006
        Return c
    End Function

    <Fact>
    Public Sub Reset_polling_and_descriptor_over_the_wired_link()
        Dim c As C100R = NewStation()
        ' err starts as GENERIC_ERROR, so a later check for OK shows that the call itself wrote
        ' the code.
        Dim err As E = E.GENERIC_ERROR
        Assert.True(c.ResetDevice(RS.RS232, err))
        Assert.Equal(E.OK, err)

        Dim t As Date
        ' PollingTest returns the device clock in t; the one-minute window on each side allows for
        ' time passing since the load.
        Assert.True(c.PollingTest(RS.RS232, t, err))
        ' devices.txt: clock 2026-12-15 09:00:00 at load
        Assert.InRange(t, #12/15/2026 8:59:00 AM#, #12/15/2026 9:01:00 AM#)

        Dim model As String = "", fw As String = "", board As String = "", code As String = "", sn As String = ""
        Assert.True(c.GetDeviceDescriptor(RS.RS232, model, fw, board, code, sn, t, err))
        ' The expected model name comes from the same helper with family 1, type 1, model 3, so
        ' the text is not written into the test.
        Assert.Equal(CSeCommons.CDevice.GetModelNameFromDTF(1, 1, 3, CSeCommons.CDevice.brand.NotSet), model)
        Assert.Equal("0.10.2", fw)
        Assert.Equal("1", board)
        Assert.Equal("SW10Z101_A__", code)
        Assert.Equal(WIRED_SN, sn)

        Dim desc As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR = Nothing
        ' Second overload of the descriptor call, filling the product descriptor structure instead
        ' of separate strings.
        Assert.True(c.GetDeviceDescriptor(RS.RS232, desc, t, err))
        Assert.Equal(WIRED_SN, desc.SerialNumber.Trim)
        Assert.Equal(CByte(3), desc.DeviceModel)

        ' the reset was counted by the device
        Dim cur As UShort, inv As UInteger, wor As UShort, resets As Byte, por As Byte, sp As Byte, q As UShort
        Assert.True(c.GetStatus(RS.RS232, t, cur, inv, wor, resets, por, sp, q, err))
        Assert.Equal(CByte(1), resets)
    End Sub

    <Fact>
    Public Sub Rssi_temperatures_and_serial_number_write()
        Dim c As C100R = NewStation()
        Dim err As E = E.GENERIC_ERROR
        Dim rssi, lqi As Double
        ' The channel and node id passed here (2 and &H3106) are kept by the station afterwards,
        ' as the next two assertions show.
        Assert.True(c.GetDeviceReceivedLastRSSI(RS.RS232, True, &HA5, 2, &H3106, 5, rssi, lqi, err))
        ' Over this call the RSSI comes back negative, unlike GetSetICTCommand, which returns the
        ' same device value as a positive 70.
        Assert.Equal(-70.0, rssi)          ' rssi 70 (default), negated
        Assert.Equal(100.0, lqi)
        Assert.Equal(CByte(2), c.WSL_CH)   ' the next radio open uses the device's new channel
        Assert.Equal(CUShort(&H3106), c.Device_NID)

        Dim trad, tamb As Double, ibit, cbit, vbatt, rev As Integer, button, tamper, cfg1, cfg2 As Boolean
        ' Several results are read in a single call: temperatures, bit results, battery, revision
        ' and the four IO flags.
        Assert.True(c.GetProductionTempAndStatusAndIO(RS.RS232, trad, tamb, ibit, cbit, vbatt, button, tamper, cfg1, cfg2, rev, err))
        Assert.Equal(24.5, trad)
        Assert.Equal(24.0, tamb)
        Assert.Equal(0, ibit)
        Assert.Equal(0, cbit)
        Assert.Equal(229 * 16, vbatt)
        Assert.Equal(1, rev)
        Assert.True(cfg1)                   ' io 0x01
        Assert.False(cfg2)
        Assert.False(button)

        ' The new serial is checked by reading the descriptor back, which shows the write was
        ' stored by the device and not just acknowledged.
        Assert.True(c.WriteSerialNumber(RS.RS232, "00061234", err))
        Assert.Equal(E.OK, err)
        Dim model As String = "", fw As String = "", board As String = "", code As String = "", sn As String = ""
        Dim t As Date
        Assert.True(c.GetDeviceDescriptor(RS.RS232, model, fw, board, code, sn, t, err))
        Assert.Equal("00061234", sn)
    End Sub

    <Fact>
    Public Sub IO_lcd_and_sleep_then_a_call_to_the_sleeping_radio_fails()
        Dim c As C100R = NewStation()
        Dim err As E = E.GENERIC_ERROR
        Dim button, tamper, cfg1, cfg2 As Boolean
        ' Same IO flags as the production temperature call returned; here they are read on their
        ' own.
        Assert.True(c.GetProductionIO(RS.RS232, button, tamper, cfg1, cfg2, err))
        Assert.True(cfg1)
        Assert.False(cfg2)
        Assert.False(button)
        ' Six LCD characters followed by six flags; err is checked for OK afterwards.
        Assert.True(c.PrintLCD(RS.RS232, e_LCD_CHAR_MAP.CHAR_1, e_LCD_CHAR_MAP.CHAR_2, e_LCD_CHAR_MAP.CHAR_3,
                               e_LCD_CHAR_MAP.CHAR_4, e_LCD_CHAR_MAP.CHAR_5, e_LCD_CHAR_MAP.CHAR_6,
                               True, False, True, False, False, False, err))
        Assert.Equal(E.OK, err)

        ' radio on (PAN 0xA5, channel 1), then the device is reached through the dongle and sent to sleep
        Assert.True(c.SetupDeviceSideRadio(RS.RS232, True, &HA5, 1, &H3006, 3, err))
        ' Sent through the dongle, not the wired link.
        Assert.True(c.ForceToSleep(RS.WSL868, err))
        Assert.Equal(E.OK, err)
        ' Once the device sleeps, the radio call gets no answer. The error is the TMTC TIMEOUT
        ' code cast to E, so the two enumerations must share that numeric value for the assertion
        ' to pass.
        Assert.False(c.GetProductionIO(RS.WSL868, button, tamper, cfg1, cfg2, err))
        Assert.Equal(CType(CSeCommons.CTMTC.e_TMTC_ERRORCODES.TIMEOUT, E), err)
    End Sub

    <Fact>
    Public Sub Device_radio_and_button_TMs()
        Dim c As C100R = NewStation()
        Dim err As E = E.GENERIC_ERROR
        ' Channel 2, node &H3106 and PL 4 are also stored in the station's Device_NID and
        ' Device_PL, and the radio call below is addressed with them.
        Assert.True(c.SetupDeviceSideRadio(RS.RS232, True, &HA5, 2, &H3106, 4, err))
        Assert.Equal(CUShort(&H3106), c.Device_NID)
        Assert.Equal(CByte(4), c.Device_PL)
        ' through the dongle, addressed to the node id just set
        Dim desc As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR = Nothing
        Dim t As Date
        Assert.True(c.GetDeviceDescriptor(RS.WSL868, desc, t, err))
        Assert.Equal(WIRED_SN, desc.SerialNumber.Trim)
        ' LastRSSIValue is set from the radio TM; the wired call at the next step puts it back to
        ' 0.
        Assert.Equal(-70.0, c.LastRSSIValue)   ' that TM came by radio: rssi 70 (default) in dBm

        ' TM on button press, collected while the wired link stays open
        Assert.True(c.ForceToSendTMwhenButtonIsPressed(RS.RS232, err, True))
        Assert.Equal(0.0, c.LastRSSIValue)     ' none on the wired link
        Assert.True(c.WaitTMfromButton)
        DeviceHost.CDeviceHost.Instance.PressButton(WIRED_SN)
        Dim tms As List(Of t_PRODUCTION_TEST_TM) = c.GetTMRxFromButtonPressed(True)
        Assert.NotEmpty(tms)
        Assert.True(CDeviceJUST868.ConvertIORegisterToStruct(tms.Last.u8Button, True).ButtonPressed)
        ' Raw value 2450 is the same temperature that the converting calls report as 24.5, that is
        ' hundredths of a degree.
        Assert.Equal(CUShort(2450), tms.Last.u16Trad)
        Assert.Empty(c.GetTMRxFromButtonPressed(False))
        Assert.True(c.CloseConnetion(RS.RS232, err))
        DeviceHost.CDeviceHost.Instance.PressButton(WIRED_SN)
        Assert.Empty(c.GetTMRxFromButtonPressed(False))

        ' waiting for the TM: the button is pressed while the call waits
        Dim trad, tamb As Double, ibit, cbit, vbatt, app, rev As Integer, button, tamper, cfg1, cfg2 As Boolean
        ' A Windows Forms timer raises Tick on the creating thread's message loop. So the press at
        ' 150 ms can only happen while the call below is waiting if that wait lets messages be
        ' processed.
        Using press As New Windows.Forms.Timer With {.Interval = 150}
            AddHandler press.Tick, Sub()
                                       ' Stopping inside the handler makes the timer press the
                                       ' button only once.
                                       press.Stop()
                                       DeviceHost.CDeviceHost.Instance.PressButton(WIRED_SN)
                                   End Sub
            press.Start()
            ' Waits up to 2000 ms, well past the 150 ms press, for the TM sent after the button
            ' press.
            Assert.True(c.GetAsynchProductionTestTmAfterReset(RS.RS232, 2000, trad, tamb, ibit, cbit, vbatt, button, tamper, cfg1, cfg2, app, rev, t, err))
        End Using
        Assert.Equal(E.OK, err)
        Assert.True(button)
        Assert.Equal(24.5, trad)
        Assert.Equal(229 * 16, vbatt)
        Assert.Equal(3, app)
        ' nobody presses: the wait ends with its own code
        Assert.False(c.GetAsynchProductionTestTmAfterReset(RS.RS232, 300, trad, tamb, ibit, cbit, vbatt, button, tamper, cfg1, cfg2, app, rev, t, err))
        Assert.Equal(E.WAIT_ASYNCHRONOUS_TM_TIMEOUT, err)
    End Sub

    <Fact>
    Public Sub Status_internal_status_memory_clear_and_failure_mask()
        Dim c As C100R = NewStation()
        Dim err As E = E.GENERIC_ERROR
        Dim cur As UShort, inv As UInteger, wor As UShort, resets As Byte, por As Byte, sp As Byte, q As UShort
        ' The date argument selects which daily value comes back in q; 3 November gives 74.
        Assert.True(c.GetStatus(RS.RS232, #11/3/2026#, cur, inv, wor, resets, por, sp, q, err))
        Assert.Equal(CUShort(272), cur)
        Assert.Equal(CUShort(74), q)          ' daily value of 3 November

        Dim st As CSeCommons.CDevice.CInternalStatus = Nothing
        Assert.True(c.GetInternalStatus(RS.RS232, st, err))
        Assert.Equal(WIRED_SN, st.m_SerialNumber.Trim)
        Assert.Equal(CByte(10), st.m_u8FwMinor)
        Assert.Equal(CByte(3), st.m_u8ApplicationState)
        Assert.Equal(CUShort(&HFFFF), st.m_u16FailureMask)
        Assert.Equal(-70.0F, st.m_RX_RSSI)

        ' After the measure table is cleared, the current counter reads 0 and the daily slot reads
        ' &HFFFF, the same value an unused daily entry shows in the TC 5.3 download.
        Assert.True(c.ClearMemory(RS.RS232, C100R.e_MEMORY_TABLE.MEASURE, err))
        Assert.True(c.GetStatus(RS.RS232, #11/3/2026#, cur, inv, wor, resets, por, sp, q, err))
        Assert.Equal(CUShort(0), cur)
        Assert.Equal(CUShort(&HFFFF), q)
        Assert.True(c.ClearMemory(RS.RS232, C100R.e_MEMORY_TABLE.EVENTS, err))
        Assert.True(c.ClearMemory(RS.RS232, C100R.e_MEMORY_TABLE.BATTERY, err))
        Assert.True(c.ClearMemory(RS.RS232, C100R.e_MEMORY_TABLE.CONFIG, err))
        ' Written after the four clears; the internal status below shows the mask &HF0 replacing
        ' the &HFFFF read earlier.
        Assert.True(c.WriteFailureMask(RS.RS232, &HF0, err))
        Assert.Equal(E.OK, err)
        Assert.True(c.GetInternalStatus(RS.RS232, st, err))
        ' After all the clears and the mask write, the state is 11 and the battery capacity 0.
        Assert.Equal(CByte(11), st.m_u8ApplicationState)   ' config erased: unparametrized
        Assert.Equal(CUShort(0), st.m_u16BatteryCapacity)
        Assert.Equal(CUShort(&HF0), st.m_u16FailureMask)
    End Sub

    <Fact>
    Public Sub ICT_test_ICT_command_ICT_result_and_descriptor_write()
        Dim c As C100R = NewStation()
        Dim err As E = E.GENERIC_ERROR
        Dim trad, tamb As Double, ibit, cbit, vbatt, rev As Integer, button, tamper, cfg1, cfg2 As Boolean
        Assert.True(c.GetSetICT_Test(RS.RS232, 0, trad, tamb, ibit, cbit, vbatt, button, tamper, cfg1, cfg2, rev, err))
        Assert.Equal(24.0, tamb)
        Assert.True(cfg1)

        Dim cmd As UShort, analog As Byte, app, radioStatus, rssi, lqi As Integer, t As Date
        ' The command word is built from the request flags. The expected value &H8000 Or &H10 Or
        ' (1 << 5) Or 2 gives 32768 + 16 + 32 + 2 = 32818, which is &H8032.
        Assert.True(c.GetSetICTCommand(RS.RS232, True, True, False, 2, 1, True, &H3106, &HA5, 2, 4, 10,
                                       cmd, analog, trad, tamb, ibit, cbit, vbatt, button, tamper, cfg1, cfg2, app, radioStatus, rssi, lqi, rev, t, err))
        Assert.Equal(CUShort(&H8000 Or &H10 Or (1 << 5) Or 2), cmd)   ' execute, RTCC, MCU state 1, radio state 2
        Assert.Equal(CByte(1), analog)
        Assert.Equal(24.5, trad)
        ' Here the RSSI is returned as the positive integer 70, with no sign change.
        Assert.Equal(70, rssi)
        Assert.Equal(100, lqi)
        Assert.Equal(3, app)

        Dim ver As Integer = 3, result As Integer = 1, fixture As String = "FX01", boardSn As Integer = 7
        Dim slot As Byte = 2, progressive As Long = 12345, notes As String = "ICT ok"
        ' The result fields are passed ByRef; each comes back equal to what was sent, so the write
        ' and the read-back agree.
        Assert.True(c.GetSetICTResultCommand(RS.RS232, ver, result, fixture, boardSn, slot, progressive, notes, t, err))
        Assert.Equal(3, ver)
        Assert.Equal(1, result)
        Assert.Equal("FX01", fixture)
        Assert.Equal(7, boardSn)
        Assert.Equal(CByte(2), slot)
        Assert.Equal(12345L, progressive)
        Assert.Equal("ICT ok", notes)

        ' After this write the descriptor reports model 4 and the new firmware code, checked by
        ' reading it back.
        Assert.True(c.WriteDeviceDescriptor(RS.RS232, 1, 1, 4, "SW10Z101_B__", t, err))
        Assert.Equal(E.OK, err)
        Dim model As String = "", fw As String = "", board As String = "", code As String = "", sn As String = ""
        Assert.True(c.GetDeviceDescriptor(RS.RS232, model, fw, board, code, sn, t, err))
        Assert.Equal(CSeCommons.CDevice.GetModelNameFromDTF(1, 1, 4, CSeCommons.CDevice.brand.NotSet), model)
        Assert.Equal("SW10Z101_B__", code)

        ' A firmware code over 12 characters is refused, and the radio port opened for it is closed again.
        Using d As New DialogAnswerer
            ' "SW10Z101_B___X" has 14 characters, two more than the limit, so the write is refused
            ' with one message.
            Assert.False(c.WriteDeviceDescriptor(RS.WSL868, 1, 1, 4, "SW10Z101_B___X", t, err))
            Assert.Equal({"FW Code troppo lungo"}, d.Messages.ToArray)
        End Using
        ' The radio connection opened for the refused write is no longer connected afterwards.
        Assert.False(c.WSL868Connection.IsConnetted)
    End Sub

    ' ---- CDeviceJUST868 calls made only by the larger program

    ' A CDeviceJUST868 on the wired link of 00060001.
    Private Shared Function WiredDevice() As CDeviceJUST868
        FreshStandIn()
        Dim dev As New CDeviceJUST868()
        Dim entry As New CSeCommons.CInterfaces.t_PORT_LIST_ENTRY With {.Number = "COM4"}
        Assert.True(dev.SetCurrentInterface.Execute_OpenConnection(entry, True, True))
        Return dev
    End Function

    ' A production TC whose LCD text has not 6 characters is not sent: the factory data it carries are not written.
    <Fact>
    Public Sub Production_TC_with_a_wrong_LCD_text_is_refused_and_not_sent()
        Dim dev As CDeviceJUST868 = WiredDevice()
        ' New e_LCD_CHAR_MAP(4) {} makes five elements, because VB gives the upper bound, so the
        ' six-character check fails. The factory-table flag and the other serial would show up in
        ' the descriptor if the TC had been sent.
        Dim tc As New t_PRODUCTION_TEST_TC With {.boWriteFactoryTable = True, .SerialNumber = "00069999", .LCDchars = New e_LCD_CHAR_MAP(4) {}}
        Dim tm As t_PRODUCTION_TEST_TM, err As CSeCommons.CTMTC.e_TMTC_ERRORCODES
        Using d As New DialogAnswerer
            Assert.False(dev.TC_1_14_ProductionTest(tc, err, tm))
            Assert.Equal({"Invalid Number of LCD Chars"}, d.Messages.ToArray)
        End Using
        Dim desc As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR = Nothing, ts As SEUTILS.t_TIMESTAMP
        ' The descriptor still holds WIRED_SN rather than 00069999, which shows nothing was
        ' written.
        Assert.True(dev.TC_1_3_DeviceDescriptor(desc, err, ts))
        Assert.Equal(WIRED_SN, desc.SerialNumber.Trim)
        dev.SetCurrentInterface.CloseConnection()
    End Sub

    <Fact>
    Public Sub SaveReadToFile_writes_the_read_and_its_report()
        FreshStandIn()
        Dim dev As New CDeviceJUST868()
        Dim info As New t_JUST868_INFO_READ
        ' A Guid in "N" format gives each run its own empty folder, so the Single lookup below
        ' cannot find files from earlier runs.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "prodtest_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Using d As New DialogAnswerer
            ' A freshly created info structure is refused before any read has filled it.
            Assert.False(dev.SaveReadToFile(info, folder))          ' a read that did not succeed is refused
            Assert.True(dev.ExecuteAdvancedReading("0xA5", "1", "00012345", "A1B2", info, True, e_StartupMode.USE_RADIO_WAKEUP, False, False, 0))
            Assert.True(dev.SaveReadToFile(info, folder))
        End Using
        ' File names start with DEVICE_READ_, the model name for 1, 1, 3 with brand 0, and the
        ' serial. Whatever follows is matched by the wildcard.
        Dim stem As String = "DEVICE_READ_" & CSeCommons.CDevice.GetModelNameFromDTF(1, 1, 3, CType(0, CSeCommons.CDevice.brand)) & "_SN00012345_"
        ' Single makes the test fail unless exactly one .gRd file was written.
        Dim grd As String = Directory.GetFiles(folder, stem & "*.gRd").Single
        ' The text report has the same name as the .gRd file with a .txt extension.
        Dim txt As String = Path.ChangeExtension(grd, ".txt")
        Assert.True(File.Exists(txt))
        Dim back As t_JUST868_INFO_READ
        Using fs As FileStream = File.OpenRead(grd)
            ' The .gRd file is read back with BinaryFormatter into the same structure type and
            ' then compared field by field.
            back = CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(fs), t_JUST868_INFO_READ)
        End Using
        Assert.True(back.boReadWasOk)
        Assert.Equal("00012345", back.stDeviceDescriptor.SerialNumber.Trim)
        Assert.Equal(info.stConfiguration.au8Buffer, back.stConfiguration.au8Buffer)
        Assert.Contains("00012345", File.ReadAllText(txt))
        ' Without the debug download, the user failures are not reported again as debug failures.
        Assert.Null(info.stDebugFailure.stFailures)
        Assert.DoesNotContain("Debug Failures", File.ReadAllText(txt))
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub Status_CSV_line_state_name_and_type_family_model()
        Dim dev As CDeviceJUST868 = WiredDevice()
        Dim st As New t_JUST868_TM51_Status, buf As Byte() = Nothing, err As CSeCommons.CTMTC.e_TMTC_ERRORCODES
        Assert.True(dev.TC_5_1_GetStatus(&HFF, &HFF, st, buf, err))
        Dim desc As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR = Nothing, ts As SEUTILS.t_TIMESTAMP
        Assert.True(dev.TC_1_3_DeviceDescriptor(desc, err, ts))

        Dim header As String = "", line As String = ""
        ' The same structure gives the header when called with True and the values when called
        ' with False. Columns are looked up by header name, so the test does not depend on column
        ' order.
        Assert.True(CDeviceJUST868.ConvertJUST868StatusToCSVLineReport(st, header, True, ";"))
        Assert.True(CDeviceJUST868.ConvertJUST868StatusToCSVLineReport(st, line, False, ";"))
        Dim h As String() = header.Split(";"c), v As String() = line.Split(";"c)
        Assert.Equal(h.Length, v.Length)
        Assert.Equal("00060001", v(Array.IndexOf(h, "SN")))
        Assert.Equal("0.10.2", v(Array.IndexOf(h, "Fw")))
        ' Counter 272 is written zero-padded to five digits.
        Assert.Equal("00272", v(Array.IndexOf(h, "Consumption")))       ' counter 272
        ' 85 + 0.15 × 99 = 99.85, shown rounded as 100 and padded to four digits. The header name
        ' begins with a space and is used as it stands.
        Assert.Equal("0100", v(Array.IndexOf(h, " Vbatt (mV)")))         ' vbatt status 99: 85 + 0.15 x 99, at most 100
        Assert.Equal(e_OPERATIVE_MODES.OPERATIVE.ToString, v(Array.IndexOf(h, "Device State")))   ' state 3

        Dim state As e_OPERATIVE_MODES = CType(st.u8ApplicationState, e_OPERATIVE_MODES)
        ' The state name converts back to the same enumeration value.
        Assert.Equal(state, CDeviceJUST868.GetDeviceStatusFromString(state.ToString))
        ' The lower-case name gives UNDEFINED, so the match is case-sensitive.
        Assert.Equal(e_OPERATIVE_MODES.UNDEFINED, CDeviceJUST868.GetDeviceStatusFromString(state.ToString.ToLower))
        ' Family, type and model from the descriptor, joined with underscores.
        Assert.Equal("1_1_3", CDeviceJUST868.GetHcaDeviceTypeFamilyModel(desc))
        dev.SetCurrentInterface.CloseConnection()
    End Sub

    <Fact>
    Public Sub Daily_references_failures_radio_status_and_configuration_download()
        ' TM 5.3 references: 100 = January days 1-16, 123 = December from day 17; others refused
        Dim month, day As Integer
        ' With two references per month starting at 100, 121 = 100 + 2 × 10 + 1 is November's
        ' second half; the function reports month 11 and day 16 for it.
        Assert.True(CDeviceJUST868.GetEntryDayFromReferenceTM53(121, month, day))
        Assert.Equal(11, month)
        Assert.Equal(16, day)
        ' 124 is past the last reference, 123; it is refused and the month is set to -1.
        Assert.False(CDeviceJUST868.GetEntryDayFromReferenceTM53(124, month, day))
        Assert.Equal(-1, month)

        ' daily values of November 2026 (second half) from the device, TC 5.3 reference 121
        Dim dev As CDeviceJUST868 = WiredDevice()
        Dim tm As Byte() = Nothing, payload As Byte() = Nothing
        ' The same value 83 is given to the send and to the validation, and the validation
        ' extracts the payload that is converted below.
        Assert.Equal(CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR,
                     dev.SetCurrentInterface.SendTCWaitTM(dev.SetCurrentInterface.Channel, 83, New Byte() {121}, tm, "TC 5.3", 0, True, 0, 0))
        Assert.Equal(CSeCommons.CTMTC.e_TMTC_ERRORCODES.NO_ERROR, CSeCommons.CTMTC.TMTC_ValidateProcessTM(83, tm, payload, True))
        Dim daily As New t_DAILY_MEASURES
        Assert.True(CDeviceJUST868.ConvertByteArrayToDailyMeasures(payload, daily))
        ' Slots 0 to 13 are 17 to 30 November (17 + 13 = 30); slot 14 has no day and reads &HFFFF.
        Assert.Equal(15, daily.Daily.Length)
        Assert.Equal(CUShort(130), daily.Daily(0))     ' 17 November
        Assert.Equal(CUShort(182), daily.Daily(13))    ' 30 November
        Assert.Equal(CUShort(&HFFFF), daily.Daily(14))

        ' configuration table of the device, then the same request on a closed link
        Dim desc As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR = Nothing, ts As SEUTILS.t_TIMESTAMP, err As CSeCommons.CTMTC.e_TMTC_ERRORCODES
        Assert.True(dev.TC_1_3_DeviceDescriptor(desc, err, ts))
        Dim start As UShort, table As Byte() = Nothing
        ' Bytes 0 to 7 of the downloaded table hold the serial in ASCII, and 11 characters at
        ' offset &H6C (108) hold a text field.
        Assert.True(dev.ExecuteDownloadConfiguration(desc, start, table))
        Assert.Equal("00060001", Text.Encoding.ASCII.GetString(table, 0, 8))
        Assert.Equal("Laboratorio", Text.Encoding.ASCII.GetString(table, &H6C, 11))
        dev.SetCurrentInterface.CloseConnection()
        Dim table2 As Byte() = Nothing
        ' The same request fails once the wired link has been closed.
        Assert.False(dev.ExecuteDownloadConfiguration(desc, start, table2))

        ' failure log of 00012345 (3 failures), oldest last
        Dim radio As New CDeviceJUST868()
        Dim entry As New CSeCommons.CInterfaces.t_PORT_LIST_ENTRY With {.Number = "COM3"}
        Assert.True(radio.SetCurrentInterface.Execute_OpenConnection(entry, True, True))
        Dim node As UShort
        Assert.True(radio.SetCurrentInterface.Execute_WakeUpFromSerialNumber(True, "00012345", node, False, False, "A1B2", False, False, &HA5, 1, 3, 3, Nothing))
        Dim failures As CSeCommons.CDevice.t_FAILURE() = Nothing
        Assert.True(radio.ExecuteDownloadFailures(desc, failures, False))
        Dim list As New List(Of t_DEVICE_FAILURE_ENTRY)
        ' Reordering puts the newest failure first, as the descending dates expected below show.
        Assert.True(CDeviceJUST868.ReorderFailureList(failures, list))
        Assert.Equal({#11/28/2026 11:05:33 AM#, #2/2/2026 10:40:51 PM#, #1/12/2026 3:14:07 AM#}, list.Select(Function(f) f.daValue).ToArray)
        Assert.Equal({4, &H10, 4}, list.Select(Function(f) f.FailureCode).ToArray)
        radio.SetCurrentInterface.CloseConnection()

        ' radio status word of the ICT TM: bit 0 RX interrupt, bit 4 TX on, bit 15 low battery
        Dim rs As t_RadioStatusBits = CDeviceJUST868.ConvertRadioStatusToStruct(&H8011)
        Assert.True(rs.boRxIntGDIO2)
        Assert.True(rs.RFTxOn)
        Assert.True(rs.boRadioVbattLowDetected)
        Assert.False(rs.InitFailure)
        Assert.False(rs.CalibFailure)
    End Sub

    ' wM-Bus frame of an OMS allocator carrying the values of 00060001 (devices.txt): FW 0.10.2, state 3,
    ' 1-1-3, counter 272 at 2026-12-15 09:00, 182 on 2026-11-30, battery byte 99.
    <Fact>
    Public Sub WMbus_HCA_frame_decodes_into_status_and_measures()
        Dim data As New List(Of Byte)
        data.AddRange({&H4, &H6D, 0, 9, &H4F, &H3C})          ' date/time type F: 09:00, 15/12/(20)26
        data.AddRange({&H2, &H6E, &H10, &H1})                  ' HCA units 272
        data.AddRange({&H1, &HFD, &H74, 99})                   ' battery
        data.AddRange({&H42, &H6C, &H5E, &H3B})                ' storage 1 date type G: 30/11/(20)26
        data.AddRange({&H42, &H6E, 182, 0})                    ' storage 1 HCA units 182
        data.AddRange({&HF, 1, 1, 3})                          ' manufacturer data: family, type, model
        Dim hdr As Byte() = {&H1, &H0, &H6, &H0, &H93, &H15, &HA2, &H8, &H2A, 3, 0, 0}   ' ID M Ver(0xA2) Type ACC Status Config
        Dim frame As New List(Of Byte)
        ' Byte 0 is a placeholder for the length. Index 10 holds &H72, the byte the last check
        ' changes.
        frame.AddRange({0, &H44, &H93, &H15, &H1, &H0, &H6, &H0, &HA2, &H8, &H72})
        frame.AddRange(hdr)
        frame.AddRange(data)
        ' The first byte counts the bytes after it. Here 11 + 12 + 26 = 49 bytes in all, so it is
        ' set to 48.
        frame(0) = CByte(frame.Count - 1)

        Dim st As New t_JUST868_TM51_Status
        Dim measures As SortedList(Of Date, CSeCommons.CHcaOmsWMbus.CHCAMeasures) = Nothing
        ' The parsed packet and the raw bytes of the same frame are both passed to the conversion.
        Dim packet As New CSeCommons.CHcaOmsWMbus(frame.ToArray)
        Assert.True(CDeviceJUST868.ConvertHcaWMbusByteArrayToPeriodicConsumptionEntry(st, frame.ToArray, "", packet, measures))
        Assert.Equal(CByte(10), st.u8FwMinor)
        Assert.Equal(CByte(2), st.u8FwPatch)
        Assert.Equal(CByte(3), st.u8ApplicationState)
        Assert.Equal({CByte(1), CByte(1), CByte(3)}, {st.u8DeviceFamily, st.u8DeviceType, st.u8DeviceModel})
        ' The measures are keyed by date in a SortedList, so the 30 November storage entry comes
        ' before the current reading of 15 December.
        Assert.Equal({#11/30/2026#, #12/15/2026 9:00:00 AM#}, measures.Keys.ToArray)
        Assert.Equal(CUShort(182), measures(#11/30/2026#).UR)
        Assert.Equal(CUShort(272), st.u16CurrentConsumption)
        Assert.Equal(CByte(99), st.u8Vbatt)

        ' any other CI field is not an HCA response
        frame(10) = &H7A
        Assert.False(CDeviceJUST868.ConvertHcaWMbusByteArrayToPeriodicConsumptionEntry(st, frame.ToArray, "", New CSeCommons.CHcaOmsWMbus(frame.ToArray), measures))
    End Sub

End Class
