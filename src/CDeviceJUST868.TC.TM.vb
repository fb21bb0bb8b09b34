' Decodes telemetry packets from a JUST868 device into structures, and builds and sends two
' telecommands. The periodic TM 57 decoder validates a raw packet with TMTC_ValidateProcessTM,
' which yields the payload buffer. It reads the device timestamp from raw bytes 9 to 14, then
' turns the payload into a list of dated measures whose layout depends on a reading-type byte. The
' debug-status and ICT-test requests each send a TC through m_CInterface.SendTCWaitTM, validate
' the reply, then pass its payload to the matching decoder in this class. Every 16-bit field is
' handed to ConvertBytesToUint16 or ConvertUint16ToBytes with its higher-offset byte first.
Option Explicit On
Imports ELSALIN.ELSALIN_globals
Imports SEUTILS.CUtils
Imports CSeCommons.Tracing
Imports CSeCommons
Imports CSeCommons.CTMTC
Imports CSeCommons.CDevice

Partial Public Class CDeviceJUST868 : Inherits CDevice868

    ''' <summary>
    ''' Returns False when validation fails, the serial number cannot be read, the reading type is
    ''' not handled, or any exception is thrown (logged through g_CTraceLog). Otherwise stTm holds
    ''' the header fields and ListOfMeasures. With the unhandled-type and exception paths, stTm may
    ''' already be partly filled when False comes back.
    ''' </summary>
    Public Shared Function ConvertTM57_ByteArrayToStructure(ByVal ProdDesc As t_PRODUCT_DESCRIPTOR, ByVal rxTMPacket() As Byte, ByRef stTm As CDeviceJUST868.t_TM_57_PERIODICS) As Boolean
        Try
            Dim tm64TMData() As Byte = Nothing
            ' tm64TMData receives the validated payload. Every later offset in this function
            ' indexes that buffer, except the timestamp, which is read from the raw packet.
            If (CTMTC.e_TMTC_ERRORCODES.SUCCESS <> TMTC_ValidateProcessTM(CTMTC.t_TMTC_TM_TypeSubType.TM_57_PRIODICS, rxTMPacket, tm64TMData)) Then
                Return False
            End If

            ' Every measure built below copies serialnumber, daDeviceDateTime and this download
            ' time (local Now), so these must be set before the Select.
            stTm.serialnumber = ""
            stTm.daDownloadDateTime = Now

            'For the conversion we use: MASTER_TIME | STP_CRC | TM_TYPE | TM_SUB_TYPE | payload. Payload converted starting from TM_SUB_TYPE
            Dim index As Integer
            Dim boIsCalendarValid As Boolean = False
            ' An unconvertible device timestamp does not abort the decode; it is recorded as
            ' Date.MinValue and the measures still get built.
            If Not ConvertTimeStampToDate(rxTMPacket(9), rxTMPacket(10), rxTMPacket(11), rxTMPacket(12), rxTMPacket(13), rxTMPacket(14), stTm.daDeviceDateTime) Then
                stTm.daDeviceDateTime = Date.MinValue
            End If

            index = 0
            ' The serial number starts at payload offset 0, with 7 passed to ConvertBytesToString
            ' as its length. A failure here returns False before any measure is built.
            If Not ConvertBytesToString(tm64TMData, index, 7, stTm.serialnumber) Then : Return False : End If

            'TM Subtype
            Dim TMtype As e_TC_5_7_Reading_Type = tm64TMData(8)
            ' Payload byte 8 selects the reading type and byte 9 is stored as Index. Only the
            ' DAILY branch uses byte 9 further.
            Dim dailyOffset As Integer = tm64TMData(9)

            stTm.Type = TMtype
            stTm.Index = dailyOffset

            stTm.ListOfMeasures = New Generic.List(Of t_JUST_READ_OUTPUT_ENTRY)
            Dim measure As t_JUST_READ_OUTPUT_ENTRY
            Dim measureIndex As Integer
            Select Case TMtype
                Case e_TC_5_7_Reading_Type.DAILY
                    ' Bytes 10 to 12 hold day, month and year minus 2000 for the first daily
                    ' value. A day/month pair that passes the range checks but is not a real date,
                    ' such as 31 in month 4, makes New DateTime throw, which ends as False.
                    Dim meas_day As Integer = tm64TMData(10)
                    Dim meas_mon As Integer = tm64TMData(11)
                    Dim meas_year As Integer = 2000 + tm64TMData(12)
                    Dim meas_CALENDAR As DateTime

                    If meas_day = 0 Or meas_day > DEE_DAYS_PER_MONTH Or meas_mon = 0 Or meas_mon > 12 Or meas_year = 255 Then
                        boIsCalendarValid = False
                    Else
                        boIsCalendarValid = True
                        meas_CALENDAR = New DateTime(meas_year, meas_mon, meas_day)
                    End If

                    Dim resolution As Integer = 1
                    ' The low bit of dailyOffset shortens the loop below by one entry. For
                    ' example, dailyOffset 5 gives offset 1, while dailyOffset 4 gives offset 0.
                    Dim offset As Integer = dailyOffset Mod 2

                    Dim measureCount As Integer = (dailyOffset - offset) / 2


                    If boIsCalendarValid Then
                        ' The loop runs from 0 to TM_MEAS_DAY_DAYS_PER_TM - offset - 1. That emits
                        ' TM_MEAS_DAY_DAYS_PER_TM entries for an even dailyOffset and one fewer
                        ' for an odd one. If the calendar check failed, the list stays empty and
                        ' the function still returns True.
                        index = TM_MEAS_DAY_DAYS_PER_TM - offset - 1
                        Dim measure_cnt_idx As Integer
                        For measure_cnt_idx = 0 To index
                            measure.SerialNumber = stTm.serialnumber
                            measure.deviceDate = stTm.daDeviceDateTime
                            measure.MasterDate = stTm.daDownloadDateTime

                            measure.daValue = meas_CALENDAR
                            ' Each value is two bytes in a table starting at offset 13. Entry k
                            ' reads bytes 14+2k and 13+2k, so k = 2 reads bytes 18 and 17.
                            measure.Measure = ConvertBytesToUint16(tm64TMData(2 * measure_cnt_idx + 1 + 13), tm64TMData(2 * measure_cnt_idx + 0 + 13))

                            measure.Origin = e_MEASURE_ORIGIN.DAILY_CALENDAR
                            stTm.ListOfMeasures.Add(measure)
                            ' Dates advance one day per entry from the header date. For example,
                            ' 2021-02-27 is followed by 2021-02-28 and then 2021-03-01.
                            meas_CALENDAR = meas_CALENDAR.AddDays(resolution)
                        Next
                    End If

                Case e_TC_5_7_Reading_Type.MONTLY   'TYPE_ENDPERIODS
                    Dim meas_day As Integer = tm64TMData(10)
                    Dim meas_mon As Integer = tm64TMData(11)
                    Dim meas_year As Integer = 2000 + tm64TMData(12)
                    Dim meas_EOM As DateTime

                    ' The same header checks as the daily case apply. An invalid header skips all
                    ' monthly entries but still returns True.
                    If meas_day = 0 Or meas_day > DEE_DAYS_PER_MONTH Or meas_mon = 0 Or meas_mon > 12 Or meas_year = 255 Then
                        boIsCalendarValid = False
                    Else
                        boIsCalendarValid = True
                        meas_EOM = New DateTime(meas_year, meas_mon, meas_day)
                    End If
                    'From Doc: The monthly calendar starts from month nn of year yyyy.
                    ' nn and yyyy can be retrieved from the first measure of the endperiod since the end period measure is taken
                    ' at changing of month.

                    If (boIsCalendarValid) Then
                        Dim yearMonthIndex As Integer = 3 ' y3: yyyy-mm-01; y2: yyyy-(mm-1)-01
                        Dim eop_day_idx As Integer = 13
                        Dim eop_mon_idx As Integer = 14

                        ' Bytes 13 and 14 give the end-of-period day and month, and the year comes
                        ' from the header. These bytes overlap slot 0 of the two-byte value table,
                        ' so the value reads below start at slot 1.
                        Dim i8EOP_day As Integer = tm64TMData(eop_day_idx)
                        Dim i8EOP_mon As Integer = tm64TMData(eop_mon_idx)
                        ' A day/month pair here that is not a real date in the header year throws,
                        ' and the outer Catch turns that into False.
                        Dim dtEOP As New DateTime(meas_EOM.Year, i8EOP_mon, i8EOP_day)

                        Dim meas_y3 As UInt16

                        measureIndex = 1
                        ' Slot 1 (bytes 16 and 15) is dated at dtEOP. Slot 2 (bytes 18 and 17) is
                        ' dated one year earlier with AddYears(-1).
                        meas_y3 = ConvertBytesToUint16(tm64TMData(2 * measureIndex + 1 + 13), tm64TMData(2 * measureIndex + 0 + 13))
                        measure.daValue = dtEOP
                        measure.Origin = e_MEASURE_ORIGIN.END_PERIOD_CALENDAR
                        measure.Measure = meas_y3
                        stTm.ListOfMeasures.Add(measure)

                        Dim meas_y2 As UInt16
                        measureIndex = 2
                        meas_y2 = ConvertBytesToUint16(tm64TMData(2 * measureIndex + 1 + 13), tm64TMData(2 * measureIndex + 0 + 13))
                        measure.daValue = dtEOP.AddYears(-1)
                        measure.Origin = e_MEASURE_ORIGIN.END_PERIOD_CALENDAR
                        measure.Measure = meas_y2
                        stTm.ListOfMeasures.Add(measure)

                        ' Slots 3 to 15 give 13 monthly values, reading up to bytes 44 and 43. The
                        ' first is dated at the header date, and each following one at the last
                        ' day of the month before. For example, 2021-03-15 becomes 2021-02-28,
                        ' then 2021-01-31.
                        For measureIndex = yearMonthIndex To 15 'MUST BE 15
                            measure.SerialNumber = stTm.serialnumber
                            measure.deviceDate = stTm.daDeviceDateTime
                            measure.MasterDate = stTm.daDownloadDateTime
                            measure.daValue = meas_EOM
                            measure.Origin = e_MEASURE_ORIGIN.MONTHLY_CALENDAR
                            measure.Measure = ConvertBytesToUint16(tm64TMData(2 * measureIndex + 1 + 13), tm64TMData(2 * measureIndex + 0 + 13))

                            stTm.ListOfMeasures.Add(measure)
                            ' Building day 1 of the current month and subtracting one day always
                            ' lands on the last day of the previous month. This works whatever the
                            ' current day is.
                            meas_EOM = New DateTime(meas_EOM.Year, meas_EOM.Month, 1).AddDays(-1.0)
                        Next
                    End If
                ' In the frequency types, payload bytes 10 to 28 form a status block ahead of the
                ' measure date. The value table starts at byte 29.
                Case e_TC_5_7_Reading_Type.FREQUENCY_1_PER_MONTH, e_TC_5_7_Reading_Type.FREQUENCY_2_PER_MONTH, e_TC_5_7_Reading_Type.FREQUENCY_4_PER_MONTH
                    stTm.u8ApplStatus = tm64TMData(10)
                    ' The battery byte b maps to 85 + 0.15*b, rounded to the nearest integer by
                    ' Convert.ToUInt16. For example, b = 100 gives 100 and b = 255 gives 123.25,
                    ' stored as 123.
                    stTm.VbattPerc = Convert.ToUInt16(85 + 0.15 * tm64TMData(11))
                    stTm.CurrentConsumption = ConvertBytesToUint16(tm64TMData(13), tm64TMData(12))
                    stTm.FailureCode = ConvertBytesToUint16(tm64TMData(15), tm64TMData(14))
                    ' The last-failure time bytes 16 to 21 are copied raw, with no offset added to
                    ' the year. Its error code follows at bytes 22 and 23.
                    stTm.stLastFailures.stTime.Year = tm64TMData(16)
                    stTm.stLastFailures.stTime.Month = tm64TMData(17)
                    stTm.stLastFailures.stTime.Day = tm64TMData(18)
                    stTm.stLastFailures.stTime.Hour = tm64TMData(19)
                    stTm.stLastFailures.stTime.Minute = tm64TMData(20)
                    stTm.stLastFailures.stTime.Second = tm64TMData(21)
                    stTm.stLastFailures.ErrorCode = ConvertBytesToUint16(tm64TMData(23), tm64TMData(22))
                    stTm.RequestConsumption = ConvertBytesToUint16(tm64TMData(25), tm64TMData(24))

                    ' Bytes 26 to 28 date the first value and pass the same range checks as the
                    ' other types. If they fail, no measures are added but True is still returned.
                    Dim meas_day As Integer = tm64TMData(26)
                    Dim meas_mon As Integer = tm64TMData(27)
                    Dim meas_year As Integer = 2000 + tm64TMData(28)
                    Dim meas_EOD As DateTime

                    If meas_day = 0 Or meas_day > DEE_DAYS_PER_MONTH Or meas_mon = 0 Or meas_mon > 12 Or meas_year = 255 Then
                        boIsCalendarValid = False
                    Else
                        boIsCalendarValid = True
                        meas_EOD = New DateTime(meas_year, meas_mon, meas_day)
                    End If

                    Dim valuesStartingIndex As Integer = 29
                    Dim myMeas As t_JUST_READ_OUTPUT_ENTRY
                    If boIsCalendarValid Then
                        If TMtype = e_TC_5_7_Reading_Type.FREQUENCY_1_PER_MONTH Then
                            ' FREQUENCY_1_PER_MONTH gives nine values, slots 0 to 8 (bytes 29 to
                            ' 46). The first is at the header date and each next one at day 1 of
                            ' the preceding month. For example, 2021-03-15 gives 2021-02-01, then
                            ' 2021-01-01.
                            For i As Integer = 0 To 8
                                myMeas.SerialNumber = stTm.serialnumber
                                myMeas.deviceDate = stTm.daDeviceDateTime
                                myMeas.MasterDate = stTm.daDownloadDateTime
                                myMeas.daValue = meas_EOD
                                myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                                myMeas.Origin = e_MEASURE_ORIGIN.DAILY_CALENDAR
                                stTm.ListOfMeasures.Add(myMeas)
                                ' Stepping to day 1, back one day, then to day 1 again moves
                                ' exactly one month back whatever the current day is.
                                meas_EOD = New DateTime(meas_EOD.Year, meas_EOD.Month, 1)
                                meas_EOD = meas_EOD.AddDays(-1)
                                meas_EOD = New DateTime(meas_EOD.Year, meas_EOD.Month, 1)
                            Next
                        ElseIf TMtype = e_TC_5_7_Reading_Type.FREQUENCY_2_PER_MONTH Then
                            ' FREQUENCY_2_PER_MONTH gives eight values in slots 0 to 7 (bytes 29
                            ' to 44). Dates alternate between day 1 and day 15 going backwards.
                            ' For example, a header of 2021-03-01 gives 03-01, 03-15, 02-01,
                            ' 02-15, 01-01, 01-15, 2020-12-01, 2020-12-15.
                            myMeas.SerialNumber = stTm.serialnumber
                            myMeas.deviceDate = stTm.daDeviceDateTime
                            myMeas.MasterDate = stTm.daDownloadDateTime
                            myMeas.Origin = e_MEASURE_ORIGIN.DAILY_CALENDAR
                            Dim i As Integer = 0
                            myMeas.daValue = meas_EOD
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 1
                            Dim meas_time1 As New DateTime(meas_EOD.Year, meas_EOD.Month, 15)
                            myMeas.daValue = meas_time1
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 2
                            ' Subtracting one day and snapping to day 1 moves to the previous
                            ' month only when the current date is already day 1. A header of
                            ' 2021-03-20 therefore makes slot 2 fall on 2021-03-01.
                            meas_EOD = meas_EOD.AddDays(-1)
                            meas_EOD = New DateTime(meas_EOD.Year, meas_EOD.Month, 1)
                            myMeas.daValue = meas_EOD
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 3
                            Dim meas_time3 As New DateTime(meas_EOD.Year, meas_EOD.Month, 15)
                            myMeas.daValue = meas_time3
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 4
                            meas_EOD = meas_EOD.AddDays(-1)
                            meas_EOD = New DateTime(meas_EOD.Year, meas_EOD.Month, 1)
                            myMeas.daValue = meas_EOD
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 5
                            Dim meas_time5 As New DateTime(meas_EOD.Year, meas_EOD.Month, 15)
                            myMeas.daValue = meas_time5
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 6
                            meas_EOD = meas_EOD.AddDays(-1)
                            meas_EOD = New DateTime(meas_EOD.Year, meas_EOD.Month, 1)
                            myMeas.daValue = meas_EOD
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 7
                            Dim meas_time7 As New DateTime(meas_EOD.Year, meas_EOD.Month, 15)
                            myMeas.daValue = meas_time7
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)
                        ElseIf TMtype = e_TC_5_7_Reading_Type.FREQUENCY_4_PER_MONTH Then
                            ' FREQUENCY_4_PER_MONTH gives eight values: the header date, then days
                            ' 8, 15 and 23 of that month, then day 1, 8, 15 and 23 of an earlier
                            ' month. For example, header 2021-03-01 gives 03-01, 03-08, 03-15,
                            ' 03-23, 02-01, 02-08, 02-15, 02-23.
                            myMeas.SerialNumber = stTm.serialnumber
                            myMeas.deviceDate = stTm.daDeviceDateTime
                            myMeas.MasterDate = stTm.daDownloadDateTime
                            myMeas.Origin = e_MEASURE_ORIGIN.DAILY_CALENDAR
                            Dim i As Integer = 0
                            myMeas.daValue = meas_EOD
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 1
                            Dim meas_time1 As New DateTime(meas_EOD.Year, meas_EOD.Month, 8)
                            myMeas.daValue = meas_time1
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 2
                            Dim meas_time2 As New DateTime(meas_EOD.Year, meas_EOD.Month, 15)
                            myMeas.daValue = meas_time2
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 3
                            Dim meas_time3 As New DateTime(meas_EOD.Year, meas_EOD.Month, 23)
                            myMeas.daValue = meas_time3
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            ' As in the two-per-month case, this step only leaves the header month
                            ' when the header day is 1. Otherwise slots 4 to 7 stay in the header
                            ' month.
                            meas_EOD = meas_EOD.AddDays(-1)
                            meas_EOD = New DateTime(meas_EOD.Year, meas_EOD.Month, 1)
                            i = 4
                            myMeas.daValue = meas_EOD
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 5
                            Dim meas_time5 As New DateTime(meas_EOD.Year, meas_EOD.Month, 8)
                            myMeas.daValue = meas_time5
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 6
                            Dim meas_time6 As New DateTime(meas_EOD.Year, meas_EOD.Month, 15)
                            myMeas.daValue = meas_time6
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                            i = 7
                            Dim meas_time7 As New DateTime(meas_EOD.Year, meas_EOD.Month, 23)
                            myMeas.daValue = meas_time7
                            myMeas.Measure = ConvertBytesToUint16(tm64TMData(2 * i + 1 + valuesStartingIndex), tm64TMData(2 * i + 0 + valuesStartingIndex))
                            stTm.ListOfMeasures.Add(myMeas)

                        End If


                    End If
                ' An unhandled reading type returns False, leaving serialnumber, Type, Index and
                ' an empty ListOfMeasures already set in stTm.
                Case Else
                    Return False
            End Select

            Return True
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Sends TC_58_DEBUG_INFO with no payload (u8TC8 stays Nothing), validates the reply into
    ''' au8Buffer and decodes it into t_TM58. ErrorCode carries the transport or validation result,
    ''' so a later decode failure returns False while ErrorCode reads SUCCESS. boDisableMessage
    ''' suppresses both message boxes, and RSSI is passed through to SendTCWaitTM.
    ''' </summary>
    Public Function TC_5_8_GetDebugStatus(ByRef t_TM58 As CDeviceJUST868.t_TM58, ByRef au8Buffer() As Byte, ByRef ErrorCode As CTMTC.e_TMTC_ERRORCODES, Optional ByVal boDisableMessage As Boolean = False, Optional ByRef RSSI As Integer = 0) As Boolean
        Dim myTMTC As New CTMTC
        Dim u8TC8() As Byte = Nothing
        Dim retTC() As Byte = Nothing
        Dim reqID As e_TC_TYPE
        Dim RequestName As String
        Dim TCType As e_TC_TYPE

        RequestName = "Lettura TM 58: Debug Status"
        TCType = e_TC_TYPE.TC_58_DEBUG_INFO
        reqID = e_TC_TYPE.TC_58_DEBUG_INFO
        Try
            ' A non-SUCCESS code from the send returns False before any validation, leaving
            ' au8Buffer and t_TM58 untouched.
            ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, TCType, u8TC8, retTC, RequestName, RSSI, True)
            If ErrorCode <> CTMTC.e_TMTC_ERRORCODES.SUCCESS Then
                If Not boDisableMessage Then MessageBox.Show(MLString.ml_string(1571, "TC aborted due to ") & ErrorCode.ToString, RequestName)
                Return False
            End If
            ErrorCode = TMTC_ValidateProcessTM(reqID, retTC, au8Buffer)
            If ErrorCode <> CTMTC.e_TMTC_ERRORCODES.SUCCESS Then
                Dim responseID As CTMTC.t_TMTC_TM_TypeSubType
                ' Byte 8 of the raw reply is shown as the received type. Reading it from a reply
                ' shorter than 9 bytes throws, and the Catch returns False.
                responseID = retTC(8)
                If Not boDisableMessage Then MessageBox.Show(MLString.ml_string(1785, "Received Bad Response, Expceted : ") & CTMTC.t_TMTC_TM_TypeSubType.TM_58_DEBUG_INFO.ToString & MLString.ml_string(1786, ", Received ") & responseID.ToString, MLString.ml_string(1474, "Error"))
                Return False
            End If
            ' ConvertByteArray2Tm58 receives the validated payload, not the raw reply, so its
            ' offsets are payload offsets.
            If ConvertByteArray2Tm58(m_ProdDescr, au8Buffer, t_TM58) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Decodes the debug-status payload field by field at fixed offsets 0 to 44. Any buffer shorter
    ''' than 45 bytes throws on the first missing index, which is logged and returns False, with
    ''' stTM58 partly filled.
    ''' </summary>
    Public Shared Function ConvertByteArray2Tm58(ByVal ProdDesc As t_PRODUCT_DESCRIPTOR, ByVal DataPacket() As Byte, ByRef stTM58 As CDeviceJUST868.t_TM58) As Boolean
        Try
            Dim myCUtils As New SEUTILS.CUtils
            'serial number
            Dim index As Integer = 0

            ' The serial number uses 7 as its length starting at offset 0. Offsets 8 to 14 then
            ' hold family, type, model, firmware major/minor/patch and application state.
            If Not ConvertBytesToString(DataPacket, index, 7, stTM58.SerialNumber) Then : Return False : End If

            '1 byte family
            stTM58.u8DeviceFamily = DataPacket(8)

            '1 byte device type
            stTM58.u8DeviceType = DataPacket(9)

            '1 byte device model
            stTM58.u8DeviceModel = DataPacket(10)

            '3 bytes fw version
            stTM58.u8FwMajor = DataPacket(11)
            stTM58.u8FwMinor = DataPacket(12)
            stTM58.u8FwPatch = DataPacket(13)

            '1 byte ApplState
            stTM58.u8ApplicationState = CType(DataPacket(14), e_OPERATIVE_MODES)

            '2 bytes CBIT
            Dim u16CBIT As UInt16
            ' CBIT occupies bytes 15 and 16, with byte 16 passed first as in every 16-bit read
            ' here.
            u16CBIT = ConvertBytesToUint16(DataPacket(16), DataPacket(15))
            stTM58.u16CBIT = u16CBIT

            '6 bytes firstUserFailure
            index = 17
            ' User-failure time bytes 17 to 22 are copied raw, and its error code is at bytes 23
            ' and 24. The index is then reset explicitly to 25 rather than relying on the
            ' increments.
            stTM58.stUserFailures.stTime.Year = DataPacket(index) : index += 1
            stTM58.stUserFailures.stTime.Month = DataPacket(index) : index += 1
            stTM58.stUserFailures.stTime.Day = DataPacket(index) : index += 1
            stTM58.stUserFailures.stTime.Hour = DataPacket(index) : index += 1
            stTM58.stUserFailures.stTime.Minute = DataPacket(index) : index += 1
            stTM58.stUserFailures.stTime.Second = DataPacket(index) : index += 1
            Dim ui16NcrFailureReset As UInt16
            ui16NcrFailureReset = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            stTM58.stUserFailures.ErrorCode = ui16NcrFailureReset
            index += 1
            index += 1 'errorCode

            '6 bytes firstDebugFailure
            index = 25
            ' The debug-failure record mirrors the user one, with time at bytes 25 to 30 and error
            ' code at 31 and 32.
            stTM58.stDebugFailures.stTime.Year = DataPacket(index) : index += 1
            stTM58.stDebugFailures.stTime.Month = DataPacket(index) : index += 1
            stTM58.stDebugFailures.stTime.Day = DataPacket(index) : index += 1
            stTM58.stDebugFailures.stTime.Hour = DataPacket(index) : index += 1
            stTM58.stDebugFailures.stTime.Minute = DataPacket(index) : index += 1
            stTM58.stDebugFailures.stTime.Second = DataPacket(index) : index += 1
            Dim ui16FailureReset As UInt16
            ui16FailureReset = ConvertBytesToUint16(DataPacket(index + 1), DataPacket(index))
            stTM58.stDebugFailures.ErrorCode = ui16FailureReset
            index += 1 'errorCode
            index += 1 'errorCode

            '2 bytes Failure mask
            Dim ui16FailureMask As UInt16
            ' Fixed offsets resume here: failure mask at 33 and 34, UI mask at 35 and 36, buttons
            ' at 37, Measure1 at 38 and 39, battery capacity at 40 and 41.
            ui16FailureMask = ConvertBytesToUint16(DataPacket(34), DataPacket(33))
            stTM58.u16FailureMask = ui16FailureMask

            'Failure mask UI
            ui16FailureMask = ConvertBytesToUint16(DataPacket(36), DataPacket(35))
            stTM58.u16FailureMaskUI = ui16FailureMask

            '1 byte Buttons
            stTM58.u8Buttons = DataPacket(37)

            'Meas1
            Dim ui16Meas1 As UInt16
            ui16Meas1 = ConvertBytesToUint16(DataPacket(39), DataPacket(38))
            stTM58.Measure1 = ui16Meas1

            'Battery capacity
            Dim ui16BatteryCapacity As UInt16
            ui16BatteryCapacity = ConvertBytesToUint16(DataPacket(41), DataPacket(40))
            stTM58.u16BatteryCapacity = ui16BatteryCapacity

            '2 byte POR + SP
            stTM58.u8PORreg = DataPacket(42)
            ' Byte 42 holds the POR register and byte 43 the stack pointer register.
            stTM58.u8StackPtrReg = DataPacket(43)

            ' Byte 44 means RSSI when the minor version is at least 9, or is 8 with patch at least
            ' 12; otherwise it is the reset count. The major version is only tested for >= 0. For
            ' example, 0.8.12 and 0.10.0 read RSSI, while 0.8.11 and 1.7.20 read the reset count.
            If (stTM58.u8FwMajor >= 0 And stTM58.u8FwMinor >= 8 And stTM58.u8FwPatch >= 12) OrElse (stTM58.u8FwMajor >= 0 And stTM58.u8FwMinor >= 9) Then
                ' RSSI is sent as a magnitude and stored negated, so byte 70 becomes -70.
                stTM58.RX_RSSI = -DataPacket(44)
            Else
                stTM58.u8NumberOfReset = DataPacket(44)
            End If
            Return True
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds the ICT test TC payload and always returns True. ReDim with an inclusive upper bound
    ''' gives TC_TYPE_1_15_ICT_TEST_BYTESIZE + 1 bytes, of which indexes 0 to 8 are filled.
    ''' </summary>
    Public Function ConvertTC_ICT_TEST_ByteArray(ByRef au8buffer() As Byte, ByVal stTC As CDeviceJUST868.t_ICT_TEST_TC) As Boolean

        ReDim au8buffer(TC_TYPE_1_15_ICT_TEST_BYTESIZE)

        Dim ui16First As UInt16

        ' The control word adds fields at bits 0 (RadioState), 4 (RTCC enable), 5 (MCUState), 7
        ' (RTCC IRQ) and 15 (execute). RadioState must fit in 0 to 15 and MCUState in 0 to 3 to
        ' avoid overlapping other bits. For example, RadioState 2, MCUState 1 and execute set give
        ' 2 + 32 + 32768 = 32802. A sum above 65535 throws OverflowException, which is not caught
        ' here.
        ui16First = 0
        ui16First += Convert.ToUInt16(Convert.ToUInt16(stTC.RadioState) * 2 ^ 0)
        ui16First += Convert.ToUInt16(Convert.ToUInt16(stTC.boRTCCEnable) * 2 ^ 4)
        ui16First += Convert.ToUInt16(Convert.ToUInt16(stTC.boRTCCE_IRQ_Enable) * 2 ^ 7)
        ui16First += Convert.ToUInt16(Convert.ToUInt16(stTC.MCUState) * 2 ^ 5)
        ui16First += Convert.ToUInt16(Convert.ToUInt16(stTC.boCmdExecute) * 2 ^ 15)

        ' The control word goes to bytes 0 and 1, byte 1 passed first. Single-byte fields fill
        ' bytes 2 to 5, NID fills 6 and 7, and the packet count fills 8.
        ConvertUint16ToBytes(ui16First, au8buffer(1), au8buffer(0))
        au8buffer(2) = Convert.ToByte(stTC.boGetAnalog)
        au8buffer(3) = Convert.ToByte(stTC.u8RadioNA)
        au8buffer(4) = Convert.ToByte(stTC.u8RadioCH)
        au8buffer(5) = Convert.ToByte(stTC.u8RadioPL)
        ConvertUint16ToBytes(stTC.u16RadioNID, au8buffer(7), au8buffer(6))
        au8buffer(8) = Convert.ToByte(stTC.u8RadioTXNumOfPacket)

        Return True

    End Function
    ''' <summary>
    ''' Reads the ICT test reply sequentially from offset 0. Command word 0-1, analog 2, Trad 3-4,
    ''' Tamb 5-6, Vbatt 7-8, IBIT 9-10, CBIT 11-12, GPIO 13, radio status 14-15, RSSI 16, LQI 17,
    ''' app status 18, RevID 19-20, so 21 bytes are needed.
    ''' </summary>
    Public Function ConvertByteArray2_TM_ICT_Test(ByRef stTM As CDeviceJUST868.t_ICT_TEST_TM, ByVal au8buffer() As Byte) As Boolean

        Dim myCUtils As New SEUTILS.CUtils
        Try
            Dim index As Integer
            stTM = New CDeviceJUST868.t_ICT_TEST_TM
            index = 0
            Dim u16 As UInt16 : u16 = ConvertBytesToUint16(au8buffer(index + 1), au8buffer(index)) : stTM.CmdExecuted = u16 : index += 1 : index += 1 'cmd executed
            stTM.GetAnalog = au8buffer(index) : index += 1 'GetAnalog
            u16 = ConvertBytesToUint16(au8buffer(index + 1), au8buffer(index)) : stTM.u16Trad = u16 : index += 1 : index += 1 'Tr_AD
            u16 = ConvertBytesToUint16(au8buffer(index + 1), au8buffer(index)) : stTM.u16Tamb = u16 : index += 1 : index += 1 'Tamb_AD
            u16 = ConvertBytesToUint16(au8buffer(index + 1), au8buffer(index)) : stTM.u16Vbatt = u16 : index += 1 : index += 1 'Vbatt_AD
            u16 = ConvertBytesToUint16(au8buffer(index + 1), au8buffer(index)) : stTM.u16IBIT = u16 : index += 1 : index += 1 'u16IBIT
            u16 = ConvertBytesToUint16(au8buffer(index + 1), au8buffer(index)) : stTM.u16CBIT = u16 : index += 1 : index += 1 'u16CBIT
            stTM.u8GPIO = au8buffer(index) : index += 1 'u8GPIO
            u16 = ConvertBytesToUint16(au8buffer(index + 1), au8buffer(index)) : stTM.u16RadioStatus = u16 : index += 1 : index += 1 'u16RadioStatus
            stTM.u8RadioRSSI = au8buffer(index) : index += 1 'u8RadioRSSI
            stTM.u8RadioLQI = au8buffer(index) : index += 1 'u8RadioLQI
            stTM.u8AppStatus = au8buffer(index) : index += 1 'AppStatus
            u16 = ConvertBytesToUint16(au8buffer(index + 1), au8buffer(index)) : stTM.u16RevID = u16 : index += 1 : index += 1 'u16RevID

            Return True
        Catch ex As Exception
            ' On any exception, such as a buffer shorter than 21 bytes, stTM is replaced with a
            ' fresh structure so no partial decode is returned with False.
            stTM = New CDeviceJUST868.t_ICT_TEST_TM
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Encodes stTC, sends TC_1_15_ICT_TEST and validates the reply, with retTC reused as the
    ''' payload buffer. It then reads the device time from raw reply bytes 9 to 14 and decodes the
    ''' payload into stTM.
    ''' </summary>
    Public Function TC_1_15_ICTTest(ByRef stTC As t_ICT_TEST_TC, ByRef TMTCretVal As CTMTC.e_TMTC_ERRORCODES, ByRef stTM As t_ICT_TEST_TM, ByRef daDeviceTime As Date) As Boolean
        Dim myTMTC As New CTMTC

        Dim u8TC() As Byte = Nothing
        Dim retTC() As Byte = Nothing
        Dim RequestName As String = "ICT Test"
        Dim retTM() As Byte = Nothing

        ' TMTCretVal starts at 99 so that an exception thrown before SendTCWaitTM returns leaves
        ' this value rather than whatever the caller passed in.
        TMTCretVal = 99

        Try
            ConvertTC_ICT_TEST_ByteArray(u8TC, stTC)

            ' RSSI is passed as the literal 0 here.
            TMTCretVal = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, CTMTC.t_TMTC_TXTC_TypeSubType.TC_1_15_ICT_TEST, u8TC, retTM, RequestName, 0, True)
            If TMTCretVal <> CSeCommons.CTMTC.e_TMTC_ERRORCODES.SUCCESS Then
                Return False
            End If

            Dim responseID As CTMTC.t_TMTC_TM_TypeSubType
            If TMTC_ValidateProcessTM(CTMTC.t_TMTC_TM_TypeSubType.TM_1_15_ICT_TEST, retTM, retTC) <> CTMTC.e_TMTC_ERRORCODES.SUCCESS Then
                responseID = retTM(8)
                MessageBox.Show("Received Bad Response, Expceted : " & CTMTC.t_TMTC_TM_TypeSubType.TM_58_DEBUG_INFO.ToString & ", Received " & responseID.ToString, "Error")
                Return False
            End If

            ' As in the TM 57 decoder, an unconvertible timestamp becomes Date.MinValue instead of
            ' failing the request.
            If Not ConvertTimeStampToDate(retTM(9), retTM(10), retTM(11), retTM(12), retTM(13), retTM(14), daDeviceTime) Then
                daDeviceTime = Date.MinValue
            End If

            If ConvertByteArray2_TM_ICT_Test(stTM, retTC) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Maps bits 0 to 15 of RadioStatus one-to-one onto the structure's flags, in declaration
    ''' order. Bits 16 to 31 are ignored.
    ''' </summary>
    Public Shared Function ConvertRadioStatusToStruct(ByVal RadioStatus As Integer) As CDeviceJUST868.t_RadioStatusBits

        Dim myBitArray As System.Collections.BitArray
        myBitArray = New BitArray(RadioStatus)
        ' A one-element Integer array puts the integer's least significant bit at index 0. For
        ' example, 0x8003 sets boRxIntGDIO2, InitFailure and boRadioVbattLowDetected.
        myBitArray = New BitArray(New Integer() {RadioStatus})


        Dim myRadioStatus As CDeviceJUST868.t_RadioStatusBits

        myRadioStatus.boRxIntGDIO2 = myBitArray.Item(0)
        myRadioStatus.InitFailure = myBitArray.Item(1)
        myRadioStatus.RfTxBuffFull = myBitArray.Item(2)
        myRadioStatus.RfRxBuffFull = myBitArray.Item(3)
        myRadioStatus.RFTxOn = myBitArray.Item(4)
        myRadioStatus.RFTxWaitTxOnAirTimeout = myBitArray.Item(5)
        myRadioStatus.RadioRXError = myBitArray.Item(6)
        myRadioStatus.GdioPinFailure = myBitArray.Item(7)
        myRadioStatus.RadioIDLEError = myBitArray.Item(8)
        myRadioStatus.SendAck = myBitArray.Item(9)
        myRadioStatus.RxCfgBuffFull = myBitArray.Item(10)
        myRadioStatus.TxCfgBuffFull = myBitArray.Item(11)
        myRadioStatus.RadioTXError = myBitArray.Item(12)
        myRadioStatus.CalibFailure = myBitArray.Item(13)
        myRadioStatus.boRadioInterfaceActivable = myBitArray.Item(14)
        myRadioStatus.boRadioVbattLowDetected = myBitArray.Item(15)

        Return myRadioStatus

    End Function
End Class
