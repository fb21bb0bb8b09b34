' Declares the nested data types of the walk-by-floor form. A building is a tree (stairs, then
' floors, then flats, then devices) with network settings, device tables and reading sessions.
' Each session has reading positions, each position has wake-up actions, and each action holds
' device read entries. Every type is marked Serializable so .NET serialization can persist it.
' Most list fields are reference types inside structures, so a copied structure shares its lists
' with the original.
Imports System.Windows.Forms
Imports CSEcommons.Log
Imports System.Drawing
Imports System.Data.OleDb
Imports System.Drawing.Image

Partial Public Class frmGIUSTO_WalkByFloor
#Region "Private Structs"
    ''' <summary>
    ''' Groups three integer counters; no shown code reads or writes them.
    ''' </summary>
    <Serializable()> _
     Private Structure T_SESSION_KEY
        Public Session As Integer
        Public Position As Integer
        Public Actions As Integer
    End Structure

    <Serializable()> _
    Public Structure t_SINGLE_WAKEUP_ENTRY
        Public Key As Integer
        Public NodeID_Start As Integer
        Public NodeID_End As Integer
        ''' <summary>
        ''' Nothing until assigned; copying this structure copies only the reference, so both copies
        ''' add to the same list.
        ''' </summary>
        Public astItems As List(Of t_DEVICE_READ_ENTRY)
    End Structure

#End Region

#Region "Public Structs"

    ''' <summary>
    ''' Pairs one serial number with its consumption requests. The constructor creates the list, so
    ''' Add works without prior setup unless the field is later set to Nothing.
    ''' </summary>
    <Serializable()> _
    Public Class CListOfRequestedConsumptionForSN
        Public SN As String
        Public ListOfRequestedConsumption As List(Of frmJUST868_ManageInstall.CConsumption)
        Public Sub New()
            ListOfRequestedConsumption = New List(Of frmJUST868_ManageInstall.CConsumption)
        End Sub

        Public Sub Add(ByVal c As frmJUST868_ManageInstall.CConsumption)
            Me.ListOfRequestedConsumption.Add(c)
        End Sub
    End Class
    <Serializable()> _
    Public Class CListOfRequestedConsumption
        Public ListOfRequestedConsumption As List(Of CListOfRequestedConsumptionForSN)
        Public Sub New()
            Me.ListOfRequestedConsumption = New List(Of CListOfRequestedConsumptionForSN)
        End Sub
        Public Sub Add(ByVal nr As CListOfRequestedConsumptionForSN)
            Me.ListOfRequestedConsumption.Add(nr)
        End Sub

        ''' <summary>
        ''' Linear scan that returns the first entry whose SN matches. The returned list is the
        ''' stored one, so edits to it persist. When nothing matches, a new empty list is returned
        ''' but not stored, so items added to it are lost.
        ''' </summary>
        Public Function GetListOfRequestedConsumption(ByVal SN As String) As List(Of frmJUST868_ManageInstall.CConsumption)
            Dim iidx As Integer
            For iidx = 0 To Me.ListOfRequestedConsumption.Count - 1
                If (Me.ListOfRequestedConsumption.Item(iidx).SN = SN) Then
                    Return Me.ListOfRequestedConsumption.Item(iidx).ListOfRequestedConsumption
                End If
            Next
            Return New List(Of frmJUST868_ManageInstall.CConsumption)
        End Function

        ''' <summary>
        ''' Walks backwards so RemoveAt cannot shift entries not yet visited. Each replacement is
        ''' appended past the current index and is never revisited. Example: [A,B,A] updated for A
        ''' becomes [B,A',A''], with both copies sharing newvalue. Updated entries move to the end.
        ''' An absent SN adds nothing, yet the result is always True.
        ''' </summary>
        Public Function UpdateListOfRequestedConsumption(ByVal SN As String, ByVal newvalue As List(Of frmJUST868_ManageInstall.CConsumption)) As Boolean
            Dim iidx As Integer
            For iidx = Me.ListOfRequestedConsumption.Count - 1 To 0 Step -1
                If (Me.ListOfRequestedConsumption.Item(iidx).SN = SN) Then
                    Me.ListOfRequestedConsumption.RemoveAt(iidx)
                    Dim nr As CListOfRequestedConsumptionForSN = New CListOfRequestedConsumptionForSN
                    nr.SN = SN
                    nr.ListOfRequestedConsumption = newvalue
                    Me.ListOfRequestedConsumption.Add(nr)
                End If
            Next
            Return True
        End Function
    End Class

    ''' <summary>
    ''' AcquisitionMode selects the wake-up mode, and Param1 and Param2 are stored as single bytes
    ''' (0 to 255).
    ''' </summary>
    <Serializable()> _
    Public Structure t_READING_POSITION_ENTRY
        Public AcquisitionMode As CDeviceJUST868.e_WAKEUP_SYNCH_DELAY_TM_TYPE
        Public Param1 As Byte
        Public Param2 As Byte
        Public stWakeupActions As List(Of t_SINGLE_WAKEUP_ENTRY)
        Public Note As String
    End Structure

    ''' <summary>
    ''' One reading session: installer, date and title, plus the ordered list of positions visited.
    ''' </summary>
    <Serializable()> _
    Public Structure t_CONDO_READING_ENTRY
        Public Key As Integer
        Public InstallerCode As String
        Public SessionDate As Date
        Public Title As String
        Public Note As String
        Public stReadingPositions As List(Of t_READING_POSITION_ENTRY)
    End Structure

    <Serializable()> _
    Public Structure t_BUILDING_NETWORK_INFO
        ''' <summary>
        ''' UInt16 fields hold 0 to 65535, and u8Ch holds 0 to 255.
        ''' </summary>
        Public u16Pan As UInt16
        Public u8Ch As Byte
        Public u16BaseID As UInt16

        Public PreampleWakeUpMillisec As Integer
        Public RadioPowerLevel As Byte

        Public u16DestinationAddr As UInt16
        Public BuildingPassword As String

        Public ResetDate As DateTime
        Public ActivateSummerProtection As Boolean
        Public Summer_StartDate As DateTime
        Public Summer_EndDate As DateTime
    End Structure

    ''' <summary>
    ''' Dim inside a Structure declares Public fields, so every member here is accessible from
    ''' outside.
    ''' </summary>
    <Serializable()> _
    Public Structure t_DEVICE_STATUS_LIST_ENTRY
        Dim daAcquistionTime As Date
        Dim RSSI As Integer
        Dim LQI As Integer
        Dim u16SeqCntr As Integer
        Dim u16SrcNodeId As UInt16
        Dim daDeviceTime As Date
        Dim stConsumptionRead As CDeviceJUST868.t_JUST868_STATUS
        Dim stMetering As CDeviceJUST868.t_JUST868_METERING_STATUS
        Dim stPeriod As CDeviceJUST868.t_WAKEUP_PERIODIC_CONSUMPTION
        Dim stDaily As CDeviceJUST868.t_WAKUP_DAILY_CONSUMPTION
        Dim stPeriodicTM As CDeviceJUST868.t_WAKEUP_PERIODIC_TM
    End Structure

    ''' <summary>
    ''' Shares its header fields with t_DEVICE_STATUS_LIST_ENTRY but carries the periodic
    ''' consumption entry and monthly measures instead of the wake-up payloads.
    ''' </summary>
    <Serializable()> _
    Public Structure t_DEVICE_READ_ENTRY
        Dim daAcquistionTime As Date
        Dim RSSI As Integer
        Dim LQI As Integer
        Dim u16SeqCntr As Integer
        Dim u16SrcNodeId As UInt16
        Dim daDeviceTime As Date
        Dim stConsumptionRead As CDeviceJUST868.t_JUST868_STATUS
        Dim stMetering As CDeviceJUST868.t_JUST868_METERING_STATUS
        Dim stPeriodicConsumption As CDeviceJUST868.t_PERIODIC_CONSUMPTION_ENTRY
        Dim ListOfMontlyMeasures As List(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)
    End Structure
#End Region

#Region "Private Structs"
    ''' <summary>
    ''' Lista delle letture di un dispositivo giusto.
    ''' </summary>
    <Serializable()> _
    Private Structure t_LETTURE
        ''' <summary>
        ''' A SortedList keeps readings ordered by string key, so "10" sorts before "9". Adding an
        ''' existing key throws an ArgumentException.
        ''' </summary>
        Public measures As SortedList(Of String, t_DEVICE_READ_ENTRY)
    End Structure

#End Region

#Region "Condo"
    <Serializable()> _
    Public Structure T_RIPARTITORE_ENTRY
        Dim SerialNumber As String
        Dim Locale As String
    End Structure

    <Serializable()> _
    Public Structure T_TOTOLOGY_ALLOGGIO
        Dim FlatName As String
        ''' <summary>
        ''' Like every List field in this tree, this starts as Nothing in a new structure and must
        ''' be created before Add.
        ''' </summary>
        Dim stRepeater As List(Of T_RIPARTITORE_ENTRY)
    End Structure

    ''' <summary>
    ''' Plain counters with no shown code that keeps them consistent with each other.
    ''' </summary>
    <Serializable()> _
    Public Structure T_STATISTIC
        Dim Expected As Integer
        Dim Missing As Integer
        Dim Read As Integer
        Dim Failures As Integer
        Dim FailuresButOperative As Integer
        Dim Parametrizzed As Integer
    End Structure

    <Serializable()> _
    Public Structure T_TOTOLOGY_FLOOR
        Dim floor As Integer
        Dim Alloggio As List(Of T_TOTOLOGY_ALLOGGIO)
        Dim stStatistics As T_STATISTIC
    End Structure

    <Serializable()> _
    Public Structure T_TOPOLOGY_STAIR
        Dim stair As String
        Dim stFloor As List(Of T_TOTOLOGY_FLOOR)
    End Structure

    <Serializable()> _
    Public Structure T_CONDO
        Dim CondoName As String
        Dim CondoAddress As String
        Dim stNetworkInfo As t_BUILDING_NETWORK_INFO
        Dim stStairs As List(Of T_TOPOLOGY_STAIR)
        Dim FloorMin As Integer
        Dim FloorMax As Integer
        Dim dt_DeviceList As DataTable
        Dim dt_ApartmentList As DataTable
        Dim dsBuilding As DataSet
        Dim daLastQueuedDate As Date
        Dim stCondoReading As List(Of t_CONDO_READING_ENTRY)

        ''' <summary>
        ''' A class reference, so copies of T_CONDO share one request list; it is Nothing until
        ''' assigned.
        ''' </summary>
        Dim ListOfRequestedConsumption As CListOfRequestedConsumption
        Dim iNumMesiPassati As Integer
    End Structure
#End Region


    ''' <summary>
    ''' Values 6 to 9 and 11 to 19 have no name, but casting those integers to e_USAGE still
    ''' succeeds without error.
    ''' </summary>
    <Serializable()> _
    Public Enum e_USAGE
        BUILDING_GENERIC = 0
        BUILDING_READ = 1
        BUILDING_CHECK_MANUMISSION = 2
        BUILIDNG_ENABLE_PROTECTION = 3
        BUILDING_FULL_COMMISSING = 4
        BUILDING_FULL_COMMISSING_NO_ACTIVATION = 5
        RETURN_OLD_CONSUMPTION = 10
        UNPARA_CONSUMPTIONS = 20
    End Enum

    ''' <summary>
    ''' Two-state flag for the acquisition loop.
    ''' </summary>
    <Serializable()> _
    Private Enum e_AQUISITION_STATUS
        STOPPED = 0
        RUNNING = 1
    End Enum


End Class
