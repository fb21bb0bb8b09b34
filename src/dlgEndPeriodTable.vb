''' <summary>
''' Shows a list of read-output entries in a grid, one row per entry with a running index, the
''' origin as text, the date and the measure. The constructor builds the table columns and then
''' calls LoadDataTable, which fills the rows and binds them to dgvEndPeriod. When binding
''' completes, every row whose origin text is END_PERIOD_CALENDAR gets a dark khaki background, and
''' on load Label1 takes the same colour.
''' </summary>
Public Class dlgEndPeriodTable

    Private m_Dt As DataTable
    Private m_ListOfMeasure As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
    Public Sub New(ByRef ListOfMontly As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY), ByVal title As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_ListOfMeasure = ListOfMontly
        ' The default caption stays whenever title is Nothing or empty, so callers may pass either
        ' to keep it.
        Me.Text = "Fine mese"
        If Not String.IsNullOrEmpty(title) Then
            Me.Text = title
        End If

        m_Dt = New DataTable()
        With m_Dt
            .Columns.Add("Index", GetType(Integer))
            .Columns.Add("EndPeriodType", GetType(String))
            .Columns.Add("Date", GetType(DateTime))
            .Columns.Add("MeasureValue", GetType(Integer))
        End With

        LoadDataTable()
    End Sub

    Private Sub LoadDataTable()
        ' Clearing drops the rows but keeps the four columns built in the constructor.
        m_Dt.Rows.Clear()

        ' A Nothing list still binds the empty table, so the grid shows the columns with no rows.
        If m_ListOfMeasure IsNot Nothing Then
            Dim newRow As DataRow
            Dim idx As Integer = 0
            For Each entry As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY In m_ListOfMeasure
                newRow = m_Dt.NewRow
                ' The position is counted while iterating, so each entry shows its own index.
                newRow("Index") = idx
                idx += 1
                ' The origin is stored as its enum name because the row colouring compares against
                ' END_PERIOD_CALENDAR.ToString; a different text form would stop any row from
                ' matching.
                newRow("EndPeriodType") = entry.Origin.ToString
                newRow("Date") = entry.daValue
                newRow("MeasureValue") = entry.Measure
                m_Dt.Rows.Add(newRow)
            Next
        End If

        ' Binding raises DataBindingComplete, so the row colouring runs again after every reload.
        Me.dgvEndPeriod.DataSource = m_Dt
    End Sub

    Private Sub dgvEndPeriod_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvEndPeriod.DataBindingComplete

        For Each dgvRow As DataGridViewRow In dgvEndPeriod.Rows
            ' For example, an entry whose Origin is END_PERIOD_CALENDAR stores
            ' "END_PERIOD_CALENDAR" and is coloured; every other origin keeps the default style.
            If CStr(dgvRow.Cells("dgvcEndPeriodType").Value) = CDeviceJUST868.e_MEASURE_ORIGIN.END_PERIOD_CALENDAR.ToString Then
                dgvRow.DefaultCellStyle.BackColor = Color.DarkKhaki
            End If
        Next

    End Sub

    Private Sub dlgEndPeriodTable_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Label1.BackColor = Color.DarkKhaki
    End Sub

End Class
