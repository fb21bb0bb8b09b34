' Checks a manual reading copied from a device display. Serial number, consumption and reading
' date are combined by XOR into a value that must equal the check digits entered from menu L.
' CheckIsOk and GetCheckDigits recompute from the current fields each time they are read.
' ComputeCheckDigits does the arithmetic, and GetDeviceStatus picks the formula from the range of
' the entered check value: 256 to 511 includes the date, 512 and above leaves it out.
Option Strict Off
Imports System.ComponentModel

Public Class CheckDisplayValue

    ' Matricola 9 cifre 
    ' Consumo 4 cifre
    ' Data   YY MM DD      ( 2000+YY ) / MM / DD
    Private m_SerialNumber As String
    ''' <summary>
    ''' Must fit in 0 to 65535, because ComputeCheckDigits converts it to UInt16. Any other value
    ''' sends the computation into its Catch, so the check fails.
    ''' </summary>
    Private m_Consumption As Integer
    Private m_ReadingDate As Date = Now
    Private m_CheckDigits As Integer ' V<256 bad code , 256 < V < 512 good value

    Public Enum e_VALUE_FORMAT
        NOT_RETIFIED = 0
        RETIFIED = 1
    End Enum

    Private m_deviceStatus As e_VALUE_FORMAT

    <Browsable(True)> _
    <CategoryAttribute("Informazioni di Verifica"),
    DescriptionAttribute("Tipo di Lettura Restituita")>
    Public ReadOnly Property Value_Format() As e_VALUE_FORMAT
        Get
            Return GetDeviceStatus(Me.CheckDigits)
        End Get
    End Property

    <Browsable(True)> _
    <CategoryAttribute("Lettura Manuale"),
    DescriptionAttribute("Matricola del Dispositivo")>
    Public Property SerialNumber() As String
        Get
            Return Me.m_SerialNumber
        End Get
        Set(ByVal value As String)
            Me.m_SerialNumber = value
            Dim b As Boolean = Me.CheckIsOk
            Dim digit As Integer = Me.GetCheckDigits
        End Set
    End Property

    <Browsable(True)> _
    <CategoryAttribute("Lettura Manuale"),
    DescriptionAttribute("Lettura del Menu d e del Menu A")>
    Public Property ReadingDate() As Date
        Get
            Return Me.m_ReadingDate
        End Get
        Set(ByVal value As Date)
            Me.m_ReadingDate = value
            Dim b As Boolean = Me.CheckIsOk
            Dim digit As Integer = Me.GetCheckDigits
        End Set
    End Property

    <Browsable(True)> _
    <CategoryAttribute("Lettura Manuale"),
    DescriptionAttribute("Lettura del Menu E")>
    Public Property Consumption() As Integer
        Get
            Return Me.m_Consumption
        End Get
        Set(ByVal value As Integer)
            Me.m_Consumption = value
            Dim b As Boolean = Me.CheckIsOk
            Dim digit As Integer = Me.GetCheckDigits
        End Set
    End Property

    <Browsable(True)> _
    <CategoryAttribute("Lettura Manuale"),
    DescriptionAttribute("Lettura del Menu L")>
    Public Property CheckDigits() As Integer
        Get
            Return Me.m_CheckDigits
        End Get
        Set(ByVal value As Integer)
            Me.m_CheckDigits = value
        End Set
    End Property

    <Browsable(True)> _
    <CategoryAttribute("Informazioni di Verifica"),
    DescriptionAttribute("Computo della Cifra di Verifica da confrontate con Menu L")>
    Public ReadOnly Property GetCheckDigits() As Integer
        Get
            ' Uses the format implied by the entered CheckDigits. The expected value shown
            ' therefore changes when CheckDigits crosses 256 or 512.
            Return ComputeCheckDigits(GetDeviceStatus(CheckDigits), Consumption, Me.ReadingDate, Me.SerialNumber)
        End Get
    End Property

    <Browsable(True)> _
    <CategoryAttribute("Informazioni di Verifica"),
    DescriptionAttribute("Restituisce la conformità della lettura manuale")>
    Public ReadOnly Property CheckIsOk() As Boolean
        Get
            Return VerifyCheckDigits(Me.SerialNumber, Me.Consumption, Me.ReadingDate, Me.CheckDigits)
        End Get
    End Property

    Private Function GetDeviceStatus(ByVal value As Integer) As e_VALUE_FORMAT
        ' Values of 512 and above select the formula without the date, and 256 to 511 select the
        ' one with the date. Anything lower reaches End Function with no Return and yields the
        ' default 0, which is NOT_RETIFIED.
        If value >= &H200 Then ' Il valore è oltre la soglia ? 
            Return e_VALUE_FORMAT.NOT_RETIFIED
        ElseIf (value >= &H100) And (value < &H200) Then
            Return e_VALUE_FORMAT.RETIFIED
        End If

    End Function

    Sub New()

    End Sub

    Public Function VerifyCheckDigits(serialNumber As String,
                                      ByVal Consumption As Integer,
                                      ByVal dateReading As Date,
                                      ByVal CheckDigit As Integer) As Boolean
        ' Because the format comes from the value being checked, a CheckDigit below 256 or above
        ' 767 can never match: the computed value always lies between 256 and 767.
        If ComputeCheckDigits(GetDeviceStatus(CheckDigit), Consumption, dateReading, serialNumber) = CheckDigit Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>Computo Valore di Verifica lettura manuale
    ''' In questo caso possiamo avere una Comparazione normale oppure una lettura manuale in guasto
    ''' In quest'ultimo caso la data non è significativa</summary>
    ''' <param name="Consumption">Lettura da Comparare</param>
    ''' <param name="dateReading">Lettura da Comparare</param>
    ''' <returns>Restituisce Cifra di Controllo </returns>
    Public Function ComputeCheckDigits(ByVal DeviceStatus As e_VALUE_FORMAT,
                                       ByVal Consumption As Integer,
                                       ByVal dateReading As Date,
                                       ByVal serialNumber As String) As Integer
        Dim matricola() As Byte = Nothing
        Dim C7 As Byte, C8 As Byte
        Dim Buf As UInt16
        Try
            ' Queste variabili sono utilizzate nel calcolo del vvvv
            SEUTILS.CUtils.ConvertUint16ToBytes(Convert.ToUInt16(Consumption), C8, C7)

            ' Every byte from the serial number is XORed into Buf below, so Buf never exceeds 255.
            SEUTILS.CUtils.ConvertOneStringToByteArray(serialNumber, matricola, True, 8)

            ' ora con le variabili impostate eseguiamo il computo di vvvv
            Buf = 0
            ' qui possiamo scrivere sequenzialmente per adesso Buf contiente
            ' le matricole
            Buf = Buf Xor C7
            ' XOR ignores order, so which of C7 and C8 holds the high byte does not change the
            ' result. For example, consumption &H1234 gives &H12 Xor &H34 = &H26 before the serial
            ' bytes are applied.
            Buf = Buf Xor C8

            For idx As Integer = 0 To (matricola.Length - 1)
                Buf = Buf Xor matricola(idx)
            Next
            '
            If DeviceStatus = e_VALUE_FORMAT.NOT_RETIFIED Then
                ' Without a date the result is Buf + 512, in the range 512 to 767, which
                ' GetDeviceStatus reads back as NOT_RETIFIED.
                ComputeCheckDigits = (Buf + Convert.ToUInt16(512))
            Else
                ' The year is stored as years after 2000, so a date before 2000 or after 2255
                ' overflows CByte and ends in the Catch. For example, 15 March 2024 XORs in 24, 3
                ' and 15, and the result is Buf + 256. A Date.MinValue date leaves the result
                ' unset, so the function returns 0.
                If dateReading > Date.MinValue Then
                    Dim C3, C4, C5 As Byte
                    C3 = CByte(dateReading.Year - 2000)
                    C4 = CByte(dateReading.Month)
                    C5 = CByte(dateReading.Day)
                    Buf = Buf Xor C3
                    Buf = Buf Xor C4
                    Buf = Buf Xor C5
                    ComputeCheckDigits = (Buf + Convert.ToUInt16(256))
                End If
            End If
        Catch ex As Exception
            ' On any conversion failure the result is one more than the stored CheckDigits.
            ' CheckIsOk compares against that same stored value, so it reports a mismatch.
            Return CheckDigits + 1
        End Try
    End Function

End Class
