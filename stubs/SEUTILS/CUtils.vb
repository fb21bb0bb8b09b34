' Replacement for the maker's SEUTILS library (absent): byte, text, date and table conversions.
Imports System.Data
Imports System.Globalization
Imports System.Windows.Forms

Namespace SEUTILS

    ''' <summary>
    ''' Conversion helpers. Multi-byte helpers take and return the bytes most-significant first in
    ''' the argument list; callers pass (buf(i+1), buf(i)), so the wire is little-endian.
    ''' </summary>
    Public Class CUtils

        Public Sub New()
        End Sub

#Region "Bytes <-> numbers"

        Public Shared Function ConvertBytesToUint16(ByVal msb As Byte, ByVal lsb As Byte) As UShort
            Return CUShort((CInt(msb) << 8) Or lsb)
        End Function

        Public Shared Function ConvertBytesToInt16(ByVal msb As Byte, ByVal lsb As Byte) As Short
            Return BitConverter.ToInt16(BitConverter.GetBytes(ConvertBytesToUint16(msb, lsb)), 0)
        End Function

        Public Shared Sub ConvertUint16ToBytes(ByVal value As UShort, ByRef msb As Byte, ByRef lsb As Byte)
            msb = CByte(value >> 8)
            lsb = CByte(value And &HFFUS)
        End Sub

        Public Shared Sub Int16ToBytes(ByVal value As Short, ByRef msb As Byte, ByRef lsb As Byte)
            ConvertUint16ToBytes(BitConverter.ToUInt16(BitConverter.GetBytes(value), 0), msb, lsb)
        End Sub

        Public Shared Sub ConvertInt16ToBytes(ByVal value As Short, ByRef msb As Byte, ByRef lsb As Byte)
            Int16ToBytes(value, msb, lsb)
        End Sub

        Public Shared Function ConvertBytesToUint32(ByVal b3 As Byte, ByVal b2 As Byte, ByVal b1 As Byte, ByVal b0 As Byte) As UInteger
            Return (CUInt(b3) << 24) Or (CUInt(b2) << 16) Or (CUInt(b1) << 8) Or CUInt(b0)
        End Function

        ''' <summary>b3 receives the most significant byte, b0 the least significant.</summary>
        Public Shared Sub ConvertUint32ToBytes(ByVal value As UInteger, ByRef b3 As Byte, ByRef b2 As Byte, ByRef b1 As Byte, ByRef b0 As Byte)
            b3 = CByte((value >> 24) And &HFFUI)
            b2 = CByte((value >> 16) And &HFFUI)
            b1 = CByte((value >> 8) And &HFFUI)
            b0 = CByte(value And &HFFUI)
        End Sub

        ''' <summary>Four bytes, index 0 = most significant.</summary>
        Public Sub ConvertUint32ToByteArray(ByVal value As UInteger, ByRef buffer As Byte())
            ReDim buffer(3)
            ConvertUint32ToBytes(value, buffer(0), buffer(1), buffer(2), buffer(3))
        End Sub

        ''' <summary>IEEE-754 single from b3 (MSB) .. b0 (LSB); digits >= 0 rounds, -1 keeps the value.</summary>
        Public Shared Function ConvertBytesToFloat(ByVal b3 As Byte, ByVal b2 As Byte, ByVal b1 As Byte, ByVal b0 As Byte, ByVal digits As Integer) As Single
            Dim f As Single = BitConverter.ToSingle(BitConverter.GetBytes(ConvertBytesToUint32(b3, b2, b1, b0)), 0)
            If digits >= 0 AndAlso Not Single.IsNaN(f) AndAlso Not Single.IsInfinity(f) Then
                f = CSng(Math.Round(CDbl(f), Math.Min(digits, 15)))
            End If
            Return f
        End Function

        Public Shared Sub ConvertFloatToBytes(ByVal value As Single, ByRef b3 As Byte, ByRef b2 As Byte, ByRef b1 As Byte, ByRef b0 As Byte)
            ConvertUint32ToBytes(BitConverter.ToUInt32(BitConverter.GetBytes(value), 0), b3, b2, b1, b0)
        End Sub

#End Region

#Region "Bytes <-> strings"

        ''' <summary>ASCII text of data(offset) .. data(lastIndex); NUL reads as a space.</summary>
        Public Shared Function ConvertBytesToString(ByVal data As Byte(), ByVal offset As Integer, ByVal lastIndex As Integer, ByRef result As String) As Boolean
            Try
                Dim sb As New System.Text.StringBuilder
                For i As Integer = offset To lastIndex
                    If data(i) = 0 Then
                        sb.Append(" "c)
                    Else
                        sb.Append(Chr(data(i)))
                    End If
                Next
                result = sb.ToString
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Fixed slot of length bytes: the text, cut to length, then padding with NUL when
        ''' boPadWithNull (readers turn NUL into a space and Trim) or with spaces otherwise.
        ''' </summary>
        Public Shared Sub ConvertOneStringToByteArray(ByVal s As String, ByRef buffer As Byte(), ByVal boPadWithNull As Boolean, ByVal length As Integer)
            If s Is Nothing Then s = ""
            ReDim buffer(length - 1)
            For i As Integer = 0 To length - 1
                If i < s.Length Then
                    buffer(i) = CByte(Asc(s.Chars(i)) And &HFF)
                ElseIf boPadWithNull Then
                    buffer(i) = 0
                Else
                    buffer(i) = &H20
                End If
            Next
        End Sub

        ''' <summary>16 hex digits, with or without "0x"; anything else gives 0.</summary>
        Public Shared Sub ConvertString2DestAddr(ByVal s As String, ByRef addr As ULong)
            Dim v As ULong
            If s Is Nothing Then s = ""
            s = s.Trim
            If s.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then s = s.Substring(2)
            If ULong.TryParse(s, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, v) Then
                addr = v
            Else
                addr = 0
            End If
        End Sub

        Public Shared Sub Convert64BitXbeeAddrToString(ByVal addr As ULong, ByRef s As String)
            s = addr.ToString("X16")
        End Sub

#End Region

#Region "Text typed in the forms"

        ' Decimal, or hexadecimal with a "0x" prefix, as the forms show the values.
        Private Shared Function ParseUnsigned(ByVal s As String, ByVal max As ULong, ByRef value As ULong) As Boolean
            Dim v As ULong
            If s Is Nothing Then Return False
            s = s.Trim
            If s.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                If Not ULong.TryParse(s.Substring(2), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, v) Then Return False
            ElseIf Not ULong.TryParse(s, NumberStyles.None, CultureInfo.InvariantCulture, v) Then
                Return False
            End If
            If v > max Then Return False
            value = v
            Return True
        End Function

        Public Shared Function ConvertString2Uint16(ByVal s As String, ByRef value As UShort) As Boolean
            Dim v As ULong
            If Not ParseUnsigned(s, UShort.MaxValue, v) Then Return False
            value = CUShort(v)
            Return True
        End Function

        Public Shared Function ConvertString2NodeId(ByVal s As String, ByRef value As UShort) As Boolean
            Return ConvertString2Uint16(s, value)
        End Function

        Public Shared Function ConvertStringToByteValue(ByVal s As String, ByRef value As Byte) As Boolean
            Dim v As ULong
            If Not ParseUnsigned(s, Byte.MaxValue, v) Then Return False
            value = CByte(v)
            Return True
        End Function

        ''' <summary>Accepts "," or "." as decimal mark (the forms show Single.ToString of the current culture).</summary>
        Public Shared Function ConvertStringToFloat(ByVal s As String, ByRef value As Single) As Boolean
            Dim v As Single
            If s Is Nothing Then Return False
            s = s.Trim.Replace(","c, "."c)
            If Not Single.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then Return False
            If Single.IsNaN(v) OrElse Single.IsInfinity(v) Then Return False
            value = v
            Return True
        End Function

        ''' <summary>Replaces the "." of CSV numbers with the current culture's decimal separator.</summary>
        Public Function FixGlobalizationChar(ByVal s As String) As String
            Return s.Replace(".", NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
        End Function

#End Region

#Region "Dates"

        ''' <summary>Six bytes Y M D h m s (Y = year - 2000); boBCD decodes BCD bytes.</summary>
        Public Shared Function ConvertBytesToTimeStamp(ByVal b0 As Byte, ByVal b1 As Byte, ByVal b2 As Byte, ByVal b3 As Byte, ByVal b4 As Byte, ByVal b5 As Byte, ByVal boBCD As Boolean) As t_TIMESTAMP
            Dim ts As New t_TIMESTAMP
            Dim b() As Byte = {b0, b1, b2, b3, b4, b5}
            If boBCD Then
                For i As Integer = 0 To 5
                    b(i) = CByte(((b(i) >> 4) * 10 + (b(i) And &HF)) And &HFF)
                Next
            End If
            ts.Year = b(0)
            ts.Month = b(1)
            ts.Day = b(2)
            ts.Hour = b(3)
            ts.Minute = b(4)
            ts.Second = b(5)
            Return ts
        End Function

        ''' <summary>False when the six bytes are no possible date (e.g. 0xFF fields).</summary>
        Public Shared Function ConvertTimeStampToDate(ByVal y As Byte, ByVal mo As Byte, ByVal d As Byte, ByVal h As Byte, ByVal mi As Byte, ByVal s As Byte, ByRef daDate As Date, Optional ByVal boShowException As Boolean = False) As Boolean
            Try
                daDate = New Date(2000 + y, mo, d, h, mi, s)
                Return True
            Catch ex As Exception
                If boShowException Then MessageBox.Show(ex.Message)
                Return False
            End Try
        End Function

        Public Shared Function ConvertTMTCTimeStampToDate2(ByVal ts As t_TIMESTAMP, ByRef daDate As Date) As Boolean
            Return ConvertTimeStampToDate(ts.Year, ts.Month, ts.Day, ts.Hour, ts.Minute, ts.Second, daDate, False)
        End Function

        Public Shared Function ConvertDateToTimestamp(ByVal d As Date) As t_TIMESTAMP
            Dim ts As New t_TIMESTAMP
            ts.Year = CByte(d.Year Mod 100)
            ts.Month = CByte(d.Month)
            ts.Day = CByte(d.Day)
            ts.Hour = CByte(d.Hour)
            ts.Minute = CByte(d.Minute)
            ts.Second = CByte(d.Second)
            Return ts
        End Function

        ''' <summary>dd/MM/yyyy HH:mm:ss of the raw fields.</summary>
        Public Function FormatDateTimeToString(ByVal ts As t_TIMESTAMP) As String
            Return ts.Day.ToString("00") & "/" & ts.Month.ToString("00") & "/" & (2000 + ts.Year).ToString & " " &
                   ts.Hour.ToString("00") & ":" & ts.Minute.ToString("00") & ":" & ts.Second.ToString("00")
        End Function

        ''' <summary>
        ''' The 6-char install date "yyMMdd" (the install form writes yyMMddhhmmss into a 6-byte
        ''' slot). Nothing (Date.MinValue) when the text is no date.
        ''' </summary>
        Public Shared Function ConvertInstallDateStringToDate(ByVal s As String) As Date
            Dim yy, mm, dd As Integer
            If s Is Nothing Then Return Nothing
            s = s.Trim
            If s.Length < 6 Then Return Nothing
            If Not Integer.TryParse(s.Substring(0, 2), NumberStyles.None, CultureInfo.InvariantCulture, yy) OrElse
               Not Integer.TryParse(s.Substring(2, 2), NumberStyles.None, CultureInfo.InvariantCulture, mm) OrElse
               Not Integer.TryParse(s.Substring(4, 2), NumberStyles.None, CultureInfo.InvariantCulture, dd) Then
                Return Nothing
            End If
            Try
                Return New Date(2000 + yy, mm, dd)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>dayOfYear is 0-based (callers pass DayOfYear - 1).</summary>
        Public Shared Function ConvertDayOfYearToDate(ByVal dayOfYear As Integer, ByVal year As Integer) As Date
            Return New Date(year, 1, 1).AddDays(dayOfYear)
        End Function

#End Region

#Region "Tables"

        ''' <summary>First line = column names, one row per further non-empty line, all text columns.</summary>
        Public Function ConvertCSVStringToDataTable(ByVal content As String, ByVal separator As String, ByRef dt As DataTable) As Boolean
            Try
                If content Is Nothing Then Return False
                Dim lines() As String = content.Replace(vbCr, "").Split(New Char() {ControlChars.Lf})
                Dim table As New DataTable
                Dim boHeader As Boolean = False
                For Each line As String In lines
                    If line.Trim = "" Then Continue For
                    Dim fields() As String = line.Split(New String() {separator}, StringSplitOptions.None)
                    If Not boHeader Then
                        For Each f As String In fields
                            table.Columns.Add(f.Trim, GetType(String))
                        Next
                        boHeader = True
                    Else
                        Dim row As DataRow = table.NewRow
                        For i As Integer = 0 To Math.Min(fields.Length, table.Columns.Count) - 1
                            row(i) = fields(i).Trim
                        Next
                        table.Rows.Add(row)
                    End If
                Next
                If Not boHeader Then Return False
                dt = table
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Shared Function FormatByte(ByVal v As Byte, ByVal boShowHex As Boolean) As String
            If boShowHex Then Return "0x" & v.ToString("X2")
            Return v.ToString
        End Function

        ''' <summary>
        ''' Writes the bytes into column "Value". A memory-map table (column "offdec" = decimal byte
        ''' address) gets data(offdec - startAddr) on each row; any other table is refilled with one
        ''' Address/Value row per byte. Indexes 0 .. size (and within data) are used.
        ''' </summary>
        Public Shared Function PopulateRawArrayIntoTable(ByRef dt As DataTable, ByVal startAddr As Integer, ByVal size As Integer, ByVal data As Byte(), ByVal boShowHex As Boolean) As Boolean
            Try
                If data Is Nothing Then Return False
                If dt Is Nothing Then dt = New DataTable
                If Not dt.Columns.Contains("Value") Then dt.Columns.Add("Value", GetType(String))
                Dim last As Integer = Math.Min(size, data.Length - 1)
                If dt.Columns.Contains("offdec") Then
                    For Each row As DataRow In dt.Rows
                        Dim addr As Integer
                        If Integer.TryParse(row("offdec").ToString.Trim, addr) AndAlso addr - startAddr >= 0 AndAlso addr - startAddr <= last Then
                            row("Value") = FormatByte(data(addr - startAddr), boShowHex)
                        Else
                            row("Value") = DBNull.Value
                        End If
                    Next
                Else
                    If Not dt.Columns.Contains("Address") Then dt.Columns.Add("Address", GetType(String)).SetOrdinal(0)
                    dt.Rows.Clear()
                    For i As Integer = 0 To last
                        Dim row As DataRow = dt.NewRow
                        If boShowHex Then
                            row("Address") = "0x" & (startAddr + i).ToString("X4")
                        Else
                            row("Address") = (startAddr + i).ToString
                        End If
                        row("Value") = FormatByte(data(i), boShowHex)
                        dt.Rows.Add(row)
                    Next
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Shared Function CsvField(ByVal o As Object) As String
            Dim s As String = If(o Is Nothing OrElse IsDBNull(o), "", o.ToString)
            If s.Contains(";") OrElse s.Contains("""") OrElse s.Contains(vbLf) Then
                s = """" & s.Replace("""", """""") & """"
            End If
            Return s
        End Function

        ''' <summary>
        ''' ";"-separated text of what the grid shows (visible columns and rows, display order);
        ''' without a filled grid, every column and row of dt.
        ''' </summary>
        Public Shared Sub SaveDataTableToFile(ByVal dt As DataTable, ByVal filename As String, ByVal dgv As DataGridView)
            Using sw As New IO.StreamWriter(filename, False, System.Text.Encoding.UTF8)
                If dgv IsNot Nothing AndAlso dgv.Rows.Count > 0 Then
                    Dim cols As New List(Of DataGridViewColumn)
                    For Each c As DataGridViewColumn In dgv.Columns
                        If c.Visible Then cols.Add(c)
                    Next
                    cols.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
                    sw.WriteLine(String.Join(";", cols.Select(Function(c) CsvField(c.HeaderText))))
                    For Each r As DataGridViewRow In dgv.Rows
                        If r.IsNewRow OrElse Not r.Visible Then Continue For
                        sw.WriteLine(String.Join(";", cols.Select(Function(c) CsvField(r.Cells(c.Index).Value))))
                    Next
                ElseIf dt IsNot Nothing Then
                    sw.WriteLine(String.Join(";", dt.Columns.Cast(Of DataColumn).Select(Function(c) CsvField(c.ColumnName))))
                    For Each r As DataRow In dt.Rows
                        sw.WriteLine(String.Join(";", r.ItemArray.Select(Function(o) CsvField(o))))
                    Next
                End If
            End Using
        End Sub

#End Region

#Region "Misc"

        ''' <summary>The member's Description attribute (ml_DescriptionAttribute derives from it), else its name.</summary>
        Public Shared Function GetDescription(ByVal value As [Enum]) As String
            Dim fi As Reflection.FieldInfo = value.GetType.GetField(value.ToString)
            If fi IsNot Nothing Then
                Dim attrs() As Object = fi.GetCustomAttributes(GetType(System.ComponentModel.DescriptionAttribute), False)
                If attrs.Length > 0 Then Return CType(attrs(0), System.ComponentModel.DescriptionAttribute).Description
            End If
            Return value.ToString
        End Function

        ''' <summary>Waits ms milliseconds while the forms keep processing their messages.</summary>
        Public Shared Sub waitTime(ByVal ms As Integer)
            Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew
            While sw.ElapsedMilliseconds < ms
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
        End Sub

#End Region

    End Class

End Namespace
