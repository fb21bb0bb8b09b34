' ELSALIN's own helper for the monthly download (absent from the sources): one measure of a TM 5.7 frame, matched by its date.
Partial Public Class CDeviceJUST868

    Public Class DataTemp
        Public DataTM_57 As t_TM_57_PERIODICS
        Private m_Index As Integer

        Public Sub New(ByVal data As t_TM_57_PERIODICS, ByVal index As Integer)
            DataTM_57 = data
            m_Index = index
        End Sub

        ''' <summary>
        ''' True when the entry has the same date (daValue) as measure m_Index of the frame.
        ''' </summary>
        Public Function CheckDate(ByVal entry As t_JUST_READ_OUTPUT_ENTRY) As Boolean
            Return entry.daValue = DataTM_57.ListOfMeasures.Item(m_Index).daValue
        End Function
    End Class
End Class
