' Stand-in for the device hardware, not a replacement of any product: one heat-cost allocator as the stand-in plays it.
' It keeps the state loaded from the data file, changes it as the TCs ask, and answers each TC with the TM frame whose
' payload the program's own parsers decode (offsets as the parsers in src/ read them).
Imports System.Collections.Generic

Namespace DeviceHost

    ''' <summary>
    ''' One failure log entry: time stamp and code.
    ''' </summary>
    Friend Class CSimFailure
        Public Time As Date
        Public Code As UShort
    End Class

    Partial Friend Class CSimDevice

        ' ---- TM codes (type << 4 | subtype)
        Public Const TM_ACK As Byte = &H11
        Public Const TM_NACK As Byte = &H12
        Public Const TM_DESCRIPTOR As Byte = &H13
        Public Const TM_NOTIFY_RESET As Byte = &H17
        Public Const TM_PRODUCTION_TEST As Byte = &H1D
        Public Const TM_ICT_TEST As Byte = &H1F
        Public Const TM_ICT_RESULT As Byte = &HDA

        ' ---- application states (e_OPERATIVE_MODES)
        Public Const STATE_OPERATIVE As Byte = 3
        Public Const STATE_UNPARAMETRIZED As Byte = 11
        Public Const STATE_UNIT_SCALE As Byte = 12

        Public Const MEMORY_SIZE As Integer = 512
        Public Const FAILURE_LOG_SIZE As Integer = 23

        ' ---- identity (TC 1.3, 5.1, 5.8)
        Public SerialNumber As String = ""
        Public Family As Byte = 1
        Public DevType As Byte = 1
        Public Model As Byte = 3
        Public FwVer As Byte
        Public FwRev As Byte
        Public FwPatch As Byte
        Public Board As Byte = 1
        Public FirmwareCode As String = ""
        Public FwChecksum As UShort
        Public Addr64 As ULong

        ' ---- radio and link
        Public PanId As UShort
        Public Channel As Byte
        Public NodeId As UShort
        Public Password As String            ' Nothing = no building password
        Public IsWired As Boolean
        Public Associate As Boolean
        Public PortName As String
        Public ValidWakeUps As UShort
        Public InvalidWakeUps As UShort
        Public Rssi As Byte = 70              ' positive; the program negates it
        Public Lqi As Byte = 100

        ' ---- clock: device time = PC time + ClockOffset
        Public ClockOffset As TimeSpan = TimeSpan.Zero

        ' ---- memory image (TC 13.1/13.2)
        Public Memory(MEMORY_SIZE - 1) As Byte

        ' ---- state registers
        Public AppState As Byte = STATE_OPERATIVE
        Public IoByte As Byte = &H1
        Public IBIT As UShort
        Public CBIT As UShort
        Public PorReg As Byte
        Public SpReg As Byte
        Public Resets As Byte
        Public VbattRaw As Byte = 225          ' TM 5.0 byte 37, units of 16 mV
        Public VbattStatus As Byte = 95        ' TM 5.1 byte 36, raw
        Public BatteryCapacity As UShort
        Public TAmbient As Single = 21.0F      ' degrees C
        Public TRadiator As Single = 40.0F
        Public HeatRate As Single
        Public HeatCumulated As Single
        Public MeasurementMode As Byte
        Public FailureMask As UShort = &HFFFF
        Public FailureMaskUI As UShort = &HFFFF
        Public RevId As UShort = 1

        ' ---- consumption
        Public Counter As UShort
        Public Daily As New SortedDictionary(Of Date, UShort)
        Public Monthly As New SortedDictionary(Of Date, UShort)     ' keyed by the last day of the month
        Public EndPeriod As New SortedDictionary(Of Date, UShort)

        ' ---- failures
        Public Failures As New List(Of CSimFailure)
        Public DebugFailures As New List(Of CSimFailure)

        ' ---- production / ICT
        Public IctRecord As Byte()
        Public FactoryWritten As Boolean
        Public ForceTmOnButton As Boolean
        Public ForcedSleep As Boolean
        Public ProductionHold As Boolean
        ' Radio switched on by TC 1.13: the device answers the dongle on its PAN and channel without a wake-up.
        Public RadioOn As Boolean

        Public Sub New()
            For i As Integer = 0 To MEMORY_SIZE - 1
                Memory(i) = &HFF
            Next
        End Sub

        Public ReadOnly Property DeviceTime As Date
            Get
                Return Date.Now.Add(ClockOffset)
            End Get
        End Property

        ''' <summary>
        ''' The older XBee family (firmware code SW0010Z00001) answers with its own payload layouts.
        ''' </summary>
        Public ReadOnly Property IsXBee As Boolean
            Get
                Return FirmwareCode.StartsWith("SW0010Z00001")
            End Get
        End Property

        Public Function AcceptsPassword(pw As String, superUser As Boolean) As Boolean
            If superUser Then Return True
            If String.IsNullOrEmpty(Password) Then Return True
            Return String.Equals(Password, If(pw, "").Trim, StringComparison.Ordinal)
        End Function

