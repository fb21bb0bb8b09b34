' Reads status and metering telemetry from a JUST868 device, resets it and erases its tables, and
' turns the decoded data into text or CSV reports. Each telecommand method sends a request through
' m_CInterface.SendTCWaitTM and treats an ErrorCode of zero as success. It then checks the reply
' against the expected telemetry type with TMTC_ValidateProcessTM, and only after that reads the
' payload. Shared converters read fixed byte offsets into the status and measure structures. The
' report builders then format those structures. The instance methods share m_CInterface and its
' m_stChannel, whose timeout the erase command changes for the call and assigns back afterwards,
' and m_ProdDescr, which goes to the metering decoder.
Imports System.Threading.Thread
Imports ELSALIN.ELSALIN_Globals
Imports CSeCommons.CDevice
Imports CSeCommons.CTMTC
Imports SEUTILS
Imports System.Math
Imports CSeCommons.CConfHSH
Imports ELSALIN.CFunctions
Imports CSeCommons.CInterfaces
Imports CSeCommons
Imports ELSALIN.CDeviceJUST

Partial Public Class CDeviceJUST868
    Inherits CDevice868

#Region "DEVICE PHYSICS MANAGEMENT"
#End Region

#Region "TELECOMMAND AND TELEMETRY INTERFACES"
    '----------------------------------------------------------------------------------------------------
    'JUST868 INTERFACES
    '----------------------------------------------------------------------------------------------------
    '-------------------------------------------------------
    'TELECOMMANDS - TELEMETRIES
    '-------------------------------------------------------
