' A form that presents one device read: a text status report, a panel of identity fields and two
' failure grids, one for user failures and one for debug failures. The caller builds it, then sets
' DeviceInfoRead and SourceFilename before showing it, because the Load handler reads both. Load
' fills the identity panel, calls ShowStatus, then calls ShowFailures once per grid. The
' constructor flag picks either the not-realigned or the realigned failure sets. The debug and
' superuser flags are stored in shared globals, so setting them here changes them for all other
' code that reads them.
Imports CSeCommons
Imports ELSALIN.ELSALIN_globals
Imports System.ComponentModel


Public Class frmJUST868_showStatus


    Private WithEvents m_CInterface As CSeCommons.CInterfaces
    Private m_caller As Form

    ''' <summary>
    ''' The brand defaults to enum value 0 when omitted. Double buffering together with
    ''' AllPaintingInWmPaint makes the form paint in one pass to limit flicker.
    ''' </summary>
    Sub New(ByRef oCInterface As CInterfaces, ByVal MODE_SUPERUSER As Boolean, ByVal MODE_DEBUG As Boolean, ByRef caller As Form, Optional ByVal boNotRealign As Boolean = False, Optional ByVal brand As CSeCommons.CDevice.brand = CType(0, CSeCommons.CDevice.brand))

        InitializeComponent()
        m_Brand = brand
        m_CInterface = oCInterface
        m_caller = caller
        g_MODE_DEBUG = MODE_DEBUG
        g_MODE_SUPERUSER = MODE_SUPERUSER
        m_boNotRealign = boNotRealign
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Load, ShowStatus and the failure grids all read from this structure, so it must be assigned
    ''' before the form is shown.
    ''' </summary>
    Private m_stJUST868InfoRead As CDeviceJUST868.t_JUST868_INFO_READ
    Public Property DeviceInfoRead() As CDeviceJUST868.t_JUST868_INFO_READ
        Get
            Return m_stJUST868InfoRead
        End Get
        Set(ByVal value As CDeviceJUST868.t_JUST868_INFO_READ)
            m_stJUST868InfoRead = value
        End Set
    End Property
    Private m_Brand As CDevice.brand = CType(0, CDevice.brand)
    ''' <summary>
    ''' ShowFailures receives these tables ByRef and replaces them with new instances on every call.
    ''' </summary>
    Private m_dt_RTUFailures As DataTable = New DataTable
    Private m_dt_DebugFailures As DataTable = New DataTable
    Private m_Filename As String = ""

    Public Property SourceFilename() As String
        Get
            Return m_Filename
        End Get
        Set(ByVal value As String)
            m_Filename = value
        End Set
    End Property

    ''' <summary>
    ''' The firmware version is joined as Ver.Rev.Pacth (Board); for example 1, 2, 3 and board 4
    ''' give "1.2.3 (4)".
    ''' </summary>
    Private Sub PopulateDevicePannel(ByVal DeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR)
        Dim oCommon As New SEUTILS.CUtils()

        Dim ModelName As String = CDevice.GetModelNameFromDTF(DeviceDescriptor.DeviceFamily, DeviceDescriptor.DeviceType, DeviceDescriptor.DeviceModel, m_Brand)
        lblDeviceFTM_Model.Text = ModelName

        lblDeviceFirmwareCode.Text = DeviceDescriptor.FirmwareCode
        ' An empty firmware code hides both the value and its caption, so no blank row is shown.
        If (lblDeviceFirmwareCode.Text.Length = 0) Then
            lblDeviceFirmwareCode.Visible = False
            lblTitleFWcode.Visible = False
        End If

        lblDeviceFirmwareVersion.Text = DeviceDescriptor.FW_Ver.ToString & "." & DeviceDescriptor.FW_Rev.ToString & "." & DeviceDescriptor.FW_Pacth.ToString & " (" & DeviceDescriptor.BoardVersion.ToString & ")"
        lblDeviceSerialNumber.Text = Trim(DeviceDescriptor.SerialNumber)


    End Sub

    ''' <summary>
    ''' When set, Load shows the not-realigned failure sets, and the same flag is passed to the
    ''' status report conversion.
    ''' </summary>
    Private m_boNotRealign As Boolean

    ''' <summary>
    ''' The conversion routine writes the report into strOut using vbCrLf as the line separator. In
    ''' debug mode, raw metering registers are appended, but only when boPreset marks them as
    ''' present.
    ''' </summary>
    Public Sub ShowStatus()


        Dim dest As New CDeviceJUST868(m_stJUST868InfoRead.stDeviceDescriptor)
        Dim strOut As String = ""
        CDeviceJUST868.ConvertJUST868StatusToStringReport(m_stJUST868InfoRead.stStatus, strOut, vbCrLf, m_boNotRealign, m_Brand)
        If (g_MODE_DEBUG) Then
            If (m_stJUST868InfoRead.stMeteringStatus.boPreset) Then
                ' The buttons byte is shown as two hex digits; for example 5 gives "0x05".
                strOut = strOut & "Stato IO = 0x" & m_stJUST868InfoRead.stMeteringStatus.stRegisters.u8Buttons.ToString("X2") & vbCrLf
                ' Temperatures are held in hundredths of a degree; for example 2150 is shown as
                ' 21.5 °C.
                strOut = strOut & "Trad = " & (m_stJUST868InfoRead.stMeteringStatus.stRegisters.u16radiator_temp / 100.0).ToString & " °C" & vbCrLf
                strOut = strOut & "Tamb = " & (m_stJUST868InfoRead.stMeteringStatus.stRegisters.u16ambient_temp / 100.0).ToString & " °C" & vbCrLf
                strOut = strOut & "Battery Remaining = " & CDbl(m_stJUST868InfoRead.stMeteringStatus.stRegisters.u16BatteryCapacity).ToString & "  mAh" & vbCrLf
                strOut = strOut & "Consumption = " & CDbl(m_stJUST868InfoRead.stMeteringStatus.stRegisters.HeatCounsumtion).ToString & "  [UR]" & vbCrLf
            End If

        End If
        rtbReportStatus.Text = strOut


    End Sub
    ''' <summary>
    ''' Rebuilds dt, binds it to grid and styles the grid. It returns False if any step throws and
    ''' True otherwise, and the grid may be left partly configured after a failure.
    ''' </summary>
    Public Function ShowFailures(ByVal DeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR, ByVal stFailure As CDeviceJUST868.t_JUST868_Failures, ByRef grid As DataGridView, ByRef dt As System.Data.DataTable) As Boolean

        Try

            Dim oCommon As New SEUTILS.CUtils()
            Dim oImageYES As System.Drawing.Image
            Dim oImageOFF As System.Drawing.Image
            Dim oImageNO As System.Drawing.Image

            Dim datacell As New DataGridViewImageCell
            ' Because dt is ByRef, the caller's field now points to the new table.
            dt = Nothing
            dt = New System.Data.DataTable
            ' The grid is unbound first so that it does not track the table while the table is
            ' being rebuilt.
            grid.DataSource = Nothing
            dt.Columns.Clear()
            dt.Rows.Clear()

            dt.Columns.Add(" ", GetType(System.Drawing.Image))
            dt.Columns.Add("Num")
            dt.Columns.Add("Failure Code")
            ' Typing Date as DateTime makes the sort at the end order the rows by time instead of
            ' by text.
            dt.Columns.Add("Date", GetType(DateTime))
            Dim oDatarow As System.Data.DataRow
            Dim oMatrix As System.Drawing.Image

            Dim datatime_TMTC_Data As System.DateTime
            Dim idx As Int32 = 0
            For idx = 0 To stFailure.stFailures.Length - 1
                ' Entries with code 65535 (0xFFFF) are left out of the table completely.
                If (stFailure.stFailures(idx).ErrorCode <> 65535) Then
                    oDatarow = dt.NewRow
                    ' Num keeps the original slot index with two digits, so skipped slots show up
                    ' as gaps; for example 0, 1, 3.
                    oDatarow("Num") = idx.ToString("00")
                    oDatarow("Failure Code") = "0x" & stFailure.stFailures(idx).ErrorCode.ToString("X4")
                    ' If the timestamp cannot be converted, the cell holds DBNull instead of a
                    ' date.
                    If (SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(stFailure.stFailures(idx).stTime, datatime_TMTC_Data)) Then
                        oDatarow("Date") = datatime_TMTC_Data.ToString
                    Else
                        oDatarow("Date") = DBNull.Value
                    End If
                    ' The icon follows the code: 0 gets the OK icon, any code with bit 0x10 set
                    ' gets the error icon, and other codes get the alert icon. For example, 0x0013
                    ' has bit 0x10 set and gets the error icon, while 0x0003 gets the alert icon.
                    If (stFailure.stFailures(idx).ErrorCode = 0) Then
                        oMatrix = My.Resources.device_ok_016x016
                        datacell.ValueIsIcon = False
                        datacell.Value = oMatrix
                        oDatarow(" ") = oMatrix
                    ElseIf (stFailure.stFailures(idx).ErrorCode And &H10) = &H10 And stFailure.stFailures(idx).ErrorCode < &HFFFF Then
                        oMatrix = My.Resources.device_error_016x016
                        datacell.ValueIsIcon = False
                        datacell.Value = oMatrix
                        oDatarow(" ") = oMatrix
                    ElseIf (stFailure.stFailures(idx).ErrorCode < &HFFFF) Then
                        oMatrix = My.Resources.alert_16x16
                        datacell.ValueIsIcon = False
                        datacell.Value = oMatrix
                        oDatarow(" ") = oMatrix
                    Else
                        oMatrix = Nothing
                        datacell.ValueIsIcon = False
                        datacell.Value = oMatrix
                        oDatarow(" ") = oMatrix
                    End If

                    dt.Rows.Add(oDatarow)

                End If
            Next
            With grid
                ' This is the grid's own header style object, so changing it restyles the headers
                ' directly.
                Dim oHeaderCellStyle As System.Windows.Forms.DataGridViewCellStyle = .ColumnHeadersDefaultCellStyle
                oHeaderCellStyle.BackColor = System.Drawing.Color.Navy
                oHeaderCellStyle.ForeColor = System.Drawing.Color.White
                oHeaderCellStyle.Font = New Font(.Font, System.Drawing.FontStyle.Bold)


                .DataSource = dt
                With grid
                    .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

                    .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                    .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
                    .GridColor = System.Drawing.SystemColors.ActiveBorder
                    .RowHeadersVisible = False

                    .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                    .MultiSelect = False
                    .BackgroundColor = System.Drawing.Color.Honeydew
                    .AllowUserToResizeColumns = True
                    .AutoSize = True
                    .AllowUserToOrderColumns = False

                    ' Rows are sorted newest first by the DateTime column.
                    .Sort(.Columns("Date"), System.ComponentModel.ListSortDirection.Descending)

                    ' Fill mode is set, and then a one-time size to the cell contents is applied.
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                    .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                    .Refresh()
                    .ReadOnly = True
                    .Update()


                End With
                Dim rc As Int32 = 0
                ' Rows whose code is neither 0x0000 nor 0xFFFF are drawn in red. The test compares
                ' against the exact text written to Failure Code, so a change to the "X4" format
                ' there must be matched here.
                For rc = 0 To grid.Rows.Count - 1
                    If (Not (grid.Item("Failure Code", rc).Value.ToString = "0x0000") And Not (grid.Item("Failure Code", rc).Value.ToString = "0xFFFF")) Then
                        grid.Rows(rc).DefaultCellStyle.ForeColor = Color.Red
                    End If

                Next

                grid.Refresh()
            End With

        Catch ex As Exception
            Return False
        End Try
        Return True


    End Function

    ''' <summary>
    ''' The title combines the multilingual string 991 (default "STATO") with the device serial
    ''' number.
    ''' </summary>
    Private Sub frmJUSTshowStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = String.Format("100R/100RE {0} SN {1}", MLString.ml_string(991, "STATO"), m_stJUST868InfoRead.stDeviceDescriptor.SerialNumber)

        If (g_MODE_DEBUG) Then
            Me.Text = Me.Text & " - DEBUG VERSION"
        End If

        m_stJUST868InfoRead.stStatus.downloadDate.ToString()

        Me.PopulateDevicePannel(m_stJUST868InfoRead.stDeviceDescriptor)


        lblDataLettura.Text = m_stJUST868InfoRead.stStatus.downloadDate.ToString
        ' The filename is empty unless SourceFilename was set before loading.
        lblFilename.Text = m_Filename

        Me.ShowStatus()

        ' The user grid and the debug grid each get the failure set that matches the realignment
        ' flag. The Boolean results are not checked.
        If (m_boNotRealign) Then
            ShowFailures(Me.m_stJUST868InfoRead.stDeviceDescriptor, Me.m_stJUST868InfoRead.stFailureNotReAligned, Me.dgwUserFailures, Me.m_dt_RTUFailures)
            ShowFailures(Me.m_stJUST868InfoRead.stDeviceDescriptor, Me.m_stJUST868InfoRead.stDebugFailureNotReAligned, Me.dgvDebugFailure, Me.m_dt_DebugFailures)
        Else
            ShowFailures(Me.m_stJUST868InfoRead.stDeviceDescriptor, Me.m_stJUST868InfoRead.stFailure, Me.dgwUserFailures, Me.m_dt_RTUFailures)
            ShowFailures(Me.m_stJUST868InfoRead.stDeviceDescriptor, Me.m_stJUST868InfoRead.stDebugFailure, Me.dgvDebugFailure, Me.m_dt_DebugFailures)
        End If

        ' Outside debug mode, the form width becomes the two first-panel widths plus a 20-pixel
        ' margin after each. The second panel of splitFailure is also collapsed.
        If (Not (g_MODE_DEBUG)) Then
            Me.Width = Me.splStatus.Panel1.Width + 20 + Me.splitFailure.Panel1.Width + 20
            Me.splitFailure.Panel2Collapsed = True
        End If

    End Sub

End Class