#Region "memory layout"

        ''' <summary>
        ''' Config-table layout of this firmware (start of the config part, end of the table) and, where known, the
        ''' config offsets of the building password, the radio block (NA, CH, MY) and the period change (month, day).
        ''' -1 = not known for this layout.
        ''' </summary>
        Public Sub GetLayout(ByRef cfgStart As Integer, ByRef cfgEnd As Integer, ByRef pwdOfs As Integer, ByRef radioOfs As Integer, ByRef eseOfs As Integer)
            pwdOfs = -1 : radioOfs = -1 : eseOfs = -1
            If IsXBee Then
                cfgStart = 0 : cfgEnd = 256
            ElseIf FirmwareCode.StartsWith("SW0010Z001") Then
                If FwRev <= 3 Then
                    cfgStart = 64 : cfgEnd = 198
                ElseIf FwRev <= 5 Then
                    cfgStart = 128 : cfgEnd = 260
                Else
                    cfgStart = 140 : cfgEnd = 312
                    pwdOfs = 194 : radioOfs = 198 : eseOfs = 204
                End If
            Else
                cfgStart = 106
                If Model = 11 OrElse Model = 12 Then
                    cfgEnd = 280
                ElseIf FirmwareCode.StartsWith("SW132A") Then
                    cfgEnd = 250
                Else
                    cfgEnd = 244
                End If
                pwdOfs = 160 : radioOfs = 164 : eseOfs = 170
            End If
        End Sub

        Private Function ConfigIsBlank() As Boolean
            Dim s, e, p, r, x As Integer
            GetLayout(s, e, p, r, x)
            For i As Integer = s To e - 1
                If Memory(i) <> &HFF Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Period change day and month: from the config part, else from the factory table (bytes 32/33), else 31 May.
        ''' </summary>
        Private Sub GetEndPeriodDayMonth(ByRef day As Integer, ByRef month As Integer)
            Dim s, e, p, r, x As Integer
            GetLayout(s, e, p, r, x)
            If x >= 0 AndAlso IsDayMonth(Memory(x + 1), Memory(x)) Then
                month = Memory(x) : day = Memory(x + 1)
            ElseIf Not IsXBee AndAlso IsDayMonth(Memory(33), Memory(32)) Then
                month = Memory(32) : day = Memory(33)
            Else
                month = 5 : day = 31
            End If
        End Sub

        Private Shared Function IsDayMonth(day As Integer, month As Integer) As Boolean
            Return month >= 1 AndAlso month <= 12 AndAlso day >= 1 AndAlso day <= Date.DaysInMonth(2000, month)
        End Function

#End Region