#Region "Telemetries"

    ''' <summary>
    ''' Requests the metering telemetry and fills stJUST868MeasureStatus, au8Buffer and
    ''' stTMheaderInfo through ByRef parameters. It returns True only when the send succeeds, the
    ''' reply validates as TM_5_0 and the payload decodes. DisableMessage suppresses the two error
    ''' dialogs but not the trace log. RSSI is handed on to SendTCWaitTM.
    ''' </summary>
    Public Function TC_5_0_GetMeteringStatus(ByRef stJUST868MeasureStatus As t_JUST868_TM50_MeasureStatus, _
                                             ByRef au8Buffer() As Byte, _
                                             ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES, _
                                             ByRef stTMheaderInfo As t_TM_HEADER_INFO, _
                                             Optional ByVal DisableMessage As Boolean = False, _
                                             Optional ByRef RSSI As Integer = 0) As Boolean

        Dim CTMTC As New CTMTC
        Dim Msg As String
        Dim boRet As Boolean
        Dim TelecomanData() As Byte = Nothing
        Dim aDataPacket() As Byte = Nothing
        ' The localized text is both the progress message given to SendTCWaitTM and the caption of
        ' the transport-failure dialog.
        Msg = MLString.ml_string(1481, "TC Lettura Sensori")
        Try
            'TC
            Dim stCMD_TC As t_TMTC_TC_TypeSubType = t_TMTC_TC_TypeSubType.TC_5_0_REQUEST_DATA_METER_825
            'TM
            Dim stCMD_TM As t_TMTC_TM_TypeSubType = t_TMTC_TM_TypeSubType.TM_5_0_DATA_METER_825

            ' No telecommand payload is sent (TelecomanData stays Nothing), and aDataPacket
            ' receives the whole raw reply packet.
            ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, _
                                                  stCMD_TC, TelecomanData, _
                                                  aDataPacket, _
                                                  Msg, _
                                                  RSSI, _
                                                  True, 0, 0)

            ' Zero is the only success code. Any other value skips validation and decoding and
            ' goes to the dialog in the Else branch.
            If CType(ErrorCode, UInteger) = 0 Then

                ' Validation compares the reply with TM_5_0 and copies its data part into
                ' au8Buffer. au8Buffer, not the raw packet, is what the decoder later reads.
                ErrorCode = TMTC_ValidateProcessTM(stCMD_TM, _
                                                   aDataPacket, _
                                                   au8Buffer, _
                                                   True)

                If CType(ErrorCode, UInteger) <> 0 Then
                    ' Byte 8 of the raw packet is read as the type/subtype that actually arrived,
                    ' so the dialog can show expected versus received. If the packet is shorter
                    ' than nine bytes, this throws and ends in the Catch.
                    Dim iCMD_TM As t_TMTC_TM_TypeSubType = aDataPacket(8)
                    If DisableMessage = False Then
                        MessageBox.Show(MLString.ml_string(1472, "Received Bad Response, Expceted : ") & stCMD_TM.ToString & _
                               MLString.ml_string(1473, ", Received ") & iCMD_TM.ToString, _
                               MLString.ml_string(1474, "Error"))
                    End If
                    Return False
                End If

                ' Header information comes from the full raw packet, while the measurement fields
                ' come from the validated payload.
                GetTelemetryInfo(aDataPacket, stTMheaderInfo)

                ' The decoder's Boolean is passed straight through. A payload that is too short
                ' makes it return False rather than throw here.
                If ConvertJUST686ByteArrayToGetMeasureStatus(m_ProdDescr, au8Buffer, stJUST868MeasureStatus) Then
                    Return True
                Else
                    Return False
                End If

            Else
                If DisableMessage = False Then
                    MessageBox.Show(String.Format("{0} {1}", MLString.ml_string(1766, "Comando TC/TM fallito a causa di"), ErrorCode.ToString), Msg)
                End If
                Return False
            End If
        Catch ex As Exception
            ' Any exception, including one raised inside the decoder or by the indexing above, is
            ' logged without a dialog and reported as False.
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Function for converting a t_JUST868_STATUS structure into a string report
    ''' </summary>
    ''' <param name="stStatusJUST868">The structure to start with</param>
    ''' <param name="strValue">The returned string</param>
    ''' <param name="strTerminatore"></param>
    ''' <param name="boNotRealign">if false  the failure is re-align considering the correction values</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertJUST868StatusToStringReport(ByVal stStatusJUST868 As t_JUST868_STATUS, _
                                                             ByRef strValue As String, _
                                                             Optional ByVal strTerminatore As String = vbCrLf, _
                                                             Optional ByVal boNotRealign As Boolean = False, _
                                                             Optional ByVal brand As CSeCommons.CDevice.brand = CSeCommons.CDevice.brand.SE) As Boolean

        ' UT formats the failure timestamps. The text accumulates in strBuffer so that the Catch
        ' can still return the part built before an error.
        Dim strBuffer As String = ""
        Dim UT As New SEUTILS.CUtils
        Dim DEV As New CSeCommons.CDevice

        Try
            ' The fields come from the nested stStatusJUST868 member. Only the re-aligned failure
            ' time is read from the outer structure.
            With stStatusJUST868.stStatusJUST868
                strBuffer = MLString.ml_string(1482, "Serial Number: ") & Trim(.SerialNumber) & strTerminatore
                ' The model name is looked up from the family, type and model bytes for the brand
                ' chosen by the caller, which defaults to SE.
                strBuffer &= MLString.ml_string(1587, " Model = ") & CSeCommons.CDevice.GetModelNameFromDTF(.u8DeviceFamily, .u8DeviceType, .u8DeviceModel, brand) & strTerminatore
                strBuffer &= MLString.ml_string(1588, " Firmware = ") & .u8FwMajor.ToString & "." & .u8FwMinor.ToString & "." & .u8FwPatch.ToString & strTerminatore
                ' IBIT, CBIT, the power-on-reset register and the stack pointer appear only when
                ' g_MODE_DEBUG is set. Normal reports therefore omit these four lines.
                If g_MODE_DEBUG Then
                    strBuffer &= " IBIT = 0x" & .u16IBIT.ToString("X4") & strTerminatore
                    strBuffer &= " CBIT = 0x" & .u16CBIT.ToString("X4") & strTerminatore
                    strBuffer &= MLString.ml_string(1586, " Power On Reset Register = ") & "0x" & .u8PORreg.ToString("X2") & strTerminatore
                    strBuffer &= MLString.ml_string(1572, " Stack Pointer Register = ") & "0x" & .u8StackPtrReg.ToString("X2") & strTerminatore
                End If
                strBuffer &= MLString.ml_string(1573, " Number Of Reset = ") & .u8NumberOfReset.ToString & strTerminatore
                Dim Failures As UShort = Convert.ToUInt16(.stLastFailures.ErrorCode)
                ' A zero error code leaves out the whole Last Failure line, including its
                ' timestamp. The CSV report, by contrast, always writes both.
                If Failures <> 0 Then
                    strBuffer &= MLString.ml_string(1574, " Last Failure =") & " 0x" & Failures.ToString("X4") & " ("
                    ' boNotRealign=True prints the time stored with the failure. The default
                    ' prints stLastFailuresReAligned instead, which the caller must already have
                    ' filled.
                    If boNotRealign = True Then
                        strBuffer &= UT.FormatDateTimeToString(.stLastFailures.stTime)
                    Else
                        strBuffer &= UT.FormatDateTimeToString(stStatusJUST868.stLastFailuresReAligned.stTime)
                    End If
                    strBuffer &= ")" & strTerminatore
                End If
                strBuffer &= MLString.ml_string(1576, " Current Consumption = ") & .u16CurrentConsumption.ToString & strTerminatore
                ' The year byte is an offset from 2000, so day 15, month 3, year 24 becomes
                ' 15/03/2024. An impossible date, such as an all-zero or all-0xFF period, leaves
                ' out both last-period lines.
                If CFunctions.CheckDate(.u8LastPeriodDay.ToString, .u8LastPeriodMonth.ToString, (.u8LastPeriodYear + 2000).ToString) Then
                    Dim dt As Date = New Date((.u8LastPeriodYear + 2000), .u8LastPeriodMonth, .u8LastPeriodDay)
                    strBuffer &= MLString.ml_string(1577, " Last Period Consumption = ") & .u16LastPeriodConsumption.ToString & strTerminatore
                    strBuffer &= " Last Period Date = " & dt.ToShortDateString & strTerminatore
                End If
                ' Any firmware with a minor number of 8 or more, whatever the major number, labels
                ' the battery value as a percentage. For example, 0.8.13 shows "Vbatt (%)" and
                ' 0.7.2 shows "Vbatt (mV)". The stored byte is printed unchanged in both cases.
                If (.u8FwMajor >= &H0 And .u8FwMinor >= &H8) Then
                    strBuffer &= " Vbatt (%) = " & .u8Vbatt.ToString & strTerminatore
                Else
                    strBuffer &= MLString.ml_string(1582, " Vbatt (mV) = ") & .u8Vbatt.ToString & strTerminatore
                End If
                strBuffer &= MLString.ml_string(1581, " Application State = ") & .u8ApplicationState.ToString & strTerminatore
                strBuffer &= MLString.ml_string(1583, " Number of Valid Wakeup = ") & .u16NumberOfWakeFromWOR.ToString & strTerminatore
                strBuffer &= MLString.ml_string(1584, " Number of Invalid Wakeup = ") & .u16NumberOfInvalidWakeUpfromWOR.ToString & strTerminatore

                If .u16WorRequiredMeasure <> 65535 Then  '(65535 is the default value)
                    strBuffer &= MLString.ml_string(1585, " Query Consumption = ") & .u16WorRequiredMeasure.ToString & strTerminatore
                End If

            End With
            ' strValue is set only here or in the Catch, so the caller always gets either the full
            ' report or the partial one.
            strValue = strBuffer
            Return True
        Catch ex As Exception
            ' On an exception, the text built so far is kept, and a terminator, " INCOMPLETE: "
            ' and the exception message are added. The method returns False.
            strValue = strBuffer & strTerminatore & " INCOMPLETE: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Convert the structure t_JUST868_TM51_Status to a CSV line as a string
    ''' </summary>
    ''' <param name="stJUST868Status">Structure to convert</param>
    ''' <param name="strValue">Returned string</param>
    ''' <param name="boHeaderLine">If true write the header</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertJUST868StatusToCSVLineReport(ByVal stJUST868Status As t_JUST868_TM51_Status, _
                                                               ByRef strValue As String, _
                                                               ByVal boHeaderLine As Boolean, _
                                                               Optional ByVal strTerminatore As String = vbCrLf) As Boolean

        ' strTerminatore separates the fields. Passing a comma or a tab gives a single CSV row,
        ' while the default vbCrLf puts each field on its own line.
        Dim strBuffer As String = ""
        Dim UT As New SEUTILS.CUtils
        Dim DEV As New CSeCommons.CDevice

        Try
            ' The header gives 19 column names in the same order as the value branch below. Adding
            ' or moving a field means changing both branches together.
            If boHeaderLine Then
                strBuffer = "SN" & strTerminatore
                strBuffer &= "Model" & strTerminatore
                strBuffer &= "Fw" & strTerminatore
                strBuffer &= "IBIT" & strTerminatore
                strBuffer &= "CBIT" & strTerminatore
                strBuffer &= "POR" & strTerminatore
                strBuffer &= "STKPTR" & strTerminatore
                strBuffer &= "ResetCntr" & strTerminatore
                strBuffer &= "Failure Date" & strTerminatore
                strBuffer &= "Failure Code" & strTerminatore
                strBuffer &= "Consumption" & strTerminatore
                strBuffer &= "Last Period" & strTerminatore
                strBuffer &= "Reset Day" & strTerminatore
                strBuffer &= "Reset Month" & strTerminatore
                strBuffer &= "Last Period Year" & strTerminatore
                strBuffer &= " Vbatt (mV)" & strTerminatore
                strBuffer &= "Device State" & strTerminatore
                strBuffer &= "Valid Wakeup" & strTerminatore
                strBuffer &= "Invalid Wakeup" & strTerminatore
            Else
                ' Unlike the text report, this row always shows IBIT, CBIT, POR and the stack
                ' pointer, and always uses the SE brand for the model name.
                strBuffer = Trim(stJUST868Status.SerialNumber) & strTerminatore
                strBuffer &= CSeCommons.CDevice.GetModelNameFromDTF(stJUST868Status.u8DeviceFamily, stJUST868Status.u8DeviceType, stJUST868Status.u8DeviceModel, CSeCommons.CDevice.brand.SE) & strTerminatore
                strBuffer &= stJUST868Status.u8FwMajor.ToString & "." & stJUST868Status.u8FwMinor.ToString & "." & stJUST868Status.u8FwPatch.ToString & strTerminatore
                strBuffer &= stJUST868Status.u16IBIT.ToString("X4") & strTerminatore
                strBuffer &= stJUST868Status.u16CBIT.ToString("X4") & strTerminatore
                strBuffer &= "0x" & stJUST868Status.u8PORreg.ToString("X2") & strTerminatore
                strBuffer &= "0x" & stJUST868Status.u8StackPtrReg.ToString("X2") & strTerminatore
                ' Fixed-width formats keep columns aligned. For example, 7 resets give "007", and
                ' a consumption of 42 gives "00042".
                strBuffer &= stJUST868Status.u8NumberOfReset.ToString("000") & strTerminatore
                Dim Failures As UShort = Convert.ToUInt16(stJUST868Status.stLastFailures.ErrorCode)
                ' The failure date and code are written even when the code is zero, so the columns
                ' stay in place. The date is the stored one, not the re-aligned one.
                strBuffer &= UT.FormatDateTimeToString(stJUST868Status.stLastFailures.stTime) & strTerminatore
                strBuffer &= Failures.ToString("X4") & strTerminatore
                strBuffer &= stJUST868Status.u16CurrentConsumption.ToString("00000") & strTerminatore
                strBuffer &= stJUST868Status.u16LastPeriodConsumption.ToString("00000") & strTerminatore
                strBuffer &= stJUST868Status.u8LastPeriodDay.ToString("00") & strTerminatore
                strBuffer &= stJUST868Status.u8LastPeriodMonth.ToString("00") & strTerminatore
                strBuffer &= stJUST868Status.u8LastPeriodYear.ToString("00") & strTerminatore
                ' The battery byte is zero-padded to four digits with no unit conversion,
                ' regardless of the " Vbatt (mV)" heading.
                strBuffer &= stJUST868Status.u8Vbatt.ToString("0000") & strTerminatore
                strBuffer &= stJUST868Status.u8ApplicationState.ToString & strTerminatore
                strBuffer &= stJUST868Status.u16NumberOfWakeFromWOR.ToString("000") & strTerminatore
                strBuffer &= stJUST868Status.u16NumberOfInvalidWakeUpfromWOR.ToString("000") & strTerminatore
            End If

            strValue = strBuffer
            Return True
        Catch ex As Exception
            ' Same partial-result convention as the text report: the text built so far plus an
            ' INCOMPLETE note, and False.
            strValue = strBuffer & strTerminatore & " INCOMPLETE: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converte un array di byte in Device Status
    ''' </summary>
    ''' <param name="ProdDesc"></param>
    ''' <param name="DataPacket"></param>
    ''' <param name="stJUST868Status"></param>
    ''' <returns></returns>
    ''' <remarks>Modifica il 28gen2013 per correzione definitiva vbatt in DevStatus</remarks>
    Public Shared Function ConvertJUST868ByteArrayToGetStatus(ByVal ProdDesc As t_PRODUCT_DESCRIPTOR, _
                                                      ByVal DataPacket() As Byte, _
                                                      ByRef stJUST868Status As t_JUST868_TM51_Status) As Boolean

        ' Decodes the status payload at fixed offsets. Serial at 0–7, then family 8, type 9, model
        ' 10, firmware 11–13, IBIT 14–15, POR 16, stack pointer 17, reset count 18, CBIT 19–20,
        ' failure time 21–26, failure code 27–28, consumptions 29–32, period day/month/year 33–35,
        ' raw battery 36, state 37, valid wakes 38–39, invalid wakes 40–41, and WOR measure 42–43.
        Try
            Dim Ut As New SEUTILS.CUtils
            Dim pos_in_buffer As Integer = 0
            Dim boRet As Boolean
            Dim strBuffer As String = ""

            Dim u16Buffer As UInt16
            Dim strFWver As String
            Dim strFWVals As String
            Dim u8CfgParVbatt As Byte

            'SERIAL NUMBER
            'Seriale
            boRet = SEUTILS.CUtils.ConvertBytesToString(DataPacket, 0, 7, strBuffer)
            If boRet = True Then
                stJUST868Status.SerialNumber = strBuffer
            Else
                Return False
            End If

            ' The serial text occupies the first eight bytes, so field parsing starts at offset 8
            ' whatever length the string conversion produced.
            pos_in_buffer = 8

            'FAMILY
            stJUST868Status.u8DeviceFamily = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            'TYPE
            stJUST868Status.u8DeviceType = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            'MODEL
            stJUST868Status.u8DeviceModel = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            'FW Ver
            stJUST868Status.u8FwMajor = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stJUST868Status.u8FwMinor = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stJUST868Status.u8FwPatch = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            ' The version string is built from the bytes as received. It is used later for the
            ' System.Version comparison and for the battery correction.
            strFWver = String.Format("{0}.{1}.{2}", stJUST868Status.u8FwMajor, stJUST868Status.u8FwMinor, stJUST868Status.u8FwPatch)
            'start patch 867mk1
            If stJUST868Status.u8FwMajor = 0 And stJUST868Status.u8FwMinor = 8 And stJUST868Status.u8FwPatch = 13 Then
                If stJUST868Status.u8DeviceModel = &HFE Then
                    stJUST868Status.u8DeviceModel = 3
                ElseIf stJUST868Status.u8DeviceModel = &HFD Then
                    stJUST868Status.u8DeviceModel = 4
                End If
            End If
            'end patch 867mk1
            strFWVals = String.Format("{0}_{1}_{2}", stJUST868Status.u8DeviceFamily, stJUST868Status.u8DeviceType, stJUST868Status.u8DeviceModel)

            'IBIT
            u16Buffer = CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), DataPacket(pos_in_buffer))
            stJUST868Status.u16IBIT = u16Buffer
            pos_in_buffer += 1
            pos_in_buffer += 1
            'POR
            stJUST868Status.u8PORreg = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            'Stack Ptr 
            stJUST868Status.u8StackPtrReg = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            'Reset Number
            stJUST868Status.u8NumberOfReset = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            'CBIT
            u16Buffer = CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), DataPacket(pos_in_buffer))
            stJUST868Status.u16CBIT = u16Buffer
            pos_in_buffer += 1
            pos_in_buffer += 1

            'Failure Date Time
            stJUST868Status.stLastFailures.stTime.Year = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stJUST868Status.stLastFailures.stTime.Month = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stJUST868Status.stLastFailures.stTime.Day = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stJUST868Status.stLastFailures.stTime.Hour = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stJUST868Status.stLastFailures.stTime.Minute = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stJUST868Status.stLastFailures.stTime.Second = DataPacket(pos_in_buffer)
            pos_in_buffer += 1


            'Failure ErrorCode
            u16Buffer = CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), DataPacket(pos_in_buffer))
            stJUST868Status.stLastFailures.ErrorCode = u16Buffer
            pos_in_buffer += 1
            pos_in_buffer += 1

            'Consumo Corrente
            stJUST868Status.u16CurrentConsumption = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), DataPacket(pos_in_buffer))
            pos_in_buffer += 1
            pos_in_buffer += 1

            'Consumo Ulitmo Periodo
            stJUST868Status.u16LastPeriodConsumption = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), DataPacket(pos_in_buffer))
            pos_in_buffer += 1
            pos_in_buffer += 1

            'Ultimo Periodo Giorno
            stJUST868Status.u8LastPeriodDay = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            'Ultimo Periodo Mese
            stJUST868Status.u8LastPeriodMonth = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            'Ultimo Periodo Anno
            stJUST868Status.u8LastPeriodYear = DataPacket(pos_in_buffer)
            pos_in_buffer += 1

            'Vbatt
            'Check FW versione specifica espressa dalla copia (u8FwMajor;u8FwMinor;u8FwPatch) con quella
            'passata nell'array di struct
            u8CfgParVbatt = DataPacket(pos_in_buffer)
            pos_in_buffer += 1

            'Stato Dispositivo
            stJUST868Status.u8ApplicationState = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            'Valid WakeUP from WOR
            stJUST868Status.u16NumberOfWakeFromWOR = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), DataPacket(pos_in_buffer))
            pos_in_buffer += 1
            pos_in_buffer += 1

            'InValid WakeUP from WOR
            If (New System.Version(strFWver) >= New System.Version("0.8.18")) OrElse (strFWVals = "1_1_7" Or strFWVals = "1_1_8") Then
                ' On the scaled path the stored count is ten times the received value. For
                ' example, a raw 12 is stored as 120.
                stJUST868Status.u16NumberOfInvalidWakeUpfromWOR = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), DataPacket(pos_in_buffer)) * 10
            Else
                stJUST868Status.u16NumberOfInvalidWakeUpfromWOR = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), DataPacket(pos_in_buffer))
            End If
            pos_in_buffer += 1
            pos_in_buffer += 1

            'use u8CfgParVbatt to correctly convert the value of the battery voltage
            stJUST868Status.u8Vbatt = CSeCommons.CDevice868.CorrectionDevice_u8Vbatt(strFWVals, strFWver, u8CfgParVbatt, stJUST868Status.u16NumberOfInvalidWakeUpfromWOR)


            ' This last field means the packet must be at least 44 bytes. A shorter packet throws
            ' on an index here or earlier, and the method returns False with the ByRef structure
            ' only partly filled.
            stJUST868Status.u16WorRequiredMeasure = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), DataPacket(pos_in_buffer))
            pos_in_buffer += 1
            pos_in_buffer += 1

            Return True
        Catch ex As Exception
            ' Index and conversion errors are logged without a dialog, so the callers see only the
            ' False result.
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Decodes the metering payload at fixed offsets. Serial at 0–7, CBIT 8–9, failure time 10–15,
    ''' failure code 16–17, measurement mode 18, ambient temperature 19–20, radiator temperature
    ''' 21–22, heat consumption 23–24, three floats at 25, 29 and 33, battery 37, buttons 38, fTA
    ''' 39–42, and battery capacity 43–44.
    ''' </summary>
    Public Shared Function ConvertJUST686ByteArrayToGetMeasureStatus(ByVal ProdDesc As t_PRODUCT_DESCRIPTOR, _
                                                                     ByVal DataPacket() As Byte, _
                                                                     ByRef stMetering As t_JUST868_TM50_MeasureStatus) As Boolean

        Dim i32Value As Integer
        Dim ut8Value As Byte

        Try
            Dim Ut As New SEUTILS.CUtils
            Dim f32Value As Single
            Dim pos_in_buffer As Integer = 0
            Dim boRet As Boolean
            Dim strBuffer As String = ""

            'SERIAL NUMBER
            'Seriale
            boRet = SEUTILS.CUtils.ConvertBytesToString(DataPacket, 0, 7, strBuffer)
            If boRet = True Then
                stMetering.SerialNumber = strBuffer
            Else
                Return False
            End If

            ' The 16-bit values pass through Integer i32Value before being stored. The byte
            ' pairing is the same as in the status decoder.
            pos_in_buffer = 8

            'CBIT
            i32Value = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), _
                                                           DataPacket(pos_in_buffer))
            stMetering.u16CBIT = i32Value
            pos_in_buffer += 1
            pos_in_buffer += 1


            'Failure Date Time
            stMetering.stLastFailures.stTime.Year = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stMetering.stLastFailures.stTime.Month = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stMetering.stLastFailures.stTime.Day = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stMetering.stLastFailures.stTime.Hour = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stMetering.stLastFailures.stTime.Minute = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            stMetering.stLastFailures.stTime.Second = DataPacket(pos_in_buffer)
            pos_in_buffer += 1

            'Failure ErrorCode
            i32Value = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), _
                                                           DataPacket(pos_in_buffer))
            stMetering.stLastFailures.ErrorCode = i32Value
            pos_in_buffer += 1
            pos_in_buffer += 1

            '1 - MeasurementMode (riunisce stato massima/minima, soglie attive/non attive)
            ut8Value = DataPacket(pos_in_buffer)
            stMetering.u8measurement_mode = ut8Value
            pos_in_buffer += 1

            '2 - Valore ambient_temp 
            i32Value = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), _
                                                           DataPacket(pos_in_buffer))
            stMetering.u16ambient_temp = i32Value
            pos_in_buffer += 1
            pos_in_buffer += 1

            '3 - radiator_temp
            i32Value = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), _
                                                           DataPacket(pos_in_buffer))
            stMetering.u16radiator_temp = i32Value
            pos_in_buffer += 1
            pos_in_buffer += 1

            '4 - u16HeatCounsumtion 
            i32Value = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), _
                                                           DataPacket(pos_in_buffer))
            stMetering.u16HeatCounsumtion = i32Value
            pos_in_buffer += 1
            pos_in_buffer += 1

            '5 - HeatCountingRate
            f32Value = SEUTILS.CUtils.ConvertBytesToFloat(DataPacket(pos_in_buffer + 3), _
                                                         DataPacket(pos_in_buffer + 2), _
                                                         DataPacket(pos_in_buffer + 1), _
                                                         DataPacket(pos_in_buffer), -1)
            stMetering.HeatCountingRate = f32Value
            pos_in_buffer += 1
            pos_in_buffer += 1
            pos_in_buffer += 1
            pos_in_buffer += 1

            '6 - CumulatedHeat
            f32Value = SEUTILS.CUtils.ConvertBytesToFloat(DataPacket(pos_in_buffer + 3), _
                                                           DataPacket(pos_in_buffer + 2), _
                                                           DataPacket(pos_in_buffer + 1), _
                                                           DataPacket(pos_in_buffer), -1)
            stMetering.HeatCounsumtion = f32Value
            pos_in_buffer += 1
            pos_in_buffer += 1
            pos_in_buffer += 1
            pos_in_buffer += 1

            '7- fTR(TELECOMANDO)
            f32Value = SEUTILS.CUtils.ConvertBytesToFloat(DataPacket(pos_in_buffer + 3), _
                                                           DataPacket(pos_in_buffer + 2), _
                                                           DataPacket(pos_in_buffer + 1), _
                                                           DataPacket(pos_in_buffer), -1)
            stMetering.fTR = f32Value
            pos_in_buffer += 1
            pos_in_buffer += 1
            pos_in_buffer += 1
            pos_in_buffer += 1

            '8 - u16Vbatt 
            stMetering.u16Vbatt = Convert.ToUInt16(Convert.ToUInt16(DataPacket(pos_in_buffer)) * TM_MEAS_DAY_DAYS_PER_TM)

            pos_in_buffer += 1

            '9 - u8Buttons 
            stMetering.u8Buttons = DataPacket(pos_in_buffer)
            pos_in_buffer += 1
            ' BitArray numbers bits from the least significant one. For example, u8Buttons = &H14
            ' (00010100) sets ButtonPressed (bit 2) and IsSummer (bit 4) and clears the other
            ' three flags. Bits 5–7 are not used.
            Dim B() As Byte = {stMetering.u8Buttons}
            Dim oBA As BitArray = New BitArray(B)
            stMetering.stButtAndIo.Cfg1_High = oBA.Item(0)
            stMetering.stButtAndIo.Cfg2_High = oBA.Item(1)
            stMetering.stButtAndIo.ButtonPressed = oBA.Item(2)
            stMetering.stButtAndIo.TamperOpen = oBA.Item(3)
            stMetering.stButtAndIo.IsSummer = oBA.Item(4)
            ' A 39-byte payload ends after the buttons and is accepted as valid. In that case,
            ' fTR, which was already decoded from offsets 33–36, is overwritten with -1, and fTA
            ' is set to -1 as well.
            If pos_in_buffer = DataPacket.Length Then
                stMetering.fTR = -1
                stMetering.fTA = -1
                Return True
            End If

            '10 - fTA 
            f32Value = SEUTILS.CUtils.ConvertBytesToFloat(DataPacket(pos_in_buffer + 3), _
                                                          DataPacket(pos_in_buffer + 2), _
                                                          DataPacket(pos_in_buffer + 1), _
                                                          DataPacket(pos_in_buffer), -1)
            stMetering.fTA = f32Value
            pos_in_buffer += 1
            pos_in_buffer += 1
            pos_in_buffer += 1
            pos_in_buffer += 1

            ' The battery capacity is optional. If the payload ends after fTA (43 bytes), the
            ' inner Catch swallows the index error, u16BatteryCapacity keeps its previous value,
            ' and the method still returns True.
            Try
                '11 - u16BatteryCapacity
                i32Value = SEUTILS.CUtils.ConvertBytesToUint16(DataPacket(pos_in_buffer + 1), _
                                                               DataPacket(pos_in_buffer))
                stMetering.u16BatteryCapacity = i32Value
                pos_in_buffer += 1
                pos_in_buffer += 1
            Catch ex As Exception
            End Try

            Return True
        Catch ex As Exception
            ' Errors before the buttons field, such as a packet shorter than 39 bytes, are logged
            ' and give False.
            g_CTraceLog.TraceException(ex, False)
            Return False
        End Try
    End Function


#End Region
    'CONVERSION FUNCTIONS

#Region "PRIVATE FUNCTIONS"

    ''' <summary>
    ''' Reports a failure when the error code is non-zero or any timestamp field holds a value from
    ''' 1 to 254. For example, all fields 0 or all fields 255 with code 0 give False. A Minute of 5
    ''' alone gives True.
    ''' </summary>
    Public Function ThereIsFailure(ByVal stFailures As t_FAILURE) As Boolean
        Dim FailureFlag As Boolean = False
        Dim TimeStampFlag As Boolean = False
        Dim RetValue As Boolean
        With stFailures
            ' All six fields are tested with the same range, 1 to 254. A single plausible field is
            ' enough to set the flag, even if the others are 0 or 255.
            If (.stTime.Year > 0 And .stTime.Year < 255) Or (.stTime.Month > 0 And .stTime.Month < 255) Or _
               (.stTime.Day > 0 And .stTime.Day < 255) Or (.stTime.Hour > 0 And .stTime.Hour < 255) Or _
               (.stTime.Minute > 0 And .stTime.Minute < 255) Or (.stTime.Second > 0 And .stTime.Second < 255) Then
                TimeStampFlag = True
            End If
            If .ErrorCode > 0 Then
                FailureFlag = True
            End If
        End With

        If FailureFlag = True Or TimeStampFlag = True Then
            RetValue = True
        Else
            RetValue = False
        End If

        Return RetValue

    End Function

