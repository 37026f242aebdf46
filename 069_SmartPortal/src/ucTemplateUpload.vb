''' <summary>
''' A row control that shows one template's name, update text, owner, optional hotkey and detail.
''' SetTextTemplate fills the labels and stores the name and owner that NameControl and NameUser
''' return; when a hotkey is given it calls SetPotionControl, which places the hotkey and detail
''' labels after the measured name. Mouse down, move and up on the control, its panel or any label
''' are all raised as the same events, so a host sees the row as one surface. Hovering any part
''' shows the detail text as a tooltip, and Panel1 draws a bottom separator line.
''' </summary>
Public Class ucTemplateUpload

    ''' <summary>
    ''' Raised on mouse-down anywhere in the row, carrying the row itself rather than the child
    ''' control that was clicked.
    ''' </summary>
    Event ClickMe(oitem As ucTemplateUpload)
    Event CheckedCheckBox()
    ''' <summary>
    ''' Created from Panel1's handle and disposed inside each SetPotionControl call, so it is not
    ''' usable between calls.
    ''' </summary>
    Private gDC As Graphics
    Private _Name As String
    Private _NameUser As String
    Public Event ClickMouseUp(oitem As ucTemplateUpload)
    Public Event ClickMouseMove(bClickLeft As Boolean)
    Private widthMe As Integer


    ''' <summary>
    ''' Shares _Name with SetTextTemplate; setting it here does not change lblTemplateName.
    ''' </summary>
    Public Property NameControl As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Shares _NameUser with SetTextTemplate; setting it here does not change lblOwner.
    ''' </summary>
    Public Property NameUser As String
        Get
            Return _NameUser
        End Get
        Set(value As String)
            _NameUser = value
        End Set
    End Property

    ''' <summary>
    ''' Chains the labels left to right: the hotkey starts where the template name's text ends, and
    ''' the detail starts where the hotkey's text ends. Example: name label at Left 10 measuring
    ''' 120.4 wide gives 130.4, stored as 130 for the hotkey; a hotkey measuring 90 then puts the
    ''' detail at 220.
    ''' </summary>
    Public Sub SetPotionControl()

        Dim MyFont As Font
        Dim wTemplateName As SizeF
        Dim wHotkey As SizeF
        Dim iTempName As Integer
        Dim iHotKey As Integer

        wTemplateName = New SizeF
        gDC = Graphics.FromHwnd(Panel1.Handle)
        ' Widths are measured with this fixed bold 11pt font, not with the labels' own fonts.
        MyFont = New Font("Microsoft Sans Serif", 11, FontStyle.Bold)
        wTemplateName = gDC.MeasureString(lblTemplateName.Text, MyFont)
        ' The Single sum is rounded to the nearest Integer on assignment.
        iTempName = lblTemplateName.Left + wTemplateName.Width
        lblHotkey.Left = iTempName
        wHotkey = New SizeF
        wHotkey = gDC.MeasureString(lblHotkey.Text, MyFont)
        iHotKey = lblHotkey.Left + wHotkey.Width
        lblDetail.Left = iHotKey
        ' Both the font and the Graphics are released on every call, so calling this repeatedly
        ' does not accumulate GDI objects.
        MyFont.Dispose()
        gDC.Dispose()
    End Sub

    Public Sub SetTextTemplate(template_name As String, template_update As String, template_owner As String,
                               Optional template_hotkey As String = "", Optional template_detial As String = "")
        _Name = template_name
        _NameUser = template_owner
        lblTemplateName.Text = template_name
        lblUpdate.Text = "Update : " + template_update
        lblOwner.Text = "Owner : " + template_owner
        ' With an empty hotkey no layout runs, so lblHotkey and lblDetail keep whatever Left
        ' values they had before.
        If template_hotkey <> "" Then
            lblHotkey.Text = "[Hotkey] : " + template_hotkey
            ' Runs before lblDetail.Text is set; this order works because only the name and hotkey
            ' text are measured.
            SetPotionControl()
        Else
            lblHotkey.Text = ""
        End If

        If template_detial <> "" Then
            ' This text is also what every hover tooltip in the row shows.
            lblDetail.Text = "Detail : " + template_detial
        Else
            lblDetail.Text = ""
        End If
    End Sub
    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint
        Dim g = e.Graphics
        ' One-pixel separator along the bottom row, inset 5 pixels from each side.
        g.DrawLine(Pens.DarkGray, 5, Panel1.Height - 1, Panel1.Width - 5, Panel1.Height - 1)
    End Sub

    Private Sub Panel1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseHover
        ' Each hover handler anchors the same detail text to the control under the pointer, so the
        ' tooltip appears near the hovered part.
        ToolTip1.Show(lblDetail.Text, Panel1)
        ToolTip1.Active = True
    End Sub

    Private Sub Panel1_MouseLeave(sender As Object, e As EventArgs) Handles Panel1.MouseLeave

    End Sub

    Private Sub CheckBoxDelete_CheckedChanged(sender As Object, e As EventArgs)
        RaiseEvent CheckedCheckBox()
    End Sub

    ''' <summary>
    ''' The panel and all labels share this handler, so a click on any label counts as a click on
    ''' the row.
    ''' </summary>
    Private Sub ucTemplateUpload_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, Panel1.MouseDown, lblOwner.MouseDown,
        lblHotkey.MouseDown, lblTemplateName.MouseDown, lblDetail.MouseDown, lblUpdate.MouseDown
        RaiseEvent ClickMe(Me)

    End Sub

    Private Sub ucTemplateUpload_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseHover
        ToolTip1.Show(lblDetail.Text, Me)
        ToolTip1.Active = True
    End Sub

    Private Sub ucTemplateUpload_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave

    End Sub

    Private Sub lblTemplateName_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTemplateName.MouseHover
        ToolTip1.Show(lblDetail.Text, lblTemplateName)
        ToolTip1.Active = True
    End Sub

    Private Sub lblTemplateName_MouseLeave(sender As Object, e As EventArgs) Handles lblTemplateName.MouseLeave

    End Sub

    Private Sub lblHotkey_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHotkey.MouseHover
        ToolTip1.Show(lblDetail.Text, lblHotkey)
        ToolTip1.Active = True
    End Sub

    Private Sub lblHotkey_MouseLeave(sender As Object, e As EventArgs) Handles lblHotkey.MouseLeave

    End Sub

    Private Sub lblDetail_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDetail.MouseHover
        ToolTip1.Show(lblDetail.Text, lblDetail)
        ToolTip1.Active = True
    End Sub

    Private Sub lblDetail_MouseLeave(sender As Object, e As EventArgs) Handles lblDetail.MouseLeave

    End Sub

    Private Sub lblOwner_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOwner.MouseHover
        ToolTip1.Show(lblDetail.Text, lblOwner)
        ToolTip1.Active = True
    End Sub

    Private Sub lblOwner_MouseLeave(sender As Object, e As EventArgs) Handles lblOwner.MouseLeave

    End Sub

    Private Sub lblUpdate_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUpdate.MouseHover
        ToolTip1.Show(lblDetail.Text, lblUpdate)
        ToolTip1.Active = True
    End Sub

    Private Sub lblUpdate_MouseLeave(sender As Object, e As EventArgs) Handles lblUpdate.MouseLeave

    End Sub

    Private Sub ucTemplateUpload_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, Panel1.MouseMove, lblOwner.MouseMove,
       lblHotkey.MouseMove, lblTemplateName.MouseMove, lblDetail.MouseMove, lblUpdate.MouseMove
        ' MouseButtons is a flag set, so this is True only when the left button alone is held;
        ' pressing left with another button reports False.
        RaiseEvent ClickMouseMove(e.Button = MouseButtons.Left)

    End Sub

    Private Sub ucTemplateUpload_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp, Panel1.MouseUp, lblOwner.MouseUp,
     lblHotkey.MouseUp, lblTemplateName.MouseUp, lblDetail.MouseUp, lblUpdate.MouseUp
        ' Passes the row itself, so a host can tell which row the button was released over.
        RaiseEvent ClickMouseUp(Me)
    End Sub


End Class
