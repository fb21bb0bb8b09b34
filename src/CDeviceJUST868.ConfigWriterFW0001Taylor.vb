' Builds the byte image of a device configuration table and loads the CSV text resources behind
' it. GetConfigStreamFromStruct turns the device descriptor into a config-table file name. It then
' hands the filled t_JUST868_CONFIG_INFO to the one builder whose name list holds that exact name,
' and that builder lays out the buffer and reports the device start address. The FW0001XX builder
' shown writes its fields in a fixed order, with CopyByteBuffer moving a shared write index
' forward. getTaylorSeriesFromDescr finds the Taylor coefficients for one exponent in a CSV
' resource and returns them both as Single and as UInt16 values. Failures come back as False, some
' after a message box and some after a trace.
Imports CSeCommons
Imports CSeCommons.CDevice
Imports CSeCommons.CDevice.l_c_buff_info
Imports CSeCommons.CDevice.t_PRODUCT_DESCRIPTOR
Imports CSeCommons.CDevice868
Imports CSeCommons.CDevice868.t_1_9_testset
Imports CSeCommons.SpecialConsts
Imports SEUTILS.CUtils
Imports ELSALIN.ELSALIN_globals

Partial Public Class CDeviceJUST868
    Inherits CDevice868

    ' In Giusto Prodotto Generico 132Z001/00001XX
    ' le CONFIG TABLE partono dall'indizio 64 ossia il primo byte della config table è in indizio 64,
    ' e il buffer è di CONFIGTABLE_BYTESIZE = 134


    Public Shared Function GetConfigTableFromDeviceDescriptor(ByVal stDeviceDescriptor As t_PRODUCT_DESCRIPTOR, ByRef dt As DataTable) As Boolean
        ' Resolves the descriptor to a resource name, loads that resource as text and parses it as
        ' ';'-separated CSV into the caller's DataTable; any exception gives False with no message
        ' and no trace.
        Dim sFilename As String = ""
        Dim sResult As String
        Dim oUtils As New SEUTILS.CUtils

        Try
            ' The empty last argument, unlike the ".csv" passed in GetConfigStreamFromStruct,
            ' keeps the name usable as a resource key below.
            CSeCommons.CDevice.GetConfigTableFilenameFromDeviceDescriptor(stDeviceDescriptor, sFilename, "")

            ' Any name that contains one of these constants is reduced to the constant itself, so
            ' several descriptor-derived names share one resource; the M08 check runs second, so a
            ' name containing both would end up as the M08 constant.
            If sFilename.Contains(DEFAULT_CONFIGTABLE_F01T01M07_SW132A) Then
                sFilename = DEFAULT_CONFIGTABLE_F01T01M07_SW132A
            End If
            If sFilename.Contains(DEFAULT_CONFIGTABLE_F01T01M08_SW132A) Then
                sFilename = DEFAULT_CONFIGTABLE_F01T01M08_SW132A
            End If

            ' GetString returns Nothing when no resource has that name, and Trim of Nothing gives
            ' "" in Visual Basic, so a missing resource and an empty one both take the
            ' unsupported-version path below.
            sResult = My.Resources.ResourceManager.GetString(sFilename)

            If Trim(sResult) = "" Then
                MessageBox.Show(MLString.ml_string(1487, "Versione di Ripartitore non supportata, fornirsi di una versione") & vbCrLf & _
                                MLString.ml_string(1779, "più aggionrata del software"), MLString.ml_string(1780, "Configurazione del dispositivo"), _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' converte la stringa letta dalle risorse in DataTable
            ' in modo che la navigazione delle righe e colonne sia semplificata
            ' (cost OMISSIS insiste sul concetto di TABLE per le configurazione CSV per la produzione )
            If Not oUtils.ConvertCSVStringToDataTable(sResult, ";", dt) Then
                ' A parse failure is reported here and the method returns False; dt should not be
                ' used by the caller in that case.
                MessageBox.Show(MLString.ml_string(1490, "Errore interno durante la conversione in Tabella"), MLString.ml_string(1489, "Configurazione del dispositivo"))
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Exceptions, including any from the resource lookup, are swallowed without tracing,
            ' so a False with no message box means an exception rather than an unsupported
            ' version.
            Return False
        End Try

    End Function


    ' gestione parametri taylor serie
    Public Function Get_TAYLOR_filename_from_DeviceDescriptor(ByVal ProductInfo As t_PRODUCT_DESCRIPTOR, _
                                                               ByRef filename As String, _
                                                               ByVal [extension] As String) As Boolean
        Try
            ' Per Tuy1 Moduli1 Stanzatermo D1 1_2 si susua sempre il file TAYLOR_COEFFICIENT_EXP_1_2 (29 07 2020 h 12.02)
            filename = "TAYLOR_COEFFICIENT_EXP_1_2" & [extension]

            ' The descriptor is not read, so every product gets the same base name, with the
            ' extension argument appended as given (for example ".csv" gives that name plus
            ' ".csv").
            Return True
        Catch ex As Exception
            ' Reached only on an exception; the output name is cleared so the caller does not see
            ' a partly built value.
            filename = ""
            Return False
        End Try

    End Function

    '***************************************************
    ' ATTENZIONE per prodotti diversi e prodotti non supportati
    ' La funzione ritorna FALSE , e quindi il codice CHIAMANTE deve interpretare in modo corretto
    ' questo evento, perchè da un punto di vista LOGICO sostanzialmente NON SONO ANDATO IN ERRORE, 
    ' ma NON c'è il filename della TAYLOR perchè il prodotto non ha bisogno della taylor exp
    ' quindi il codice chiamante dovrà verificare la condizione TAYLOR needed prima di chiamare questa funzione, 
    ' provvedendo a gestire un "altro" errore nel caso remoto in cui la funzione torninfalse e NON SIAMO IN CASO 
    ' DI PRODOTTO DIVERSO O PRODOTTO ERRATO/NON SUPPORTATO
    '***************************************************
    Public Function getTaylorSeriesFromDescr(ByVal stDeviceDescriptor As t_PRODUCT_DESCRIPTOR, ByVal exp As Single, _
                                                    ByRef fTaylorXref As Single, ByRef fTaylorF() As Single, _
                                                    ByRef u16TaylorXref As UInt16, ByRef au16fTaylorF() As UInt16) As Boolean
        ' The outputs are written only when a row matches exp, so a no-match False leaves them as
        ' the caller passed them; an exception after a match can leave fTaylorXref, fTaylorF and
        ' au16fTaylorF partly overwritten.
        Dim dt As New DataTable
        Dim oCdev As New CDevice
        Dim taylor_file_name As String = ""
        Dim oUtils As New SEUTILS.CUtils
        Dim sResult As String = ""

        Try

            ' Per Tuy1 Moduli1 Stanzatermo D1 1_2 si susua sempre il file TAYLOR_COEFFICIENT_EXP_1_2 (29 07 2020 h 12.02)
            Get_TAYLOR_filename_from_DeviceDescriptor(stDeviceDescriptor, taylor_file_name, "")

            ' prelevo il file dalle risorse
            sResult = My.Resources.ResourceManager.GetString(taylor_file_name)

            ' The Boolean from the file-name call is not checked; the resource lookup decides
            ' support, since a missing resource yields Nothing, which Trim turns into "".
            If Trim(sResult) = "" Then
                MessageBox.Show(MLString.ml_string(1491, "Versione di Ripartitore non supportata, fornirsi di una versione") & vbCrLf & _
                                MLString.ml_string(1488, "più aggionrata del software"), MLString.ml_string(1492, "Configurazione del dispositivo"), _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' converte la stringa letta dalle risorse in DataTable
            ' in modo che la navigazione delle righe e colonne sia semplificata
            ' (cost OMISSIS insiste sul concetto di TABLE per le configurazione CSV per la produzione )
            If Not oUtils.ConvertCSVStringToDataTable(sResult, ";", dt) Then
                MessageBox.Show("Internal Error reading Taylor Table", "Internal Error 0004")
                Return False
            End If


            Dim fExp As Single
            Dim i As Integer
            Dim result As Boolean

            result = False

            ' Linear scan: the first row whose "exp" value equals the argument exactly wins, later
            ' rows with the same exponent are ignored, and if nothing matches, result stays False.
            For i = 0 To dt.Rows.Count - 1
                ' The cell text goes through FixGlobalizationChar before Convert.ToSingle, which
                ' parses with the current culture; a blank or non-numeric cell throws, and the
                ' whole call returns False through the Catch.
                fExp = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("exp").ToString))

                ' This is exact equality of two Single values, with no tolerance: the caller's exp
                ' must round to the same Single as the parsed table text, so a value that differs
                ' in its last bit finds no row.
                If (exp = fExp) Then

                    ' ReDim without Preserve allocates a new 8-element array (indices 0 to 7), so
                    ' the array the caller passed is replaced rather than filled.
                    ReDim fTaylorF(7)
                    fTaylorXref = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("x0").ToString))
                    fTaylorF(0) = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("F0").ToString))
                    fTaylorF(1) = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("F1").ToString))
                    fTaylorF(2) = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("F2").ToString))
                    fTaylorF(3) = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("F3").ToString))
                    fTaylorF(4) = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("F4").ToString))
                    fTaylorF(5) = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("F5").ToString))
                    fTaylorF(6) = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("F6").ToString))
                    fTaylorF(7) = Convert.ToSingle(oUtils.FixGlobalizationChar(dt.Rows(i).Item("F7").ToString))

                    ReDim au16fTaylorF(7)
                    ' The reference point is stored in thousandths: x0 = 0.5 gives 500.
                    ' Convert.ToUInt16 rounds to the nearest integer and throws OverflowException
                    ' below 0 or above 65535 (x0 above about 65.535), which ends in False.
                    u16TaylorXref = Convert.ToUInt16(fTaylorXref * 1000.0F)
                    ' The U16 values are not computed from the floats above; they are read as
                    ' given in the table and must be whole-number text between 0 and 65535, or the
                    ' conversion throws and the method returns False.
                    au16fTaylorF(0) = Convert.ToUInt16(dt.Rows(i).Item("U16_F0").ToString)
                    au16fTaylorF(1) = Convert.ToUInt16(dt.Rows(i).Item("U16_F1"))
                    au16fTaylorF(2) = Convert.ToUInt16(dt.Rows(i).Item("U16_F2"))
                    au16fTaylorF(3) = Convert.ToUInt16(dt.Rows(i).Item("U16_F3"))
                    au16fTaylorF(4) = Convert.ToUInt16(dt.Rows(i).Item("U16_F4"))
                    au16fTaylorF(5) = Convert.ToUInt16(dt.Rows(i).Item("U16_F5"))
                    au16fTaylorF(6) = Convert.ToUInt16(dt.Rows(i).Item("U16_F6"))
                    au16fTaylorF(7) = Convert.ToUInt16(dt.Rows(i).Item("U16_F7"))

                    ' Stopping at the first match makes all outputs come from a single row.
                    result = True
                    Exit For
                End If

            Next  ' next config table row 

            ' False here means no row matched; the message boxes above cover only a missing
            ' resource or a parse failure.
            Return result

        Catch ex As Exception
            ' Unlike the config-table loader above, exceptions here are traced before returning
            ' False.
            g_CTraceLog.TraceException(ex)
            Return False
        End Try


    End Function


    ' fornendo lo stream del firmware 
    ' e la struct caricata dal database
    ' modifica solo i parametri aggiornati dagli impianti 
    ' e nn sovrascrive parametri che il firmware modifica autonomamente nel tempo come Time Remaining Standby ecc
    Public Function GetConfigStreamFromStruct( _
                      ByVal stDeviceDescriptor As t_PRODUCT_DESCRIPTOR, _
                       ByVal stConfigTable As t_JUST868_CONFIG_INFO, _
                       ByRef au8Buffer() As Byte, _
                       ByRef u16ConfigTableStartAddr As UInt16 _
                     ) As Boolean
        ' Builders get au8Buffer ByRef and may reallocate it. On a builder failure or an unknown
        ' name, the buffer is set to Nothing and the start address to 0, so callers can test
        ' either; an exception caught below does not do this.
        Dim CONFIGTABLE_FILENAME As String = ""
        Dim oUtils As New SEUTILS.CUtils

        Try
            ' Asking for the ".csv" extension makes the result comparable with the literal names
            ' below; a name that matches none of them falls to the Else branch.
            GetConfigTableFilenameFromDeviceDescriptor(stDeviceDescriptor, CONFIGTABLE_FILENAME, ".csv")

            ' per semplicità passo direttamente anche il nome file pari al name della risorsa per potermi concatenare direttemente 
            ' la delegate giusta

            If (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0001XX.csv") _
           Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0001XX.csv") Then

                ' Names that differ only in their M.. and SW.. segments share one builder per
                ' firmware family, so supporting another name usually means extending an Or list
                ' rather than adding a builder.
                If Not GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0001XX(stConfigTable, _
                                                                                au8Buffer, _
                                                                                u16ConfigTableStartAddr) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If

            ElseIf (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0002XX.csv") Then

                If Not GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0002XX(stConfigTable, _
                                                                                au8Buffer, _
                                                                                u16ConfigTableStartAddr) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If


            ElseIf (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0003XX.csv") _
           Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0003XX.csv") Then

                If Not GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0003XX(stConfigTable, _
                                                                                au8Buffer, _
                                                                                u16ConfigTableStartAddr) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If

            ElseIf (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0004XX.csv") _
           Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0004XX.csv") Then

                If Not GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0004XX(stConfigTable, _
                                                                                au8Buffer, _
                                                                                u16ConfigTableStartAddr) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If

            ElseIf (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0005XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0005XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M05_SW0010Z00191_FW0005XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M06_SW0010Z00192_FW0005XX.csv") Then

                If Not GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0005XX(stConfigTable, _
                                                                                au8Buffer, _
                                                                                u16ConfigTableStartAddr) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If

            ElseIf (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0006XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0006XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M05_SW0010Z00191_FW0006XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M06_SW0010Z00192_FW0006XX.csv") Then

                If Not GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0006XX(stConfigTable, _
                                                                                au8Buffer, _
                                                                                u16ConfigTableStartAddr) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If

            ElseIf (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW0010Z00101_FW0007XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M04_SW0010Z00102_FW0007XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M05_SW0010Z00191_FW0007XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M06_SW0010Z00192_FW0007XX.csv") Then

                If Not GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0007XX(stConfigTable, _
                                                                                au8Buffer, _
                                                                                u16ConfigTableStartAddr) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If
            ElseIf (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW10Z101_A___FW0008XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M04_SW10Z102_A___FW0008XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M05_SW10Z191_A___FW0008XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M06_SW10Z192_A___FW0008XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW10Z101_A___FW0009XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M04_SW10Z102_A___FW0009XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M03_SW10Z101_A___FW0010XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M04_SW10Z102_A___FW0010XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M07_SW69Z001_____FW0000XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M08_SW69Z001_____FW0000XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M07_SW69Z001_____FW0002XX.csv") _
                 Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M08_SW69Z001_____FW0002XX.csv") Then

                ' This family and the two after it also pass the descriptor to their builder,
                ' which the earlier builders do not receive.
                If Not GetArrayFrom_CONFIGTABLE_F01T01M03_SW10Z101_A_FW0008XX(stConfigTable, _
                                                                              au8Buffer, _
                                                                              u16ConfigTableStartAddr, _
                                                                              stDeviceDescriptor) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If

            ElseIf (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M07_SW132A_______FW0001XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M08_SW132A_______FW0001XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M07_SW132A_______FW0002XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M08_SW132A_______FW0002XX.csv") Then

                If Not GetArrayFrom_CONFIGTABLE_F01T01M07_SW132A_FW0001XX(stConfigTable, _
                                                                              au8Buffer, _
                                                                              u16ConfigTableStartAddr, _
                                                                              stDeviceDescriptor) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If


            ElseIf (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M11_SW132A_______FW0002XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M12_SW132A_______FW0002XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M11_SW171________FW0002XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M12_SW171________FW0002XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M11_SW132A_______FW0003XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M12_SW132A_______FW0003XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M11_SW171________FW0003XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M12_SW171________FW0003XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M11_SW197________FW0003XX.csv") _
                    Or (CONFIGTABLE_FILENAME = "CONFIGTABLE_F01T01M12_SW197________FW0003XX.csv") Then

                If Not GetArrayFrom_CONFIGTABLE_F01T01M11_SW132A_FW0002XX(stConfigTable, _
                                                                              au8Buffer, _
                                                                              u16ConfigTableStartAddr, _
                                                                              stDeviceDescriptor) Then

                    au8Buffer = Nothing
                    u16ConfigTableStartAddr = 0
                    Return False
                End If

            Else
                ' An unrecognised name is treated as unsupported; there is no fallback builder.
                au8Buffer = Nothing
                u16ConfigTableStartAddr = 0
                Return False
            End If

            ' Reached only after the one selected builder returned True.
            Return True

        Catch ex As Exception
            ' Exceptions are traced, but unlike the explicit failure branches, au8Buffer and the
            ' start address are left as they were when the exception was thrown.
            ELSALIN_globals.g_CTraceLog.TraceException(ex)
            Return False
        End Try

    End Function

    Private Function GetArrayFrom_CONFIGTABLE_F01T01M03_SW0010Z00101_FW0001XX( _
                                         ByVal stConfigTable As t_JUST868_CONFIG_INFO, _
                                         ByRef au8Buffer() As Byte, _
                                         ByRef u16OffsetAddr As UInt16 _
                                         ) As Boolean

        Try
            ' In Giusto Prodotto Generico 868/00001XX
            ' la config Tabel parte dall'indizio 64 ossia il primo byte della config table è in indizio 64,
            ' e il buffer è di 134
            Const CONFIGTABLE_STARTADDR As UInt16 = GIUSTO_FW00001XX_CONFIGTABLE_STARTADDR
            ' The table is 134 bytes. The fields below take 76 fixed bytes plus the two string
            ' fields, so those two strings together can use up to 58 bytes before a write passes
            ' index 133 and the Catch returns False.
            Const CONFIGTABLE_BYTESIZE As UInt16 = 134

            Dim oUtils As New SEUTILS.CUtils
            Dim buf() As Byte = Nothing
            Dim i As Integer = 0

            ' The address is reported before any byte is written, so it is already set if a later
            ' step throws; GetConfigStreamFromStruct resets it to 0 when this returns False.
            u16OffsetAddr = CONFIGTABLE_STARTADDR

            ' ReDim Preserve resizes to 134 bytes (indices 0 to 133) and creates the array if the
            ' caller passed Nothing; the loop below then overwrites every byte, so no preserved
            ' content survives.
            ReDim Preserve au8Buffer(CONFIGTABLE_BYTESIZE - 1)

            ' Pre-filling with 0xFF means any byte that no field below writes, including
            ' everything after the last field, stays 0xFF.
            For i = 0 To au8Buffer.Length - 1
                au8Buffer(i) = &HFF
            Next

            ' i is the next free index; each step writes its field starting at i and advances i by
            ' the field's size, so the order of the steps below defines the device layout.
            i = 0 ' la traccia del puntatore di avanzamento sequenziale dell'array

            ' Each two-byte field passes the byte at i+1 first and the byte at i second, and each
            ' float passes i+3 down to i, so all multi-byte values here share one byte order.
            ConvertUint16ToBytes(stConfigTable.u16RTUidx, au8Buffer(i + 1), au8Buffer(i))
            i += 2

            ' The string is converted into the reused buf, and CopyByteBuffer copies it in and
            ' returns the index after its last byte as the new i. With N bytes per field,
            ' RTU_IDENT fills indices 2 to N+1 and RTU_UTEN fills N+2 to 2N+1.
            ConvertOneStringToByteArray(stConfigTable.RTU_IDENT, buf, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            i = CopyByteBuffer(au8Buffer, i, TC_TYPE_1_15_ICT_TEST_BYTESIZE, buf, 0)

            ConvertOneStringToByteArray(stConfigTable.RTU_UTEN, buf, True, TC_TYPE_1_15_ICT_TEST_BYTESIZE)
            i = CopyByteBuffer(au8Buffer, i, TC_TYPE_1_15_ICT_TEST_BYTESIZE, buf, 0)

            ' The radio block starts at 2N+2: NA, CH, DEST (2 bytes), MY (2 bytes) and PWR fill
            ' 2N+2 to 2N+8.
            au8Buffer(i) = stConfigTable.RADIO1_NA : i += 1

            au8Buffer(i) = stConfigTable.RADIO1_CH : i += 1

            ConvertUint16ToBytes(stConfigTable.RADIO1_DEST, au8Buffer(i + 1), au8Buffer(i))
            i += 2

            ConvertUint16ToBytes(stConfigTable.RADIO1_MY, au8Buffer(i + 1), au8Buffer(i))
            i += 2

            au8Buffer(i) = stConfigTable.RADIO1_PWR : i += 1

            ' stConfigTable.RADIO2_NA, non presente su ripartitori a batteria

            ' stConfigTable.RADIO2_CH, non presente su ripartitori a batteria
            au8Buffer(i) = &HFF : i += 1

            ' The single 0xFF placeholder above holds index 2N+9, so ESE_M lands at 2N+10 and
            ' ESE_G at 2N+11; removing it would shift every later field down by one.
            au8Buffer(i) = stConfigTable.ESE_M : i += 1

            au8Buffer(i) = stConfigTable.ESE_G : i += 1

            ' The floats take 4 bytes each, starting at 2N+12: EXP, Kq60, Kc1, Kc2 and X0 begin at
            ' 2N+12, 2N+16, 2N+20, 2N+24 and 2N+28.
            ConvertFloatToBytes(stConfigTable.EXP, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.Kq60, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.Kc1, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.Kc2, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.X0, au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ' The eight Taylor coefficients fill 2N+32 through 2N+63; stConfigTable.F needs at
            ' least 8 elements, or the read throws and the method returns False.
            ConvertFloatToBytes(stConfigTable.F(0), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.F(1), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.F(2), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.F(3), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.F(4), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.F(5), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.F(6), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ConvertFloatToBytes(stConfigTable.F(7), au8Buffer(i + 3), au8Buffer(i + 2), au8Buffer(i + 1), au8Buffer(i))
            i += 4

            ' INST_DATE takes 6 bytes at 2N+64 and CODICE_INST 4 bytes at 2N+70. CopyByteBuffer
            ' copies buf's actual length, so a size mismatch only triggers Debugger.Break and then
            ' shifts the fields that follow.
            ConvertOneStringToByteArray(stConfigTable.INST_DATE, buf, True, 6)
            i = CopyByteBuffer(au8Buffer, i, 6, buf, 0)

            ConvertOneStringToByteArray(stConfigTable.CODICE_INST, buf, True, 4)
            i = CopyByteBuffer(au8Buffer, i, 4, buf, 0)

            ' The last two single bytes land at 2N+74 and 2N+75, so the written data ends there
            ' and the rest of the 134 bytes stays 0xFF.
            au8Buffer(i) = stConfigTable.RTU_REG : i += 1

            au8Buffer(i) = stConfigTable.RTU_Slot : i += 1

            ' True means every field fitted; an IndexOutOfRangeException from an oversized field
            ' is caught below and returns False.
            Return True

        Catch ex As Exception
            ' The buffer may be partly written at this point, which is why the dispatcher sets it
            ' to Nothing on False.
            g_CTraceLog.TraceException(ex)
            Return False
        End Try

    End Function
    ' Copy Byte buffer utility
    '
    ' au8Buffer [in/out] destination Buffer 
    ' idx       [in]     the point where to start the write op
    ' len       [in]     number of bytes to copy ( must be the same of au8Data length)
    ' au8Data() [in]     source Buffer
    ' start     [in]     the point where to start to copy

    ' Ex: CopyByteBuffer( au8Buffer, 5, 2, AU8Data, 1) 
    '
    ' copy the au8Data(1) byte to au8Buffer(5)
    ' copy the au8Data(2) byte to au8Buffer(6)
    Private Function CopyByteBuffer(ByRef au8Buffer() As Byte, _
                                  ByVal idx As Integer, _
                                  ByVal len As Integer, _
                                  ByVal au8Data() As Byte, _
                                  ByVal start As Integer) As Integer
        Try
            ' len is only compared with the source length; a mismatch calls Debugger.Break, but
            ' the copy still runs using the source's own length.
            If len <> au8Data.Length Then
                Debugger.Break()
            End If

            Dim i As Integer = 0
            ' Copies from start through the last source element, so the byte count is
            ' au8Data.Length - start, not len.
            For i = start To au8Data.Length - 1
                au8Buffer(idx) = au8Data(i)
                idx += 1
            Next

            ' Returns the index just past the last written byte: idx 10 with a 4-byte source and
            ' start 0 writes indices 10 to 13 and returns 14.
            Return idx
        Catch ex As Exception
            ' The exception is traced without being rethrown, and the function reaches its end and
            ' returns 0, the Integer default.
            g_CTraceLog.TraceException(ex, False)
        End Try

    End Function


End Class