#Region "state changes"

        ''' <summary>
        ''' Reset (TC 1.6 or reset through the wired link): counts the reset and takes the building password and the
        ''' radio addresses from a written config part, as the firmware reads its configuration at start-up.
        ''' </summary>
        Public Sub Reset()
            Resets = CByte((Resets + 1) And &HFF)
            ForcedSleep = False
            Dim s, e, p, r, x As Integer
            GetLayout(s, e, p, r, x)
            If p >= 0 Then
                If Memory(p) = &HFF AndAlso Memory(p + 1) = &HFF AndAlso Memory(p + 2) = &HFF AndAlso Memory(p + 3) = &HFF Then
                    Password = Nothing
                Else
                    Dim sb As New System.Text.StringBuilder
                    For i As Integer = 0 To 3
                        If Memory(p + i) <> 0 AndAlso Memory(p + i) <> &HFF Then sb.Append(ChrW(Memory(p + i)))
                    Next
                    Password = sb.ToString
                End If
            End If
            If r >= 0 AndAlso Memory(r) <> &HFF Then PanId = Memory(r)
            If r >= 0 AndAlso Memory(r + 1) <> &HFF Then Channel = Memory(r + 1)
            If r >= 0 AndAlso Not (Memory(r + 2) = &HFF AndAlso Memory(r + 3) = &HFF) Then NodeId = CUShort(Memory(r + 2) Or (CInt(Memory(r + 3)) << 8))
        End Sub

        Private Function NewestFailure(list As List(Of CSimFailure)) As CSimFailure
            Dim f As CSimFailure = Nothing
            For Each x As CSimFailure In list
                If f Is Nothing OrElse x.Time > f.Time Then f = x
            Next
            Return f
        End Function

        Private Function OldestFailure(list As List(Of CSimFailure)) As CSimFailure
            Dim f As CSimFailure = Nothing
            For Each x As CSimFailure In list
                If f Is Nothing OrElse x.Time < f.Time Then f = x
            Next
            Return f
        End Function

        ''' <summary>
        ''' Most recent date with this day and month not after the device's today; False if none exists (29 Feb).
        ''' </summary>
        Private Function MostRecent(month As Integer, day As Integer, ByRef d As Date) As Boolean
            Dim today As Date = DeviceTime.Date
            If month < 1 OrElse month > 12 OrElse day < 1 Then Return False
            For y As Integer = today.Year To today.Year - 4 Step -1
                If day <= Date.DaysInMonth(y, month) Then
                    d = New Date(y, month, day)
                    If d <= today Then Return True
                End If
            Next
            Return False
        End Function

        Private Shared Function Lookup(dict As SortedDictionary(Of Date, UShort), d As Date) As UShort
            Dim v As UShort
            If dict.TryGetValue(d.Date, v) Then Return v
            Return &HFFFF
        End Function

        Private Shared Function EndOfMonth(y As Integer, m As Integer) As Date
            Return New Date(y, m, Date.DaysInMonth(y, m))
        End Function

#End Region

#Region "frame helpers"

        Private Shared Sub PutU16(buf As List(Of Byte), v As Integer)
            buf.Add(CByte(v And &HFF))
            buf.Add(CByte((v >> 8) And &HFF))
        End Sub

        Private Shared Sub PutF32(buf As List(Of Byte), v As Single)
            Dim b As Byte() = BitConverter.GetBytes(v)
            If Not BitConverter.IsLittleEndian Then Array.Reverse(b)
            buf.AddRange(b)
        End Sub

        Private Shared Sub PutString(buf As List(Of Byte), s As String, n As Integer)
            For i As Integer = 0 To n - 1
                If s IsNot Nothing AndAlso i < s.Length Then buf.Add(CByte(AscW(s(i)) And &HFF)) Else buf.Add(0)
            Next
        End Sub

        Private Shared Sub PutTime(buf As List(Of Byte), t As Date)
            buf.Add(CByte(t.Year - 2000))
            buf.Add(CByte(t.Month))
            buf.Add(CByte(t.Day))
            buf.Add(CByte(t.Hour))
            buf.Add(CByte(t.Minute))
            buf.Add(CByte(t.Second))
        End Sub

        ' Failure entry: TS6 + code; Nothing = empty (0xFF time, emptyCode).
        Private Shared Sub PutFailure(buf As List(Of Byte), f As CSimFailure, emptyCode As UShort)
            If f Is Nothing Then
                For i As Integer = 0 To 5
                    buf.Add(&HFF)
                Next
                PutU16(buf, emptyCode)
            Else
                PutTime(buf, f.Time)
                PutU16(buf, f.Code)
            End If
        End Sub

        Private Shared Function U16(p As Byte(), i As Integer) As UShort
            Return CUShort(p(i) Or (CInt(p(i + 1)) << 8))
        End Function

        ''' <summary>
        ''' Whole TM frame: 0-1 source node (this device), 2-3 dest (the TC's source), 4 sequence echo, 5 payload
        ''' length, 6-7 CRC (0), 8 code, 9-14 device clock, 15.. payload.
        ''' </summary>
        Private Function Frame(code As Byte, tc As Byte(), payload As List(Of Byte)) As Byte()
            Dim n As Integer = If(payload Is Nothing, 0, payload.Count)
            Dim f(15 + n - 1) As Byte
            f(0) = CByte(NodeId And &HFF)
            f(1) = CByte(NodeId >> 8)
            If tc IsNot Nothing Then
                f(2) = tc(0) : f(3) = tc(1) : f(4) = tc(4)
            Else
                f(2) = CByte(CDeviceHost.MASTER_NODE_ID And &HFF) : f(3) = CByte(CDeviceHost.MASTER_NODE_ID >> 8)
            End If
            f(5) = CByte(n And &HFF)
            f(8) = code
            Dim t As Date = DeviceTime
            f(9) = CByte(t.Year - 2000) : f(10) = CByte(t.Month) : f(11) = CByte(t.Day)
            f(12) = CByte(t.Hour) : f(13) = CByte(t.Minute) : f(14) = CByte(t.Second)
            For i As Integer = 0 To n - 1
                f(15 + i) = payload(i)
            Next
            Return f
        End Function

#End Region

#Region "TC dispatch"

        ''' <summary>
        ''' Executes one TC frame and returns the TM frame.
        ''' </summary>
        Public Function Execute(tc As Byte()) As Byte()
            Dim code As Byte = tc(8)
            Dim p(tc.Length - 15 - 1) As Byte
            Array.Copy(tc, 15, p, 0, p.Length)
            Dim tm As List(Of Byte)
            If IsXBee Then Return ExecuteXBee(code, tc, p)
            Select Case code
                Case &H11
                    Return Frame(TM_ACK, tc, Nothing)
                Case &H13
                    Return Frame(TM_DESCRIPTOR, tc, Descriptor())
                Case &H16
                    Reset()
                    Return Frame(TM_NOTIFY_RESET, tc, Nothing)
                Case &H19
                    If Not Erase19(p) Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(TM_NOTIFY_RESET, tc, Nothing)
                Case &H1D
                    tm = ProductionTest(p)
                    If tm Is Nothing Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(TM_PRODUCTION_TEST, tc, tm)
                Case &H1F
                    If p.Length < 9 Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(TM_ICT_TEST, tc, IctTest(p))
                Case &H50
                    If p.Length > 0 Then
                        ' X.5.0: [AA, cLo, cHi, ~cLo, ~cHi, 55] forces the display counter.
                        If p.Length <> 6 OrElse p(0) <> &HAA OrElse p(5) <> &H55 OrElse (U16(p, 1) Xor U16(p, 3)) <> &HFFFF Then
                            Return Frame(TM_NACK, tc, Nothing)
                        End If
                        Counter = U16(p, 1)
                    End If
                    Return Frame(&H50, tc, MeteringStatus())
                Case &H51, &H59
                    Dim m As Byte = &HFF, d As Byte = &HFF
                    If p.Length >= 2 Then m = p(0) : d = p(1)
                    Return Frame(&H51, tc, Status(m, d))
                Case &H52
                    Return Frame(&H52, tc, Period(If(p.Length > 0, p(0), CByte(0))))
                Case &H53
                    If p.Length < 1 OrElse p(0) < 100 OrElse p(0) > 123 Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(&H53, tc, HalfMonth(p(0)))
                Case &H55
                    If Not Upload(p) Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(&H55, tc, Nothing)
                Case &H56
                    If p.Length < 2 Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(&H56, tc, FailureList(p(0), p(1)))
                Case &H57
                    If p.Length < 2 OrElse p(0) > 1 Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(&H57, tc, Measures(p(0), p(1)))
                Case &H58
                    Return Frame(&H58, tc, DebugStatus())
                Case &HAA
                    Dim t As Date
                    If p.Length < 6 OrElse Not ToDate(p, 0, t) Then Return Frame(TM_NACK, tc, Nothing)
                    ClockOffset = t.Subtract(Date.Now)
                    Return Frame(TM_ACK, tc, Nothing)
                Case &HD1
                    If Not WriteMemory(p) Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(TM_ACK, tc, Nothing)
                Case &HD2
                    If p.Length < 3 Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(&HD2, tc, ReadMemory(U16(p, 0), p(2)))
                Case &HDA
                    If p.Length < 45 Then Return Frame(TM_NACK, tc, Nothing)
                    IctRecord = p
                    tm = New List(Of Byte)
                    For i As Integer = 0 To 44
                        tm.Add(p(i))
                    Next
                    Return Frame(TM_ICT_RESULT, tc, tm)
                Case &HDB
                    If p.Length < 15 Then Return Frame(TM_NACK, tc, Nothing)
                    Family = p(0) : DevType = p(1) : Model = p(2)
                    FirmwareCode = System.Text.Encoding.ASCII.GetString(p, 3, 12).TrimEnd(ChrW(0))
                    Return Frame(TM_ACK, tc, Nothing)
                Case Else
                    Return Frame(TM_NACK, tc, Nothing)
            End Select
        End Function

        Private Shared Function ToDate(p As Byte(), i As Integer, ByRef t As Date) As Boolean
            Try
                t = New Date(2000 + p(i), p(i + 1), p(i + 2), p(i + 3), p(i + 4), p(i + 5))
                Return True
            Catch ex As ArgumentOutOfRangeException
                Return False
            End Try
        End Function

