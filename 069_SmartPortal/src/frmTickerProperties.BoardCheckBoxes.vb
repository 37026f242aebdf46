' Event handlers in this part of the ticker properties form turn the dialog's radio buttons and
' check boxes into filter settings on oTicker, and store each setting through
' ModuleController.Controller.SetParameter. A radio button chooses one FilterType. Board and
' portfolio first need a link index, taken from the controller's Link1 to Link4 flags, and load a
' symbol list from the active template before the type changes. Check boxes set matching YesNo
' flags. The shared bSet flag is True only while the SET check box handler runs, so each SET
' sub-index handler can tell whether it ran inside that handler and record that in its own bXxx
' field. Every handler catches its exceptions and writes them to the error log instead of letting
' them reach the form.
Imports System.Windows
Imports TorneRel.Windows.Forms
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Windows.Forms.Tickers
Partial Public Class frmTickerProperties
   Inherits MasterForm

   ''' <summary>
   ''' Enables the filter condition panel when the permission dictionary exists and holds either
   ''' big-lot feature key, for SET or TFEX. A missing dictionary disables the panel just as missing
   ''' keys do. If an exception occurs, the panel keeps whatever Enabled state it already had.
   ''' </summary>
   Private Sub CheckTickerBigLotPermission()
      Try
         If dictPermission IsNot Nothing Then
            If dictPermission.ContainsKey(WebSvcDataSource.FeatureType.TickerBigLotBSSet) OrElse dictPermission.ContainsKey(WebSvcDataSource.FeatureType.TickerBigLotBSTfex) Then
               pnlFilterCondition.Enabled = True
            Else
               pnlFilterCondition.Enabled = False
            End If
         Else
            pnlFilterCondition.Enabled = False
         End If
      Catch ex As Exception
         ' The log line is the declaring type, the method signature, the exception message and the
         ' error line number, joined by commas and a colon.
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub

#Region "Radio Button"
   ''' <summary>
   ''' CheckedChanged fires for the button that is being checked and for the one being cleared, so
   ''' only the checked side changes oTicker.
   ''' </summary>
   Private Sub rdbAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbAll.CheckedChanged
      Try
         If rdbAll.Checked Then
            If Not oTicker Is Nothing Then
               ' FilterType is set before SetFilterName and ChkRdbAll run, so anything they read
               ' from oTicker already sees the new type.
               oTicker.FilterType = FilType.All
               ModuleController.SetFilterName()
               ChkRdbAll()
            End If
         End If
         ' This runs on both the check and the uncheck event, so one radio switch can store
         ' FilterType twice. The handler of the cleared button stores whatever type is current
         ' when it fires.
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TYPE, CType(oTicker.FilterType, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Follows the same pattern as rdbAll, but sets FilType.Filter and refreshes the controls
   ''' through ChkRdbFilter.
   ''' </summary>
   Private Sub rdbFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbFilter.CheckedChanged
      Try
         If rdbFilter.Checked Then
            If Not oTicker Is Nothing Then
               oTicker.FilterType = FilType.Filter
               ModuleController.SetFilterName()
               ChkRdbFilter()
            End If
         End If
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TYPE, CType(oTicker.FilterType, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Follows the same pattern as rdbAll, but selects symbol filtering and refreshes the controls
   ''' through ChkRdbSymbol.
   ''' </summary>
   Private Sub rdbStock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbStock.CheckedChanged
      Try
         If rdbStock.Checked Then
            If Not oTicker Is Nothing Then
               oTicker.FilterType = FilType.Symbol
               ModuleController.SetFilterName()
               ChkRdbSymbol()
            End If
         End If
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TYPE, CType(oTicker.FilterType, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Board filtering depends on a linked group. Without one, the radio button shows as checked but
   ''' FilterType keeps its previous value.
   ''' </summary>
   Private Sub rdbBoard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbBoard.CheckedChanged
      Try
         If rdbBoard.Checked Then
            If Not oTicker Is Nothing Then
               ' The value -1 means no link is active. The first true flag in order Link1 to Link4
               ' wins. For example, if Link2 and Link3 are both true, iLink is 2. If none is true,
               ' iLink stays -1, nothing is applied, and the parameter stored below is the old
               ' FilterType.
               Dim iLink As Integer = -1
               If Me.ModuleController.Controller.Link1 Then
                  iLink = 1
               ElseIf Me.ModuleController.Controller.Link2 Then
                  iLink = 2
               ElseIf Me.ModuleController.Controller.Link3 Then
                  iLink = 3
               ElseIf Me.ModuleController.Controller.Link4 Then
                  iLink = 4
               End If
               If iLink <> -1 Then
                  ' The board symbol list for the chosen link is put on the ticker before
                  ' FilterType switches to Board. Any code reacting to the type change then finds
                  ' the list already in place.
                  TemplateList.ActiveTemplate.SetBoardSymbolListToTicker(iLink)
                  oTicker.FilterType = FilType.Board
                  ModuleController.SetFilterName()
                  ChkRdbBoard()
               End If
            End If
         End If
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TYPE, CType(oTicker.FilterType, Integer))

      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub


   ''' <summary>
   ''' Mirrors rdbBoard_CheckedChanged, but loads the portfolio-set symbol list for the linked group
   ''' instead of the board list.
   ''' </summary>
   Private Sub rdbPortfolio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbPortfolio.CheckedChanged
      Try
         If rdbPortfolio.Checked Then
            If Not oTicker Is Nothing Then
               ' The link index is resolved exactly as in the board handler: first true flag among
               ' Link1 to Link4, or -1 to skip.
               Dim iLink As Integer = -1
               If ModuleController.Controller.Link1 Then
                  iLink = 1
               ElseIf ModuleController.Controller.Link2 Then
                  iLink = 2
               ElseIf ModuleController.Controller.Link3 Then
                  iLink = 3
               ElseIf ModuleController.Controller.Link4 Then
                  iLink = 4
               End If
               If iLink <> -1 Then
                  TemplateList.ActiveTemplate.SetPortfolioSetSymbolListToTicker(iLink)
                  oTicker.FilterType = FilType.Portfolio
                  ModuleController.SetFilterName()
                  ' The helper is called by its name as spelled, ChkRdbPortfilio.
                  ChkRdbPortfilio()
               End If
            End If
         End If
         ' As with the other radio buttons, this stores the current FilterType even when the
         ' portfolio branch was skipped or the button was being cleared.
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_TYPE, CType(oTicker.FilterType, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
#End Region
#Region "chk filter"
   ''' <summary>
   ''' A flag is Yes only when the box is checked and a ticker exists. In every other case it is No.
   ''' </summary>
   Private Sub ckbChgUp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbChgUp.CheckedChanged
      Try
         If ckbChgUp.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterUp = YesNo.Yes
         Else
            oTicker.FilterUp = YesNo.No
         End If
         ' The flag is persisted as the integer value of the YesNo enum under the resource-defined
         ' key for the up filter.
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_UP, CType(oTicker.FilterUp, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same rule as the up filter, applied to FilterDown and its own parameter key.
   ''' </summary>
   Private Sub ckbChgDown_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbChgDown.CheckedChanged
      Try
         If ckbChgDown.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterDown = YesNo.Yes
         Else
            oTicker.FilterDown = YesNo.No
         End If
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_DOWN, CType(oTicker.FilterDown, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same rule as the up filter, applied to the no-change flag.
   ''' </summary>
   Private Sub ckbNoChg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbNoChg.CheckedChanged
      Try
         If ckbNoChg.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterNoChg = YesNo.Yes
         Else
            oTicker.FilterNoChg = YesNo.No
         End If
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_NOCHG, CType(oTicker.FilterNoChg, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' bSet stays True for the whole handler. Any SET sub-index handler that runs during this time
   ''' stores its own bXxx field as False.
   ''' </summary>
   Private Sub ckbSet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbSet.CheckedChanged
      Try
         ' The flag is raised before any other work, so it is already set when InCaseChkSet and
         ' ChkCmbSet run.
         bSet = True

         If ckbSet.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterSet = YesNo.Yes
            ' InCaseChkSet receives the new checked state, so the related controls follow the SET
            ' box in both directions.
            InCaseChkSet(True)
         Else
            oTicker.FilterSet = YesNo.No
            InCaseChkSet(False)
            ' CheckSetParent is called with Nothing only when SET is being cleared.
            CheckSetParent(Nothing)
         End If
         ' ChkCmbSet runs on both paths after the flag and the related controls have been updated.
         ChkCmbSet()
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_SET, CType(oTicker.FilterSet, Integer))
         bSet = False
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
         ' bSet is also cleared here, so an exception cannot leave it True. A stuck True value
         ' would make every later sub-index check record False.
         bSet = False
      End Try
   End Sub
   ''' <summary>
   ''' Same checked-and-ticker rule as the change filters, applied to the foreign filter flag.
   ''' </summary>
   Private Sub ckbForeign_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbForeign.CheckedChanged
      Try
         If ckbForeign.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterForeign = YesNo.Yes
         Else
            oTicker.FilterForeign = YesNo.No
         End If
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_FOREIGN, CType(oTicker.FilterForeign, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same rule, applied to the warrant flag with its resource key.
   ''' </summary>
   Private Sub ckbWarrant_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbWarrant.CheckedChanged
      Try
         If ckbWarrant.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterWarrant = YesNo.Yes
         Else
            oTicker.FilterWarrant = YesNo.No
         End If
         ModuleController.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FILTER_WARRANT, CType(oTicker.FilterWarrant, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
#End Region
#Region "Set Setting"
   ''' <summary>
   ''' Same rule, applied to the DR flag.
   ''' </summary>
   Private Sub chkDR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDR.CheckedChanged
      Try
         If chkDR.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterDR = YesNo.Yes
         Else
            oTicker.FilterDR = YesNo.No
         End If
         ' This key, like the others in these later regions, is a literal string rather than a
         ' resource entry. Changing the text changes the stored key.
         ModuleController.Controller.SetParameter("TEXT_FILTER_DR", CType(oTicker.FilterDR, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same rule and literal-key storage, applied to the ETF flag.
   ''' </summary>
   Private Sub chkETF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkETF.CheckedChanged
      Try
         If chkETF.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterETF = YesNo.Yes
         Else
            oTicker.FilterETF = YesNo.No
         End If
         ModuleController.Controller.SetParameter("TEXT_FILTER_ETF", CType(oTicker.FilterETF, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same rule and literal-key storage, applied to the LIETF flag.
   ''' </summary>
   Private Sub chkLIETF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLIETF.CheckedChanged
      Try
         If chkLIETF.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterLIETF = YesNo.Yes
         Else
            oTicker.FilterLIETF = YesNo.No
         End If
         ModuleController.Controller.SetParameter("TEXT_FILTER_LIETF", CType(oTicker.FilterLIETF, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
#End Region
#Region "chk Derivative filter"
   ''' <summary>
   ''' Same rule, applied to the derivative warrant flag and its literal key.
   ''' </summary>
   Private Sub ckbDerivativeWarrant_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbDerivativeWarrant.CheckedChanged
      Try
         If ckbDerivativeWarrant.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterDerivativeWarrant = YesNo.Yes
         Else
            oTicker.FilterDerivativeWarrant = YesNo.No
         End If
         ModuleController.Controller.SetParameter("TEXT_FILTER_DERIVATIVEWARRANT", CType(oTicker.FilterDerivativeWarrant, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Besides FilterSETWB, this records in bSETWB whether the box was checked outside the SET
   ''' handler.
   ''' </summary>
   Private Sub chkSETWB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSETWB.CheckedChanged
      Try
         If chkSETWB.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterSETWB = YesNo.Yes
            ' Example: checking SETWB by itself, with bSet False, gives FilterSETWB Yes and bSETWB
            ' True. If SETWB becomes checked while ckbSet_CheckedChanged is running, with bSet
            ' True, the result is FilterSETWB Yes and bSETWB False.
            If bSet = False Then
               bSETWB = True
            Else
               bSETWB = False
            End If
         Else
            oTicker.FilterSETWB = YesNo.No
            ' Unchecking, or having no ticker, always clears both the filter flag and bSETWB,
            ' whatever the value of bSet.
            bSETWB = False
         End If
         ModuleController.Controller.SetParameter("TEXT_FILTER_SETWB", CType(oTicker.FilterSETWB, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same bSet rule as SETWB: bSETHD is True only when the box is checked outside the SET handler.
   ''' </summary>
   Private Sub chkSETHD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSETHD.CheckedChanged
      Try
         If chkSETHD.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterSETHD = YesNo.Yes
            If bSet = False Then
               bSETHD = True
            Else
               bSETHD = False
            End If
         Else
            oTicker.FilterSETHD = YesNo.No
            ' Unchecking always clears bSETHD.
            bSETHD = False
         End If
         ModuleController.Controller.SetParameter("TEXT_FILTER_SETHD", CType(oTicker.FilterSETHD, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same bSet rule, applied to FiltersSET and bsSET, which differ from ckbSet and FilterSet only
   ''' by the lower-case s.
   ''' </summary>
   Private Sub chksSET_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chksSET.CheckedChanged
      Try
         If chksSET.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FiltersSET = YesNo.Yes
            If bSet = False Then
               bsSET = True
            Else
               bsSET = False
            End If
         Else
            oTicker.FiltersSET = YesNo.No
            ' Unchecking always clears bsSET.
            bsSET = False
         End If
         ModuleController.Controller.SetParameter("TEXT_FILTER_SSET", CType(oTicker.FiltersSET, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same bSet rule, applied to the CLMV flag and bSETCLMV.
   ''' </summary>
   Private Sub chkSETCLMV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSETCLMV.CheckedChanged
      Try
         If chkSETCLMV.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterSETCLMV = YesNo.Yes
            If bSet = False Then
               bSETCLMV = True
            Else
               bSETCLMV = False
            End If
         Else
            oTicker.FilterSETCLMV = YesNo.No
            ' Unchecking always clears bSETCLMV.
            bSETCLMV = False
         End If
         ModuleController.Controller.SetParameter("TEXT_FILTER_SETCLMV", CType(oTicker.FilterSETCLMV, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same bSet rule, applied to the THSI flag and bSETTHSI.
   ''' </summary>
   Private Sub chkSETTHSI_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSETTHSI.CheckedChanged
      Try
         If chkSETTHSI.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterSETTHSI = YesNo.Yes
            If bSet = False Then
               bSETTHSI = True
            Else
               bSETTHSI = False
            End If
         Else
            oTicker.FilterSETTHSI = YesNo.No
            ' Unchecking always clears bSETTHSI.
            bSETTHSI = False
         End If
         ModuleController.Controller.SetParameter("TEXT_FILTER_SETTHSI", CType(oTicker.FilterSETTHSI, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same bSet rule, applied to the SET50FF flag and bSET50FF.
   ''' </summary>
   Private Sub chkSET50FF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSET50FF.CheckedChanged
      Try
         If chkSET50FF.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterSET50FF = YesNo.Yes
            If bSet = False Then
               bSET50FF = True
            Else
               bSET50FF = False
            End If
         Else
            oTicker.FilterSET50FF = YesNo.No
            ' Unchecking always clears bSET50FF.
            bSET50FF = False
         End If
         ModuleController.Controller.SetParameter("TEXT_FILTER_SET50FF", CType(oTicker.FilterSET50FF, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
   ''' <summary>
   ''' Same bSet rule, applied to the SET100FF flag and bSET100FF.
   ''' </summary>
   Private Sub chkSET100FF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSET100FF.CheckedChanged
      Try
         If chkSET100FF.Checked AndAlso Not oTicker Is Nothing Then
            oTicker.FilterSET100FF = YesNo.Yes
            If bSet = False Then
               bSET100FF = True
            Else
               bSET100FF = False
            End If
         Else
            oTicker.FilterSET100FF = YesNo.No
            ' Unchecking always clears bSET100FF, so the field can only stay True after a check
            ' made outside the SET handler.
            bSET100FF = False
         End If
         ' The value is stored after both the filter flag and bSET100FF are updated, so the stored
         ' setting matches oTicker.
         ModuleController.Controller.SetParameter("TEXT_FILTER_SET100FF", CType(oTicker.FilterSET100FF, Integer))
      Catch ex As Exception
         AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
      End Try
   End Sub
#End Region
End Class
