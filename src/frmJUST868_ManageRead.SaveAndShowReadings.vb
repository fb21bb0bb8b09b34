' Saves, renders and displays a JUST868 reading on the management form. SaveToFile serializes the
' reading struct with BinaryFormatter into the default data folder, can write a second .gRd copy,
' and calls WriteCSV. WriteCSV builds a plain-text report from the summary label plus status,
' failure and measure sections produced by writeLogFailures and writeLogMeasure2. OpenFile and
' ShowReadings give the form the same compact modal layout, keep the reading in
' m_stDeviceInfoRead, refresh the panels and then block in ShowDialog. UpdateGlobalInfoPannel
' writes lblLastReadValue, and WriteCSV starts its report from that label, so the summary must be
' rendered before a save for the report to include it.
Imports ELSALIN.ELSALIN_globals
Imports System.IO
Imports SEUTILS.TraceLog
Imports CSeCommons
Imports CSeCommons.CDevice
Imports SEUTILS.CUtils
Imports CSeCommons.CInterfaces

Partial Public Class frmJUST868_ManageRead
    Inherits System.Windows.Forms.Form


#Region "Property Form"

#End Region

#Region "BS Control Access"
    ''' <summary>
    ''' Enables only the status, measure and configuration links that are already visible, so a link
    ''' hidden for the current reading stays as it is; visibility decides which views are offered.
    ''' </summary>
    Private Sub EnableLabel()

        If lblShowStatus.Visible = True Then
            lblShowStatus.Enabled = True
        End If
        If lblShowMeasure.Visible = True Then
            lblShowMeasure.Enabled = True
        End If
        If lblShowConfigurations.Visible = True Then
            lblShowConfigurations.Enabled = True
        End If

    End Sub

#End Region

