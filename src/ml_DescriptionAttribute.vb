''' <summary>
''' DescriptionAttribute whose text is built by MLString.ml_string from a string ID and text.
''' </summary>
Friend Class ml_DescriptionAttribute
    Inherits ComponentModel.DescriptionAttribute

    Sub New(ByVal StringID As Integer, ByVal text As String)
        MyBase.New(MLString.ml_string(StringID, text))
    End Sub
End Class
