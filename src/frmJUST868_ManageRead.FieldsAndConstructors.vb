' Holds the state and entry points of the form that runs a full reading of a JUST868 device for
' the GIUSTO or PERRY_LORVOBEX brand. Callers pick the brand and debug or superuser modes through
' the constructors, then set reading options through the write-only flags and the serial number,
' pan, channel and password properties. Each constructor opens a new numbered session in the
' registry, starts a session log file, creates the communication interface and hooks its packet
' and progress events. The outcome comes back through CauseOfFailure, the communication error
' count, m_CalendarMeasures and GetReadingDict.
Imports System.Windows.Forms
Imports CSeCommons
Imports SEUTILS
Imports System.IO
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports CSeCommons.CInterfaces
Imports ELSALIN.ELSALIN_globals
Imports ELSALIN.ELSALIN_BOReport_Common_globals
Imports ELSALIN.CDeviceJUST868

Imports ELSALIN.ELSALIN_Upgrade


Partial Public Class frmJUST868_ManageRead
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaced by a new instance in both constructors, which then attach the packet and progress
    ''' handlers to that new instance.
    ''' </summary>
    Private WithEvents m_CInterface As CInterfaces = New CInterfaces(ELSALIN_globals.g_MODE_SUPERUSER, ELSALIN_globals.g_MODE_DEBUG, e_BRAND.SAVE_ENERGY.ToString, False)
    ''' <summary>
    ''' Default brand, overwritten by the brand argument of either constructor or by setPERRY_BRand.
    ''' </summary>
    Dim m_Brand As CDevice.brand = CSeCommons.CDevice.brand.GIUSTO
    Public m_strArchivePath As String = String.Empty
    Public m_ApplicationName As String = String.Empty

    Dim m_oDeviceJUST868 As CDeviceJUST868 = New CDeviceJUST868(Nothing)
    Dim m_dtJUST_config As New DataTable
    Dim m_boForceInterface As Boolean = False
    Dim m_boNotRealign As Boolean = False
    Dim m_boNotRealignByCaller As Boolean = False
    Dim m_boHideInternalMessages As Boolean = False
    Dim m_stopByUser As Boolean = False
    ''' <summary>
    ''' Public and handed out as the list itself, so the caller sees entries as they are added.
    ''' </summary>
    Public m_CalendarMeasures As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY) = New List(Of t_JUST_READ_OUTPUT_ENTRY)
    Dim m_boReadStatus As Boolean = False

    Dim m_InterfaceDefaultPort As String = ""
    Dim m_ExecuteAutomaticRead As Boolean = False
    Dim m_ExecuteMultipleRead As Boolean = False
    Dim m_fineLetture As Boolean = False


    ''' <summary>
    ''' Starts True; the flag for stopping a read by the user is the separate m_stopByUser.
    ''' </summary>
    Dim m_StopReadingThreadActive As Boolean = True


    Dim m_boDownloadDebugFailure As Boolean = False

    Dim m_notAllowUnparaReading As Boolean = False
    Dim m_notAllowUnitReading As Boolean = False

    Dim m_causeOfFailure As e_CauseOfReadFailure = e_CauseOfReadFailure.NO_ONE
    Dim m_GIUSTO_READ_PROCEDURE_CommunicationError As Integer = 0

    Dim m_RadioPowerLevel As Integer = 8

    Dim m_boFoceNewDeviceDate As Boolean = False


    Dim m_OptionalFilename As String = ""

    Dim m_CloseAfterAction As Boolean = False
    Dim m_AllowDateWhenDeviationIsToBig As Boolean = False
    ''' <summary>
    ''' 2880 minutes is 48 hours.
    ''' </summary>
    Dim m_NumberOfMinsToChangeDate As Double = 2880

    ''' <summary>
    ''' Writes the same value to both flags, so m_boNotRealignByCaller keeps what the caller asked
    ''' for as a separate record from the working flag m_boNotRealign.
    ''' </summary>
    Public WriteOnly Property NotRealign() As Boolean
        Set(ByVal value As Boolean)
            m_boNotRealign = value
            m_boNotRealignByCaller = value
        End Set
    End Property

    Public ReadOnly Property GIUSTO_READ_PROCEDURE_CommunicationError As Integer
        Get
            Return m_GIUSTO_READ_PROCEDURE_CommunicationError
        End Get
    End Property

    Public WriteOnly Property notAllowUnparaReading() As Boolean
        Set(ByVal value As Boolean)
            m_notAllowUnparaReading = value
        End Set
    End Property

    Public WriteOnly Property notAllowUnitReading() As Boolean
        Set(ByVal value As Boolean)
            m_notAllowUnitReading = value
        End Set
    End Property

    ''' <summary>
    ''' Changes only the brand; the archive path and application name chosen in the constructor stay
    ''' as they were.
    ''' </summary>
    Public Sub setPERRY_BRand()
        m_Brand = CDevice.brand.PERRY_LORVOBEX
    End Sub

    Public ReadOnly Property CauseOfFailure() As e_CauseOfReadFailure
        Get
            Return m_causeOfFailure
        End Get
    End Property

    Public Property DownloadDebugFailure() As Boolean
        Get
            Return m_boDownloadDebugFailure
        End Get
        Set(ByVal value As Boolean)
            m_boDownloadDebugFailure = value
        End Set
    End Property

    ''' <summary>
    ''' Stores and returns the list reference itself, so later changes the caller makes to the list
    ''' are seen by the form.
    ''' </summary>
    Public Property SerialNumbers() As List(Of String)
        Set(ByVal value As List(Of String))
            m_serialNumbers = value

        End Set
        Get
            Return m_serialNumbers
        End Get
    End Property

    Public Property PanId() As String
        Set(ByVal value As String)
            m_panId = value

        End Set
        Get
            Return m_panId
        End Get
    End Property

    Public Property ChId() As String
        Set(ByVal value As String)
            m_chId = value

        End Set
        Get
            Return m_chId
        End Get
    End Property

    Public Property BuildingPsw() As String
        Set(ByVal value As String)
            m_buildPsw = value

        End Set
        Get
            Return m_buildPsw
        End Get
    End Property

    ''' <summary>
    ''' Returns the dictionary object itself rather than a copy, so callers can read or change
    ''' entries directly.
    ''' </summary>
    Public ReadOnly Property GetReadingDict() As Dictionary(Of String, t_ADVANCED_READING)
        Get
            Return m_listAdvancedReadings
        End Get
    End Property


    ''' <summary>
    ''' Forces debug and superuser modes off in the shared globals, unlike the other constructor,
    ''' which takes both from its arguments.
    ''' </summary>
    Public Sub New(ByRef caller As Windows.Forms.Form, Optional brand As CDevice.brand = CDevice.brand.GIUSTO)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        m_Brand = brand
        ' Only PERRY_LORVOBEX uses its own archive folder and title. Every other brand value falls
        ' back to the GIUSTO folder and title.
        If (m_Brand = CDevice.brand.PERRY_LORVOBEX) Then

            m_strArchivePath = System.IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(brand), "CONTO_READ")
            m_ApplicationName = ml_string(1718, "CONTO Lettura Completa")
        Else
            m_strArchivePath = System.IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(CDevice.brand.GIUSTO), "GIUSTO_READ")
            m_ApplicationName = ml_string(999, "GIUSTO Lettura Completa")

        End If

        ' Repeats the brand choice above with the same inputs, so the result is the same as after
        ' the first block.
        If (m_Brand = CDevice.brand.PERRY_LORVOBEX) Then

            m_strArchivePath = System.IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(brand), "CONTO_READ")
            m_ApplicationName = ml_string(1718, "CONTO Lettura Completa")
        Else
            m_strArchivePath = System.IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(CDevice.brand.GIUSTO), "GIUSTO_READ")
            m_ApplicationName = ml_string(999, "GIUSTO Lettura Completa")

        End If

        m_caller = caller

        ' These globals are shared across the program, so creating this form resets the modes for
        ' every other user of them.
        ELSALIN_globals.g_MODE_DEBUG = False
        ELSALIN_globals.g_MODE_SUPERUSER = False

        ' Built after the globals are set, so the interface gets the modes just chosen rather than
        ' those in effect when the field was declared.
        m_CInterface = New CInterfaces(ELSALIN_globals.g_MODE_SUPERUSER, ELSALIN_globals.g_MODE_DEBUG, e_BRAND.SAVE_ENERGY.ToString, False)

        Dim oCRTUDeviceManager As CRTUDeviceManager = New CRTUDeviceManager


        CInitRegister.InitRegisters()
        ' Val turns non-numeric registry text into 0, so the session number then starts at 1. The
        ' incremented value is written back at once, so each form gets the next number, for
        ' example 41 becomes 42.
        m_CurrentSession = Val(CRegistry.GetValue(CRegistry.ERegistry.CurrentSession))
        m_CurrentSession += 1
        CRegistry.SetValue(CRegistry.ERegistry.CurrentSession, m_CurrentSession.ToString)
        oCRTUDeviceManager.CheckArchiveFolders()

        ' The session number is padded to four digits and followed by the current time, so session
        ' 42 gives a name beginning "log_0042_" in the default data folder.
        m_CurrentLogFile = System.IO.Path.Combine(DefaultDataFolder, "log_" + m_CurrentSession.ToString("0000") + "_" + GetCurrentDate.ToString("yyyyMMdd_HHmmss") + ".log")
        ' When that name already exists, a second timestamp and ".log" are appended, and any file
        ' with the new name is deleted before logging starts.
        If (System.IO.File.Exists(m_CurrentLogFile)) Then
            m_CurrentLogFile = m_CurrentLogFile + GetCurrentDate.ToString("2.yyyyMMdd_HHmmss") & ".log"
            System.IO.File.Delete(m_CurrentLogFile)
        End If


        ' The global trace log and the interface's own trace both write to the same session file.
        ELSALIN_globals.g_CTraceLog.SetLogFilename = m_CurrentLogFile
        ELSALIN_globals.g_CTraceLog.LogOnFile = True
        ELSALIN_globals.g_CTraceLog.EnableLogging = True

        m_CInterface.TraceLogConfiguration(m_CurrentLogFile, True, True)


        ' A registry value equal to UNKNOWN means no interface is forced; any other value turns
        ' forcing on.
        m_ForcedInterface = Val(CRegistry.GetValue(CRegistry.ERegistry.ForceCIInterface))

        If m_ForcedInterface = CInterfaces.t_INTERFACE_PORT.UNKNOWN Then
            m_boForceInterface = False
        Else
            m_boForceInterface = True
        End If

        ' Attached to the instance created in this constructor, so received packets and executed
        ' commands reach this form.
        AddHandler m_CInterface.onRxDataPacket, AddressOf onRxDataPacketFunction_Marshal
        AddHandler m_CInterface.ExecutedNewTC, AddressOf OnEventsRefreshReadProgressBar
    End Sub


    ''' <summary>
    ''' Sets the brand, archive path and application name before InitializeComponent, the reverse of
    ''' the other constructor; the remaining steps are the same apart from the debug and superuser
    ''' modes.
    ''' </summary>
    Public Sub New(ByRef caller As Windows.Forms.Form, ByVal MODE_SUPERUSER As Boolean, ByVal MODE_DEBUG As Boolean, Optional brand As CDevice.brand = CDevice.brand.GIUSTO)
        m_Brand = brand
        If (m_Brand = CDevice.brand.PERRY_LORVOBEX) Then
            m_strArchivePath = System.IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(m_Brand), "CONTO_READ")
            m_ApplicationName = ml_string(1718, "CONTO Lettura Completa")

        Else
            m_strArchivePath = System.IO.Path.Combine(ELSALIN_globals.GetArchiveDirectory(CDevice.brand.GIUSTO), "GIUSTO_READ")
            m_ApplicationName = ml_string(999, "GIUSTO Lettura Completa")

        End If
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_caller = caller

        ' Unlike the other constructor, the caller's mode choices are written to the shared
        ' globals, and the interface created below takes them from there.
        ELSALIN_globals.g_MODE_DEBUG = MODE_DEBUG
        ELSALIN_globals.g_MODE_SUPERUSER = MODE_SUPERUSER

        m_CInterface = New CInterfaces(ELSALIN_globals.g_MODE_SUPERUSER, ELSALIN_globals.g_MODE_DEBUG, e_BRAND.SAVE_ENERGY.ToString, False)

        Dim oCRTUDeviceManager As CRTUDeviceManager = New CRTUDeviceManager


        CInitRegister.InitRegisters()
        m_CurrentSession = Val(CRegistry.GetValue(CRegistry.ERegistry.CurrentSession))
        m_CurrentSession += 1
        CRegistry.SetValue(CRegistry.ERegistry.CurrentSession, m_CurrentSession.ToString)
        oCRTUDeviceManager.CheckArchiveFolders()

        m_CurrentLogFile = System.IO.Path.Combine(DefaultDataFolder, "log_" + m_CurrentSession.ToString("0000") + "_" + GetCurrentDate.ToString("yyyyMMdd_HHmmss") + ".log")
        ' Same name clash handling as in the other constructor: a second timestamp is appended and
        ' any existing file with that name is deleted.
        If (System.IO.File.Exists(m_CurrentLogFile)) Then
            m_CurrentLogFile = m_CurrentLogFile + GetCurrentDate.ToString("2.yyyyMMdd_HHmmss") & ".log"
            System.IO.File.Delete(m_CurrentLogFile)
        End If


        ELSALIN_globals.g_CTraceLog.SetLogFilename = m_CurrentLogFile
        ELSALIN_globals.g_CTraceLog.LogOnFile = True
        ELSALIN_globals.g_CTraceLog.EnableLogging = True

        m_CInterface.TraceLogConfiguration(m_CurrentLogFile, True, True)


        m_ForcedInterface = Val(CRegistry.GetValue(CRegistry.ERegistry.ForceCIInterface))

        If m_ForcedInterface = CInterfaces.t_INTERFACE_PORT.UNKNOWN Then
            m_boForceInterface = False
        Else
            m_boForceInterface = True
        End If

        AddHandler m_CInterface.onRxDataPacket, AddressOf onRxDataPacketFunction_Marshal
        AddHandler m_CInterface.ExecutedNewTC, AddressOf OnEventsRefreshReadProgressBar
    End Sub

End Class
