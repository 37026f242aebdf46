''' <summary>
''' Shows one symbol's trades in a sortable grid drawn onto PictureBoxItem, with colours and fonts
''' taken from the wcTradeReportSummary passed to the constructor. DataInItem is the main entry
''' point: it clears the grid, then calls PainDataDetail, which builds the grid on first use through
''' DrawGridTrade and lets the clsListOfItem fill it. It then re-sorts and runs the owner's style
''' setters. AddNoInformation instead replaces all rows with a single red notice. Actived is true
''' between Load and FormClosing, and closing also blanks the owner's SymbolKeyDetail. Most methods
''' rethrow failures with their own method signature prefixed to the message.
''' </summary>
Public Class frmTransactionSymbol

    ''' <summary>
    ''' Owner that supplies colours and fonts; it is set only by the constructor and used by almost
    ''' every method, so it must not be Nothing.
    ''' </summary>
    Private wcTrade As wcTradeReportSummary = Nothing
    ''' <summary>
    ''' Created lazily by the first DrawGridTrade call and kept for the form's life, so later calls
    ''' only restyle it.
    ''' </summary>
    Public WithEvents oGridlist As Libraries.StockGridView.StockGridList = Nothing
    ''' <summary>
    ''' Set True in Load and False in FormClosing.
    ''' </summary>
    Public Actived As Boolean = False

    ''' <summary>
    ''' Used only in the caption built by the Shown handler, together with SymbolList.
    ''' </summary>
    Public RemarkDescription As String = ""
    Public SymbolList As String = ""

    ''' <summary>
    ''' The grid must exist before the list paints into it, which is why DrawGridTrade runs first;
    ''' the refresh then redraws the picture box with the new rows.
    ''' </summary>
    Public Sub PainDataDetail(ByVal oListOfItem As clsListOfItem)
        Try

            DrawGridTrade()

            oListOfItem.PainItemData(oGridlist)

            Me.PictureBoxItem.Refresh()
        Catch ex As Exception
            ' Nested calls chain their prefixes: a failure inside DrawGridTrade reached through
            ' DataInItem ends up as "Void DataInItem(...) : Void PainDataDetail(...) : Void
            ' DrawGridTrade() : message".
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    Private Sub DrawGridTrade()
        Try

            ' The first call builds columns from arrColNamesItem and arrColWidthItem, with widths
            ' as percentages of the current picture box width. For example, Symbol at 18% of a
            ' 500-pixel box gets 90 pixels. Later calls leave the widths as first built.
            If oGridlist Is Nothing Then

                oGridlist = New Libraries.StockGridView.StockGridList

                With oGridlist
                    For I As Single = 0 To UBound(arrColNamesItem)
                        .AddColumn(arrColNamesItem(I), CInt(arrColWidthItem(I) * PictureBoxItem.Width / 100), wcTrade.FontHeaderColor, wcTrade.HeaderBgColor, Libraries.StockGridView.StockGridList.TextAlign.Centers)
                        .InitialEditColumn(arrColNamesItem(I), CInt(arrColWidthItem(I) * PictureBoxItem.Width / 100), Libraries.StockGridView.StockGridList.TypeColumnSort.None)
                        .ColumnBorderColor = wcTrade.GridColor
                        ' The colour matrices use row 0 for the header and 1-based columns, hence
                        ' I + 1.
                        .BackColorMatrix(0, I + 1) = wcTrade.HeaderBgColor
                        .ForeColorMatrix(0, I + 1) = wcTrade.FontHeaderColor
                        .FontBoldMatrix(0, I + 1) = True
                    Next
                    .PictureBox = PictureBoxItem
                    .ColumnHeaderVisible = True
                    .CanSwapColumn = False
                    .CanResizeColumn = True
                    .CanSortByColumn = True
                    .ColumnBorder3D = Border3DStyle.RaisedOuter
                    .CanSelectionRow = False
                    .AutoScrollBar = True

                    ' Sets each column's sort type (string, numeric or date) by name, so these
                    ' names must match entries in arrColNamesItem exactly.
                    .GetColumnByName("Symbol").TypeColumn = Libraries.StockGridView.StockGridList.TypeColumnSort.String
                    .GetColumnByName("Transaction").TypeColumn = Libraries.StockGridView.StockGridList.TypeColumnSort.Numberic
                    .GetColumnByName("Volume").TypeColumn = Libraries.StockGridView.StockGridList.TypeColumnSort.Numberic
                    .GetColumnByName("Value(M฿)").TypeColumn = Libraries.StockGridView.StockGridList.TypeColumnSort.Numberic
                    .GetColumnByName("Avg Price").TypeColumn = Libraries.StockGridView.StockGridList.TypeColumnSort.Numberic
                    .GetColumnByName("TimeStamp").TypeColumn = Libraries.StockGridView.StockGridList.TypeColumnSort.DateTime

                End With
            Else
                ' When the grid already exists, only the header colours are reapplied, so changed
                ' owner colours take effect without rebuilding the columns.
                For I As Single = 0 To UBound(arrColNamesItem)
                    With oGridlist
                        .ColumnBorderColor = wcTrade.GridColor
                        .BackColorMatrix(0, I + 1) = wcTrade.HeaderBgColor
                        .ForeColorMatrix(0, I + 1) = wcTrade.FontHeaderColor
                        .FontBoldMatrix(0, I + 1) = True
                    End With
                Next I
            End If
            ' The font is applied on every call, in both branches.
            oGridlist.FontName = wcTrade.FontName
            oGridlist.FontSize = wcTrade.FontSize
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    Private Sub RemoveAllRow()
        Try
            oGridlist.RemoveAllItem()
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes one row by index and repaints at once, unlike RemoveAllRow, which leaves repainting
    ''' to its caller.
    ''' </summary>
    Private Sub RemoveRowDataIn(ByVal row As Integer)
        Try
            oGridlist.RemoveItem(row)
            Me.PictureBoxItem.Refresh()
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    Public Sub AddNoInformation()
        Try

            RemoveAllRow()

            ' The single blank row becomes row 1, and its first cell is merged across all Cols
            ' columns to hold a centred red notice.
            oGridlist.AddItem("")
            oGridlist.MergeColumnMatrix(1, 1) = oGridlist.Cols
            oGridlist.TextMatrix(1, 1) = "No Information."
            oGridlist.TextAlignMatrix(1, 1) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Centers
            oGridlist.ForeColorMatrix(1, 1) = Color.Red

        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    Public Sub DataInItem(ByVal oListOfItem As clsListOfItem)
        Try
            RemoveAllRow()

            ' Order matters here: rows are painted before sorting, and the owner's style setters
            ' run last, after the rows exist.
            PainDataDetail(oListOfItem)
            SortColume()

            wcTrade.SetHeaderBgColor()
            wcTrade.SetSortHeaderBgColor()
            wcTrade.SetFontHeaderColor()
            wcTrade.SetGridColor()
            wcTrade.SetBgColor()
            wcTrade.SetFontAllColor()
            wcTrade.SetFont()

        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    Public Sub SortColume()
        Try
            ' When Rows is 1 or less, nothing is sorted and the sort state is left unchanged.
            If oGridlist.Rows > 1 Then
                Dim sColume As String = ""
                Dim iTypeSort As TorneRel.Libraries.StockGridView.StockGridList.TypeSort
                ' With no earlier sort, a default column and Descending are picked; otherwise the
                ' grid's current column and direction are reused.
                If oGridlist.CurrentColumnSort Is Nothing Then
                    sColume = idx.TimeStamp.ToString
                    iTypeSort = Libraries.StockGridView.StockGridList.TypeSort.Descending
                Else
                    sColume = oGridlist.CurrentColumnSort.Name
                    iTypeSort = oGridlist.TypeSorting
                End If

                oGridlist.CurrentColumnSort = oGridlist.GetColumnByName(sColume)

                ' The direction written is the opposite of the one picked. With no earlier sort,
                ' Descending is picked and Ascending is set before SortProcess runs; an existing
                ' Ascending becomes Descending.
                If iTypeSort = Libraries.StockGridView.StockGridList.TypeSort.Ascending Then
                    oGridlist.TypeSorting = Libraries.StockGridView.StockGridList.TypeSort.Descending
                Else
                    oGridlist.TypeSorting = Libraries.StockGridView.StockGridList.TypeSort.Ascending
                End If

                oGridlist.SortProcess(oGridlist.GetColumnByName(sColume))
            End If
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the owner that every styling call and the closing handler rely on.
    ''' </summary>
    Public Sub New(ByVal owcTrade As wcTradeReportSummary)
        InitializeComponent()
        wcTrade = owcTrade
    End Sub

    Private Sub frmTransactionSymbol_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Clears the open flag and the owner's SymbolKeyDetail, then empties the grid.
            Actived = False
            wcTrade.SymbolKeyDetail = ""
            RemoveAllRow()
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    Private Sub frmTransactionSymbol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Actived = True
            ' The grid exists only after a paint, so a form loaded before any data skips the
            ' styling calls.
            If Not oGridlist Is Nothing Then
                wcTrade.SetHeaderBgColor()
                wcTrade.SetFontHeaderColor()
                wcTrade.SetSortHeaderBgColor()
                wcTrade.SetGridColor()
                wcTrade.SetBgColor()
                wcTrade.SetFontAllColor()
                wcTrade.SetFont()
                Me.PictureBoxItem.Refresh()
            End If
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards to the owner's handler with a fresh empty EventArgs; this method handles btnMsgPD
    ''' despite its name.
    ''' </summary>
    Private Sub btnTestDataIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsgPD.Click
        wcTrade.btnMsgPD_Click(sender, New System.EventArgs())
    End Sub

    Private Sub btnMsgDC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsgDC.Click
        wcTrade.btnMsgDC_Click(sender, New System.EventArgs())
    End Sub

    Private Sub PictureBoxItem_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxItem.MouseClick
        Me.PictureBoxItem.Focus()
    End Sub

    Private Sub frmTransactionSymbol_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        Try
            ' Wheel scrolling on the form is passed straight to the grid.
            oGridlist.OnMouseWheel(sender, e)
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

    Private Sub frmTransactionSymbol_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            ' For example, SymbolList " ptt " with RemarkDescription "Buy" gives "Transactions -
            ' PTT [ Buy ]".
            Me.Text = "Transactions - " & SymbolList.Trim.ToUpper & " [ " & Me.RemarkDescription & " ]"
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message)
        End Try
    End Sub

End Class
