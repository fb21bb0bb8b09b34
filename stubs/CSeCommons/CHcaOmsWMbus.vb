' Replacement for the maker's CSeCommons library (absent): OMS wireless M-Bus heat-cost-allocator frame (EN 13757-3 data records).
Imports System.Security.Cryptography

Namespace CSeCommons

    ''' <summary>
    ''' Frame of an OMS heat-cost allocator with the long transport header (CI &amp;H72): ID4 M2 Ver(= generation) Type ACC
    ''' Status Config2, then the data records, in clear (mode 0) or AES-128-CBC encrypted (mode 5, IV = M A 8×ACC,
    ''' decrypted data starting with 2F 2F). Records read, per storage number: HCA units (VIF 6E), date (VIF 6C, type G),
    ''' date and time (VIF 6D, type F), error flags (VIF FD 17), remaining battery lifetime in days (VIF FD 74); the
    ''' manufacturer-specific data (DIF 0F/1F) start with Family, Type, Model.
    ''' </summary>
    Public Class CHcaOmsWMbus
        Inherits CMBusPacket

        ''' <summary>One set of values of the allocator at one date.</summary>
        <Serializable()>
        Public Class CHCAMeasures
            Public UR As UShort
            Public Battery As UShort
            Public Failure As CDevice.t_FAILURE
        End Class

        Private Class CStorage
            Public HasDate As Boolean
            Public Time As Date
            Public HasUR As Boolean
            Public UR As UShort
            Public HasBattery As Boolean
            Public Battery As UShort
            Public ErrorFlags As UShort
        End Class

        Private Const LONG_HEADER_SIZE As Integer = 12

        Public Property GenerationField As Byte
        Public Property Status As Byte
        Public Property DeviceFamily As Byte
        Public Property DeviceType As Byte
        Public Property DeviceModel As Byte

        Private m_Result As READ_MEASURE_RESULT = READ_MEASURE_RESULT.WRONG_FRAME
        Private m_Measures As New SortedList(Of Date, CHCAMeasures)

        ''' <param name="frame">the received frame from the L field on (with or without the block CRCs)</param>
        ''' <param name="aesKey">AES key of the allocator as 32 hex digits (needed for encrypted frames)</param>
        Public Sub New(ByVal frame As Byte(), Optional ByVal aesKey As String = "")
            MyBase.New(frame)
            If m_Frame Is Nothing OrElse CI_Field <> CI_FIELD_TYPE.HCA_WMBUS_RESPONSE_LONG_TRANSPORT_ENCRYPTED_12 Then
                Return
            End If
            Dim h As Integer = ApplicationOffset
            If m_Frame.Length < h + LONG_HEADER_SIZE Then
                Return
            End If
            GenerationField = m_Frame(h + 6)
            Status = m_Frame(h + 9)
            Dim acc As Byte = m_Frame(h + 8)
            Dim mode As Integer = m_Frame(h + 11) And &H1F
            Dim encryptedBlocks As Integer = (m_Frame(h + 10) >> 4) And &HF

            Dim dataStart As Integer = h + LONG_HEADER_SIZE
            Dim data(m_Frame.Length - dataStart - 1) As Byte
            Array.Copy(m_Frame, dataStart, data, 0, data.Length)

            If mode = 5 AndAlso encryptedBlocks > 0 Then
                Dim key As Byte() = ParseKey(aesKey)
                Dim encLen As Integer = encryptedBlocks * 16
                If key Is Nothing OrElse data.Length < encLen Then
                    m_Result = READ_MEASURE_RESULT.DECRYPTION_FAILED
                    Return
                End If
                ' IV = M(2) ID(4) Ver Type, then 8 times the access number
                Dim iv(15) As Byte
                iv(0) = m_Frame(h + 4) : iv(1) = m_Frame(h + 5)
                iv(2) = m_Frame(h) : iv(3) = m_Frame(h + 1) : iv(4) = m_Frame(h + 2) : iv(5) = m_Frame(h + 3)
                iv(6) = m_Frame(h + 6) : iv(7) = m_Frame(h + 7)
                For i As Integer = 8 To 15
                    iv(i) = acc
                Next
                Dim plain As Byte()
                Using cipher As Aes = Aes.Create()
                    cipher.Mode = CipherMode.CBC
                    cipher.Padding = PaddingMode.None
                    cipher.Key = key
                    cipher.IV = iv
                    Using dec As ICryptoTransform = cipher.CreateDecryptor()
                        plain = dec.TransformFinalBlock(data, 0, encLen)
                    End Using
                End Using
                If plain(0) <> &H2F OrElse plain(1) <> &H2F Then
                    m_Result = READ_MEASURE_RESULT.DECRYPTION_FAILED
                    Return
                End If
                Array.Copy(plain, 0, data, 0, encLen)
            ElseIf mode <> 0 Then
                m_Result = READ_MEASURE_RESULT.DECRYPTION_FAILED
                Return
            End If

            If ReadRecords(data) Then
                m_Result = If(m_Measures.Count > 0, READ_MEASURE_RESULT.NONE, READ_MEASURE_RESULT.NO_MEASURES)
            Else
                m_Result = READ_MEASURE_RESULT.WRONG_FRAME
            End If
        End Sub

        ''' <summary>Adds the measures of the frame to measures (keyed by their date) and tells whether they could be read.</summary>
        Public Function ReadMeasures(ByRef measures As SortedList(Of Date, CHCAMeasures)) As READ_MEASURE_RESULT
            If measures Is Nothing Then
                measures = New SortedList(Of Date, CHCAMeasures)
            End If
            If m_Result = READ_MEASURE_RESULT.NONE Then
                For Each kv As KeyValuePair(Of Date, CHCAMeasures) In m_Measures
                    measures(kv.Key) = kv.Value
                Next
            End If
            Return m_Result
        End Function

        ''' <summary>Reads the data records into per-storage values, then builds one measure per storage with a date and HCA units.</summary>
        Private Function ReadRecords(ByVal data As Byte()) As Boolean
            Dim storages As New SortedDictionary(Of Integer, CStorage)
            Dim p As Integer = 0
            While p < data.Length
                Dim dif As Byte = data(p) : p += 1
                If dif = &H2F Then Continue While                  ' idle filler
                If dif = &HF OrElse dif = &H1F Then                ' manufacturer-specific data up to the end
                    If data.Length - p >= 3 Then
                        DeviceFamily = data(p) : DeviceType = data(p + 1) : DeviceModel = data(p + 2)
                    End If
                    Exit While
                End If
                If (dif And &HF) = &HF Then Exit While             ' other special functions: no more records

                Dim storage As Integer = (dif >> 6) And 1
                Dim func As Integer = (dif >> 4) And 3
                Dim ext As Byte = dif
                Dim shift As Integer = 1
                While (ext And &H80) <> 0
                    If p >= data.Length Then Return False
                    ext = data(p) : p += 1
                    storage = storage Or ((ext And &HF) << shift)
                    shift += 4
                End While

                If p >= data.Length Then Return False
                Dim vif As Byte = data(p) : p += 1
                Dim vifTable As Byte = 0
                Dim vifCode As Integer = vif And &H7F
                If vif = &HFD OrElse vif = &HFB Then
                    If p >= data.Length Then Return False
                    vifTable = vif
                    vifCode = data(p) And &H7F
                    ext = data(p) : p += 1
                Else
                    ext = vif
                End If
                While (ext And &H80) <> 0
                    If p >= data.Length Then Return False
                    ext = data(p) : p += 1
                End While
                If vifTable = 0 AndAlso vifCode = &H7C Then        ' plain-text unit: length + ASCII
                    If p >= data.Length Then Return False
                    p += 1 + data(p)
                End If

                Dim len As Integer
                Select Case dif And &HF
                    Case 0, 8 : len = 0
                    Case 1, 9 : len = 1
                    Case 2, &HA : len = 2
                    Case 3, &HB : len = 3
                    Case 4, 5, &HC : len = 4
                    Case 6, &HE : len = 6
                    Case 7 : len = 8
                    Case Else                                      ' &HD variable length
                        If p >= data.Length Then Return False
                        Dim lvar As Integer = data(p) : p += 1
                        If lvar < &HC0 Then
                            len = lvar
                        ElseIf lvar < &HF0 Then
                            len = lvar And &HF
                        Else
                            len = 4 * (lvar - &HEC)
                        End If
                End Select
                If p + len > data.Length Then Return False
                Dim value(len - 1) As Byte
                Array.Copy(data, p, value, 0, len)
                p += len

                If func <> 0 Then Continue While                   ' only instantaneous values
                Dim st As CStorage = Nothing
                If Not storages.TryGetValue(storage, st) Then
                    st = New CStorage
                    storages(storage) = st
                End If
                Dim isBcd As Boolean = (dif And &HF) >= 9
                If vifTable = 0 AndAlso vifCode = &H6E AndAlso len > 0 Then
                    st.UR = CUShort(Math.Min(ToNumber(value, isBcd), UShort.MaxValue))
                    st.HasUR = True
                ElseIf vifTable = 0 AndAlso vifCode = &H6C AndAlso len = 2 Then
                    st.HasDate = TypeGToDate(value, st.Time)
                ElseIf vifTable = 0 AndAlso vifCode = &H6D AndAlso len = 4 Then
                    st.HasDate = TypeFToDate(value, st.Time)
                ElseIf vifTable = &HFD AndAlso vifCode = &H17 AndAlso len > 0 Then
                    st.ErrorFlags = CUShort(ToNumber(value, isBcd) And &HFFFF)
                ElseIf vifTable = &HFD AndAlso vifCode = &H74 AndAlso len > 0 Then
                    st.Battery = CUShort(Math.Min(ToNumber(value, isBcd), UShort.MaxValue))
                    st.HasBattery = True
                End If
            End While

            Dim current As CStorage = Nothing
            storages.TryGetValue(0, current)
            For Each kv As KeyValuePair(Of Integer, CStorage) In storages
                Dim st As CStorage = kv.Value
                If Not (st.HasDate AndAlso st.HasUR) Then Continue For
                Dim m As New CHCAMeasures
                m.UR = st.UR
                If st.HasBattery Then
                    m.Battery = st.Battery
                ElseIf current IsNot Nothing AndAlso current.HasBattery Then
                    m.Battery = current.Battery
                End If
                If st.ErrorFlags <> 0 Then
                    m.Failure.ErrorCode = st.ErrorFlags
                    m.Failure.stTime.Year = CByte(st.Time.Year - 2000)
                    m.Failure.stTime.Month = CByte(st.Time.Month)
                    m.Failure.stTime.Day = CByte(st.Time.Day)
                    m.Failure.stTime.Hour = CByte(st.Time.Hour)
                    m.Failure.stTime.Minute = CByte(st.Time.Minute)
                    m.Failure.stTime.Second = CByte(st.Time.Second)
                End If
                m_Measures(st.Time) = m
            Next
            Return True
        End Function

        ''' <summary>Little-endian binary or BCD value.</summary>
        Private Shared Function ToNumber(ByVal value As Byte(), ByVal isBcd As Boolean) As Long
            Dim result As Long = 0
            For i As Integer = value.Length - 1 To 0 Step -1
                If isBcd Then
                    result = result * 100 + ((value(i) >> 4) And &HF) * 10 + (value(i) And &HF)
                Else
                    result = (result << 8) Or value(i)
                End If
            Next
            Return result
        End Function

        ''' <summary>Date type G (2 bytes): day b0 0-4, month b1 0-3, year b0 5-7 + b1 4-7 (years after 2000).</summary>
        Private Shared Function TypeGToDate(ByVal v As Byte(), ByRef d As Date) As Boolean
            Dim day As Integer = v(0) And &H1F
            Dim month As Integer = v(1) And &HF
            Dim year As Integer = ((v(0) And &HE0) >> 5) Or ((v(1) And &HF0) >> 1)
            Return MakeDate(2000 + year, month, day, 0, 0, d)
        End Function

        ''' <summary>Date and time type F (4 bytes): minute b0 0-5 (bit 7 = invalid), hour b1 0-4, then day, month and year as type G.</summary>
        Private Shared Function TypeFToDate(ByVal v As Byte(), ByRef d As Date) As Boolean
            If (v(0) And &H80) <> 0 Then Return False
            Dim minute As Integer = v(0) And &H3F
            Dim hour As Integer = v(1) And &H1F
            Dim day As Integer = v(2) And &H1F
            Dim month As Integer = v(3) And &HF
            Dim year As Integer = ((v(2) And &HE0) >> 5) Or ((v(3) And &HF0) >> 1)
            Return MakeDate(2000 + year, month, day, hour, minute, d)
        End Function

        Private Shared Function MakeDate(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer, ByVal hour As Integer, ByVal minute As Integer, ByRef d As Date) As Boolean
            If month < 1 OrElse month > 12 OrElse day < 1 OrElse day > Date.DaysInMonth(year, month) OrElse hour > 23 OrElse minute > 59 Then
                Return False
            End If
            d = New Date(year, month, day, hour, minute, 0)
            Return True
        End Function

        ''' <summary>16-byte key from 32 hex digits (other characters ignored); Nothing when not a key.</summary>
        Private Shared Function ParseKey(ByVal hex As String) As Byte()
            If hex Is Nothing Then Return Nothing
            Dim digits As New System.Text.StringBuilder
            For Each c As Char In hex
                If Uri.IsHexDigit(c) Then digits.Append(c)
            Next
            If digits.Length <> 32 Then Return Nothing
            Dim key(15) As Byte
            For i As Integer = 0 To 15
                key(i) = Convert.ToByte(digits.ToString(2 * i, 2), 16)
            Next
            Return key
        End Function

    End Class

End Namespace
