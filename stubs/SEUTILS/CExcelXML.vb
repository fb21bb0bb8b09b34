' Replacement for the maker's SEUTILS library (absent): DataTable export as an XML Spreadsheet 2003 (.xls) file.
Imports System.Data
Imports System.Globalization
Imports System.Xml

Namespace SEUTILS

    ''' <summary>
    ''' Open starts the workbook file, AddWorksheet writes one DataTable as a sheet (column names
    ''' in the first row), Close ends and closes the file. Excel and LibreOffice open it as .xls.
    ''' </summary>
    Public Class CExcelXML

        Private Const NS_SS As String = "urn:schemas-microsoft-com:office:spreadsheet"
        Private m_Writer As XmlWriter

        Public Sub New()
        End Sub

        Public Sub Open(ByVal filename As String)
            Close()
            Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New System.Text.UTF8Encoding(False)}
            m_Writer = XmlWriter.Create(filename, settings)
            m_Writer.WriteStartDocument()
            m_Writer.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
            m_Writer.WriteStartElement("", "Workbook", NS_SS)
            m_Writer.WriteAttributeString("xmlns", "o", Nothing, "urn:schemas-microsoft-com:office:office")
            m_Writer.WriteAttributeString("xmlns", "x", Nothing, "urn:schemas-microsoft-com:office:excel")
            m_Writer.WriteAttributeString("xmlns", "ss", Nothing, NS_SS)
            StartElement("Styles")
            WriteStyle("Default", Nothing, False)
            WriteStyle("sHeader", Nothing, True)
            WriteStyle("sDate", "General Date", False)
            m_Writer.WriteEndElement()
        End Sub

        ' Elements in the default namespace, attributes with the ss: prefix, as Excel writes them.
        Private Sub StartElement(ByVal name As String)
            m_Writer.WriteStartElement("", name, NS_SS)
        End Sub

        Private Sub WriteStyle(ByVal id As String, ByVal numberFormat As String, ByVal boBold As Boolean)
            StartElement("Style")
            m_Writer.WriteAttributeString("ss", "ID", NS_SS, id)
            If id = "Default" Then m_Writer.WriteAttributeString("ss", "Name", NS_SS, "Normal")
            If boBold Then
                StartElement("Font")
                m_Writer.WriteAttributeString("ss", "Bold", NS_SS, "1")
                m_Writer.WriteEndElement()
            End If
            If numberFormat IsNot Nothing Then
                StartElement("NumberFormat")
                m_Writer.WriteAttributeString("ss", "Format", NS_SS, numberFormat)
                m_Writer.WriteEndElement()
            End If
            m_Writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' One sheet named name (cut to 31 chars, []:*?/\ replaced) with the rows of dt;
        ''' boSkipHeader leaves out the row of column names.
        ''' </summary>
        Public Sub AddWorksheet(ByVal name As String, ByVal dt As DataTable, ByVal boSkipHeader As Boolean)
            If m_Writer Is Nothing Then Throw New InvalidOperationException("CExcelXML: Open was not called")
            Dim sheetName As String = If(name, "Sheet1")
            For Each c As Char In "[]:*?/\"
                sheetName = sheetName.Replace(c, "_"c)
            Next
            If sheetName.Length > 31 Then sheetName = sheetName.Substring(0, 31)
            If sheetName = "" Then sheetName = "Sheet1"

            StartElement("Worksheet")
            m_Writer.WriteAttributeString("ss", "Name", NS_SS, sheetName)
            StartElement("Table")
            If dt IsNot Nothing Then
                If Not boSkipHeader Then
                    StartElement("Row")
                    For Each col As DataColumn In dt.Columns
                        WriteCell("String", col.ColumnName, "sHeader")
                    Next
                    m_Writer.WriteEndElement()
                End If
                For Each row As DataRow In dt.Rows
                    StartElement("Row")
                    For Each v As Object In row.ItemArray
                        WriteValue(v)
                    Next
                    m_Writer.WriteEndElement()
                Next
            End If
            m_Writer.WriteEndElement()
            m_Writer.WriteEndElement()
        End Sub

        Private Sub WriteValue(ByVal v As Object)
            If v Is Nothing OrElse IsDBNull(v) Then
                StartElement("Cell")
                m_Writer.WriteEndElement()
                Return
            End If
            Select Case Type.GetTypeCode(v.GetType)
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Decimal
                    WriteCell("Number", Convert.ToString(v, CultureInfo.InvariantCulture), Nothing)
                Case TypeCode.Single, TypeCode.Double
                    Dim d As Double = Convert.ToDouble(v)
                    If Double.IsNaN(d) OrElse Double.IsInfinity(d) Then
                        WriteCell("String", Convert.ToString(v, CultureInfo.InvariantCulture), Nothing)
                    Else
                        WriteCell("Number", Convert.ToString(v, CultureInfo.InvariantCulture), Nothing)
                    End If
                Case TypeCode.Boolean
                    WriteCell("Boolean", If(CBool(v), "1", "0"), Nothing)
                Case TypeCode.DateTime
                    Dim da As Date = CDate(v)
                    ' Excel has no dates before 1900: those are written as text.
                    If da.Year < 1900 Then
                        WriteCell("String", da.ToString, Nothing)
                    Else
                        WriteCell("DateTime", da.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture), "sDate")
                    End If
                Case Else
                    WriteCell("String", v.ToString, Nothing)
            End Select
        End Sub

        Private Sub WriteCell(ByVal dataType As String, ByVal text As String, ByVal styleId As String)
            StartElement("Cell")
            If styleId IsNot Nothing Then m_Writer.WriteAttributeString("ss", "StyleID", NS_SS, styleId)
            StartElement("Data")
            m_Writer.WriteAttributeString("ss", "Type", NS_SS, dataType)
            ' Control characters (e.g. NUL from device strings) are not allowed in XML.
            m_Writer.WriteString(New String(text.Where(Function(c) c >= " "c OrElse c = ControlChars.Tab OrElse c = ControlChars.Cr OrElse c = ControlChars.Lf).ToArray))
            m_Writer.WriteEndElement()
            m_Writer.WriteEndElement()
        End Sub

        Public Sub Close()
            If m_Writer Is Nothing Then Return
            m_Writer.WriteEndElement()
            m_Writer.WriteEndDocument()
            m_Writer.Close()
            m_Writer = Nothing
        End Sub

    End Class

End Namespace
