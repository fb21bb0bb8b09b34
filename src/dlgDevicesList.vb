''' <summary>
''' Dialog that collects the serial numbers of the devices to read from a grid, along with a
''' building password, PAN id and channel id typed into text boxes. When OK is pressed, the serials
''' in the first grid column are copied into a list and the dialog closes with DialogResult.OK. The
''' caller then reads that list and the text fields through the properties. SetTitle has to be
''' assigned before the form loads, because Load copies m_Title into the caption.
''' </summary>
Public Class dlgDevicesList

    Private m_Title As String = "Lista device da Leggere"
    Private m_Name As String = "Inserisci Serial Number"
    Private m_DeviceTable As DataGridView
    Private m_listSerialNumber As New List(Of String)

    Private Sub dlgDeviceList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = m_Title
        Me.lblName.Text = m_Name
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click
        ' The first call is used only to count the entries. With no serials the dialog stays open,
        ' and its result is unchanged.
        If extractSerialNumber.Count > 0 Then
            m_listSerialNumber = extractSerialNumber()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show("Inserire almeno un Seriale")
            Exit Sub
        End If

        ' This check runs after Close, so a missing password only shows a warning and the result
        ' stays OK.
        If GetBuildingPasword = Nothing Or GetBuildingPasword = "" Then
            MessageBox.Show("Attenzione password non inserita")
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If

    End Sub

    Private Function extractSerialNumber() As List(Of String)
        Dim ListSerialNumber As New List(Of String)
        Dim i As Integer = 0
        ' The loop stops one row early, which skips the grid's last row (the new-entry row when
        ' the grid allows adding rows). For example, with 3 typed serials RowCount is 4, so rows 0
        ' to 2 are read.
        For i = 0 To (deviceTable.RowCount - 2)
            ListSerialNumber.Add(deviceTable.Item(0, i).Value.ToString)
        Next

        Return ListSerialNumber
    End Function

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CANCEL.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#Region "Properties"
    WriteOnly Property SetTitle() As String
        Set(ByVal value As String)
            m_Title = value
        End Set
    End Property

    ReadOnly Property GetDeviceTable() As DataGridView
        Get
            Return m_DeviceTable
        End Get
    End Property

    ''' <summary>
    ''' The list is empty until OK succeeds, and after that it holds the serials in grid order.
    ''' </summary>
    ReadOnly Property GetListSerialNumber() As List(Of String)
        Get
            Return m_listSerialNumber
        End Get
    End Property

    ReadOnly Property GetBuildingPasword() As String
        Get
            Return Me.buildingPassword.Text.ToString
        End Get
    End Property

    Property GetPanId() As String
        Get
            Return Me.panId.Text.ToString
        End Get
        Set(ByVal value As String)
            panId.Text = value
        End Set
    End Property
    Property GetChId() As String
        Get
            Return Me.chId.Text.ToString
        End Get
        Set(ByVal value As String)
            chId.Text = value
        End Set
    End Property
#End Region

End Class
