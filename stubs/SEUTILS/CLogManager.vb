' Replacement for the maker's SEUTILS library (absent): session trace log (file and live window).
Imports System.Drawing
Imports System.Windows.Forms

Namespace SEUTILS

    ''' <summary>
    ''' Trace of the session: each line is appended to the session log file (plain text, read
    ''' back by frmShowLogFile) when EnableLogging and LogOnFile are set and a file name is given,
    ''' and is shown in the live trace window while that is open.
    ''' </summary>
    Public Class CLogManager

        Private Class TraceLine
            Public Text As String
            Public ForeColor As Color
            Public BackColor As Color
            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class

        Private Const MAX_LINES As Integer = 5000

        Private ReadOnly m_Lock As New Object
        Private ReadOnly m_Lines As New List(Of TraceLine)
        Private m_Filename As String = ""
        Private m_boLogOnFile As Boolean = False
        Private m_boEnableLogging As Boolean = True
        Private m_frmTrace As Form
        Private m_lstTrace As ListBox

        Public Sub New()
        End Sub

        Public Property SetLogFilename() As String
            Get
                Return m_Filename
            End Get
            Set(ByVal value As String)
                m_Filename = If(value, "")
            End Set
        End Property

        Public Property LogOnFile() As Boolean
            Get
                Return m_boLogOnFile
            End Get
            Set(ByVal value As Boolean)
                m_boLogOnFile = value
            End Set
        End Property

        Public Property EnableLogging() As Boolean
            Get
                Return m_boEnableLogging
            End Get
            Set(ByVal value As Boolean)
                m_boEnableLogging = value
            End Set
        End Property

        ''' <summary>
        ''' One line "dd/MM/yyyy HH:mm:ss.fff [port] message", followed by the payload bytes in hex
        ''' for a TM/TC packet. boHighlight marks the line with "*"; level indents it.
        ''' </summary>
        Public Sub TraceLogMessage(ByVal daTime As Date, ByVal portName As String, ByVal message As String, ByVal foreColor As Color, ByVal boHighlight As Boolean,
                                   ByVal backColor As Color, ByVal level As Integer, ByVal boIsTMTCPacket As Boolean, ByVal au8Payload As Byte())
            Dim s As String = daTime.ToString("dd/MM/yyyy HH:mm:ss.fff") & If(boHighlight, " * ", "   ") & "[" & portName & "] " &
                              New String(" "c, Math.Max(0, level) * 2) & message
            If boIsTMTCPacket AndAlso au8Payload IsNot Nothing Then
                s &= " : " & String.Join(" ", au8Payload.Select(Function(b) b.ToString("X2")))
            End If
            AddLine(s, foreColor, backColor)
        End Sub

        ''' <summary>Traces the exception; boShowMessage also shows its message.</summary>
        Public Sub TraceException(ByVal ex As Exception, Optional ByVal boShowMessage As Boolean = False)
            If ex Is Nothing Then Return
            Dim s As String = Now.ToString("dd/MM/yyyy HH:mm:ss.fff") & " * EXCEPTION " & ex.GetType.Name & ": " & ex.Message
            If ex.StackTrace IsNot Nothing Then s &= vbCrLf & ex.StackTrace
            AddLine(s, Color.Red, Color.White)
            If boShowMessage Then
                MessageBox.Show(ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub

        Private Sub AddLine(ByVal s As String, ByVal foreColor As Color, ByVal backColor As Color)
            If Not m_boEnableLogging Then Return
            Dim ln As New TraceLine With {.Text = s, .ForeColor = foreColor, .BackColor = backColor}
            SyncLock m_Lock
                m_Lines.Add(ln)
                If m_Lines.Count > MAX_LINES Then m_Lines.RemoveAt(0)
                If m_boLogOnFile AndAlso m_Filename <> "" Then
                    Try
                        ' Shared access: the interface traces into the same file.
                        Using fs As New IO.FileStream(m_Filename, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.ReadWrite)
                            Using sw As New IO.StreamWriter(fs)
                                sw.WriteLine(s)
                            End Using
                        End Using
                    Catch ioEx As Exception
                        Console.WriteLine("Trace log: " & ioEx.Message)
                    End Try
                End If
            End SyncLock
            Dim frm As Form = m_frmTrace
            If frm Is Nothing OrElse frm.IsDisposed OrElse Not frm.IsHandleCreated Then Return
            Try
                If frm.InvokeRequired Then
                    frm.BeginInvoke(New Action(Of TraceLine)(AddressOf ShowLine), ln)
                Else
                    ShowLine(ln)
                End If
            Catch ex As Exception
                ' The window was closed meanwhile.
            End Try
        End Sub

        Private Sub ShowLine(ByVal ln As TraceLine)
            If m_lstTrace Is Nothing OrElse m_lstTrace.IsDisposed Then Return
            m_lstTrace.Items.Add(ln)
            If m_lstTrace.Items.Count > MAX_LINES Then m_lstTrace.Items.RemoveAt(0)
            m_lstTrace.TopIndex = m_lstTrace.Items.Count - 1
        End Sub

        Private Sub lstTrace_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
            If e.Index < 0 Then Return
            Dim ln As TraceLine = CType(m_lstTrace.Items(e.Index), TraceLine)
            Dim back As Color = If(ln.BackColor.IsEmpty, Color.White, ln.BackColor)
            Dim fore As Color = If(ln.ForeColor.IsEmpty, Color.Black, ln.ForeColor)
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                back = SystemColors.Highlight
                fore = SystemColors.HighlightText
            End If
            Using br As New SolidBrush(back)
                e.Graphics.FillRectangle(br, e.Bounds)
            End Using
            TextRenderer.DrawText(e.Graphics, ln.Text.Replace(vbCrLf, " | "), e.Font, e.Bounds.Location, fore)
        End Sub

        ''' <summary>Shows the live trace window (owned by owner) with the lines traced so far.</summary>
        Public Sub OpenFormTraceLog(ByVal owner As Form)
            If m_frmTrace IsNot Nothing AndAlso Not m_frmTrace.IsDisposed Then
                m_frmTrace.Activate()
                Return
            End If
            m_frmTrace = New Form With {.Text = "Trace Log", .Size = New Size(900, 400), .StartPosition = FormStartPosition.CenterScreen, .ShowInTaskbar = False}
            m_lstTrace = New ListBox With {.Dock = DockStyle.Fill, .HorizontalScrollbar = True, .IntegralHeight = False,
                                           .DrawMode = DrawMode.OwnerDrawFixed, .Font = New Font(FontFamily.GenericMonospace, 9.0F)}
            AddHandler m_lstTrace.DrawItem, AddressOf lstTrace_DrawItem
            m_frmTrace.Controls.Add(m_lstTrace)
            SyncLock m_Lock
                m_lstTrace.Items.AddRange(m_Lines.ToArray)
            End SyncLock
            If m_lstTrace.Items.Count > 0 Then m_lstTrace.TopIndex = m_lstTrace.Items.Count - 1
            If owner IsNot Nothing AndAlso Not owner.IsDisposed Then
                m_frmTrace.Show(owner)
            Else
                m_frmTrace.Show()
            End If
        End Sub

        ''' <summary>Closes the live trace window if owner (or nobody) opened it.</summary>
        Public Sub CloseFormTraceLog(ByVal owner As Form)
            Dim frm As Form = m_frmTrace
            If frm Is Nothing OrElse frm.IsDisposed Then Return
            If owner IsNot Nothing AndAlso frm.Owner IsNot Nothing AndAlso frm.Owner IsNot owner Then Return
            m_frmTrace = Nothing
            m_lstTrace = Nothing
            frm.Close()
            frm.Dispose()
        End Sub

    End Class

End Namespace