#End Region

#Region "868 TM payloads"

        ' TM 0x13: SN8, F, T, M, ver, rev, patch, board, code 12, checksum LE, 64-bit address LE.
        Private Function Descriptor() As List(Of Byte)
            Dim b As New List(Of Byte)
            PutString(b, SerialNumber, 8)
            b.Add(Family) : b.Add(DevType) : b.Add(Model)
            b.Add(FwVer) : b.Add(FwRev) : b.Add(FwPatch) : b.Add(Board)
            PutString(b, FirmwareCode, 12)
            PutU16(b, FwChecksum)
            For i As Integer = 0 To 7
                b.Add(CByte((Addr64 >> (8 * i)) And &HFF))
            Next
            Return b
        End Function

        ' TM 0x50 (45 bytes), parsed by ConvertJUST686ByteArrayToGetMeasureStatus (CDeviceJUST868.StatusResetErase.vb).
        Private Function MeteringStatus() As List(Of Byte)
            Dim b As New List(Of Byte)
            PutString(b, SerialNumber, 8)
            PutU16(b, CBIT)
            PutFailure(b, NewestFailure(Failures), 0)
            b.Add(MeasurementMode)
            PutU16(b, CInt(Math.Round(TAmbient * 100)))
            PutU16(b, CInt(Math.Round(TRadiator * 100)))
            PutU16(b, Counter)
            PutF32(b, HeatRate)
            PutF32(b, HeatCumulated)
            PutF32(b, TRadiator)
            b.Add(VbattRaw)
            b.Add(IoByte)
            PutF32(b, TAmbient)
            PutU16(b, BatteryCapacity)
            Return b
        End Function

        ' TM 0x51 (44 bytes), parsed by ConvertJUST868ByteArrayToGetStatus (CDeviceJUST868.StatusResetErase.vb).
        Private Function Status(month As Byte, day As Byte) As List(Of Byte)
            Dim b As New List(Of Byte)
            PutString(b, SerialNumber, 8)
            b.Add(Family) : b.Add(DevType) : b.Add(Model)
            b.Add(FwVer) : b.Add(FwRev) : b.Add(FwPatch)
            PutU16(b, IBIT)
            b.Add(PorReg) : b.Add(SpReg) : b.Add(Resets)
            PutU16(b, CBIT)
            PutFailure(b, NewestFailure(Failures), 0)
            PutU16(b, Counter)
            ' Last closed period: newest end-period value not after today.
            Dim lastDate As Date = Date.MinValue
            For Each kv As KeyValuePair(Of Date, UShort) In EndPeriod
                If kv.Key <= DeviceTime.Date Then lastDate = kv.Key
            Next
            If lastDate = Date.MinValue Then
                PutU16(b, &HFFFF) : b.Add(&HFF) : b.Add(&HFF) : b.Add(&HFF)
            Else
                PutU16(b, EndPeriod(lastDate))
                b.Add(CByte(lastDate.Day)) : b.Add(CByte(lastDate.Month)) : b.Add(CByte(lastDate.Year - 2000))
            End If
            b.Add(VbattStatus)
            b.Add(AppState)
            PutU16(b, ValidWakeUps)
            PutU16(b, InvalidWakeUps)
            Dim d As Date
            If month <> &HFF AndAlso day <> &HFF AndAlso MostRecent(month, day, d) Then
                PutU16(b, Lookup(Daily, d))
            Else
                PutU16(b, &HFFFF)
            End If
            Return b
        End Function

        ' TM 0x52 (30 bytes), parsed by ConvertByteArrayToPeriodicConsumptionEntry (CDeviceJUST868.vb).
        ' Period 0 = the running period (ends at the next period change), 1 and 2 = the two closed before it.
        ' Month k+1 at 6+2k: months before the period month in the period's year, the others in the year before.
        Private Function Period(index As Byte) As List(Of Byte)
            Dim b As New List(Of Byte)
            Dim day, month As Integer
            GetEndPeriodDayMonth(day, month)
            Dim today As Date = DeviceTime.Date
            Dim y As Integer = today.Year
            If New Date(y, month, Math.Min(day, Date.DaysInMonth(y, month))) < today Then y += 1
            y -= index
            Dim eop As New Date(y, month, Math.Min(day, Date.DaysInMonth(y, month)))
            Dim total As UShort = Lookup(EndPeriod, eop)
            b.Add(If(total <> &HFFFF, CByte(1), CByte(0)))
            b.Add(CByte(y - 2000)) : b.Add(CByte(month)) : b.Add(CByte(eop.Day))
            PutU16(b, total)
            For m As Integer = 1 To 12
                PutU16(b, Lookup(Monthly, EndOfMonth(If(m < month, y, y - 1), m)))
            Next
            Return b
        End Function

        ' TM 0x53: echo r, then 16 (first half) or 15 (second half) daily values of the most recent such days.
        Private Function HalfMonth(r As Byte) As List(Of Byte)
            Dim b As New List(Of Byte)
            b.Add(r)
            Dim month As Integer = (r - 100) \ 2 + 1
            Dim half As Integer = (r - 100) Mod 2
            ' The calendar is cleared at the period change: days before the last change day are empty.
            Dim eopDay, eopMonth As Integer
            Dim eop As Date
            GetEndPeriodDayMonth(eopDay, eopMonth)
            If Not MostRecent(eopMonth, eopDay, eop) Then eop = Date.MinValue
            For j As Integer = 0 To 16 - half - 1
                Dim d As Date
                If MostRecent(month, half * 16 + 1 + j, d) AndAlso d >= eop Then PutU16(b, Lookup(Daily, d)) Else PutU16(b, &HFFFF)
            Next
            Return b
        End Function

        ' TC 5.5: DAILY [0, day, month, yy, 16 x u16] or MONTHLY [1, 7 x (flag, day, month, yy, u16)].
        Private Function Upload(p As Byte()) As Boolean
            If p.Length >= 36 AndAlso p(0) = 0 Then
                Dim start As Date
                Try
                    start = New Date(2000 + p(3), p(2), p(1))
                Catch ex As ArgumentOutOfRangeException
                    Return False
                End Try
                For i As Integer = 0 To 15
                    Dim v As UShort = U16(p, 4 + 2 * i)
                    Dim d As Date = start.AddDays(i)
                    If v <> &HFFFF AndAlso d.Month = start.Month Then Daily(d) = v
                Next
                Return True
            ElseIf p.Length >= 43 AndAlso p(0) = 1 Then
                For i As Integer = 0 To 6
                    Dim o As Integer = 1 + 6 * i
                    Dim v As UShort = U16(p, o + 4)
                    If v = &HFFFF OrElse Not IsDayMonth(p(o + 1), p(o + 2)) Then Continue For
                    Dim y As Integer = 2000 + p(o + 3)
                    If p(o + 1) > Date.DaysInMonth(y, p(o + 2)) Then Continue For
                    If p(o) = 1 Then
                        EndPeriod(New Date(y, p(o + 2), p(o + 1))) = v
                    Else
                        Monthly(EndOfMonth(y, p(o + 2))) = v
                    End If
                Next
                Return True
            End If
            Return False
        End Function

        ' TM 0x56: [start, count] echo, then count x (TS6, code); newest first; start >= 100 = debug log.
        Private Function FailureList(start As Byte, count As Byte) As List(Of Byte)
            Dim b As New List(Of Byte)
            b.Add(start) : b.Add(count)
            Dim src As List(Of CSimFailure) = Failures
            Dim first As Integer = start
            If start >= 100 Then src = DebugFailures : first = start - 100
            Dim sorted As New List(Of CSimFailure)(src)
            sorted.Sort(Function(a, c) c.Time.CompareTo(a.Time))
            For i As Integer = 0 To count - 1
                Dim k As Integer = first + i
                PutFailure(b, If(k < sorted.Count AndAlso k < FAILURE_LOG_SIZE, sorted(k), Nothing), &HFFFF)
            Next
            Return b
        End Function

        ' TM 0x57 (45 bytes), parsed by ConvertTM57_ByteArrayToStructure (CDeviceJUST868.TC.TM.vb).
        ' DAILY index = 2 x months back + half (0 = days 1-16, 1 = days 17-31) from the device's current month.
        ' MONTLY index = months back of the newest value from the last closed month; 13 month ends going back.
        Private Function Measures(type As Byte, index As Byte) As List(Of Byte)
            Dim b As New List(Of Byte)
            PutString(b, SerialNumber, 8)
            b.Add(type) : b.Add(index)
            Dim today As Date = DeviceTime.Date
            If type = 0 Then
                Dim half As Integer = index Mod 2
                Dim first As Date = New Date(today.Year, today.Month, 1).AddMonths(-(index \ 2)).AddDays(half * 16)
                b.Add(CByte(first.Day)) : b.Add(CByte(first.Month)) : b.Add(CByte(first.Year - 2000))
                For i As Integer = 0 To 15
                    Dim d As Date = first.AddDays(i)
                    If i < 16 - half AndAlso d.Month = first.Month AndAlso d <= today Then PutU16(b, Lookup(Daily, d)) Else PutU16(b, &HFFFF)
                Next
            Else
                Dim newest As Date = New Date(today.Year, today.Month, 1).AddMonths(-index).AddDays(-1)
                b.Add(CByte(newest.Day)) : b.Add(CByte(newest.Month)) : b.Add(CByte(newest.Year - 2000))
                Dim day, month As Integer
                GetEndPeriodDayMonth(day, month)
                b.Add(CByte(day)) : b.Add(CByte(month))
                Dim eop As New Date(newest.Year, month, Math.Min(day, Date.DaysInMonth(newest.Year, month)))
                PutU16(b, Lookup(EndPeriod, eop))
                PutU16(b, Lookup(EndPeriod, eop.AddYears(-1)))
                Dim d As Date = newest
                For i As Integer = 0 To 12
                    PutU16(b, Lookup(Monthly, d))
                    d = New Date(d.Year, d.Month, 1).AddDays(-1)
                Next
            End If
            Return b
        End Function

        ' TM 0x58 (45 bytes), parsed by ConvertByteArray2Tm58 (CDeviceJUST868.TC.TM.vb).
        Private Function DebugStatus() As List(Of Byte)
            Dim b As New List(Of Byte)
            PutString(b, SerialNumber, 8)
            b.Add(Family) : b.Add(DevType) : b.Add(Model)
            b.Add(FwVer) : b.Add(FwRev) : b.Add(FwPatch)
            b.Add(AppState)
            PutU16(b, CBIT)
            PutFailure(b, OldestFailure(Failures), 0)
            PutFailure(b, OldestFailure(DebugFailures), 0)
            PutU16(b, FailureMask)
            PutU16(b, FailureMaskUI)
            b.Add(IoByte)
            PutU16(b, Counter)
            PutU16(b, BatteryCapacity)
            b.Add(PorReg) : b.Add(SpReg)
            ' RSSI from x.8.12 / x.9 on, reset count before (as the parser reads it).
            If (FwRev = 8 AndAlso FwPatch >= 12) OrElse FwRev >= 9 Then b.Add(Rssi) Else b.Add(Resets)
            Return b
        End Function

        ' TC 1.9: [A5, t] t = 0 measures, 1 config part, 5 failure log, 6 battery; [A5, 7|8, AA, mask, ~mask, 55] masks.
        Private Function Erase19(p As Byte()) As Boolean
            If p.Length < 2 OrElse p(0) <> &HA5 Then Return False
            Select Case p(1)
                Case 0
                    Daily.Clear() : Monthly.Clear() : EndPeriod.Clear()
                    Counter = 0
                    HeatCumulated = 0
                Case 1
                    Dim s, e, pw, r, x As Integer
                    GetLayout(s, e, pw, r, x)
                    For i As Integer = s To e - 1
                        Memory(i) = &HFF
                    Next
                    AppState = STATE_UNPARAMETRIZED
                Case 5
                    Failures.Clear()
                Case 6
                    BatteryCapacity = 0
                Case 7, 8
                    If p.Length < 8 OrElse p(2) <> &HAA OrElse p(7) <> &H55 OrElse (U16(p, 3) Xor U16(p, 5)) <> &HFFFF Then Return False
                    If p(1) = 7 Then FailureMask = U16(p, 3) Else FailureMaskUI = U16(p, 3)
                Case Else
                    Return False
            End Select
            Return True
        End Function

        ' TC 13.1: [addrLo, addrHi, data...] stored verbatim. A written config makes an unparametrized device operative.
        Private Function WriteMemory(p As Byte()) As Boolean
            If p.Length < 2 Then Return False
            Dim a As Integer = U16(p, 0)
            If a + p.Length - 2 > MEMORY_SIZE Then Return False
            Array.Copy(p, 2, Memory, a, p.Length - 2)
            If (AppState = STATE_UNPARAMETRIZED OrElse AppState = STATE_UNIT_SCALE) AndAlso Not ConfigIsBlank() Then AppState = STATE_OPERATIVE
            Return True
        End Function

        ' TC 13.2: [addrLo, addrHi, size] -> exactly size bytes (0xFF past the memory).
        Private Function ReadMemory(a As Integer, size As Integer) As List(Of Byte)
            Dim b As New List(Of Byte)
            For i As Integer = a To a + size - 1
                b.Add(If(i < MEMORY_SIZE, Memory(i), CByte(&HFF)))
            Next
            Return b
        End Function

        ' TC 1.13 (33 bytes) -> TM 0x1D (18 bytes), parsed by ConvertByteArray2ProductTestTM (CDeviceJUST868.ProductionTestReformatWriterFW0002.vb).
        Private Function ProductionTest(p As Byte()) As List(Of Byte)
            If p.Length < 29 Then Return Nothing
            If p(0) = 1 Then
                ' Write the factory data: serial number at 0-7, radiator and ambient offsets at 10-13.
                Array.Copy(p, 1, Memory, 0, 8)
                Array.Copy(p, 9, Memory, 10, 4)
                SerialNumber = System.Text.Encoding.ASCII.GetString(p, 1, 8).TrimEnd(ChrW(0)).Trim
                FactoryWritten = True
            End If
            ForceTmOnButton = (p(25) <> 0)
            RadioOn = (p(22) <> 0)
            If p(22) <> 0 Then
                NodeId = U16(p, 23) : PanId = p(26) : Channel = p(27)
            End If
            Dim tm As List(Of Byte) = ButtonPayload(False)
            ForcedSleep = (p(21) <> 0)
            Return tm
        End Function

        Private Function ButtonPayload(pressed As Boolean) As List(Of Byte)
            Dim b As New List(Of Byte)
            PutU16(b, IBIT)
            PutU16(b, CBIT)
            b.Add(If(FactoryWritten, CByte(1), CByte(0)))
            b.Add(If(pressed, CByte(IoByte Or &H4), IoByte))
            PutU16(b, CInt(Math.Round(TRadiator * 100)))
            PutU16(b, CInt(Math.Round(TAmbient * 100)))
            PutU16(b, VbattRaw * 16)
            b.Add(0)
            b.Add(Rssi) : b.Add(Lqi)
            b.Add(AppState)
            PutU16(b, RevId)
            Return b
        End Function

        ''' <summary>
        ''' The unsolicited TM 0x1D sent on a button press.
        ''' </summary>
        Public Function ButtonTM() As Byte()
            Return Frame(TM_PRODUCTION_TEST, Nothing, ButtonPayload(True))
        End Function

        ' TC 1.15 (21 bytes) -> TM 0x1F (21 bytes), parsed by ConvertByteArray2_TM_ICT_Test (CDeviceJUST868.TC.TM.vb).
        Private Function IctTest(p As Byte()) As List(Of Byte)
            Dim b As New List(Of Byte)
            b.Add(p(0)) : b.Add(p(1))
            b.Add(p(2))
            PutU16(b, CInt(Math.Round(TRadiator * 100)))
            PutU16(b, CInt(Math.Round(TAmbient * 100)))
            PutU16(b, VbattRaw * 16)
            PutU16(b, IBIT)
            PutU16(b, CBIT)
            b.Add(IoByte)
            PutU16(b, 0)
            b.Add(Rssi) : b.Add(Lqi)
            b.Add(AppState)
            PutU16(b, RevId)
            Return b
        End Function

#End Region

    End Class

End Namespace