#Region "UTILITY DATE"
    ''' <summary>
    ''' Returns False without writing anything when the read failed, and returns False on any
    ''' exception, which is traced. Returns True once the binary file and the optional .gRd copy are
    ''' written. Errors in the text report are handled inside WriteCSV and do not change this
    ''' result.
    ''' </summary>
    Private Function SaveToFile(ByVal stDeviceInstallInfo As CDeviceJUST868.t_JUST868_INFO_READ) As Boolean

        Try

            If Not stDeviceInstallInfo.boReadWasOk Then
                ConsoleMessage(ml_string(1394, "Impossibile salvare il file, perchè la lettura non è andata a buon fine"), False, Nothing, False, Nothing)
                Return False
            End If


            Dim filename As String


            Dim fileExt As String = JUST868_READ_FILE_EXT
            ' The name is DEVICE_READ_<model>_SN<serial>_<timestamp>. For example, a serial of "
            ' 123 " is trimmed to give "_SN123_", followed by twelve digits: two-digit year,
            ' month, day, hour, minute and second. Two saves of the same device therefore get
            ' distinct names unless they fall in the same second.
            filename = "DEVICE_READ_"
            filename &= CDevice.GetModelNameFromDTF(stDeviceInstallInfo.stDeviceDescriptor.DeviceFamily, _
                                                    stDeviceInstallInfo.stDeviceDescriptor.DeviceType, _
                                                    stDeviceInstallInfo.stDeviceDescriptor.DeviceModel, _
                                                    m_Brand)



            filename &= "_SN" & Trim(stDeviceInstallInfo.stDeviceDescriptor.SerialNumber) & "_"
            filename &= Format(GetCurrentDate, "yyMMddHHmmss")

            ' The text report shares the base name and uses .txt instead of the read extension, so
            ' the two files pair up in the same folder.
            Dim fileExtTxt As String
            fileExtTxt = filename & ".txt"

            filename &= "." & fileExt
            ConsoleMessage("Filename: " & filename, False, Nothing, False, Nothing)

            Dim path As String = DefaultDataFolder

            filename = System.IO.Path.Combine(path, filename)
            fileExtTxt = System.IO.Path.Combine(path, fileExtTxt)

            ' Deleting first matters because FileMode.OpenOrCreate does not truncate an existing
            ' file. Writing a shorter serialization over an older, longer file of the same name
            ' would leave its trailing bytes behind.
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)

            End If

            Using oStream As FileStream = File.Open(filename, FileMode.OpenOrCreate)

                ' BinaryFormatter writes the whole t_JUST868_INFO_READ object graph, so that type
                ' and every nested type must be marked serializable or Serialize throws.
                Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                formatter.Serialize(oStream, stDeviceInstallInfo)


            End Using


            ' The text report is written only after the binary file has been written successfully.
            WriteCSV(stDeviceInstallInfo, fileExtTxt)

            ' ALTERNATIVE FILE FOR BATCH ANALYSIS
            Dim OPYFileInfo As IO.FileInfo
            ' A blank or whitespace-only OptionalFilename skips this step. Otherwise a second
            ' binary copy goes to that path with ".gRd" appended to the whole name, e.g. "batch1"
            ' becomes "batch1.gRd". The same delete-then-write rule applies.
            If Trim(OptionalFilename) <> "" Then
                Dim stInstallDevcieinfo As CSeCommons.CDevice.t_Device_INFO = Nothing

                OPYFileInfo = New FileInfo(OptionalFilename)
                filename = OptionalFilename & ".gRd"

                If System.IO.File.Exists(filename) Then
                    System.IO.File.Delete(filename)
                End If

                Using oStream As FileStream = File.Open(filename, FileMode.OpenOrCreate)

                    Dim formatter2 As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                    formatter2.Serialize(oStream, stDeviceInstallInfo)


                End Using
            End If
            Return True
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Builds a plain-text report and writes it to fileExtTxt, replacing any existing file. Any
    ''' failure is shown in a message box and swallowed, so the caller sees no error.
    ''' </summary>
    Private Sub WriteCSV(ByVal stDeviceInstallInfo As CDeviceJUST868.t_JUST868_INFO_READ, ByVal fileExtTxt As String)

        Dim stLog As String
        Dim stStatus As String = ""


        Dim stTmp As String = ""

        Dim daLastFailNR As Date

        Try

            If System.IO.File.Exists(fileExtTxt) Then
                System.IO.File.Delete(fileExtTxt)
            End If

            ' The report opens with the current text of lblLastReadValue, i.e. whatever
            ' UpdateGlobalInfoPannel last rendered. Sections are separated by lines of 60
            ' underscores.
            stLog = lblLastReadValue.Text

            stLog &= vbNewLine & StrDup(60, "_") & vbNewLine


            Dim oDevice As New CDeviceJUST868(stDeviceInstallInfo.stDeviceDescriptor)

            ' The status section starts with the device status as rendered by
            ' ConvertJUST868StatusToStringReport. The not-realigned last failure time is appended
            ' after it.
            CDeviceJUST868.ConvertJUST868StatusToStringReport(stDeviceInstallInfo.stStatus, stStatus, vbNewLine, False, m_Brand)
            ' If the timestamp converts, its date is printed; otherwise " invalid date" is
            ' printed, so the Last Failure NR line is always present.
            If ConvertTMTCTimeStampToDate2(stDeviceInstallInfo.stStatus.stLastFailuresReAligned.stTime, daLastFailNR) Then
                stTmp = daLastFailNR.ToString

            Else
                stTmp = " invalid date"
            End If
            stStatus &= " Last Failure NR = " & stTmp & vbNewLine

            ' Raw register lines appear only in debug mode and only when the metering status is
            ' present. Temperatures are stored in hundredths of a degree, so 2150 prints as 21.5
            ' °C. The buttons byte prints as two hex digits, so 10 prints as "0A".
            If g_MODE_DEBUG Then
                If stDeviceInstallInfo.stMeteringStatus.boPreset Then
                    stStatus &= "Stato IO = 0x" & stDeviceInstallInfo.stMeteringStatus.stRegisters.u8Buttons.ToString("X2") & vbNewLine
                    stStatus &= "Trad = " & (stDeviceInstallInfo.stMeteringStatus.stRegisters.u16radiator_temp / 100).ToString & " °C" & vbNewLine
                    stStatus &= "Tamb = " & (stDeviceInstallInfo.stMeteringStatus.stRegisters.u16ambient_temp / 100).ToString & " °C" & vbNewLine
                    stStatus &= "Battery Remaining = " & stDeviceInstallInfo.stMeteringStatus.stRegisters.u16BatteryCapacity.ToString & "  mAh" & vbNewLine
                    stStatus &= "Consumption = " & stDeviceInstallInfo.stMeteringStatus.stRegisters.HeatCounsumtion.ToString & "  [UR]" & vbNewLine
                End If
            End If

            stLog &= vbNewLine & "Status: " & vbNewLine & stStatus

            stLog &= vbNewLine & "FW Code: " & stDeviceInstallInfo.stDeviceDescriptor.FirmwareCode


            stLog &= vbNewLine & StrDup(60, "_") & vbNewLine
            ' stTmp is reset before each helper call because the helpers append to their ByRef
            ' string. Without the reset, the previous section's text would be repeated.
            stTmp = ""
            writeLogFailures(stDeviceInstallInfo.stDeviceDescriptor, stDeviceInstallInfo.stFailure, stDeviceInstallInfo.stFailureNotReAligned, stTmp)

            ' A section with no rows (a Nothing array, or every slot &HFFFF) is left out together
            ' with its heading and separator.
            If Len(stTmp) > 0 Then
                stLog &= "Failures: " & stTmp

                stLog &= vbNewLine & StrDup(60, "_") & vbNewLine
            End If

            stTmp = ""
            writeLogFailures(stDeviceInstallInfo.stDeviceDescriptor, stDeviceInstallInfo.stDebugFailure, stDeviceInstallInfo.stDebugFailureNotReAligned, stTmp)

            If Len(stTmp) > 0 Then
                stLog &= "Debug Failures: " & stTmp

                stLog &= vbNewLine & StrDup(60, "_") & vbNewLine
            End If

            stTmp = ""
            ' The measure section reads m_stDeviceInfoRead, not the stDeviceInstallInfo parameter,
            ' so it reflects whatever reading the form currently holds.
            writeLogMeasure2(m_stDeviceInfoRead.stDeviceDescriptor, m_stDeviceInfoRead, stTmp)

            If Len(stTmp) > 0 Then
                stLog &= "Measure: " & stTmp

            End If

            ' The whole report goes out in a single WriteLine call, and Close flushes it to disk.
            ' An exception before Close is caught below.
            Dim writer As New StreamWriter(fileExtTxt)
            writer.WriteLine(stLog)

            writer.Close()


        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Appends one row per used failure slot to sTmpString: slot index, hex code, realigned time,
    ''' not-realigned time from the same index of stFailureNR, and a verdict. stFailureNR.stFailures
    ''' must be at least as long as stFailure.stFailures; a shorter array raises an exception that
    ''' ends in a message box. A Nothing failure array returns True with nothing appended.
    ''' </summary>
    Private Function writeLogFailures(ByVal DeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                     ByVal stFailure As CDeviceJUST868.t_JUST868_Failures, _
                                     ByVal stFailureNR As CDeviceJUST868.t_JUST868_Failures, _
                                     ByRef sTmpString As String) As Boolean
        Dim i As Integer
        Dim daIstantDate As Date
        Dim success As Boolean

        Try

            ''------------------- FAILURES --------------------
            If stFailure.stFailures Is Nothing Then
                Return True
            End If

            ' This header, with three blank lines in front, is prepended only when at least one
            ' row was appended (see the check after the loop), so an empty section yields an empty
            ' string.
            Dim logfailure As String = vbNewLine & vbNewLine & vbNewLine

            logfailure &= "[Num]|[Failure Code]|[Date]"
            For i = 0 To stFailure.stFailures.Length - 1

                ' The code &HFFFF marks an unused slot and is skipped entirely. Rows keep their
                ' slot index, so the numbering can have gaps, e.g. rows 00 and 03 only.
                If stFailure.stFailures(i).ErrorCode <> &HFFFF Then
                    sTmpString = sTmpString & vbNewLine
                    sTmpString = sTmpString & i.ToString("00") & "|" & "0x" & stFailure.stFailures(i).ErrorCode.ToString("X4") & "|"

                    success = ConvertTMTCTimeStampToDate2(stFailure.stFailures(i).stTime, daIstantDate)
                    If success Then
                        sTmpString = sTmpString & daIstantDate.ToString
                    Else
                        sTmpString = sTmpString & "invalid date"
                    End If
                    sTmpString = sTmpString & "|"

                    success = ConvertTMTCTimeStampToDate2(stFailureNR.stFailures(i).stTime, daIstantDate)
                    If success Then
                        sTmpString = sTmpString & daIstantDate.ToString
                    Else
                        sTmpString = sTmpString & "invalid date"
                    End If
                    sTmpString = sTmpString & "|"

                    ' The verdict is OK for code 0, ERROR when bit &H10 is set, and ALERT for any
                    ' other code. For example, &H0012 has &H10 set and gives ERROR, while &H0003
                    ' gives ALERT.
                    If stFailure.stFailures(i).ErrorCode = 0 Then
                        sTmpString = sTmpString & "OK"

                    ElseIf (stFailure.stFailures(i).ErrorCode And &H10) = &H10 And stFailure.stFailures(i).ErrorCode < &HFFFF Then
                        sTmpString = sTmpString & "ERROR"

                    ElseIf stFailure.stFailures(i).ErrorCode < &HFFFF Then
                        sTmpString = sTmpString & "ALERT"

                    Else
                        sTmpString = sTmpString & ""

                    End If
                End If

            Next
            ' The check looks at the whole sTmpString, so both callers pass an empty string;
            ' otherwise the header would also be prepended to earlier content.
            If sTmpString <> "" Then
                sTmpString = logfailure & sTmpString

            End If


        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Appends a period-change section and then a daily table to sTmpString. The three lists are
    ''' taken directly from stMisure, replacing the empty lists created at declaration.
    ''' </summary>
    Private Function writeLogMeasure2(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                      ByVal stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ, _
                                      ByRef sTmpString As String) As Boolean
        Dim i As Integer
        Dim header As String = ml_string(1598, "mm/aa")
        Dim ListOfEA_PeriodicNotReAligned As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
        Dim ListOfEA_Periodic As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
        Dim ListOfEA_PeriodicCalendar As New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
        Dim j As Integer

        Try


            ''------------------ MONTLY MEASURES --------------------

            ListOfEA_PeriodicCalendar = stDeviceInfoRead.stMisure.ListOfMontlyMeasures

            'ENERGY ACCUMULATOR PERIODIC
            ListOfEA_Periodic = stDeviceInfoRead.stMisure.ListOfDailyMeasures


            ''------------------ DAILY MEASURES --------------------

            ListOfEA_PeriodicNotReAligned = stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned


            ' j counts the END_PERIOD_CALENDAR entries printed. Only the first three in list order
            ' produce a date and consumption pair; entries with other origins are skipped. For
            ' example, with origins [calendar, other, calendar, calendar, calendar], items 0, 2
            ' and 3 are printed and item 4 is dropped because j has reached 3.
            j = 0
            For i = 0 To ListOfEA_PeriodicCalendar.Count - 1
                If ListOfEA_PeriodicCalendar.Item(i).Origin = CDeviceJUST868.e_MEASURE_ORIGIN.END_PERIOD_CALENDAR Then

                    If j = 0 Then
                        sTmpString &= ml_string(1638, "Cambio periodo: ") & _
                                    ListOfEA_PeriodicCalendar.Item(i).daValue.ToShortDateString & vbNewLine

                        sTmpString &= ml_string(1612, "Consumo:") & _
                                                    ListOfEA_PeriodicCalendar.Item(i).Measure.ToString & vbNewLine
                        j += 1
                    ElseIf j = 1 Then
                        sTmpString &= ml_string(1638, "Cambio periodo: ") & _
                                   ListOfEA_PeriodicCalendar.Item(i).daValue.ToShortDateString & vbNewLine

                        sTmpString &= ml_string(1612, "Consumo:") & ListOfEA_PeriodicCalendar.Item(i).Measure.ToString & vbNewLine
                        j += 1
                    ElseIf j = 2 Then
                        sTmpString &= ml_string(1638, "Cambio periodo: ") & _
                                  ListOfEA_PeriodicCalendar.Item(i).daValue.ToShortDateString & vbNewLine

                        sTmpString &= ml_string(1612, "Consumo:") & ListOfEA_PeriodicCalendar.Item(i).Measure.ToString & vbNewLine
                        j += 1
                    End If
                End If

            Next

            sTmpString = sTmpString & vbNewLine
            sTmpString = sTmpString & vbNewLine

            ' Daily rows are printed from the last index down to the first, reversing the list
            ' order. Each row pairs the realigned date and measure with the not-realigned date at
            ' the same index, so ListOfDailyMeasuresNotReAligned needs at least as many entries;
            ' otherwise an exception leads to a message box and a False result.
            For i = ListOfEA_Periodic.Count - 1 To 0 Step -1
                sTmpString = sTmpString & vbNewLine


                sTmpString &= ListOfEA_Periodic.Item(i).daValue.ToShortDateString & vbTab & "|" & vbTab & ListOfEA_Periodic.Item(i).Measure & vbTab & "|" & vbTab & ListOfEA_PeriodicNotReAligned.Item(i).daValue.ToShortDateString
            Next


            Return True

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Return False
        Finally
            ' The cursor is reset to the default in Finally, so it is restored whether or not an
            ' exception occurred.
            Me.Cursor = Cursors.Default
        End Try

    End Function