#End Region

#Region "TELECOMMAND AND TELEMETRY SPECIALIZED"

    ''' <summary>
    ''' There is no Try block, so a Nothing table, a missing column, DBNull or a value outside
    ''' 0–65535 throws to the caller.
    ''' </summary>
    Function GetTaylorSerie(ByVal exp As Double, ByVal dtEXP As DataTable, ByRef taylor_ref As UInt16, ByRef taylor_f() As UInt16) As Boolean
        ' A new eight-element array is created before the search. When no row matches, the caller
        ' receives all zeros in taylor_f, while taylor_ref keeps its old value.
        taylor_f = New UInt16(7) {}

        Dim i As Integer
        For i = 0 To dtEXP.Rows.Count - 1
            ' Rows match on exact Double equality with the "exp" column. The first matching row
            ' wins, and later duplicates are ignored.
            If (exp = Convert.ToDouble(dtEXP.Rows(i).Item("exp"))) Then
                taylor_ref = Convert.ToUInt16(dtEXP.Rows(i).Item("U_X0"))
                taylor_f(0) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F0"))
                taylor_f(1) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F1"))
                taylor_f(2) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F2"))
                taylor_f(3) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F3"))
                taylor_f(4) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F4"))
                taylor_f(5) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F5"))
                taylor_f(6) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F6"))
                taylor_f(7) = Convert.ToUInt16(dtEXP.Rows(i).Item("U16_F7"))
                ' The function value is set only here. When no row matches, the function returns
                ' the Boolean default, False.
                GetTaylorSerie = True
                Exit For
            End If
        Next


    End Function

    ''' <summary>
    ''' Sends the reset telecommand and returns the device time from the TM_1_7 reply through
    ''' daDeviceTime. There is no exception handling, so transport or index errors throw to the
    ''' caller.
    ''' </summary>
    Public Function TC_1_6_ResetDevice(ByRef daDeviceTime As Date, _
                                       Optional ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES = 99, _
                                       Optional ByVal boShowException As Boolean = False) As Boolean

        Dim CurrentMessage As String = MLString.ml_string(1485, "TC Reset")

        Dim CTMTC As New CTMTC
        Dim CUtility As New SEUTILS.CUtils
        Dim TelecomanData() As Byte = Nothing
        Dim DataPacket() As Byte = Nothing
        Dim DescriptorPacket() As Byte = Nothing

        ' The reset sends no payload. DescriptorPacket receives the raw reply, and the timestamp
        ' is read from it directly.
        ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, _
                                              t_TMTC_TC_TypeSubType.TC_1_6_REQUEST_DEV_RESET, _
                                              TelecomanData, DescriptorPacket, CurrentMessage, 0, True, 0, 0)

        If CType(ErrorCode, UInteger) <> 0 Then
            Return False
        Else
            ' The reply must be a TM_1_7 reset notification. The payload copied into DataPacket is
            ' not used afterwards.
            ErrorCode = TMTC_ValidateProcessTM(t_TMTC_TM_TypeSubType.TM_1_7_NOTIFY_RESET, DescriptorPacket, DataPacket, True)

            If CType(ErrorCode, UInteger) <> 0 Then
                Return False
            Else
                ' Bytes 9–14 of the raw reply are the six timestamp bytes. boShowException
                ' controls only whether the date conversion reports its own error.
                If CUtils.ConvertTimeStampToDate(DescriptorPacket(9), _
                                          DescriptorPacket(10), _
                                          DescriptorPacket(11), _
                                          DescriptorPacket(12), _
                                          DescriptorPacket(13), _
                                          DescriptorPacket(14), _
                                          daDeviceTime, _
                                          boShowException) = False Then
                    ' An invalid timestamp clears daDeviceTime to Date's default value, and the
                    ' method still returns True. A successful reset is therefore not tied to a
                    ' readable device time.
                    daDeviceTime = Nothing
                End If
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Update line: Add the Modify failure mask
    '''  - If model > 4 then Failure mask is erasable from Display
    ''' </summary>
    ''' <param name="Memory"></param>
    ''' <param name="ErrorCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TC_1_9_EraseConfigTable(ByVal Memory As JUST_TABLES_TYPE, _
                                            Optional ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES = 99, _
                                            Optional ByVal u16FailureMask As UInt16 = &HFFFF) As Boolean

        ' Returns False without sending anything when the table type is not recognized, and shows
        ' a dialog in that case.
        Dim CurrentMessage As String = MLString.ml_string(1486, "TC Cancella Tabella Configurazione")

        Dim CTMTC As New CTMTC
        Dim CUtility As New SEUTILS.CUtils
        Dim TelecomanData() As Byte = Nothing
        Dim DataPacket() As Byte = Nothing
        Dim DescriptorPacket() As Byte = Nothing
        ' CH holds the channel state as it was before the timeout change below. Both result
        ' branches assign it back to m_stChannel after the send.
        Dim CH As New CSeCommons.CInterfaces.t_CHANNEL

        CH = m_CInterface.m_stChannel
        ' The basic payload is two bytes: &HA5, then a selector for the table, from 1 for CONFIG,
        ' 0, 5 for EVENTS and 6 for BATTERY.
        ReDim TelecomanData(1)
        TelecomanData(0) = &HA5

        If Memory = JUST_TABLES_TYPE.CONFIG Then
            TelecomanData(1) = &H1
            ' The CONFIG, 0 and EVENTS erases raise the channel timeout to 10000 ms for this
            ' exchange. The BATTERY and mask requests keep whatever timeout the channel already
            ' had.
            m_CInterface.m_stChannel.TimeoutMillisec = 10000
        ElseIf Memory = 0 Then
            TelecomanData(1) = &H0
            m_CInterface.m_stChannel.TimeoutMillisec = 10000
        ElseIf Memory = JUST_TABLES_TYPE.EVENTS Then
            TelecomanData(1) = &H5
            m_CInterface.m_stChannel.TimeoutMillisec = 10000
        ElseIf Memory = JUST_TABLES_TYPE.BATTERY Then
            TelecomanData(1) = &H6
        ElseIf Memory = JUST_TABLES_TYPE.FAILURE_MASK Or Memory = JUST_TABLES_TYPE.FAILURE_MASK_ON_DISPLAY Then
            ' For example, u16FailureMask = &H00F0 gives a complement of &HFF0F. With the default
            ' &HFFFF the complement is &H0000.
            Dim u16NegatedValue As UInt16 = Not u16FailureMask
            ReDim TelecomanData(7)
            TelecomanData(0) = &HA5
            TelecomanData(1) = Memory
            TelecomanData(2) = &HAA
            ' The bytes are written in the same pairing the decoders read: the first output goes
            ' to the higher index, the second to the lower index.
            CUtils.ConvertUint16ToBytes(u16FailureMask, TelecomanData(4), TelecomanData(3))
            CUtils.ConvertUint16ToBytes(u16NegatedValue, TelecomanData(6), TelecomanData(5))
            TelecomanData(7) = &H55

        Else
            ' This dialog is always shown for an unknown table type. It appears before any timeout
            ' change, so the channel is left as it was.
            MessageBox.Show(MLString.ml_string(1591, "Tipo di Memoria Non Valida"), CurrentMessage)
            Return False
        End If

        ' The erase is acknowledged with the same reply type as a reset, TM_1_7_NOTIFY_RESET,
        ' which is then checked below.
        ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, _
                                              t_TMTC_TC_TypeSubType.TC_1_9_REQUEST_ERASE_TABLE, _
                                              TelecomanData, DescriptorPacket, CurrentMessage, 0, True, 0, 0)

        If CType(ErrorCode, UInteger) <> 0 Then
            m_CInterface.m_stChannel = CH
            Return False
        Else
            ' CH was taken from m_stChannel before the timeout change and is assigned back once
            ' the send has returned, whatever its result.
            m_CInterface.m_stChannel = CH
            ' The reply is validated only after the channel has been assigned back, so a
            ' validation failure leaves the original channel in place too.
            ErrorCode = TMTC_ValidateProcessTM(t_TMTC_TM_TypeSubType.TM_1_7_NOTIFY_RESET, DescriptorPacket, DataPacket, True)

            If CType(ErrorCode, UInteger) <> 0 Then
                Return False
            Else
                Return True
            End If
        End If

    End Function
#End Region

#End Region

End Class
