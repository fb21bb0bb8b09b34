' Lists every positive GIUSTO error code with its description and highlights the ones contained in
' a typed hex value. Load names each label "lbl" plus the code in four hex digits, and TextChanged
' parses that name back into the label's bit, so the two must stay in step.
Imports SEUTILS.CUtils

Public Class dlgErrorCode

    Private Sub dlgErrorCode_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim ctrlLbl As Label

        Me.Text = "Codici guasto"

        Dim posizione As New Point(12, 12)
        Dim Delta As Integer = 20
        Dim Index As Integer = 0
        For Each El As Integer In [Enum].GetValues(GetType(CDeviceJUST868.GIUSTO_ERROR_CODE))
            If El > 0 Then
                ctrlLbl = New Label
                ctrlLbl.AutoSize = True
                ctrlLbl.Name = "lbl" & El.ToString("X4")
                ' Labels stack 20 pixels apart from (12, 12), so the label at Index 2 sits at Y =
                ' 52.
                ctrlLbl.Location = New Point(posizione.X, posizione.Y + (Delta * Index))
                ctrlLbl.Text = El.ToString("X4") & " : " & GetDescription(CType(El, CDeviceJUST868.GIUSTO_ERROR_CODE))
                ctrlLbl.Parent = Me

                Index += 1
            End If
        Next

        txtErrorCode.Focus()
    End Sub

    Private Sub txtErrorCode_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtErrorCode.KeyPress
        ' A key whose upper-cased character code is above "F" is swallowed by setting KeyChar to
        ' zero. This drops G–Z and g–z, while digits, A–F and Backspace pass.
        If Asc(e.KeyChar.ToString.ToUpper) > Asc("F") Then
            e.KeyChar = ChrW(0)
        End If
    End Sub

    Private Sub txtErrorCode_TextChanged(sender As Object, e As EventArgs) Handles txtErrorCode.TextChanged
        Dim v As UInt16
        Dim x As UInt16

        Dim parsed As Boolean = ConvertString2Uint16("0x" & txtErrorCode.Text, v)

        For Each ct As Control In Me.Controls
            ' Every control is reset to regular first, so an earlier highlight disappears when the
            ' text changes or stops parsing.
            ct.Font = New Font(ct.Font.FontFamily, ct.Font.Size, FontStyle.Regular)

            If parsed AndAlso Not String.IsNullOrEmpty(txtErrorCode.Text) Then
                If ct.Name.StartsWith("lbl") Then
                    'Trovato il label
                    ConvertString2Uint16("0x" & ct.Name.Substring(3), x)

                    ' A label turns bold when its code shares any bit with the typed value. For
                    ' example, 0005 gives v = 5, so lbl0004 is bold (5 And 4 = 4) and lbl0002 is
                    ' not (5 And 2 = 0).
                    If (v And x) > 0 Then
                        ct.Font = New Font(ct.Font.FontFamily, ct.Font.Size, FontStyle.Bold)
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub buttClose_Click(sender As Object, e As EventArgs) Handles buttClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub buttShowList_Click(sender As Object, e As EventArgs) Handles buttShowList.Click
        Dim Code As UInt16
        Dim List As List(Of String)
        Dim strCodes As String = ""

        ' If the text does not parse as hex, strCodes stays empty and an empty message box
        ' appears.
        If ConvertString2Uint16("0x" & txtErrorCode.Text, Code) = True Then
            List = CDeviceJUST868.GetErrorCodeDescription(Code, True)
            For i = 0 To List.Count - 1
                strCodes &= List(i) & vbNewLine
            Next
        End If
        MessageBox.Show(strCodes)

    End Sub

End Class