#End Region

#Region "Interface Management"


    ''' <summary>
    ''' Closes the form's trace log and, if an interface exists, detaches the packet handler before
    ''' closing the link so no further packets are marshalled to this form. The link is closed only
    ''' if it is connected. The reference is then cleared so later checks see Nothing; this is safe
    ''' to call when no interface was ever created.
    ''' </summary>
    Private Function CloseConnection() As Boolean
        g_CTraceLog.CloseFormTraceLog(Me)
        If Not IsNothing(m_CInterface) Then

            RemoveHandler m_CInterface.onRxDataPacket, AddressOf onRxDataPacketFunction_Marshal

            If m_CInterface.IsConnetted Then
                m_CInterface.CloseConnection()
            End If

        End If
        m_CInterface = Nothing

    End Function
    ''' <summary>
    ''' Rebuilds the interface list from the forced-interface settings, the COM port list and the
    ''' default port, passing t_INTERFACE_PORT.None as the port argument.
    ''' </summary>
    Private Sub tsbuttRefreshConnections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbuttRefreshConnections.Click
        RefreshConnectionsPannel(m_boForceInterface, _
                                 m_ForcedInterface, _
                          t_INTERFACE_PORT.None, _
                          m_ComList, _
                          cboInterfaceList, _
                          m_InterfaceDefaultPort)
    End Sub

