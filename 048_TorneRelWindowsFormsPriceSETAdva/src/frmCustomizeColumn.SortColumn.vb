''' <summary>
''' 048's part of the column dialog: its control, and the sort column and order it reads on OK.
''' </summary>
Partial Public Class frmCustomizeColumn
    Public RefMain As wcPriceSETAdvance
    Public cmbSortColumn As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public cmbOrderBy As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public cmbSymbolType As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public strSymbolGroup As String = ""
    Public pnlSortColumn As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30}

    Private Sub AddSortColumn()
        Height += pnlSortColumn.Height * 2
        cmbOrderBy.Items.AddRange(New Object() {"Ascending", "Descending"})
        cmbOrderBy.SelectedIndex = 0
        pnlSortColumn.Controls.AddRange(New Control() {New Label With {.Text = "Sort by", .AutoSize = True}, cmbSortColumn, cmbOrderBy})
        Controls.Add(pnlSortColumn)
    End Sub

    ''' <summary>
    ''' The sort choice opens on the current sort column.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        cmbSortColumn.SelectedItem = If(CurrentSortColumn = "", "Unsorted", RefMain.GetNameColumnByEnum(CurrentSortColumn))
        If cmbSortColumn.SelectedIndex < 0 AndAlso cmbSortColumn.Items.Count > 0 Then cmbSortColumn.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Levels 4 to 10 of the bids and offers are offered only where the system shows ten levels.
    ''' </summary>
    Public Function CheckIsSupportDisplay10BidOfferSET(ByVal strName As String) As Boolean
        Return Not System.Text.RegularExpressions.Regex.IsMatch(strName, "^(Bid|Off|BidVol|OffVol)([4-9]|10)$")
    End Function
End Class
