' Members of the main window that the module windows and dialogs call and that no part of
' mdiPortal declared.

Partial Public Class mdiPortal

    Private ToolTipColumn As ToolTip

#Region "Thread-safe control updates (the delegates are in mdiPortal.MenuHandlersAndNestedTypes.vb)"

    Public Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New SetControlEnabledHandler(AddressOf SetControlEnabled), oitem, bRet)
        ElseIf oitem IsNot Nothing Then
            oitem.Enabled = bRet
        End If
    End Sub

    Public Sub SetControlVisible(ByVal oitem As Object, ByVal bRet As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New SetControlVisibleHandler(AddressOf SetControlVisible), oitem, bRet)
        ElseIf oitem IsNot Nothing Then
            oitem.Visible = bRet
        End If
    End Sub

    Public Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        If Me.InvokeRequired Then
            Me.Invoke(New SetControlTextHandler(AddressOf SetControlText), oitem, strRet)
        ElseIf oitem IsNot Nothing Then
            oitem.Text = strRet
        End If
    End Sub

    Public Sub SetControlBackColor(ByVal oitem As Object, ByVal oColor As Color)
        If Me.InvokeRequired Then
            Me.Invoke(New SetControlBackColorHandler(AddressOf SetControlBackColor), oitem, oColor)
        ElseIf oitem IsNot Nothing Then
            oitem.BackColor = oColor
        End If
    End Sub

#End Region

    ''' <summary>Opens a graph window of the symbol in the active template (as the chart's own Open-With does).</summary>
    Public Sub OpenGraph(ByVal Symbol As String)
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.Graph, 20, 20, 50, 50, False, Symbol, False)
    End Sub

    ''' <summary>Shows the column under the mouse as a tool tip on the control under it (the grid's picture box, or the label or panel that %Vol passes), when tool tips are on (Settings, General).</summary>
    Public Sub MouseOverColumn(ByVal oPictureBox As Control, ByVal strColumn As String)
        If oPictureBox Is Nothing Then Exit Sub
        If ToolTipColumn Is Nothing Then ToolTipColumn = New ToolTip
        If strColumn <> "" AndAlso ConvertFlagOption(MainGeneral.Tooltip) Then
            ToolTipColumn.SetToolTip(oPictureBox, strColumn)
        Else
            ToolTipColumn.SetToolTip(oPictureBox, Nothing)
        End If
    End Sub

    ''' <summary>The mouse left the grid: the column tool tip goes.</summary>
    Public Sub MouseLeaveColumn(ByVal bTooltipActive As Boolean)
        If ToolTipColumn IsNot Nothing Then ToolTipColumn.RemoveAll()
    End Sub

End Class
