' Downloads data from a JUST868 device, shifts the device's timestamps onto the host calendar, and
' saves a finished read as a binary file plus a text report. The download methods send TC_
' telecommands over the current interface and return True or False, with an error code. They
' report progress through ConsoleMessage, which writes to the trace log. RealignStructure must run
' on a read before its realigned lists are used: it builds the not-realigned measure lists from
' older-format data when present, then shifts every timestamp. SaveReadToFile then serializes the
' structure and calls WriteCSV to write the readable report.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports SEUTILS.CUtils
Imports US.GARTEVIO.US.MULTILANGUAGE.CLanguage
Imports CSeCommons.NumCvtFunc
Imports CSeCommons.newDTFFunc

Partial Public Class CDeviceJUST868
	Inherits CSeCommons.CDevice868

	'****** Console *******************************
	'NOME: ConsoleMessage
	Private Sub ConsoleMessage(ByVal message As String, ByVal boMsgBox As Boolean, Optional ByVal onlyConsole As Boolean = False, Optional ByRef lbl As System.Windows.Forms.Label = Nothing, Optional ByVal boIsTMTCPacket As Boolean = False, Optional ByVal au8Payload As Byte() = Nothing)
		' The label is updated before the trace-log check. If g_CTraceLog is Nothing the sub
		' returns right after, so neither console output nor a message box follows.
		If IsNothing(lbl) = False Then
			lbl.Visible = True
			lbl.Text = message
			lbl.Refresh()
		End If

		' Gestione del messaggio tramite il trace log
		If IsNothing(g_CTraceLog) = True Then Return

		Dim szPortInterface As String
		If IsNothing(m_CInterface) = True Then
			szPortInterface = ""
		Else
			' Tags the trace entry with the port name and the name of the current interface. When
			' no interface is set, the tag is an empty string.
			szPortInterface = m_CInterface.CommPortName & " " & m_CInterface.CurrentInterface.ToString
		End If
		g_CTraceLog.TraceLogMessage(GetCurrentDate, szPortInterface, message, System.Drawing.Color.Black, False, System.Drawing.Color.White, 0, boIsTMTCPacket, au8Payload)

		'Gestione del caso in cui è necessario scrivere output solo su console
		If onlyConsole = True Then
			' When onlyConsole is True the sub returns here, before the boMsgBox test. Every call
			' in this file passes True, so the boMsgBox value those callers pass has no effect.
			Console.WriteLine(message)
			Return
		End If

		If boMsgBox = True Then
			MessageBox.Show(message, m_ApplicationName)
			Console.WriteLine(message)
		End If

	End Sub

	'****** TEST *************************************************
	'NOME: executePolling
	Public Function ExecutePolling(ByRef DeviceTimestamp As DateTime) As Boolean

		MLString.ml_string(1436, " Polling Test")
		Dim boRes As Boolean
		Dim ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES = 0
		Dim strRes As String = ""
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		Dim timestamp As Date
		Dim DeviceDefaultProductDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR
		DeviceDefaultProductDescriptor = New CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR

		Dim objCDevice As CDeviceJUST868
		' The polling command runs through a fresh device object built from an empty descriptor,
		' which shares this object's interface.
		objCDevice = New CDeviceJUST868(DeviceDefaultProductDescriptor)
		ConsoleMessage(MLString.ml_string(1437, "Exectuting a Polling Test on Device... "), Not m_boHideInternalMessages, True, Nothing)
		objCDevice.SetCurrentInterface = m_CInterface

		' Sending Polling Test
		If objCDevice.TC_1_1_PollingTest(timestamp, ErrorCode, False) = False Then
			strRes = MLString.ml_string(1405, "Polling test Failed... due to ") & ErrorCode.ToString
			boRes = False
		Else
			strRes = MLString.ml_string(1438, "Polling test OK!")
			DeviceTimestamp = timestamp
			' Only the success case reaches the trace log here, using violet text on a bisque
			' background.
			g_CTraceLog.TraceLogMessage(GetCurrentDate, m_CInterface.CommPortName.ToString, strRes, System.Drawing.Color.Violet, True, System.Drawing.Color.Bisque, 0, False, Nothing)
			boRes = True
		End If

		Return boRes
	End Function

	Private Function GetCurrentDate() As DateTime
		Dim CurrentDate As DateTime
		Dim boIsEnabledDeviceChangeTime As Integer = 0
		' The local flag is fixed at 0, so the Else branch always runs and the result is
		' DateTime.Now.
		If boIsEnabledDeviceChangeTime Then
			Dim DeltaTimeSpan As TimeSpan
			Dim deltaDate As DateTime
			Dim dateSystem As DateTime = DateTime.Now
			DeltaTimeSpan = dateSystem.Subtract(deltaDate)
			CurrentDate = DateTime.MinValue.Add(DeltaTimeSpan)
		Else
			CurrentDate = DateTime.Now
		End If
		Return CurrentDate
	End Function

	Public Function ExecuteDownloadFailures(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
									  ByRef astFailureList() As CSeCommons.CDevice.t_FAILURE, _
									  ByVal boReadDebugLog As Boolean) As Boolean
		Try
			MLString.ml_string(1018, "Scarico Elenco Guasti")
			Dim ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES = 0
			Dim strRes As String = MLString.ml_string(1018, "Scarico Elenco Guasti")


			ConsoleMessage(MLString.ml_string(1018, "Scarico Elenco Guasti"), Not m_boHideInternalMessages, True, Nothing)
			' These two values are set on this object just before TC_5_6_DownloadFailuresList runs
			' on the same object: 4 per telecommand and 23 in total.
			SetNumberOfFailurePerTC = 4
			SetTotalNumberOfFailureEntry = 23
			' astFailureList is filled by reference. stDeviceDescriptor is not passed on; the
			' channel comes from the current interface.
			Dim boRes As Boolean = TC_5_6_DownloadFailuresList(m_CInterface.m_stChannel, astFailureList, boReadDebugLog, ErrorCode, False)

			If boRes = False Then
				ConsoleMessage(MLString.ml_string(1020, "Scarico Elenco Guasti... Fallito per causa: ") & ErrorCode.ToString, Not m_boHideInternalMessages, True, Nothing)
			Else
				ConsoleMessage(MLString.ml_string(1021, "Scarico Elenco Guasti... OK"), Not m_boHideInternalMessages, True, Nothing)
			End If

			Return boRes
		Catch ex As Exception
			' Any exception is traced and turned into a False result.
			g_CTraceLog.TraceException(ex, True)
			Return False
		End Try
	End Function

	Public Function JUST868_ExecuteDownloadMeasures(ByRef stProductDesct As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
									 ByRef PeriodMeasure As t_JUST868_PERIODIC_CONSUMPTION, _
							   ByRef DailyMeasure As t_DAILY_MEASURES) As Boolean
		Try

			MLString.ml_string(1011, "Scarico Consumi")
			Dim ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES = 0
			Dim strRes As String = ""
			Dim boRes As Boolean
			ConsoleMessage(MLString.ml_string(1012, "Scarico Consumi Mensili/Annuali"), Not m_boHideInternalMessages, True, Nothing)

			' A failed monthly/annual download is only reported. The method still goes on to the
			' daily download, and boRes is overwritten at that step.
			boRes = TC_5_2_DownloadYearMeasures(m_CInterface.m_stChannel, PeriodMeasure, ErrorCode, False)

			If boRes = False Then
				strRes = MLString.ml_string(1013, "Scarico Consumi Fallito per causa :  ") & ErrorCode.ToString
				ConsoleMessage(strRes, Not m_boHideInternalMessages, True, Nothing)
			Else
				strRes = MLString.ml_string(1014, "Scarico Consumi Mensili/Annuali... OK")
				ConsoleMessage(strRes, Not m_boHideInternalMessages, True, Nothing)
			End If

			ConsoleMessage(MLString.ml_string(1015, "Scarico Consumi Giornalieri"), Not m_boHideInternalMessages, True, Nothing)
			' The returned value reflects only this daily download. PeriodMeasure may still be
			' partly or fully filled even when the earlier step failed.
			boRes = TC_DownloadDailyMeasures(DailyMeasure, ErrorCode)
			If boRes = False Then
				ConsoleMessage(MLString.ml_string(1016, "Scarico consumi giornalieri fallito per causa: ") & ErrorCode.ToString, Not m_boHideInternalMessages, True, Nothing)
			Else
				ConsoleMessage(MLString.ml_string(1017, "Scarico Consumi Giornalieri... OK"), Not m_boHideInternalMessages, True, Nothing)
			End If

			Return boRes

		Catch ex As Exception
			g_CTraceLog.TraceException(ex, True)
			Return False
		End Try
	End Function

	Public Function ExecuteDownloadConsumption_FW_0_8(ByRef stProductDesct As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
									   ByVal NumOfPreviousMonths As Integer, _
									   ByVal boFromDailyTable As Boolean, ByVal boFromMonthlyTable As Boolean, _
									   ByRef ListOfDailyMeasures As List(Of t_JUST_READ_OUTPUT_ENTRY), _
									   ByRef ListOfMonthlyMeasure As List(Of t_JUST_READ_OUTPUT_ENTRY), _
									   ByRef ErrorCode As CSeCommons.CTMTC.e_TMTC_ERRORCODES) As Boolean
		Try

			Dim boRes As Boolean
			ErrorCode = 0
			Dim strRes As String = MLString.ml_string(1723, "Scarico Consumi Giornalieri, Mensili, Annuali")
			ConsoleMessage(strRes, Not m_boHideInternalMessages, True, Nothing)
			If boFromDailyTable = True Then
				' Zero months returns False before any request is sent. Each month costs two daily
				' requests: for example, 3 months gives counter 0 to 5, which is six TC_5_7 calls.
				If NumOfPreviousMonths = 0 Then Return False
				For counter As Integer = 0 To NumOfPreviousMonths * 2 - 1
					Dim DataFrameTM57 As t_TM_57_PERIODICS = New t_TM_57_PERIODICS

					boRes = TC_5_7_DownloadMeasures(e_TC_5_7_Reading_Type.DAILY, counter, DataFrameTM57, ErrorCode)
					If boRes = False Then
						ConsoleMessage(MLString.ml_string(1724, "Scarico Consumi Giornalieri Fallito per causa: ") & ErrorCode.ToString, Not m_boHideInternalMessages, True, Nothing)
						' A failed request stops everything. Entries already added from earlier
						' frames stay in ListOfDailyMeasures.
						Return False
					Else

						ConsoleMessage(MLString.ml_string(1017, "Scarico Consumi Giornalieri... OK"), Not m_boHideInternalMessages, True, Nothing)
						For i As Integer = 0 To DataFrameTM57.ListOfMeasures.Count - 1
							' Entries whose Measure is 65535 or more are left out. Below that
							' value, every entry of each frame is appended with no duplicate
							' check.
							If DataFrameTM57.ListOfMeasures.Item(i).Measure < 65535 Then
								ListOfDailyMeasures.Add(DataFrameTM57.ListOfMeasures.Item(i))
							End If
						Next
					End If

				Next
			End If

			If boFromMonthlyTable = True Then
				' Monthly data is read with four requests at these fixed indices, one request per
				' element.
				Dim MonthlyIndex() As Integer = {0, 13, 26, 39}

				For counter As Integer = 0 To MonthlyIndex.Length - 1
					Dim DataFrameTM57 As t_TM_57_PERIODICS = New t_TM_57_PERIODICS

					boRes = TC_5_7_DownloadMeasures(e_TC_5_7_Reading_Type.MONTLY, MonthlyIndex(counter), DataFrameTM57, ErrorCode)
					If boRes = False Then
						ConsoleMessage(MLString.ml_string(1596, "Scarico Consumi Mensili Fallito per causa: ") & ErrorCode.ToString, Not m_boHideInternalMessages, True, Nothing)
						Return False
					Else

						ConsoleMessage(MLString.ml_string(1597, "Scarico Consumi Mensili... OK"), Not m_boHideInternalMessages, True, Nothing)
						For i As Integer = 0 To DataFrameTM57.ListOfMeasures.Count - 1
							Dim Data As New DataTemp(DataFrameTM57, i)
							' DataTemp pairs the frame with index i. An entry is added only when
							' its CheckDate predicate matches no entry already in the list, so
							' overlapping frames do not add a second entry for the same match.
							If ListOfMonthlyMeasure.Where(AddressOf Data.CheckDate).ToList.Count = 0 Then
								If Data.DataTM_57.ListOfMeasures.Item(i).Measure < 65535 Then
									ListOfMonthlyMeasure.Add(Data.DataTM_57.ListOfMeasures.Item(i))
								End If
							End If
						Next
					End If
				Next
			End If
			' boRes holds the result of the last request. If both table flags are False, no
			' request runs and the default False is returned.
			Return boRes

		Catch ex As Exception
			g_CTraceLog.TraceException(ex, True)
			Return False
		End Try
	End Function

	Private Sub RealignStructure(ByRef stDeviceInfoRead As t_JUST868_INFO_READ)
		Try
			' Old-format data, where the Daily array is present, is first turned into the
			' not-realigned lists. The second step reads those lists, so this order matters.
			If stDeviceInfoRead.stMisure.DailyMeasure.Daily IsNot Nothing Then
				FillStructureOldFW(stDeviceInfoRead)
			End If
			RealignStructureNewFW(stDeviceInfoRead)
		Catch ex As Exception
			g_CTraceLog.TraceException(ex, False)
		End Try
	End Sub

	Private Sub FillStructureOldFW(ByRef stDeviceInfoRead As t_JUST868_INFO_READ)
		Try

			Dim realMOY As Integer
			' Reformatting runs on a separate device object built from the read's descriptor. It
			' uses the status download date and the ESE_G/ESE_M configuration values.
			Dim CurrentObjCDevice As New CDeviceJUST868(stDeviceInfoRead.stDeviceDescriptor)
			Dim ListOfDailyMeasure1 As List(Of t_JUST_READ_OUTPUT_ENTRY)

			Dim ReferenceTimestamp As DateTime = stDeviceInfoRead.daDeviceTimestamp
			Dim DownloadTimeStamp As DateTime = stDeviceInfoRead.daExecutionDate

			Dim SerialNumber As String = stDeviceInfoRead.stDeviceDescriptor.SerialNumber
			With stDeviceInfoRead.stMisure

				ListOfDailyMeasure1 = New List(Of t_JUST_READ_OUTPUT_ENTRY)
				If CurrentObjCDevice.ReformatDailyReading(.DailyMeasure, stDeviceInfoRead.stStatus.downloadDate, _
					stDeviceInfoRead.stConfiguration.stConfig.ESE_G, stDeviceInfoRead.stConfiguration.stConfig.ESE_M, ListOfDailyMeasure1, _
					realMOY, SerialNumber, ReferenceTimestamp, DownloadTimeStamp) = True Then

					' Each not-realigned list is replaced and sorted with SortListOfMeasures only
					' when its reformat call returns True. Otherwise the list already in the
					' structure is kept.
					.ListOfDailyMeasuresNotReAligned = ListOfDailyMeasure1
					.ListOfDailyMeasuresNotReAligned.Sort(New SortListOfMeasures)
				End If

				' The same variable is reused as a new list for the monthly/period entries.
				ListOfDailyMeasure1 = New List(Of t_JUST_READ_OUTPUT_ENTRY)
				If ReformatPeriodReading(.PeriodMeasure, ListOfDailyMeasure1, SerialNumber, ReferenceTimestamp, DownloadTimeStamp) = True Then
					.ListOfMontlyMeasuresNotReAligned = ListOfDailyMeasure1
					.ListOfMontlyMeasuresNotReAligned.Sort(New SortListOfMeasures)
				End If

				If ListOfDailyMeasure1 IsNot Nothing Then
					ListOfDailyMeasure1 = Nothing
				End If
			End With

		Catch ex As Exception
			g_CTraceLog.TraceException(ex, False)
		End Try
	End Sub

	Private Sub RealignStructureNewFW(ByRef stDeviceInfoRead As t_JUST868_INFO_READ)
		Try
			Dim FrameTime As System.DateTime
			Dim i As Integer
			Dim DeltaFailure As TimeSpan
			Dim realMom As New Date(stDeviceInfoRead.stStatus.downloadDate.Year, stDeviceInfoRead.stStatus.downloadDate.Month, stDeviceInfoRead.stStatus.downloadDate.Day)
			Dim TimeServer As New Date(stDeviceInfoRead.daDeviceTimestamp.Year, stDeviceInfoRead.daDeviceTimestamp.Month, stDeviceInfoRead.daDeviceTimestamp.Day)
			' Both dates are cut to midnight, so DeltaTime is a whole number of days. For example,
			' a download date 3 days after the device's date gives +3 days, whatever the hours
			' are.
			Dim DeltaTime As TimeSpan = realMom.Subtract(TimeServer)

			'Stato
			Dim sTime As SEUTILS.t_TIMESTAMP
			sTime = stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.stTime
			' The shifted time is stored only if the device timestamp converts. The error code is
			' copied either way.
			If SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(sTime, FrameTime) = True Then
				FrameTime = FrameTime.Add(DeltaTime)
				stDeviceInfoRead.stStatus.stLastFailuresReAligned.stTime = SEUTILS.CUtils.ConvertDateToTimestamp(FrameTime)
			End If
			stDeviceInfoRead.stStatus.stLastFailuresReAligned.ErrorCode = stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures.ErrorCode

			' Failure
			DeltaFailure = stDeviceInfoRead.stFailureNotReAligned.downloadDate.Subtract(stDeviceInfoRead.daDeviceTimestamp)
			Dim stListOfFailure() As CSeCommons.CDevice.t_FAILURE = Nothing
			With stDeviceInfoRead.stFailureNotReAligned
				If IsNothing(.stFailures) = False Then
					For i = 0 To .stFailures.Length - 1

						sTime = .stFailures(i).stTime

						' The output array grows by one element per failure. Timestamps that do
						' not convert are copied unchanged.
						ReDim Preserve stListOfFailure(i)

						If SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(sTime, FrameTime) = True Then
							FrameTime = FrameTime.Add(DeltaFailure)
							stListOfFailure(i).stTime = SEUTILS.CUtils.ConvertDateToTimestamp(FrameTime)
						Else
							stListOfFailure(i).stTime = sTime
						End If
						stListOfFailure(i).ErrorCode = .stFailures(i).ErrorCode
					Next
					' stFailure.stFailures is replaced only when the source array exists.
					' Otherwise it keeps its earlier content.
					stDeviceInfoRead.stFailure.stFailures = stListOfFailure
				End If
			End With

			'DEBUG FAILURE
			If m_boDownloadDebugFailure = True Then
				' When m_boDownloadDebugFailure is False, the debug list below is shifted by the
				' delta left over from the main failure list.
				DeltaFailure = stDeviceInfoRead.stDebugFailureNotReAligned.downloadDate.Subtract(stDeviceInfoRead.daDeviceTimestamp)
			End If
			' Cleared so the debug array is built from scratch rather than grown from the main
			' list's array.
			stListOfFailure = Nothing
			With stDeviceInfoRead.stDebugFailureNotReAligned
				If IsNothing(.stFailures) = False Then
					For i = 0 To .stFailures.Length - 1
						sTime = .stFailures(i).stTime

						ReDim Preserve stListOfFailure(i)

						If SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(sTime, FrameTime) = True Then
							FrameTime = FrameTime.Add(DeltaFailure)
							stListOfFailure(i).stTime = SEUTILS.CUtils.ConvertDateToTimestamp(FrameTime)
						Else
							stListOfFailure(i).stTime = sTime
						End If

						stListOfFailure(i).ErrorCode = .stFailures(i).ErrorCode
					Next
					stDeviceInfoRead.stDebugFailure.stFailures = stListOfFailure
				End If
			End With

			'Stato METERING
			sTime = stDeviceInfoRead.stMeteringStatus.stRegisters.stLastFailures.stTime
			If SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(sTime, FrameTime) = True Then
				' Metering status uses the whole-day DeltaTime, as the device status does.
				FrameTime = FrameTime.Add(DeltaTime)
				stDeviceInfoRead.stMeteringStatus.stLastFailuresReAligned.stTime = SEUTILS.CUtils.ConvertDateToTimestamp(FrameTime)
			End If
			stDeviceInfoRead.stMeteringStatus.stLastFailuresReAligned.ErrorCode = stDeviceInfoRead.stMeteringStatus.stRegisters.stLastFailures.ErrorCode

			Dim ListOfDailyMeasure As New List(Of t_JUST_READ_OUTPUT_ENTRY)
			Dim ListOfMonthlyMeasure As New List(Of t_JUST_READ_OUTPUT_ENTRY)
			Dim MeasureFrame As t_JUST_READ_OUTPUT_ENTRY

			' If a not-realigned list is Nothing, Count throws. The catch below traces it, and the
			' structure is left partly realigned.
			For i = 0 To stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned.Count - 1
				MeasureFrame = New t_JUST_READ_OUTPUT_ENTRY
				MeasureFrame = stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned.Item(i)
				MeasureFrame.daValue = MeasureFrame.daValue.Add(DeltaTime)
				ListOfDailyMeasure.Add(MeasureFrame)
			Next
			For i = 0 To stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Count - 1
				MeasureFrame = New t_JUST_READ_OUTPUT_ENTRY
				MeasureFrame = stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned.Item(i)
				MeasureFrame.daValue = MeasureFrame.daValue.Add(DeltaTime)
				' After the shift, monthly entries later than the current time are dropped. Daily
				' entries are kept whatever their date.
				If MeasureFrame.daValue <= Now Then
					ListOfMonthlyMeasure.Add(MeasureFrame)
				End If
			Next

			stDeviceInfoRead.stMisure.ListOfDailyMeasures = ListOfDailyMeasure
			stDeviceInfoRead.stMisure.ListOfMontlyMeasures = ListOfMonthlyMeasure

			' Failure info is attached twice. The realigned daily list is paired with the
			' realigned failures, and the raw list with the raw failures and last failure.
			AppendFailureInfoToMeasure(stDeviceInfoRead.stMisure.ListOfDailyMeasures, stDeviceInfoRead.stFailure.stFailures, stDeviceInfoRead.stStatus.stLastFailuresReAligned)
			AppendFailureInfoToMeasure(stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned, stDeviceInfoRead.stFailureNotReAligned.stFailures, stDeviceInfoRead.stStatus.stStatusJUST868.stLastFailures)

		Catch ex As Exception
			g_CTraceLog.TraceException(ex, False)
		End Try
	End Sub

	Public Function SaveReadToFile(ByVal stJUST868InfoRead As t_JUST868_INFO_READ, ByVal LogFolder As String) As Boolean
		Dim stFilePath As String = LogFolder

		Dim FileExtension As String

		Dim fileExtTxt As String
		Dim FileName As String
		Dim fileStream As FileStream
		Dim binFormatter As BinaryFormatter = New BinaryFormatter

		Try
			FileExtension = JUST868_READ_FILE_EXT

			'Scrive la struttura in un file
			If stJUST868InfoRead.boReadWasOk = False Then
				Console.WriteLine(MLString.ml_string(3424, "Impossibile salvare il file, perchè la lettura non è andata a buon fine"))
				Return False
			End If

			' For example, a serial of " 123 " saved at 14:05:09 gives
			' DEVICE_READ_<model>_SN123_yyMMdd140509 plus the extension. A .txt report with the
			' same base name goes beside it.
			FileName = "DEVICE_READ_"
			FileName &= GetModelNameFromDTF(stJUST868InfoRead.stDeviceDescriptor.DeviceFamily, _
											stJUST868InfoRead.stDeviceDescriptor.DeviceType, _
											stJUST868InfoRead.stDeviceDescriptor.DeviceModel, _
											CType(0, CSeCommons.CDevice.brand))
			FileName &= "_SN" & Trim(stJUST868InfoRead.stDeviceDescriptor.SerialNumber) & "_"

			' The name has one-second resolution, so two saves of the same device within a second
			' target the same file. The delete below then replaces it.
			FileName &= Format(Now, "yyMMddHHmmss")
			fileExtTxt = FileName & ".txt"
			FileName &= "." & FileExtension

			Console.WriteLine("Filename: " & FileName, False, Nothing)
			'cancella il file uguale

			FileName = System.IO.Path.Combine(stFilePath, FileName)
			fileExtTxt = System.IO.Path.Combine(stFilePath, fileExtTxt)


			' OpenOrCreate does not truncate. Deleting first stops a shorter new file from keeping
			' the tail of an older one.
			If File.Exists(FileName) = True Then File.Delete(FileName)

			fileStream = File.Open(FileName, FileMode.OpenOrCreate)
			' The whole structure, with its realigned and not-realigned parts, goes into one
			' binary stream. Every type inside it must be serializable.
			binFormatter.Serialize(fileStream, stJUST868InfoRead)
			fileStream.Close()

			' WriteCSV catches its own exceptions and shows them in a message box, so a failed
			' text report does not change the True result.
			WriteCSV(stJUST868InfoRead, fileExtTxt)

			If Trim(OptionalFilename) <> "" Then
				Dim CSV_FileInfo As System.IO.FileInfo
				CSV_FileInfo = New System.IO.FileInfo(OptionalFilename)
				' When OptionalFilename is set, a second binary copy is written at that path with
				' the read-file extension added. Any existing file there is replaced the same way.
				FileName = OptionalFilename & "." & JUST868_READ_FILE_EXT

				If File.Exists(FileName) = True Then File.Delete(FileName)

				fileStream = File.Open(FileName, FileMode.OpenOrCreate)
				binFormatter = New BinaryFormatter()

				binFormatter.Serialize(fileStream, stJUST868InfoRead)

				fileStream.Close()
			End If

			Return True

		Catch ex As Exception
			' On any exception the open stream is closed and False is returned; nothing is written
			' to the trace log here.
			If fileStream IsNot Nothing Then fileStream.Close()
			Return False
		End Try

	End Function

	Private Sub WriteCSV(ByVal stJUST868InfoRead As t_JUST868_INFO_READ, ByVal fileExtTxt As String)

		Dim extMessage As String
		Dim stCurrentStatus As String = ""
		Dim stLasFailure As String = ""
		Dim LastFailure As Date

		Try

			Dim sw As StreamWriter

			If File.Exists(fileExtTxt) = True Then File.Delete(fileExtTxt)

			' The report is built as one string: last read values, status, firmware code,
			' failures, debug failures and measures. Each section is closed by a line of 60
			' underscores.
			extMessage = LastReadValue(stJUST868InfoRead)
			extMessage &= vbCrLf & StrDup(60, "_") & vbCrLf

			Dim objCDevice As CDeviceJUST868
			objCDevice = New CDeviceJUST868(stJUST868InfoRead.stDeviceDescriptor)
			ConvertJUST868StatusToStringReport(stJUST868InfoRead.stStatus, stCurrentStatus, vbCrLf, False, m_Brand)

			' The last failure shown is the realigned one. If its timestamp does not convert, "
			' invalid date" is printed instead.
			If SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(stJUST868InfoRead.stStatus.stLastFailuresReAligned.stTime, LastFailure) = True Then
				stLasFailure = LastFailure.ToString
			Else
				stLasFailure = " invalid date"
			End If
			stCurrentStatus &= " Last Failure NR = " & stLasFailure & vbCrLf

			' Raw metering registers appear only in debug mode and when boPreset is True.
			' Temperatures are stored in hundredths, so 2150 prints as 21.5 °C. Buttons print as
			' two hex digits, so 10 becomes 0x0A.
			If g_MODE_DEBUG AndAlso stJUST868InfoRead.stMeteringStatus.boPreset = True Then
				stCurrentStatus &= "Stato IO = 0x" & stJUST868InfoRead.stMeteringStatus.stRegisters.u8Buttons.ToString("X2") & vbCrLf

				stCurrentStatus &= "Trad = " & (stJUST868InfoRead.stMeteringStatus.stRegisters.u16radiator_temp / 100).ToString & " °C" & vbCrLf
				stCurrentStatus &= "Tamb = " & (stJUST868InfoRead.stMeteringStatus.stRegisters.u16ambient_temp / 100).ToString & " °C" & vbCrLf
				stCurrentStatus &= "Battery Remaining = " & (stJUST868InfoRead.stMeteringStatus.stRegisters.u16BatteryCapacity).ToString & "  mAh" & vbCrLf
				stCurrentStatus &= "Consumption = " & (stJUST868InfoRead.stMeteringStatus.stRegisters.HeatCounsumtion).ToString & "  [UR]" & vbCrLf
			End If

			extMessage &= vbCrLf & "Status: " & vbCrLf & stCurrentStatus
			extMessage &= vbCrLf & "FW Code: " & stJUST868InfoRead.stDeviceDescriptor.FirmwareCode

			extMessage &= vbCrLf & StrDup(60, "_") & vbCrLf

			stCurrentStatus = ""
			' writeLogFailures gets both the realigned and the raw failure lists. The section and
			' its separator are left out when it produces no text.
			writeLogFailures(stJUST868InfoRead.stDeviceDescriptor, stJUST868InfoRead.stFailure, stJUST868InfoRead.stFailureNotReAligned, stCurrentStatus)
			If Len(stCurrentStatus) > 0 Then
				extMessage &= "Failures: " & stCurrentStatus
				extMessage &= vbCrLf & StrDup(60, "_") & vbCrLf
			End If

			stCurrentStatus = ""
			writeLogFailures(stJUST868InfoRead.stDeviceDescriptor, stJUST868InfoRead.stDebugFailure, stJUST868InfoRead.stDebugFailureNotReAligned, stCurrentStatus)
			If Len(stCurrentStatus) > 0 Then
				extMessage &= "Debug Failures: " & stCurrentStatus
				extMessage &= vbCrLf & StrDup(60, "_") & vbCrLf
			End If

			stCurrentStatus = ""
			' The measures section has no trailing separator and is omitted when empty.
			writeLogMeasure2(stJUST868InfoRead.stDeviceDescriptor, stJUST868InfoRead, stCurrentStatus)
			If Len(stCurrentStatus) > 0 Then extMessage &= "Measure: " & stCurrentStatus

			' The file is opened only after the whole text is built; any earlier file at this path
			' was deleted at the start.
			sw = New StreamWriter(fileExtTxt)
			sw.WriteLine(extMessage)

			sw.Close()
		Catch ex As Exception
			MessageBox.Show(ex.Message)
		End Try

	End Sub

End Class
