' Handles the editing, tab and settings events of the TFEX portfolio user control. Pressing Enter
' in the price, contract, offset-price, cash-balance or offset-date editor checks the typed text
' and writes the rounded value into a grid cell and into the active page's Main or OffSet item. It
' then recalculates and repaints, and raises ItemChanged (page index, list index, field name,
' value) or UpdateCashBalance. Entering a tab sets the active page's TypePages, and resize and
' handle-creation events re-lay out and repaint the four picture boxes. Every handler except the
' three DataIn buttons catches exceptions and reports the type and method signature to
' DetectErrorMsg.
Option Strict Off
Option Explicit On
Imports System
Imports System.Math
Imports System.Reflection
Imports TorneRel.Libraries.Serialization

Imports System.Windows.Forms
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Windows.Forms.clsGridList

Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Commits the main-grid price for the active Main row when Enter (character 13) is pressed,
    ''' then moves the user on to the contract editor for the same row.
    ''' </summary>
    Private Sub TextBox_Price_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_Price.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then

                ' The editor is hidden first and is shown again only when the text is non-empty
                ' but invalid, so an empty entry just closes it and changes nothing.
                TextBox_Price.Visible = False

                Dim PriceStr As String = ""
                PriceStr = TextBox_Price.Text

                ' The price is formatted with the row's FormatStringLast and parsed back before
                ' the > 0 test, so a value that rounds to zero under that format is rejected even
                ' though it was positive as typed.
                If IsNumeric(PriceStr) AndAlso CType(CType(PriceStr, Double).ToString(oPages.ActivePage.ActiveMain.FormatStringLast()), Double) > 0 Then

                    oGridMain.TextMatrix(oPages.ActivePage.ActiveMain.Row, 4) = CType(PriceStr, Double).ToString(oPages.ActivePage.ActiveMain.FormatStringLast()) 'ตัดทศนิยม

                    ' Price keeps the unformatted text as typed, while the grid cells and the
                    ' OffSet copy below get the formatted value.
                    oPages.ActivePage.ActiveMain.Price = PriceStr
                    ' Recalculation runs only when ChkValueCal accepts the row's values, while the
                    ' grid and OffSet copies are updated either way.
                    If ChkValueCal() Then
                        CalCulatePortTFEX()
                        RefreshText()
                    End If

                    ShowTextBox_Contract(oPages.ActivePage.ActiveMain.Row)

                    ' Main and OffSet lists share indexes, and a list index is the grid row minus
                    ' 2, so row 2 maps to item 0. The price is mirrored into column 3 of the
                    ' offset grid, and that cell's colour is reset to normal.
                    oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).Price = CType(PriceStr, Double).ToString(oPages.ActivePage.ActiveMain.FormatStringLast())
                    oGridOffSet.ForeColorMatrix(oPages.ActivePage.ActiveMain.Row, 3) = m_NormalColor
                    oGridOffSet.TextMatrix(oPages.ActivePage.ActiveMain.Row, 3) = CType(PriceStr, Double).ToString(oPages.ActivePage.ActiveMain.FormatStringLast())

                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "PriceList", oPages.ActivePage.ActiveMain.Price)

                    PictureBox1.Refresh()
                    PictureBox2.Refresh()

                ElseIf Not PriceStr = "" Then
                    TextBox_Price.Visible = True
                    TextBox_Price.Focus()
                Else
                    TextBox_Price.Visible = False
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the contract count on Enter; the count is rounded to a whole number with thousands
    ''' separators, so 2.6 becomes "3" and 0.4 becomes "0", which fails the &gt; 0 test.
    ''' </summary>
    Private Sub TextBox_Contract_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_Contract.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Dim ContractStr As String = ""
                ContractStr = TextBox_Contract.Text
                If IsNumeric(TextBox_Contract.Text) AndAlso CType(CType(TextBox_Contract.Text, Double).ToString("#,##0"), Double) > 0 Then
                    TextBox_Contract.Visible = False
                    ' A count above MAX_CONTRACT_LIMIT is not stored; the cell is put back to the
                    ' stored Contract, or blank when that is 0, and no recalculation or event
                    ' follows.
                    If CType(ContractStr, Double) > MAX_CONTRACT_LIMIT Then
                        ContractStr = oGridMain.TextMatrix(oPages.ActivePage.ActiveMain.Row, 5)
                        If oPages.ActivePage.ActiveMain.Contract <> 0 Then
                            RefreshTextMatrix(oPages.ActivePage.ActiveMain.Row, 5, CType(oPages.ActivePage.ActiveMain.Contract, Double).ToString("#,##0"))
                        Else
                            RefreshTextMatrix(oPages.ActivePage.ActiveMain.Row, 5, "")
                        End If
                    Else
                        oGridMain.TextMatrix(oPages.ActivePage.ActiveMain.Row, 5) = CType(TextBox_Contract.Text, Double).ToString("#,##0") 'ตัดทศนิยม
                        ' Contract is read back from the formatted grid cell, so the model and the
                        ' grid hold the same rounded value.
                        oPages.ActivePage.ActiveMain.Contract = oGridMain.TextMatrix(oPages.ActivePage.ActiveMain.Row, 5)

                        oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).Contract = oPages.ActivePage.ActiveMain.Contract
                        oGridOffSet.TextMatrix(oPages.ActivePage.ActiveMain.Row, 4) = oPages.ActivePage.ActiveMain.Contract
                        PictureBox3.Refresh()

                        CalCulatePortTFEX()
                        RefreshText()

                        PictureBox1.Refresh()
                        PictureBox2.Refresh()
                        PictureBox3.Refresh()
                        PictureBox4.Refresh()

                        RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "ContractList", oPages.ActivePage.ActiveMain.Contract())
                    End If

                ElseIf Not ContractStr = "" Then
                    ' For non-empty invalid text the editor stays visible, and its whole text is
                    ' selected so the next keystroke replaces it.
                    ContractStr = TextBox_Contract.Text
                    TextBox_Contract.Text = ContractStr
                    TextBox_Contract.SelectionLength = Len(TextBox_Contract.Text)

                Else
                    ' Empty text just closes the editor and leaves the stored contract unchanged.
                    TextBox_Contract.Visible = False
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the offset (closing) price for the active OffSet row on Enter, using the same
    ''' format-then-parse check as the main price, and then opens the date picker for that row.
    ''' </summary>
    Private Sub TextBox_OffSetPrice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_OffSetPrice.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TextBox_OffSetPrice.Visible = False

                Dim PriceOffSet As String = ""
                PriceOffSet = TextBox_OffSetPrice.Text

                If IsNumeric(PriceOffSet) AndAlso CType(CType(PriceOffSet, Double).ToString(oPages.ActivePage.ActiveOffSet.FormatStringLast()), Double) > 0 Then

                    oGridOffSet.TextMatrix(oPages.ActivePage.ActiveOffSet.Row, 5) = CType(PriceOffSet, Double).ToString(oPages.ActivePage.ActiveOffSet.FormatStringLast())

                    ShowDateTimePicker_OffSet(oPages.ActivePage.ActiveOffSet.Row)

                    ' The cell colour comes from comparing the row's LastMain value with the
                    ' offset price, through GetCompareColor.
                    oGridOffSet.ForeColorMatrix(oPages.ActivePage.ActiveOffSet.Row, 5) = GetCompareColor(oPages.ActivePage.ActiveOffSet.LastMain, PriceOffSet)
                    oPages.ActivePage.ActiveOffSet.OffSetPrice = PriceOffSet

                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveOffSet.Row - 2, "PriceOffSetList", oPages.ActivePage.ActiveOffSet.OffSetPrice)

                ElseIf Not PriceOffSet = "" Then
                    TextBox_OffSetPrice.Visible = True
                    TextBox_OffSetPrice.Focus()
                Else

                    ' An empty offset price cancels the offset: its price, date, Net, PL,
                    ' commission and StartNo/EndNo are cleared, grid columns 5 to 8 are blanked,
                    ' and the matching Main loses its StatusOffSet flag.
                    TextBox_OffSetPrice.Visible = False
                    oPages.ActivePage.ActiveOffSet.OffSetPrice = ""

                    oPages.ActivePage.ActiveOffSet.DateTime = ""
                    oPages.ActivePage.ActiveOffSet.Net = ""
                    oPages.ActivePage.ActiveOffSet.PL = ""

                    oPages.ActivePage.ActiveOffSet.TotalCommission = 0
                    oPages.ActivePage.ActiveOffSet.StartNo = 0
                    oPages.ActivePage.ActiveOffSet.EndNo = 0

                    oGridOffSet.TextMatrix(oPages.ActivePage.ActiveOffSet.Row, 5) = ""
                    oGridOffSet.TextMatrix(oPages.ActivePage.ActiveOffSet.Row, 6) = ""
                    oGridOffSet.TextMatrix(oPages.ActivePage.ActiveOffSet.Row, 7) = ""
                    oGridOffSet.TextMatrix(oPages.ActivePage.ActiveOffSet.Row, 8) = ""

                    oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ActiveOffSet.Row - 2).StatusOffSet = False

                    ' The portfolio is recalculated after StatusOffSet is cleared, so the totals
                    ' count the row as open again.
                    CalCulatePortTFEX()
                    RefreshText()

                    HighlightRowOffSet(oPages.ActivePage.ListOfMains.Mains(oPages.ActivePage.ActiveOffSet.Row - 2).Row, m_BgColor)
                    PictureBox3.Refresh()

                    ' Two events are raised so that listeners see both the date and the price as
                    ' cleared.
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveOffSet.Row - 2, "DateOffSetList", oPages.ActivePage.ActiveOffSet.DateTime)
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveOffSet.Row - 2, "PriceOffSetList", oPages.ActivePage.ActiveOffSet.OffSetPrice)

                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' All three DataIn buttons send the same hard-coded semicolon-separated record through DataIn.
    ''' </summary>
    Private Sub btDataIn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("3S,S50M09;10:39:52;572.50;572.60;572.40;572.50;50;28625000;7603;28625000;-35.2")
    End Sub
    Private Sub btDataIn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("3S,S50M09;10:39:52;572.50;572.60;572.40;572.50;50;28625000;7603;28625000;-35.2")
    End Sub
    Private Sub btDataIn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("3S,S50M09;10:39:52;572.50;572.60;572.40;572.50;50;28625000;7603;28625000;-35.2")
    End Sub

    ''' <summary>
    ''' Each resize handler is guarded by Loaded, so no layout is computed while the control is
    ''' still being built.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            If Loaded Then
                ResizePicturebox1()
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub PictureBox2_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Resize
        Try
            If Loaded Then
                ResizePicturebox2()
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub PictureBox3_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Resize
        Try
            If Loaded Then
                ResizePicturebox3()
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub PictureBox4_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Resize
        Try
            If Loaded Then
                ResizePicturebox4()
                PictureBox4.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Entering a tab records which view the active page is showing.
    ''' </summary>
    Private Sub tabOffSet_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabOffSet.Enter
        Try
            If Loaded Then
                oPages.ActivePage.TypePages = clsPages.TypePage.OffSet
                SetVisible()
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub tabAvgCost_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabAvgCost.Enter
        Try
            If Loaded Then
                oPages.ActivePage.TypePages = clsPages.TypePage.AvgCost
                ' The offset price editor and date picker are hidden when leaving for the AvgCost
                ' or Main tab, so they do not stay over the other view.
                TextBox_OffSetPrice.Visible = False
                dtpOffSet.Visible = False
                SetVisible()
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub tabMain_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabMain.Enter
        Try
            If Loaded Then
                oPages.ActivePage.TypePages = clsPages.TypePage.Main
                TextBox_OffSetPrice.Visible = False
                dtpOffSet.Visible = False
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the cash balance on Enter; any outcome hides the editor and repaints PictureBox1.
    ''' </summary>
    Private Sub TextBox_CashBalance_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_CashBalance.KeyDown
        Dim dblCashBalance As Double = 0
        Try

            If e.KeyCode = Keys.Enter Then

                If IsNumeric(TextBox_CashBalance.Text) Then
                    dblCashBalance = CType(TextBox_CashBalance.Text, Double)
                    ' Under Option Strict Off the formatted string is converted for the
                    ' comparison, so a value such as 0.004 (shown as "0.00") is rejected; values
                    ' of 1,000,000,000 or more are also rejected.
                    If dblCashBalance.ToString("#,##0.00") > 0 AndAlso dblCashBalance < 1000000000 Then
                        TextBox_CashBalance.Visible = False
                        ' The balance is kept twice: as the page's CashBalance and as the Double
                        ' m_CashBalance that ShowFormSetting passes to the settings form.
                        oPages.ActivePage.CashBalance = dblCashBalance.ToString("#,##0.00") 'ตัดทศนิยม
                        m_CashBalance = CType(dblCashBalance.ToString("#,##0.00"), Double)
                        oGridHead.TextMatrix(2, 1) = oPages.ActivePage.CashBalance.ToString("#,##0.00") 'ตัดทศนิยม
                        RefreshFree()
                        RaiseEvent UpdateCashBalance(oPages.ActivePage.CashBalance.ToString("#,##0.00"))
                    Else
                        ' A rejected or non-numeric entry restores cell (2,1) of the head grid
                        ' from the stored CashBalance, so the typed text is dropped.
                        oGridHead.TextMatrix(2, 1) = oPages.ActivePage.CashBalance.ToString("#,##0.00") 'ตัดทศนิยม
                        TextBox_CashBalance.Visible = False
                    End If

                Else
                    oGridHead.TextMatrix(2, 1) = oPages.ActivePage.CashBalance.ToString("#,##0.00") 'ตัดทศนิยม
                    TextBox_CashBalance.Visible = False

                End If

                PictureBox1.Refresh()
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing the calendar drop-down runs the same commit path as pressing Enter in the picker.
    ''' </summary>
    Private Sub dtpOffSet_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpOffSet.CloseUp
        Try
            dtpOffSet_KeyDown(sender, New KeyEventArgs(Keys.Enter))
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the picked offset date for the active OffSet row, but only if it is not before the
    ''' Main row's date. DateDiff in days must be &gt;= 0, so a picked date one day earlier gives -1
    ''' and the picker stays open with nothing changed.
    ''' </summary>
    Private Sub dtpOffSet_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpOffSet.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' MainDate must parse as a date; a blank or malformed value throws here and is
                ' reported through DetectErrorMsg.
                Dim MainDate As String = oPages.ActivePage.ActiveMain.DateTime
                Dim OffSetDate As String = dtpOffSet.Value.ToString("yyyy-MM-dd")

                If DateDiff(DateInterval.Day, CType(MainDate, DateTime), CType(OffSetDate, DateTime)) >= 0 Then
                    ' The grid shows the date as dd/MM/yy, while the model keeps yyyy-MM-dd, the
                    ' form parsed back from ActiveMain.DateTime.
                    RefreshTextMatrixOffSet(oPages.ActivePage.ActiveOffSet.Row, 6, dtpOffSet.Value.ToString("dd/MM/yy"))
                    oPages.ActivePage.ActiveOffSet.DateTime = dtpOffSet.Value.ToString("yyyy-MM-dd")

                    ' Both branches mark the Main row as offset; Net is set to False only when Net
                    ' or PL already holds a value.
                    If (oPages.ActivePage.ActiveOffSet.Net = "") AndAlso (oPages.ActivePage.ActiveOffSet.PL = "") Then
                        oPages.ActivePage.ActiveMain.StatusOffSet = True
                    Else
                        oPages.ActivePage.ActiveOffSet.Net = False
                        oPages.ActivePage.ActiveMain.StatusOffSet = True
                    End If
                    dtpOffSet.Visible = False
                    CalCulatePortTFEX()
                    RefreshText()
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                    PictureBox3.Refresh()
                    PictureBox4.Refresh()
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveOffSet.Row - 2, "DateOffSetList", oPages.ActivePage.ActiveOffSet.DateTime)
                End If

            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Commits a date when the picker is hidden without Enter or CloseUp, so an opened offset row
    ''' always gets the picker's current date.
    ''' </summary>
    Private Sub DateTimePicker2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpOffSet.VisibleChanged
        Try
            If Loaded Then
                    Dim MainDate As String = oPages.ActivePage.ActiveMain.DateTime
                    Dim OffSetDate As String = dtpOffSet.Value.ToString("yyyy-MM-dd")

                    ' The main-date check also guards the visible branch, so Tag is recorded only
                    ' while the picker's date is not before the Main date.
                    If DateDiff(DateInterval.Day, CType(MainDate, DateTime), CType(OffSetDate, DateTime)) >= 0 Then
                        ' The empty column-6 test and the Tag match keep this from committing
                        ' twice, or writing to another row, once that row's date cell already
                        ' holds a value.
                        If Not dtpOffSet.Visible And oGridOffSet.TextMatrix(CType(dtpOffSet.Tag, Long), 6) = "" AndAlso CType(dtpOffSet.Tag, Long) = oPages.ActivePage.ActiveOffSet.Row Then
                            RefreshTextMatrixOffSet(dtpOffSet.Tag, 6, dtpOffSet.Value.ToString("dd/MM/yy"))
                            oPages.ActivePage.ActiveOffSet.DateTime = dtpOffSet.Value.ToString("yyyy-MM-dd")

                            If (oPages.ActivePage.ActiveOffSet.Net = "") AndAlso (oPages.ActivePage.ActiveOffSet.PL = "") Then
                                oPages.ActivePage.ActiveMain.StatusOffSet = True
                            Else
                                oPages.ActivePage.ActiveOffSet.Net = False
                                oPages.ActivePage.ActiveMain.StatusOffSet = True
                            End If

                            CalCulatePortTFEX()
                            RefreshText()
                            PictureBox1.Refresh()
                            PictureBox2.Refresh()
                            PictureBox3.Refresh()
                            PictureBox4.Refresh()
                            RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveOffSet.Row - 2, "DateOffSetList", oPages.ActivePage.ActiveOffSet.DateTime)

                        ElseIf dtpOffSet.Visible Then
                            ' On becoming visible, Tag records which offset row the picker was
                            ' opened for, for the hide test above.
                            dtpOffSet.Tag = oPages.ActivePage.ActiveOffSet.Row
                        End If

                    End If


            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' When a tab's handle is first created, its picture box is sized and painted; only tabMain
    ''' waits for Loaded.
    ''' </summary>
    Private Sub tabOffSet_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabOffSet.HandleCreated
        Try
            ResizePicturebox3()
            PictureBox3.Refresh()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub tabMain_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabMain.HandleCreated
        Try
            If Loaded Then
                ResizePicturebox1()
                ResizePicturebox2()
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try

    End Sub

    Private Sub tabAvgCost_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabAvgCost.HandleCreated
        Try
            ResizePicturebox4()
            PictureBox4.Refresh()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try

    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetting.Click
        Try
            ShowFormSetting()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the settings form only when at least one page exists and FlagLoadDefault is set,
    ''' copying the current settings, user, NETIM/NETMM values, cash balance, VAT and max contract
    ''' into it first.
    ''' </summary>
    Public Sub ShowFormSetting()
        Try
            If Me.oPages.ListOfPages.Count = 0 Then Exit Sub
            If FlagLoadDefault Then
                ofrmSetting.NewSetting = oSetting
                ofrmSetting.SUser = m_User
                ofrmSetting.InitialValue = m_NETIM
                ofrmSetting.MarginValue = m_NETMM
                ofrmSetting.Cashbalance = m_CashBalance
                ofrmSetting.Vat = m_Vate
                ofrmSetting.MaxContract = m_MaxContract
                ofrmSetting.Show()
                ' TopMost is set after Show, so the settings window stays above other windows.
                ofrmSetting.TopMost = True
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the same values when the settings form's handle is created, under the same page-count
    ''' and FlagLoadDefault conditions, so the form holds them however its handle comes to be
    ''' created.
    ''' </summary>
    Private Sub ofrmSetting_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ofrmSetting.HandleCreated
        Try
            If Me.oPages.ListOfPages.Count = 0 Then Exit Sub
            If FlagLoadDefault Then
                ofrmSetting.NewSetting = oSetting
                ofrmSetting.SUser = m_User
                ofrmSetting.InitialValue = m_NETIM
                ofrmSetting.MarginValue = m_NETMM
                ofrmSetting.Cashbalance = m_CashBalance
                ofrmSetting.Vat = m_Vate
                ofrmSetting.MaxContract = m_MaxContract
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub


End Class
