' Builds the byte image of the JUST868 configuration table meant for address &H8C. It also decodes
' the device's button and I/O status byte, and sends the command that forces the displayed heat
' consumption. The two serializers write the same layout: each resizes the caller's buffer to 172
' bytes, fills it with &HFF, and writes fields in a fixed order using a running position, CurPos.
' Each returns the start address through a ByRef. The consumption command goes out through
' m_CInterface, its reply is validated and its header read, and the payload is decoded into a
' measure status; any failure gives False and a non-OK ErrorCode.
Imports ELSALIN.ELSALIN_globals

Imports ELSALIN.ELSALIN_NewLottoMR5

Imports ELSALIN.ELSALIN_LottoM

Imports ELSALIN.ELSALIN_Giusto_BG

Imports ELSALIN.ELSALIN_GiustoBG_100N

Imports System.IO.Ports
Imports System.Collections


Imports System.Windows.Forms
Imports CSeCommons

Partial Public Class CDeviceJUST868
  Inherits CSeCommons.CDevice868



  ''' <summary>
  ''' &amp;H8C is 140, the same value the two serializers assign to programStartAddr; they use their
  ''' own literal rather than this constant, so changing the constant alone does not move the image
  ''' they report.
  ''' </summary>
  Public Const GIUSTO_FW00006XX_CONFIGTABLE_STARTADDR As Integer = &H8C


  ''' <summary>
  ''' Serializes stConfigTable into au8Buffer for the 0006XX layout and sets u16OffsetAddr to the
  ''' image's start address. It returns True when every field fits, and False after tracing if any
  ''' conversion or write throws. au8Buffer may be passed as Nothing, because ReDim Preserve then
  ''' creates the array.
  ''' </summary>
  Private Function GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0006XX(stConfigTable As t_JUST868_CONFIG_INFO, ByRef au8Buffer As Byte(), ByRef u16OffsetAddr As UInt16) As Boolean
    Dim boRet As Boolean

    Dim i As Integer
    Dim CurPos As Integer = 0
    Dim objUtils As New SEUTILS.CUtils
    Dim tmpbyteArr As Byte() = Nothing

    Try
      Dim programStartAddr As UInt16 = &H8C
      ' The end address is used only as the buffer length, so the image is always 172 bytes
      ' whatever the start address is.
      Dim programEndAddr As UInt16 = 172
      u16OffsetAddr = programStartAddr

      ' Index programEndAddr - 1 gives exactly 172 elements; Preserve keeps old bytes, but the
      ' fill below overwrites them all.
      ReDim Preserve au8Buffer(programEndAddr - 1)

      ' Every byte starts as &HFF, so reserved bytes and any slot not written below keep that
      ' value in the image.
      For i = 0 To au8Buffer.Length - 1
        au8Buffer(i) = &HFF
      Next
      CurPos = 0

      '006XX 
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.u16RTUidx, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2

      ' CopyByteBuffer's return becomes the new CurPos, so each string takes a fixed 20-byte slot
      ' whatever its converted length; after the index and the two identifiers CurPos is 2 + 20 +
      ' 20 = 42.
      SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, tmpbyteArr, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 20, tmpbyteArr, 0)

      SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, tmpbyteArr, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 20, tmpbyteArr, 0)

      ' The date takes 6 bytes and the code 4, bringing CurPos to 52 before the tamper flag.
      SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.INST_DATE, tmpbyteArr, True, 6) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 6, tmpbyteArr, 0)
      SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.CODICE_INST, tmpbyteArr, True, 4) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 4, tmpbyteArr, 0)
      ' The tamper flag byte at offset 52 is 1 when enabled and &HFF otherwise; no other value is
      ' written here.
      If stConfigTable.boActivateTamperProtection = True Then
        au8Buffer(CurPos) = 1 : CurPos += 1
      Else
        au8Buffer(CurPos) = &HFF : CurPos += 1
      End If
      ' Offset 53 is left at &HFF here; the 0007XX version explains what this byte means.
      au8Buffer(CurPos) = &HFF : CurPos += 1
      ' Both branches advance CurPos by exactly 4, so every later field keeps the same offset (the
      ' radio block starts at 58) whether or not a password is written.
      If (stConfigTable.boWriteBuildingPassword = True) Then
        SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.au8BuildingPassword, tmpbyteArr, True, 4) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 4, tmpbyteArr, 0)
      Else
        au8Buffer(CurPos) = &HFF : CurPos += 1
        au8Buffer(CurPos) = &HFF : CurPos += 1
        au8Buffer(CurPos) = &HFF : CurPos += 1
        au8Buffer(CurPos) = &HFF : CurPos += 1
      End If
      
      'RADIO_CFG1
      au8Buffer(CurPos) = stConfigTable.RADIO1_NA : CurPos += 1
      ' Radio block: NA at 58, CH at 59, MY in two bytes at 60–61, power at 62, and a filler &HFF
      ' at 63; the logic bytes follow at 64 and 65.
      au8Buffer(CurPos) = stConfigTable.RADIO1_CH : CurPos += 1
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2
      au8Buffer(CurPos) = stConfigTable.RADIO1_PWR : CurPos += 1
      au8Buffer(CurPos) = &HFF : CurPos += 1
      
      'LOGIC_CFG1
      au8Buffer(CurPos) = stConfigTable.ESE_M : CurPos += 1
      au8Buffer(CurPos) = stConfigTable.ESE_G : CurPos += 1

      'FACT_CFG1
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.EXP, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      ' Each float takes four bytes; the outputs are passed from CurPos + 3 down to CurPos, which
      ' fixes the byte order inside the slot. The four FACT values occupy offsets 66 to 81.
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Kq60, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Kc1, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Kc2, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      
      'COMP_CFG1
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Betac1, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Betac2, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.X0, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      ' F must hold at least eight elements; F(0) to F(7) end the COMP block at offset 126
      ' (Betac1, Betac2 and X0 take 82 to 93).
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(0), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(1), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(2), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(3), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(4), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(5), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(6), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(7), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      
      ' Each correction entry takes 8 bytes and GESTDATA needs 6, so from offset 126 the buffer
      ' fits 126 + 8 × 5 + 6 = 172. Five entries fill it exactly. A sixth entry writes past the
      ' end, and the exception makes the function return False.
      For i = 0 To stConfigTable.C1comp_TRcorr.Count - 1
        ' Both values are scaled by 100 before conversion, so fTR = 0.25 is stored as the float
        ' 25.0.
        SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.C1comp_TRcorr(i).fTR * 100, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
        SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.C1comp_TRcorr(i).fTRerr * 100, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      Next

      'GESTDATA
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stSum, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2
      ' GESTDATA is three 2-byte values written the same way as the index at offset 0: the two
      ' HEAT values, then boUserConfig converted as a UInt16.
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stWint, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.boUserConfig, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2

      'Firmware Upgrade: added "HEAT_stSum" HEAT_stWint and "boUserConfig" , first added in FW006.00

      boRet = True

    Catch ex As Exception
      ' The True argument is passed so the trace can report the exception; the caller only sees
      ' False, and au8Buffer may already be partly written.
      g_CTraceLog.TraceException(ex, True)
      Return False
    End Try


    ' boRet becomes True only once the last field is written, so reaching here means the whole
    ' layout fitted.
    Return boRet


  End Function


  ''' <summary>
  ''' Builds the 0007XX configuration image. It writes the same 172-byte layout from &amp;H8C, byte
  ''' for byte, as the 0006XX serializer, so a change to one layout must be mirrored here if both
  ''' firmwares are to stay identical.
  ''' </summary>
  Private Function GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0007XX(stConfigTable As t_JUST868_CONFIG_INFO, ByRef au8Buffer As Byte(), ByRef u16OffsetAddr As UInt16) As Boolean
    Dim boRet As Boolean


    Dim i As Integer
    Dim CurPos As Integer = 0
    Dim objUtils As New SEUTILS.CUtils
    Dim tmpbyteArr As Byte() = Nothing

    Try
      Dim programStartAddr As UInt16 = &H8C
      Dim programEndAddr As UInt16 = 172
      u16OffsetAddr = programStartAddr

      ReDim Preserve au8Buffer(programEndAddr - 1)

      For i = 0 To au8Buffer.Length - 1
        au8Buffer(i) = &HFF
      Next
      CurPos = 0

      '006XX 
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.u16RTUidx, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2

      SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, tmpbyteArr, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 20, tmpbyteArr, 0)

      SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, tmpbyteArr, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 20, tmpbyteArr, 0)

      SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.INST_DATE, tmpbyteArr, True, 6) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 6, tmpbyteArr, 0)
      SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.CODICE_INST, tmpbyteArr, True, 4) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 4, tmpbyteArr, 0)
      If stConfigTable.boActivateTamperProtection = True Then
        au8Buffer(CurPos) = 1 : CurPos += 1
      Else
        ' As in the 0006XX layout, a disabled tamper flag is &HFF, not 0.
        au8Buffer(CurPos) = &HFF : CurPos += 1
      End If
      'Tvcc resistivo:deve essere &HFF
      'Tvcc capacitivo deve essere &H02
      au8Buffer(CurPos) = &HFF : CurPos += 1
      If (stConfigTable.boWriteBuildingPassword = True) Then
        SEUTILS.CUtils.ConvertOneStringToByteArray(stConfigTable.au8BuildingPassword, tmpbyteArr, True, 4) : CurPos = CopyByteBuffer(au8Buffer, CurPos, 4, tmpbyteArr, 0)
      Else
        au8Buffer(CurPos) = &HFF : CurPos += 1
        au8Buffer(CurPos) = &HFF : CurPos += 1
        au8Buffer(CurPos) = &HFF : CurPos += 1
        au8Buffer(CurPos) = &HFF : CurPos += 1
      End If

      'RADIO_CFG1
      au8Buffer(CurPos) = stConfigTable.RADIO1_NA : CurPos += 1
      au8Buffer(CurPos) = stConfigTable.RADIO1_CH : CurPos += 1
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2
      au8Buffer(CurPos) = stConfigTable.RADIO1_PWR : CurPos += 1
      au8Buffer(CurPos) = &HFF : CurPos += 1

      'LOGIC_CFG1
      au8Buffer(CurPos) = stConfigTable.ESE_M : CurPos += 1
      au8Buffer(CurPos) = stConfigTable.ESE_G : CurPos += 1

      'FACT_CFG1
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.EXP, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Kq60, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Kc1, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Kc2, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4

      'COMP_CFG1
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Betac1, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.Betac2, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.X0, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(0), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(1), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(2), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(3), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(4), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(5), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(6), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.F(7), au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4

      ' The same limit applies: at most five correction entries fit before the 6-byte GESTDATA
      ' block reaches byte 172.
      For i = 0 To stConfigTable.C1comp_TRcorr.Count - 1
        SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.C1comp_TRcorr(i).fTR * 100, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
        SEUTILS.CUtils.ConvertFloatToBytes(stConfigTable.C1comp_TRcorr(i).fTRerr * 100, au8Buffer(CurPos + 3), au8Buffer(CurPos + 2), au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 4
      Next

      'GESTDATA
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stSum, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.HEAT_stWint, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2
      SEUTILS.CUtils.ConvertUint16ToBytes(stConfigTable.boUserConfig, au8Buffer(CurPos + 1), au8Buffer(CurPos)) : CurPos += 2

      'Firmware Upgrade: added "HEAT_stSum" HEAT_stWint and "boUserConfig" , first added in FW006.00

      boRet = True

    Catch ex As Exception
      g_CTraceLog.TraceException(ex, True)
      Return False
    End Try


    Return boRet

  End Function


  ''' <summary>
  ''' Decodes the status byte into flags: bit 0 Cfg1_High, bit 1 Cfg2_High, bit 2 ButtonPressed, bit
  ''' 3 TamperOpen, bit 4 IsSummer; bits 5 to 7 are ignored. The BitArray built here is never read.
  ''' </summary>
  Public Shared Function ConvertIORegisterToStruct(au8ButtonAndIO As Byte, isGIUSTO_100N As Boolean) As t_TM50_ButtonAndFlag
   
    Dim mybyte As Byte = au8ButtonAndIO
    Dim bitarr As New System.Collections.BitArray(CInt(mybyte))

    Dim ret As New t_TM50_ButtonAndFlag
    ret.Cfg1_High = CBool(au8ButtonAndIO And &H1)
    ret.Cfg2_High = CBool(au8ButtonAndIO And &H2)
    ret.ButtonPressed = CBool(au8ButtonAndIO And &H4)

    If isGIUSTO_100N = True Then
     
      ' For the 100N variant bit 3 has inverted sense: a cleared bit means open. For &H1C (bits 2,
      ' 3 and 4 set) TamperOpen is False here but True on other models; ButtonPressed and IsSummer
      ' are True on both.
      ret.TamperOpen = Not CBool(au8ButtonAndIO And &H8)
    Else
      
      ret.TamperOpen = CBool(au8ButtonAndIO And &H8)
    End If

    ret.IsSummer = CBool(au8ButtonAndIO And &H10)

    Return ret
  End Function

  ''' <summary>
  ''' Sends a consumption value with its bitwise complement and returns True only if the send, the
  ''' reply validation and the measure-status decode all succeed. ErrorCode carries the reason for
  ''' failure; message boxes appear unless DisableMessage is set.
  ''' </summary>
  Public Function TC_X_5_0_ForceWriteDisplayConsumption(Consuption As UInt16, ByRef stJUST868MeasureStatus As t_JUST868_TM50_MeasureStatus, ByRef au8Buffer As Byte(), ByRef ErrorCode As CTMTC.e_TMTC_ERRORCODES, ByRef stTMheaderInfo As CTMTC.t_TM_HEADER_INFO, Optional DisableMessage As Boolean = False, Optional ByRef RSSI As Integer = 0) As Boolean
    Dim myCTMTC As New CTMTC

    Dim tc_arr As Byte() = Nothing
    Dim tme_arr As Byte() = Nothing
    Dim boRes As Boolean
    Dim descr As String = MLString.ml_string(1547, "TC Update Heat Consumption")



    Try
      Dim tc_type As CTMTC.t_TMTC_TC_TypeSubType
      Dim tm_type As CTMTC.t_TMTC_TM_TypeSubType
      tc_type = CType(&H50, CTMTC.t_TMTC_TC_TypeSubType)
      tm_type = CType(&H50, CTMTC.t_TMTC_TM_TypeSubType)

      Dim ConsumptionCompl As UInt16
      ' Not on a UInt16 flips all 16 bits, so a consumption of &H0012 gives &HFFED; the two always
      ' sum to &HFFFF.
      ConsumptionCompl = CUShort(Not (Consuption))

      ' Frame is 6 bytes: &HAA, the value in bytes 1–2, its complement in bytes 3–4, and &H55.
      ReDim tc_arr(5)
      tc_arr(0) = &HAA
      SEUTILS.CUtils.ConvertUint16ToBytes(Consuption, tc_arr(2), tc_arr(1))
      SEUTILS.CUtils.ConvertUint16ToBytes(ConsumptionCompl, tc_arr(4), tc_arr(3))


      tc_arr(5) = &H55

      ' The command is sent with type &H50 and waits for the reply into tme_arr; RSSI is passed
      ' ByRef to this call.
      ErrorCode = m_CInterface.SendTCWaitTM(m_CInterface.m_stChannel, tc_type, tc_arr, tme_arr, descr, RSSI, True, 0, 0)
      If ErrorCode <> CTMTC.e_TMTC_ERRORCODES.TMTC_REPLY_TM_OK Then
        If Not DisableMessage Then
          Dim tx As String = MLString.ml_string(1781, "TC/TM Command Aborted due to ") & ErrorCode.ToString()
          MessageBox.Show(tx, descr)
        End If
        boRes = False
        ' Both early exits jump to fine, which returns boRes without tracing, so ErrorCode keeps
        ' the specific reply code.
        GoTo fine
      End If


      ' The reply is validated against the same &H50 type, and its payload is placed in au8Buffer
      ' for decoding below.
      ErrorCode = CTMTC.TMTC_ValidateProcessTM(tm_type, tme_arr, au8Buffer, True)
      If ErrorCode <> CTMTC.e_TMTC_ERRORCODES.TMTC_REPLY_TM_OK Then
        Dim RecType As CTMTC.t_TMTC_TM_TypeSubType = tme_arr(8)
        If Not DisableMessage Then
          Dim tx As String = MLString.ml_string(1783, "Received Bad Response, Expceted : ") & CTMTC.t_TMTC_TM_TypeSubType.TM_MEASURESTATUS.ToString() & MLString.ml_string(1782, ", Received ") & RecType.ToString
          MessageBox.Show(tx, MLString.ml_string(1474, "Error"))
        End If
        boRes = False
        GoTo fine
      End If

      ' Header info is filled only after validation succeeds, so stTMheaderInfo is left untouched
      ' on the failure paths above.
      CTMTC.GetTelemetryInfo(tme_arr, stTMheaderInfo)

      ' The decoded status comes from au8Buffer, so a False here means the reply was valid but its
      ' payload could not be turned into a measure status.
      If ConvertJUST686ByteArrayToGetMeasureStatus(m_ProdDescr, au8Buffer, stJUST868MeasureStatus) = True Then
        boRes = True
      Else
        boRes = False
      End If


    Catch ex As Exception
      ' Any exception is traced and returns False with a failure ErrorCode.
      g_CTraceLog.TraceException(ex, Not DisableMessage)
      ' Set because an exception after a successful validation would otherwise leave ErrorCode at
      ' TMTC_REPLY_TM_OK while the function returns False.
      If ErrorCode = CTMTC.e_TMTC_ERRORCODES.TMTC_REPLY_TM_OK Then ErrorCode = CTMTC.e_TMTC_ERRORCODES.ERROR_GENERIC
      Return False
    End Try
fine:
    Return boRes

  End Function

  

End Class
