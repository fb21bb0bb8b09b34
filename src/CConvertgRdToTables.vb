''' <summary>
''' Turns a JUST868 device read (CDeviceJUST868.t_JUST868_INFO_READ) into a System.Data.DataTable
''' for an interactive grid. ConvertLettureToTable2 is the entry point. It first calls
''' Create_WBF_Table to rebuild the columns, which are named by the string fields below. It then
''' calls AddNewReading once per daily measure. Every row repeats the device-wide configuration and
''' status values next to that day's reading, so each column name used when filling a row must match
''' one created in the schema.
''' </summary>
Public Class CConvertgRdToTables
    ''' <summary>
    ''' These strings are both the column names and the keys AddNewReading uses on each row.
    ''' Renaming one here changes both sides, but a name that is never added in Create_WBF_Table
    ''' makes the row assignment throw.
    ''' </summary>
    Dim COL_DENOMINAZIONE_ALLOGGIO As String = "DENOMINAZIONE"
    Dim COL_ICON_STATUS As String = " "
    Dim COL_CURRENT_READ_DATE As String = "DATA LETTURA ATTUALE"
    Dim COL_QUERIED_READ_DATE As String = "DATA LETTURA RICHIESTA"
    Dim COL_PAST_PERIOD_READ_DATE As String = "DATA PERIODO PASSATO"

    Dim COL_CURRENT_READ As String = "LETTURA ATTUALE"
    Dim COL_QUERIED_READ As String = "LETTURA RICHIESTA"
    Dim COL_PAST_PERIOD_READ As String = "PERIODO PASSATO"

    Dim COL_FAILURECODE As String = "GUASTO"
    Dim COL_FAILED_DATE As String = "DATA GUASTO"
    Dim COL_DEVICE_STATE As String = "STATO_PRIMA"

    Dim COL_NODEID As String = "ID"
    Dim COL_SERIAL_NUMBER As String = "SN"
    Dim COL_CODICE As String = "CODICE"
    Dim COL_LIV_BATTERIA As String = "LIVELLO BATTERIA"

    Dim COL_LOCALE As String = "LOCALE"
    Dim COL_SCALA As String = "SCALA"
    Dim COL_PIANO As String = "PIANO"
    Dim COL_DENOMINAZIONE As String = "DENOMINAZIONE"

    Dim COL_ID_CORPO_SCALDANTE As String = "ID_CORPO_SCALDANTE"
    Dim COL_HCA_MODEL As String = "MODEL"

    Dim COL_HCA_Kq As String = "Kq"
    Dim COL_HCA_Kc1 As String = "Kc1"
    Dim COL_HCA_Kc2 As String = "Kc2"
    Dim COL_HCA_Exp As String = "Exp"

    Dim COL_DEVICE_STATE_AFTER As String = "STATO"

    Dim COL_INSTALLER_CODE As String = "INSTALLER"
    Dim COL_INSTALL_DATE As String = "INSTAALLER_DATE"

    Dim COL_NOTE As String = "Note"

    ''' <summary>
    ''' Rebuilds the schema from nothing, so the same table can be passed again without Columns.Add
    ''' raising a duplicate-name error. Any exception is traced and reported as False, so the caller
    ''' stops before filling rows.
    ''' </summary>
    Private Function Create_WBF_Table(ByRef dt As System.Data.DataTable) As Boolean
        Try
            dt.Columns.Clear()
            dt.Rows.Clear()
            ' colonne Comuni
            Dim col As String
            col = COL_SCALA
            dt.Columns.Add(col, GetType(String))
            col = COL_PIANO
            ' Typed columns convert what is assigned to them. Integer, Single and Date columns
            ' accept a value of that type, a convertible string, or DBNull.Value for an empty
            ' cell.
            dt.Columns.Add(col, GetType(Integer))
            col = COL_CODICE
            dt.Columns.Add(col, GetType(String))
            col = COL_DENOMINAZIONE
            dt.Columns.Add(col, GetType(String))
            col = COL_SERIAL_NUMBER
            dt.Columns.Add(col, GetType(String))
            col = COL_LOCALE
            dt.Columns.Add(col, GetType(String))

            col = COL_CURRENT_READ_DATE
            dt.Columns.Add(col, GetType(Date))
            col = COL_CURRENT_READ
            dt.Columns.Add(col, GetType(Integer))
            col = COL_DEVICE_STATE_AFTER
            dt.Columns.Add(col, GetType(String))
            col = COL_DEVICE_STATE
            dt.Columns.Add(col, GetType(String))
            col = COL_QUERIED_READ_DATE
            dt.Columns.Add(col, GetType(Date))
            col = COL_QUERIED_READ
            dt.Columns.Add(col, GetType(Integer))

            col = COL_PAST_PERIOD_READ_DATE
            dt.Columns.Add(col, GetType(Date))
            col = COL_PAST_PERIOD_READ
            dt.Columns.Add(col, GetType(Integer))

            col = COL_FAILURECODE
            dt.Columns.Add(col, GetType(String))
            col = COL_FAILED_DATE
            dt.Columns.Add(col, GetType(Date))

            col = COL_LIV_BATTERIA
            dt.Columns.Add(col, GetType(String))

            ''TCK#75 per visualizzare in parte bassa Modello Radiatori in Layar
            col = COL_ID_CORPO_SCALDANTE
            dt.Columns.Add(col, GetType(Integer))

            col = COL_HCA_MODEL
            dt.Columns.Add(col, GetType(String))

            col = COL_HCA_Kq
            dt.Columns.Add(col, GetType(Single))
            col = COL_HCA_Exp
            dt.Columns.Add(col, GetType(Single))
            col = COL_HCA_Kc1
            dt.Columns.Add(col, GetType(Single))
            col = COL_HCA_Kc2
            dt.Columns.Add(col, GetType(Single))

            col = COL_INSTALLER_CODE
            dt.Columns.Add(col, GetType(String))
            col = COL_INSTALL_DATE
            dt.Columns.Add(col, GetType(Date))

            col = COL_NOTE
            dt.Columns.Add(col, GetType(String))

            col = COL_NODEID
            dt.Columns.Add(col, GetType(Integer))

            Return True
        Catch ex As Exception
            ELSALIN_globals.g_CTraceLog.TraceException(ex, True)
            Return False
        End Try
    End Function
    ''' <summary>Converte Buffer Misure Giornaliere 
    ''' per visualizzarne su grid interattivo</summary>
    Public Function ConvertLettureToTable2(stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ,
                                           ByRef dt As System.Data.DataTable) As Boolean


        '
        '  Impostiamo valori normali 
        If Create_WBF_Table(dt) = False Then
            ' Without a valid schema the row assignments would fail by column name, so the caller
            ' gets False and no rows are added.
            Return False
        End If
        '
        Dim lstMeasures As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY) =
                        stDeviceInfoRead.stMisure.ListOfDailyMeasures
        '
        If IsNothing(lstMeasures) = False Then
            ' Builds one row per daily measure. A list that is Nothing yields an empty table and
            ' still returns True. For example, 30 measures give 30 rows that differ only in the
            ' reading, its date and the failure fields.
            For idx As Integer = 0 To (lstMeasures.Count - 1)
                AddNewReading(dt, stDeviceInfoRead, lstMeasures.Item(idx))
            Next
        End If
        '
        Return True
    End Function

    ''' <summary>
    ''' Per-day values come from stConsumption and everything else from stDeviceInfoRead. NewRow
    ''' only creates a detached row with the table's schema, so dt is unchanged until the final
    ''' Rows.Add.
    ''' </summary>
    Private Function AddNewReading(ByRef dt As System.Data.DataTable,
                                   ByVal stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ,
                                   stConsumption As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY) As Boolean
        Dim info(0) As System.Data.DataRow
        info(0) = dt.NewRow
        ' Staircase, floor and the requested reading are not present in a device read, so they are
        ' set to null for the grid.
        info(0).Item(COL_SCALA) = DBNull.Value
        info(0).Item(COL_PIANO) = DBNull.Value
        info(0).Item(COL_LOCALE) = stDeviceInfoRead.stConfiguration.stConfig.RTU_IDENT
        info(0).Item(COL_CODICE) = stDeviceInfoRead.stConfiguration.stConfig.RTU_UTEN ' il codice riportato è l'ultimo 

        info(0).Item(COL_SERIAL_NUMBER) = stDeviceInfoRead.stDeviceDescriptor.SerialNumber
        info(0).Item(COL_QUERIED_READ) = DBNull.Value
        info(0).Item(COL_QUERIED_READ_DATE) = DBNull.Value
        info(0).Item(COL_CURRENT_READ) = stConsumption.Measure
        info(0).Item(COL_CURRENT_READ_DATE) = stConsumption.daValue

        ' A failure code of zero means no failure and leaves both failure cells empty. Any other
        ' code is shown with at least four hex digits, so 26 becomes "001A", together with its
        ' failure date.
        If stConsumption.FailureCode = 0 Then
            info(0).Item(COL_FAILURECODE) = DBNull.Value
            info(0).Item(COL_FAILED_DATE) = DBNull.Value
        Else
            info(0).Item(COL_FAILURECODE) = stConsumption.FailureCode.ToString("X4")
            info(0).Item(COL_FAILED_DATE) = stConsumption.daFailureDate
        End If


        ' &HFFFF marks an unset last-period consumption and becomes an empty cell. Any other value
        ' is stored as text, which the Integer column converts back, so 1234 stays 1234.
        If stDeviceInfoRead.stStatus.stStatusJUST868.u16LastPeriodConsumption <> &HFFFFUS Then
            info(0).Item(COL_PAST_PERIOD_READ) = stDeviceInfoRead.stStatus.stStatusJUST868.u16LastPeriodConsumption.ToString
        Else
            info(0).Item(COL_PAST_PERIOD_READ) = DBNull.Value
        End If

        ' The last-period date is rebuilt at midnight from the device's day, month and year bytes.
        ' If SEUTILS rejects the combination, the cell stays null instead of holding an invalid
        ' date.
        Dim timeStamp As New SEUTILS.t_TIMESTAMP
        timeStamp.Day = stDeviceInfoRead.stStatus.stStatusJUST868.u8LastPeriodDay
        timeStamp.Month = stDeviceInfoRead.stStatus.stStatusJUST868.u8LastPeriodMonth
        timeStamp.Year = stDeviceInfoRead.stStatus.stStatusJUST868.u8LastPeriodYear
        timeStamp.Hour = 0
        timeStamp.Minute = 0
        timeStamp.Second = 0
        Dim dateRead As Date

        If SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(timeStamp, dateRead) Then
            info(0).Item(COL_PAST_PERIOD_READ_DATE) = dateRead
        Else
            info(0).Item(COL_PAST_PERIOD_READ_DATE) = DBNull.Value
        End If

        info(0).Item(COL_DEVICE_STATE_AFTER) = stDeviceInfoRead.stStatus.stStatusJUST868.u8ApplicationState.ToString
        info(0).Item(COL_LIV_BATTERIA) = DBNull.Value

        '
        info(0).Item(COL_HCA_Exp) = stDeviceInfoRead.stConfiguration.stConfig.EXP
        info(0).Item(COL_HCA_Kq) = stDeviceInfoRead.stConfiguration.stConfig.Kq60
        info(0).Item(COL_HCA_Kc1) = stDeviceInfoRead.stConfiguration.stConfig.Kc1
        info(0).Item(COL_HCA_Kc2) = stDeviceInfoRead.stConfiguration.stConfig.Kc2


        ' The node ID is taken from the RADIO1_MY setting, and the heating body ID from the RTU
        ' index.
        info(0).Item(COL_NODEID) = stDeviceInfoRead.stConfiguration.stConfig.RADIO1_MY
        info(0).Item(COL_ID_CORPO_SCALDANTE) = stDeviceInfoRead.stConfiguration.stConfig.u16RTUidx

        '
        Try
            ' If reading or converting the installer code throws, the row gets a null installer
            ' instead of aborting the whole conversion.
            info(0).Item(COL_INSTALLER_CODE) = stDeviceInfoRead.stConfiguration.stConfig.CODICE_INST
        Catch ex As Exception
            info(0).Item(COL_INSTALLER_CODE) = DBNull.Value
        End Try

        Dim installDate As Date = SEUTILS.CUtils.ConvertInstallDateStringToDate(stDeviceInfoRead.stConfiguration.stConfig.INST_DATE)
        ' Date.MinValue is treated as "no install date", so the cell is left empty rather than
        ' showing the year 0001.
        If installDate = Date.MinValue Then
            info(0).Item(COL_INSTALL_DATE) = DBNull.Value
        Else
            info(0).Item(COL_INSTALL_DATE) = installDate
        End If
        '
        info(0).Item(COL_HCA_MODEL) = CSeCommons.CDevice.GetModelNameFromDTF(stDeviceInfoRead.stDeviceDescriptor.DeviceFamily,
                                                                         stDeviceInfoRead.stDeviceDescriptor.DeviceType,
                                                                        stDeviceInfoRead.stDeviceDescriptor.DeviceModel, CSeCommons.CDevice.brand.SE)

        '
        dt.Rows.Add(info(0))

    End Function

End Class
