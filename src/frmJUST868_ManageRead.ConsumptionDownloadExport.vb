' Handles the consumption and export side of a form that reads a JUST868 device: it checks the
' read data for coherence, switches between node-ID and serial-number input boxes, exports
' readings, downloads consumption tables and shows the radio configuration. The read result in
' m_stDeviceInfoRead is the shared input. The coherence check reformats its daily measures into
' m_CalendarMeasures, and the export turns it into a worksheet plus a text file. The download
' method drives m_oDeviceJUST868 with repeated TC 5/7 requests and appends the results to lists
' owned by the caller, reporting status through ConsoleMessage and the form's labels.
Option Explicit On
Option Strict On

Imports CSeCommons.MLString
Imports CSeCommons.CDevice
Imports CSeCommons.CDataTypeCoherence
Imports ELSALIN.CDeviceJUST868.t_JUST868_INFO_READ
Imports ELSALIN.CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY
Imports ELSALIN.CDeviceJust868
Imports ELSALIN.ELSALIN_globals
Imports CSeCommons.CInterfaces
Imports SEUTILS

Partial Public Class frmJUST868_ManageRead
    Inherits System.Windows.Forms.Form



    Private Delegate Sub onRxDataPacket_MarshalDelegate(ByVal TMTC_channel As t_CHANNEL, ByVal RxPacket As t_CommandInterfaceHandler, ByVal msg As String)

    ''' <summary>
    ''' Returns True when the device's current consumption is at least the last value in its
    ''' reformatted daily calendar, or when there is no calendar to compare against.
    ''' </summary>
    Private Function PostProcess_CheckInformationCoerency(ByVal stDeviceInstallInfo As CDeviceJUST868.t_JUST868_INFO_READ) As Boolean

        Try


            ' Only this value comes from the parameter; every other input below is taken from
            ' m_stDeviceInfoRead.
            Dim WM_Conbsumption As Integer = stDeviceInstallInfo.stStatus.stStatusJUST868.u16CurrentConsumption
            Dim JustCalendar As New CDeviceJUST868(m_stDeviceInfoRead.stDeviceDescriptor)

            Dim uDeviceTimeStamp As DateTime = m_stDeviceInfoRead.daDeviceTimestamp
            Dim uReadTimeStamp As DateTime = m_stDeviceInfoRead.daExecutionDate
            Dim SerialNumber As String = m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber

            Dim NumOfMeasures As Integer
            ' A failed reformat is only reported on the console, and the check goes on with
            ' whatever m_CalendarMeasures then holds.
            If Not JustCalendar.ReformatDailyReading(m_stDeviceInfoRead.stMisure.DailyMeasure, m_stDeviceInfoRead.stStatus.downloadDate, m_stDeviceInfoRead.stConfiguration.stConfig.ESE_G, m_stDeviceInfoRead.stConfiguration.stConfig.ESE_M, m_CalendarMeasures, NumOfMeasures, SerialNumber, uDeviceTimeStamp, uReadTimeStamp) Then
                ConsoleMessage(ml_string(1395, "Errore nella Reformat Daily Measures"))
            End If

            If m_CalendarMeasures.Count > 0 Then
                ' The last entry is treated as the highest reading. For example, a consumption of
                ' 120 against a last measure of 118 gives True, while 115 against 118 gives False.
                Dim ModuleMaxValue As Integer = m_CalendarMeasures(m_CalendarMeasures.Count - 1).Measure

                If WM_Conbsumption >= ModuleMaxValue Then
                    Return True
                Else
                    Return False
                End If

            End If

            ' With an empty calendar there is nothing to compare, so the data count as coherent.
            Return True

        Catch ex As Exception
            ' Any exception makes the data count as incoherent.
            g_CTraceLog.TraceException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Acts only on the button that becomes checked, so unchecking does nothing and the boxes
    ''' follow whichever option is now selected.
    ''' </summary>
    Private Sub rdbWORuseNodeID_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbWORuseNodeID.CheckedChanged
        If rdbWORuseNodeID.Checked Then
            txtWORNodeID.Visible = True
            txtWORSerialNumber.Visible = False
        End If

    End Sub

    Private Sub rdbWORuseSerial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbWORuseSerial.CheckedChanged
        If rdbWORuseSerial.Checked Then
            txtWORNodeID.Visible = False
            txtWORSerialNumber.Visible = True

        End If
    End Sub


    Private Sub tsbExportLetture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbExportLetture.Click

        Dim CC As New CConvertgRdToTables

        Dim dt As New DataTable


        ' This call runs before the Try below, so its exceptions are not logged by that handler.
        CC.ConvertLettureToTable2(m_stDeviceInfoRead, dt)


        Dim msg As String = ml_string(1435, "Export Tabella Letture")
        Dim oUtil As New CUtils
        Try
            Dim filename As String

            ' The default name joins model, serial number and the execution date as eight yyyyMMdd
            ' digits, so only the user's choice in the dialog decides the final path.
            filename = "Lettura_" & DeviceModel & "_SN_" & SerialNumber & "_Del_" & Format(m_stDeviceInfoRead.daExecutionDate, "yyyyMMdd")
            filename = filename & ".xls"
            SaveFileDialog1.DefaultExt = ".xls"
            SaveFileDialog1.Filter = "Save Excel File (*.xls)|*.xls|All files (*.*)|*.*"
            SaveFileDialog1.FileName = filename
            ' On cancel nothing is written and the table built above is dropped.
            If SaveFileDialog1.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Return
            End If

            filename = SaveFileDialog1.FileName
            Dim f As New IO.FileInfo(filename)
            Dim sFileName As String = filename

            ' Lets the form repaint after the dialog closes, before the export work starts.
            Application.DoEvents()

            Dim oEx As New CExcelXML

            oEx.Open(sFileName)

            ' Create a worksheet.
            oEx.AddWorksheet("Lettura_" & DeviceModel & "_SN_" & SerialNumber, dt, False)
            ' The workbook is closed before the text file is written and before the user is
            ' offered to open it.
            oEx.Close()
            ' The text file goes next to the sheet. Only the file's extension is replaced with
            ' ".txt".
            WriteCSV(m_stDeviceInfoRead, IO.Path.ChangeExtension(sFileName, ".txt"))

            If (System.Windows.Forms.MessageBox.Show(ml_string(1131, "Aprire il File? "), m_ApplicationName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes) Then
                ' Opens the file with whatever program the system associates with its extension.
                System.Diagnostics.Process.Start(sFileName)
            End If

        Catch ex As Exception
            ' Failures are only logged, so the user sees no message.
            g_CTraceLog.TraceException(ex)
            Return
        End Try


    End Sub

    ''' <summary>
    ''' Downloads daily and/or monthly consumption entries and appends them to the given lists,
    ''' which must already exist and are not cleared. It returns the result of the last request.
    ''' With both flags False no request is made and success keeps its default, so the result is
    ''' False.
    ''' </summary>
    Public Function ExecuteDownloadConsumption_FW_0_8(ByRef stProductDesct As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, ByVal NumOfPreviousMonths As Integer, ByVal boFromDailyTable As Boolean, ByVal boFromMonthlyTable As Boolean, ByRef ListOfDailyMeasures As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY), ByRef ListOfMonthlyMeasure As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY), ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES) As Boolean

        Dim st_TC_5_7_Measure As CDeviceJUST868.t_TM_57_PERIODICS
        Dim success As Boolean
        Dim msg As String

        ' Reset first so that a value left over from an earlier call cannot be mistaken for a new
        ' error.
        ErrorCode = 0
        msg = ml_string(1723, "Scarico Consumi Giornalieri, Mensili, Annuali")
        ConsoleMessage(msg, False)

        Me.pgbDownloadMisure.Enabled = True

        Me.lblDownloadMeasure.Visible = True
        Me.pgbDownloadMisure.Visible = True

        Me.pgbDownloadMisure.Minimum = 0
        ' The range covers the year and daily downloads together.
        Me.pgbDownloadMisure.Maximum = CDeviceJUST868.NumberOfTC_DownloadYearMeasures() + CDeviceJUST868.NumberOfTC_DownloadDailyMeasures()
        Me.pgbDownloadMisure.Value = 0

        Try

            Dim g As Integer

            If boFromDailyTable Then

                ' A daily download needs at least one month, and this return still goes through
                ' Finally.
                If NumOfPreviousMonths = 0 Then
                    Return False
                End If


                g = 0

                ' Requests indices 0 to 2N-1, so three months give six requests; a negative count
                ' sends none.
                While g <= (NumOfPreviousMonths * 2) - 1

                    st_TC_5_7_Measure = New CDeviceJUST868.t_TM_57_PERIODICS
                    success = m_oDeviceJUST868.TC_5_7_DownloadMeasures(CDeviceJUST868.e_TC_5_7_Reading_Type.DAILY, g, st_TC_5_7_Measure, ErrorCode)
                    If success = False Then

                        msg = ml_string(1724, "Scarico Consumi Giornalieri Fallito per causa: ") & ErrorCode.ToString
                        ConsoleMessage(msg, False, lblStatus)
                        Return False

                    End If

                    msg = ml_string(1017, "Scarico Consumi Giornalieri... OK")
                    ConsoleMessage(msg, False, lblStatus)

                    For index As Integer = 0 To st_TC_5_7_Measure.ListOfMeasures.Count - 1
                        ' Entries with a value of 65535 or more are skipped.
                        If st_TC_5_7_Measure.ListOfMeasures(index).Measure < 65535 Then
                            ListOfDailyMeasures.Add(st_TC_5_7_Measure.ListOfMeasures(index))
                        End If
                    Next

                    g += 1

                End While

            End If

            If boFromMonthlyTable Then

                ' Four monthly requests are made, one per index in this list.
                Dim months As Integer() = New Integer() {0, 13, 26, 39}
                For Each month As Integer In months

                    st_TC_5_7_Measure = New CDeviceJUST868.t_TM_57_PERIODICS
                    success = m_oDeviceJUST868.TC_5_7_DownloadMeasures(CDeviceJUST868.e_TC_5_7_Reading_Type.MONTLY, month, st_TC_5_7_Measure, ErrorCode)
                    If success = False Then

                        msg = ml_string(1596, "Scarico Consumi Mensili Fallito per causa: ") & ErrorCode.ToString
                        ConsoleMessage(msg, False, lblStatus)
                        Return False

                    End If

                    msg = ml_string(1597, "Scarico Consumi Mensili... OK")
                    ConsoleMessage(msg, False, lblStatus)

                    For index As Integer = 0 To st_TC_5_7_Measure.ListOfMeasures.Count - 1
                        ' Keeps an entry only if no entry with the same daValue and Origin is
                        ' already in the list, which drops overlaps between the four requests.
                        If ListOfMonthlyMeasure.Where(Function(item) item.daValue = st_TC_5_7_Measure.ListOfMeasures(index).daValue And item.Origin = st_TC_5_7_Measure.ListOfMeasures(index).Origin).ToList.Count = 0 Then
                            'se non gia' presente e < di 65535 ....
                            If st_TC_5_7_Measure.ListOfMeasures(index).Measure < 65535 Then
                                ListOfMonthlyMeasure.Add(st_TC_5_7_Measure.ListOfMeasures(index))
                            End If
                        End If
                    Next

                Next

            End If

            ' Any failed request has already returned False, so reaching here means every request
            ' made has succeeded.
            Return success

        Catch ex As Exception
            g_CTraceLog.TraceException(ex)
            Return False

        Finally
            ' Runs on every exit path, including early returns.
            Me.pgbDownloadMisure.Enabled = False
        End Try

    End Function



    Private Sub lklViewWMbusConfigurazion_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklViewWMbusConfigurazion.LinkClicked
        ' The dialog is shown modally and disposed as soon as it closes.
        Dim dlgConfiguration As New dlgHcaOmsWmbus(m_stDeviceInfoRead.stConfiguration.stConfig.GIUSTO_100N2, True)
        dlgConfiguration.ShowDialog()
        dlgConfiguration.Dispose()
    End Sub

End Class
