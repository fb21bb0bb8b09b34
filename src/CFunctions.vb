' UI and validation helpers: a grid's columns are made unsortable, a day/month/year triple is
' checked by trying to build a Date, and SwitchCulture changes the thread culture while the object
' lives and restores the saved culture when it is disposed.
Imports System.Windows.Forms
Imports System.Globalization
Module CFunctions

    Public Sub DisableGridSorting(ByRef grid As DataGridView)
        For Each c As DataGridViewColumn In grid.Columns
            c.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
    End Sub
    ''' <summary>
    ''' Returns False whenever a conversion or the Date construction throws, for example 31/4/2023
    ''' or non-numeric text; year "0" is read as 2000, a leap year, so 29/2/0 passes.
    ''' </summary>
    Public Function CheckDate(ByVal d As String, ByVal m As String, ByVal y As String) As Boolean
        Dim ris As Boolean = True
        Try
            If y = "0" Then y = "2000"

            Dim d2 As New Date(CInt(y), CInt(m), CInt(d))
        Catch ex As Exception
            ris = False
        End Try

        Return ris
    End Function
    ''' <summary>
    ''' Intended for a Using block on one thread: the constructor saves and replaces CurrentCulture,
    ''' and Dispose puts the saved culture back once.
    ''' </summary>
    Public Class SwitchCulture
        Implements IDisposable

        Private disposedValue As Boolean ' To detect redundant calls
        Private originalCulture As CultureInfo
        ' IDisposable
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Threading.Thread.CurrentThread.CurrentCulture = originalCulture
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Public Sub New(ByVal langID As Integer)
            originalCulture = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(langID)
        End Sub
    End Class
End Module
