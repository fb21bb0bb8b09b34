Imports System.IO.Ports
Imports CSeCommons
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports SEUTILS
Imports SEUTILS.CFilesystem

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmJUST868_ManageInstall
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtC1_CompsTRerrInput_0 As System.Windows.Forms.TextBox
    Friend WithEvents buttComputeC1Comps As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dtpSummerEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpSummerStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkEnableSummerSwitchOff As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkAvoidBackupOldConfig As System.Windows.Forms.CheckBox
    Friend WithEvents chkAvoidCheckNewConfig As System.Windows.Forms.CheckBox
    Friend WithEvents txtUpdatedHeatConsumption As System.Windows.Forms.TextBox
    Friend WithEvents cboDisplayUpdateValue As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkAvoidCleanHystoryTable As System.Windows.Forms.CheckBox
    Friend WithEvents buttRemoveDay As System.Windows.Forms.Button
    Friend WithEvents buttAddDay As System.Windows.Forms.Button
    Friend WithEvents listQueryConsumption As System.Windows.Forms.ListBox
    Friend WithEvents lblDataRichiesta As System.Windows.Forms.Label
    Friend WithEvents gbx100N_SpontaneousTrasmission As System.Windows.Forms.GroupBox
    Friend WithEvents chkEnableSpontaneousTrasmission As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSpontaneousTrasmission As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    ''' <summary>
    ''' Text is shaped by TextMaskFormat, so prompt or literal characters may appear in it. With
    ''' unfilled positions it can come back empty, and a number parse must allow for that.
    ''' </summary>
    Friend WithEvents txtSecDelay As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    ''' <summary>
    ''' Same masked input rules as txtSecDelay.
    ''' </summary>
    Friend WithEvents txtNumTxEachBurst As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    ''' <summary>
    ''' Same masked input rules as txtSecDelay.
    ''' </summary>
    Friend WithEvents txtBurstSecDelay As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents gbxWorkMode As System.Windows.Forms.GroupBox
    Friend WithEvents rdbTxOnly As System.Windows.Forms.RadioButton
    Friend WithEvents rdbTxStop As System.Windows.Forms.RadioButton
    Friend WithEvents buttWMbusSetting As System.Windows.Forms.Button

    ''' <summary>
    ''' Nothing until a calling form is assigned.
    ''' </summary>
    Private m_caller As Form
    ''' <summary>
    ''' Starts at the enum value 0 until a brand is assigned.
    ''' </summary>
    Private m_Brand As CDevice.brand

    'Callback routine
    Private onRxDataPacketFunction As onRxDataPacket_MarshalDelegate

    Private m_CurrentSession As Integer
    Private m_ComList As CInterfaces.t_INTERFACE_PORT_LIST
    Private m_CurrentLogFile As String
    Private m_oDeviceJUST868 As CDeviceJUST868
    Private m_filename As String 'Archivio XML che contiene i dati di installazione del GW

    'Gestione interfaccia monitor (forzatura dell'interfaccia per le utility, nessuna scelta dell'interfaccia da parte dell'utente)
    Private m_ForcedInterface As CInterfaces.t_INTERFACE_PORT

    Private m_AssociationDuration As Integer
    ''' <summary>
    ''' Stored without a leading dot, so a file name or dialog filter built from it must add one:
    ''' "*." &amp; JUST868_INSTALL_FILE_EXT gives "*.gInst".
    ''' </summary>
    Public Const JUST868_INSTALL_FILE_EXT As String = "gInst"
    ''' <summary>
    ''' UInt16 holds 0 to 65535. With VB's default overflow checking, converting a larger or
    ''' negative value throws OverflowException instead of wrapping: CUShort(65536) throws.
    ''' </summary>
    Private m_u16WSL868_MyAddr As UInt16 'Indirizzo inizialmente utilizzato dal gateway nella comunicazione con lo strumento da installare
    ''' <summary>
    ''' Same 0 to 65535 range and overflow rule as m_u16WSL868_MyAddr.
    ''' </summary>
    Private m_u16WorDeviceNodeID As UInt16 'Indirizzo utilizzato per la comunicazione wor
    ''' <summary>
    ''' A List field starts as Nothing. It has to be created with New before Add or Count, or a
    ''' NullReferenceException follows.
    ''' </summary>
    Private m_ListOfSN As List(Of String)
    Private m_CauseOfParametrizationFailure As CDeviceJUST868.e_CauseOfParametrizationFailure

    'Raccolta dati misurati
    ''' <summary>
    ''' A Date is a value type: until assigned it holds 01/01/0001 00:00, not an empty value.
    ''' </summary>
    Private m_daReadRequestDate As Date
    ''' <summary>
    ''' Holds only 0 to 65535, so a typed consumption above 65535 fails on conversion instead of
    ''' being truncated.
    ''' </summary>
    Private m_u16RequestConsumption As UInt16

    'Configuration options for JUST installation

    'Advanced configuration purposes: requested consumption array

    'JUST installation algorithm: forcedly dowload heat consumption values

    'gestione avvisi

End Class
