' Designer-side part of a Windows Forms dialog. It releases the designer's component container
' when the form is disposed, and declares the form's controls: a wake-on-radio target panel
' (channel, node ID or serial number, password), several warning panels, an export button and a
' clear-failure check box. It also declares private state fields for the dialog's session, files,
' interface, addressing and readings, which other parts of the class use.
Option Explicit On
Option Strict On

Imports System.Threading
Imports CSCommonLib
Imports CSeCommons
Imports CMBUS_PORT_TYPE = System.UInt16


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmJUST868_ManageRead
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form still runs its own disposal even if disposing
        ' the component container throws.
        Try
            ' Managed components are released only on an explicit Dispose call, not from the
            ' finalizer; components stays Nothing when the designer created no non-visual
            ' components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any part of this partial class attach handlers to these controls through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents txtWORCH As System.Windows.Forms.TextBox
    Friend WithEvents lblChannel As System.Windows.Forms.Label
    Friend WithEvents grpRadioWakeupDeviceInfo As System.Windows.Forms.GroupBox
    Friend WithEvents rdbWORuseSerial As System.Windows.Forms.RadioButton
    Friend WithEvents rdbWORuseNodeID As System.Windows.Forms.RadioButton
    Friend WithEvents txtWORNodeID As System.Windows.Forms.TextBox
    Friend WithEvents txtWORSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents pcbWarningInvalidDate As System.Windows.Forms.PictureBox
    Friend WithEvents lblWarningInvalidDate As System.Windows.Forms.Label
    Friend WithEvents panWarningInvalidDate As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents panWarningBadMeasure As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panWarningActionFailed As System.Windows.Forms.Panel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblDeviceReadFileInfo As System.Windows.Forms.Label
    Friend WithEvents txtWORPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents panWarningUnprotected As System.Windows.Forms.Panel
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents lblWarningStatus As System.Windows.Forms.Label
    Friend WithEvents panPassword As System.Windows.Forms.Panel
    Friend WithEvents tsbExportLetture As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkClearFailure As System.Windows.Forms.CheckBox
    Friend WithEvents lklViewWMbusConfigurazion As System.Windows.Forms.LinkLabel

#Region "Private attribute"

    Private m_caller As System.Windows.Forms.Form

    Private onRxDataPacketFunction As onRxDataPacket_MarshalDelegate
    Private m_CurrentSession As Integer
    ''' <summary>
    ''' Declaring this as Public Const lets other code use the extension without an instance of the
    ''' form.
    ''' </summary>
    Public Const JUST868_READ_FILE_EXT As String = "gRd"
    Private m_CurrentLogFile As String
    Private m_filename As String
    Private m_ForcedInterface As CInterfaces.t_INTERFACE_PORT
    Private m_AssociationDuration As Integer

    Private m_u16WSL868_MyAddr As UInt16
    ''' <summary>
    ''' The CMBUS_PORT_TYPE alias maps to UInt16, so this field has the same 16-bit range (0 to
    ''' 65535) as the address field above it.
    ''' </summary>
    Private m_u16WorDeviceNodeID As CMBUS_PORT_TYPE
    Private m_serialNumbers As List(Of String)
    Private m_panId As String
    Private m_chId As String
    Private m_buildPsw As String
    ''' <summary>
    ''' With the default comparer, keys are case-sensitive, and adding a key that already exists
    ''' throws.
    ''' </summary>
    Private m_listAdvancedReadings As Dictionary(Of String, CDeviceJUST868.t_ADVANCED_READING)
    Private statusReading As dlgStateReading

    Private m_daBaseReferenceTime As Date
#End Region
End Class
