' Decodes the reply to the production-test command, builds and sends that command, and turns
' device memory into dated measurement entries. The entries come from daily and periodic
' consumption tables and can be tagged with failure codes. TC_1_14_ProductionTest converts the
' command to bytes, sends it, validates the reply and hands its payload to
' ConvertByteArray2ProductTestTM. AppendFailureInfoToMeasure first gets a sorted failure list from
' ReorderFailureList, then works over a list of the same entry type that ReformatDailyReading and
' ReformatPeriodReading fill. A private packer writes the configuration table into a fixed
' 134-byte image, together with its start address.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Diagnostics
Imports CSeCommons
Imports CSeCommons.CDevice
Imports CSeCommons.CDevice.e_DEVICES
Imports CSeCommons.Measures

Imports CSeCommons.CFunctions
Imports System.Collections.Generic


Imports SEUTILS

Partial Public Class CDeviceJUST868
    Inherits CDevice868


    ''' <summary>
    ''' Reads the payload as a fixed sequence of fields and moves a running offset past each one.
    ''' Returns False, with a freshly reset response, when the buffer is too short or Nothing.
    ''' </summary>
    Public Function ConvertByteArray2ProductTestTM(ByRef stProductTestResponse As t_PRODUCTION_TEST_TM, ByVal au8buffer As Byte()) As Boolean

        Dim myUtil As New CUtils()
        Try
            stProductTestResponse = New t_PRODUCTION_TEST_TM()
            Dim u16Tempo As UInt16

            Dim u32Index As Integer = 0
            ' The layout is 18 bytes: IBIT at 0-1, CBIT at 2-3, factory-write status at 4, button
            ' at 5, Trad at 6-7, Tamb at 8-9, Vbatt at 10-11, radio status, RSSI and LQI at 12-14,
            ' global status at 15 and RevID at 16-17. Each 16-bit value passes the byte at the
            ' higher offset first to ConvertBytesToUint16.
            u16Tempo = myUtil.ConvertBytesToUint16(au8buffer(u32Index + 1), au8buffer(u32Index))
            stProductTestResponse.u16IBITreg = u16Tempo
            u32Index += 1
            u32Index += 1


            u16Tempo = myUtil.ConvertBytesToUint16(au8buffer(u32Index + 1), au8buffer(u32Index))
            stProductTestResponse.u16CBITreg = u16Tempo
            u32Index += 1
            u32Index += 1

            stProductTestResponse.boWriteFactoryStatus = au8buffer(u32Index)
            u32Index += 1

            stProductTestResponse.u8Button = au8buffer(u32Index)
            u32Index += 1

            u16Tempo = myUtil.ConvertBytesToUint16(au8buffer(u32Index + 1), au8buffer(u32Index))
            stProductTestResponse.u16Trad = u16Tempo
            u32Index += 1
            u32Index += 1


            u16Tempo = myUtil.ConvertBytesToUint16(au8buffer(u32Index + 1), au8buffer(u32Index))
            stProductTestResponse.u16Tamb = u16Tempo
            u32Index += 1
            u32Index += 1
            u16Tempo = myUtil.ConvertBytesToUint16(au8buffer(u32Index + 1), au8buffer(u32Index))
            stProductTestResponse.u16Vbatt = u16Tempo
            u32Index += 1
            u32Index += 1
            stProductTestResponse.u8RadioStatus = au8buffer(u32Index)
            u32Index += 1
            stProductTestResponse.u8RadioRSSI = au8buffer(u32Index)
            u32Index += 1
            stProductTestResponse.u8RadioLQI = au8buffer(u32Index)
            u32Index += 1
            stProductTestResponse.u8AppGlobalStatus = au8buffer(u32Index)
            u32Index += 1
            u16Tempo = myUtil.ConvertBytesToUint16(au8buffer(u32Index + 1), au8buffer(u32Index))
            stProductTestResponse.u16RevID = u16Tempo
            u32Index += 1
            u32Index += 1
            Return True
        Catch ex As Exception
            ' Resetting here means that on failure the caller never sees fields half filled from a
            ' truncated buffer.
            stProductTestResponse = New t_PRODUCTION_TEST_TM()
            Return False
        End Try
    End Function


    ''' <summary>
    ''' The True result is the only complete success signal. TMTCretVal can be NO_ERROR while the
    ''' reply still fails validation or decoding.
    ''' </summary>
    Public Function TC_1_14_ProductionTest(ByRef stProductTest As t_PRODUCTION_TEST_TC, ByRef TMTCretVal As CTMTC.e_TMTC_ERRORCODES, ByRef stProductTestResponse As t_PRODUCTION_TEST_TM) As Boolean
        Dim myTMTC As New CTMTC()
        Dim TCBuffer As Byte() = Nothing
        Dim TMBuffer As Byte() = Nothing
        Dim txt As String = "JUST868 Product Test TC"
        Dim TMPayLoad As Byte() = Nothing
        ' This value stays NOT_INITIALIZED if the command cannot be converted, so callers can tell
        ' that nothing was sent.
        TMTCretVal = CTMTC.e_TMTC_ERRORCODES.NOT_INITIALIZED

        Try
            '1. Converte in Byte[]
            If Not ConvertProductionTestTC2ByteArray(TCBuffer, stProductTest) Then Return False

            '2. Invia comando
            TMTCretVal = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, CTMTC.TM_TYPE, TCBuffer, TMBuffer, txt, 0, True, 0, 0)

            If (TMTCretVal <> CTMTC.e_TMTC_ERRORCODES.NO_ERROR) Then
                Return False
            End If

            ' Validation checks the reply against the expected TM type and extracts the
            ' application payload into TMPayLoad. Only that payload is decoded below, not the raw
            ' buffer.
            Dim Success As CTMTC.e_TMTC_ERRORCODES = CTMTC.TMTC_ValidateProcessTM(CTMTC.TM_TYPE, TMBuffer, TMPayLoad, True)

            If (Success <> CTMTC.e_TMTC_ERRORCODES.NO_ERROR) Then
                ' The type byte is read straight from the raw reply, so the error message can show
                ' what actually arrived.
                Dim TmReceivedType As CTMTC.t_TMTC_TM_TypeSubType = CType(TMBuffer(TMTC_TM_OFFSET_TYPE), CTMTC.t_TMTC_TM_TypeSubType)
                MessageBox.Show("Received Bad Response, Expceted : " & CTMTC.t_TMTC_TM_TypeSubType.SEP_TM_APPLICATION_INTERNAL_TEST_SUBTYPE.ToString() & ", Received " & TmReceivedType.ToString(), "Error")
                Return False
            End If
            '4.-Decodifico risposta specifica
            If (ConvertByteArray2ProductTestTM(stProductTestResponse, TMPayLoad)) Then
                Return True
            End If

            Return False

        Catch ex As Exception
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Replaces stInputMeasures with a new list holding the same entries, each with FailureCode set
    ''' to the OR of the matching failure codes and daFailureDate set to the matching failure's
    ''' date. A measure outside every window, or an empty failure list, gives code 0 and
    ''' Date.MinValue.
    ''' </summary>
    Public Shared Function AppendFailureInfoToMeasure(ByRef stInputMeasures As List(Of t_JUST_READ_OUTPUT_ENTRY), ByVal stFailures As t_FAILURE(), ByVal stLastFailure As t_FAILURE) As Boolean
        Dim aux As t_JUST_READ_OUTPUT_ENTRY = New t_JUST_READ_OUTPUT_ENTRY
        Dim misuraJUSTfailure As t_DEVICE_FAILURE_ENTRY
        Dim misuraJUSTfailure2 As t_DEVICE_FAILURE_ENTRY
        Dim macList As New List(Of t_JUST_READ_OUTPUT_ENTRY)
        Dim j As Integer = 0
        Dim wDate As Date
        Dim ListOfFailures As New List(Of t_DEVICE_FAILURE_ENTRY)

        'Questa funzione incapsula tutte le situazioni precedenti e successive
        ' alla trasformazione dell'array di guasti primari
        ' in una collectionId di guasti evoluti. 

        If ((ReorderFailureList(stFailures, ListOfFailures)) <> True) Then
            Return False
        End If
        ' ReorderFailureList gives the newest first; the windows below run from each failure to the next one in time.
        ListOfFailures.Reverse()

        '4. Individuazione Stato chiavi
        For i As Integer = 0 To stInputMeasures.Count - 1
            ' Example, with failures on day 3 (code 1) and day 5 (code 4) in that list order, so
            ' the windows are day 3 to day 5 and day 5 to day 6. A measure on day 4 gets code 1.
            ' One at day 5 00:00 falls in both windows and gets 1 Or 4 = 5. One at day 5 10:00 is
            ' past the first window's midnight end, so it gets only 4.
            j = 0
            wDate = Date.MinValue
            For ind As Integer = 0 To ListOfFailures.Count - 1
                misuraJUSTfailure = ListOfFailures(ind)

                ' Each failure opens a window from its calendar day to the day of the next
                ' failure, both ends inclusive and compared at midnight. The last failure's window
                ' ends at midnight of the following day. This pairing relies on ListOfFailures
                ' being oldest first.
                If ind = ListOfFailures.Count - 1 Then
                    ' The copy keeps the failure's other fields; only the date is moved to the
                    ' next day at midnight.
                    misuraJUSTfailure2 = misuraJUSTfailure
                    misuraJUSTfailure2.daValue = New Date(misuraJUSTfailure.daValue.Year, misuraJUSTfailure.daValue.Month, misuraJUSTfailure.daValue.Day)
                    misuraJUSTfailure2.daValue = misuraJUSTfailure2.daValue.AddDays(1)
                Else
                    misuraJUSTfailure2 = ListOfFailures(ind + 1)
                End If

                'Attenzione qui'
                'Bug, se entra a fine giornata ieri, e a inizio giornata oggi, sbaglio
                If stInputMeasures(i).daValue >= New Date(misuraJUSTfailure.daValue.Year, misuraJUSTfailure.daValue.Month, misuraJUSTfailure.daValue.Day) And stInputMeasures(i).daValue <= New Date(misuraJUSTfailure2.daValue.Year, misuraJUSTfailure2.daValue.Month, misuraJUSTfailure2.daValue.Day) Then
                    ' Every failure on the same calendar day as the window's opening failure
                    ' contributes its code. This merges several failures logged on one day.
                    For inn As Integer = 0 To ListOfFailures.Count - 1
                        If ListOfFailures(inn).daValue.Day = misuraJUSTfailure.daValue.Day And ListOfFailures(inn).daValue.Month = misuraJUSTfailure.daValue.Month And ListOfFailures(inn).daValue.Year = misuraJUSTfailure.daValue.Year Then
                            j = j Or ListOfFailures(inn).FailureCode
                        End If
                    Next
                    ' When windows overlap, the date from the later window in list order wins,
                    ' while the codes keep accumulating.
                    wDate = misuraJUSTfailure.daValue
                End If
            Next
            aux = stInputMeasures(i)
            aux.daFailureDate = wDate
            aux.FailureCode = j
            macList.Add(aux)
        Next
        ' The ByRef parameter now refers to the newly built list rather than the original.
        stInputMeasures = macList

        Return True
    End Function


    ''' <summary>
    ''' Walks back from the device date, or CurrentDate when daDDate is unset, to the last
    ''' occurrence of ChangeDay/ChangeMonth. From there it walks forward about a year, adding one
    ''' entry per filled daily slot. MeasureTotal ends as the last valid reading found.
    ''' </summary>
    Public Function ReformatDailyReading(ByVal stDailyMeasure As t_DAILY_MEASURES, ByVal CurrentDate As Date, ByVal ChangeDay As Integer, ByVal ChangeMonth As Integer, ByRef stCalendarMeasures As List(Of t_JUST_READ_OUTPUT_ENTRY), ByRef MeasureTotal As Integer, Optional ByVal stSN As String = "", Optional ByVal daDDate As Date = Nothing, Optional ByVal daMDate As Date = Nothing) As Boolean

        ReformatDailyReading = True

        Dim index As Integer
        Dim stData As Date
        Dim stMeasureOutput As t_JUST_READ_OUTPUT_ENTRY


        Try
            ' A Nothing list throws here, and the Catch turns that into False.
            stCalendarMeasures.Clear()
            ' The return happens before MeasureTotal is zeroed, so on this path the caller's
            ' MeasureTotal keeps its previous value.
            If IsNothing(stDailyMeasure.Daily) = True Then Return True
            ' An omitted Optional Date is Date.MinValue, and that is what this comparison detects.
            If daDDate = Nothing Then
                stData = CurrentDate
            Else
                stData = daDDate
            End If
            index = 0
            Do 'Vado indietro di 1 giorno fino a che non trovo il mio giorno zero
                ' The first step back always happens, so a start date that is itself the change
                ' day goes back a full year. When no date matches, for example an impossible day
                ' and month, the search stops after 366 steps back.
                stData = stData.AddDays(-1)
                If stData.Month = ChangeMonth And stData.Day = ChangeDay Then
                    Exit Do
                Else
                    index += 1
                    If index > 365 Then
                        Exit Do
                    End If
                End If
            Loop

            'All'uscita di qua avrò la stData che rappresenta il mio primo giorno che sfora 00.00.00 the first time.
            MeasureTotal = 0
            ' Example: starting 10 March with change date 1 January, stData is 1 January of the
            ' same year and filling starts there.
            Dim indexToArray As Integer
            Dim i As Integer
            i = 0
            Do 'Entro cosi e inizio a scorrere a riempire il mio vettore
                ' The table gives every month DEE_DAYS_PER_MONTH slots whatever its real length.
                ' For example, 15 March maps to 2 * DEE_DAYS_PER_MONTH + 14, and 29 February maps
                ' to DEE_DAYS_PER_MONTH + 28.
                indexToArray = ((stData.Month - 1) * DEE_DAYS_PER_MONTH + (stData.Day - 1))
                If indexToArray > stDailyMeasure.Daily.Length - 1 Then
                    Return True
                End If
                ' UInt16.MaxValue marks an empty slot; that day produces no entry.
                If stDailyMeasure.Daily(indexToArray) <> UInt16.MaxValue Then
                    MeasureTotal = stDailyMeasure.Daily(indexToArray)
                    stMeasureOutput.Measure = MeasureTotal
                    stMeasureOutput.daValue = stData
                    ' The origin, dates and serial are filled only when a serial is given, so
                    ' without one those fields keep their defaults.
                    If stSN <> "" Then
                        stMeasureOutput.Origin = e_MEASURE_ORIGIN.DAILY_CALENDAR
                        stMeasureOutput.deviceDate = daDDate
                        stMeasureOutput.MasterDate = daMDate
                        stMeasureOutput.SerialNumber = stSN
                    End If
                    stCalendarMeasures.Add(stMeasureOutput)
                End If
                ' Passing 2 February in a non-leap year counts an extra day. That shortens the
                ' walk from 366 days to 365.
                If (stData.Day = 2 And stData.Month = 2) AndAlso DateTime.IsLeapYear(stData.Year) = False Then
                    i += 1
                End If
                stData = stData.AddDays(1)
                i += 1
                If i > 365 Then
                    Exit Do
                End If
            Loop

        Catch Ex As Exception
            g_CTraceLog.TraceException(Ex, False)
            Return False
        End Try

    End Function

    
    ''' <summary>
    ''' Each period record yields monthly entries dated at month ends and, when valid, one
    ''' end-of-period total. Years are stored as an offset that the code adds to 2000. Entries dated
    ''' after Now are skipped.
    ''' </summary>
    Public Shared Function ReformatPeriodReading(ByVal stPeriodMeasure As t_JUST868_PERIODIC_CONSUMPTION, ByRef stCalendarMeasures As List(Of t_JUST_READ_OUTPUT_ENTRY), Optional ByVal stSN As String = "", Optional ByVal daDDate As Date = Nothing, Optional ByVal daMDate As Date = Nothing) As Boolean

        'Traduzione delle misure periodiche (accumulate e totalizzate) da PKG 

        Dim stMeasureOutput As t_JUST_READ_OUTPUT_ENTRY = New t_JUST_READ_OUTPUT_ENTRY
        Dim stLastMeasure As t_PERIODIC_CONSUMPTION_ENTRY
        Dim lDate As Date
        Dim measurePeriodicDay As Integer
        Dim measurePeriodicMonth As Integer
        Dim measurePeriodicYea As Integer
        Dim index As Integer
        Dim indexPer As Integer = 0

        Try
            ' A Nothing list is not cleared. The run still returns True if nothing is added, but
            ' the first Add on it throws and gives False.
            If IsNothing(stCalendarMeasures) <> True Then stCalendarMeasures.Clear()
            If IsNothing(stPeriodMeasure.stPeriods) Then Return True
            For Each stLastMeasure In stPeriodMeasure.stPeriods
                measurePeriodicDay = stLastMeasure.DataEsercizio.Day
                measurePeriodicMonth = stLastMeasure.DataEsercizio.Month
                measurePeriodicYea = stLastMeasure.DataEsercizio.Year

                ' Only the first record may have year 0, and it then borrows the second record's
                ' year if that year is neither 255 nor 0.
                If indexPer = 0 Then
                    If stPeriodMeasure.stPeriods.Count > 1 Then
                        If stPeriodMeasure.stPeriods(1).DataEsercizio.Year <> 255 AndAlso stPeriodMeasure.stPeriods(1).DataEsercizio.Year > 0 Then
                            If measurePeriodicYea = 0 Then
                                measurePeriodicYea = stPeriodMeasure.stPeriods(1).DataEsercizio.Year
                            End If
                        End If
                    End If
                End If

                ' The period date must pass CheckDate, and a 255 in the day, month or year
                ' excludes the whole record.
                If CFunctions.CheckDate(measurePeriodicDay.ToString, measurePeriodicMonth.ToString, measurePeriodicYea.ToString) AndAlso Not (measurePeriodicDay = 255 Or measurePeriodicMonth = 255 Or measurePeriodicYea = 255) Then
                    ' Months before the period month belong to the period's own year, and
                    ' Monthy(index - 1) holds month index. Example: period date 15 April, year 24,
                    ' gives 31 March 2024, 29 February 2024 and 31 January 2024.
                    For index = measurePeriodicMonth - 1 To 1 Step -1
                        If (stLastMeasure.Monthy(index - 1)) <> UInt16.MaxValue Then
                            ' The first day of the next month minus one day gives the real last
                            ' day of month index, including leap-year February.
                            lDate = New Date(measurePeriodicYea + 2000, index + 1, 1)
                            lDate = lDate.AddDays(-1)
                            If lDate > Now Then Continue For
                            stMeasureOutput.daValue = lDate
                            stMeasureOutput.Measure = stLastMeasure.Monthy(index - 1)
                            stMeasureOutput.Origin = e_MEASURE_ORIGIN.MONTHLY_CALENDAR
                            stMeasureOutput.deviceDate = daDDate
                            stMeasureOutput.MasterDate = daMDate
                            stMeasureOutput.SerialNumber = stSN
                            stCalendarMeasures.Add(stMeasureOutput)
                        End If
                    Next index
                    ' Months from December down to the period month belong to the year before. In
                    ' the 15 April example, these run from December 2023 down to 30 April 2023.
                    For index = 12 To measurePeriodicMonth Step -1
                        If (stLastMeasure.Monthy(index - 1)) <> UInt16.MaxValue Then
                            ' December gets its own case because index + 1 would be month 13. Its
                            ' day comes from DEE_DAYS_PER_MONTH instead of the calendar.
                            If index = 12 Then
                                lDate = New Date(measurePeriodicYea + 1999, 12, DEE_DAYS_PER_MONTH)
                            Else
                                lDate = New Date(measurePeriodicYea + 1999, index + 1, 1)
                                lDate = lDate.AddDays(-1)
                            End If
                            If lDate > Now Then Continue For
                            stMeasureOutput.daValue = lDate
                            stMeasureOutput.Measure = stLastMeasure.Monthy(index - 1)
                            stMeasureOutput.Origin = e_MEASURE_ORIGIN.MONTHLY_CALENDAR
                            stMeasureOutput.deviceDate = daDDate
                            stMeasureOutput.MasterDate = daMDate
                            stMeasureOutput.SerialNumber = stSN

                            stCalendarMeasures.Add(stMeasureOutput)
                        End If
                    Next index
                    ' The total is added only when it is not the empty marker and PeriodField is
                    ' non-zero. Its date is the period date itself.
                    If (stLastMeasure.TotalPeriod <> UInt16.MaxValue And stLastMeasure.PeriodField <> 0) Then
                        stMeasureOutput.daValue = New Date(measurePeriodicYea + 2000, measurePeriodicMonth, measurePeriodicDay)
                        If stMeasureOutput.daValue <= Now Then
                            stMeasureOutput.Measure = stLastMeasure.TotalPeriod
                            stMeasureOutput.Origin = e_MEASURE_ORIGIN.END_PERIOD_CALENDAR
                            stMeasureOutput.deviceDate = daDDate
                            stMeasureOutput.MasterDate = daMDate
                            stMeasureOutput.SerialNumber = stSN
                            stCalendarMeasures.Add(stMeasureOutput)
                        End If
                    End If
                End If
                indexPer += 1
            Next
            Return True

        Catch Ex As Exception
            g_CTraceLog.TraceException(Ex, False)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Empty failure slots, marked by UInt16.MaxValue, are dropped. A slot whose timestamp cannot
    ''' be converted is also dropped, with an assert in debug builds. The survivors are ordered by
    ''' SortListOfFailures.
    ''' </summary>
    Public Shared Function ReorderFailureList(ByVal stFailures As t_FAILURE(), ByRef sListaFailureIniziale As List(Of t_DEVICE_FAILURE_ENTRY)) As Boolean
        sListaFailureIniziale.Clear()
        ' Nothing input yields an empty list and counts as success.
        If IsNothing(stFailures) Then Return True

        Dim stJustFailureEntry As t_DEVICE_FAILURE_ENTRY
        Dim stamptoDate As Date

        For index As Integer = 0 To stFailures.Length - 1
            If stFailures(index).ErrorCode = UInt16.MaxValue Then Continue For

            If CUtils.ConvertTMTCTimeStampToDate2(stFailures(index).stTime, stamptoDate) = True Then
                stJustFailureEntry.daValue = stamptoDate
                stJustFailureEntry.FailureCode = stFailures(index).ErrorCode
                sListaFailureIniziale.Add(stJustFailureEntry)
            Else
                Debug.Assert(False)
            End If
        Next
        sListaFailureIniziale.Sort(New SortListOfFailures)

        Return True
    End Function

    ''' <summary>
    ''' IBIT is checked first, so a non-zero IBIT gives INIT_FAIL even when CBIT is also set. Only
    ''' when both are zero is CurrentStatus returned.
    ''' </summary>
    Public Shared Function DetermineCurrentDeviceState(ByVal CurrentStatus As e_OPERATIVE_MODES, ByVal IBIT As UInt16, ByVal CBIT As Uint16, ByVal LastFailure As UInt16) As e_OPERATIVE_MODES


        If IBIT > 0 Then
            Return e_OPERATIVE_MODES.INIT_FAIL
        End If

        If CBIT > 0 Then
            Return e_OPERATIVE_MODES.FAIL
        End If

        Return CurrentStatus
    End Function

    ''' <summary>
    ''' Builds a 134-byte image of the configuration table and sets u16OffsetAddr to its start
    ''' address. Every byte not written explicitly keeps UNSPECIFIED_ADDR_BYTEVALUE. The fields use
    ''' 84 + 2 * TC_TYPE_1_15_ICT_TEST_BYTESIZE bytes; if that exceeds 134, the write overruns and
    ''' the method returns False.
    ''' </summary>
    Private Function GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0002XX(ByVal stConfigTable As t_JUST868_CONFIG_INFO, ByRef au8Buffer As Byte(), ByRef u16OffsetAddr As UInt16) As Boolean

        'Devono essere comunque riempiti vettori e offset corretti, perchè sono info accessorie e non principali per il chiamante

        Try
            Dim u16StartAddr As UInt16 = GIUSTO_FW00001XX_CONFIGTABLE_STARTADDR
            Dim u16Len As UInt16 = &H86
            'Per configtable F01T01M00_SW0110Z00101_FW0002xx la lunghezza è:
            'l'addr del primo byte del comando è 40 e del nuovo comando è 64 vuol dire
            'che con la nuova configtable c'è stato un incremento di 24 byte.
            'si passa quindi da 110(dec) a 134(dec)=86(hex).

            Dim MyUtil As New CUtils
            Dim au8Buff As Byte() = Nothing
            Dim i As Integer = 0
            ' The offset is set before any packing, so the caller gets it even when packing later
            ' fails.
            u16OffsetAddr = u16StartAddr
            Dim size As Integer = u16Len
            ReDim Preserve au8Buffer(CInt(size) - 1)

            ' Pre-filling with the unspecified value covers the gaps: the Iack byte, the byte
            ' after tamper protection, and any unused mode or password bytes.
            For i = 0 To au8Buffer.Length - 1
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
            Next

            i = 0
            ' Each 16-bit field passes the byte at the higher offset first, matching the order
            ' ConvertByteArray2ProductTestTM reads.
            MyUtil.ConvertUint16ToBytes(stConfigTable.u16RTUidx, au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            '1. Seriale Tx
            MyUtil.ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, au8Buff, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            ' CopyByteBuffer's return value becomes the next write position after each string.
            i = CopyByteBuffer(au8Buffer, i, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8Buff, 0)
            '2. Seriale Rx
            MyUtil.ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, au8Buff, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            i = CopyByteBuffer(au8Buffer, i, TC_TYPE_1_15_ICT_TEST_BYTESIZE, au8Buff, 0)
            '3. NetworkAddress
            au8Buffer(i) = stConfigTable.RADIO1_NA
            i += 1
            '4. Channel
            au8Buffer(i) = stConfigTable.RADIO1_CH
            i += 1
            '5. Dest PanId
            MyUtil.ConvertUint16ToBytes(stConfigTable.RADIO1_DEST, au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            '6. My Panid
            MyUtil.ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            '7. Pwr,
            au8Buffer(i) = stConfigTable.RADIO1_PWR
            i += 1
            '8. Iack,
            au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
            i += 1
            '9. Ese_m
            au8Buffer(i) = stConfigTable.ESE_M
            i += 1
            '10. Ese g
            au8Buffer(i) = stConfigTable.ESE_G
            i += 1
            '11. Esercizio
            MyUtil.ConvertFloatToBytes(stConfigTable.EXP, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            ' Each float takes four bytes, with the highest offset passed first; the index moves
            ' by four after each one.
            i += 1
            i += 1
            i += 1
            i += 1
            '12. kq
            MyUtil.ConvertFloatToBytes(stConfigTable.Kq60, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            ' The fourth step for Kq60 comes after the comment line below, so this float still
            ' takes four bytes before Kc1 starts.
            i += 1
            i += 1
            i += 1
            '13....15 Kc1.....Kc3
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.Kc1, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.Kc2, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.X0, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            '16 ...23 F
            MyUtil.ConvertFloatToBytes(stConfigTable.F(0), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.F(1), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.F(2), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.F(3), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.F(4), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.F(5), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.F(6), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            MyUtil.ConvertFloatToBytes(stConfigTable.F(7), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 1
            i += 1
            i += 1
            i += 1
            '24 DataInstall
            MyUtil.ConvertOneStringToByteArray(stConfigTable.INST_DATE, au8Buff, True, 6)
            ' The install date takes six bytes and the installer code four, each copied from its
            ' converted string buffer.
            i = CopyByteBuffer(au8Buffer, i, 6, au8Buff, 0)
            '25 Codice Installatore
            MyUtil.ConvertOneStringToByteArray(stConfigTable.CODICE_INST, au8Buff, True, 4)
            i = CopyByteBuffer(au8Buffer, i, 4, au8Buff, 0)
            '26 Reg
            au8Buffer(i) = stConfigTable.RTU_REG
            i += 1
            '27 Slot
            au8Buffer(i) = stConfigTable.RTU_Slot
            i += 1

            '2b.......2c
            If stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.NOT_EVALUABLE Then
                ' The two mode bytes act as flags: a 1 in the first means single sensor, and a 1
                ' in the second means two sensors.
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
            ElseIf stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.SINGLE_SENSOR Then
                au8Buffer(i) = 1
                i += 1
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
            ElseIf stConfigTable.ePrincipleMode = e_METERING_PRINCIPLE.TWO_SENSOR Then
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
                au8Buffer(i) = 1
                i += 1
            Else
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
                ' An unrecognised mode still writes two unspecified bytes so the layout stays
                ' aligned, and it breaks into an attached debugger.
                If Debugger.IsAttached Then Debugger.Break()
            End If

            'lavoro quindi su 2d:
            'Attiva antimanomissione: 0,1: ATT- 2,3: DISATT 
            If stConfigTable.boActivateTamperProtection = True Then
                au8Buffer(i) = 1
            Else
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
            End If
            i += 1
            'lavoro quindi su 2e:
            au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
            i += 1

            ' Without the password flag, four unspecified bytes take the password's place, so the
            ' image length and field positions stay the same.
            If stConfigTable.boWriteBuildingPassword Then
                MyUtil.ConvertOneStringToByteArray(stConfigTable.au8BuildingPassword, au8Buff, True, 4)
                i = CopyByteBuffer(au8Buffer, i, 4, au8Buff, 0)
            Else
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
                au8Buffer(i) = UNSPECIFIED_ADDR_BYTEVALUE
                i += 1
            End If

            Return True
        Catch Ex As Exception
            ' Unlike the other methods here, this one calls TraceException with True.
            g_CTraceLog.TraceException(Ex, True)
            Return False
        End Try
    End Function


End Class
