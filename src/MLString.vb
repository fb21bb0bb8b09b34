' ELSALIN's own multi-language helper (absent from the sources): there is no language table, so every text is shown as given.
Module MLString

    Public Function ml_string(ByVal id As Integer, ByVal text As String) As String
        Return text
    End Function

    Public Sub ML_Label(ByVal lbl As Label, ByVal id As Integer, ByVal text As String)
        lbl.Text = ml_string(id, text)
    End Sub
End Module
