''' <summary>
''' Masked password prompt. Assign the Set properties before showing it, and read GetInput only when
''' ShowDialog returns OK.
''' </summary>
Public Class dlgPassword
    'variabili esterne
    Private m_Title As String = "password"
    Private m_Description As String = ""
    Private m_Name As String = "Inserisci Password"
    Private m_Input As String


    ''' <summary>
    ''' Values are copied into the controls only here, so Set properties assigned after the form has
    ''' loaded do not change what is shown.
    ''' </summary>
    Private Sub dlgPassword_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' assegnamenti
        Me.Text = m_Title
        Me.lblName.Text = m_Name
        Me.lblDescription.Text = m_Description
        Me.txtPassword.Text = m_Input


    End Sub
    ' ================================================================
    '   eventi
    ' ================================================================
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OK_Button has no DialogResult in the designer, so it is assigned here.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ' ================================================================
    '   ACCESSORI
    ' ================================================================

    ''' <summary>
    ''' Di Titolo della finestra-form
    ''' </summary>
    Public WriteOnly Property SetTitle() As String
        Set(ByVal strValue As String)
            Me.m_Title = strValue
        End Set
    End Property
    ''' <summary>
    ''' Del nome dell'input, = a "Inserisci Password" ma può essere personalizzato
    ''' </summary>
    Public WriteOnly Property SetName() As String
        Set(ByVal strValue As String)
            Me.m_Name = strValue
        End Set
    End Property
    ''' <summary>
    ''' Accessorio della descrizione della password da elencare sopra il controllo di input
    ''' </summary>
    Public WriteOnly Property SetDescription() As String
        Set(ByVal strValue As String)
            Me.m_Description = strValue
        End Set
    End Property
    ''' <summary>
    ''' Accessorio per ottenere il nome password da input
    ''' </summary>
    Public Function GetInput() As String
        ' Reads the text box, not m_Input, so it returns whatever is typed even when the user
        ' cancelled.
        Return Me.txtPassword.Text()
    End Function
    ''' <summary>
    ''' Accessorio del valore da pre-impostare nel controllo di input
    ''' </summary>
    Public WriteOnly Property SetValue() As String
        Set(ByVal strValue As String)
            Me.m_Input = strValue
        End Set
    End Property
End Class