#End Region


#Region "GIUSTO READ Management"


    ''' <summary>
    ''' Passes m_filename to the status view; ShowReadings clears that field, so readings received
    ''' in memory arrive with an empty name.
    ''' </summary>
    Private Sub lblShowStatus_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblShowStatus.LinkClicked
        JUST868_ShowStatus(m_stDeviceInfoRead, m_filename)
    End Sub
    ''' <summary>
    ''' Loads a saved reading into m_stDeviceInfoRead. With boOpenPannel, the form becomes a compact
    ''' modal viewer and True is returned only after the dialog closes. Without it, the method only
    ''' loads the reading and sets m_boReadStatus. A failed load shows a message and returns False.
    ''' </summary>
    Public Function OpenFile(ByVal filename As String, Optional ByVal boOpenPannel As Boolean = False) As Boolean


        If boOpenPannel Then
            Panel1.Visible = False
            ShowInTaskbar = False
            MaximizeBox = False
            MinimizeBox = False


            ' The height shrinks by the hidden panel, the toolstrip and the three warning panels:
            ' with Panel1 at 100, ToolStrip1 at 25 and panels of 30 each, that is 215 pixels.
            ' These layout changes happen before the load, so a failed load leaves the form
            ' resized.
            Me.Height = Me.Height - Panel1.Height - ToolStrip1.Height - (panWarningInvalidDate.Height + panWarningActionFailed.Height + panWarningUnprotected.Height)

            GroupBox2.Location = New Point(GroupBox2.Location.X, GroupBox2.Location.Y - ToolStrip1.Height)

            ' The label moves up by the three warning panels plus the toolstrip; with the numbers
            ' above, that is 90 + 25 = 115 pixels.
            lblLastReadValue.Location = New Point(lblLastReadValue.Location.X, lblLastReadValue.Location.Y - (panWarningInvalidDate.Height + panWarningActionFailed.Height + panWarningUnprotected.Height + ToolStrip1.Height))
            ToolStrip1.Visible = False

            ' GroupBox12 moves up by the toolstrip, the height of chkClearFailure and a 5-pixel
            ' gap, e.g. 25 + 20 + 5 = 50 pixels.
            GroupBox12.Location = New Point(GroupBox12.Location.X, GroupBox12.Location.Y - ToolStrip1.Height - (chkClearFailure.Height + 5))


            If Not GIUSTO_OpenFileRead(filename, m_stDeviceInfoRead) Then
                System.Windows.Forms.MessageBox.Show(ml_string(1053, "Impossibile caricare il file"), m_ApplicationName)
                Return False
            End If
            UpdatePannelFromStruct(filename)

            ' The failure icon is shown when ThereIsFailure reports the last failure or when CBIT
            ' is nonzero; nothing here hides it again.
            If m_oDeviceJUST868.ThereIsFailure(m_stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures) Or _
                m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT > 0 Then
                pcbFailurePresent.Visible = True

            End If

            ' DoEvents lets pending layout and paint work run before ShowDialog blocks until the
            ' viewer is closed.
            Application.DoEvents()
            Me.ShowDialog()
            Return True


        Else

            If Not GIUSTO_OpenFileRead(filename, m_stDeviceInfoRead) Then

                System.Windows.Forms.MessageBox.Show(ml_string(1053, "Impossibile caricare il file"), m_ApplicationName)
                Return False
            End If

            m_boReadStatus = True
            Return True
        End If





    End Function

    ''' <summary>
    ''' Displays a reading passed in memory instead of loaded from a file. With boOpenPannel, it
    ''' applies the same compact layout as OpenFile, decodes the configuration, derives boReadWasOk,
    ''' fills the panels and shows the dialog modally. Without it, readings is not stored; only
    ''' m_boReadStatus is set and m_filename is cleared.
    ''' </summary>
    Public Function ShowReadings(ByVal readings As CDeviceJUST868.t_JUST868_INFO_READ, Optional ByVal boOpenPannel As Boolean = False) As Boolean


        If boOpenPannel Then
            m_stDeviceInfoRead = readings
            Panel1.Visible = False
            ShowInTaskbar = False
            MaximizeBox = False
            MinimizeBox = False


            Me.Height = Me.Height - Panel1.Height - ToolStrip1.Height - (panWarningInvalidDate.Height + panWarningActionFailed.Height + panWarningUnprotected.Height)

            GroupBox2.Location = New Point(GroupBox2.Location.X, GroupBox2.Location.Y - ToolStrip1.Height)

            lblLastReadValue.Location = New Point(lblLastReadValue.Location.X, lblLastReadValue.Location.Y - (panWarningInvalidDate.Height + panWarningActionFailed.Height + panWarningUnprotected.Height + ToolStrip1.Height))
            ToolStrip1.Visible = False

            GroupBox12.Location = New Point(GroupBox12.Location.X, GroupBox12.Location.Y - ToolStrip1.Height - (chkClearFailure.Height + 5))

            m_oDeviceJUST868 = New CDeviceJUST868(readings.stDeviceDescriptor)
            ' The raw configuration bytes are decoded into stConfig only when present.
            ' UpdateGlobalInfoPannel reads stConfig in either case.
            If readings.stConfiguration.boPreset Then

                m_oDeviceJUST868.ConvertByteArray_TO_CONFIGTABLE(readings.stDeviceDescriptor, readings.stConfiguration.au8Buffer, readings.stConfiguration.stConfig)


            End If
            ' DetermineCurrentDeviceState maps the application state, IBIT, CBIT and last error
            ' code to a mode. A mode value of 0 counts as a failed read and any other value as
            ' success, which decides whether UpdateGlobalInfoPannel shows the full summary or the
            ' invalid-read text.
            Dim eoperativemode As CDeviceJUST868.e_OPERATIVE_MODES = CDeviceJUST868.DetermineCurrentDeviceState(readings.stStatus.stStatusJUST868.u8ApplicationState, _
                                                                                                   readings.stStatus.stStatusJUST868.u16IBIT, _
                                                                                                   readings.stStatus.stStatusJUST868.u16CBIT, _
                                                                                                   readings.stStatus.stStatusJUST868.stLastFailures.ErrorCode)
            If eoperativemode <> 0 Then
                readings.boReadWasOk = True
            Else

                readings.boReadWasOk = False

            End If

            ' The panels are filled from the readings parameter, while the failure-icon check
            ' below reads m_stDeviceInfoRead, assigned at the start of this branch.
            UpdatePannelFromStruct(readings)
            UpdateGlobalInfoPannel(readings)

            If m_oDeviceJUST868.ThereIsFailure(m_stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures) Or _
                m_stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT > 0 Then
                pcbFailurePresent.Visible = True
            End If
            Application.DoEvents()
            Me.ShowDialog()
            ' Cleared after the dialog closes, so later link clicks pass an empty filename.
            m_filename = ""

            Return True
        Else
            m_boReadStatus = True
            m_filename = ""
            Return True
        End If




    End Function

    Private Sub lblShowMeasure_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblShowMeasure.LinkClicked
        JUST868_ShowMisure(m_stDeviceInfoRead, m_filename)

    End Sub

    ''' <summary>
    ''' The configuration view always receives an empty filename, unlike the status and measure
    ''' views.
    ''' </summary>
    Private Sub lblShowConfigurations_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblShowConfigurations.LinkClicked
        JUST868_ShowConfig(m_stDeviceInfoRead, "")


    End Sub

    Private Sub tlbuttOpenArchieve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tlbuttOpenArchieve.Click
        DEVICE_Read_OpenFile()


    End Sub

#End Region


#Region "Log Management"


    Private Sub buttJUST_Install_ShowLog_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles buttShowLog.LinkClicked
        ShowCurrentLogFile(m_CurrentLogFile)
    End Sub

    ''' <summary>
    ''' The log viewer receives the interface, this form, m_CurrentLogFile as its source and the
    ''' reading's descriptor, and runs modally.
    ''' </summary>
    Private Sub ShowCurrentLogFile(ByVal filename As String)
        Dim ofrmShowLogFile As New frmShowLogFile(m_CInterface, Me)
        ofrmShowLogFile.SourceFilename = m_CurrentLogFile
        ofrmShowLogFile.DeviceDescriptor = m_stDeviceInfoRead.stDeviceDescriptor
        ofrmShowLogFile.ShowDialog()

    End Sub

#End Region

#Region "Wait Association Managment"

    ''' <summary>
    ''' Each tick subtracts 1000 ms from the remaining duration and shows it in seconds. The /
    ''' operator yields a Double, so a duration that is not a multiple of 1000 shows a fraction:
    ''' 2500 becomes 1500 and is shown as "1.5".
    ''' </summary>
    Private Sub tmrWaitAssociation_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrWaitAssociation.Tick
        m_AssociationDuration -= 1000

        lblAssociationSecondsLeft.Text = (m_AssociationDuration / 1000).ToString & ml_string(1023, " Secs Left")


    End Sub

