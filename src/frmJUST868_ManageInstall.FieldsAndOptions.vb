' Holds the state and public settings of the JUST868 installation form, which a caller sets before
' a session and reads back afterwards. Each constructor runs InitializeComponent, stores the brand
' and then calls InitialiseForm. InitialiseForm records the caller, sets the superuser and debug
' flags, builds a new interface object, initialises the register structures and attaches the
' packet and executed-command handlers. Three setters also tick matching checkboxes, so they rely
' on controls that InitializeComponent creates. Device results come back through
' m_stDeviceInstallInfo, while NewInstallInfo builds a default configuration on each read.
Imports System.IO

Imports ObriNix

Partial Public Class frmJUST868_ManageInstall
    Inherits System.Windows.Forms.Form

    Public WithEvents rdbWORuseNodeID As System.Windows.Forms.RadioButton

    '''''''''''''''''''''''''''''''''''''''''''''
    ''' GUI and software properities '
    '''''''''''''''''''''''''''''''''''''''''''''
    Private WithEvents m_CInterface As ObriNix.CInterfaces = New CInterfaces(g_MODE_SUPERUSER, g_MODE_DEBUG, e_BRAND.TORLATRA.ToString, False)
    Private m_ApplicationName As String = String.Empty
    Private m_strArchivePath As String = String.Empty
    ''' <summary>
    ''' Installation record shared by InstallationInfo, AllInstallationInfo, SerialNumber,
    ''' InstallationDate, DeviceModel and DeviceFirmwareVersion, so all of them see the same data.
    ''' </summary>
    Private m_stDeviceInstallInfo As CDeviceJUST868.t_JUST868_INSTALLATION = New CDeviceJUST868.t_JUST868_INSTALLATION
    Private m_dtJUST_config As DataTable = New DataTable
    Private m_boForceInterface As Boolean = False
    Private m_InterfaceDefaultPort As String = ""

    Private m_boInstallationStatus As Boolean = False
    Private m_ExecuteAutomaticInstall As Boolean = False
    Private m_AllowShowTopBar As Boolean = True
    Private m_ExcectedDeviceModel As CDeviceJUST868.e_SUPPORTED_DEVICES = CDeviceJUST868.e_SUPPORTED_DEVICES.GENERIC
    Private m_boHideInternalMessages As Boolean = False
    '' User required to stop the current operatio ''
    Private m_stopByUser As Boolean = False
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private m_boBusy As Boolean = False

    Private m_boForceFactoryRestore As Boolean = False
    Private m_boUseSuperUserPassword As Boolean = False
    Private m_boForceReadRequestDate As Boolean = False

    Private m_boActivateSummerProtection As Boolean = False
    ''' <summary>
    ''' The default summer window runs from 1 May to 1 October, with the year fixed by these
    ''' constructor calls.
    ''' </summary>
    Private m_daDefaultSummerStart As DateTime = New DateTime(2010, 5, 1)
    Private m_daDefaultSummerEnd As DateTime = New DateTime(2010, 10, 1)
    Private m_boAvoidBackupOldConfig As Boolean = False
    Private m_boAvoidCheckNewConfig As Boolean = False
    ''' <summary>
    ''' Heat consumption on the display starts in RESET_TO_ZERO mode and is changed through
    ''' ForceHeatConsumptionOnDisplay.
    ''' </summary>
    Private m_UpdateHeatConsumption As e_DISPLAY_UPDATE_MODE = e_DISPLAY_UPDATE_MODE.RESET_TO_ZERO
    Private m_u16DefaultHeatConsumption As UInt16 = 0
    Private m_boAvoidCleanHystoryTable As Boolean = False

    Private m_boHideUserErrorMessages As Boolean = False
    Private m_MissingAwakeningConfig As Boolean = False

    ''' <summary>
    ''' The list is created empty here, so ListOfRequestedConsumption returns an empty list rather
    ''' than Nothing until a caller assigns another one.
    ''' </summary>
    Private m_listOfRequestedConsumption As List(Of frmJUST868_ManageInstall.CConsumption) = New List(Of CConsumption)
    Private m_boOnlyDownloadConsumption As Boolean = False
    Private m_boProbablyConfigured As Boolean = False
    Private m_ShowMinimalPannel As Boolean = False

    ''' <summary>
    ''' Starts at 8, the same power that NewInstallInfo writes to RADIO1_PWR.
    ''' RadioConnectionPowerLevel stores any integer it is given.
    ''' </summary>
    Private m_RadioPowerLevel As Integer = 8

    Public ReadOnly Property MissingAwakeningConfig() As Boolean
        Get
            Return m_MissingAwakeningConfig
        End Get
    End Property

    ''' <summary>
    ''' The setter keeps the caller's list reference itself, so later additions or removals made by
    ''' either side are seen by both.
    ''' </summary>
    Public Property ListOfRequestedConsumption() As List(Of frmJUST868_ManageInstall.CConsumption)
        Get
            Return m_listOfRequestedConsumption
        End Get
        Set(ByVal value As List(Of frmJUST868_ManageInstall.CConsumption))
            m_listOfRequestedConsumption = value
        End Set
    End Property

    Public Property AvoidBackupOldConfig() As Boolean
        Get
            Return m_boAvoidBackupOldConfig
        End Get
        Set(ByVal value As Boolean)
            ' The checkbox is updated together with the field, so setting this before
            ' InitializeComponent has run would hit a control that is still Nothing.
            m_boAvoidBackupOldConfig = value
            chkAvoidBackupOldConfig.Checked = value
        End Set
    End Property

    Public Property AvoidEraseHistoryTable() As Boolean
        Get
            Return m_boAvoidCleanHystoryTable
        End Get
        Set(ByVal value As Boolean)
            m_boAvoidCleanHystoryTable = value
            chkAvoidCleanHystoryTable.Checked = value
        End Set
    End Property

    Public Property AvoidCheckNewConfig() As Boolean
        Get
            Return m_boAvoidCheckNewConfig
        End Get
        Set(ByVal value As Boolean)
            m_boAvoidCheckNewConfig = value
            chkAvoidCheckNewConfig.Checked = value
        End Set
    End Property

    Public Property OnlyDonwloadConsumption() As Boolean
        Get
            Return m_boOnlyDownloadConsumption
        End Get
        Set(ByVal value As Boolean)
            m_boOnlyDownloadConsumption = value
        End Set
    End Property

    Public Property ProbabilyConfigured() As Boolean
        Get
            Return m_boProbablyConfigured
        End Get
        Set(ByVal value As Boolean)
            m_boProbablyConfigured = value
        End Set
    End Property

    ''' <summary>
    ''' This overload passes False for both modes, so building the form this way switches the
    ''' superuser and debug flags off.
    ''' </summary>
    Public Sub New(ByRef caller As Form, Optional ByVal brand As CDevice.brand = Nothing)
        Me.InitializeComponent()
        m_Brand = brand
        Me.InitialiseForm(caller, False, False)
    End Sub

    Public Sub New(ByRef caller As Form, ByVal MODE_SUPERUSER As Boolean, ByVal MODE_DEBUG As Boolean, Optional ByVal brand As CDevice.brand = Nothing)
        Me.InitializeComponent()
        m_Brand = brand
        Me.InitialiseForm(caller, MODE_SUPERUSER, MODE_DEBUG)
    End Sub

    ''' <summary>
    ''' The flags are assigned before the interface is created so that CInterfaces receives the new
    ''' values; register initialisation and handler wiring follow.
    ''' </summary>
    Private Function InitialiseForm(ByRef caller As Form, ByVal MODE_SUPERUSER As Boolean, ByVal MODE_DEBUG As Boolean) As Boolean
        m_caller = caller
        g_MODE_DEBUG = MODE_DEBUG
        g_MODE_SUPERUSER = MODE_SUPERUSER


        ' Replaces the instance made by the field initializer, which was built with whatever flag
        ' values held before this call.
        m_CInterface = New CInterfaces(g_MODE_SUPERUSER, g_MODE_DEBUG, e_BRAND.TORLATRA.ToString, False)

        '' Init register structures ''
        CInitRegister.InitRegisters()

        ' Received packets go to onRxDataPacketFunction_Marshal, and each executed command
        ' triggers OnEventsRefreshReadProgressBar. These handlers are attached only to this
        ' instance, so a later reassignment of m_CInterface would leave them on the old object.
        AddHandler m_CInterface.onRxDataPacket, AddressOf onRxDataPacketFunction_Marshal
        AddHandler m_CInterface.ExecutedNewTC, AddressOf OnEventsRefreshReadProgressBar

    End Function

    Public Property RadioConnectionPowerLevel() As Integer
        Set(ByVal value As Integer)
            m_RadioPowerLevel = value
        End Set
        Get
            Return m_RadioPowerLevel
        End Get
    End Property
    Public Property ForceFactoryRestore() As Boolean
        Get
            Return m_boForceFactoryRestore
        End Get
        Set(ByVal value As Boolean)
            m_boForceFactoryRestore = value
        End Set
    End Property

    ''' <summary>
    ''' Setting a folder also creates it when it is missing, including any intermediate folders. An
    ''' empty path makes CreateDirectory throw an ArgumentException.
    ''' </summary>
    Public Property DefaultDataFolder() As String
        Get
            Return m_strArchivePath
        End Get
        Set(ByVal value As String)
            m_strArchivePath = value

            If Not Directory.Exists(m_strArchivePath) Then
                Directory.CreateDirectory(m_strArchivePath)
            End If
        End Set
    End Property

    ReadOnly Property StopByUser() As Boolean
        Get
            Return m_stopByUser
        End Get
    End Property
    Public Property ShowTopBar() As Boolean
        Get

            Return m_AllowShowTopBar
        End Get
        Set(ByVal ShowVal As Boolean)
            m_AllowShowTopBar = ShowVal
        End Set
    End Property

    Public Property ShowMinimalPannel() As Boolean
        Get
            Return m_ShowMinimalPannel
        End Get
        Set(ByVal value As Boolean)
            m_ShowMinimalPannel = value
        End Set
    End Property

    Public Property ActivateSummerProtection() As Boolean
        Get
            Return m_boActivateSummerProtection
        End Get
        Set(ByVal value As Boolean)
            m_boActivateSummerProtection = value
        End Set
    End Property
    Public Property ForceHeatConsumptionOnDisplay() As e_DISPLAY_UPDATE_MODE
        Get
            Return m_UpdateHeatConsumption
        End Get
        Set(ByVal value As e_DISPLAY_UPDATE_MODE)
            m_UpdateHeatConsumption = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes only the stInputInfo part of the installation record; the descriptor and
    ''' the execution date are left untouched.
    ''' </summary>
    Public Property InstallationInfo() As CDeviceJUST868.t_JUST868_CONFIG_INFO
        Get
            Return m_stDeviceInstallInfo.stInputInfo
        End Get
        Set(ByVal stInstallinfo As CDeviceJUST868.t_JUST868_CONFIG_INFO)
            m_stDeviceInstallInfo.stInputInfo = stInstallinfo
        End Set
    End Property

    Public ReadOnly Property AllInstallationInfo() As CDeviceJUST868.t_JUST868_INSTALLATION
        Get
            Return m_stDeviceInstallInfo
        End Get
    End Property

    ''' <summary>
    ''' The getter reads the descriptor's serial, while the setter only fills the text box, so
    ''' reading right after setting returns the descriptor value, not the one just set.
    ''' </summary>
    Public Property SerialNumber() As String
        Get

            Return m_stDeviceInstallInfo.stDeviceDescriptor.SerialNumber
        End Get

        Set(ByVal value As String)
            txtWORSerialNumber.Text = value
        End Set
    End Property

    Public ReadOnly Property InstallationDate() As DateTime
        Get
            InstallationDate = m_stDeviceInstallInfo.daExecutionDate
        End Get

    End Property

    Public Property ExecuteAutomaticInstall() As Boolean
        Get
            Return m_ExecuteAutomaticInstall
        End Get
        Set(ByVal value As Boolean)
            m_ExecuteAutomaticInstall = value
        End Set
    End Property

    Public Property HideUserErrorMessages() As Boolean
        Get
            Return m_boHideUserErrorMessages
        End Get
        Set(ByVal value As Boolean)
            m_boHideUserErrorMessages = value
        End Set
    End Property

    Public Property HideInternalMessages() As Boolean
        Get
            Return m_boHideInternalMessages
        End Get
        Set(ByVal value As Boolean)
            m_boHideInternalMessages = value
        End Set
    End Property

    Public Property ShowWakeupInfoPannel() As Boolean
        Get
            ' WinForms reports Visible as False when any parent control is hidden, so this can
            ' read False even after being set to True.
            Return Me.grpRadioWakeupRadioInfo.Visible
        End Get
        Set(ByVal value As Boolean)
            ' Enable/disable display of the wake-up info panel'
            Me.grpRadioWakeupRadioInfo.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' A fresh default configuration is built on every read, so a caller can change the result
    ''' without affecting later reads.
    ''' </summary>
    Public ReadOnly Property NewInstallInfo() As CDeviceJUST868.t_JUST868_CONFIG_INFO
        Get
            Dim st_new_config As CDeviceJUST868.t_JUST868_CONFIG_INFO = New CDeviceJUST868.t_JUST868_CONFIG_INFO

            st_new_config.RTU_UTEN = ""
            st_new_config.RTU_IDENT = ""
            st_new_config.u16RTUidx = 0

            st_new_config.EXP = 1.3F
            st_new_config.Kc1 = 1.0F
            st_new_config.Kc2 = 1.0F
            st_new_config.Cover = False
            st_new_config.Betac1 = 1.0F
            st_new_config.Betac2 = 1.0F
            st_new_config.Kq60 = 1000.0F

            st_new_config.RADIO1_CH = 1
            st_new_config.RADIO1_DEST = 4096
            st_new_config.RADIO1_MY = 12288
            st_new_config.RADIO1_NA = 165
            st_new_config.RADIO1_PWR = 8

            st_new_config.RTU_REG = 255
            st_new_config.RTU_Slot = 255
            st_new_config.ESE_G = 21
            st_new_config.ESE_M = 7

            st_new_config.CODICE_INST = "    "

            ' Stores the current local time as text in the current culture's default date format.
            st_new_config.INST_DATE = Now.ToString

            st_new_config.au8BuildingPassword = ""
            st_new_config.boActivateTamperProtection = False
            st_new_config.boWriteBuildingPassword = False
            st_new_config.ePrincipleMode = CDeviceJUST868.e_METERING_PRINCIPLE.DEFAULT_MODE

            st_new_config.HEAT_stSum = 65535
            st_new_config.HEAT_stWint = 65535

            st_new_config.C1comp_TRcorr = New List(Of CDeviceJUST868.t_C1comp_TRcorr)
            Dim cur_C1comp_TRcorr As CDeviceJUST868.t_C1comp_TRcorr = New CDeviceJUST868.t_C1comp_TRcorr

            st_new_config.C1comp_TRcorrMode = CDeviceJUST868.E_C1CompMode.NONE
            ' Adds one entry per element of DEFAULT_C1COMP_TR and pairs each one with
            ' DEFAULT_C1COMP_TRerr at the same index, so the error table must be at least as long
            ' or the indexing throws.
            For N As Integer = 0 To CDeviceJUST868.DEFAULT_C1COMP_TR.Length - 1
                cur_C1comp_TRcorr.fTR = CDeviceJUST868.DEFAULT_C1COMP_TR(N)
                cur_C1comp_TRcorr.fTRerr = CDeviceJUST868.DEFAULT_C1COMP_TRerr(N)
                st_new_config.C1comp_TRcorr.Add(cur_C1comp_TRcorr)
            Next

            st_new_config.HeatConsumptionOnDisplay = 0
            st_new_config.u16MaskInvalidCBIT = 65535


            ' A value of zero in all four wake-up fields means the defaults described in these
            ' comments apply.
            st_new_config.uAwakeningHH = 0  ' Awakening-time of the device, HH field in 24-hr format (default no-awakening)'
            st_new_config.uSleepyHH = 0  ' Sleep-time of the device, HH field in 24-hr format (default no-sleepy)'
            st_new_config.uNumAwakeningDDs = 0  ' Number of DD (days) spacing between awakening cycles (default every-day)'
            st_new_config.uSleepyDD = 0  ' Day of the month (DD) in which the device enters sleep-mode, or DD=0 (default every-month)'

            NewInstallInfo = st_new_config
        End Get
    End Property

    Public Property AllowEdit() As Boolean
        Get
            Return tlbuttEdit.Visible
        End Get
        Set(ByVal Value As Boolean)
            tlbuttEdit.Visible = Value
        End Set
    End Property
    Public Property AllowShowLog() As Boolean
        Get
            Return tsbShowLog.Visible
        End Get
        Set(ByVal AllowShowLog As Boolean)
            ' Outside debug mode the log button stays hidden whatever is requested, and the getter
            ' reports that actual visibility.
            If (g_MODE_DEBUG) Then
                tsbShowLog.Visible = AllowShowLog
            Else
                tsbShowLog.Visible = False
            End If

        End Set
    End Property

    Public Property AllowShowArchive() As Boolean
        Get
            Return tlbuttOpenArchieve.Visible
        End Get
        Set(ByVal AllowShowArchive As Boolean)
            tlbuttOpenArchieve.Visible = AllowShowArchive
        End Set
    End Property

    Public ReadOnly Property GetInstallationStatus() As Boolean
        Get
            GetInstallationStatus = m_boInstallationStatus
        End Get
    End Property


    Public ReadOnly Property DeviceModel() As String
        Get

            ' The model name is resolved from the descriptor's family, type and model codes, with
            ' 0 passed as the last argument.
            DeviceModel = CDevice.GetModelNameFromDTF(m_stDeviceInstallInfo.stDeviceDescriptor.DeviceFamily, m_stDeviceInstallInfo.stDeviceDescriptor.DeviceType, m_stDeviceInstallInfo.stDeviceDescriptor.DeviceModel, 0)
        End Get

    End Property

    Public ReadOnly Property DeviceFirmwareVersion() As String
        Get
            Dim outstring As String = ""

            ' Joins version, revision and patch with dots and adds the board version in brackets;
            ' for example 2, 1, 5 and board 3 give "2.1.5 (3)".
            outstring = m_stDeviceInstallInfo.stDeviceDescriptor.FW_Ver.ToString + "." + m_stDeviceInstallInfo.stDeviceDescriptor.FW_Rev.ToString + "." + m_stDeviceInstallInfo.stDeviceDescriptor.FW_Pacth.ToString + " (" + m_stDeviceInstallInfo.stDeviceDescriptor.BoardVersion.ToString + ")"
            Return outstring
        End Get
    End Property
End Class
