' ___________________________________________________________________________________________________________________

''' <summary>
''' Sorter of failures from the one more recent to the one more ancient
''' </summary>
Public Class SortListOfFailures
    Implements IComparer(Of CDeviceJUST868.t_DEVICE_FAILURE_ENTRY)


    ' _______________________________________________________________________________
    ''' <summary>
    ''' Compares failures
    ''' </summary>
    ''' <param name="s1">failure #1</param>
    ''' <param name="s2">failure #2</param>
    ''' <returns>
    ''' The order of the failures sorted from the one more recent to the one more ancient
    ''' </returns>
    Public Function Compare(ByVal s1 As CDeviceJUST868.t_DEVICE_FAILURE_ENTRY, ByVal s2 As CDeviceJUST868.t_DEVICE_FAILURE_ENTRY) As Integer Implements IComparer(Of CDeviceJUST868.t_DEVICE_FAILURE_ENTRY).Compare
        ' Multiplying by -1 flips the natural order of daValue, so a later timestamp compares as
        ' smaller and goes first. Entries with equal daValue return 0, and an unstable sort such
        ' as List(Of T).Sort may leave them in any relative order.
        Return s1.daValue.CompareTo(s2.daValue) * -1
    End Function

End Class
' ______________________________________________________________________________
''' <summary>
''' Sorter of Measures from the one more recent to the one more ancient
''' </summary>
Public Class SortListOfMeasures
    Implements IComparer(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)


    ' _______________________________________________________________________________
    ''' <summary>
    ''' Compares measures
    ''' </summary>
    ''' <param name="s1">measure #1</param>
    ''' <param name="s2">measure #2</param>
    ''' <returns>
    ''' The order of the measures sorted from the one more recent to the one more ancient
    ''' </returns>
    Public Function Compare(ByVal s1 As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY, ByVal s2 As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY) As Integer Implements IComparer(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY).Compare
        ' This is the same reversal as in the failure sorter, so the most recent measure ends up
        ' at index 0.
        Return s1.daValue.CompareTo(s2.daValue) * -1
    End Function

End Class
' ______________________________________________________________________________
''' <summary>
''' Sorter of Measures from the one more ancient to the one more recent
''' </summary>
Public Class SortListOfMeasuresDesc
    Implements IComparer(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY)


    ' _______________________________________________________________________________
    ''' <summary>
    ''' Compares measures
    ''' </summary>
    ''' <param name="s1">measure #1</param>
    ''' <param name="s2">measure #2</param>
    ''' <returns>
    ''' The order of the measures sorted from the one more ancient to the one more recent
    ''' </returns>
    Public Function Compare(ByVal s1 As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY, ByVal s2 As CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY) As Integer Implements IComparer(Of CDeviceJUST868.t_JUST_READ_OUTPUT_ENTRY).Compare
        ' The result is not negated, so this keeps the natural ascending order of daValue and the
        ' oldest measure comes first.
        Return s1.daValue.CompareTo(s2.daValue)
    End Function

End Class
