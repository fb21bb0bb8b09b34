' Holds helper types for the JUST868 install form and a click handler for the WMBUS transmission
' settings of the device's GIUSTO_100N2 input block. The handler checks whether the stored WMBUS
' schedule is entirely zero and, if so, fills in a default schedule and key. It then opens the
' settings dialog on that data. The dialog's edited result replaces the block only when the user
' confirms.
Imports ELSALIN.CDeviceJUST868
Imports CSeCommons
Imports CSeCommons.CConstants
Imports System.Drawing
Imports CSeCommons.SeControls
Imports SEUTILS
Imports System.Math
Imports CSeCommons.CInterfaces
Imports System.IO.Ports

Partial Public Class frmJUST868_ManageInstall
    Inherits System.Windows.Forms.Form

#Region "Enums, classes and delegates"

    ''' <summary>
    ''' Carries a channel, a received command-interface packet and a text message, so a handler with
    ''' this signature can be invoked through a delegate.
    ''' </summary>
    Private Delegate Sub onRxDataPacket_MarshalDelegate( _
    ByVal TMTC_channel As CInterfaces.t_CHANNEL, _
    ByVal RxPacket As CInterfaces.t_CommandInterfaceHandler, _
    ByVal msg As String)

    ''' <summary>
    ''' The members take the values 0 to 4 in declaration order, so NONE is 4.
    ''' </summary>
    Enum e_DISPLAY_UPDATE_MODE
        RESET_TO_ZERO     'All indices are reset to 0
        LEAVE_SAME_VALUE  'Values are not changed, index is changed only if values overlaps
        FORCED            'Indices are set (currently are index of numerical array)
        CONVERTED         'Values are shown multiplied by the measure unit scale factor
        NONE              'The display counter is not written
        ''' <summary>
        ''' This is an alias and not a sixth mode: it takes FORCED's value 2, so a comparison
        ''' against either name matches the same value.
        ''' </summary>
        FORCE_TARGET_VALUE = FORCED 'The mode that shows the box whose value FORCED writes
    End Enum


    ''' <summary>
    ''' Is marked Serializable so instances can go through .NET serialization. Holds one consumption
    ''' reading with its query time and scale type.
    ''' </summary>
    <Serializable()> Public Class CConsumption

        Enum E_Validity
            OK
            MISSING
        End Enum

        Enum E_ConsumptionType
            UNIT_SCALE
            PRODUCTION_SCALE
        End Enum

        'data acquired
        Private m_QueryDate As DateTime
        Public Property QueryDate() As DateTime
            Get
                Return m_QueryDate
            End Get
            Set(ByVal value As DateTime)
                m_QueryDate = value
            End Set
        End Property

        Private m_Type As E_ConsumptionType
        Public Property type() As E_ConsumptionType
            Get
                Return m_Type
            End Get
            Set(ByVal value As E_ConsumptionType)
                m_Type = value
            End Set
        End Property

        ''' <summary>
        ''' Is stored independently of Value. The class never derives one from the other, so callers
        ''' must set both.
        ''' </summary>
        Private m_ValueNotRettified As Double
        Public Property ValueNotRettified() As Double
            Get
                Return m_ValueNotRettified
            End Get
            Set(ByVal value As Double)
                m_ValueNotRettified = value
            End Set
        End Property

        Private m_Value As Double
        Public Property Value() As Double
            Get
                Return m_Value
            End Get
            Set(ByVal value As Double)
                m_Value = value
            End Set
        End Property


        ''' <summary>
        ''' A new reading counts as MISSING until a caller sets it to OK.
        ''' </summary>
        Private m_valididty As E_Validity = E_Validity.MISSING
        Public Property Validity() As E_Validity
            Get
                Return m_valididty
            End Get
            Set(ByVal value As E_Validity)
                m_valididty = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' Pairs a reference period and day index with their dates and a 16-bit consumption. That
    ''' limits the value to 0–65535 liters.
    ''' </summary>
    Private Class CT53Couple

        'Reference Period
        Public u8ReferencePeriod As Byte

        Public DayIndex As Integer

        Public startingDate As DateTime
        Public QueryDate As DateTime
        '        Consumption Value [Liters]
        Public ConsumptionValue As UInt16
    End Class

    ''' <summary>
    ''' Starts with work mode DISABLE and all delays and counts at zero.
    ''' </summary>
    Public Class SpontaneousTrasmission
        Private m_PRFPS30WorkMode As GIUSTO_100N_WORK_MODE = GIUSTO_100N_WORK_MODE.DISABLE
        Private m_PRFPS30BurstSecDelay As UInt16 = 0
        Private m_PRFPS30TxEachBurst As Byte = 0
        Private m_PRFPS30TxSecDelay As Byte = 0

    End Class

#End Region ' Enums, classes and delegates


#Region "Indexes and Consumptions for WMBUS"

    Private Sub buttWMbusSetting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttWMbusSetting.Click


        ' Both locals stay 0. They only serve as the zero values in the comparison below.
        Dim zeroday As Integer
        Dim zerohours As Integer
        zeroday = 0
        zerohours = 0
        ' Is taken before any defaults are written, so it reflects the block as it was when the
        ' button was pressed.
        Dim stPrev100N2 As CDeviceJUST868.t_GIUSTO_100N2 = m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2


        ' Defaults are applied only when all seven schedule fields are zero. A single non-zero
        ' field leaves every stored value, including the AES key, as it is. The key itself is not
        ' part of this test.
        If m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSWorkMode = zeroday AndAlso _
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSstartHour = zerohours AndAlso _
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSendHour = zerohours AndAlso _
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSTxSecDelay = zerohours AndAlso _
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSactDaysOfWeek = zerohours AndAlso _
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSactWeeksOfMonth = zerohours AndAlso _
           m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u16WMBUSactMonthsOfYear = zerohours Then


            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSWorkMode = 1 'work mode
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSstartHour = 8 'starting hour (8:00)
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSendHour = 18 'ending hour (18:00)
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSTxSecDelay = 120 'seconds between two consequent burst of packets 120 [s]
            ' 127, 15 and 4095 set the low 7, 4 and 12 bits. These counts match the days of a
            ' week, the weeks counted per month and the months of a year, so every slot is
            ' enabled.
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSactDaysOfWeek = 127
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u8WMBUSactWeeksOfMonth = 15
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.u16WMBUSactMonthsOfYear = 4095
            ' Sixteen bytes, so this default key is 128 bits long.
            m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2.kau8_WMBUSAESKey = {255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255, 255}

        End If


        ' The defaults written above are undone when the dialog is cancelled. Only OK copies the
        ' dialog's result back.
        Using dlgWmbusSettings As dlgHcaOmsWmbus = New dlgHcaOmsWmbus(m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2, False)

            ' Both calls are made before ShowDialog, so the dialog opens with only the remaining
            ' controls visible.
            dlgWmbusSettings.HideControls()
            dlgWmbusSettings.HidePnlHour()
            If dlgWmbusSettings.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The result is read inside the Using block, before the dialog is disposed at End
                ' Using.
                m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2 = dlgWmbusSettings.GetStInfoInstall
            Else
                m_stDeviceInstallInfo.stInputInfo.GIUSTO_100N2 = stPrev100N2
            End If
        End Using


    End Sub

#End Region

End Class
