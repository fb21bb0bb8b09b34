' Replacement for the maker's CSeCommons library (absent): telecommand/telemetry codes, error codes and TM frame helpers.
Namespace CSeCommons

    ''' <summary>
    ''' TC/TM codes and the checks on a received TM frame. Frame (TC and TM): 0-1 source node LE, 2-3 dest node LE,
    ''' 4 sequence number, 5 payload length, 6-7 CRC16, 8 code byte ((type &lt;&lt; 4) | subtype), 9..14 time YY MM DD hh mm ss,
    ''' 15.. payload.
    ''' </summary>
    Public Class CTMTC

        ' Raw frame offsets
        Public Const LSB_ID_PKT As Integer = 8
        Public Const TMTC_TM_OFFSET_TYPE As Integer = 8
        Public Const TM_COARSE_1 As Integer = 9
        Public Const TM_COARSE_0 As Integer = 10
        Public Const TM_FINE_1 As Integer = 11
        Public Const TM_FINE_0 As Integer = 12
        Public Const TM_STATUS_INFO_0 As Integer = 13
        Public Const TM_STATUS_INFO_1 As Integer = 14
        Private Const TMTC_HEADER_SIZE As Integer = 15

        ' Service codes (13.10 ICT result, 13.11 write factory descriptor)
        Public Const TC_CODE_ICT_RESULT As Integer = &HDA
        Public Const TC_CODE_WRITE_FACTORY_DESCRITOR As Integer = &HDB
        Public Const TM_CODE_ICT_RESULT As Integer = &HDA
        Public Const TM_CODE_GENERIC_SERVICE_RES As Integer = &H11

        ''' <summary>Production test (1.13): the same code for the TC and its TM.</summary>
        Public Shared ReadOnly TM_TYPE As t_TMTC_TM_TypeSubType = t_TMTC_TM_TypeSubType.SEP_TM_APPLICATION_INTERNAL_TEST_SUBTYPE

        ''' <summary>Result of a TC/TM exchange. Every success alias is 0.</summary>
        Public Enum e_TMTC_ERRORCODES As Integer
            NO_ERROR = 0
            SUCCESS = 0
            TMTC_I_ERR_NO_ERROR = 0
            ECMD_OK = 0
            TMTC_REPLY_TM_OK = 0
            TM_OK = 0
            TC_NO_ERROR = 0
            NONE = 0
            ERROR_GENERIC = 1
            TMTC_I_ERR_GENERIC_FAILURE = 1
            TIMEOUT = 2
            WRONG_TM = 3
            STOPPED_BY_USER = 4
            PORT_CLOSED = 5
            WRONG_CHANNEL_CRC_DATA = 6
            PAYLOADSIZE = 7
            NOT_INITIALIZED = 8
            TMTC_MNGR_NOT_INIT = 9
            EDATAOUTOFRANGE = 10
        End Enum

        ''' <summary>Addressing mode of a channel (only converted to, from CInterfaces.CurrentMode).</summary>
        Public Enum e_MODES As Integer
            Placeholder_NoMemberUsed = 0
        End Enum

        ''' <summary>TM code bytes.</summary>
        Public Enum t_TMTC_TM_TypeSubType As Integer
            TM_ACK = &H11
            TM11_POLLING_TEST = &H11
            TM_1_7_NOTIFY_RESET = &H17
            SEP_TM_APPLICATION_INTERNAL_TEST_SUBTYPE = &H1D
            TM_1_15_ICT_TEST = &H1F
            TM_5_0_DATA_METER_825 = &H50
            TM_MEASURESTATUS = &H50
            TM_51_SYSTEM_STATUS = &H51
            TM51_DOWNLOAD_RTU_STATUS = &H51
            TM52_DOWNLOAD_YEAR_MEASURES = &H52
            TM53_DOWNLOAD_DAILY_MEASURES = &H53
            TM_56_DOWNLOAD_FAILURE_LISTS = &H56
            TM56_DOWNLOAD_FAILURE_LIST = &H56
            TM_57_PRIODICS = &H57
            TM_58_DEBUG_INFO = &H58
            TM_13_2_READ_CONFIGURATION = &HD2
            TM_CONFIGTABLE = &HD2
            TM_CODE_ICT_RESULT_RES = &HDA
        End Enum

        ''' <summary>TC code bytes.</summary>
        Public Enum t_TMTC_TC_TypeSubType As Integer
            TC16_RESET = &H16
            TC_1_6_REQUEST_DEV_RESET = &H16
            TC19_ERASE = &H19
            TC_1_9_REQUEST_ERASE_TABLE = &H19
            TC_5_0_REQUEST_DATA_METER_825 = &H50
            TC_51_GET_SYSTEM_STATUS = &H51
            TC51_DOWNLOAD_RTU_STATUS = &H51
            TC52_DOWNLOAD_YEAR_MEASURES = &H52
            TC53_DOWNLOAD_DAILY_MEASURES = &H53
            TC_56_DOWNLOAD_FAILURE_LISTS = &H56
            TC56_DOWNLOAD_FAILURE_LIST = &H56
            TC_59_SET_FAILURE_MASK_2 = &H59
            TC13_1_WRITE_CONFIG_TABLE = &HD1
            TC_13_2_READ_CONFIGURATION = &HD2
            TC13_2_READ_CONFIG_TABLE = &HD2
        End Enum

        ''' <summary>TC codes of the test commands.</summary>
        Public Enum t_TMTC_TXTC_TypeSubType As Integer
            TC_1_15_ICT_TEST = &H1F
        End Enum

        ''' <summary>Kind of reset requested by TC 1.6.</summary>
        Public Enum TC_1_6_CMDTYPE As Integer
            HARD_RESET = 0
        End Enum

        ''' <summary>Header of a received TM frame.</summary>
        <Serializable()>
        Public Structure t_TM_HEADER_INFO
            Public SrcNodeId As UShort
            Public DestNodeId As UShort
            Public SequenceNumber As Byte
            Public PayloadLength As Byte
            Public CRC As UShort
            Public TMType As t_TMTC_TM_TypeSubType
            Public stTime As SEUTILS.t_TIMESTAMP
        End Structure

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Checks that packet is a whole TM frame whose code byte is tmType, and hands back its payload (offset 15 on).
        ''' The payload is handed back whenever the frame is long enough, even when the code differs.
        ''' </summary>
        Public Shared Function TMTC_ValidateProcessTM(ByVal tmType As t_TMTC_TM_TypeSubType, ByVal packet As Byte(), ByRef payload As Byte(), Optional ByVal flag As Boolean = False) As e_TMTC_ERRORCODES
            If packet Is Nothing OrElse packet.Length < TMTC_HEADER_SIZE Then
                payload = New Byte() {}
                Return e_TMTC_ERRORCODES.PAYLOADSIZE
            End If

            Dim len As Integer = packet.Length - TMTC_HEADER_SIZE
            payload = New Byte(len - 1) {}
            Array.Copy(packet, TMTC_HEADER_SIZE, payload, 0, len)

            If packet(5) <> len Then
                Return e_TMTC_ERRORCODES.PAYLOADSIZE
            End If

            If packet(TMTC_TM_OFFSET_TYPE) <> (CInt(tmType) And &HFF) Then
                Return e_TMTC_ERRORCODES.WRONG_TM
            End If

            Return e_TMTC_ERRORCODES.NO_ERROR
        End Function

        ''' <summary>Reads the header fields of a TM frame (left untouched when the frame is shorter than the header).</summary>
        Public Shared Sub GetTelemetryInfo(ByVal packet As Byte(), ByRef info As t_TM_HEADER_INFO)
            If packet Is Nothing OrElse packet.Length < TMTC_HEADER_SIZE Then
                Return
            End If
            info.SrcNodeId = CUShort(packet(0) Or (CInt(packet(1)) << 8))
            info.DestNodeId = CUShort(packet(2) Or (CInt(packet(3)) << 8))
            info.SequenceNumber = packet(4)
            info.PayloadLength = packet(5)
            info.CRC = CUShort(packet(6) Or (CInt(packet(7)) << 8))
            info.TMType = CType(packet(TMTC_TM_OFFSET_TYPE), t_TMTC_TM_TypeSubType)
            info.stTime.Year = packet(TM_COARSE_1)
            info.stTime.Month = packet(TM_COARSE_0)
            info.stTime.Day = packet(TM_FINE_1)
            info.stTime.Hour = packet(TM_FINE_0)
            info.stTime.Minute = packet(TM_STATUS_INFO_0)
            info.stTime.Second = packet(TM_STATUS_INFO_1)
        End Sub

    End Class

End Namespace