#End Region

    ''' <summary>
    ''' Builds the summary shown in lblLastReadValue, which WriteCSV later reuses. For an invalid
    ''' read, only the invalid-read text is set and the warning panel is left as it was. The method
    ''' always returns True.
    ''' </summary>
    Private Function UpdateGlobalInfoPannel(ByVal stJUSTInfoRead As CDeviceJUST868.t_JUST868_INFO_READ) As Boolean
        Dim stLog As String
        Dim daInstallDate As Date
        Dim stamodflowunit As String
        If Not stJUSTInfoRead.boReadWasOk Then
            stLog = ml_string(1424, "Lettura Invalida")

            lblLastReadValue.Text = stLog
        Else

            stLog = ml_string(1055, "Data Lettura = ") & stJUSTInfoRead.daExecutionDate.ToString & vbNewLine

            stLog &= ml_string(1056, "Modello = ") & DeviceModel & vbNewLine

            stLog &= ml_string(1057, "Serial Number = ") & stJUSTInfoRead.stDeviceDescriptor.SerialNumber & vbNewLine

            ' The site and user codes are left out for the UNPARAMETRIZED and UNIT_SCALE states;
            ' the same test also gates the period change and the installer data.
            If stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED AndAlso stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> CDeviceJUST868.e_OPERATIVE_MODES.UNIT_SCALE Then
                stLog &= ml_string(1058, "Locale =") & stJUSTInfoRead.stConfiguration.stConfig.RTU_IDENT & vbNewLine

                stLog &= ml_string(1059, "Codice Utenza = ") & stJUSTInfoRead.stConfiguration.stConfig.RTU_UTEN & vbNewLine

            End If

            stLog &= ml_string(1060, "Lettura =") & stJUSTInfoRead.stStatus.stStatusJUST868.u16CurrentConsumption.ToString & vbNewLine

            stLog &= ml_string(1061, "Data Dispositivo =") & stJUSTInfoRead.daDeviceTimestamp.ToString & vbNewLine

            If stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED AndAlso stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> CDeviceJUST868.e_OPERATIVE_MODES.UNIT_SCALE Then
                stLog &= ml_string(1062, "Cambio Esercizio =") & stJUSTInfoRead.stConfiguration.stConfig.ESE_G.ToString & ml_string(1425, "/") & stJUSTInfoRead.stConfiguration.stConfig.ESE_M.ToString & vbNewLine

            End If
            stLog &= ml_string(1426, "Potenza Installata (Watt) = ") & stJUSTInfoRead.stConfiguration.stConfig.Kq60.ToString & vbNewLine

            stLog &= ml_string(1066, "Exp = ") & stJUSTInfoRead.stConfiguration.stConfig.EXP.ToString & vbNewLine

            stLog &= ml_string(1065, "Kc1 = ") & stJUSTInfoRead.stConfiguration.stConfig.Kc1.ToString & vbNewLine

            stLog &= ml_string(1067, "Kc2 = ") & stJUSTInfoRead.stConfiguration.stConfig.Kc2.ToString & vbNewLine

            stLog &= ml_string(1068, "Stato = ") & DeviceState.ToString & vbNewLine


            ' A returned Nothing (the default Date) means the install date did not parse. Now is
            ' used instead, so the summer-shutdown dates below use the current year.
            daInstallDate = ConvertInstallDateStringToDate(stJUSTInfoRead.stConfiguration.stConfig.INST_DATE)

            If daInstallDate = Nothing Then
                daInstallDate = Now
            End If
            If stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED AndAlso stJUSTInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> CDeviceJUST868.e_OPERATIVE_MODES.UNIT_SCALE Then
                stLog &= ml_string(1070, "Data Installazione = ") & daInstallDate.ToShortDateString & vbNewLine

                stLog &= ml_string(1069, "Codice Installatore = ") & stJUSTInfoRead.stConfiguration.stConfig.CODICE_INST & vbNewLine

            End If


            ' When both bounds are &HFFFF, summer shutdown is reported as disabled. Otherwise each
            ' bound is a day-of-year number passed minus one together with the install year, e.g.
            ' 121 is passed as 120, and only the day and month are shown.
            If stJUSTInfoRead.stConfiguration.stConfig.HEAT_stSum = &HFFFF And stJUSTInfoRead.stConfiguration.stConfig.HEAT_stWint = &HFFFF Then
                stLog &= ml_string(1680, "Spegnimento Estivo: DISABILITATO") & vbNewLine
            Else
                Dim daHEAT_stSum As Date = ConvertDayOfYearToDate(stJUSTInfoRead.stConfiguration.stConfig.HEAT_stSum - 1, daInstallDate.Year)
                Dim daHEAT_stWint As Date = ConvertDayOfYearToDate(stJUSTInfoRead.stConfiguration.stConfig.HEAT_stWint - 1, daInstallDate.Year)

                stLog &= ml_string(1656, "Spegnimento Estivo: dal ") & daHEAT_stSum.Day.ToString & "/" & daHEAT_stSum.Month.ToString & ml_string(1140, " al ") & daHEAT_stWint.Day.ToString & "/" & daHEAT_stWint.Month.ToString & vbNewLine

            End If

            stLog &= GetPowerInfoFromElsaLinInfoRead(stJUSTInfoRead)

            ' Six states show the warning panel with a message; any other state clears the text
            ' and hides the panel. FAIL and INIT_FAIL share the same text.
            Select Case DeviceState

                Case CDeviceJUST868.e_OPERATIVE_MODES.UNPROTECTED
                    lblWarningStatus.Text = ml_string(1071, "Manomissione non Attiva")
                    panWarningUnprotected.Visible = True
                Case CDeviceJUST868.e_OPERATIVE_MODES.OPERATIVE2
                    lblWarningStatus.Text = ml_string(1072, "Password Condominio non Attiva")
                    panWarningUnprotected.Visible = True
                Case CDeviceJUST868.e_OPERATIVE_MODES.FAIL
                    lblWarningStatus.Text = ml_string(1427, "Dispositivo Guasto")
                    panWarningUnprotected.Visible = True
                Case CDeviceJUST868.e_OPERATIVE_MODES.INIT_FAIL
                    lblWarningStatus.Text = ml_string(1427, "Dispositivo Guasto")
                    panWarningUnprotected.Visible = True
                Case CDeviceJUST868.e_OPERATIVE_MODES.PRODUCTION
                    lblWarningStatus.Text = ml_string(1428, "Dispositivo Non Conforme")
                    panWarningUnprotected.Visible = True
                Case CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED
                    lblWarningStatus.Text = ml_string(1429, "Dispositivo Non Parametrizzato")
                    panWarningUnprotected.Visible = True


                Case Else
                    lblWarningStatus.Text = ""
                    panWarningUnprotected.Visible = False


            End Select

            stLog &= vbNewLine
            stamodflowunit = CDevice.GetModelNameFromProdDescription(stJUSTInfoRead.stDeviceDescriptor, m_Brand)

            ' Spontaneous transmission is reported only for these four model strings. A work mode
            ' of DISABLE or 0 is reported as disabled; otherwise the mode number and burst delay
            ' are shown.
            If stamodflowunit = CDevice.GIUSTO100N_DEVICE_STRING OrElse stamodflowunit = CDevice.GIUSTO100NE_DEVICE_STRING OrElse stamodflowunit = CDevice.GIUSTO100NOMSWMBUS_DEVICE_STRING OrElse stamodflowunit = CDevice.GIUSTO100NEOMSWMBUS_DEVICE_STRING Then

                If stJUSTInfoRead.stConfiguration.stConfig.u8PRFPS30WorkMode = CDeviceJUST868.GIUSTO_100N_WORK_MODE.DISABLE Or stJUSTInfoRead.stConfiguration.stConfig.u8PRFPS30WorkMode = 0 Then
                    stLog &= "Trasmissione Spontanea: DISABILITATA" & vbNewLine

                Else


                    stLog &= "Trasmissione Spontanea: ABILITATA" & vbNewLine
                    stLog &= "Modalità di Lavoro: " & stJUSTInfoRead.stConfiguration.stConfig.u8PRFPS30WorkMode.ToString & vbNewLine
                    stLog &= "Tempo di Trasmissione: " & stJUSTInfoRead.stConfiguration.stConfig.u16PRFPS30BurstSecDelay & "Sec" & vbNewLine

                End If

            End If


            ' Any nonzero W-MBus work mode adds this line without a trailing newline and reveals
            ' the configuration link. The link is not hidden here when the mode is zero.
            If stJUSTInfoRead.stConfiguration.stConfig.GIUSTO_100N2.u8WMBUSWorkMode > 0 Then
                stLog &= "Trasmissione W-Mbus: ABILITATA"
                lklViewWMbusConfigurazion.Visible = True

            End If

        End If

        ' Reached on both branches, so the invalid-read text is assigned again and the label is
        ' made visible.
        lblLastReadValue.Text = stLog
        lblLastReadValue.Visible = True
        Return True

    End Function

End Class
