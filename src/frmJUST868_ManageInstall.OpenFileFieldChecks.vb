Imports SEUTILS
Imports SEUTILS.CUtils
Imports CSeCommons
Imports CSeCommons.CInterfaces
Imports CSeCommons.CDevice
Imports System.IO

Partial Public Class frmJUST868_ManageInstall
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

#Region "Controls"
#End Region

#Region "properties"
#End Region


    ''' <summary>
    ''' Reads the device's factory and configuration table through
    ''' m_oDeviceJUST868.ReadConfiguration. The table and its start address come back through the
    ''' two ByRef parameters. The result is True only when that read reports success, and every
    ''' outcome, including an exception, is echoed on lblStatus through ConsoleMessage.
    ''' </summary>
    Private Function ExecuteDownloadConfiguration(ByVal stDeviceDescriptor As CDevice.t_PRODUCT_DESCRIPTOR, _
                                                  ByRef u16ConfigTableStartAddr As UInt16, ByRef au8ConfigTable() As Byte) As Boolean
        Dim eTMTC_Error As CTMTC.e_TMTC_ERRORCODES
        Dim str_ReadConfigStatus As String
        Dim boStatus As Boolean
        ' ReadConfiguration fills the segment count and the table size, but they stay local here.
        ' Callers only get the start address and the byte table.
        Dim NumberOfSegments As UInt16 = 0
        Dim SizeOfTable As UInt16 = 0


        Try
            ML_Label(lblStatus, 1257, "Read Factory and Configuration Table")

            ' Cleared before the read so that the failure text shows only the code reported by
            ' this call.
            eTMTC_Error = 0
            str_ReadConfigStatus = ""

            'Leggi Factory e Tabella Configurazione
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ConsoleMessage(MLString.ml_string(1258, "Esegui scarico configurazoione: Read JUST868 Configuration "), False, lblStatus, False, Nothing)


            ' ReadConfiguration fills u16ConfigTableStartAddr and au8ConfigTable in place, so the
            ' caller's variables hold the downloaded table once this returns True.
            boStatus = m_oDeviceJUST868.ReadConfiguration(stDeviceDescriptor, _
                                                          NumberOfSegments, _
                                                          SizeOfTable, _
                                                            u16ConfigTableStartAddr, au8ConfigTable, eTMTC_Error)
            If boStatus = False Then
                ' The enum name of the error code is appended, so the message states the failure
                ' cause in readable form rather than as a number.
                str_ReadConfigStatus = MLString.ml_string(1259, "Lettura configurazione fallita... a causa di ") & eTMTC_Error.ToString
                ConsoleMessage(MLString.ml_string(1260, "Esegui scarico configurazoione:") & str_ReadConfigStatus, True, lblStatus, False, Nothing)
                Return False
            Else
                str_ReadConfigStatus = MLString.ml_string(1262, "Read Configuration successfully achieved")
                ConsoleMessage(MLString.ml_string(1260, "Esegui scarico configurazoione:") & str_ReadConfigStatus, False, lblStatus, False, Nothing)
                Return True
            End If

        Catch ex As Exception
            ' Any exception is both shown on the status label and traced, and the function reports
            ' False just like a failed read.
            ConsoleMessage(ex.Message, False, lblStatus, False, Nothing)
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the interface list in cboInterfaceList from m_ComList. The form's stored forcing
    ''' flag, forced interface and default port are passed unchanged.
    ''' </summary>
    Private Sub tsbuttRefreshConnections_Click(sender As Object, e As EventArgs) Handles tsbuttRefreshConnections.Click

        Call RefreshConnectionsPannel(m_boForceInterface, _
                                        m_ForcedInterface, _
                                        t_INTERFACE_PORT.e_TIPO_TYPE_NONE, _
                                        m_ComList, _
                                        cboInterfaceList, _
                                      m_InterfaceDefaultPort, _
                                      False, _
                                      False)

    End Sub

    ''' <summary>
    ''' The toolbar button takes the interactive path, which asks the user for the file. OpenFile is
    ''' the path for a caller that already holds a file name.
    ''' </summary>
    Private Sub tlbuttOpenArchieve_Click(sender As Object, e As EventArgs) Handles tlbuttOpenArchieve.Click
        Call DEVICE_Install_OpenFile()

    End Sub

    ''' <summary>
    ''' Opens an install file and updates the interface 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Under Development</remarks>
    Public Function OpenFile(ByVal filename As String, _
                    Optional ByVal boOpenPannel As Boolean = False) As Boolean

        ' With boOpenPannel the file is loaded, the panel is filled and this form is shown
        ' modally. ShowDialog blocks until the form closes, and True is then returned whatever the
        ' form's result. Without it the file is only loaded into m_stDeviceInstallInfo, no control
        ' is updated, and m_boInstallationStatus is raised instead.
        If boOpenPannel Then
            If Not GIUSTO_OpenFileInstall(filename, m_stDeviceInstallInfo) Then
                MessageBox.Show(MLString.ml_string(1261, "Impossibile aprire il file"))
                Return False
            End If
            Call UpdatePannelFromStruct(filename)
            ' Lets pending window messages run so the filled panel can be drawn before the modal
            ' loop starts.
            Application.DoEvents()

            Call ShowDialog() 'open this form

            Return True
        Else

            If Not GIUSTO_OpenFileInstall(filename, m_stDeviceInstallInfo) Then

                MessageBox.Show(MLString.ml_string(1261, "Impossibile aprire il file"))
                Return False

            End If

            ' Only this branch sets the flag; the panel branch leaves it as it was.
            m_boInstallationStatus = True ' The file was open and the values can be install

            Return True

        End If


    End Function


    ''' <summary>
    ''' Clears the result labels, asks for a file, checks that it exists, deserializes it into
    ''' m_stDeviceInstallInfo and refreshes the panel. Returns False on cancel, missing file, load
    ''' failure or exception. It returns True once loading succeeded, whatever
    ''' UpdatePannelFromStruct reports.
    ''' </summary>
    Private Function DEVICE_Install_OpenFile() As Boolean

        Dim cfile As String = ""
        Dim Caption As String = MLString.ml_string(1263, "Apri File Installazione")
        Dim myUtils As New CUtils

        Try
            'Clean old values
            lblShowConfigBefore.Visible = False
            ' The three result labels stay hidden if any later step fails. Only
            ' UpdatePannelFromStruct shows them again, so a failed open does not leave the
            ' previous file's labels clickable.
            lblShowConfigBefore.Enabled = False
            lblShowConfigAfter.Visible = False
            lblShowConfigAfter.Enabled = False
            lblShowStatus.Visible = False
            lblShowStatus.Enabled = False
            cfile = ""

            ' The first filter entry is the install file type, so the dialog opens listing those
            ' files. The second entry lets the user pick any file, which must still deserialize
            ' into the installation structure.
            OpenFileDialog1.DefaultExt = "*.gInst" 'Set the Default Extension 
            OpenFileDialog1.Filter = "File Installazione 100R (*.gInst)|*.gInst|All files (*.*)|*.*"  'Set the file fileter available
            OpenFileDialog1.FileName = "" 'Set the Default filename to nothing

            'request a file name
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                cfile = OpenFileDialog1.FileName
            Else
                ' A cancelled dialog is reported on the status bar only, with no message box.
                ConsoleMessage(MLString.ml_string(1264, "Operazione Annullata"), False, lblStatus, False, Nothing)
                Return False
            End If

            'Verify that the FILENAME is a valid name
            Dim ff As New FileInfo(cfile)
            If Not IsNothing(cfile) Then
                ' A chosen name whose file does not exist is rejected before any read is
                ' attempted.
                If Not ff.Exists Then
                    MessageBox.Show(MLString.ml_string(1265, "Nome file invalido"), Caption)
                    Return False
                End If
            Else
                MessageBox.Show(MLString.ml_string(1265, "Nome file invalido"), Caption)
                Return False
            End If

            'Serialize the device structure information from disk
            If Not GIUSTO_OpenFileInstall(cfile, m_stDeviceInstallInfo) Then

                MessageBox.Show(MLString.ml_string(1261, "Impossibile aprire il file"))
                Return False
            End If

            ' The panel is refreshed only after a successful load, so the controls never show a
            ' structure that failed to load.
            Call UpdatePannelFromStruct(cfile)
            Return True

        Catch ex As Exception
            ' m_filename records the chosen name even when the open fails with an exception.
            m_filename = cfile
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deserializes a saved installation structure into the ByRef argument. If opening or
    ''' deserializing throws, the assignment is never reached, so the caller's structure keeps its
    ''' earlier contents and False is returned. The failed name is still stored in m_filename.
    ''' </summary>
    Private Function GIUSTO_OpenFileInstall(ByVal filename As String, _
                                      ByRef stDeviceInstallInfo As CDeviceJUST868.t_JUST868_INSTALLATION) As Boolean

        Try

            ' FileMode.Open throws when the file is missing, which lands in the Catch and returns
            ' False. Using closes the stream on every path, including the early Return.
            Using StreamIn As FileStream = File.Open(filename, FileMode.Open)
                Dim serial As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' The binder is built around the target structure type. A SerializationBinder
                ' decides which type each stored type name is read back as.
                serial.Binder = New CSavedStructureBinder(GetType(CDeviceJUST868.t_JUST868_INSTALLATION))

                If Not File.Exists(filename) Then
                    Return False
                End If

                ' Deserialize returns Object, which is converted implicitly to the structure type.
                ' A file holding a different type throws here and is handled as a failed open.
                stDeviceInstallInfo = serial.Deserialize(StreamIn)

            End Using

            Return True

        Catch ex As Exception
            m_filename = filename
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Shows the loaded m_stDeviceInstallInfo on the form: a title suffix with the file name, model
    ''' name and serial number, the device panel, the installation fields and the three result
    ''' labels. It then records the file name. Returns False, after tracing, if any step throws.
    ''' </summary>
    Private Function UpdatePannelFromStruct(ByVal filename As String) As Boolean
        Dim strDeviceModelLong As String

        Try
            strDeviceModelLong = filename & " - " & CSeCommons.CDevice.GetModelNameFromDTF(m_stDeviceInstallInfo.stDeviceDescriptor.DeviceFamily, _
                                                                                           m_stDeviceInstallInfo.stDeviceDescriptor.DeviceType, _
                                                                                           m_stDeviceInstallInfo.stDeviceDescriptor.DeviceModel, _
                                                                                           0)

            strDeviceModelLong += " - SN " & m_stDeviceInstallInfo.stDeviceDescriptor.SerialNumber
            ' Any earlier " File: " suffix is cut off before the new one is appended, so opening
            ' several files in a row replaces the suffix instead of stacking it. For example,
            ' "Install File: a.gInst - M - SN 1" becomes "Install" and then gets the new suffix.
            If Text.IndexOf(" File: ") >= 0 Then Text = Text.Substring(0, Text.IndexOf(" File: "))
            Text += " File: " & strDeviceModelLong
            Call PopulateDevicePannel(m_stDeviceInstallInfo.stDeviceDescriptor, Color.Black)

            ' Update the INSTALLATION Fields
            Populate_InstallPannelFromStruct(m_stDeviceInstallInfo.stInputInfo)

            ' The before-configuration label is always made visible, but it is clickable only when
            ' the saved structure carries a preset before-configuration.
            If m_stDeviceInstallInfo.stConfigurationBefore.boPreset Then
                lblShowConfigBefore.Visible = True
                lblShowConfigBefore.Enabled = True
            Else
                lblShowConfigBefore.Visible = True
                lblShowConfigBefore.Enabled = False
            End If

            ' The after-configuration and status labels are enabled without any check on the
            ' loaded content.
            lblShowConfigAfter.Visible = True
            lblShowConfigAfter.Enabled = True
            lblShowStatus.Visible = True
            lblShowStatus.Enabled = True

            m_filename = filename

            Return True

        Catch ex As Exception
            m_filename = filename
            g_CTraceLog.TraceException(ex, True)

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Populate the TMR Pannel relevant section
    ''' </summary>
    ''' <param name="stInstallInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Populate_InstallPannelFromStruct(ByVal stInstallInfo As CDeviceJUST868.t_JUST868_CONFIG_INFO) As Boolean

        ' Loading the current values from file
        txtUnitCostCode.Text = stInstallInfo.RTU_UTEN.ToString
        ' Copies one installation input structure into the panel controls, then sets the
        ' compensation mode, radio fields, reset date, summer protection and display update mode.
        ' Returns False as soon as a stored summer day is out of range. In that case the tamper,
        ' password and display controls further down keep their earlier values.
        txtRadiatorName.Text = stInstallInfo.RTU_IDENT.ToString
        txtRadiatorIndex.Text = stInstallInfo.u16RTUidx.ToString
        txtRadiator_EXP.Text = stInstallInfo.EXP.ToString
        txtRadiator_Kc1.Text = stInstallInfo.Kc1.ToString
        txtRadiator_Kc2.Text = stInstallInfo.Kc2.ToString
        txtRadiator_Kq60.Text = stInstallInfo.Kq60.ToString

        'Update che C1 comfiguration in the installed file
        If Not IsNothing(stInstallInfo.C1comp_TRcorr) Then
            ' The ten compensation boxes are filled only for a table of exactly five entries. Any
            ' other length, or no table at all, leaves the boxes showing whatever they held
            ' before.
            If stInstallInfo.C1comp_TRcorr.Count = 5 Then
                txtC1_CompsTR_0.Text = stInstallInfo.C1comp_TRcorr(0).fTR.ToString
                txtC1_CompsTR_1.Text = stInstallInfo.C1comp_TRcorr(1).fTR.ToString
                txtC1_CompsTR_2.Text = stInstallInfo.C1comp_TRcorr(2).fTR.ToString
                txtC1_CompsTR_3.Text = stInstallInfo.C1comp_TRcorr(3).fTR.ToString
                txtC1_CompsTR_4.Text = stInstallInfo.C1comp_TRcorr(4).fTR.ToString
                txtC1_CompsTRerr_0.Text = stInstallInfo.C1comp_TRcorr(0).fTRerr.ToString
                txtC1_CompsTRerr_1.Text = stInstallInfo.C1comp_TRcorr(1).fTRerr.ToString
                txtC1_CompsTRerr_2.Text = stInstallInfo.C1comp_TRcorr(2).fTRerr.ToString
                txtC1_CompsTRerr_3.Text = stInstallInfo.C1comp_TRcorr(3).fTRerr.ToString
                txtC1_CompsTRerr_4.Text = stInstallInfo.C1comp_TRcorr(4).fTRerr.ToString

            End If
        End If

        ' A mode outside the three listed values checks no radio button, so the previously checked
        ' one stays checked.
        Select Case stInstallInfo.C1comp_TRcorrMode
            Case CDeviceJUST868.E_C1CompMode.NONE
                rdbC1Comp_None.Checked = True

            Case CDeviceJUST868.E_C1CompMode.NORMALIZED_1
                rdbC1Comp_Normalized.Checked = True

            Case CDeviceJUST868.E_C1CompMode.ABSOLUTE_HLK
                rdbC1Comp_AbsoluteHLK.Checked = True

        End Select

        ' The table load reads the mode from m_stDeviceInstallInfo, while the next call takes it
        ' from the argument. When called from UpdatePannelFromStruct, both come from the same
        ' structure.
        Call Load_C1_CompensationTable(m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode)

        ComputeC1CompensationFactors(stInstallInfo.C1comp_TRcorrMode)

        txtWrite_Radio_CH.Text = stInstallInfo.RADIO1_CH.ToString
        ' Radio ID and NA are shown in hex with a 0x prefix, four and two digits wide. For
        ' example, an ID of 4660 shows as 0x1234 and an NA of 10 shows as 0x0A.
        txtWrite_Radio_ID.Text = "0x" & stInstallInfo.RADIO1_MY.ToString("X4")
        txtWrite_Radio_NA.Text = "0x" & stInstallInfo.RADIO1_NA.ToString("X2")
        txtWrite_Radio_PL.Text = stInstallInfo.RADIO1_PWR.ToString
        txtInstallerCode.Text = stInstallInfo.CODICE_INST.ToString
        ' A leap year: the picker shows and gives back only day and month, so 29/02 stays 29/02.
        dtpResetDate.Value = New Date(2000, stInstallInfo.ESE_M, stInstallInfo.ESE_G)

        ' Checkt ft' the SUmmer protection is disactivated
        If stInstallInfo.HEAT_stSum = 0 Or stInstallInfo.HEAT_stSum = UInt16.MaxValue Or _
           stInstallInfo.HEAT_stWint = 0 Or stInstallInfo.HEAT_stWint = UInt16.MaxValue Then
            ' Protection counts as disabled when either day is 0 or 65535. 65535 is what
            ' CheckFields_DatiRadiatore stores for both days when the checkbox is cleared.
            m_boActivateSummerProtection = False
        Else
            m_boActivateSummerProtection = True
        End If
        chkEnableSummerSwitchOff.Checked = m_boActivateSummerProtection

        ' update the dates according to the new activation flag

        dtpSummerStart.Enabled = m_boActivateSummerProtection
        dtpSummerEnd.Enabled = m_boActivateSummerProtection

        If m_boActivateSummerProtection Then
            ' the summer protection is activated

            If stInstallInfo.HEAT_stSum > 0 And stInstallInfo.HEAT_stSum < 366 Then
                ' Only stored days 1 to 365 are accepted, and the day is passed minus one together
                ' with the current year, so a stored 152 is passed as 151. A stored 366, which the
                ' save path writes for the last day of a leap year, takes the error branch.
                dtpSummerStart.Value = convertDayOfYearToDate(stInstallInfo.HEAT_stSum - 1, Now.Year)
            Else
                'error
                m_boActivateSummerProtection = False
                ' Clearing the checkbox here means a later save writes 65535 for both days unless
                ' the user ticks it again.
                chkEnableSummerSwitchOff.Checked = m_boActivateSummerProtection
                MessageBox.Show(MLString.ml_string(1266, "Giorno dell'anno usato come Inizio Estate non è valido"), _
                                m_ApplicationName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            ' The same 1 to 365 rule applies to the end day. A bad end day is found only after the
            ' start picker has already been set.
            If stInstallInfo.HEAT_stWint > 0 And stInstallInfo.HEAT_stWint < 366 Then
                dtpSummerEnd.Value = convertDayOfYearToDate(stInstallInfo.HEAT_stWint - 1, Now.Year)
            Else
                'error
                m_boActivateSummerProtection = False
                chkEnableSummerSwitchOff.Checked = m_boActivateSummerProtection
                MessageBox.Show(MLString.ml_string(1267, "Giorno dell'anno usato come Fine Estate non è valido"), _
                                m_ApplicationName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        Else
            ' With protection off, the pickers show the form's default dates, so ticking the
            ' checkbox later starts from those values.
            dtpSummerStart.Value = m_daDefaultSummerStart
            dtpSummerEnd.Value = m_daDefaultSummerEnd
        End If

        chkActivateTamperProtection.Checked = stInstallInfo.boActivateTamperProtection
        chkWriteBuildingPassword.Checked = stInstallInfo.boWriteBuildingPassword
        txtBuildingPassword.Text = stInstallInfo.au8BuildingPassword
        txtUpdatedHeatConsumption.Text = stInstallInfo.HeatConsumptionOnDisplay.ToString ' This value is used to overwrite the value diffrent from zero
        ' A positive stored consumption selects FORCED, so that number is written again on the
        ' next install; zero selects RESET_TO_ZERO. Only the FORCED case also sets
        ' m_UpdateHeatConsumption; otherwise it keeps its earlier value until the combo is read
        ' back on save.
        If stInstallInfo.HeatConsumptionOnDisplay > 0 Then
            m_UpdateHeatConsumption = e_DISPLAY_UPDATE_MODE.FORCED
            cboDisplayUpdateValue.Text = e_DISPLAY_UPDATE_MODE.FORCED.ToString ' This value is used to overwrite the value diffrent from zero

        Else
            cboDisplayUpdateValue.Text = e_DISPLAY_UPDATE_MODE.RESET_TO_ZERO.ToString ' This value is used to overwrite the value only IF NOT ZERO
        End If

        Return True

    End Function


    ''' <summary>
    ''' Walks a panel's controls depth first and stops at the first TextBox, MaskedTextBox or
    ''' ComboBox whose text is empty or only spaces. It names that control in a message box and
    ''' returns False. Nested panels and group boxes are searched through the matching overload.
    ''' Other controls, such as labels and check boxes, are never checked.
    ''' </summary>
    Private Function CheckValidFields(ByVal grp As System.Windows.Forms.Panel) As Boolean

        Dim Control As Windows.Forms.Control

        ' Cycle through all of the controls of the panel
        For Each Control In grp.Controls

            ' Or evaluates all three type tests, which gives the same result as OrElse here
            ' because none of them has side effects.
            If TypeOf Control Is TextBox Or TypeOf Control Is MaskedTextBox Or _
                            TypeOf Control Is ComboBox Then
                ' Check field Block
                If Trim(Control.Text).Length = 0 Then
                    MessageBox.Show(Control.Name.ToString + " is not valid", m_ApplicationName, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Return False
                End If
            ElseIf TypeOf Control Is Panel Then
                If Not CheckValidFields(CType(Control, Panel)) Then Return False

            ElseIf TypeOf Control Is GroupBox Then
                If Not CheckValidFields(CType(Control, GroupBox)) Then Return False

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Same walk as the Panel overload, started from a group box. The two overloads call each
    ''' other, so any mix of nested panels and group boxes is covered.
    ''' </summary>
    Private Function CheckValidFields(ByVal grp As System.Windows.Forms.GroupBox) As Boolean

        Dim Control As Windows.Forms.Control

        ' Cycle through all of the controls of the group box
        For Each Control In grp.Controls

            If TypeOf Control Is TextBox Or TypeOf Control Is MaskedTextBox Or _
                            TypeOf Control Is ComboBox Then
                ' Check field Block
                If Trim(Control.Text).Length = 0 Then
                    MessageBox.Show(Control.Name.ToString + " is not valid", m_ApplicationName, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Return False
                End If
            ElseIf TypeOf Control Is Panel Then
                If Not CheckValidFields(CType(Control, Panel)) Then Return False

            ElseIf TypeOf Control Is GroupBox Then
                If Not CheckValidFields(CType(Control, GroupBox)) Then Return False

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Reads the radiator, compensation, summer and display controls back into an installation
    ''' structure, validating in order. It stops at the first bad field with a status-bar message
    ''' and returns False. Fields written before the failure stay written, so a False result can
    ''' leave the structure partly updated. Some writes go to the argument and others to
    ''' m_stDeviceInstallInfo; these are the same storage only when the caller passes
    ''' m_stDeviceInstallInfo itself.
    ''' </summary>
    Private Function CheckFields_DatiRadiatore(ByRef stInstallDeviceInfo As CDeviceJUST868.t_JUST868_INSTALLATION) As Boolean
        Dim myUtils As New CUtils
        Dim U16Tmp As UInt16
        Dim fTmp As Single


        Try

            stInstallDeviceInfo.stInputInfo.RTU_IDENT = txtRadiatorName.Text
            stInstallDeviceInfo.stInputInfo.RTU_UTEN = txtUnitCostCode.Text
            ' Only the day and month of the reset picker are stored; the year is dropped, which is
            ' why loading rebuilds the date in a fixed year.
            stInstallDeviceInfo.stInputInfo.ESE_G = Convert.ToByte(dtpResetDate.Value.Day)
            stInstallDeviceInfo.stInputInfo.ESE_M = Convert.ToByte(dtpResetDate.Value.Month)
            stInstallDeviceInfo.stInputInfo.CODICE_INST = txtInstallerCode.Text

            ' The installer code must be exactly four characters. A code of any other length is
            ' rejected after the RTU fields and reset date have already been stored.
            If stInstallDeviceInfo.stInputInfo.CODICE_INST.Length <> 4 Then
                ConsoleMessage(MLString.ml_string(1268, "Lunghezza del Codice Installatore non valida, Operazione Annullata"), True, lblStatus, False, Nothing)
                Return False
            End If

            ' The installation time is stored as a 12-digit string: two digits each for year,
            ' month, day, hour, minute and second.
            stInstallDeviceInfo.stInputInfo.INST_DATE = dtpInstallDate.Value.ToString("yyMMddHHmmss")
            If CUtils.ConvertString2Uint16(txtRadiatorIndex.Text, U16Tmp) = False Then
                ConsoleMessage("Unique Index is not a valid number", True, lblStatus, False, Nothing)


                Return False
            Else
                stInstallDeviceInfo.stInputInfo.u16RTUidx = U16Tmp
            End If


            ' KQ60
            If myUtils.ConvertStringToFloat(txtRadiator_Kq60.Text, fTmp) = False Then
                ConsoleMessage(MLString.ml_string(1269, "Kq non è un valore valido"), True, lblStatus, False, Nothing)
                Return False
            Else
                ' i.e. 4000W
                If fTmp > 18000 Or fTmp <= 10 Then
                    ConsoleMessage(MLString.ml_string(1270, "Kq non è un valore valido. Il valore deve essere minore di ") & 18000.ToString & " W", True, lblStatus, False, Nothing)
                    Return False
                Else
                    ' The accepted Kq60 range is above 10 up to 18000 inclusive: 10 fails, while
                    ' 10.5 and 18000 pass.
                    stInstallDeviceInfo.stInputInfo.Kq60 = fTmp
                End If
            End If

            ' EXP
            If myUtils.ConvertStringToFloat(txtRadiator_EXP.Text, fTmp) = False Then
                ConsoleMessage(MLString.ml_string(1271, "Exp non è un valore valido"), True, lblStatus, False, Nothing)
                Return False
            Else

                ' EXP must lie between 1 and 1.99 inclusive, so 2.0 is rejected.
                If fTmp < 1 Or fTmp > 1.99F Then
                    ConsoleMessage(MLString.ml_string(1272, "Exp ha un valore fuori limite"), True, lblStatus, False, Nothing)
                    Return False
                Else
                    stInstallDeviceInfo.stInputInfo.EXP = fTmp
                End If
            End If


            ' KC1
            If myUtils.ConvertStringToFloat(txtRadiator_Kc1.Text, fTmp) = False Then
                ConsoleMessage(MLString.ml_string(1273, "Kc1 non è un numero"), True, lblStatus, False, Nothing)
                Return False
            Else
                ' Kc1 must be above 0 and at most 10, so zero fails, whereas Kc2 below accepts
                ' zero.
                If fTmp <= 0.0 Or fTmp > 10 Then
                    ConsoleMessage(MLString.ml_string(1274, "Kc1 ha un valore fuori limite"), True, lblStatus, False, Nothing)
                    Return False
                Else
                    stInstallDeviceInfo.stInputInfo.Kc1 = fTmp
                End If
            End If


            ' KC2
            If myUtils.ConvertStringToFloat(txtRadiator_Kc2.Text, fTmp) = False Then
                ConsoleMessage(MLString.ml_string(1275, "Kc2 non è un numero"), True, lblStatus, False, Nothing)
                Return False
            Else
                ' Kc2 accepts any value from 0 to 10 inclusive.
                If fTmp < 0.0 Or fTmp > 10.0 Then
                    ConsoleMessage(MLString.ml_string(1798, "Kc2 ha un valore fuori limite"), True, lblStatus, False, Nothing)
                    Return False
                Else
                    stInstallDeviceInfo.stInputInfo.Kc2 = fTmp
                End If
            End If

            ' Update the Metering Principle
            stInstallDeviceInfo.stInputInfo.ePrincipleMode = CDeviceJUST868.e_METERING_PRINCIPLE.DEFAULT_MODE

            ' Update the Time Compensation MODE
            If rdbC1Comp_None.Checked Then
                ' The selected mode goes into m_stDeviceInstallInfo, and
                ' ComputeC1CompensationFactors is then given it from there. If no radio button is
                ' checked, the previous mode stays.
                m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = CDeviceJUST868.E_C1CompMode.NONE
            ElseIf rdbC1Comp_Normalized.Checked Then
                m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = CDeviceJUST868.E_C1CompMode.NORMALIZED_1
            ElseIf rdbC1Comp_AbsoluteHLK.Checked Then
                m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode = CDeviceJUST868.E_C1CompMode.ABSOLUTE_HLK
            End If

            ' ask the program to calculate and build the compensation factors based on current settings
            If ComputeC1CompensationFactors(m_stDeviceInstallInfo.stInputInfo.C1comp_TRcorrMode) = False Then
                'error
                Return False
            End If

            ' The compensation table is read from the panel into the argument only after the
            ' factor computation has succeeded.
            If GetC1CompsValueParamFromPannel(stInstallDeviceInfo.stInputInfo.C1comp_TRcorr) = False Then
                ConsoleMessage(MLString.ml_string(1276, "parametri di compensazione non validi"), True, lblStatus, False, Nothing)
                Return False
            End If

            ' Updates the Summer off dates
            If Not chkEnableSummerSwitchOff.Checked Then
                ' Update both with 65535 which disables such functionality
                m_stDeviceInstallInfo.stInputInfo.HEAT_stSum = 65535
                ' Both days get 65535 together. The load path treats either day at 0 or 65535 as
                ' protection off.
                m_stDeviceInstallInfo.stInputInfo.HEAT_stWint = 65535
            Else
                ' DayOfYear is 1-based, matching the 1 to 365 check applied when a file is loaded.
                m_stDeviceInstallInfo.stInputInfo.HEAT_stSum = Convert.ToUInt16(dtpSummerStart.Value.DayOfYear)
                m_stDeviceInstallInfo.stInputInfo.HEAT_stWint = Convert.ToUInt16(dtpSummerEnd.Value.DayOfYear)
            End If

            ' DISPLAY Updating
            m_UpdateHeatConsumption = CInt(cboDisplayUpdateValue.SelectedItem)
            If m_UpdateHeatConsumption = e_DISPLAY_UPDATE_MODE.FORCED Then
                ' In FORCED mode the typed consumption must parse as a UInt16. Every other mode
                ' stores m_u16DefaultHeatConsumption instead, so a value typed while another mode
                ' is selected is dropped.
                If CUtils.ConvertString2Uint16(txtUpdatedHeatConsumption.Text, U16Tmp) = False Then
                    ConsoleMessage(MLString.ml_string(1553, "New Heat Consumption is not a valid number"), True, lblStatus, False, Nothing)
                    Return False
                Else
                    m_stDeviceInstallInfo.stInputInfo.HeatConsumptionOnDisplay = (U16Tmp)
                End If
            Else
                ' you can ignore this value
                m_stDeviceInstallInfo.stInputInfo.HeatConsumptionOnDisplay = m_u16DefaultHeatConsumption
            End If


            Return True


        Catch ex As Exception
            ' An exception is only traced; nothing is shown on the status bar, and the caller just
            ' sees False.
            g_CTraceLog.TraceException(ex, True)
            Return False
        End Try

    End Function

End Class
