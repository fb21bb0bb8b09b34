' Tests of the first-commit helpers that need no device.
Public Class HelpersTests

    <Fact>
    Public Sub CheckDate_accepts_real_dates_and_refuses_others()
        ' Year "0" is accepted with 29 February, while 2023 (not a leap year) is refused for the
        ' same day; a day that is not a number is refused.
        Assert.True(CFunctions.CheckDate("29", "2", "0"))
        Assert.True(CFunctions.CheckDate("31", "12", "2024"))
        Assert.False(CFunctions.CheckDate("29", "2", "2023"))
        Assert.False(CFunctions.CheckDate("x", "1", "2024"))
    End Sub

    <Fact>
    Public Sub Anomaly_code_and_description_are_source_level_and_code()
        Dim a As New CAnomaliesManagement.T_Anomalie
        a.code = CAnomaliesManagement.e_Codice.Lettura_nulla
        a.source = CAnomaliesManagement.e_Source.Lettura_Completa
        Assert.Equal("40.0.100002", CAnomaliesManagement.GetFullCode(a))
        ' The level is set only after the first full code, so that code shows the default level
        ' and the later ones show this one.
        a.level = CAnomaliesManagement.e_Livello.dispositivo
        Assert.Equal("Lettura Completa.dispositivo.Lettura nulla", CAnomaliesManagement.GetGescription(a))
        ' A value with no name in e_Codice appears as "H" plus four hex digits (255 gives H00FF),
        ' in both the full code and the description.
        a.code = 255
        Assert.Equal("40.20.H00FF", CAnomaliesManagement.GetFullCode(a))
        Assert.Equal("Lettura Completa.dispositivo.H00FF", CAnomaliesManagement.GetGescription(a))
    End Sub
End Class
