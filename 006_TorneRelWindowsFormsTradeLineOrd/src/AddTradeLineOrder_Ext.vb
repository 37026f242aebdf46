''' <summary>
''' Values fix the grid column order, running from status at 0 to delete at 8.
''' </summary>
Public Enum enumTradeLineCol
    ' Trạng thái
    status = 0
    ' Tài khoản
    account = 1
    ' Mua bán
    side = 2
    ' Mã
    symbol = 3
    ' Loại lệnh
    condition = 4
    ' Giá đặt
    price = 5
    ' Khối lượng
    vol = 6
    ' Thời gian đặt
    timestamp = 7
    ' Xóa
    delete = 8
End Enum

Public Enum enumActionAddTradeLineOrder
    initialize_data = 0
    add_new = 1
    ' Other names of the callers: 069 frmTradeLineOrder, StockChart
    FirstLoad = initialize_data
    NewTradeLineOrder = add_new
End Enum
