' Stand-in for the device hardware, not a replacement of any product: the answers of the older XBee-family device
' (firmware code SW0010Z00001). Same frame as the 868 family, own payload layouts, parsed by src/CDeviceJUST.vb.
Imports System.Collections.Generic

Namespace DeviceHost

    Partial Friend Class CSimDevice

        ' Packet counters reported by the XBee status (TM 5.1 bytes 10-19).
        Private m_TcAccepted As Integer
        Private m_TcRejected As Integer

        Private Function ExecuteXBee(code As Byte, tc As Byte(), p As Byte()) As Byte()
            Dim tm As Byte() = ExecuteXBeeTc(code, tc, p)
            If tm(8) = TM_NACK Then m_TcRejected += 1 Else m_TcAccepted += 1
            Return tm
        End Function

        Private Function ExecuteXBeeTc(code As Byte, tc As Byte(), p As Byte()) As Byte()
            Select Case code
                Case &H11
                    Return Frame(TM_ACK, tc, Nothing)
                Case &H13
                    Return Frame(TM_DESCRIPTOR, tc, Descriptor())
                Case &H16
                    Reset()
                    Return Frame(TM_ACK, tc, Nothing)
                Case &H19
                    ' [A5, 0] measures, [A5, 1] config table; acknowledged with TM 0x11.
                    If p.Length < 2 OrElse p(0) <> &HA5 OrElse p(1) > 1 Then Return Frame(TM_NACK, tc, Nothing)
                    Erase19(p)
                    If p(1) = 1 Then AppState = 2                 ' this family's MODE_UNPROGRAMMED
                    Return Frame(TM_ACK, tc, Nothing)
                Case &H51
                    Return Frame(&H51, tc, XBeeStatus())
                Case &H52
                    Return Frame(&H52, tc, XBeePeriods(p))
                Case &H53
                    If p.Length < 1 OrElse p(0) < 1 OrElse p(0) > 12 Then Return Frame(TM_NACK, tc, Nothing)
                    Dim b As New List(Of Byte)
                    b.Add(p(0))
                    For day As Integer = 1 To 31
                        Dim d As Date
                        If MostRecent(p(0), day, d) Then PutU16(b, Lookup(Daily, d)) Else PutU16(b, &HFFFF)
                    Next
                    Return Frame(&H53, tc, b)
                Case &H56
                    ' [start, count] -> count entries from payload offset 0, newest first.
                    If p.Length < 2 Then Return Frame(TM_NACK, tc, Nothing)
                    Dim b As List(Of Byte) = FailureList(p(0), p(1))
                    b.RemoveRange(0, 2)
                    Return Frame(&H56, tc, b)
                Case &HAA
                    Dim t As Date
                    If p.Length < 6 OrElse Not ToDate(p, 0, t) Then Return Frame(TM_NACK, tc, Nothing)
                    ClockOffset = t.Subtract(Date.Now)
                    Return Frame(TM_ACK, tc, Nothing)
                Case &HD1
                    If Not WriteMemory(p) Then Return Frame(TM_NACK, tc, Nothing)
                    If AppState = 2 AndAlso Not ConfigIsBlank() Then AppState = 4 ' programmed again: MODE_OPERATIVE
                    Return Frame(TM_ACK, tc, Nothing)
                Case &HD2
                    If p.Length < 3 Then Return Frame(TM_NACK, tc, Nothing)
                    Return Frame(&HD2, tc, ReadMemory(U16(p, 0), p(2)))
                Case Else
                    Return Frame(TM_NACK, tc, Nothing)
            End Select
        End Function

        ' TM 0x51 (56 bytes), parsed by ConvertByteArrayToJUSTStatus (CDeviceJUST.vb).
        Private Function XBeeStatus() As List(Of Byte)
            Dim b As New List(Of Byte)
            PutFailure(b, NewestFailure(Failures), 0)
            b.Add(If(IsWired, CByte(0), CByte(1)))            ' active link
            b.Add(0)                                          ' crypto status
            PutU16(b, 0)                                      ' TC packets discarded
            PutU16(b, m_TcAccepted + m_TcRejected + 1)        ' accepted (this one included)
            PutU16(b, m_TcAccepted + 1)                       ' executed
            PutU16(b, m_TcRejected)                           ' rejected
            PutU16(b, m_TcAccepted + m_TcRejected + 1)        ' TM sequence counter
            PutTime(b, DeviceTime)                            ' device time
            For i As Integer = 0 To 5
                b.Add(0)                                      ' delta time
            Next
            b.Add(AppState)
            b.Add(MeasurementMode)
            PutU16(b, CInt(Math.Round(TAmbient * 100)))
            PutU16(b, CInt(Math.Round(TRadiator * 100)))
            PutU16(b, Counter)
            ' Month and day counters: consumption since the last month end / since yesterday.
            Dim today As Date = DeviceTime.Date
            Dim monthStart As UShort = Lookup(Monthly, New Date(today.Year, today.Month, 1).AddDays(-1))
            PutU16(b, If(monthStart = &HFFFF OrElse monthStart > Counter, 0, Counter - monthStart))
            Dim yesterday As UShort = Lookup(Daily, today.AddDays(-1))
            Dim dayCount As Integer = If(yesterday = &HFFFF OrElse yesterday > Counter, 0, Counter - yesterday)
            PutU16(b, dayCount)
            PutU16(b, 0)
            b.Add(VbattRaw)                                   ' battery voltage, 16 mV steps (the report's Vbat)
            b.Add(IoByte)
            PutU16(b, IBIT)
            ' Family, model, type in this order (CDeviceJUST.vb reads 50, 51, 52).
            b.Add(Family) : b.Add(Model) : b.Add(DevType)
            b.Add(FwVer) : b.Add(FwRev) : b.Add(FwPatch)
            Return b
        End Function

        ' TM 0x52: no payload -> [2 x u16 period totals, 12 months]; [0] -> [0, 12 months of the running period];
        ' [1] -> the two closed periods, each [Y, M, D, 0, total, 12 months] at 1 and 33.
        Private Function XBeePeriods(p As Byte()) As List(Of Byte)
            Dim b As New List(Of Byte)
            Dim p0 As List(Of Byte) = Period(0)
            If p.Length = 0 Then
                Dim p1 As List(Of Byte) = Period(1)
                Dim p2 As List(Of Byte) = Period(2)
                b.Add(p1(4)) : b.Add(p1(5))
                b.Add(p2(4)) : b.Add(p2(5))
                b.AddRange(p0.GetRange(6, 24))
            ElseIf p(0) = 0 Then
                b.Add(0)
                b.AddRange(p0.GetRange(6, 24))
            Else
                b.Add(1)
                For k As Integer = 1 To 2
                    Dim e As List(Of Byte) = Period(CByte(k))
                    b.Add(e(1)) : b.Add(e(2)) : b.Add(e(3)) : b.Add(0)
                    b.AddRange(e.GetRange(4, 2))
                    b.AddRange(e.GetRange(6, 24))
                    If k = 1 Then b.Add(&HFF) : b.Add(&HFF)
                Next
            End If
            Return b
        End Function

    End Class

End Namespace
