''' <summary>
''' Holds one ranked entry's symbol, numeric value and grid row, and writes them into that row of
''' the wcTopRanking form's grid. Column 1 shows the rank, Row minus one, before the symbol, left
''' aligned; column 2 shows the value right aligned with a thousands separator and two decimals.
''' RefreshType False sets cells and colours directly, while True passes them through the form's
''' Refresh methods.
''' </summary>
Public Class clsItem
  Private m_Symbol As String = ""
  Private m_Value As Double = 0
  Private m_Row As Integer = 0

  Public Property Symbol() As String
    Get
      Symbol = m_Symbol
    End Get
    Set(ByVal value As String)
      m_Symbol = value
    End Set
  End Property

  Public Property Value() As Double
    Get
      Value = m_Value
    End Get
    Set(ByVal value As Double)
      m_Value = value
    End Set
  End Property

  Public Property Row() As Integer
    Get
      Row = m_Row
    End Get
    Set(ByVal value As Integer)
      m_Row = value
    End Set
  End Property

  '<Summary >
  'AddDataToGrid 
  '</Summary>
  Public Sub AddDataToGrid(ByVal wcTopRanking As wcTopRanking, ByVal RefreshType As Boolean)
    Try
      With wcTopRanking

        .oGridList.TextAlignMatrix(Row, 1) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.flexAlignLeftCenter
        .oGridList.TextAlignMatrix(Row, 2) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.flexAlignRightCenter
        .oGridList.FormatStringMatrix(Row, 2) = "#,##0.00"

        If RefreshType = False Then
          .oGridList.ForeColorMatrix(Row, 1) = .NormalColor
          .oGridList.ForeColorMatrix(Row, 2) = .ValueColor

          ' With Row 3 the label reads "2. " followed by the symbol.
          .oGridList.TextMatrix(Row, 1) = (Row - 1) & ". " & Symbol
          .oGridList.TextMatrix(Row, 2) = CStr(Value)
        Else

          .RefreshFontColor(Row, 1, .NormalColor)
          .RefreshFontColor(Row, 2, .ValueColor)

          .RefreshTextMatrix(Row, 1, (Row - 1) & ". " & Symbol)
          .RefreshTextMatrix(Row, 2, CStr(Value))

        End If

      End With
    Catch ex As Exception
      ' Wraps any failure in a new Exception whose message names this method before the original
      ' message.
      Throw New Exception("clsItem Sub AddDataToGrid " & ex.Message)
    Finally
      wcTopRanking = Nothing
    End Try
  End Sub

End Class
