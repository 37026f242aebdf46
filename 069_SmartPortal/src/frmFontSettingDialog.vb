Public Class frmFontSettingDialog
    Public isGraph As Boolean
    Private _Form As Object

    ''' <summary>
    ''' Validates the fields, detaches the closing handler so it cannot veto this close, applies the
    ''' font to the target and then closes.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not ValidateResult() Then Exit Sub
        RemoveHandler Me.FormClosing, AddressOf Me.frmFontSettingDialog_FormClosing
        DialogResult = Windows.Forms.DialogResult.OK
        SetFontToControl()
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' The closing handler is detached here too, so a DialogResult of Ignore left by an earlier
        ' Apply cannot cancel this close.
        RemoveHandler Me.FormClosing, AddressOf Me.frmFontSettingDialog_FormClosing
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Copies the name and size held by frmSetFontDialog onto the target through late binding; for
    ''' a wcNewsBar target it also stores them in MainGeneral. Any failure is swallowed, so the
    ''' target is left partly or fully unchanged.
    ''' </summary>
    Private Sub SetFontToControl()
        Try
            If TypeOf (_Form) Is TorneRel.Windows.Forms.NewsBar.wcNewsBar Then
                MainGeneral.FontNameNewsBarefin = frmSetFontDialog.FontName
                MainGeneral.FontSizeNewsBareFin = frmSetFontDialog.FontSize
            End If
            _Form.FontName = frmSetFontDialog.FontName
            _Form.FontSize = frmSetFontDialog.FontSize
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        Try
            ' Ignore makes the closing handler veto the close, so the dialog stays open after
            ' Apply.
            Me.DialogResult = Windows.Forms.DialogResult.Ignore
            ' A failed validation exits with Ignore still set, so the dialog stays open showing
            ' the values ValidateResult restored.
            If Not ValidateResult() Then Exit Sub

            ' Only targets whose immediate base type is frmMainModule are updated through their
            ' Controller and refreshed; every other target takes the same path as OK.
            If _Form.GetType.BaseType Is GetType(frmMainModule) Then
                _Form.Controller.FontName = frmSetFontDialog.FontName
                _Form.Controller.FontSize = frmSetFontDialog.FontSize
                _Form.RefreshProperties()
            Else
                SetFontToControl()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Restores the last list selection into whichever text box is invalid and returns False,
    ''' checking the name first. Sizes are only checked to be numeric, not to be within the 5 to 45
    ''' list. An exception falls through and returns False.
    ''' </summary>
    Public Function ValidateResult() As Boolean
        Try
            If Not lbFontName.Items.Contains(tbFontname.Text) Then
                tbFontname.Text = CStr(lbFontName.SelectedItem)
                Return False
            ElseIf Not IsNumeric(tbFontSize.Text) Then
                tbFontSize.Text = CStr(LbFontSize.SelectedItem)
                Return False
            End If
            Return True
        Catch ex As Exception

        End Try
    End Function

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.lbFontName.Items.AddRange(GetFontNameProperty.ToArray)
        ' Adds 41 sizes as Integer items, which lets the FontSize setter select an entry by
        ' passing the integer directly.
        For i As Integer = 5 To 45
            LbFontSize.Items.Add(i)
        Next

        userResizable = False ' //not allow form to resize
        Try
            If Not MainColor Is Nothing Then
                Me.FormColor = MainColor.ActiveFormColor
                Me.BorderColor = MainColor.BorderFormColor
                Me.ForeColor = MainColor.TitleFontColor
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Property FontName() As String
        Get
            Return tbFontname.Text
        End Get
        Set(ByVal value As String)
            Try
                ' A trimmed, case-insensitive "MS Sans Serif" is mapped to "Microsoft Sans Serif"
                ' before selection. Selecting an item raises SelectedValueChanged, which fills the
                ' text box and redraws the sample.
                Select Case value.Trim.ToLower
                    Case "MS Sans Serif".Trim.ToLower
                        value = "Microsoft Sans Serif"
                End Select
                lbFontName.SelectedItem = value
            Catch ex As Exception
            End Try

        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            ' Throws if the text box holds no number; ValidateResult guards against that on OK and
            ' Apply.
            Return CInt(tbFontSize.Text)
        End Get
        Set(ByVal value As Integer)
            Try
                ' The text is written first, so a size outside 5 to 45 still appears even though
                ' no list entry can be selected.
                tbFontSize.Text = value
                LbFontSize.SelectedItem = value
            Catch ex As Exception
            End Try

        End Set
    End Property

    Public WriteOnly Property Form() As Object
        Set(ByVal value As Object)
            _Form = value
        End Set
    End Property

    Private Sub lbFontName_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbFontName.SelectedValueChanged
        tbFontname.Text = CStr(lbFontName.SelectedItem)
        ResetSample()
    End Sub

    Private Sub LbFontSize_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LbFontSize.SelectedValueChanged
        tbFontSize.Text = CStr(LbFontSize.SelectedItem)
        ResetSample()
    End Sub

    Private Sub ResetSample()
        Try
            ' A name or size the Font constructor rejects is caught, leaving the previous sample
            ' in place.
            Label3.Font = New Font(tbFontname.Text, CSng(tbFontSize.Text))
            ' Centres the sample in GroupBox1; with a width of 200 and a label width of 60, Left
            ' becomes 70.
            Label3.Left = CInt(GroupBox1.Width / 2 - Label3.Width / 2)
            Label3.Top = CInt(GroupBox1.Height / 2 - Label3.Height / 2)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmFontSettingDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Ignore, set by Apply, keeps the dialog open; any other close while the handler is
        ' attached hides the form.
        If Me.DialogResult = Windows.Forms.DialogResult.Ignore Then
            e.Cancel = True
        Else
            Me.Visible = False
        End If
    End Sub

    Private Sub frmFontSettingDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' isGraph must be set before the form loads, because it is read only here.
        AddHandler Me.FormClosing, AddressOf Me.frmFontSettingDialog_FormClosing
        If isGraph Then
            ButtonApply.Visible = False
        Else
            ButtonApply.Visible = True
        End If
    End Sub
End Class
