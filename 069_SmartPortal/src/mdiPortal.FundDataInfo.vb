' Loads the fund reference data held in oFundDataModel into the form's lookup tables and links
' each fund symbol to its broker, category and tax allowance entries. InitialFundDataInfo fills
' the tax, broker and category tables first, then walks fund_symbols so that each symbol can be
' attached to entries that already exist; running the symbol loop first would leave those Symbols
' collections empty. All results go into form fields, which are appended to and never cleared
' here. Any exception is logged, and the method returns normally.
#Region "Imports"


Imports SmartPortal.Constant
Imports SmartPortal.SerializableMsg
Imports SmartPortal.SocketClientCore
Imports SmartPortal.SocketClientCore.BroadcastClientItem

Imports TorneRel.Windows.Forms

Imports System.Web.Script.Serialization
Imports TorneRel.Libraries

#End Region

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

#Region "Function Initial "

    ''' <summary>
    ''' bGetWebServiceFundFactSheet is only ever set to True, and only when fund_symbols has at
    ''' least one entry; otherwise the caller's value is left unchanged.
    ''' </summary>
    Private Sub InitialFundDataInfo(ByRef bGetWebServiceFundFactSheet As Boolean)
        Try
            Dim lsFundSymbol As TorneRel.Windows.Forms.StockChart.SymbolFundItem
            If Not oFundDataModel Is Nothing Then
                Dim lstFundSymbol As List(Of String) = Nothing

                '------Fund Data---------------
                strDefaultFundSymbol = oFundDataModel.default_symbol

                ' Symbols are kept in their original case here, whereas the dictionaries below use
                ' upper case, so a symbol "abc" appears as "abc" in arrSymbolListFund but under
                ' the key "ABC" in dictSymbolFund.
                lstFundSymbol = (From c In oFundDataModel.fund_symbols Order By c.symbol Select c.symbol).ToList

                If Not lstFundSymbol Is Nothing Then arrSymbolListFund.AddRange(lstFundSymbol)

                For Each oResult In oFundDataModel.fund_tax_allowance

                    ' Entries with an empty tax type are dropped, so a fund whose sTaxType is
                    ' empty never matches any tax entry in the loop below.
                    If oResult.sTaxType = "" Then Continue For
                    Dim oTaxItem As New clsFundTaxAllowanceItem
                    oTaxItem.tax_allowance_type = oResult.sTaxType
                    oTaxItem.tax_allowance_desc = oResult.sTaxNameEn

                    ' The table is keyed by the English description, so if two tax types share a
                    ' description, only the first one read is kept.
                    If Not dictFundTaxAllowance.ContainsKey(oTaxItem.tax_allowance_desc) Then
                        dictFundTaxAllowance.Add(oTaxItem.tax_allowance_desc, oTaxItem)
                    End If

                Next

                For Each oResult In oFundDataModel.fund_broker
                    Dim oBrokerItem As New clsFundBrokerItem
                    oBrokerItem.sPCID = oResult.sPCID
                    oBrokerItem.sPCNameEn = oResult.sPCNameEn

                    ' If several brokers share an sPCID, the first one read is kept.
                    If Not dictFundBroker.ContainsKey(oBrokerItem.sPCID) Then
                        dictFundBroker.Add(oBrokerItem.sPCID, oBrokerItem)
                    End If
                Next

                For Each oResult In oFundDataModel.fund_category
                    Dim oCategoryItem As New clsFundCategoryItem
                    oCategoryItem.sAIMCID = oResult.sAIMCID
                    oCategoryItem.sAIMC = oResult.sAIMC
                    oCategoryItem.sAIMCBoard = oResult.sAIMCBroad
                    oCategoryItem.sAIMCBoardID = oResult.sAIMCBroadID

                    If Not dictFundCategory.ContainsKey(oCategoryItem.sAIMCID) Then
                        dictFundCategory.Add(oCategoryItem.sAIMCID, oCategoryItem)
                    End If

                    ' A category's board is seen for the first time here, so its inner dictionary
                    ' is created before the category is added under its sAIMCID.
                    If Not dictFundCategoryByAsset.ContainsKey(oCategoryItem.sAIMCBoard) Then
                        dictFundCategoryByAsset.Add(oCategoryItem.sAIMCBoard, New Dictionary(Of String, clsFundCategoryItem))
                    End If

                    If Not dictFundCategoryByAsset(oCategoryItem.sAIMCBoard).ContainsKey(oCategoryItem.sAIMCID) Then
                        dictFundCategoryByAsset(oCategoryItem.sAIMCBoard).Add(oCategoryItem.sAIMCID, oCategoryItem)
                    End If
                Next

                For Each oResult In oFundDataModel.fund_symbols

                    lsFundSymbol = New TorneRel.Windows.Forms.StockChart.SymbolFundItem
                    lsFundSymbol.Symbol = oResult.symbol.ToUpper
                    lsFundSymbol.sNameEn = oResult.sNameEn
                    lsFundSymbol.sPCID = oResult.sPCID
                    lsFundSymbol.sID = oResult.sID
                    lsFundSymbol.sAIMCID = oResult.sAIMCID
                    lsFundSymbol.sTaxType = oResult.sTaxType

                    bGetWebServiceFundFactSheet = True

                    ' m_Fund receives every symbol, repeats included, while dictSymbolFund keeps
                    ' only the first symbol for each upper-cased key.
                    m_Fund.Add(lsFundSymbol)
                    If Not dictSymbolFund.ContainsKey(lsFundSymbol.Symbol) Then
                        dictSymbolFund.Add(lsFundSymbol.Symbol, lsFundSymbol)
                    End If

                    ' A symbol whose sPCID or sAIMCID has no table entry is simply not linked, and
                    ' no error is raised.
                    If dictFundBroker.ContainsKey(lsFundSymbol.sPCID) Then
                        If Not dictFundBroker(lsFundSymbol.sPCID).Symbols.ContainsKey(lsFundSymbol.Symbol) Then
                            dictFundBroker(lsFundSymbol.sPCID).Symbols.Add(lsFundSymbol.Symbol, lsFundSymbol)
                        End If
                    End If

                    If dictFundCategory.ContainsKey(lsFundSymbol.sAIMCID) Then
                        If Not dictFundCategory(lsFundSymbol.sAIMCID).Symbols.ContainsKey(lsFundSymbol.Symbol) Then
                            dictFundCategory(lsFundSymbol.sAIMCID).Symbols.Add(lsFundSymbol.Symbol, lsFundSymbol)
                        End If
                    End If

                    ' The tax table is keyed by description (the fund price lists look it up by
                    ' tax_allowance_desc), so the fund's tax type is matched against each entry.
                    If Not dictFundTaxAllowance Is Nothing Then
                        ' Every tax entry is scanned for each symbol, so each entry whose type
                        ' matches the fund's sTaxType receives the symbol.
                        For Each oTax As clsFundTaxAllowanceItem In dictFundTaxAllowance.Values
                            If oTax.tax_allowance_type = lsFundSymbol.sTaxType AndAlso Not oTax.symbols.ContainsKey(lsFundSymbol.Symbol) Then
                                oTax.symbols.Add(lsFundSymbol.Symbol, lsFundSymbol)
                            End If
                        Next
                    End If

                Next

            End If

        Catch ex As Exception
            ' The log line carries the declaring type, the method signature, the message and the
            ' failing line number, and the exception is not rethrown.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                          System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub


#End Region



End Class
