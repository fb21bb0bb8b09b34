''' <summary>
''' Dialog whose readStatus text shows the string assigned to a write-only property.
''' </summary>
Public Class dlgStateReading

    ''' <summary>
    ''' Set state
    ''' </summary>
    Public WriteOnly Property getStateReading() As String
        Set(ByVal value As String)
            ' Each assignment replaces any earlier text.
            readStatus.Text = value
        End Set
    End Property
End Class
