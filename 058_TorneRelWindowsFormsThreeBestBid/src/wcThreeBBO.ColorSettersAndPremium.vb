' Applies user-chosen font colours to fixed cells of the three-best-bid grid, and computes a
' premium figure for the quote held in o3BBO. Each colour setter first calls VisibleComboBox, then
' passes (row, column, colour) triples to RefreshFontColor. Which cells get painted depends on
' m_BidOfferType, Parameter, SymbolList and the quote's Chg/PChg values. CalculatePremuim writes
' its result back into o3BBO.Premium, starting from "N/A" and replacing it only in the share or
' warrant branches.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService

Partial Public Class wcThreeBBO
  Inherits UserControl


#Region "Declaration"

#End Region

#Region "Property/Sub User Setting"

  Private Sub SetSellColor()
    Call VisibleComboBox()
    Call RefreshFontColor(7, 5, m_SellColor)
    Call RefreshFontColor(7, 6, m_SellColor)
    Call RefreshFontColor(8, 5, m_SellColor)
    Call RefreshFontColor(8, 6, m_SellColor)

  End Sub

  Private Sub SetBuyColor()
    Call VisibleComboBox()
    Call RefreshFontColor(7, 3, m_BuyColor)
    Call RefreshFontColor(7, 4, m_BuyColor)
    Call RefreshFontColor(8, 3, m_BuyColor)
    Call RefreshFontColor(8, 4, m_BuyColor)
  End Sub

  Private Sub SetValueColor()
    Call VisibleComboBox()
    Call RefreshFontColor(7, 8, m_ValueColor)
    Call RefreshFontColor(8, 8, m_ValueColor)
    ' Rows 3–4 of column 2 take the value colour only when the symbol is a key of dictETFFunds; an
    ' empty SymbolList skips the lookup.
    If Me.SymbolList <> "" Then
      If dictETFFunds.ContainsKey(Me.SymbolList) Then
        Call RefreshFontColor(3, 2, m_ValueColor)
        Call RefreshFontColor(4, 2, m_ValueColor)

      End If
    End If

  End Sub

  Private Sub SetDateTimeColor()
    Call VisibleComboBox()
    Call RefreshFontColor(9, 1, m_DateTimeColor)
    Call RefreshFontColor(10, 1, m_DateTimeColor)
  End Sub

  Private Sub SetNormalColor()
    Call VisibleComboBox()
    ' The label cell is recoloured only when its trimmed, upper-cased text is "N/A"; the empty
    ' check is implied by that equality.
    If Me.oGridList.TextMatrix(12, 1).Trim.ToUpper <> "" AndAlso _
       Me.oGridList.TextMatrix(12, 1).Trim.ToUpper = "N/A" Then
      Call RefreshFontColor(12, 1, m_NormalColor)
    End If
    Call RefreshFontColor(12, 4, m_NormalColor)
    Call RefreshFontColor(12, 7, m_NormalColor)
    If m_BidOfferType = enumBidOfferType.BBOSet Then
      Call RefreshFontColor(3, 3, m_NormalColor)
      Call RefreshFontColor(3, 3, m_NormalColor)
      Call RefreshFontColor(4, 3, m_NormalColor)
    End If

    ' o3BBO may be Nothing here, so it is checked first. The change and percent-change cells get
    ' the normal colour only when their values are not numeric.
    If Not o3BBO Is Nothing Then
      With Me.o3BBO
        If Not IsNumeric(.Chg) Then
          Call RefreshFontColor(2, 3, m_NormalColor)
        End If
        If Not IsNumeric(.PChg) Then
          Call RefreshFontColor(2, 4, m_NormalColor)
        End If
      End With
    End If
  End Sub

  Private Sub SetVolumeColor()
    Dim i As Byte
    Call VisibleComboBox()
    ' Volume cells are painted for rows 2 through Parameter+1, capped at row 6. For example,
    ' Parameter 3 paints rows 2–4 in columns 5 and 8.
    For i = 1 To 5
      If Me.Parameter >= i Then
        Call RefreshFontColor(i + 1, 5, m_VolumeColor)
        Call RefreshFontColor(i + 1, 8, m_VolumeColor)
      End If
    Next
    ' Extra volume cells depend on the bid/offer type; any other type adds none.
    Select Case m_BidOfferType
      Case enumBidOfferType.BBOSet
        For i = 1 To 2
          Call RefreshFontColor(7, i, m_VolumeColor)
          Call RefreshFontColor(8, i, m_VolumeColor)
        Next
        Call RefreshFontColor(7, 7, m_VolumeColor)
        Call RefreshFontColor(8, 7, m_VolumeColor)
        Call RefreshFontColor(9, 8, m_VolumeColor)
        Call RefreshFontColor(10, 8, m_VolumeColor)
      Case enumBidOfferType.BBOTfex
        Call RefreshFontColor(7, 2, m_VolumeColor)
        Call RefreshFontColor(8, 2, m_VolumeColor)
        Call RefreshFontColor(7, 7, m_VolumeColor)
        Call RefreshFontColor(8, 7, m_VolumeColor)
        Call RefreshFontColor(3, 2, m_VolumeColor)
        Call RefreshFontColor(4, 2, m_VolumeColor)
        Call RefreshFontColor(9, 8, m_VolumeColor)
        Call RefreshFontColor(10, 8, m_VolumeColor)
    End Select

  End Sub

  Private Sub SetPrevColor()
    Call VisibleComboBox()
    Call RefreshFontColor(9, 4, m_PrevColor)
    Call RefreshFontColor(10, 4, m_PrevColor)
    ' Under BBOTfex, rows 3–4 of column 3 take the previous colour, whereas SetNormalColor gives
    ' them the normal colour under BBOSet.
    If m_BidOfferType = enumBidOfferType.BBOTfex Then
      Call RefreshFontColor(3, 3, m_PrevColor)
      Call RefreshFontColor(4, 3, m_PrevColor)
    End If

  End Sub


#End Region

  Private Sub CalculatePremuim()
    Try
      With Me.o3BBO
        .Premium = "N/A"
        If .IsShare Then
          ' The zero checks avoid dividing by Last. Example: ExcForeign 11 and Last 10 give
          ' (11-10)*100/10 = 10.
          If CDbl(.Last) <> 0 AndAlso _
             .ExcForeign <> 0 Then
            .Premium = (.ExcForeign - .Last) * 100 / .Last
          End If
        ElseIf .IsWarrant Then
          ' Example: LastStkPrice 20, Last 2, ratio 4, exercise 15 gives 20 - (0.5 + 15) = 4.5.
          ' With a zero ratio, the Last term is dropped.
          If .ConversionRatio <> 0 Then
            .Premium = .LastStkPrice - ((.Last / .ConversionRatio) + .ExcercisePrice)
          Else
            .Premium = .LastStkPrice - (0 + .ExcercisePrice)
          End If
        End If
      End With
    Catch ex As Exception
      ' Failures, such as o3BBO being Nothing or a non-numeric Last, are reported through
      ' SendErrorMsg instead of reaching the caller.
      RaiseEvent SendErrorMsg("Sub CalculatePremuim ", ex.Message)
    End Try
  End Sub

End Class
