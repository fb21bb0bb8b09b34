' Test helpers: answer the modal dialogs that the forms open while a test drives them.
Imports System.Windows.Forms

''' <summary>
''' While alive, answers every modal dialog that opens on the test's thread: a message box gets the
''' button that Reply names for its text (default: the first button), any other dialog goes to OnDialog
''' (default: closed with OK). Each message box text is kept in Messages; the dialogs are disposed with it.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Reply As Func(Of String, String) = Function(text) Nothing
    Public OnDialog As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.OK
    Private ReadOnly m_Skip As New HashSet(Of Form)
    Private ReadOnly m_Met As New List(Of Form)
    Private ReadOnly m_Timer As New Timer With {.Interval = 30}

    Public Sub New()
        For Each f As Form In Application.OpenForms
            m_Skip.Add(f)
        Next
        AddHandler m_Timer.Tick, AddressOf Tick
        m_Timer.Start()
    End Sub

    ''' <summary>Forms shown by the test itself are not dialogs to answer.</summary>
    Public Sub Ignore(f As Form)
        m_Skip.Add(f)
    End Sub

    Public ReadOnly Property AllText As String
        Get
            Return String.Join(vbLf, Messages)
        End Get
    End Property

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If m_Skip.Contains(f) OrElse Not f.Modal OrElse Not f.Visible Then Continue For
            Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            m_Met.Add(f)
            If field Is Nothing Then
                m_Skip.Add(f)
                OnDialog(f)
                Continue For
            End If
            Dim text As String = field.GetValue(f)
            Messages.Add(text)
            Dim wanted = Reply(text)
            Dim buttons = f.Controls.OfType(Of Button)().ToList()
            Dim b = If(buttons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = wanted), buttons.FirstOrDefault())
            m_Skip.Add(f)
            If b IsNot Nothing Then b.PerformClick() Else f.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        m_Timer.Dispose()
        ' A dialog closed after ShowDialog is not disposed, and Mono's finalizer cannot dispose it safely.
        Application.DoEvents()
        For Each f In m_Met
            f.Dispose()
        Next
    End Sub
End Class

''' <summary>
''' A type that no saved file of the program holds: Built notes that a BinaryFormatter made one.
''' </summary>
<Serializable>
Public Class CNotASavedStructure
    Public Shared Built As Boolean

    <Runtime.Serialization.OnDeserialized>
    Private Sub OnBuilt(context As Runtime.Serialization.StreamingContext)
        Built = True
    End Sub

    ''' <summary>A file with the given extension that holds one of these, in place of a saved structure.</summary>
    Public Shared Function WriteFile(extension As String) As String
        Built = False
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "other_type." & extension)
        Using s As IO.Stream = IO.File.Create(path)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(s, New CNotASavedStructure)
        End Using
        Return path
    End Function
End Class
