' Shows one device's identity data and its stored configuration buffer in a dialog, and can export
' the rendered table to CSV. The caller assigns DeviceDescriptor, ConfigurationTable and
' SourceFilename before the form loads, because the Load handler reads those fields to fill the
' device panel, the labels and the grid. ShowConfiguration rebuilds m_dt_RTUConfiguration from the
' descriptor, fills it from the raw byte buffer in hex or decimal, binds it and then colours rows
' by their Source column. The hex/decimal radio button re-runs that same path. ShowFailures is a
' separate public helper that fills a caller-supplied grid with failure records.
Option Explicit On
Imports ELSALIN.CDeviceJUST868
Public Class frmJUST868_showConfig

    Private WithEvents m_CInterface As CSeCommons.CInterfaces
    Dim m_caller As System.Windows.Forms.Form

    ''' <summary>
    ''' Configuration snapshot whose au8Buffer bytes become the grid rows; it is read only when the
    ''' form loads or the display mode changes.
    ''' </summary>
    Private m_stConfigTable As CDeviceJUST868.t_JUST868_Configuration
    Private m_stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR
    Private m_Filename As String = ""
    ''' <summary>
    ''' One table object is reused by every re-render and is also what the save button exports, so
    ''' the CSV holds values in whichever hex or decimal form was last shown.
    ''' </summary>
    Private m_dt_RTUConfiguration As New System.Data.DataTable

    ''' <summary>
    ''' Only stores the references; no data is shown until the Load event, so the properties can
    ''' still be set after construction.
    ''' </summary>
    Public Sub New(ByRef oCInterface As CSeCommons.CInterfaces, ByRef caller As System.Windows.Forms.Form)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_CInterface = oCInterface
        m_caller = caller

    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult before Close lets a ShowDialog caller read which button ended the
        ' dialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Property DeviceDescriptor() As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR
        Get
            Return m_stDeviceDescriptor
        End Get
        Set(ByVal value As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR)
            m_stDeviceDescriptor = value
        End Set
    End Property

    Public Property ConfigurationTable() As CDeviceJUST868.t_JUST868_Configuration
        Get
            Return m_stConfigTable
        End Get
        Set(ByVal value As CDeviceJUST868.t_JUST868_Configuration)
            m_stConfigTable = value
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

    ''' <summary>
    ''' Fills the device information labels; the model name is looked up from family, type and model
    ''' with brand value 0.
    ''' </summary>
    Private Sub PopulateDevicePannel(ByVal DeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR)
        Dim oUtils As New SEUTILS.CUtils
        Dim strModeName As String
        'descrizione del modello
        strModeName = CSeCommons.CDevice.GetModelNameFromDTF(DeviceDescriptor.DeviceFamily, DeviceDescriptor.DeviceType, DeviceDescriptor.DeviceModel, CType(0, CSeCommons.CDevice.brand))

        Me.lblDeviceFTM_Model.Text = strModeName
        Me.lblDeviceFirmwareCode.Text = DeviceDescriptor.FirmwareCode
        'firmware version
        Me.lblDeviceFirmwareVersion.Text = DeviceDescriptor.FW_Ver.ToString & "." & _
                                           DeviceDescriptor.FW_Rev.ToString & "." & _
                                           DeviceDescriptor.FW_Pacth.ToString & " chk = " & _
                                           "0x" & DeviceDescriptor.FWCheckSum.ToString("X4")
        'board version
        Me.lblDeviceBoardVersion.Text = DeviceDescriptor.BoardVersion.ToString
        'SerialNumber
        Me.lblDeviceSerialNumber.Text = Trim(DeviceDescriptor.SerialNumber)
        'Xbee 64Bit 
        Me.lblDeviceXbee64BitAddr.Text = "0x" & DeviceDescriptor.Xbee64BitAddr.ToString("X16")

    End Sub

    ''' <summary>
    ''' Builds a fresh table of failure slots, binds it to the given grid, then colours rows. dt is
    ''' ByRef, so the caller gets the new table back. Any exception returns False with no message.
    ''' </summary>
    Public Function ShowFailures(ByVal DeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                 ByVal stDeviceInfoRead As t_JUST868_INFO_READ, _
                                 ByRef grid As System.Windows.Forms.DataGridView, _
                                 ByRef dt As System.Data.DataTable) As Boolean
        Try
            Dim oUtils As New SEUTILS.CUtils
            Dim column As System.Windows.Forms.DataGridViewColumn
            Dim gridCol As System.Windows.Forms.DataGridViewColumn
            Dim cell As New System.Windows.Forms.DataGridViewImageCell
            Dim img As System.Drawing.Image
            Dim cellStyle As System.Windows.Forms.DataGridViewCellStyle

            Dim strTable As String, strNameTKNowner As String
            Dim row As DataRow
            Dim i As Integer
            Dim dtime As Date
            Dim n As Integer

            ' The caller's table is replaced, not reused, and the grid is unbound first so the old
            ' binding does not see the columns and rows being cleared.
            dt = Nothing
            dt = New System.Data.DataTable
            grid.DataSource = Nothing
            dt.Columns.Clear()
            dt.Rows.Clear()

            dt.Columns.Add(" ", GetType(System.Drawing.Image))
            dt.Columns.Add("Num")
            dt.Columns.Add("Failure Code")
            dt.Columns.Add("Date")

            ' Each slot keeps its array index in Num, so skipped slots leave gaps; if only slots 0
            ' and 2 are in use, the rows read 00 and 02.
            For i = 0 To stDeviceInfoRead.stFailure.stFailures.Length - 1
                'When ErrorCode=FFFFh means this Failuer is not used
                If stDeviceInfoRead.stFailure.stFailures(i).ErrorCode <> &HFFFF Then
                    row = dt.NewRow
                    row("Num") = i.ToString("00")
                    row("Failure Code") = "0x" & stDeviceInfoRead.stFailure.stFailures(i).ErrorCode.ToString("X4")
                    ' When the timestamp cannot be converted, the row still appears, with the
                    ' localized invalid-date text in place of a date.
                    If SEUTILS.CUtils.ConvertTMTCTimeStampToDate2(stDeviceInfoRead.stFailure.stFailures(i).stTime, dtime) Then
                        row("Date") = dtime.ToString
                    Else
                        row("Date") = MLString.ml_string(1694, "Data invalida")
                    End If
                    ' The icon depends on the code: 0x0000 gets the OK icon, a code with bit 0x10
                    ' set such as 0x0012 gets the error icon, and any other used code such as
                    ' 0x0003 gets the alert icon.
                    If stDeviceInfoRead.stFailure.stFailures(i).ErrorCode = 0 Then
                        img = My.Resources.device_ok_016x016
                        cell.ValueIsIcon = False
                        cell.Value = img

                        row(" ") = img
                    ElseIf (stDeviceInfoRead.stFailure.stFailures(i).ErrorCode And &H10) = &H10 And stDeviceInfoRead.stFailure.stFailures(i).ErrorCode < &HFFFF Then
                        img = My.Resources.device_error_016x016
                        cell.ValueIsIcon = False
                        cell.Value = img

                        row(" ") = img
                    ElseIf stDeviceInfoRead.stFailure.stFailures(i).ErrorCode < &HFFFF Then
                        img = My.Resources.alert_16x16
                        cell.ValueIsIcon = False
                        cell.Value = img

                        row(" ") = img
                    Else
                        img = Nothing
                        cell.ValueIsIcon = False
                        cell.Value = img

                        row(" ") = img
                    End If


                    dt.Rows.Add(row)
                End If
            Next

            ' The header style object belongs to the grid, so changing its properties restyles the
            ' headers directly.
            Dim columnHeaderStyle As System.Windows.Forms.DataGridViewCellStyle = grid.ColumnHeadersDefaultCellStyle

            columnHeaderStyle.BackColor = Color.Navy
            columnHeaderStyle.ForeColor = Color.White
            columnHeaderStyle.Font = New Font(grid.Font, FontStyle.Bold)
            With grid
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
                .GridColor = SystemColors.ActiveBorder
                .RowHeadersVisible = False
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                .MultiSelect = False
                .BackgroundColor = Color.Honeydew
                .AllowUserToResizeColumns = True
                .AllowUserToOrderColumns = False
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                .Refresh()
                .ReadOnly = True
                .Refresh()
            End With

            ' Binding happens after the table is complete, so the grid creates one row per used
            ' failure slot.
            grid.DataSource = dt

            grid.EndEdit()

            ' Rows can only be recoloured after binding, because grid rows exist only once
            ' DataSource is set. The test compares the formatted text, which matches because codes
            ' were written with upper-case X4.
            n = grid.Rows.Count - 1
            For i = 0 To n
                'if the Failure is different from 0000 and FFFF then the alarm message must be displayed in red
                If (grid.Item("Failure Code", i).Value.ToString <> "0x0000" And grid.Item("Failure Code", i).Value.ToString <> "0xFFFF") Then
                    grid.Rows(i).DefaultCellStyle.ForeColor = Color.Red
                End If
            Next
            grid.Refresh()

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the caption from the serial number, adds a suffix in debug mode, then fills the
    ''' labels and the configuration grid from the fields set through the properties.
    ''' </summary>
    Private Sub frmJUSTshowConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Text = "100R/100RE SN" & m_stDeviceDescriptor.SerialNumber
        If ELSALIN_globals.g_MODE_DEBUG Then
            Me.Text = Me.Text & " - DEBUG VERSION"
        End If
        'popola il pannello informazioni sul device
        PopulateDevicePannel(m_stDeviceDescriptor)
        Me.lblDataLettura.Text = m_stConfigTable.downloadDate.ToString
        Me.lblFilename.Text = m_Filename
        ' The hex radio button's state picks how buffer bytes are rendered on the first display.
        ShowConfiguration(m_stDeviceDescriptor, m_stConfigTable, Me.dgwRTUConfigurations, m_dt_RTUConfiguration, Me.rdbShowHex.Checked)
    End Sub

    ''' <summary>
    ''' Returns True after rendering, or shows the exception message and returns False. Rows are
    ''' generated from the descriptor's layout and the values come from the raw buffer.
    ''' </summary>
    Public Function ShowConfiguration(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, _
                                      ByVal stConfigTable As CDeviceJUST868.t_JUST868_Configuration, _
                                      ByRef grid As System.Windows.Forms.DataGridView, _
                                      ByRef dt As System.Data.DataTable, _
                                      ByVal boViewHex As Boolean) As Boolean
        Dim strName As String
        Dim buffer As Byte() = Nothing
        Dim index As Integer
        Dim cmd As CSeCommons.CInterfaces.t_CServices_Interface
        Dim strPrefix As String = "ShowConfigurations"

        Try

            Cursor.Current = Cursors.WaitCursor
            'update the datable schema
            GetConfigTableFromDeviceDescriptor(stDeviceDescriptor, dt)

            ' If au8Buffer is Nothing, reading its Length throws, and the Catch below reports it.
            buffer = stConfigTable.au8Buffer

            ' The range covers the whole buffer; a 256-byte buffer is written from index 0 through
            ' 255.
            If Not SEUTILS.CUtils.PopulateRawArrayIntoTable(dt, 0, buffer.Length - 1, buffer, boViewHex) Then
                MessageBox.Show("Error Formatting Buffer to MemMap DataGrid", strPrefix)
                Return False
            End If

            grid.DataSource = dt

            With grid
                ' These helper columns stay in dt but are hidden; Source in particular must remain
                ' in the table because the post-process reads it.
                .Columns("offdec").Visible = False
                .Columns("Offset").Visible = False
                .Columns("Pos").Visible = False
                .Columns("Source").Visible = False
                .Columns("Default").Visible = False
                .Columns("Name").Visible = False
                .Columns("Max").Visible = False
                .Columns("Min").Visible = False
                .Columns("notes").Visible = False

                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = SystemColors.ActiveBorder
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

                .BackgroundColor = Color.Honeydew
                .AllowUserToResizeColumns = True
                .AllowUserToOrderColumns = False

                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                .AllowUserToResizeRows = False

                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .ScrollBars = ScrollBars.Both
                .RowHeadersVisible = False
                .ReadOnly = True

                .Update()
                .Refresh()
            End With


            ' Runs after binding because it addresses grid rows by the same index as table rows,
            ' which relies on the grid showing rows in table order.
            ConfigDataView_PostProcess(dt, grid)

            grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

            grid.Update()
            grid.Refresh()

            Return True

        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sets the colour of each row by its Source tag: FAB is gray, CFG is white and ASS is green.
    ''' RESERVED rows are shown only in debug mode, and any other tag leaves the row unchanged.
    ''' </summary>
    Private Function ConfigDataView_PostProcess(ByVal dt As System.Data.DataTable, ByRef grid As System.Windows.Forms.DataGridView) As Boolean

        Dim i As Integer
        Dim n As Integer = dt.Rows.Count - 1
        Dim strSource As String

        For i = 0 To n

            strSource = Trim(dt.Rows(i).Item("Source").ToString)
            Select Case strSource
                Case "FAB"
                    grid.Rows(i).DefaultCellStyle.BackColor = Color.LightGray
                Case "CFG"
                    grid.Rows(i).DefaultCellStyle.BackColor = Color.White
                Case "ASS"
                    grid.Rows(i).DefaultCellStyle.BackColor = Color.LightGreen
                Case "RESERVED"
                    If ELSALIN_globals.g_MODE_DEBUG Then
                        grid.Rows(i).Visible = True
                    Else

                        grid.Rows(i).Visible = False
                    End If

            End Select
        Next

    End Function

    ''' <summary>
    ''' Re-renders the whole table, taking the display mode from rdbShowHex rather than from the
    ''' button that raised the event.
    ''' </summary>
    Private Sub rdbShowDec_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbShowDec.CheckedChanged

        ShowConfiguration(m_stDeviceDescriptor, m_stConfigTable, Me.dgwRTUConfigurations, m_dt_RTUConfiguration, Me.rdbShowHex.Checked)

    End Sub

    Private Sub buttSaveTableToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttSaveTableToFile.Click
        Dim execDir As String = Application.ExecutablePath
        Dim strFullFilename As String = ""
        Dim strPrefix As String = "buttSaveTableToFile_Click"
        Dim utils As New SEUTILS.CUtils

        Try

            strFullFilename = "CONFIG_TABLE_"
            ' Example: family 1, type 2, model 3, firmware code "ABC", firmware 1.2.3 and serial
            ' "123" give CONFIG_TABLE_F01T02M03_ABC_FW010203_SN123_ followed by a yyMMddHHmmss
            ' timestamp and .csv.
            strFullFilename = strFullFilename & "F" & Format(m_stDeviceDescriptor.DeviceFamily, "00") & "T" & Format(m_stDeviceDescriptor.DeviceType, "00") & "M" & Format(m_stDeviceDescriptor.DeviceModel, "00") & "_" & Trim(m_stDeviceDescriptor.FirmwareCode) & "_FW" & _
                Format(m_stDeviceDescriptor.FW_Ver, "00") & Format(m_stDeviceDescriptor.FW_Rev, "00") & Format(m_stDeviceDescriptor.FW_Pacth, "00") & "_"
            strFullFilename = strFullFilename & "SN" & Trim(m_stDeviceDescriptor.SerialNumber) & "_"
            strFullFilename = strFullFilename & Format(Now, "yyMMddHHmmss")
            strFullFilename = strFullFilename & ".csv"

            SaveFileDialog1.DefaultExt = ".csv"
            SaveFileDialog1.FileName = strFullFilename
            ' Cancelling the dialog leaves without writing anything.
            If SaveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            strFullFilename = SaveFileDialog1.FileName
            ' Any existing file at the chosen path is deleted before the table is written, and
            ' this happens before the empty-name check below.
            If System.IO.File.Exists(strFullFilename) Then
                System.IO.File.Delete(strFullFilename)
            End If
            If Trim(strFullFilename) = "" Then
                MessageBox.Show("Filename is invalid")
                Exit Sub
            End If

            ' Exports the table last produced by ShowConfiguration, with the grid passed alongside
            ' it. Errors from the deletion or the write appear in a message box titled with the
            ' handler name.
            SEUTILS.CUtils.SaveDataTableToFile(m_dt_RTUConfiguration, strFullFilename, dgwRTUConfigurations)


        Catch ex As Exception
            MessageBox.Show(ex.Message, strPrefix)
        End Try
    End Sub

End Class
