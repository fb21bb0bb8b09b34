' Replacement for the maker's CSeCommons library (absent): small shared types.
Namespace CSeCommons

    ''' <summary>Outcome of the wM-Bus HCA tasks; NONE (0) = no critical error (same value as CMBusPacket.READ_MEASURE_RESULT.NONE).</summary>
    Public Enum CRITICALERRORS_FOR_HCAJUST_TASKS As Integer
        NONE = 0
    End Enum

End Namespace
