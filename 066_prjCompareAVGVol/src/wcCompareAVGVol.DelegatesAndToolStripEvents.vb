' Drives the toolbar filter boxes and exclusion check boxes of this user control, turning input
' into events for the host and into reloads through GetWebService. The numeric boxes accept only
' digits, one '.', one '-', Backspace and Enter, and Enter runs CheckIsValueChange from KeyDown
' and then tsbtnGo_Click from KeyPress. A check box change updates its Exclude property and font,
' and only once bLoaded is True does it raise Activated and ExcludeFilter and reload. Styling is
' marshalled to the UI thread and reuses two cached fonts.
Imports System.Reflection

Partial Public Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Signatures of the events this control raises, such as Activated, ExcludeFilter and
    ''' SendErrorMsg; changing a parameter list changes what every host handler receives.
    ''' </summary>
    Public Delegate Sub ActivatedEventHandler()
    Public Delegate Sub DisableLoadingEventHandler()
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Delegate Sub DragEventHandler(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Delegate Sub EnableLoadingEventHandler()
    Public Delegate Sub ExcludeFilterEventHandler(ByVal bExcludeDW As Boolean, ByVal bExcludeDR As Boolean, ByVal bExcludeW As Boolean, ByVal bExcludeETF As Boolean)
    Public Delegate Sub ItemChangeEventHandler(ByVal strAvgVal5 As String, ByVal strPCMPR As String, ByVal strPBuyVol As String, ByVal strPSellVol As String, ByVal strPChg As String, ByVal strPChgSymbol As String)
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)
    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)


    ''' <summary>
    ''' Selects from the start for the trimmed text's length and focuses the box, so typing replaces
    ''' the value; blank or whitespace-only text is left alone.
    ''' </summary>
    Private Sub SetTextBoxFocus(ByRef oTextBox As ToolStripTextBox)
        Try
            If TypeOf (oTextBox) Is ToolStripTextBox Then
                If oTextBox.Text.Trim <> "" Then
                    oTextBox.SelectionStart = 0
                    oTextBox.SelectionLength = oTextBox.Text.Trim.Length
                    oTextBox.Focus()
                End If
            End If
        Catch ex As Exception
            ' The location passed to DetectErrorMsg is the declaring type and method signature
            ' joined by a comma, the same form every handler here uses.
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' KeyDown fires before KeyPress, so for one Enter press CheckIsValueChange runs here before
    ''' tstxtAvgVal5_KeyPress calls tsbtnGo_Click.
    ''' </summary>
    Private Sub tstxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tstxtPCMPR.KeyDown, tstxtAvgVal5.KeyDown, tstxtPSellVol.KeyDown, tstxtPBuyVol.KeyDown, tstxtPChg.KeyDown
        If e.KeyCode = Keys.Enter Then

            CheckIsValueChange()
        End If

    End Sub
    ''' <summary>
    ''' Lets callers raise SendErrorMsg with a method name and message, passed through unchanged.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' A click on any toolbar, label or separator listed here raises Activated, telling the host
    ''' the control was used without any data change.
    ''' </summary>
    Private Sub ToolStripSeparator1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSeparator1.Click, tslblAvgVal5.Click, tsGeneral.Click, tsSeparatorAftertslblFilter.Click, ToolStripSeparator2.Click, tsSeparatorAftertstxtAvgVal5.Click, tslblFilter.Click, tslblPSellVol.Click, tsSeparatorAftertstxtPSellVol.Click, tslblPChg.Click, tsSeparatorAftertstxtPChg.Click, tslblPCMPR.Click, tsSeparatorAftertstxtPCMPR.Click, tslblPBuyVol.Click, tsSeparatorAftertstxtPBuyVol.Click, tslblDescription.Click, tsTopMenu.Click
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' One-shot: the timer stops after its first tick, so each Start yields a single PictureBox1
    ''' repaint.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            PictureBox1.Refresh()
            Timer1.Stop()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    Private Sub SetAllCheckBoxStyle()
        Try
            SetCheckBoxStyle(chkExcludeDR, ExcludeDR)
            SetCheckBoxStyle(chkExcludeDW, ExcludeDW)
            SetCheckBoxStyle(chkExcludeW, ExcludeW)
            SetCheckBoxStyle(chkExcludeETF, ExcludeETF)
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    Private Delegate Sub SetCheckBokStyleHandler(ByVal chk As CheckBox, ByVal bRet As Boolean)
    ''' <summary>
    ''' Built once from chkExcludeDW's font and shared by all four exclusion check boxes.
    ''' </summary>
    Private m_FontBold As Font = Nothing
    Private m_FontRegular As Font = Nothing
    Private Sub SetCheckBoxStyle(ByVal chk As CheckBox, ByVal bRet As Boolean)
        Try
            ' From a non-UI thread the method re-enters itself through Invoke, so font and color
            ' are set on the thread that owns the control.
            If Me.InvokeRequired Then
                Dim oHandler As New SetCheckBokStyleHandler(AddressOf SetCheckBoxStyle)
                Me.Invoke(oHandler, New Object() {chk, bRet})
            Else
                Dim oStyle As Font = Nothing
                If m_FontBold Is Nothing Then
                    m_FontBold = New Font(chkExcludeDW.Font.Name, chkExcludeDW.Font.Size, FontStyle.Bold)
                    m_FontRegular = New Font(chkExcludeDW.Font.Name, chkExcludeDW.Font.Size, FontStyle.Regular)
                End If
                Dim FontBold As Font = m_FontBold
                Dim FontRegular As Font = m_FontRegular
                Dim nColor As Color = System.Drawing.Color.Black
                If bRet = True Then
                    oStyle = FontBold
                Else
                    nColor = System.Drawing.Color.Black
                    oStyle = FontRegular
                End If
                chk.Font = oStyle
                chk.ForeColor = nColor
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    Private Sub chkExcludeFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExcludeDR.CheckedChanged, chkExcludeW.CheckedChanged, chkExcludeDW.CheckedChanged, chkExcludeETF.CheckedChanged
        Try
            Dim sTag As String = ""
            Dim chkTemp As CheckBox = Nothing
            ' A sender that is not a CheckBox leaves chkTemp Nothing, which skips the property and
            ' style update while the bLoaded step below still runs.
            Try
                chkTemp = CType(sender, CheckBox)
            Catch ex As Exception

            End Try

            If Not (chkTemp Is Nothing) Then
                sTag = chkTemp.Tag
                ' A missing Tag becomes an empty string so Trim cannot fail; an unrecognised tag
                ' sets no property but the box is still restyled.
                If sTag Is Nothing Then
                    sTag = ""
                End If
                sTag = sTag.Trim.ToUpper

                Select Case sTag
                    Case "DW"
                        ExcludeDW = chkTemp.Checked
                    Case "DR"
                        ExcludeDR = chkTemp.Checked
                    Case "W"
                        ExcludeW = chkTemp.Checked
                    Case "ETF"
                        ExcludeETF = chkTemp.Checked
                End Select
                SetCheckBoxStyle(sender, chkTemp.Checked)
            End If

            ' bLoaded keeps changes made while the control is being set up from raising events or
            ' reloading; the order is Activated, then ExcludeFilter with all four flags, then
            ' GetWebService.
            If bLoaded = True Then
                RaiseEvent Activated()
                RaiseEvent ExcludeFilter(ExcludeDW, ExcludeDR, ExcludeW, ExcludeETF)

                GetWebService()
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    Private Sub tscmbPChg_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscmbPChg.SelectedIndexChanged
        Try
            ' Reloads only when the chosen text differs from the current PChgSymbol and PChg is
            ' not empty; picking the same symbol, or any symbol while PChg is empty, does nothing.
            If PChgSymbol <> tscmbPChg.Text AndAlso PChg <> "" Then
                RaiseEvent Activated()
                GetWebService()
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try

    End Sub



    ''' <summary>
    ''' Filters characters typed into the numeric boxes; setting e.Handled to True drops the
    ''' character.
    ''' </summary>
    Private Sub tstxtAvgVal5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tstxtAvgVal5.KeyPress, tstxtPChg.KeyPress, tstxtPCMPR.KeyPress, tstxtPBuyVol.KeyPress, tstxtPSellVol.KeyPress

        Dim strNumeric() As Char
        Try


            strNumeric = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, _
                                    "7"c, "8"c, "9"c, "."c, "-"c _
                                    , Convert.ToChar(Keys.Back) _
                                    , Convert.ToChar(Keys.Enter)}

            If Array.IndexOf(strNumeric, e.KeyChar) <> -1 Then
                ' A second '.' or '-' is rejected: with text "1.5", InStr finds '.' at position 2,
                ' so this empty branch falls through to e.Handled = True.
                If e.KeyChar = "." AndAlso InStr(CType(sender, ToolStripTextBox).Text, ".", CompareMethod.Text) > 0 Then
                Else
                    If e.KeyChar = "-" AndAlso InStr(CType(sender, ToolStripTextBox).Text, "-", CompareMethod.Text) > 0 Then
                    Else
                        ' Enter presses the Go button and is then let through like any accepted
                        ' key.
                        If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                            tsbtnGo_Click(tsbtnGo, Nothing)
                        End If
                        ' Returning skips e.Handled, so accepted characters reach the text box.
                        Return
                    End If

                End If
            End If
            e.Handled = True

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

End Class
