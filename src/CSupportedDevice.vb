' Reports which device models each series supports and the highest firmware version this release
' handles for each. GetAllSupportedDevices walks every e_SERIES value,
' GetSupportedDevicesFromSerie turns each series' model strings into text lines, and
' GetLastSupportedFirmwareVersion supplies the firmware part of each line from CDeviceJUST868.
' Series with no models add nothing to the final text.
Imports CSeCommons
Imports SEUTILS.CUtils

Public Class CSupportedDevice
    ''' <summary>
    ''' The PATCH_ thresholds are instance fields, each one patch level above the matching shared
    ''' minimum: 0.9.3 against 0.9.2 for 100R, and 0.1.4 against 0.1.3 for 100N.
    ''' </summary>
    Public PATCH_MIN_100R_HCA_VERSION_POWERSAVE_SUPPORTED As New Version(0, 9, 3)
    Public PATCH_MIN_100N_HCA_VERSION_POWERSAVE_SUPPORTED As New Version(0, 1, 4)
    Public Shared MIN_100R_HCA_VERSION_POWERSAVE_SUPPORTED As New Version(0, 9, 2)
    Public Shared MIN_100N_HCA_VERSION_POWERSAVE_SUPPORTED As New Version(0, 1, 3)

    Public Enum e_SERIES
        JUST
        GIUSTO
        CONTO
    End Enum

    ''' <summary>
    ''' Returns the e_SERIES names in declaration order: JUST, GIUSTO, CONTO.
    ''' </summary>
    Public Shared ReadOnly Property GetSeries_StringList() As String()
        Get

            Dim Result As String() = [Enum].GetNames(GetType(e_SERIES))

            For Each s As String In Result
                Dim temp As String = s.Replace("-", " ")
            Next

            Return Result
        End Get
    End Property

    Public Shared ReadOnly Property GetSupportedModels(Serie As e_SERIES) As List(Of String)
        Get

            Dim arrList As New List(Of String)

            ' Only GIUSTO and CONTO have cases, each adding six model strings (R, RE, N, NE,
            ' NOMSWMBUS and NEOMSWMBUS variants); JUST yields an empty list, which the callers
            ' treat as no models.
            Select Case Serie

                Case e_SERIES.GIUSTO

                    arrList.Add(CDevice.GIUSTO100R_DEVICE_STRING)
                    arrList.Add(CDevice.GIUSTO100RE_DEVICE_STRING)

                    arrList.Add(CDevice.GIUSTO100N_DEVICE_STRING)
                    arrList.Add(CDevice.GIUSTO100NE_DEVICE_STRING)

                    arrList.Add(CDevice.GIUSTO100NOMSWMBUS_DEVICE_STRING)
                    arrList.Add(CDevice.GIUSTO100NEOMSWMBUS_DEVICE_STRING)

                Case e_SERIES.CONTO

                    arrList.Add(CDevice.CONTO100R_DEVICE_STRING)
                    arrList.Add(CDevice.CONTO100RE_DEVICE_STRING)

                    arrList.Add(CDevice.CONTO100N_DEVICE_STRING)
                    arrList.Add(CDevice.CONTO100NE_DEVICE_STRING)

                    arrList.Add(CDevice.CONTO100NOMSWMBUS_DEVICE_STRING)
                    arrList.Add(CDevice.CONTO100NEOMSWMBUS_DEVICE_STRING)

            End Select
            Return arrList
        End Get
    End Property

    'Ritorna la stringa delle versioni massime del firmware supportate da questa release
    Private Shared ReadOnly Property GetLastSupportedFirmwareVersion(Model As String) As String
        Get
            Dim Result As String
            Dim ftemp As String

            ftemp = CDeviceJUST868.GetLastSupportedFirmware(Model)

            ' An empty lookup result becomes "unknown", so the model line reads "Firmware <=
            ' unknown" instead of ending blank.
            If ftemp = "" Then
                Result = "unknown"
            Else
                Result = ftemp
            End If


            Return Result
        End Get
    End Property

    'Ritorna la lista dei dei modelli gestiti da questa release
    Public Shared Function GetSupportedDevicesFromSerie(serie As e_SERIES) As List(Of String)
        Dim _List As New List(Of String)
        Dim L2 As List(Of String)
        Dim LastFirmware As String

        L2 = GetSupportedModels(serie)

        ' Each model becomes one line such as "Model: <model>, Firmware <= unknown", kept in the
        ' order GetSupportedModels returns.
        If L2.Count > 0 Then
            For i = 0 To L2.Count - 1
                Dim item As String = L2(i)

                LastFirmware = GetLastSupportedFirmwareVersion(L2(i))

                _List.Add("Model: " & L2(i) & ", Firmware <= " & LastFirmware)
            Next
        End If

        Return _List
    End Function

    ''' <summary>
    ''' Ritorna la stringa corrispondente al tipo di strumento gestito da questa release e la massima versione di firmware gestita in questa release
    ''' </summary>
    Public Shared Function GetAllSupportedDevices() As String

        Dim L As List(Of String)
        Dim Result As String = ""

        For Each serie In [Enum].GetValues(GetType(e_SERIES))
            L = GetSupportedDevicesFromSerie(CType(serie, e_SERIES))

            ' A series with no models (JUST here) gets no header; every other series emits a SERIE
            ' "name" line followed by its entries, each indented with " - ".
            If L.Count > 0 Then
                Result &= "SERIE """ & serie.ToString & """" & vbNewLine

                For i = 0 To L.Count - 1
                    Result &= " - " & L(i) & vbNewLine
                Next
            End If
        Next


        Return Result
    End Function
End Class
