' Stand-in for the device hardware, not a replacement of any product: reads the plain text data file that lists the
' stand-in's ports and devices. The format is described in the comment block at the top of devices.txt.
Imports System.Collections.Generic
Imports System.Globalization

Namespace DeviceHost

    Friend Class CDeviceFile

        ''' <summary>
        ''' Parses the data file lines into the port names and the device list. A wrong line raises
        ''' System.IO.InvalidDataException naming the line.
        ''' </summary>
        Public Shared Sub Parse(lines As String(), ByRef radioPort As String, ByRef wiredPort As String, devices As List(Of CSimDevice))
            Dim section As String = ""
            Dim dev As CSimDevice = Nothing
            For n As Integer = 0 To lines.Length - 1
                Dim line As String = lines(n).Trim
                If line.Length = 0 OrElse line.StartsWith("#") Then Continue For
                Try
                    If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                        section = Normalize(line.Substring(1, line.Length - 2))
                        If section = "device" Then
                            dev = New CSimDevice
                            devices.Add(dev)
                        ElseIf section <> "ports" AndAlso dev Is Nothing Then
                            Throw New FormatException("section [" & section & "] before any [device]")
                        End If
                        Continue For
                    End If
                    Select Case section
                        Case "ports"
                            Dim k As String = "", v As String = ""
                            SplitKeyValue(line, "=", k, v)
                            If k = "radio" Then
                                radioPort = v
                            ElseIf k = "wired" Then
                                wiredPort = v
                            Else
                                Throw New FormatException("unknown key " & k)
                            End If
                        Case "device"
                            Dim k As String = "", v As String = ""
                            SplitKeyValue(line, "=", k, v)
                            SetKey(dev, k, v)
                        Case "memory"
                            If Normalize(line) = "blank" Then Continue For
                            Dim k As String = "", v As String = ""
                            SplitKeyValue(line, ":", k, v)
                            Dim a As Integer = Integer.Parse(k, NumberStyles.HexNumber)
                            For Each h As String In Words(v)
                                dev.Memory(a) = Byte.Parse(h, NumberStyles.HexNumber)
                                a += 1
                            Next
                        Case "daily"
                            Dim k As String = "", v As String = ""
                            SplitKeyValue(line, "=", k, v)
                            Dim d As Date = ParseDate(k)
                            For Each x As String In Words(v)
                                If x <> "-" Then dev.Daily(d) = CUShort(ParseNumber(x))
                                d = d.AddDays(1)
                            Next
                        Case "monthly"
                            Dim k As String = "", v As String = ""
                            SplitKeyValue(line, "=", k, v)
                            Dim d As Date = ParseDate(k & "-01")
                            For Each x As String In Words(v)
                                If x <> "-" Then dev.Monthly(New Date(d.Year, d.Month, Date.DaysInMonth(d.Year, d.Month))) = CUShort(ParseNumber(x))
                                d = d.AddMonths(1)
                            Next
                        Case "end period"
                            Dim k As String = "", v As String = ""
                            SplitKeyValue(line, "=", k, v)
                            dev.EndPeriod(ParseDate(k)) = CUShort(ParseNumber(v))
                        Case "failures", "debug failures"
                            Dim k As String = "", v As String = ""
                            SplitKeyValue(line, "=", k, v)
                            Dim f As New CSimFailure
                            f.Time = Date.ParseExact(k, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                            f.Code = CUShort(ParseNumber(v))
                            If section = "failures" Then dev.Failures.Add(f) Else dev.DebugFailures.Add(f)
                        Case Else
                            Throw New FormatException("unknown section [" & section & "]")
                    End Select
                Catch ex As Exception
                    Throw New System.IO.InvalidDataException("devices file, line " & (n + 1).ToString & ": " & ex.Message, ex)
                End Try
            Next
        End Sub

        Private Shared Sub SetKey(dev As CSimDevice, k As String, v As String)
            Select Case k
                Case "serial" : dev.SerialNumber = v
                Case "family" : dev.Family = CByte(ParseNumber(v))
                Case "type" : dev.DevType = CByte(ParseNumber(v))
                Case "model" : dev.Model = CByte(ParseNumber(v))
                Case "firmware"
                    Dim parts As String() = v.Split("."c)
                    dev.FwVer = CByte(parts(0)) : dev.FwRev = CByte(parts(1)) : dev.FwPatch = CByte(parts(2))
                Case "code" : dev.FirmwareCode = v
                Case "board" : dev.Board = CByte(ParseNumber(v))
                Case "checksum" : dev.FwChecksum = CUShort(ParseNumber(v))
                Case "address64" : dev.Addr64 = ULong.Parse(v.Replace("0x", ""), NumberStyles.HexNumber)
                Case "pan" : dev.PanId = CUShort(ParseNumber(v))
                Case "channel" : dev.Channel = CByte(ParseNumber(v))
                Case "node" : dev.NodeId = CUShort(ParseNumber(v))
                Case "password" : dev.Password = If(Normalize(v) = "none", Nothing, v)
                Case "link"
                    If Normalize(v) = "wired" Then
                        dev.IsWired = True
                    ElseIf Normalize(v) = "radio" Then
                        dev.IsWired = False
                    Else
                        Throw New FormatException("link must be radio or wired")
                    End If
                Case "associate" : dev.Associate = (Normalize(v) = "yes")
                Case "clock"
                    dev.ClockOffset = Date.ParseExact(v, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture).Subtract(Date.Now)
                Case "clock offset" : dev.ClockOffset = TimeSpan.FromMinutes(ParseNumber(v))
                Case "state" : dev.AppState = CByte(ParseNumber(v))
                Case "io" : dev.IoByte = CByte(ParseNumber(v))
                Case "counter" : dev.Counter = CUShort(ParseNumber(v))
                Case "ibit" : dev.IBIT = CUShort(ParseNumber(v))
                Case "cbit" : dev.CBIT = CUShort(ParseNumber(v))
                Case "por" : dev.PorReg = CByte(ParseNumber(v))
                Case "sp" : dev.SpReg = CByte(ParseNumber(v))
                Case "resets" : dev.Resets = CByte(ParseNumber(v))
                Case "vbatt" : dev.VbattRaw = CByte(ParseNumber(v))
                Case "vbatt status" : dev.VbattStatus = CByte(ParseNumber(v))
                Case "battery" : dev.BatteryCapacity = CUShort(ParseNumber(v))
                Case "t ambient" : dev.TAmbient = Single.Parse(v, CultureInfo.InvariantCulture)
                Case "t radiator" : dev.TRadiator = Single.Parse(v, CultureInfo.InvariantCulture)
                Case "heat rate" : dev.HeatRate = Single.Parse(v, CultureInfo.InvariantCulture)
                Case "heat cumulated" : dev.HeatCumulated = Single.Parse(v, CultureInfo.InvariantCulture)
                Case "mode" : dev.MeasurementMode = CByte(ParseNumber(v))
                Case "failure mask" : dev.FailureMask = CUShort(ParseNumber(v))
                Case "failure mask ui" : dev.FailureMaskUI = CUShort(ParseNumber(v))
                Case "rssi" : dev.Rssi = CByte(ParseNumber(v))
                Case "lqi" : dev.Lqi = CByte(ParseNumber(v))
                Case "revid" : dev.RevId = CUShort(ParseNumber(v))
                Case "wakeups" : dev.ValidWakeUps = CUShort(ParseNumber(v))
                Case "invalid wakeups" : dev.InvalidWakeUps = CUShort(ParseNumber(v))
                Case Else
                    Throw New FormatException("unknown key " & k)
            End Select
        End Sub

        ' Lower case with single spaces, for keys and section names.
        Private Shared Function Normalize(s As String) As String
            Return String.Join(" ", Words(s.ToLowerInvariant))
        End Function

        Private Shared Function Words(s As String) As String()
            Return s.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        Private Shared Sub SplitKeyValue(line As String, sep As String, ByRef k As String, ByRef v As String)
            Dim i As Integer = line.IndexOf(sep)
            If i < 0 Then Throw New FormatException("missing '" & sep & "'")
            k = Normalize(line.Substring(0, i))
            v = line.Substring(i + 1).Trim
            ' A comment may follow the value.
            Dim c As Integer = v.IndexOf("#")
            If c >= 0 Then v = v.Substring(0, c).Trim
        End Sub

        ' Decimal, or hexadecimal with a 0x prefix; a leading sign is allowed.
        Private Shared Function ParseNumber(s As String) As Integer
            s = s.Trim
            If s.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then Return Integer.Parse(s.Substring(2), NumberStyles.HexNumber)
            Return Integer.Parse(s, NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ParseDate(s As String) As Date
            Return Date.ParseExact(s.Trim, "yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
