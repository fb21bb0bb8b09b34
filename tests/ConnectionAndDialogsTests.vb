' Tests of the connection choice, the stand-alone dialogs the menu opens and the helpers with no caller (jobs 18-30).
Imports System.IO
Imports System.Windows.Forms
Imports CSeCommons

''' <summary>
''' Runs the real menu and forms on the test thread. Each OnDialog handler gets the dialogs a click
''' opens, and Messages collects the message box texts. Handlers queue their work with Later, so it
''' runs inside the dialog's own loop. Every form met goes through Keep, so Dispose can release it
''' at the end of the test.
''' </summary>
Public Class ConnectionAndDialogsTests
    Implements IDisposable

    ' The forms a test met. Close does not dispose a form shown modally, and under Mono the finalizer of an
    ' undisposed form (or of its tool-strip combo, or of a message box it owns) can lay out controls whose fonts are
    ' already finalized, which ends the process. So each test disposes them, owned message boxes first.
    Private ReadOnly m_Forms As New List(Of Form)

    ''' <summary>
    ''' Returns its argument so a new form can be kept inline, as in d.Ignore(Keep(f)).
    ''' </summary>
    Private Function Keep(f As Form) As Form
        m_Forms.Add(f)
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Goes newest first, so dialogs and forms created after the menu are released before it.
        For Each f In Enumerable.Reverse(m_Forms)
            ' The menu is disposed inside most tests, and a form in the list may already have gone
            ' with its owner, so disposed forms are skipped.
            If f.IsDisposed Then Continue For
            For Each owned In f.OwnedForms
                owned.Dispose()
            Next
            f.Dispose()
        Next
        ' Pumps the messages left in the queue by the disposals before the next test builds its
        ' own forms.
        Application.DoEvents()
    End Sub

    Private Shared Sub LoadStandIn()
        ' devices.txt beside the test dll (the runner's -noappdomain makes BaseDirectory the runner's folder).
        DeviceHost.CDeviceHost.Load(Path.Combine(Path.GetDirectoryName(GetType(ConnectionAndDialogsTests).Assembly.Location), "devices.txt"))
    End Sub

    ' The main menu as ModMain.Main creates it.
    Private Function ShowMenu(d As DialogAnswerer) As frmMainMenu
        ' The menu is shown modelessly, so the test thread keeps control. A button click that
        ' opens a modal dialog then blocks until that dialog closes.
        Dim menu As New frmMainMenu
        Keep(menu)
        d.Ignore(menu)
        menu.Show()
        Return menu
    End Function

    ' The read form as the menu creates it (frmMainMenu.NewManageRead).
    Private Function NewManageRead(menu As Form) As frmJUST868_ManageRead
        Dim f As New frmJUST868_ManageRead(menu, False, False, False, CDevice.brand.GIUSTO)
        Keep(f)
        ' Assigns the property its own value, so its setter runs just as it does when the menu
        ' builds this form.
        f.DefaultDataFolder = f.DefaultDataFolder
        Return f
    End Function

    ' Runs a from the dialog's own message loop, so the message boxes it opens are answered.
    Private Shared Sub Later(f As Form, a As Action)
        ' BeginInvoke only posts the action, so it runs once the dialog's modal loop is pumping.
        ' Message boxes opened by the action's clicks are then owned by a visible dialog and reach
        ' the answerer.
        f.BeginInvoke(a)
    End Sub

    ' Closes f from its own message loop once ready() holds (a run started in Load has ended) and no message box
    ' opened since is still open.
    Private Shared Sub CloseWhen(f As Form, ready As Func(Of Boolean))
        ' Snapshot of the forms already open, so the tick below can tell which message boxes
        ' appeared after this call.
        Dim before = Application.OpenForms.Cast(Of Form).ToList()
        ' A Windows Forms timer ticks on the UI thread, so ready() and Close run on the thread
        ' that owns f.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' Waits while the run is unfinished or any newer modal, visible
                               ' form owned by this thread is still up. Closing f under an open
                               ' message box would cut that box short.
                               If Not ready() OrElse Application.OpenForms.Cast(Of Form).Any(
                                   Function(o) Not before.Contains(o) AndAlso o.Modal AndAlso o.Visible AndAlso Not o.InvokeRequired) Then Return
                               t.Stop()
                               ' Stopped and disposed before closing, so no tick can reach the
                               ' closed form.
                               t.Dispose()
                               f.Close()
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub Menu_error_codes_dialog_bolds_the_bits_of_a_typed_code_and_lists_them()
        Using d As New DialogAnswerer
            Dim menu = ShowMenu(d)
            Dim seen As dlgErrorCode = Nothing
            Dim bold As New List(Of String)
            d.OnDialog = Sub(f)
                             Keep(f)
                             seen = TryCast(f, dlgErrorCode)
                             Later(f, Sub()
                                          ' 0x0005 is 0x0001 OR 0x0004, so exactly the labels
                                          ' lbl0001 and lbl0004 should turn bold.
                                          seen.txtErrorCode.Text = "0005"
                                          For Each c As Control In seen.Controls
                                              If c.Name.StartsWith("lbl") AndAlso c.Font.Bold Then bold.Add(c.Name)
                                          Next
                                          ' Clearing the box clears the bold labels.
                                          seen.txtErrorCode.Text = ""
                                          ' Any label still bold here would add an "after clear"
                                          ' entry, which the two-item assertion below would
                                          ' reject.
                                          For Each c As Control In seen.Controls
                                              If c.Name.StartsWith("lbl") AndAlso c.Font.Bold Then bold.Add("after clear " & c.Name)
                                          Next
                                          seen.txtErrorCode.Text = "0005"
                                          ' The list goes to a message box, which is the single
                                          ' entry checked in Messages.
                                          seen.buttShowList.PerformClick()
                                          seen.buttClose.PerformClick()
                                      End Sub)
                         End Sub
            ' Blocks until the handler's queued action has closed the dialog.
            menu.btnErrorCodes.PerformClick()
            menu.Dispose()

            Assert.NotNull(seen)
            ' Only the two bits set in 0005 appear, and nothing survives the clear.
            Assert.Equal({"lbl0001", "lbl0004"}, bold.ToArray)
            Assert.Equal("0001 : Errore di Scrittura nella Tabella di Configurazione" & vbNewLine &
                         "0004 : Sensore Radiatore Guasto" & vbNewLine, d.Messages.Single)
        End Using
    End Sub

    ''' <summary>
    ''' Exercises the dialog's field checks in order, then the read form's run by serial and by
    ''' node.
    ''' </summary>
    <Fact>
    Public Sub Radio_config_refuses_bad_values_and_the_menu_read_wakes_the_device_by_serial_or_node()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim menu = ShowMenu(d)
            Dim byNode As Boolean = False
            Dim read As frmJUST868_ManageRead = Nothing
            d.OnDialog = Sub(f)
                             Keep(f)
                             Dim r = TryCast(f, frmRadioConfig)
                             If r IsNot Nothing AndAlso Not byNode Then
                                 Later(f, Sub()
                                              ' Each click below repairs the field refused by the
                                              ' previous click and spoils the next one. The
                                              ' refusals come in the order PAN 0x1A5, empty
                                              ' channel, three-character password, seven-digit
                                              ' serial. The fifth click, with eight digits, is
                                              ' accepted.
                                              r.txtWORSerialNumber.Text = "00012345"
                                              r.txtPanID.Text = "0x1A5"
                                              r.txtCH.Text = "1"
                                              r.txtPassword.Text = "A1B2"
                                              r.OK_Button.PerformClick()
                                              r.txtPanID.Text = "0xA5"
                                              r.txtCH.Text = ""
                                              r.OK_Button.PerformClick()
                                              r.txtCH.Text = "1"
                                              r.txtPassword.Text = "A1B"
                                              r.OK_Button.PerformClick()
                                              r.txtPassword.Text = "A1B2"
                                              r.txtWORSerialNumber.Text = "0012345"
                                              r.OK_Button.PerformClick()
                                              r.txtWORSerialNumber.Text = "00012345"
                                              r.OK_Button.PerformClick()
                                          End Sub)
                             ElseIf r IsNot Nothing Then
                                 ' devices.txt: 00020001 is node 0x3003, password 7788
                                 Later(f, Sub()
                                              ' Node mode. The suffix form 3003h is refused, then
                                              ' 0x3003 is accepted.
                                              r.rdbWORuseNodeID.PerformClick()
                                              r.txtPanID.Text = "0xA5"
                                              r.txtCH.Text = "1"
                                              r.txtPassword.Text = "7788"
                                              r.txtWORNodeID.Text = "3003h"
                                              r.OK_Button.PerformClick()
                                              r.txtWORNodeID.Text = "0x3003"
                                              r.OK_Button.PerformClick()
                                          End Sub)
                             ElseIf TypeOf f Is frmJUST868_ManageRead Then
                                 read = f
                                 ' The read starts from the form's Load. It is taken as finished
                                 ' once the execute button is back to its Start tag and shows its
                                 ' repeat-read caption.
                                 CloseWhen(f, Function() read.buttExecute.Tag.ToString = "Start" AndAlso read.buttExecute.Text = "Ripeti lettura")
                             End If
                         End Sub
            ' Returns only after the read form has been closed by CloseWhen.
            menu.btnRadioRead.PerformClick()
            ' Take(4), because messages can follow the four refusals.
            Assert.Equal({"Parametro PAN non valido", "Parametro CH non valido", "Password non valida",
                          "Numero Seriale del dispositivo non valido"}, d.Messages.Take(4).ToArray)
            ' read still points at the closed form, so its status and descriptor after the run can
            ' be checked.
            Assert.True(read.GetrReadStatus)
            Assert.Equal("00012345", read.ReadInfo.stDeviceDescriptor.SerialNumber.Trim)

            ' The same handler now takes the node branch for the next radio dialog.
            byNode = True
            d.Messages.Clear()
            menu.btnRadioRead.PerformClick()
            menu.Dispose()
            ' Only the first message is checked: 3003h is refused before 0x3003 is accepted.
            Assert.Equal("Parametro NID non valido", d.Messages.First)
            Assert.True(read.GetrReadStatus)
            ' The node 0x3003 given in the dialog leads to the device whose serial is 00020001.
            Assert.Equal("00020001", read.ReadInfo.stDeviceDescriptor.SerialNumber.Trim)
        End Using
    End Sub

    <Fact>
    Public Sub Wake_up_info_dialog_refuses_a_bad_node_id_and_the_menu_install_wakes_the_node()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim menu = ShowMenu(d)
            Dim serial As String = "00012346"
            ' The G makes this node ID malformed. The first run never types it, because it uses
            ' serial mode.
            Dim nodeId As String = "0x30G5"
            Dim install As frmJUST868_ManageInstall = Nothing
            d.OnDialog = Sub(f)
                             Keep(f)
                             Dim w = TryCast(f, frmGIUSTO_SelectWORInfo)
                             If w IsNot Nothing Then
                                 Later(f, Sub()
                                              If serial IsNot Nothing Then
                                                  w.rdbWORuseSerial.PerformClick()
                                                  w.txtWORSerialNumber.Text = serial
                                              Else
                                                  w.rdbWORuseNodeID.PerformClick()
                                                  w.txtWORNodeID.Text = nodeId
                                              End If
                                              w.txtPanID.Text = "0xA5"
                                              w.txtCH.Text = "1"
                                              w.txtMyAddr.Text = "0x0510"
                                              w.OK_Button.PerformClick()
                                          End Sub)
                             ElseIf TypeOf f Is frmJUST868_ManageInstall Then
                                 install = f
                                 Later(f, Sub()
                                              ' Runs the install, then closes the form so the menu
                                              ' click returns.
                                              install.buttExecute.PerformClick()
                                              install.Close()
                                          End Sub)
                             End If
                         End Sub
            ' serial-number mode: the hidden node box holds a valid value
            menu.btnRadioInstall.PerformClick()
            ' Serial mode: the serial typed in the dialog reaches the install form.
            Assert.Equal("00012346", install.SerialNumber.Trim)
            ' The node box is not checked in serial mode.
            Assert.DoesNotContain("Invalid NodeID", d.Messages)
            install = Nothing
            ' With no serial the handler switches to node mode and types the malformed 0x30G5.
            serial = Nothing
            d.Messages.Clear()
            menu.btnRadioInstall.PerformClick()
            ' The malformed node is refused with a single message.
            Assert.Equal("Invalid NodeID", d.Messages.Single)
            ' The install form never opened, so install is still Nothing.
            Assert.Null(install)
            ' A well-formed node ID: the install form opens and finds the device's serial from its
            ' node.
            nodeId = "0x3005"
            menu.btnRadioInstall.PerformClick()
            menu.Dispose()

            Assert.NotNull(install)
            Assert.Equal("00050001", install.SerialNumber.Trim)
        End Using
    End Sub

    ' The newest session log of a device form (its DefaultDataFolder).
    Private Shared Function NewestLog(folder As String) As String
        ' Takes the file written last among log_*.log. Last throws if the folder holds no such
        ' file, which fails the calling test.
        Return File.ReadAllText(New DirectoryInfo(folder).GetFiles("log_*.log").OrderBy(Function(x) x.LastWriteTimeUtc).Last.FullName)
    End Function

    <Fact>
    Public Sub Interface_list_comes_from_the_stand_in_and_a_forced_type_is_honoured_by_the_next_forms()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim menu = ShowMenu(d)
            Dim read = NewManageRead(menu)
            d.Ignore(read)
            read.Show()
            ' Emptied first, so the items checked below can only come from the refresh.
            read.cboInterfaceList.Items.Clear()
            read.tsbuttRefreshConnections.PerformClick()
            Dim ports = DeviceHost.CDeviceHost.Instance.Ports
            Assert.Equal(ports.Select(Function(p) p.Description).ToArray, read.cboInterfaceList.Items.Cast(Of String).ToArray)
            Assert.Equal(0, read.cboInterfaceList.SelectedIndex)

            ' The configuration dialog forces the wired-link type; it is kept in the registry.
            d.OnDialog = Sub(f)
                             Keep(f)
                             Dim c = CType(f, frmManagerConfiguration)
                             c.IsForceInterface = True
                             c.ForcedInterface = CInterfaces.t_INTERFACE_PORT.USB_JUST
                             c.DialogResult = DialogResult.OK
                         End Sub
            ' The forced type lives in the registry and outlasts this test, so Finally undoes it
            ' even when an assertion fails.
            Try
                read.tsbuttConnectionConfigure.PerformClick()
                read.Close()
                ' Stored as the enum's integer value in text form.
                Assert.Equal(CInt(CInterfaces.t_INTERFACE_PORT.USB_JUST).ToString, SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.FORCED_INTERFACE))

                ' On their next start the forms open the radio dongle's port (first entry) as a wired link.
                Dim opened As String = "OPEN " & CInterfaces.t_INTERFACE_PORT.USB_JUST.ToString & " " & ports(0).Description
                Dim read2 = NewManageRead(menu)
                Dim install As New frmJUST868_ManageInstall(menu, False, False, CDevice.brand.GIUSTO)
                install.InstallationInfo = install.NewInstallInfo
                Dim clear As New frm100R_RemoveFailures(menu)
                ' Read, install and failure-removal forms in turn: each is shown, run once and
                ' closed. Its newest session log must record the port opened with the forced wired
                ' type and the first port's description.
                For Each run In {Tuple.Create(Of Form, Button, Func(Of String))(read2, read2.buttExecute, Function() read2.DefaultDataFolder),
                                 Tuple.Create(Of Form, Button, Func(Of String))(install, install.buttExecute, Function() install.DefaultDataFolder),
                                 Tuple.Create(Of Form, Button, Func(Of String))(clear, clear.buttExecute, Function() clear.DefaultDataFolder)}
                    d.Ignore(Keep(run.Item1))
                    run.Item1.Show()
                    run.Item2.PerformClick()
                    run.Item1.Close()
                    Assert.Contains(opened, NewestLog(run.Item3.Invoke()))
                Next
            Finally
                ' Forcing off again, as the user leaves it for the other tests' forms.
                SEUTILS.CRegistry.SetValue(SEUTILS.CRegistry.ERegistry.FORCED_INTERFACE, "0")
                menu.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Status_bar_shows_port_pan_channel_and_mode_while_connected()
        LoadStandIn()
        Using d As New DialogAnswerer
            Dim menu = ShowMenu(d)
            ' Every field the run needs is typed directly into the form, with no dialog in
            ' between.
            Dim f As New frm100R_RemoveFailures(menu)
            d.Ignore(Keep(f))
            f.Show()
            f.txtWORSerialNumber.Text = "00012345"
            f.txtWORPanID.Text = "0xA5"
            f.txtWORCH.Text = "1"
            f.txtWORPassword.Text = "A1B2"
            Dim bar As String = Nothing
            ' The message at the end of the run comes while the port is still open: the bar is read then.
            d.Reply = Function(text)
                          Dim sw = Diagnostics.Stopwatch.StartNew
                          Do While f.ttssbMode.Text = "" AndAlso sw.ElapsedMilliseconds < 2000
                              Application.DoEvents()
                              Threading.Thread.Sleep(10)
                          Loop
                          bar = String.Join("|", f.ttssbCOMMport.Text, f.ttssbPAN.Text, f.ttssbCH.Text, f.ttssbMode.Text)
                          Return Nothing
                      End Function
            ' Returns after the run and its closing message have been handled.
            f.buttExecute.PerformClick()
            f.Close()
            menu.Dispose()
            Assert.Equal("Lettura Completata con successo", d.Messages.Last)
            ' The four labels joined by "|": port COM3, PAN 0xA5 shown as 0x00A5, channel 1 as
            ' 0x01, and the mode.
            Assert.Equal("COM: COM3|NA: 0x00A5|CH: 0x01|TX16", bar)
        End Using
    End Sub

    <Fact>
    Public Sub Devices_list_refuses_an_empty_list_and_the_menu_a_bad_pan_before_the_batch_read()
        ' The batch read the list feeds is ReadTests.Job2_batch_read_from_the_devices_list_keeps_both_daily_histories.
        Using d As New DialogAnswerer
            Dim menu = ShowMenu(d)
            Dim list As dlgDevicesList = Nothing
            Dim others As New List(Of Form)
            d.OnDialog = Sub(f)
                             Keep(f)
                             If TypeOf f IsNot dlgDevicesList Then
                                 others.Add(f)
                                 Return
                             End If
                             list = f
                             Later(f, Sub()
                                          ' The first OK has no serials in the table and is
                                          ' refused. With two rows added, the second OK gets past
                                          ' that check. The PAN 0x1A5 is then refused before any
                                          ' other form opens.
                                          list.panId.Text = "0x1A5"
                                          list.chId.Text = "1"
                                          list.buildingPassword.Text = "A1B2"
                                          list.OK.PerformClick()
                                          list.deviceTable.Rows.Add("00012345")
                                          list.deviceTable.Rows.Add("00012346")
                                          list.OK.PerformClick()
                                      End Sub)
                         End Sub
            menu.btnBatchRead.PerformClick()
            menu.Dispose()

            ' Exactly these two messages, in this order, and nothing else.
            Assert.Equal({"Inserire almeno un Seriale", "PAN o canale non validi"}, d.Messages.ToArray)
            ' The serials come back in row order.
            Assert.Equal({"00012345", "00012346"}, list.GetListSerialNumber.ToArray)
            ' No other dialog was opened, so the batch read never started.
            Assert.Empty(others)
        End Using
    End Sub

    <Fact>
    Public Sub Display_check_digits_of_a_non_rectified_and_a_rectified_reading()
        ' Device 00012345 of devices.txt shows 272 (0x0110). XOR of 0x01, 0x10 and the serial's ASCII bytes = 0x10;
        ' a non-rectified reading adds 0x200, a rectified one XORs in the date (26, 12, 15) = 0x09 and adds 0x100.
        Dim c As New CheckDisplayValue
        c.SerialNumber = "00012345"
        c.Consumption = 272
        c.ReadingDate = New Date(2026, 12, 15)

        ' 0x210 is 0x200 plus the 0x10 from the rule above. The non-rectified rule ignores the
        ' date, so moving it a day at 369 still passes.
        c.CheckDigits = &H210
        Assert.Equal(CheckDisplayValue.e_VALUE_FORMAT.NOT_RETIFIED, c.Value_Format)
        Assert.True(c.CheckIsOk)
        Assert.Equal(&H210, c.GetCheckDigits)
        c.ReadingDate = New Date(2026, 12, 16)
        Assert.True(c.CheckIsOk)

        ' 26 XOR 12 XOR 15 = 0x19, and 0x10 XOR 0x19 = 0x09, plus 0x100 gives 0x109. With the
        ' 16th, the date gives 0x16 and 0x10 XOR 0x16 = 0x06, so the check fails until the 15th is
        ' restored.
        c.CheckDigits = &H109
        Assert.Equal(CheckDisplayValue.e_VALUE_FORMAT.RETIFIED, c.Value_Format)
        Assert.False(c.CheckIsOk)
        c.ReadingDate = New Date(2026, 12, 15)
        Assert.True(c.CheckIsOk)
        Assert.Equal(&H109, c.ComputeCheckDigits(CheckDisplayValue.e_VALUE_FORMAT.RETIFIED, 272, c.ReadingDate, "00012345"))

        ' 273 is 0x0111, which changes the XOR, so the digits computed for 272 no longer match.
        c.Consumption = 273
        Assert.False(c.CheckIsOk)
    End Sub

    <Fact>
    Public Sub Menu_lists_each_supported_series_with_models_and_last_firmware()
        Using d As New DialogAnswerer
            Dim menu = ShowMenu(d)
            menu.btnSupported.PerformClick()
            menu.Dispose()
            ' Empty entries are dropped, so a trailing newline does not add a line.
            Dim lines = d.Messages.Single.Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
            ' The first twelve lines are checked whole, firmware limits included.
            Assert.Equal({"SERIE ""GIUSTO""",
                          " - Model: GIUSTO 100R, Firmware <= 0.10.xx", " - Model: GIUSTO 100RE, Firmware <= 0.10.xx",
                          " - Model: GIUSTO 100N, Firmware <= 0.2.xx", " - Model: GIUSTO 100NE, Firmware <= 0.2.xx",
                          " - Model: GIUSTO 100N2, Firmware <= 0.2.xx", " - Model: GIUSTO 100N2E, Firmware <= 0.2.xx",
                          "SERIE ""CONTO""",
                          " - Model: CONTO 100R, Firmware <= 0.10.xx", " - Model: CONTO 100RE, Firmware <= 0.10.xx",
                          " - Model: CONTO 100N, Firmware <= 0.2.xx", " - Model: CONTO 100NE, Firmware <= 0.2.xx"},
                         lines.Take(12).ToArray)
            ' The lines after the twelfth are cut to their first five space-separated tokens. The
            ' leading space yields an empty first token, so " - Model: CONTO 100N2, Firmware ..."
            ' becomes " - Model: CONTO 100N2,". Only the model names are compared.
            Assert.Equal({" - Model: CONTO 100N2,", " - Model: CONTO 100N2E,"}, lines.Skip(12).Select(Function(l) l.Split(" "c).Take(5).Aggregate(Function(a, b) a & " " & b)).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub Walk_by_floor_opens_from_the_menu_and_keeps_requested_consumptions_per_serial()
        Using d As New DialogAnswerer
            Dim menu = ShowMenu(d)
            Dim opened As Form = Nothing
            d.OnDialog = Sub(f)
                             Keep(f)
                             opened = f
                             ' The dialog closes at once. Only its type is checked.
                             f.DialogResult = DialogResult.OK
                         End Sub
            menu.btnWalkByFloor.PerformClick()
            menu.Dispose()
            Assert.IsType(Of frmGIUSTO_WalkByFloor)(opened)
        End Using

        ' Each serial gets one list holding a single entry.
        Dim all As New frmGIUSTO_WalkByFloor.CListOfRequestedConsumption
        For Each sn In {"00012345", "00012346"}
            Dim one As New frmGIUSTO_WalkByFloor.CListOfRequestedConsumptionForSN With {.SN = sn}
            one.Add(New frmJUST868_ManageInstall.CConsumption With {.QueryDate = New Date(2026, 12, 5)})
            all.Add(one)
        Next
        ' The list of a serial is the kept one: a value filled in by a read stays.
        all.GetListOfRequestedConsumption("00012346")(0).Value = 212
        Assert.Equal(212, all.GetListOfRequestedConsumption("00012346").Single.Value)
        ' An update replaces that serial's list only.
        Dim updated As New List(Of frmJUST868_ManageInstall.CConsumption) From {
            New frmJUST868_ManageInstall.CConsumption With {.QueryDate = New Date(2026, 11, 20)},
            New frmJUST868_ManageInstall.CConsumption With {.QueryDate = New Date(2026, 11, 2)}}
        ' True for a serial already present. Its two new dates replace the old list, in the given
        ' order.
        Assert.True(all.UpdateListOfRequestedConsumption("00012345", updated))
        Assert.Equal({New Date(2026, 11, 20), New Date(2026, 11, 2)}, all.GetListOfRequestedConsumption("00012345").Select(Function(c) c.QueryDate).ToArray)
        Assert.Equal(212, all.GetListOfRequestedConsumption("00012346").Single.Value)
        ' The update added no third serial.
        Assert.Equal(2, all.ListOfRequestedConsumption.Count)
        ' An unknown serial gives an empty list, not Nothing.
        Assert.Empty(all.GetListOfRequestedConsumption("00099999"))
    End Sub

    <Fact>
    Public Sub Archive_folders_session_counter_and_the_session_log_shown_by_the_viewer()
        LoadStandIn()
        Dim justFolders = {ELSALIN_globals.m_strArchiveJustRead, ELSALIN_globals.m_strArchiveJustInstall,
                           ELSALIN_globals.m_strArchiveJustPatch, ELSALIN_globals.m_strArchiveJUST868KcLogs}
        For Each folder In justFolders
            ' Deleted first, so the assertions below show that CheckArchiveFolders creates them.
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
        ' As Sub Main does before the menu.
        Call New CRTUDeviceManager().CheckArchiveFolders()
        For Each folder In justFolders
            Assert.True(Directory.Exists(folder), folder)
            ' Each folder sits directly under the archive directory.
            Assert.Equal(ELSALIN_globals.GetArchiveDirectory(), Path.GetDirectoryName(folder))
        Next

        ' The counter before the forms open. The increments below are counted from it.
        Dim session As Integer = CInt(Val(SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.LAST_SESSION_COUNTER)))
        Using d As New DialogAnswerer
            Dim menu = ShowMenu(d)
            ' The 100R form counts a session in its constructor and again in Load.
            Dim clear As New frm100R_RemoveFailures(menu)
            d.Ignore(Keep(clear))
            clear.Show()
            clear.Close()
            ' One session from the constructor, one from Load.
            session += 2
            Assert.Equal(session.ToString, SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.LAST_SESSION_COUNTER))

            ' The install form (debug mode) counts one in Load and logs its run in log_<session>_...
            Dim install As New frmJUST868_ManageInstall(menu, False, True, CDevice.brand.GIUSTO)
            install.InstallationInfo = install.NewInstallInfo
            d.Ignore(Keep(install))
            install.Show()
            session += 1
            Assert.Equal(session.ToString, SEUTILS.CRegistry.GetValue(SEUTILS.CRegistry.ERegistry.LAST_SESSION_COUNTER))
            ' Node 0x3005's device, which the wake-up line asserted at 491 names.
            install.txtWORSerialNumber.Text = "00050001"
            install.txtWORPanID.Text = "0xA5"
            install.txtWORCH.Text = "1"
            install.buttExecute.PerformClick()
            ' The log link becomes visible after a run.
            Assert.True(install.buttShowLog.Visible)

            Dim shownFile As String = Nothing, shownText As String = Nothing
            d.OnDialog = Sub(f)
                             Keep(f)
                             Dim v = CType(f, frmShowLogFile)
                             shownFile = v.lblFilename.Text
                             shownText = v.rtbReportLog.Text
                             f.DialogResult = DialogResult.OK
                         End Sub
            ' OnLinkClicked is protected on LinkLabel, so reflection is used to raise LinkClicked
            ' on the install form's link, as a user click would.
            GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                Invoke(install.buttShowLog, {New LinkLabelLinkClickedEventArgs(Nothing)})
            install.Close()
            menu.Dispose()

            Assert.Equal(install.DefaultDataFolder, Path.GetDirectoryName(shownFile))
            ' The session is zero-padded to four digits: session 7 gives a name starting
            ' log_0007_.
            Assert.StartsWith("log_" & session.ToString("0000") & "_", Path.GetFileName(shownFile))
            Assert.Contains("WAKEUP SN 00050001 woken, node 0x3005", shownText)
            ' Carriage returns and trailing whitespace are removed on both sides. The file and the
            ' rich text box may differ in line endings while holding the same text.
            Assert.Equal(File.ReadAllText(shownFile).Replace(vbCr, "").TrimEnd, shownText.Replace(vbCr, "").TrimEnd)
        End Using
    End Sub

End Class
