Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Imports SEUTILS

Imports CSeCommons.CDevice


Partial Public Class frmJUST868_ManageRead
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Splits the packed wake-up word into five list entries, and callers depend on their order.
    ''' The first three entries are the fields in bits 0-5, 6-11 and 12-17, each boxed as UInt32.
    ''' The fourth is the low five bits of bits 18-23 as a UInt16 hour, and the fifth is bit 23 as a
    ''' Boolean. No value is remapped here, unlike GetPowerInfoFromElsaLinInfoRead, and the data
    ''' comes from ReadInfo rather than from an argument.
    ''' </summary>
    Public Function GetWakeUpConfigurationAsListOfObject() As IList(Of Object)
        Dim listOfObjects As New List(Of Object)
        Dim u32Tmp As Int32
        Dim u32Tmp2 As UInt32
        Dim u32Tmp3 As UInt32
        Dim u16Tmp As Int16
        ' The three status registers are merged with shifts and Or into one integer, and the masks
        ' below cut it into 6-bit fields. Any change to this merge moves every field read here and
        ' in GetPowerInfoFromElsaLinInfoRead.
        u32Tmp = (((Me.ReadInfo.stStatus.stStatusJUST868.u8PORreg << 8) Or _
                  (Me.ReadInfo.stStatus.stStatusJUST868.u8StackPtrReg)) << 8) Or _
                  (Me.ReadInfo.stStatus.stStatusJUST868.u8NumberOfReset)

        ' Example: a merged value of 197 (&HC5) gives 197 And 63 = 5 for this field and (197 And
        ' &HFC0) >> 6 = 3 for the next one.
        u32Tmp2 = (u32Tmp And &H3FUI)
        listOfObjects.Add(u32Tmp2)
        u32Tmp2 = (u32Tmp And &HFC0UI) >> 6
        listOfObjects.Add(u32Tmp2)
        u32Tmp3 = (u32Tmp And &H3F000UI) >> 12
        listOfObjects.Add(u32Tmp3)

        ' Bits 18-23 form a 6-bit field of at most 63, so it fits the Int16.
        u16Tmp = (u32Tmp And &HFC0000UI) >> 18 'giorni dal precendente, e ore

        Dim u16Hour As UInt16
        Dim boActiveInAdvance As Boolean

        ' The low five bits give the hour and bit 5 of the field gives the active-in-advance flag;
        ' a field of 40 (&H28) gives hour 8 and the flag True.
        u16Hour = u16Tmp And &H1F
        listOfObjects.Add(u16Hour)
        boActiveInAdvance = (u16Tmp And &H20) > 0
        listOfObjects.Add(boActiveInAdvance)
        Return listOfObjects
    End Function

    ''' <summary>
    ''' Builds the one-line radio activity description from the same packed word. It returns an
    ''' empty string for the 100R/100RE and 100N/100NE models whose HCA firmware is below the
    ''' matching POWER_SAVE minimum, so callers must treat an empty result as nothing to show. As
    ''' the texts below use them, the first field is the end day, the second the start day or the
    ''' count of days from the previous month, and the third the end hour.
    ''' </summary>
    Private Function GetPowerInfoFromElsaLinInfoRead(ByRef stJUSTInfoRead As CDeviceJUST868.t_JUST868_INFO_READ) As String
        Dim strInfoPower As String
        Dim u32Tmp As Int32
        Dim u32Days As UInt32
        Dim u32DaysFromPrecOrStartMonth As UInt32
        Dim u32DaysToEndOfMonthPrec As UInt32
        Dim u16HoursStop As UInt16
        Dim boFlag As Boolean
        Dim boActiveInAdvance As Boolean

        Dim strModelName As String

        Dim u32DaysFromPrecOrStartMonthAsUint As UInt32

        strModelName = CSeCommons.CDevice.GetModelNameFromProdDescription(stJUSTInfoRead.stDeviceDescriptor, Me.m_Brand)
        ' The model name comes from the descriptor and the brand; models other than these four
        ' skip the firmware check.
        If strModelName = CSeCommons.CDevice.GIUSTO100R_DEVICE_STRING OrElse strModelName = CSeCommons.CDevice.GIUSTO100RE_DEVICE_STRING Then
            If CDeviceJUST868.GetHcaFwVersion(stJUSTInfoRead.stDeviceDescriptor) < POWER_SAVE_100R_MIN_FW Then
                strInfoPower = ""
                Return strInfoPower
            End If
        End If
        If strModelName = CSeCommons.CDevice.GIUSTO100N_DEVICE_STRING OrElse strModelName = CSeCommons.CDevice.GIUSTO100NE_DEVICE_STRING Then
            If CDeviceJUST868.GetHcaFwVersion(stJUSTInfoRead.stDeviceDescriptor) < POWER_SAVE_100N_MIN_FW Then
                strInfoPower = ""
                Return strInfoPower
            End If
        End If

        u32Tmp = (((stJUSTInfoRead.stStatus.stStatusJUST868.u8PORreg << 8) Or _
                  (stJUSTInfoRead.stStatus.stStatusJUST868.u8StackPtrReg)) << 8) Or _
                  (stJUSTInfoRead.stStatus.stStatusJUST868.u8NumberOfReset)

        u32Days = (u32Tmp And &H3FUI)
        u32DaysFromPrecOrStartMonth = (u32Tmp And &HFC0UI) >> 6
        ' Fixed remaps are applied before any use: a first field of 54 is read as 1, a second
        ' field of 27 as 3 and one of 7 as 5. All other values pass unchanged.
        If u32Days = 54 Then
            u32Days = 1
        End If
        If u32DaysFromPrecOrStartMonth = 27 Then
            u32DaysFromPrecOrStartMonth = 3
        End If
        If u32DaysFromPrecOrStartMonth = 7 Then
            u32DaysFromPrecOrStartMonth = 5
        End If

        u32DaysToEndOfMonthPrec = (u32Tmp And &H3F000UI) >> 12
        'giorni dal precendente, e ore

        u16HoursStop = (u32Tmp And &HFC0000UI) >> 18

        Dim u16Hour As UInt16

        u16Hour = u16HoursStop And &H1F
        boActiveInAdvance = (u16HoursStop And &H20) > 0

        ' boFlag stays True when the second field is above the end day, which selects the texts
        ' spanning the previous month; in that case the derived start day stays 0.
        boFlag = True
        u32DaysFromPrecOrStartMonthAsUint = 0
        ' Example: end day 10 and second field 4 give a derived start of 10 - 4 = 6 and boFlag
        ' False. The <= test also keeps this unsigned subtraction from going below zero.
        If u32DaysFromPrecOrStartMonth <= u32Days Then
            u32DaysFromPrecOrStartMonthAsUint = u32Days - u32DaysFromPrecOrStartMonth
            boFlag = False

        End If

        ' The first matching branch wins, and anything that fits none of the three patterns is
        ' reported as always active. This branch needs hour and third field both zero, with a
        ' positive derived start and a positive end day.
        If u16Hour = 0 And u32DaysToEndOfMonthPrec = 0 And (u32DaysFromPrecOrStartMonthAsUint > 0 And u32Days > 0) Then
            If boFlag Then
                strInfoPower = String.Format("{0}: attiva H24 gli ultimi {2} giorni del mese precedente fino al giorno {1} del mese successivo", "Radio", u32DaysFromPrecOrStartMonthAsUint, u32DaysFromPrecOrStartMonth)
            Else
                strInfoPower = String.Format("{0}: attiva H24 dal giorno {1} al giorno {2}", "Radio", u32DaysFromPrecOrStartMonthAsUint, u32Days)
            End If

        ElseIf u16Hour > 0 And u32DaysToEndOfMonthPrec > 0 And u32DaysFromPrecOrStartMonthAsUint = 0 And u32Days = 0 Then
            ' A daily hour window with no day range: hour 8 and third field 17 give "dalle ore 8
            ' alle ore 17:30", where the minutes are fixed text.
            strInfoPower = String.Format("{0}: attiva tutti i giorni dalle ore {1} alle ore {2}:30", "Radio", u16Hour, u32DaysToEndOfMonthPrec)

        ElseIf u16Hour > 0 And u32DaysToEndOfMonthPrec > 0 And u32Days > 0 Then
            ' With days and hours both set, boFlag picks the wrap-around text and the advance flag
            ' picks hours only versus H24 on the range plus hours on the other days. Example: end
            ' day 5, second field 28, hour 8, third field 17 and the flag set give "gli ultimi 28
            ' giorni del mese precedente fino al giorno 5 ... dalle ore 8 alle ore 17:30".
            If boFlag Then
                If boActiveInAdvance Then
                    strInfoPower = String.Format("{0}: attiva gli ultimi {1} giorni del mese precedente fino al giorno {2} del mese successivo dalle ore {3} alle ore {4}:30", "Radio", u32DaysFromPrecOrStartMonth, u32Days, u16Hour, u32DaysToEndOfMonthPrec)
                Else
                    strInfoPower = String.Format("{0}: attiva H24 gli ultimi {1} giorni del mese precedente fino al giorno {2} del mese successivo, e dalle ore {3} alle ore {4}:30 nei restanti giorni", "Radio", u32DaysFromPrecOrStartMonth, u32Days, u16Hour, u32DaysToEndOfMonthPrec)
                End If
            Else
                If boActiveInAdvance Then
                    strInfoPower = String.Format("{0}: attiva dal giorno {1} al giorno {2} dalle ore {3} alle ore {4}:30", "Radio", u32DaysFromPrecOrStartMonthAsUint, u32Days, u16Hour, u32DaysToEndOfMonthPrec)
                Else
                    strInfoPower = String.Format("{0}: attiva H24 dal giorno {1} al giorno {2}, e dalle ore {3} alle ore {4}:30 nei restanti giorni", "Radio", u32DaysFromPrecOrStartMonthAsUint, u32Days, u16Hour, u32DaysToEndOfMonthPrec)
                End If
            End If

        Else
            ' Also reached when only one of the hour and the third field is zero, so partial
            ' settings read as always active.
            strInfoPower = String.Format("{0}: sempre attiva", "Radio")
        End If

        Return strInfoPower

    End Function

    ''' <summary>
    ''' Opens the trace log window with this form as its owner.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbShowLog.Click
        g_CTraceLog.OpenFormTraceLog(Me)

    End Sub


    ''' <summary>
    ''' Validates the wake-up inputs and asks the interface to wake one device by serial number, or
    ''' by node ID when that option is checked. It shows a message and returns False on the first
    ''' bad input or on a failed wake-up; status text goes to lblStatus.
    ''' </summary>
    Private Function ExecuteWakeUpDevice() As Boolean
        Dim u16NodeID As UInt16
        Dim boTmp As Boolean
        Dim u16PanID As UInt16
        Dim u8Channel As Byte

        ' 65535 is kept when the node-ID option is unchecked. The text is parsed only when the
        ' option is checked, and a failed parse shows a message and stops.
        u16NodeID = 65535
        If Me.rdbWORuseNodeID.Checked AndAlso Not CUtils.ConvertString2Uint16(Me.txtWORNodeID.Text, u16NodeID) Then
            MessageBox.Show(MLString.ml_string(1389, "NID di risveglio non valido"))

            Return False

        End If
        ' Stored in the form field before PAN and channel are checked, so a later validation
        ' failure still leaves the new value here.
        m_u16WorDeviceNodeID = u16NodeID


        ' The PAN goes through the node-ID parser into a UInt16, and the channel through the byte
        ' parser.
        If Not CUtils.ConvertString2NodeId(Me.txtWORPanID.Text, u16PanID) Then
            MessageBox.Show(MLString.ml_string(1210, "Invalid PanID Value"), Me.m_ApplicationName)
            Return False

        End If

        If Not CUtils.ConvertStringToByteValue(Me.txtWORCH.Text, u8Channel) Then
            MessageBox.Show(MLString.ml_string(1211, "Invalid Channel Value"), Me.m_ApplicationName)
            Return False

        End If


        ' The same m_RadioPowerLevel is passed for both power arguments. CByte raises
        ' OverflowException if that value is outside 0-255, and nothing here catches it.
        boTmp = Me.m_CInterface.Execute_WakeUpFromSerialNumber(AllowWakeupOnSerialNumber, _
                                                               txtWORSerialNumber.Text, _
                                                               m_u16WorDeviceNodeID, _
                                                               False, _
                                                               False, _
                                                               txtWORPassword.Text, _
                                                               False, _
                                                               False, _
                                                               u16PanID, _
                                                               u8Channel, _
                                                               CByte(m_RadioPowerLevel), _
                                                               CByte(m_RadioPowerLevel), _
                                                               Me.lblStatus, _
                                                               0 _
                                                                )

        If Not boTmp Then
            ' A False result from the interface is reported as serial number not found, whatever
            ' caused it.
            ConsoleMessage(MLString.ml_string(1430, "Accedi a Dispositivo....SN non trovato"), False, Me.lblStatus, False, Nothing)
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs on Click, not on CheckedChanged, and only ever hides the group; robUseRadioWakeUp_Click
    ''' is what shows it again.
    ''' </summary>
    Private Sub robUseAssociation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles robUseAssociation.Click

        If Me.robUseAssociation.Checked Then
            Me.grpRadioWakeupDeviceInfo.Visible = False
        End If

    End Sub

    Private Sub robUseRadioWakeUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles robUseRadioWakeUp.Click

        If Me.robUseRadioWakeUp.Checked Then
            Me.grpRadioWakeupDeviceInfo.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Validates PAN and channel from the text boxes, picks a random own address and configures the
    ''' network on the interface. The boxes are then rewritten from the interface so they show the
    ''' values it actually holds.
    ''' </summary>
    Private Function WriteNetworkInfo() As Boolean
        Dim u16PanID As UInt16
        Dim u8Channel As Byte
        Dim strAppName As String

        strAppName = Me.m_ApplicationName

        If Not CUtils.ConvertString2NodeId(Me.txtWORPanID.Text, u16PanID) Then
            MessageBox.Show(MLString.ml_string(1210, "Invalid PanID Value"), strAppName)
            Return False

        End If
        If Not CUtils.ConvertStringToByteValue(Me.txtWORCH.Text, u8Channel) Then
            MessageBox.Show(MLString.ml_string(703, "Invalid Channel Value"), strAppName)
            Return False

        End If
        ' Each call creates a new Random seeded from the clock. Next excludes its upper bound, so
        ' the address lies in 4096-4351 (&H1000-&H10FF).
        Dim rndAddress As Random = New Random

        ' The field is changed before SET_NetworkInfo runs, so it holds the new address even when
        ' that call fails.
        m_u16WSL868_MyAddr = Convert.ToUInt16(rndAddress.Next(4096, 4352))

        If Not Me.m_CInterface.SET_NetworkInfo(u16PanID, u8Channel, Me.m_u16WSL868_MyAddr, 4000) Then
            MessageBox.Show(MLString.ml_string(1433, "Errore Interno nella configurazione della WSL868"), Me.m_ApplicationName)

        Else
            ' The PAN is written back as hex with 0x and at least two digits, and the channel in
            ' decimal. UpdatePannelFromStruct writes the channel in hex instead.
            txtWORPanID.Text = "0x" + Me.m_CInterface.CurrentPanID.ToString("X2")
            txtWORCH.Text = Me.m_CInterface.CurrentChannel.ToString()

        End If
        Return True

    End Function

    ''' <summary>
    ''' Lets the user pick a saved read file, loads it into m_stDeviceInfoRead and refreshes the
    ''' panel. It returns False on cancel, on a missing file, on a failed load, or on an exception,
    ''' which is traced.
    ''' </summary>
    Private Function DEVICE_Read_OpenFile() As Boolean
        Dim strFileName As String = ""
        Dim strAppName As String = MLString.ml_string(1434, "Apri File Lettura JUST868")
        Dim OpenUtils As New CUtils

        Try
            ' Indicators are hidden or disabled first because UpdatePannelFromStruct only turns
            ' them on. Without this reset, the previous file's indicators would stay visible after
            ' loading a file that lacks those parts.
            pcbFailurePresent.Visible = False


            lblShowStatus.Enabled = False
            lblShowConfigurations.Enabled = False
            lblShowMeasure.Enabled = False

            panWarningInvalidDate.Visible = False

            strFileName = ""

            OpenFileDialog1.DefaultExt = "*.gRd"
            OpenFileDialog1.Filter = "File Lettura GIUSTO (*.gRd)|*.gRd|All files (*.*)|*.*"
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.InitialDirectory = Me.DefaultDataFolder
            OpenFileDialog1.FileName = ""

            ' Cancel ends here without touching the loaded data, and the indicators stay in their
            ' reset state.
            If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Return False

            End If

            strFileName = OpenFileDialog1.FileName

            Dim ofileInfo As New FileInfo(strFileName)
            If Not IsNothing(strFileName) Then
                If Not ofileInfo.Exists Then
                    MessageBox.Show(MLString.ml_string(1265, "Nome file invalido"), strAppName)
                    Return False

                End If
            Else
                MessageBox.Show(MLString.ml_string(1265, "Nome file invalido"), strAppName)
                Return False
            End If

            ' The loader writes into the form field through ByRef, so an exception after
            ' deserialization leaves the field already replaced even though False is returned.
            If Not GIUSTO_OpenFileRead(strFileName, m_stDeviceInfoRead) Then
                MessageBox.Show(MLString.ml_string(1053, "Impossibile caricare il file"), Me.m_ApplicationName)
                Return False

            End If

            UpdatePannelFromStruct(strFileName)

            Return True

        Catch ex As Exception
            ' m_filename takes the chosen name even on failure, and is empty if the exception came
            ' before a file was chosen.
            m_filename = strFileName
            g_CTraceLog.TraceException(ex, True)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Deserializes the structure from the file, realigns its dates and rebuilds m_oDeviceJUST868
    ''' from its descriptor. It decodes the raw configuration buffer when present and sets
    ''' boReadWasOk from the device state. True means only that the file loaded, not that the read
    ''' it holds was good.
    ''' </summary>
    Private Function GIUSTO_OpenFileRead(ByVal filename As String, ByRef stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ) As Boolean

        Try
            Using ReadFileStream As FileStream = File.Open(filename, FileMode.Open)
                Dim BinaryFrmtR As New BinaryFormatter
                ' The binder is built with the expected structure type and takes over type
                ' resolution for the formatter.
                BinaryFrmtR.Binder = New CSavedStructureBinder(GetType(CDeviceJUST868.t_JUST868_INFO_READ))

                If Not File.Exists(filename) Then
                    Return False
                End If

                ' CType throws if the stream holds another type; the Catch turns that into False.
                stDeviceInfoRead = CType(BinaryFrmtR.Deserialize(ReadFileStream), CDeviceJUST868.t_JUST868_INFO_READ)

            End Using

            ' Realignment runs after the stream is closed and before the configuration buffer is
            ' decoded. FillStructureOldFW therefore sees stConfig as it was stored in the file.
            RealignStructure(stDeviceInfoRead)

            m_oDeviceJUST868 = New CDeviceJUST868(stDeviceInfoRead.stDeviceDescriptor)

            If stDeviceInfoRead.stConfiguration.boPreset Then
                m_oDeviceJUST868.ConvertByteArray_TO_CONFIGTABLE(stDeviceInfoRead.stDeviceDescriptor, stDeviceInfoRead.stConfiguration.au8Buffer, stDeviceInfoRead.stConfiguration.stConfig)
            End If

            ' Every state except eError counts as a good read.
            If CDeviceJUST868.DetermineCurrentDeviceState(stDeviceInfoRead.stStatus.stStatusJUST868.u8ApplicationState, stDeviceInfoRead.stStatus.stStatusJUST868.u16IBIT, stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT, stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.ErrorCode) <> eDeviceState.eError Then
                stDeviceInfoRead.boReadWasOk = True

            Else
                stDeviceInfoRead.boReadWasOk = False

            End If

            Return True

        Catch ex As Exception
            ' Exceptions are traced and turned into False, so DEVICE_Read_OpenFile shows its own
            ' load-failure message.
            g_CTraceLog.TraceException(ex, False)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Old-format files carry the raw daily block, which is first converted into the NotReAligned
    ''' lists; both formats then go through the new-format realignment. Exceptions are traced and
    ''' swallowed, so the caller continues with whatever was filled.
    ''' </summary>
    Private Sub RealignStructure(ByRef stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ)
        Try
            If (Not IsNothing(stDeviceInfoRead.stMisure.DailyMeasure.Daily)) Then
                FillStructureOldFW(stDeviceInfoRead)
            End If

            RealignStructureNewFW(stDeviceInfoRead)

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)

        End Try

    End Sub
    ''' <summary>
    ''' Shifts stored timestamps from the device clock to the download date. Last failures and
    ''' measures move by the whole-day difference, and failure lists by the full difference to their
    ''' own download date. Results go to the ReAligned fields and lists, the NotReAligned sources
    ''' are only read, and failure markers are then attached to both daily lists.
    ''' </summary>
    Private Sub RealignStructureNewFW(ByRef stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ)
        Dim ctr As Integer
        Dim daTime As DateTime
        Try
            Dim timeSpanDeviceDownloadVsReadDate As TimeSpan
            Dim reference As TimeSpan
            Dim dateFromDevice As DateTime
            Dim dateDownload As DateTime
            Dim stTimeTmp As t_TIMESTAMP

            ' Both dates are cut to midnight, so this shift is a whole number of days: a device
            ' clock at day D 23:00 and a download on day D+3 09:00 give exactly 3 days.
            dateDownload = New DateTime(stDeviceInfoRead.stStatus.downloadDate.Year, _
                                        stDeviceInfoRead.stStatus.downloadDate.Month, _
                                        stDeviceInfoRead.stStatus.downloadDate.Day)

            dateFromDevice = New DateTime(stDeviceInfoRead.daDeviceTimestamp.Year, _
                                            stDeviceInfoRead.daDeviceTimestamp.Month, _
                                            stDeviceInfoRead.daDeviceTimestamp.Day)

            timeSpanDeviceDownloadVsReadDate = dateDownload.Subtract(dateFromDevice)

            ' If the timestamp cannot be converted, the realigned time keeps its old value, but
            ' the error code is copied in any case.
            stTimeTmp = stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.stTime
            If CUtils.ConvertTMTCTimeStampToDate2(stTimeTmp, daTime) Then
                daTime = daTime.Add(timeSpanDeviceDownloadVsReadDate)
                stDeviceInfoRead.stStatus.stLastFailuresReAligned.stTime = CUtils.ConvertDateToTimestamp(daTime)

            End If
            stDeviceInfoRead.stStatus.stLastFailuresReAligned.ErrorCode = stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.ErrorCode


            ' Not cut to midnight: this span keeps hours and minutes, so failure times move by the
            ' exact difference between this download date and the device time.
            reference = stDeviceInfoRead.stFailureNotReAligned.downloadDate.Subtract(stDeviceInfoRead.daDeviceTimestamp)

            Dim listFailure() As CSeCommons.CDevice.t_FAILURE

            Dim listOfMeasuresNotReAligned As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
            Dim listOfMeasuresReAligned As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
            Dim u32NumOfMeasures As Integer

            listFailure = Nothing
            If Not IsNothing(stDeviceInfoRead.stFailureNotReAligned.stFailures) Then
                u32NumOfMeasures = stDeviceInfoRead.stFailureNotReAligned.stFailures.Length - 1
                ' The output array grows by one slot per entry with ReDim Preserve, keeping the
                ' same length as the source. Entries that cannot be converted keep their original
                ' timestamp.
                For ctr = 0 To u32NumOfMeasures

                    stTimeTmp = stDeviceInfoRead.stFailureNotReAligned.stFailures(ctr).stTime

                    ReDim Preserve listFailure(ctr)

                    If CUtils.ConvertTMTCTimeStampToDate2(stTimeTmp, daTime) Then
                        daTime = daTime.Add(reference)
                        listFailure(ctr).stTime = CUtils.ConvertDateToTimestamp(daTime)

                    Else
                        listFailure(ctr).stTime = stTimeTmp
                    End If

                    listFailure(ctr).ErrorCode = stDeviceInfoRead.stFailureNotReAligned.stFailures(ctr).ErrorCode

                Next ctr
                ' Replaced only when the source list exists; otherwise stFailure keeps what the
                ' file held.
                stDeviceInfoRead.stFailure.stFailures = listFailure
                stDeviceInfoRead.stFailure.boPresent = stDeviceInfoRead.stFailureNotReAligned.boPresent

            End If

            ' Without the debug-failure option, the span computed for the normal failures is
            ' reused for the debug list.
            If Me.m_boDownloadDebugFailure Then
                reference = stDeviceInfoRead.stDebugFailureNotReAligned.downloadDate.Subtract(stDeviceInfoRead.daDeviceTimestamp)
            End If
            ' Reset so the debug array is built fresh rather than from the array just stored in
            ' stFailure.
            listFailure = Nothing
            If Not IsNothing(stDeviceInfoRead.stDebugFailureNotReAligned.stFailures) Then
                u32NumOfMeasures = stDeviceInfoRead.stDebugFailureNotReAligned.stFailures.Length - 1

                For ctr = 0 To u32NumOfMeasures

                    stTimeTmp = stDeviceInfoRead.stDebugFailureNotReAligned.stFailures(ctr).stTime
                    ReDim Preserve listFailure(ctr)

                    If CUtils.ConvertTMTCTimeStampToDate2(stTimeTmp, daTime) Then
                        daTime = daTime.Add(reference)
                        listFailure(ctr).stTime = CUtils.ConvertDateToTimestamp(daTime)

                    Else
                        listFailure(ctr).stTime = stTimeTmp
                    End If

                    listFailure(ctr).ErrorCode = stDeviceInfoRead.stDebugFailureNotReAligned.stFailures(ctr).ErrorCode

                Next ctr
                stDeviceInfoRead.stDebugFailure.stFailures = listFailure
            End If

            ' The metering last failure uses the whole-day span, like the status last failure.
            stTimeTmp = stDeviceInfoRead.stMeteringStatus.stRegisters.stLastFailures.stTime
            If CUtils.ConvertTMTCTimeStampToDate2(stTimeTmp, daTime) Then
                daTime = daTime.Add(timeSpanDeviceDownloadVsReadDate)
                stDeviceInfoRead.stMeteringStatus.stLastFailuresReAligned.stTime = CUtils.ConvertDateToTimestamp(daTime)

            End If
            stDeviceInfoRead.stMeteringStatus.stLastFailuresReAligned.ErrorCode = stDeviceInfoRead.stMeteringStatus.stRegisters.stLastFailures.ErrorCode

            listOfMeasuresReAligned = New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
            listOfMeasuresNotReAligned = New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)


            ' Every daily entry is shifted by the whole-day span and kept, in the order of the
            ' source list.
            For ctr = 0 To stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned.Count - 1
                Dim measureNotReAligned As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
                measureNotReAligned = New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
                measureNotReAligned = stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned.Item(ctr)
                measureNotReAligned.daValue = measureNotReAligned.daValue.Add(timeSpanDeviceDownloadVsReadDate)
                listOfMeasuresReAligned.Add(measureNotReAligned)
            Next ctr

            For ctr = 0 To stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Count - 1
                Dim measureMonthlyNotReAligned As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
                measureMonthlyNotReAligned = New CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
                measureMonthlyNotReAligned = stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Item(ctr)
                measureMonthlyNotReAligned.daValue = measureMonthlyNotReAligned.daValue.Add(timeSpanDeviceDownloadVsReadDate)
                ' Monthly entries that land after the current local time once shifted are dropped;
                ' a 3-day shift that moves an entry past now removes it from ListOfMontlyMeasures.
                If measureMonthlyNotReAligned.daValue <= Now Then
                    listOfMeasuresNotReAligned.Add(measureMonthlyNotReAligned)
                End If
            Next ctr

            stDeviceInfoRead.stMisure.ListOfDailyMeasures = listOfMeasuresReAligned
            stDeviceInfoRead.stMisure.ListOfMontlyMeasures = listOfMeasuresNotReAligned

            ' Markers are attached twice: realigned daily measures with realigned failures, and
            ' original daily measures with original failures, so each list matches failures on the
            ' same time base.
            CDeviceJUST868.AppendFailureInfoToMeasure(stDeviceInfoRead.stMisure.ListOfDailyMeasures, stDeviceInfoRead.stFailure.stFailures, stDeviceInfoRead.stStatus.stLastFailuresReAligned)
            CDeviceJUST868.AppendFailureInfoToMeasure(stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned, stDeviceInfoRead.stFailureNotReAligned.stFailures, stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures)

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)

        End Try

    End Sub

    ''' <summary>
    ''' Converts the raw daily and period blocks of an old-format file into the sorted NotReAligned
    ''' lists through CDeviceJUST868. A list is replaced only when its reformat call returns True;
    ''' otherwise the previous list is kept.
    ''' </summary>
    Private Sub FillStructureOldFW(ByRef stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ)
        Dim TmpCounter As Integer
        Try
            Dim oDeviceJUST868Tmp As CDeviceJUST868
            Dim listOfMeasuresNotReAligned As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)

            ' A temporary device object built from the descriptor is needed because
            ' ReformatDailyReading is called on an instance, while ReformatPeriodReading is called
            ' on the type.
            oDeviceJUST868Tmp = New CDeviceJUST868(stDeviceInfoRead.stDeviceDescriptor)

            With stDeviceInfoRead.stMisure

                listOfMeasuresNotReAligned = New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)

                ' The download date, the ESE_G and ESE_M configuration values, the serial number,
                ' the device timestamp and the execution date are passed through, and TmpCounter
                ' is passed ByRef.
                If oDeviceJUST868Tmp.ReformatDailyReading(.DailyMeasure, _
                                                          stDeviceInfoRead.stStatus.downloadDate, _
                                                          stDeviceInfoRead.stConfiguration.stConfig.ESE_G, _
                                                          stDeviceInfoRead.stConfiguration.stConfig.ESE_M, _
                                                          listOfMeasuresNotReAligned, _
                                                          TmpCounter, _
                                                          stDeviceInfoRead.stDeviceDescriptor.SerialNumber, _
                                                          stDeviceInfoRead.daDeviceTimestamp, _
                                                          stDeviceInfoRead.daExecutionDate) Then
                    .ListOfDailyMeasuresNotReAligned = listOfMeasuresNotReAligned
                    ' Sorted with SortListOfMeasures, so later steps see entries in that
                    ' comparer's order.
                    .ListOfDailyMeasuresNotReAligned.Sort(New SortListOfMeasures)

                End If

                ' A fresh list is needed because the previous one is now held by stMisure as the
                ' daily list.
                listOfMeasuresNotReAligned = New List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)

                If CDeviceJUST868.ReformatPeriodReading(.PeriodMeasure, _
                                                        listOfMeasuresNotReAligned, _
                                                        stDeviceInfoRead.stDeviceDescriptor.SerialNumber, _
                                                        stDeviceInfoRead.daDeviceTimestamp, _
                                                        stDeviceInfoRead.daExecutionDate) Then
                    .ListOfMontlyMeasuresNotReAligned = listOfMeasuresNotReAligned
                    .ListOfMontlyMeasuresNotReAligned.Sort(New SortListOfMeasures)

                End If

            End With

            If Not IsNothing(listOfMeasuresNotReAligned) Then
                listOfMeasuresNotReAligned = Nothing

            End If
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)

        End Try

    End Sub

    ''' <summary>
    ''' Shows the loaded file in the form: title and info label, device panel, wake-up boxes,
    ''' indicators and warnings, then the global info panel. It records the file name in m_filename
    ''' on success and on failure.
    ''' </summary>
    Private Function UpdatePannelFromStruct(ByVal filename As String) As Boolean

        Try
            Dim strInfo As String

            strInfo = filename & " - " & CSeCommons.CDevice.GetModelNameFromDTF(m_stDeviceInfoRead.stDeviceDescriptor.DeviceFamily, m_stDeviceInfoRead.stDeviceDescriptor.DeviceType, m_stDeviceInfoRead.stDeviceDescriptor.DeviceModel, m_Brand)
            strInfo = strInfo & " - SN " & m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber
            ' Any previous " File: " suffix is stripped before appending, so repeated opens
            ' replace it rather than stacking. For example, "Read File: a.gRd - ..." becomes "Read
            ' File: b.gRd - ...".
            If Me.Text.IndexOf(" File: ") >= 0 Then Me.Text = Me.Text.Substring(0, Me.Text.IndexOf(" File: "))
            Me.Text = Me.Text & " File: " & strInfo
            lblDeviceReadFileInfo.Text = strInfo

            Me.PopulateDevicePannel(m_stDeviceInfoRead.stDeviceDescriptor)

            txtWORSerialNumber.Text = m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber
            ' Node ID is shown as four hex digits, and PAN and channel as two, each with 0x; the
            ' wake-up routines parse these boxes back.
            txtWORNodeID.Text = "0x" & m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_MY.ToString("X4")
            txtWORPanID.Text = "0x" & m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_NA.ToString("X2")
            txtWORCH.Text = "0x" & m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_CH.ToString("X2")


            ' Indicators are only turned on here, never off, and the failure icon also needs the
            ' status block.
            If m_stDeviceInfoRead.stStatus.boPreset Then
                lblShowStatus.Enabled = True
                lblShowStatus.Visible = True
                If m_stDeviceInfoRead.stFailure.boPresent Then
                    pcbFailurePresent.Enabled = True
                    pcbFailurePresent.Visible = True
                End If
            End If

            If m_stDeviceInfoRead.boWarningInvalidDate Then
                panWarningInvalidDate.Visible = True

            End If

            If m_stDeviceInfoRead.stMisure.boPreset Then
                lblShowMeasure.Enabled = True
                lblShowMeasure.Visible = True
            End If

            ' The configuration view is offered only in debug mode.
            If m_stDeviceInfoRead.stConfiguration.boPreset AndAlso g_MODE_DEBUG Then
                lblShowConfigurations.Enabled = True
                lblShowConfigurations.Visible = True

            End If


            Me.panWarningActionFailed.Visible = False

            ' The coherence check runs only when configuration and measures are both present;
            ' otherwise panWarningBadMeasure keeps its previous visibility.
            If (m_stDeviceInfoRead.stConfiguration.boPreset And m_stDeviceInfoRead.stMisure.boPreset) Then
                If Not PostProcess_CheckInformationCoerency(m_stDeviceInfoRead) Then
                    Me.panWarningBadMeasure.Visible = True
                Else
                    Me.panWarningBadMeasure.Visible = False
                End If
            End If

            ' aggiorno le info del dispositivo
            UpdateGlobalInfoPannel(m_stDeviceInfoRead)

            m_filename = filename
            Return True

        Catch ex As Exception
            m_filename = filename
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Same panel refresh for a structure passed in rather than loaded from a file. Its parameter
    ''' shadows the form field of the same name, so every read below uses the argument. The title
    ''' shows model and serial number with no path, and m_filename is not changed.
    ''' </summary>
    Private Function UpdatePannelFromStruct(ByVal m_stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ) As Boolean

        Try
            Dim strInfo As String

            strInfo = CSeCommons.CDevice.GetModelNameFromDTF(m_stDeviceInfoRead.stDeviceDescriptor.DeviceFamily, m_stDeviceInfoRead.stDeviceDescriptor.DeviceType, m_stDeviceInfoRead.stDeviceDescriptor.DeviceModel, m_Brand)
            strInfo = strInfo & " - SN " & m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber
            If Me.Text.IndexOf(" File: ") >= 0 Then Me.Text = Me.Text.Substring(0, Me.Text.IndexOf(" File: "))
            Me.Text = Me.Text & " File: " & strInfo
            lblDeviceReadFileInfo.Text = strInfo

            Me.PopulateDevicePannel(m_stDeviceInfoRead.stDeviceDescriptor)

            txtWORSerialNumber.Text = m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber
            txtWORNodeID.Text = "0x" & m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_MY.ToString("X4")
            txtWORPanID.Text = "0x" & m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_NA.ToString("X2")
            txtWORCH.Text = "0x" & m_stDeviceInfoRead.stConfiguration.stConfig.RADIO1_CH.ToString("X2")


            If m_stDeviceInfoRead.stStatus.boPreset Then
                lblShowStatus.Enabled = True
                lblShowStatus.Visible = True
                If m_stDeviceInfoRead.stFailure.boPresent Then
                    pcbFailurePresent.Enabled = True
                    pcbFailurePresent.Visible = True
                End If
            End If

            If m_stDeviceInfoRead.boWarningInvalidDate Then
                panWarningInvalidDate.Visible = True

            End If

            If m_stDeviceInfoRead.stMisure.boPreset Then
                lblShowMeasure.Enabled = True
                lblShowMeasure.Visible = True
            End If

            If m_stDeviceInfoRead.stConfiguration.boPreset AndAlso g_MODE_DEBUG Then
                lblShowConfigurations.Enabled = True
                lblShowConfigurations.Visible = True

            End If


            Me.panWarningActionFailed.Visible = False

            If (m_stDeviceInfoRead.stConfiguration.boPreset And m_stDeviceInfoRead.stMisure.boPreset) Then
                If Not PostProcess_CheckInformationCoerency(m_stDeviceInfoRead) Then
                    Me.panWarningBadMeasure.Visible = True
                Else
                    Me.panWarningBadMeasure.Visible = False
                End If
            End If

            ' aggiorno le info del dispositivo
            UpdateGlobalInfoPannel(m_stDeviceInfoRead)

            Return True

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function


End Class
