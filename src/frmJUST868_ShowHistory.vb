' Displays the measurement history read from a device in a dialog. A header panel shows the model,
' firmware and serial number. A grid has one row per month/year and one column per day from 1 to
' 31. Up to three end-of-period readings appear in labels, and a button opens them in a separate
' table. The caller must assign DeviceInfoRead, and optionally SourceFilename, before the form
' loads, because the Load handler reads these fields. The constructor's boNotRealign flag picks
' the realigned or not-realigned lists for both the grid and the end-of-period dialog.
Imports SEUTILS
Imports CSeCommons
Imports CSeCommons.CDevice

Public Class frmJUST868_ShowHistory

    Private WithEvents m_CInterface As CInterfaces
    Private m_caller As Form
    ''' <summary>
    ''' When True, both ShowDailyMeasureVersion2 and ViewEOM_Button_Click read the NotReAligned
    ''' lists instead of the realigned ones.
    ''' </summary>
    Private m_boNotRealign As Boolean = False

    ''' <summary>
    ''' Holds the whole device read. Load uses it for the title, the header panel, the grid, and the
    ''' warning label, so it must be set before the form is shown.
    ''' </summary>
    Private m_stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ
    Private m_Filename As String = ""
    Private m_dt_RTU_Misure As New DataTable
    ''' <summary>
    ''' Passed ByRef to ShowDailyMeasureVersion2, which replaces it with a freshly built table that
    ''' the grid is bound to.
    ''' </summary>
    Private m_dt_RTUDailyMeasures As New DataTable
    Private m_dt_RTUYearlyMeasures As New DataTable
    ''' <summary>
    ''' Passed to GetModelNameFromDTF so the model name shown in the title and header matches the
    ''' brand.
    ''' </summary>
    Private m_Brand As CDevice.brand = brand.not_specified


    ''' <summary>
    ''' Only stores its arguments and reads no device data, which is why the device info is supplied
    ''' later through DeviceInfoRead.
    ''' </summary>
    Public Sub New(ByRef oCInterface As CInterfaces, ByRef caller As Form, Optional boNotRealign As Boolean = False, Optional ByVal brand As CDevice.brand = CDevice.brand.not_specified)
        InitializeComponent()
        Me.m_Brand = brand
        m_CInterface = oCInterface
        m_caller = caller
        m_boNotRealign = boNotRealign
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#Region "Public properties"

    ''' <summary>
    ''' Read by the Load handler, so assigning it after the form is shown has no visible effect.
    ''' </summary>
    Property DeviceInfoRead() As CDeviceJUST868.t_JUST868_INFO_READ
        Get
            Return m_stDeviceInfoRead
        End Get
        Set(ByVal Value As CDeviceJUST868.t_JUST868_INFO_READ)
            m_stDeviceInfoRead = Value
        End Set
    End Property

    Public Property SourceFilename() As String
        Get
            Return m_Filename
        End Get
        Set(ByVal value As String)
            m_Filename = value
        End Set
    End Property

#End Region

#Region "Private functions"


    ''' <summary>
    ''' The firmware text is built as Ver.Rev.Patch followed by the board version in brackets. For
    ''' example, FW_Ver 1, FW_Rev 2, FW_Pacth 3 and BoardVersion 4 give "1.2.3 (4)".
    ''' </summary>
    Private Sub PopulateDevicePannel(ByVal DeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR)
        Dim m_CUtils As New CUtils
        Dim sModel As String = CDevice.GetModelNameFromDTF(DeviceDescriptor.DeviceFamily, DeviceDescriptor.DeviceType, DeviceDescriptor.DeviceModel, Me.m_Brand)
        lblDeviceFTM_Model.Text = sModel
        lblDeviceFirmwareVersion.Text = DeviceDescriptor.FW_Ver.ToString & "." & DeviceDescriptor.FW_Rev.ToString & "." & DeviceDescriptor.FW_Pacth.ToString & " (" & DeviceDescriptor.BoardVersion.ToString & ")"
        lblDeviceSerialNumber.Text = Trim(DeviceDescriptor.SerialNumber)
    End Sub

#End Region

    Private Sub frmJUSTshowStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sModel As String


        sModel = CDevice.GetModelNameFromDTF(m_stDeviceInfoRead.stDeviceDescriptor.DeviceFamily, m_stDeviceInfoRead.stDeviceDescriptor.DeviceType, m_stDeviceInfoRead.stDeviceDescriptor.DeviceModel, Me.m_Brand)


        Me.Text = sModel & " SN " & m_stDeviceInfoRead.stDeviceDescriptor.SerialNumber
        If g_MODE_DEBUG Then Me.Text &= " - DEBUG VERSION"

        PopulateDevicePannel(m_stDeviceInfoRead.stDeviceDescriptor)
        ' The download date uses the current culture's default DateTime format.
        Me.lblDataLettura.Text = m_stDeviceInfoRead.stMisure.downloadDate.ToString
        lblFilename.Text = m_Filename
        ' The form's own grid and table field are passed in, so after this call
        ' m_dt_RTUDailyMeasures refers to the table bound to dgwRTUDailyMeasure.
        ShowDailyMeasureVersion2(m_stDeviceInfoRead.stDeviceDescriptor, Me.m_stDeviceInfoRead, Me.dgwRTUDailyMeasure, Me.m_dt_RTUDailyMeasures)

        ' The warning label is raised from either flag even when the grid itself was filled.
        If Me.m_stDeviceInfoRead.boWarningIncoerentMeasures Or Me.m_stDeviceInfoRead.boWarningInvalidDate Then
            Me.lblWarningBadMeasure.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the table and formats the grid cell by cell. It returns True on success, or shows the
    ''' exception text and returns False. The Finally block resets the cursor in both cases. If the
    ''' status word reports a bad CBIT and daily data exists, it only shows the warning label and
    ''' leaves the grid untouched.
    ''' </summary>
    Public Function ShowDailyMeasureVersion2(ByVal stDeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR, _
                                        ByVal stDeviceInfoRead As CDeviceJUST868.t_JUST868_INFO_READ, ByRef grid As DataGridView, _
                                        ByRef dt As DataTable) As Boolean
        Try

            Dim iDay As Integer
            Dim clr1 As Color = Color.LightCyan
            Dim clr2 As Color = Color.LightGoldenrodYellow
            Dim sColTitle As String = MLString.ml_string(1598, "mm/aa")
            Dim stList As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
            Dim stEOMList As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
            If m_boNotRealign Then
                stEOMList = stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned
                stList = stDeviceInfoRead.stMisure.ListOfDailyMeasuresNotReAligned
            Else
                stEOMList = stDeviceInfoRead.stMisure.ListOfMontlyMeasures
                stList = stDeviceInfoRead.stMisure.ListOfDailyMeasures
            End If
            Dim iDayOfMonth As Integer, iMonth As Integer, iyear As Integer, iSecondYear As Integer
            Dim g_iYear As Integer

            ' Counts end-of-period entries in list order: the first three with origin
            ' END_PERIOD_CALENDAR fill label pairs 0, 1 and 2, later ones are ignored, and entries
            ' of other origins are skipped.
            Dim iSortedEOMCOunter As Integer = 0
            If Not (IsNothing(stEOMList)) Then
                For iDay = 0 To stEOMList.Count - 1
                    If stEOMList(iDay).Origin = CDeviceJUST868.e_MEASURE_ORIGIN.END_PERIOD_CALENDAR Then
                        If iSortedEOMCOunter = 0 Then
                            Me.lblResetDate0.Visible = True
                            Me.lblConsumption0.Visible = True
                            Me.lblResetDate0.Text = MLString.ml_string(1638, "Cambio periodo: ") & stEOMList(iDay).daValue.ToShortDateString
                            Me.lblConsumption0.Text = MLString.ml_string(1612, "Consumo:") & stEOMList(iDay).Measure.ToString
                            iSortedEOMCOunter += 1
                        ElseIf iSortedEOMCOunter = 1 Then
                            Me.lblResetDate1.Visible = True
                            Me.lblConsumption1.Visible = True
                            Me.lblResetDate1.Text = MLString.ml_string(1638, "Cambio periodo: ") & stEOMList(iDay).daValue.ToShortDateString
                            Me.lblConsumption1.Text = MLString.ml_string(1612, "Consumo:") & stEOMList(iDay).Measure.ToString
                            iSortedEOMCOunter += 1
                        ElseIf iSortedEOMCOunter = 2 Then
                            Me.lblResetDate2.Visible = True
                            Me.lblConsumption2.Visible = True
                            Me.lblResetDate2.Text = MLString.ml_string(1638, "Cambio periodo: ") & stEOMList(iDay).daValue.ToShortDateString
                            Me.lblConsumption2.Text = MLString.ml_string(1612, "Consumo:") & stEOMList(iDay).Measure.ToString
                            iSortedEOMCOunter += 1
                        End If

                    End If
                Next
            End If
            Dim boCBIT_OK As Boolean = True
            ' A zero status word skips the bit test. Otherwise its bits are unpacked with bit 0 as
            ' the least significant, so a value of &H4000 sets bit 14 and marks CBIT as not OK.
            If stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT <> 0 Then  'by pass CBIT warning
                Dim AllSatusBytes As BitArray = New BitArray(New Integer() {stDeviceInfoRead.stStatus.stStatusJUST868.u16CBIT})
                boCBIT_OK = Not (AllSatusBytes.Item(14))
            End If


            ' The grid is built when CBIT is OK or when there is no DailyMeasure data.
            If boCBIT_OK Or IsNothing(stDeviceInfoRead.stMisure.DailyMeasure) Then
                Dim sColName As String
                dt = Nothing
                dt = New System.Data.DataTable

                grid.DataSource = Nothing
                dt.Columns.Clear()
                dt.Rows.Clear()

                ' Column 0 holds the "MM/yyyy" title and columns 1 to 31 are named "01" to "31".
                ' The column index therefore equals the day of the month, which the cell writes
                ' and styling below depend on.
                dt.Columns.Add(sColTitle)
                For iDay = 1 To 31
                    sColName = iDay.ToString("00") & ""
                    dt.Columns.Add(sColName)
                Next

                grid.DataSource = dt
                grid.Font = New Font("Arial", 8, FontStyle.Regular)
                lblSecondYear.Visible = False
                lblFirstYear.Visible = False
                If Not (IsNothing(stList)) Then
                    ' The list is the same object held in the device info, so it is sorted with
                    ' the descending comparer here and re-sorted with SortListOfMeasures after the
                    ' loop.
                    stList.Sort(New SortListOfMeasuresDesc)
                    Dim clr As Color
                    For iDay = 0 To stList.Count - 1
                        iMonth = stList.Item(iDay).daValue.Month
                        iyear = stList.Item(iDay).daValue.Year

                        iDayOfMonth = stList.Item(iDay).daValue.Day
                        Dim iRow As Integer = 0
                        ' Linear search for the row titled "MM/yyyy". When nothing matches, the
                        ' loop leaves iRow equal to Rows.Count; for example, with 2 rows and no
                        ' match, iRow becomes 2 and the entry starts a new row at that index.
                        For iRow = 0 To dt.Rows.Count - 1
                            If dt.Rows(iRow).Item(sColTitle).ToString = iMonth.ToString("00") & "/" & iyear.ToString Then Exit For
                        Next
                        ' The first processed entry sets the first-year label and colour. Each
                        ' later change of year switches to the second colour and overwrites the
                        ' second-year label, so a third year would also use that label.
                        If dt.Rows.Count = 0 Then  ' first time
                            iSecondYear = iyear
                            Me.lblFirstYear.Visible = True
                            Me.lblFirstYear.BackColor = clr1
                            Me.lblFirstYear.Text = iSecondYear.ToString
                            g_iYear = iSecondYear
                            clr = clr1

                        ElseIf g_iYear <> iyear Then
                            g_iYear = iyear
                            Me.lblSecondYear.Visible = True
                            Me.lblSecondYear.BackColor = clr2
                            Me.lblSecondYear.Text = g_iYear.ToString
                            clr = clr2
                        End If
                        Dim rw As DataRow
                        ' An existing month row is updated in place, so if two entries share a
                        ' date, the one processed later overwrites the cell.
                        If iRow < dt.Rows.Count Then
                            dt.Rows(iRow).Item(iDayOfMonth) = stList.Item(iDay).Measure
                        Else ' new month
                            rw = dt.NewRow()
                            rw.Item(sColTitle) = iMonth.ToString("00") & "/" & iyear.ToString
                            rw.Item(iDayOfMonth) = stList.Item(iDay).Measure

                            dt.Rows.Add(rw)
                        End If


                        ' Uses the same index for grid and table rows, which relies on the bound
                        ' grid listing dt's rows in insertion order with no sorting applied.
                        With grid.Rows(iRow).Cells(iDayOfMonth)
                            .Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Style.BackColor = clr
                            ' A nonzero failure code turns the text red and shows the code as four
                            ' hex digits plus the failure date in the tooltip, e.g. code 26 shows
                            ' "001A". Otherwise the text is blue and the tooltip is cleared.
                            If Not (stList.Item(iDay).FailureCode = 0) Then
                                .Style.ForeColor = Color.Red
                                Dim sBody As String

                                sBody = "Failure: " & stList.Item(iDay).FailureCode.ToString("X4") & vbCrLf
                                sBody &= "Date: " & stList.Item(iDay).daFailureDate.ToString
                                grid.Rows(iRow).Cells(iDayOfMonth).ToolTipText = sBody
                            Else
                                grid.Rows(iRow).Cells(iDayOfMonth).ToolTipText = ""
                                .Style.ForeColor = Color.Blue
                            End If

                            Me.lblChangeYear.BackColor = Color.DarkKhaki

                            ' The change-period date is shown as ESE_G/ESE_M (day/month) only
                            ' outside the UNPARAMETRIZED and UNIT_SCALE states. It is set inside
                            ' the loop, so an empty list leaves the label's text and colour
                            ' unchanged.
                            If Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> CDeviceJUST868.e_OPERATIVE_MODES.UNPARAMETRIZED AndAlso _
                               Me.m_stDeviceInfoRead.stStatus.stStatusJUST868.u8ApplicationState <> CDeviceJUST868.e_OPERATIVE_MODES.UNIT_SCALE Then
                                Me.lblChangeYear.Text = Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_G.ToString("00") & "/" & _
                                                        Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_M.ToString("00")
                            End If

                            ' Highlighting is skipped only when the month exceeds 12 and the day
                            ' exceeds 31 at the same time. Otherwise the cell matching that day
                            ' and month gets the change-period colour in every year, e.g. ESE_M 3
                            ' and ESE_G 15 mark 15 March.
                            If Not (Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_M > 12 And Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_G > 31) Then
                                If iMonth = Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_M And iDayOfMonth = Me.m_stDeviceInfoRead.stConfiguration.stConfig.ESE_G Then
                                    .Style.BackColor = Color.DarkKhaki
                                End If
                            End If
                        End With

                    Next
                    stList.Sort(New SortListOfMeasures)

                End If



                With grid.ColumnHeadersDefaultCellStyle
                    .BackColor = Color.Navy
                    .ForeColor = Color.White
                    .Font = New Font(grid.Font, FontStyle.Bold)
                End With

                ' Runs after the data cells are coloured so that greying impossible days takes
                ' precedence, and before column autosizing.
                DisableDays(grid)

                With grid
                    .AllowUserToAddRows = False
                    .AllowUserToDeleteRows = False
                    .ReadOnly = True
                    .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
                    .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                    .GridColor = SystemColors.ActiveBorder
                    .RowHeadersVisible = False
                    .MultiSelect = False
                    .AllowUserToResizeColumns = False
                    ' Freezes the month/year column so it stays visible while scrolling
                    ' horizontally across 31 days.
                    .Columns(sColTitle).Frozen = True
                    .ScrollBars = ScrollBars.Both

                    ' The title column needs room for "MM/yyyy", while day columns only need room
                    ' for the measure values.
                    .Columns(0).MinimumWidth = 50
                    For ic2 As Integer = 1 To grid.ColumnCount - 1
                        .Columns(ic2).MinimumWidth = 26

                    Next
                    .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader)

                    .AllowUserToOrderColumns = False
                    .ScrollBars = ScrollBars.Both
                    .Refresh()
                    .Update()
                End With
                CFunctions.DisableGridSorting(grid)
                grid.Refresh()
            Else
                Me.lblWarningBadMeasure.Visible = True
            End If

            ShowDailyMeasureVersion2 = True

        Catch exc As Exception
            MessageBox.Show(exc.Message)
            ShowDailyMeasureVersion2 = False
        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Function

    ''' <summary>
    ''' Greys out columns 29, 30 and 31 in each row whose date fails CFunctions.CheckDate. Normally
    ''' the month and year come from splitting the "MM/yyyy" title. With bFromOld, the month is the
    ''' 1-based row number, the year is the first-year label, and the column index is shifted by 3.
    ''' </summary>
    Private Sub DisableDays(ByRef grid As DataGridView, Optional ByVal bFromOld As Boolean = False)
        Dim count As Integer = 0
        Dim ID_day As String = "1"
        Dim ID_Month As String = "1"
        Dim ID_Year As String = "2010"

        For Each Row As DataGridViewRow In grid.Rows
            count += 1
            For col_Ind As Integer = 29 To 31
                With Row.Cells(0)
                    ' Rows with no title value are skipped, so Split is only applied to a filled
                    ' "MM/yyyy" cell, and parts(1) exists for that format.
                    If Not (.Value Is Nothing) Then
                        ID_day = col_Ind.ToString

                        If Not (bFromOld) Then
                            Dim parts() As String = Split(.Value.ToString, "/")
                            ID_Month = parts(0)
                            ID_Year = parts(1)
                        Else
                            ID_Month = count.ToString
                            ID_Year = Me.lblFirstYear.Text
                        End If

                        If Not (CFunctions.CheckDate(ID_day, ID_Month, ID_Year)) Then
                            Dim iColIndex As Integer = CInt(ID_day) + CInt(IIf(bFromOld, 3, 0))
                            Row.Cells(iColIndex).Style.BackColor = SystemColors.AppWorkspace
                        End If
                    End If

                End With

            Next
        Next
    End Sub

    ''' <summary>
    ''' Uses the same realigned or not-realigned choice as the grid, so the dialog lists the same
    ''' end-of-period entries that filled the labels. Using disposes the dialog after it closes.
    ''' </summary>
    Private Sub ViewEOM_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewEOM_Button.Click
        Dim stEOMList As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
        If m_boNotRealign Then
            stEOMList = m_stDeviceInfoRead.stMisure.ListOfMontlyMeasuresNotReAligned
        Else
            stEOMList = m_stDeviceInfoRead.stMisure.ListOfMontlyMeasures
        End If
        Using dlg As New dlgEndPeriodTable(stEOMList, "Fine mese")
            dlg.ShowDialog()
        End Using

    End Sub

End Class
