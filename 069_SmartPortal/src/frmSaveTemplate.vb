''' <summary>
''' Dialog that asks for a template name and detail text and hands them back through public
''' properties. Confirming with OK or with Enter in the name box copies both text boxes into
''' DetialTemplate and TemplateName, sets KeysPress to True and closes the form. Cancel sets
''' KeysPress to False. Both paths set DialogResult to Cancel, so the caller must read KeysPress,
''' not the dialog result, to learn whether the values were confirmed.
''' </summary>
Public Class frmSaveTemplate
    Inherits MasterForm

    Private m_TemplateName As String
    Private m_KeysPress As Boolean
    Private m_DetialTemplate As String

    Public Property DetialTemplate() As String
        Get
            Return m_DetialTemplate
        End Get
        Set(ByVal value As String)
            m_DetialTemplate = value
        End Set
    End Property
    Public Property TemplateName() As String
        Get
            Return m_TemplateName
        End Get
        Set(ByVal Value As String)
            m_TemplateName = Value
        End Set
    End Property
    Public Property KeysPress() As Boolean
        Get
            Return m_KeysPress
        End Get
        Set(ByVal Value As Boolean)
            m_KeysPress = Value
        End Set
    End Property

    Private Sub frmSaveTemplate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Resets the inputs on every load: the detail box is emptied and "_Blank" is offered as the
    ''' name, with focus placed there so the user can type over it.
    ''' </summary>
    Protected Overrides Sub MasterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            MyBase.MasterForm_Load(sender, e)
            txtDetial.Text = ""
            tbTemplateName.Text = "_Blank"
            tbTemplateName.Focus()
            ' The first combo item is selected before InitialHotKeyList runs. An exception in any
            ' step skips the remaining steps and is logged with the declaring type, method,
            ' message and error line.
            ComboBox1.SelectedIndex = 0
            InitialHotKeyList(ComboBox1)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        KeysPress = False
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            DetialTemplate = txtDetial.Text
            TemplateName = tbTemplateName.Text
            KeysPress = True
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub tbTemplateName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbTemplateName.KeyPress
        Try
            ' Enter arrives as character code 13, which equals Keys.Enter, so pressing Enter in
            ' the name box confirms in the same way as OK.
            If Asc(e.KeyChar) = Keys.Enter Then
                DetialTemplate = txtDetial.Text
                TemplateName = tbTemplateName.Text
                KeysPress = True
                DialogResult = Windows.Forms.DialogResult.Cancel
                Close()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        pnlClient = Panel1
        userResizable = False
        Try
            ' Theme colors are copied only when MainColor exists. Any failure while reading them
            ' is ignored, and the form keeps its current colors.
            If MainColor Is Nothing = False Then
                FormColor = MainColor.ActiveFormColor
                BorderColor = MainColor.BorderFormColor
                ForeColor = MainColor.TitleFontColor
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
