' Tests of the first-commit helpers that need no device.
Public Class HelpersTests

    <Fact>
    Public Sub CheckDate_accepts_real_dates_and_refuses_others()
        Assert.True(CFunctions.CheckDate("29", "2", "0"))
        Assert.True(CFunctions.CheckDate("31", "12", "2024"))
        Assert.False(CFunctions.CheckDate("29", "2", "2023"))
        Assert.False(CFunctions.CheckDate("x", "1", "2024"))
    End Sub

    <Fact>
    Public Sub Anomaly_full_code_is_source_level_and_code()
        Dim a As New CAnomaliesManagement.T_Anomalie
        a.code = CAnomaliesManagement.e_Codice.Lettura_nulla
        a.source = CAnomaliesManagement.e_Source.Lettura_Completa
        Assert.Equal("40.0.100002", CAnomaliesManagement.GetFullCode(a))
        a.code = 255
        Assert.Equal("40.0.H00FF", CAnomaliesManagement.GetFullCode(a))
    End Sub
End Class
