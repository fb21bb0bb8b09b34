' Replacement for the maker's SEUTILS library (absent): the device timestamp structure.
Namespace SEUTILS

    ''' <summary>Device time as six bytes YY MM DD hh mm ss, YY = year - 2000.</summary>
    <Serializable()>
    Public Structure t_TIMESTAMP
        Public Year As Byte
        Public Month As Byte
        Public Day As Byte
        Public Hour As Byte
        Public Minute As Byte
        Public Second As Byte
    End Structure

End Namespace
