' Replacement for the maker's CSeCommons library (absent): base device class with the model names, descriptor structures and helpers.
Namespace CSeCommons

    ''' <summary>
    ''' Base of the device classes. Model names are found from the family/type/model bytes (DTF) of the device descriptor:
    ''' family 1, type 1; model 3/4 = 100R/100RE, 7/8 = 100N/100NE, 11/12 = 100N2/100N2E (OMS wM-Bus).
    ''' The CONTO names are the same devices under the CONTO brand.
    ''' </summary>
    Public Class CDevice

        Public Const GIUSTO100R_DEVICE_STRING As String = "GIUSTO 100R"
        Public Const GIUSTO100RE_DEVICE_STRING As String = "GIUSTO 100RE"
        Public Const GIUSTO100N_DEVICE_STRING As String = "GIUSTO 100N"
        Public Const GIUSTO100NE_DEVICE_STRING As String = "GIUSTO 100NE"
        Public Const GIUSTO100NOMSWMBUS_DEVICE_STRING As String = "GIUSTO 100N2"
        Public Const GIUSTO100NEOMSWMBUS_DEVICE_STRING As String = "GIUSTO 100N2E"
        Public Const CONTO100R_DEVICE_STRING As String = "CONTO 100R"
        Public Const CONTO100RE_DEVICE_STRING As String = "CONTO 100RE"
        Public Const CONTO100N_DEVICE_STRING As String = "CONTO 100N"
        Public Const CONTO100NE_DEVICE_STRING As String = "CONTO 100NE"
        Public Const CONTO100NOMSWMBUS_DEVICE_STRING As String = "CONTO 100N2"
        Public Const CONTO100NEOMSWMBUS_DEVICE_STRING As String = "CONTO 100N2E"

        ''' <summary>Offset of the code byte in a raw TM frame (same as CTMTC.TMTC_TM_OFFSET_TYPE), for files that do not import CTMTC.</summary>
        Public Const TMTC_TM_OFFSET_TYPE As Integer = CTMTC.TMTC_TM_OFFSET_TYPE

        ' DTF bytes of the supported models (family 1, type 1)
        Private Const DTF_FAMILY As Byte = 1
        Private Const DTF_TYPE As Byte = 1

        ''' <summary>Brand under which a device is shown. Aliases of one brand share one value.</summary>
        Public Enum brand As Integer
            UNDEF = 0
            NotSet = 0
            not_specified = 0
            none = 0
            GIUSTO = 1
            CONTO = 2
            SAVE_ENERGY = 2
            PERRY_LORVOBEX = 2
            SE = 3
            JUST = 4
            ZENBETO_JUST = 5
            Ralsavan = 6
            zenriren_pelrevan = 7
        End Enum

        ''' <summary>Table ids for the erase command (TC 1.9): the values are its table codes.</summary>
        Public Enum E_PRODUCT_CONFIGURATION_ID As Integer
            CfgInfo_MeasureList = 0
            CfgInfo_FailureList = 5
        End Enum

        ''' <summary>Device state seen as an error (same value as the operative mode FAIL).</summary>
        Public Enum eDeviceState As Integer
            eError = 5
        End Enum

        ''' <summary>Device descriptor (TC 1.3).</summary>
        <Serializable()>
        Public Structure t_PRODUCT_DESCRIPTOR
            Public SerialNumber As String
            Public DeviceFamily As Byte
            Public DeviceType As Byte
            Public DeviceModel As Byte
            Public FW_Ver As Byte
            Public FW_Rev As Byte
            Public FW_Pacth As Byte
            Public BoardVersion As Byte
            Public FirmwareCode As String
            Public FWCheckSum As UShort
            Public Xbee64BitAddr As ULong
        End Structure

        ''' <summary>One failure entry: time and code (&amp;HFFFF = empty).</summary>
        <Serializable()>
        Public Structure t_FAILURE
            Public stTime As SEUTILS.t_TIMESTAMP
            Public ErrorCode As UShort
        End Structure

        ''' <summary>Device information saved together with the descriptor.</summary>
        <Serializable()>
        Public Structure t_Device_INFO
            Public stDeviceDescriptor As t_PRODUCT_DESCRIPTOR
        End Structure

        ''' <summary>Internal status of a device (debug information).</summary>
        <Serializable()>
        Public Class CInternalStatus
            Public m_SerialNumber As String
            Public m_u8DeviceFamily As Byte
            Public m_u8DeviceType As Byte
            Public m_u8DeviceModel As Byte
            Public m_u8FwMajor As Byte
            Public m_u8FwMinor As Byte
            Public m_u8FwPatch As Byte
            Public m_u8ApplicationState As Byte
            Public m_u16CBIT As UShort
            Public m_stUserFailures As CDevice.t_FAILURE
            Public m_stDebugFailures As CDevice.t_FAILURE
            Public m_u16FailureMask As UShort
            Public m_u16FailureMaskUI As UShort
            Public m_u8Buttons As Byte
            Public m_u16BatteryCapacity As UShort
            Public m_u8PORreg As Byte
            Public m_u8StackPtrReg As Byte
            Public m_RX_RSSI As Single
            Public m_Measure1 As Single

            Public Sub New()
                m_SerialNumber = ""
            End Sub
        End Class

        ''' <summary>Communication object used by the device classes.</summary>
        Protected m_CInterface As CInterfaces

        ''' <summary>The communication object the TCs go through.</summary>
        Public Property SetCurrentInterface As CInterfaces
            Get
                Return m_CInterface
            End Get
            Set(value As CInterfaces)
                m_CInterface = value
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>Model name of the DTF bytes under the brand (CONTO names for the CONTO brand); "" when not a supported model.</summary>
        Public Shared Function GetModelNameFromDTF(ByVal family As Byte, ByVal type As Byte, ByVal model As Byte, Optional ByVal eBrand As brand = brand.UNDEF) As String
            If family <> DTF_FAMILY OrElse type <> DTF_TYPE Then
                Return ""
            End If
            Dim boConto As Boolean = (eBrand = brand.CONTO)
            Select Case model
                Case 3
                    Return If(boConto, CONTO100R_DEVICE_STRING, GIUSTO100R_DEVICE_STRING)
                Case 4
                    Return If(boConto, CONTO100RE_DEVICE_STRING, GIUSTO100RE_DEVICE_STRING)
                Case 7
                    Return If(boConto, CONTO100N_DEVICE_STRING, GIUSTO100N_DEVICE_STRING)
                Case 8
                    Return If(boConto, CONTO100NE_DEVICE_STRING, GIUSTO100NE_DEVICE_STRING)
                Case 11
                    Return If(boConto, CONTO100NOMSWMBUS_DEVICE_STRING, GIUSTO100NOMSWMBUS_DEVICE_STRING)
                Case 12
                    Return If(boConto, CONTO100NEOMSWMBUS_DEVICE_STRING, GIUSTO100NEOMSWMBUS_DEVICE_STRING)
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>Model name of a descriptor (see GetModelNameFromDTF).</summary>
        Public Shared Function GetModelNameFromProdDescription(ByVal desc As t_PRODUCT_DESCRIPTOR, Optional ByVal eBrand As brand = brand.UNDEF) As String
            Return GetModelNameFromDTF(desc.DeviceFamily, desc.DeviceType, desc.DeviceModel, eBrand)
        End Function

        ''' <summary>DTF bytes {family, type, model} of a model name of either brand; {0, 0, 0} when unknown.</summary>
        Public Shared Function GetDTFFromModelName(ByVal modelName As String) As Byte()
            Dim model As Byte
            Select Case modelName
                Case GIUSTO100R_DEVICE_STRING, CONTO100R_DEVICE_STRING
                    model = 3
                Case GIUSTO100RE_DEVICE_STRING, CONTO100RE_DEVICE_STRING
                    model = 4
                Case GIUSTO100N_DEVICE_STRING, CONTO100N_DEVICE_STRING
                    model = 7
                Case GIUSTO100NE_DEVICE_STRING, CONTO100NE_DEVICE_STRING
                    model = 8
                Case GIUSTO100NOMSWMBUS_DEVICE_STRING, CONTO100NOMSWMBUS_DEVICE_STRING
                    model = 11
                Case GIUSTO100NEOMSWMBUS_DEVICE_STRING, CONTO100NEOMSWMBUS_DEVICE_STRING
                    model = 12
                Case Else
                    Return New Byte() {0, 0, 0}
            End Select
            Return New Byte() {DTF_FAMILY, DTF_TYPE, model}
        End Function

        ''' <summary>
        ''' Name of the configuration table layout of a descriptor:
        ''' "CONFIGTABLE_F" Fam "T" Type "M" Model "_" FirmwareCode(12 chars, "_"-padded) "_FW" FW_Ver FW_Rev "XX" extension,
        ''' the numbers on two digits, e.g. CONFIGTABLE_F01T01M03_SW10Z101_A___FW0010XX.csv.
        ''' </summary>
        Public Shared Sub GetConfigTableFilenameFromDeviceDescriptor(ByVal desc As t_PRODUCT_DESCRIPTOR, ByRef filename As String, ByVal extension As String)
            Dim code As String = If(desc.FirmwareCode, "").PadRight(12, "_"c).Substring(0, 12)
            filename = "CONFIGTABLE_F" & desc.DeviceFamily.ToString("00") & _
                       "T" & desc.DeviceType.ToString("00") & _
                       "M" & desc.DeviceModel.ToString("00") & _
                       "_" & code & _
                       "_FW" & desc.FW_Ver.ToString("00") & desc.FW_Rev.ToString("00") & "XX" & extension
        End Sub

    End Class

End Namespace
