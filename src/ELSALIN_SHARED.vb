' ELSALIN's own shared definitions (absent from the sources): the outcomes of a read procedure that CDeviceJUST868.AdvancedReading.vb reports.
Module ELSALIN_SHARED

    Enum e_GIUSTO_READ_PROCEDURE
        Correctly = 0
        OpenInterface_Fail = 1
    End Enum
End Module
