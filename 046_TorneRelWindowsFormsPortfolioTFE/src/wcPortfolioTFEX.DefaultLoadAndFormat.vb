' Loads platform rates and commission tiers from a web service into the shared setting objects,
' then colours and fills the main and offset grids of the active page. GetWebServicesDefault
' parses a delimited reply, feeds both oSetting and ofrmSetting, writes the settings file only
' when it is missing, and raises its update events from Finally so listeners get the current
' values even after a failure. PainLoadPortTFEX writes aligned, formatted text for each row that
' has a symbol. SetFormatString assigns fore colours to those rows and to the header cells, and it
' writes "0" into empty numeric fields of the model objects so that CDbl can read them.
Imports System.IO
Imports TorneRel.Libraries.Constant
Imports System.Xml
Imports TorneRel.Libraries.Serialization
Imports System.Configuration
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports clsGridList.clsGridList

Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

#Region "Varible"

#End Region


#Region "Defalt Function"

    Public Sub GetWebServicesDefault()
        Dim strReturn As String = ""
        Dim buffArray() As String = Nothing
        Dim buffPlatform() As String = Nothing
        Dim buffSetting() As String = Nothing
        Dim buffGroup_Comm() As String = Nothing
        Try
            ' Both flags are cleared before the request. FlagLoadDefault is set back to True in
            ' Finally on every path. FlagGetWs becomes True only if no exception occurs, which
            ' includes the case where the reply is an error.
            FlagGetWs = False
            FlagLoadDefault = False
            ' A reply is treated as an error only if it contains "ERROR" or "Error", because the
            ' comparison is binary and case-sensitive. In that case nothing is parsed, and the
            ' m_Vate, m_NETIM and m_NETMM values already held are the ones raised in Finally.
            strReturn = WebServicesDefault.ReturnValue(KeyAuth, "049", "")
            If ((InStr(strReturn, "ERROR", CompareMethod.Binary) > 0) OrElse (InStr(strReturn, "Error", CompareMethod.Binary) > 0)) Then

            Else

                ' The expected layout is platform values separated by ";", then "|", then tiers
                ' separated by "#", with each tier written as "min;max;commission". For example,
                ' "7;0.5;0.3|1;10;50#11;100;40" gives m_Vate 7, m_NETIM 0.5, m_NETMM 0.3 and two
                ' tiers, 1–10 at "50" and 11–100 at "40". If a segment is missing, the indexing
                ' throws, the Catch handles it, and Finally still runs.
                buffArray = strReturn.Split("|")
                buffPlatform = buffArray(0).Split(";")

                ' CDbl parses using the current culture. A non-numeric field throws here, so no
                ' tier is loaded.
                m_Vate = CDbl(buffPlatform(0))
                m_NETIM = CDbl(buffPlatform(1))
                m_NETMM = CDbl(buffPlatform(2))

                buffSetting = buffArray(1).Split("#")
                Dim i As Integer
                ' Tiers are appended in reply order. Commission is kept as the raw string, while
                ' the contract bounds must parse as integers.
                For i = 0 To buffSetting.Length - 1
                    buffGroup_Comm = buffSetting(i).Split(";")
                    ' A fresh oComm is created for each tier, and that same oComm is then added to
                    ' both oSetting and the settings form's OldSetting list.
                    oComm = New clsCommission
                    oComm.MinContract = CInt(buffGroup_Comm(0))
                    oComm.MaxContract = CInt(buffGroup_Comm(1))
                    oComm.Commission = buffGroup_Comm(2)
                    oComm.ShowContract = mdlFunction.BulidContract(oComm.MinContract, oComm.MaxContract)
                    oSetting.Setting.Add(oComm)
                    ofrmSetting.OldSetting.Setting.Add(oComm)
                Next

                Dim FlagExist As Boolean = False
                ' The file is saved only when it does not exist yet. An existing ClassTFEX.xml
                ' keeps its contents and is not replaced by the service data.
                Dim FullPath As String = Path.Combine(strConfigPath, "ClassTFEX.xml")
                FlagExist = My.Computer.FileSystem.FileExists(FullPath)
                If FlagExist = False Then
                    oSetting.Filename = FullPath
                    oSetting.Save()
                End If

                ' The settings form receives the current user and contract limit. NewSetting
                ' points at oSetting, the object that was just filled.
                ofrmSetting.SUser = m_User
                ofrmSetting.MaxContract = m_MaxContract
                ofrmSetting.NewSetting = oSetting

            End If

            ' These steps run whether or not the reply was an error, so the free view and
            ' PictureBox1 are refreshed in both cases.
            RefreshFree()
            FlagGetWs = True
            PictureBox1.Refresh()

        Catch ex As Exception
            mdlFunction.DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        Finally
            ' Finally re-enables the settings button and raises all four update events on success,
            ' on an error reply and after an exception. The values raised are whatever the rate
            ' fields hold at that moment.
            btnSetting.Enabled = True
            FlagLoadDefault = True
            RaiseEvent UpdateVate(m_Vate)
            RaiseEvent UpdateNETIM(m_NETIM)
            RaiseEvent UpdateNETMM(m_NETMM)
            RaiseEvent UpdateCommissionCollection()
        End Try

    End Sub

    ''' <summary>
    ''' Only fore colours are set here, plus the "0" substitutions in the model objects. Cell text
    ''' comes from PainLoadPortTFEX.
    ''' </summary>
    Private Sub SetFormatString()

        Try
            oGridHead.ForeColorMatrix(2, 1) = m_NormalColor
            oGridHead.ForeColorMatrix(2, 2) = m_DownColor
            ' When header cell (2,3) shows "-", the colour comes from comparing 0 with 0 instead
            ' of 0 with the page's NETPL.
            If oGridHead.TextMatrix(2, 3) = "-" Then
                oGridHead.ForeColorMatrix(2, 3) = GetCompareColor(0, 0)
            Else
                oGridHead.ForeColorMatrix(2, 3) = GetCompareColor(0, oPages.ActivePage.NETPL)
            End If
            ' Cash balance is compared with NETCash only when the cell text is numeric. Otherwise
            ' the colour comes from comparing 0 with 0.
            If IsNumeric(oGridHead.TextMatrix(2, 4)) = True Then
                oGridHead.ForeColorMatrix(2, 4) = GetCompareColor(oPages.ActivePage.CashBalance, oPages.ActivePage.NETCash)
            Else
                oGridHead.ForeColorMatrix(2, 4) = GetCompareColor(0, 0)
            End If
            oGridHead.ForeColorMatrix(2, 6) = m_NormalColor
            oGridHead.ForeColorMatrix(2, 7) = m_NormalColor
            oGridHead.ForeColorMatrix(3, 6) = m_NormalColor
            oGridHead.ForeColorMatrix(3, 7) = m_NormalColor
            oGridHead.ForeColorMatrix(2, 8) = m_DownColor

            'For Main Grid
            Dim oMain As clsMain
            ' Rows with an empty Symbol are skipped completely, so their cells keep whatever
            ' colours they already had.
            For Each oMain In oPages.ActivePage.ListOfMains.Mains
                If oMain.Symbol <> "" Then
                    'Set Format String
                    If oMain.Last = "" Then
                        ' Empty strings are replaced with "0" on the model object itself, so later
                        ' CDbl calls do not throw on "". The change persists after this method
                        ' returns.
                        oMain.Last = "0"
                    End If

                    If oMain.Chg = "" Then
                        oMain.Chg = "0"
                    End If

                    If oMain.PL = "" Then
                        oMain.PL = "0"
                    End If

                    ' For Ceiling and Floor, a value of "$" is also turned into "0".
                    If oMain.Ceiling = "" Or oMain.Ceiling = "$" Then
                        oMain.Ceiling = "0"
                    End If

                    If oMain.Floor = "" Or oMain.Floor = "$" Then
                        oMain.Floor = "0"
                    End If

                    ' Ceiling is tested before Floor, so if both equal Last the ceiling colour
                    ' wins. The match is an exact string comparison, so "10.0" does not match
                    ' "10". A zero Last never takes either colour: after substitution, Last "0"
                    ' with Ceiling "0" falls through to the comparison of 0 with Chg.
                    If CDbl(oMain.Last) <> 0 AndAlso oMain.Last = oMain.Ceiling Then
                        oGridMain.ForeColorMatrix(oMain.Row, 1) = m_CeilingColor
                    ElseIf CDbl(oMain.Last) <> 0 AndAlso oMain.Last = oMain.Floor Then
                        oGridMain.ForeColorMatrix(oMain.Row, 1) = m_FloorColor
                    Else
                        oGridMain.ForeColorMatrix(oMain.Row, 1) = GetCompareColor(0, CDbl(oMain.Chg))
                    End If

                    oGridMain.ForeColorMatrix(oMain.Row, 2) = m_NormalColor
                    oGridMain.ForeColorMatrix(oMain.Row, 3) = m_DateTimeColor
                    oGridMain.ForeColorMatrix(oMain.Row, 4) = m_NormalColor
                    oGridMain.ForeColorMatrix(oMain.Row, 5) = m_NormalColor
                    ' Column 6 holds the Last price in the painted grid, and it follows the same
                    ' ceiling, floor and Chg rule as the symbol column.
                    If CDbl(oMain.Last) <> 0 AndAlso oMain.Last = oMain.Ceiling Then
                        oGridMain.ForeColorMatrix(oMain.Row, 6) = m_CeilingColor
                    ElseIf CDbl(oMain.Last) <> 0 AndAlso oMain.Last = oMain.Floor Then
                        oGridMain.ForeColorMatrix(oMain.Row, 6) = m_FloorColor
                    Else
                        oGridMain.ForeColorMatrix(oMain.Row, 6) = GetCompareColor(0, CDbl(oMain.Chg))
                    End If
                    ' Columns 7 and 8 are both coloured by the sign comparison against PL, even
                    ' though column 7 displays Net.
                    oGridMain.ForeColorMatrix(oMain.Row, 7) = GetCompareColor(0, CDbl(oMain.PL))
                    oGridMain.ForeColorMatrix(oMain.Row, 8) = GetCompareColor(0, CDbl(oMain.PL))
                End If
            Next
            ' The row at m_Row + 2 is coloured from page-level figures. Columns 7 and 8 there
            ' compare 0 with SumPLMain instead of using a single entry.
            oGridMain.ForeColorMatrix(m_Row + 2, 5) = m_NormalColor
            oGridMain.ForeColorMatrix(m_Row + 2, 7) = GetCompareColor(0, oPages.ActivePage.SumPLMain)
            oGridMain.ForeColorMatrix(m_Row + 2, 8) = GetCompareColor(0, oPages.ActivePage.SumPLMain)

            'For OffSet Grid
            Dim oOff As clsOffSet
            ' Offset rows apply the same "0" substitution to Chg, PL, Price and OffSetPrice. Net
            ' and Last are left as they are.
            For Each oOff In oPages.ActivePage.ListOfOffSets.OffSet
                If oOff.Symbol <> "" Then
                    'Set Format String
                    If oOff.Chg = "" Then
                        oOff.Chg = "0"
                    End If
                    If oOff.PL = "" Then
                        oOff.PL = "0"
                    End If
                    If oOff.Price = "" Then
                        oOff.Price = "0"
                    End If
                    If oOff.OffSetPrice = "" Then
                        oOff.OffSetPrice = "0"
                    End If

                    oGridOffSet.ForeColorMatrix(oOff.Row, 1) = GetCompareColor(0, CDbl(oOff.Chg))
                    oGridOffSet.ForeColorMatrix(oOff.Row, 2) = m_NormalColor
                    oGridOffSet.ForeColorMatrix(oOff.Row, 3) = m_NormalColor
                    oGridOffSet.ForeColorMatrix(oOff.Row, 4) = m_NormalColor
                    ' The offset price column is compared against the row's LastMain rather than
                    ' against zero.
                    oGridOffSet.ForeColorMatrix(oOff.Row, 5) = GetCompareColor(oOff.LastMain, CDbl(oOff.OffSetPrice))
                    oGridOffSet.ForeColorMatrix(oOff.Row, 6) = m_DateTimeColor
                    oGridOffSet.ForeColorMatrix(oOff.Row, 7) = GetCompareColor(0, CDbl(oOff.PL))
                    oGridOffSet.ForeColorMatrix(oOff.Row, 8) = GetCompareColor(0, CDbl(oOff.PL))
                End If
            Next
            ' The page's SumPLOffSet colours the offset grid's row at m_Row + 2, just as SumPLMain
            ' does for the main grid.
            oGridOffSet.ForeColorMatrix(m_Row + 2, 7) = GetCompareColor(0, oPages.ActivePage.SumPLOffSet)
            oGridOffSet.ForeColorMatrix(m_Row + 2, 8) = GetCompareColor(0, oPages.ActivePage.SumPLOffSet)

        Catch ex As Exception
            mdlFunction.DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' The whole method shares one Try block, so an exception on any row stops painting of all
    ''' later rows, and RefreshText is also skipped. GetDC runs before any grid write.
    ''' </summary>
    Private Sub PainLoadPortTFEX()

        Try
            GetDC()
            'Paint main grid
            Dim oMain As clsMain
            For Each oMain In oPages.ActivePage.ListOfMains.Mains

                ' Rows without a symbol are left untouched, so their alignment and text keep their
                ' previous values.
                If oMain.Symbol <> "" Then
                    'Set Allign 
                    oGridMain.TextAlignMatrix(oMain.Row, 1) = clsGridList.TextAlign.flexAlignLeftCenter
                    oGridMain.TextAlignMatrix(oMain.Row, 2) = clsGridList.TextAlign.flexAlignCenterCenter
                    oGridMain.TextAlignMatrix(oMain.Row, 3) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridMain.TextAlignMatrix(oMain.Row, 4) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridMain.TextAlignMatrix(oMain.Row, 5) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridMain.TextAlignMatrix(oMain.Row, 6) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridMain.TextAlignMatrix(oMain.Row, 7) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridMain.TextAlignMatrix(oMain.Row, 8) = clsGridList.TextAlign.flexAlignRightCenter

                    'Set Text 
                    oGridMain.TextMatrix(oMain.Row, 1) = oMain.Symbol

                    If oMain.LS = "" Then
                        oGridMain.TextMatrix(oMain.Row, 2) = ""
                    Else
                        oGridMain.TextMatrix(oMain.Row, 2) = oMain.LS
                    End If
                    ' Dates that IsDate accepts under the current culture are shown as "dd/MM/yy".
                    ' Any other non-empty text is shown unchanged.
                    If oMain.DateTime = "" Then
                        oGridMain.TextMatrix(oMain.Row, 3) = ""
                    Else
                        If IsDate(oMain.DateTime) Then
                            oGridMain.TextMatrix(oMain.Row, 3) = CDate(oMain.DateTime).ToString("dd/MM/yy")
                        Else
                            oGridMain.TextMatrix(oMain.Row, 3) = oMain.DateTime
                        End If

                    End If
                    ' Both an empty price and a zero price show a blank cell. Any other price uses
                    ' the row's own FormatStringLast, so decimal places can differ per symbol.
                    If oMain.Price = "" Then
                        oGridMain.TextMatrix(oMain.Row, 4) = ""
                    Else
                        If CDbl(oMain.Price) = 0 Then
                            oGridMain.TextMatrix(oMain.Row, 4) = ""
                        Else
                            oGridMain.TextMatrix(oMain.Row, 4) = CDbl(oMain.Price).ToString(oMain.FormatStringLast)
                        End If

                    End If
                    ' Contract is numeric and shows blank at 0. Otherwise it gets thousands
                    ' separators, for example 1500 becomes "1,500".
                    If oMain.Contract = 0 Then
                        oGridMain.TextMatrix(oMain.Row, 5) = ""
                    Else
                        oGridMain.TextMatrix(oMain.Row, 5) = CDbl(oMain.Contract).ToString("#,##0")
                    End If
                    'Set Format String
                    If oMain.Last = "" Then
                        oMain.Last = "0"
                    End If
                    oGridMain.TextMatrix(oMain.Row, 6) = CDbl(oMain.Last).ToString(oMain.FormatStringLast)
                    oGridMain.TextUnderlineMatrix(oMain.Row, 6) = True
                    ' Net and PL are blank when empty or zero. Otherwise they are shown with two
                    ' decimals and separators, for example "1234.5" becomes "1,234.50".
                    If oMain.Net = "" Then
                        oGridMain.TextMatrix(oMain.Row, 7) = ""
                    Else
                        If CDbl(oMain.Net) = 0 Then
                            oGridMain.TextMatrix(oMain.Row, 7) = ""
                        Else
                            oGridMain.TextMatrix(oMain.Row, 7) = CDbl(oMain.Net).ToString("#,##0.00")
                        End If

                    End If
                    If oMain.PL = "" Then
                        oGridMain.TextMatrix(oMain.Row, 8) = ""
                    Else
                        If CDbl(oMain.PL) = 0 Then
                            oGridMain.TextMatrix(oMain.Row, 8) = ""
                        Else
                            oGridMain.TextMatrix(oMain.Row, 8) = CDbl(oMain.PL).ToString("#,##0.00")
                        End If

                    End If
                    ' Rows flagged with StatusOffSet are highlighted through HighlightRowOffSet
                    ' after their text is written.
                    If oMain.StatusOffSet = True Then
                        HighlightRowOffSet(oMain.Row, m_HighLightColor)
                    End If
                End If

            Next

            'Paint offset grid
            Dim oOff As clsOffSet
            ' Offset rows use the same blank-on-empty-or-zero rules, but their column order
            ' differs. Price is in column 3, contract in 4, offset price in 5 and date in 6.
            For Each oOff In oPages.ActivePage.ListOfOffSets.OffSet
                If oOff.Symbol <> "" Then
                    'Set Allign 
                    oGridOffSet.TextAlignMatrix(oOff.Row, 1) = clsGridList.TextAlign.flexAlignLeftCenter
                    oGridOffSet.TextAlignMatrix(oOff.Row, 2) = clsGridList.TextAlign.flexAlignCenterCenter
                    oGridOffSet.TextAlignMatrix(oOff.Row, 3) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridOffSet.TextAlignMatrix(oOff.Row, 4) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridOffSet.TextAlignMatrix(oOff.Row, 5) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridOffSet.TextAlignMatrix(oOff.Row, 6) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridOffSet.TextAlignMatrix(oOff.Row, 7) = clsGridList.TextAlign.flexAlignRightCenter
                    oGridOffSet.TextAlignMatrix(oOff.Row, 8) = clsGridList.TextAlign.flexAlignRightCenter

                    oGridOffSet.TextMatrix(oOff.Row, 1) = oOff.Symbol
                    If oOff.LS = "" Then
                        oGridOffSet.TextMatrix(oOff.Row, 2) = ""
                    Else
                        oGridOffSet.TextMatrix(oOff.Row, 2) = oOff.LS
                    End If
                    If oOff.Price = "" Then
                        oGridOffSet.TextMatrix(oOff.Row, 3) = ""
                    Else
                        If CDbl(oOff.Price) = 0 Then
                            oGridOffSet.TextMatrix(oOff.Row, 3) = ""
                        Else
                            ' Offset prices are formatted with the offset row's own
                            ' FormatStringLast rather than the main row's.
                            oGridOffSet.TextMatrix(oOff.Row, 3) = CDbl(oOff.Price).ToString(oOff.FormatStringLast)
                        End If
                    End If
                    If oOff.Contract = 0 Then
                        oGridOffSet.TextMatrix(oOff.Row, 4) = ""
                    Else
                        oGridOffSet.TextMatrix(oOff.Row, 4) = CDbl(oOff.Contract).ToString("#,##0")
                    End If
                    If oOff.OffSetPrice = "" Then
                        oGridOffSet.TextMatrix(oOff.Row, 5) = ""
                    Else
                        If CDbl(oOff.OffSetPrice) = 0 Then
                            oGridOffSet.TextMatrix(oOff.Row, 5) = ""
                        Else
                            ' A zero offset price shows blank, even though SetFormatString still
                            ' colours that cell by comparing LastMain with 0.
                            oGridOffSet.TextMatrix(oOff.Row, 5) = CDbl(oOff.OffSetPrice).ToString(oOff.FormatStringLast)
                        End If
                    End If
                    If oOff.DateTime = "" Then
                        oGridOffSet.TextMatrix(oOff.Row, 6) = ""
                    Else
                        ' Offset dates follow the same rule as main dates: "dd/MM/yy" when
                        ' parsable, raw text otherwise.
                        If IsDate(oOff.DateTime) Then
                            oGridOffSet.TextMatrix(oOff.Row, 6) = CDate(oOff.DateTime).ToString("dd/MM/yy")
                        Else
                            oGridOffSet.TextMatrix(oOff.Row, 6) = oOff.DateTime
                        End If
                    End If
                    If oOff.Net = "" Then
                        oGridOffSet.TextMatrix(oOff.Row, 7) = ""
                    Else
                        If CDbl(oOff.Net) = 0 Then
                            oGridOffSet.TextMatrix(oOff.Row, 7) = ""
                        Else
                            oGridOffSet.TextMatrix(oOff.Row, 7) = CDbl(oOff.Net).ToString("#,##0.00")
                        End If

                    End If
                    If oOff.PL = "" Then
                        oGridOffSet.TextMatrix(oOff.Row, 8) = ""
                    Else
                        If CDbl(oOff.PL) = 0 Then
                            oGridOffSet.TextMatrix(oOff.Row, 8) = ""
                        Else
                            oGridOffSet.TextMatrix(oOff.Row, 8) = CDbl(oOff.PL).ToString("#,##0.00")
                        End If
                    End If
                End If
            Next
            'Paint default data grid
            RefreshText()

        Catch ex As Exception
            mdlFunction.DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        Finally

        End Try
    End Sub
#End Region


End Class
