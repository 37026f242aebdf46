''' <summary>
''' A modal dialog that asks for up to three numeric values (row, column and page), each held within
''' inclusive bounds that the caller puts in the public fields before showing it. A box appears only
''' when the caller pre-fills its text. Empty boxes are hidden on load and skipped by validation.
''' The OK button, or Enter in any visible box, runs the same validation path. That path sets
''' DialogResult to OK only when every non-empty box passes. When isSectorIndex is set, a sector
''' checkbox appears, and while it is checked the row box is disabled.
''' </summary>
Public Class frmInputBox

    ''' <summary>
    ''' Bounds are compared with the rounded entry, and both ends are inclusive. Unset bounds stay
    ''' 0, so only entries that round to 0 would pass.
    ''' </summary>
    Public _MaxRows As Integer
    Public _MinRows As Integer
    Public _MaxCols As Integer
    Public _MinCols As Integer
    Public _MaxPages As Integer
    Public _MinPages As Integer
    ''' <summary>
    ''' Read on load and on each checkbox change, so it must be set before the form is shown.
    ''' </summary>
    Public isSectorIndex As Boolean

    ''' <summary>
    ''' If the alert popup is still visible, it is brought back on top as this dialog closes. Any
    ''' error is logged with the class and method name rather than raised.
    ''' </summary>
    Private Sub frmInputBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If frmAlertPopupWindow IsNot Nothing AndAlso frmAlertPopupWindow.Visible Then
                frmAlertPopupWindow.TopMost = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub frmInputBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Empty text marks a field the caller does not want. Filled text is fully selected so that
        ' typing replaces the default.
        If BoxRow.Text = "" Then
            LabelRow.Visible = False
            BoxRow.Visible = False
        Else
            BoxRow.SelectionStart = 0
            BoxRow.SelectionLength = Len(BoxRow.Text)
            BoxRow.Focus()
        End If


        If BoxColumn.Text = "" Then
            LabelColumn.Visible = False
            BoxColumn.Visible = False
        Else
            BoxColumn.SelectionStart = 0
            BoxColumn.SelectionLength = Len(BoxColumn.Text)
            BoxColumn.Focus()

            ' With the row hidden, the column label and box move left into the row's place, with
            ' the box offset 20 pixels from the row box's position.
            If BoxRow.Text = "" Then
                LabelColumn.Left = LabelRow.Left
                BoxColumn.Left = BoxRow.Left + 20
            End If
        End If


        If BoxPage.Text = "" Then
            LabelPage.Visible = False
            BoxPage.Visible = False
        Else
            BoxPage.SelectionStart = 0
            BoxPage.SelectionLength = Len(BoxPage.Text)
            BoxPage.Focus()
        End If

        ' Disabling the row box does not exclude it from PressOK; its text is still validated if
        ' non-empty.
        CheckBoxSector.Visible = isSectorIndex
        If isSectorIndex Then
            BoxRow.Enabled = Not CheckBoxSector.Checked
        End If

    End Sub

    ''' <summary>
    ''' Checks run row, then column, then page, and the first failure stops the others. Setting
    ''' DialogResult to OK is what closes a dialog opened with ShowDialog, so a failure leaves it
    ''' open for correction.
    ''' </summary>
    Private Sub PressOK()
        If BoxRow.Text <> "" Then
            'Check value in the Box Rows
            If CheckValueRows() = False Then Exit Sub
        End If

        If BoxColumn.Text <> "" Then
            'Check value in the Box Columns
            If CheckValueCols() = False Then Exit Sub
        End If

        If BoxPage.Text <> "" Then
            'Check value in the Box Pages
            If CheckValuePages() = False Then Exit Sub
        End If

        DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        PressOK()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Close is called explicitly here, while PressOK relies on DialogResult alone.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Function CheckValueRows() As Boolean

        If BoxRow.Text = "" Then
            MsgBox("Please specify the value in Box Rows.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        ' IsNumeric also accepts a fractional entry such as ".5", which is then rounded, here to
        ' 0, before the limit checks.
        If Not IsNumeric(BoxRow.Text) Then
            MsgBox("Please specify numeric values.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        ' Math.Round rounds halves to even, so "2.5" becomes 2 and "3.5" becomes 4. With _MaxRows
        ' = 10, "10.4" passes and "10.6" fails as 11.
        If Math.Round(CDbl(BoxRow.Text)) > _MaxRows Then
            MsgBox("Value greater than the specified maximum number of Rows.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        If Math.Round(CDbl(BoxRow.Text)) < _MinRows Then
            MsgBox("Values less than the specified minimum number of Rows.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Uses the same rules as the row check, against _MinCols and _MaxCols.
    ''' </summary>
    Private Function CheckValueCols() As Boolean
        If BoxColumn.Text = "" Then
            MsgBox("Please specify the value in Box Columns.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        If Not IsNumeric(BoxColumn.Text) Then
            MsgBox("Please specify numeric values", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        If Math.Round(CDbl(BoxColumn.Text)) > _MaxCols Then
            MsgBox("Value greater than the specified maximum number of Columns.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        If Math.Round(CDbl(BoxColumn.Text)) < _MinCols Then
            MsgBox("Values less than the specified minimum number of Columns.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Uses the same rules as the row check, against _MinPages and _MaxPages. For example, with
    ''' _MinPages = 1, "0.5" rounds to 0 and is rejected.
    ''' </summary>
    Private Function CheckValuePages() As Boolean
        If BoxPage.Text = "" Then
            MsgBox("Please specify the value in Box Pages.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        If Not IsNumeric(BoxPage.Text) Then
            MsgBox("Please specify numeric values", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        If Math.Round(CDbl(BoxPage.Text)) > _MaxPages Then
            MsgBox("Value greater than the specified maximum number of Pages.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        If Math.Round(CDbl(BoxPage.Text)) < _MinPages Then
            MsgBox("Values less than the specified minimum number of Pages.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning !")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Selecting all on click means a click followed by typing replaces the value instead of
    ''' inserting into it.
    ''' </summary>
    Private Sub TextBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoxRow.Click
        BoxRow.SelectionStart = 0
        BoxRow.SelectionLength = Len(BoxRow.Text)
        BoxRow.Focus()
    End Sub

    Private Sub TextBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoxColumn.Click
        BoxColumn.SelectionStart = 0
        BoxColumn.SelectionLength = Len(BoxColumn.Text)
        BoxColumn.Focus()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BoxRow.KeyPress

        ' Keys.Return equals 13, the character code of Enter, so pressing Enter here submits like
        ' the OK button.
        If Asc(e.KeyChar) = Keys.Return Then PressOK()

    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BoxColumn.KeyPress
        If Asc(e.KeyChar) = Keys.Return Then PressOK()
    End Sub

    Private Sub BoxPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoxPage.Click
        BoxPage.SelectionStart = 0
        BoxPage.SelectionLength = Len(BoxPage.Text)
        BoxPage.Focus()
    End Sub

    Private Sub BoxPage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BoxPage.KeyPress
        If Asc(e.KeyChar) = Keys.Return Then PressOK()
    End Sub


    ''' <summary>
    ''' A theming failure is swallowed so the dialog can still open with its designer colors. Colors
    ''' are applied only when MainColor exists.
    ''' </summary>
    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.userResizable = False
        Try
            If MainColor IsNot Nothing Then
                Me.FormColor = MainColor.ActiveFormColor
                Me.BorderColor = MainColor.BorderFormColor
                Me.ForeColor = MainColor.TitleFontColor
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the row box's enabled state in step with the checkbox after load, and only in sector
    ''' mode.
    ''' </summary>
    Private Sub CheckBoxSector_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSector.CheckedChanged
        Try
            If isSectorIndex Then
                BoxRow.Enabled = Not CheckBoxSector.Checked
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
