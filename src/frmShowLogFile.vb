' Dialog that shows a device's identity fields next to the contents of a text log file. The caller
' sets DeviceDescriptor and SourceFilename before showing the form, because the Load handler reads
' both. On load it fills the device labels and, if the file exists, loads it as plain text along
' with its last write time and path. OK and Cancel only set DialogResult and close.
Imports CSeCommons
Imports CSeCommons.CDevice

Public Class frmShowLogFile
    Private WithEvents m_CInterface As CInterfaces
    Private m_caller As System.Windows.Forms.Form


Public Sub New(ByRef oCInterface As CInterfaces, ByRef caller As System.Windows.Forms.Form)

        'la chiamata è richiesta da Esplora risorse progettazione Windows Form.
        Call InitializeComponent()

        m_CInterface = oCInterface
		m_caller = caller

        ' Double buffering with all painting done in WM_PAINT reduces flicker when the form
        ' repaints.
        Call Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Call Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

End Sub


	Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
		DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()

	End Sub

	Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
		DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub


	Private m_stDeviceDescriptor As t_PRODUCT_DESCRIPTOR
    Public Property DeviceDescriptor() As t_PRODUCT_DESCRIPTOR
        Get
            Return m_stDeviceDescriptor
        End Get
        Set(ByVal value As t_PRODUCT_DESCRIPTOR)
            m_stDeviceDescriptor = value
        End Set
    End Property
    Private m_Filename As String = ""
    Public Property SourceFilename() As String
        Get
            Return m_Filename
        End Get
        Set(ByVal value As String)
            m_Filename = value
        End Set
    End Property

    Private Sub PopulateDevicePannel(ByVal DeviceDescriptor As t_PRODUCT_DESCRIPTOR)
        Dim sModel As String
        Dim oUtils As New SEUTILS.CUtils


        sModel = GetModelNameFromDTF(DeviceDescriptor.DeviceFamily, DeviceDescriptor.DeviceType, DeviceDescriptor.DeviceModel, 0)
        Me.lblDeviceFTM_Model.Text = sModel
        Me.lblDeviceFirmwareCode.Text = DeviceDescriptor.FirmwareCode
        ' Shows Ver.Rev.Patch plus the checksum padded to four hex digits, e.g. checksum 255 gives
        ' "chk = 0x00FF".
        Me.lblDeviceFirmwareVersion.Text = DeviceDescriptor.FW_Ver.ToString & "." & DeviceDescriptor.FW_Rev.ToString & "." & DeviceDescriptor.FW_Pacth.ToString & " chk = 0x" & DeviceDescriptor.FWCheckSum.ToString("X4")
        Me.lblDeviceBoardVersion.Text = DeviceDescriptor.BoardVersion.ToString
        Me.lblDeviceSerialNumber.Text = Trim(DeviceDescriptor.SerialNumber)
        ' X16 pads the 64-bit address to sixteen hex digits, so leading zeros stay visible.
        Me.lblDeviceXbee64BitAddr.Text = "0x" & DeviceDescriptor.Xbee64BitAddr.ToString("X16")

    End Sub

    Private Sub frmJUSTshowStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oFile As System.IO.FileInfo

        ' The title uses the serial number untrimmed, while the serial label shows it trimmed.
        Me.Text = "JUST STATUS SN" & m_stDeviceDescriptor.SerialNumber

		PopulateDevicePannel(m_stDeviceDescriptor)

		'File info
		oFile = New System.IO.FileInfo(m_Filename)

		' A missing file leaves the log box, date and filename labels as the designer set them.
		If System.IO.File.Exists(m_Filename) Then

            Me.rtbReportLog.LoadFile(m_Filename, RichTextBoxStreamType.PlainText)
            Me.lblDataLettura.Text = oFile.LastWriteTime.ToString
            Me.lblFilename.Text = m_Filename

        End If
	End Sub

End Class
