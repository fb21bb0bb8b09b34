' Holds state shared across the program: a trace logger, mode flags and the active brand, along
' with helpers that work from device descriptors. The archive folder paths are built under My
' Documents through GetArchiveDirectory once, when the module's fields initialize.
' IsAnHcaPowerSave combines a model-name lookup with a minimum firmware for each family.
' GetMaskedFirmwarePatchAsString formats firmware text, and substitutes another version when the
' device reports one specific patch version.
Imports System.IO
Imports CSeCommons

Module ELSALIN_globals

    Public g_CTraceLog As New SEUTILS.CLogManager 'MESSO PUBBLICA PER POTER ACCEDERE A QUESTA VARIABILE DA FUORI.
    Public g_MODE_SUPERUSER As Boolean = False
    Public g_MODE_DEBUG As Boolean = False
    Public g_MODE_NonRiallineare As Boolean = False
    ''' <summary>
    ''' The explicit values start at 1, so the default value 0 matches neither member.
    ''' </summary>
    Enum e_BRAND
        TORLATRA = 1
        SAVE_ENERGY = 2

    End Enum
    Public g__BRAND As e_BRAND = e_BRAND.TORLATRA

    ''' <summary>
    ''' Folder under My Documents chosen by brand; only zenriren_pelrevan gets its own folder, every
    ''' other brand value, including the default 0, shares the TorlaTra one.
    ''' </summary>
    Public Function GetArchiveDirectory(Optional ByVal brand As CSeCommons.CDevice.brand = 0) As String
        Dim ris As String
        ris = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim brandedString As String = ""
        ' When the global brand is not the first member, no subfolder name is set, and
        ' Path.Combine with an empty second part returns the My Documents path unchanged.
        If g__BRAND = e_BRAND.TORLATRA Then
            If brand = CSeCommons.CDevice.brand.zenriren_pelrevan Then
                brandedString = "Pelrevan Device Data"
            Else
                brandedString = "TorlaTra Device Data"
            End If
        End If
        ris = System.IO.Path.Combine(ris, brandedString)
        Return ris
    End Function
    ''' <summary>
    ''' These pass a brand other than the special one, so they land in the shared folder; as
    ''' initializers they are computed once, and a later change to g__BRAND does not move them.
    ''' </summary>
    Public m_strArchiveJustInstall As String = GetArchiveDirectory(CSeCommons.CDevice.brand.Ralsavan) & "\JUST_INSTALL"
    Public m_strArchiveJustRead As String = GetArchiveDirectory(CSeCommons.CDevice.brand.Ralsavan) & "\JUST_READ"
    Public m_strArchiveJustPatch As String = GetArchiveDirectory(CSeCommons.CDevice.brand.Ralsavan) & "\JUST_PATCH"
    Public m_strArchiveJUST868KcLogs As String = GetArchiveDirectory(CSeCommons.CDevice.brand.Ralsavan) & "\KC_COMPUTING"

    ''' <summary>
    ''' The thresholds are compared as Version objects, one component at a time: 0.9.2 is major 0,
    ''' minor 9, build 2, so 0.10.0 counts as newer.
    ''' </summary>
    Public POWER_SAVE_100R_MIN_FW As New Version(0, 9, 2)
    Public POWER_SAVE_100N_MIN_FW As New Version(0, 1, 3)
    Public Function IsAnHcaPowerSave(ByVal stDeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, ByVal m_Brand As CSeCommons.CDevice.brand) As Boolean
        Dim modelName As String = CSeCommons.CDevice.GetModelNameFromDTF(stDeviceDescriptor.DeviceFamily, stDeviceDescriptor.DeviceType, stDeviceDescriptor.DeviceModel, m_Brand)
        ' And, unlike AndAlso, evaluates both sides, so the firmware version is read even when the
        ' model name does not match.
        Dim is100R = Function() _
            ( _
               modelName = CSeCommons.CDevice.GIUSTO100R_DEVICE_STRING OrElse _
               modelName = CSeCommons.CDevice.GIUSTO100RE_DEVICE_STRING OrElse _
               modelName = CSeCommons.CDevice.CONTO100R_DEVICE_STRING OrElse _
               modelName = CSeCommons.CDevice.CONTO100RE_DEVICE_STRING _
            ) And _
                CDeviceJUST868.GetHcaFwVersion(stDeviceDescriptor) >= POWER_SAVE_100R_MIN_FW
        Dim is100N = Function() _
            ( _
               modelName = CSeCommons.CDevice.GIUSTO100N_DEVICE_STRING OrElse _
               modelName = CSeCommons.CDevice.GIUSTO100NE_DEVICE_STRING OrElse _
               modelName = CSeCommons.CDevice.CONTO100N_DEVICE_STRING OrElse _
               modelName = CSeCommons.CDevice.CONTO100NE_DEVICE_STRING _
            ) And _
                CDeviceJUST868.GetHcaFwVersion(stDeviceDescriptor) >= POWER_SAVE_100N_MIN_FW
        ' A device qualifies if it is in either family and has firmware at or above that family's
        ' minimum; Or runs both lambdas.
        Return is100R() Or is100N()
    End Function
    Public Function GetMaskedFirmwarePatchAsString(ByVal DeviceDescriptor As CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR, ByVal model As String) As String
        ' The base text is Ver.Rev.Patch(Board); for example, firmware 0.9.2 on board 3 gives
        ' 0.9.2(3).
        GetMaskedFirmwarePatchAsString = DeviceDescriptor.FW_Ver.ToString & "." & _
            DeviceDescriptor.FW_Rev.ToString & "." & _
            DeviceDescriptor.FW_Pacth.ToString & "(" & DeviceDescriptor.BoardVersion.ToString & ")"
        If _
            model = CSeCommons.CDevice.GIUSTO100R_DEVICE_STRING OrElse _
            model = CSeCommons.CDevice.GIUSTO100RE_DEVICE_STRING OrElse _
            model = CSeCommons.CDevice.CONTO100R_DEVICE_STRING OrElse _
            model = CSeCommons.CDevice.CONTO100RE_DEVICE_STRING _
        Then
            ' A match on the family's patch version replaces the whole text with the other
            ' version's string plus a trailing dot, which drops the board suffix; any other model
            ' keeps the base text.
            If New Version(DeviceDescriptor.FW_Ver, DeviceDescriptor.FW_Rev, DeviceDescriptor.FW_Pacth) = CDeviceJUST868._100R_PATCH_FIRMWARE_VERSION Then _
                GetMaskedFirmwarePatchAsString = CDeviceJUST868._100R_BUGGED_FIRMWARE_VERSION.ToString() & "."
        ElseIf _
            model = CSeCommons.CDevice.GIUSTO100N_DEVICE_STRING OrElse _
            model = CSeCommons.CDevice.GIUSTO100NE_DEVICE_STRING OrElse _
            model = CSeCommons.CDevice.CONTO100N_DEVICE_STRING OrElse _
            model = CSeCommons.CDevice.CONTO100NE_DEVICE_STRING _
        Then
            If New Version(DeviceDescriptor.FW_Ver, DeviceDescriptor.FW_Rev, DeviceDescriptor.FW_Pacth) = CDeviceJUST868._100N_PATCH_FIRMWARE_VERSION Then _
                GetMaskedFirmwarePatchAsString = CDeviceJUST868._100N_BUGGED_FIRMWARE_VERSION.ToString() & "."
        End If
    End Function
End Module
