Imports System.Windows.Forms
Imports System.Drawing
Imports System

Public Class clsListView
    Public RefMain As wcNewsBar
    'IN:ใส่ ListView และ หัวเรื่องเข้าไป
    'Release Date: 16/10/2009
    'OUT:set หัว ListViewยัดหัว column เข้าไปที่ lvw.Columns
    'PRE:-
    'POST:column ListView Header มาเรียบร้อย - กำหนดชื่อ Text ให้ Column และกำหนดความกว้างให้ Column
    'Example:Call ListViewMakeColumnHeaders(LVwListView, _
    '                                        "Time", _
    '                                       HorizontalAlignment.Left, _
    '                                      100, _
    '                                     "Asset Name", _
    '                                   HorizontalAlignment.Left, _
    '                              400, _
    '                         "Pay Amount", _
    '                    HorizontalAlignment.Right, _
    '                   120)
    'Called FORMS   : frmMain
    'CALL SUB FORMS : - 
    'CALL FUNC FORMS: - 
    'CALL SUB MODULE: -
    'CALL FUNC MODULE:
    'Memo:: ******************************************************************************************
    '      Public Sub ListViewMakeColumnHeaders(ByVal lvw As ListView, ByVal ParamArray header_info() As Object)
    'Error Condition:   
    '                   
    Public Sub ListViewMakeColumnHeaders(ByVal lvw As ListView,
    ByVal ParamArray header_info() As Object)
        Dim new_column As ColumnHeader    'header ของ listview
        Dim i As Integer
        Try
            ' Make the columns.
            lvw.Columns.Clear()
            ' header_info is read in triples of text, alignment and width, e.g. nine values give
            ' three columns. A count that is not a multiple of three fails on the missing entries.
            For i = header_info.GetLowerBound(0) To _
            header_info.GetUpperBound(0) Step 3
                ' The width -1 passed here is replaced on the next line. The columns were cleared
                ' first, so each call rebuilds the whole header.
                new_column = lvw.Columns.Add(header_info(i), -1, header_info(i + 1))
                new_column.Width = header_info(i + 2)
            Next i
        Catch ex As Exception
            Throw New Exception("clsListView Sub ListViewMakeColumnHeaders " & ex.Message)
        End Try
    End Sub
    'เพิ่มข้อมูลลง ListView
    'Release Date: 16/10/2009
    'OUT:ListViewที่เพิ่มลงตามparameter
    'PRE:
    'POST:
    'Example:Call ListViewMakeRow(LVwListView, _
    '             Format(rdrobject.Fields("relative_asset_date")), _
    '            CStr(rdrobject.Fields("asset_name")), _
    '           rdrobject.Fields("pay_amount"))
    'Called FORMS   : frmMain
    'CALL SUB FORMS : - 
    'CALL FUNC FORMS: - 
    'CALL SUB MODULE: -
    'CALL FUNC MODULE:
    'Memo:******************************************************************************************
    '      Public Function ListViewDataIn(ByVal strCategory As String, ByVal lvw As ListView, _
    '                                  ByVal image_index As Integer, ByVal item_title As String, _
    '                                 ByVal subitem_titles As String, ByVal strSymbol As String) As ListViewItem
    'Error Condition:
    '
    Public Function ListViewDataIn(ByVal strCategory As String, ByVal lvw As ListView, ByVal image_index As Integer,
                        ByVal item_title As String, ByVal subitem_titles As String, ByVal strSymbol As String) As ListViewItem
        ' Inserts the row at the top, so the newest item is always first. The third column holds
        ' the no-permission note when any ";"-separated category in strCategory is listed in
        ' RefMain.CanNotReadCategoryNews, and an empty string otherwise.
        Dim listviewitem As ListViewItem     'รายการในstub listview
        Dim strCheck As String

        Try
            'ดู News Type ว่าใช่ที่ต้องการอ่านหรือเปล่า
            strCheck = ""
            If strCategory <> "" Then
                Dim arrTemp As String() = Split(strCategory, ";")
                For intCountCategory As Integer = 0 To UBound(arrTemp)
                    ' News Type ที่ต้องการ User อ่าน
                    If RefMain.CanNotReadCategoryNews.Contains(arrTemp(intCountCategory)) Then
                        strCheck = " (" & strFixCanNotReadNews & ")"
                        Exit For
                    End If
                Next
            End If

            'first add icon
            If image_index = -1 Then
                ' An image_index of -1 means the row gets no icon.
                listviewitem = lvw.Items.Insert(0, item_title)
            Else
                listviewitem = lvw.Items.Insert(0, item_title, image_index)
            End If
            listviewitem.Tag = strSymbol

            'after add icon
            listviewitem.SubItems.Add(subitem_titles)
            listviewitem.SubItems.Add(strCheck)

        Catch ex As Exception
            Throw New Exception("clsListView Function ListViewDataIn " & ex.Message)
        End Try
        ' The returned row is the one just inserted at index 0; on failure the call throws instead
        ' of returning.
        Return listviewitem
    End Function
    'เพิ่มข้อมูลลง ListView
    'Release Date: 16/10/2009
    'OUT:ListViewที่เพิ่มลงตามparameter
    'PRE:
    'POST:
    'Example:Call ListViewMakeRow(LVwListView, _
    '             Format(rdrobject.Fields("relative_asset_date")), _
    '            CStr(rdrobject.Fields("asset_name")), _
    '           rdrobject.Fields("pay_amount"))
    'Called FORMS   : frmMain
    'CALL SUB FORMS : - 
    'CALL FUNC FORMS: - 
    'CALL SUB MODULE: -
    'CALL FUNC MODULE:
    'Memo:******************************************************************************************
    '      Public Sub ListViewMakeRow(ByVal lvw As ListView, _
    '                                  ByVal image_index As Integer, _
    '                                 ByVal item_title As String, _
    '                                ParamArray subitem_titles() As String)
    'Error Condition:
    '
    Public Sub ListViewMakeRow(ByVal strCategory As String, ByVal lvw As ListView, ByVal image_index As Integer,
                               ByVal item_title As String, ByVal strSymbol As String,
                        ByVal ParamArray subitem_titles() As String)
        ' Appends at the bottom, unlike ListViewDataIn, and image_index is passed straight through
        ' with no -1 case.
        Dim listviewitem As ListViewItem     'รายการในstub listview
        Dim i As Integer
        Dim subitem_title As String
        Dim strCheck As String

        Try
            'ดู News Type ว่าใช่ที่ต้องการอ่านหรือเปล่า
            strCheck = ""
            If strCategory <> "" Then
                Dim arrTemp As String() = Split(strCategory, ";")
                For intCountCategory As Integer = 0 To UBound(arrTemp)
                    ' News Type ที่ต้องการ User อ่าน
                    If RefMain.CanNotReadCategoryNews.Contains(arrTemp(intCountCategory)) Then
                        strCheck = " (" & strFixCanNotReadNews & ")"
                        Exit For
                    End If
                Next
            End If
            subitem_title = ""
            'first add icon
            listviewitem = lvw.Items.Add(item_title, image_index)
            listviewitem.Tag = strSymbol

            'after add icon
            For i = subitem_titles.GetLowerBound(0) To _
            subitem_titles.GetUpperBound(0)
                subitem_title = subitem_titles(i)
                listviewitem.SubItems.Add(subitem_title)
            Next i
            ' The note column follows the last value, so two titles give the columns item,
            ' title1, title2, note.
            listviewitem.SubItems.Add(strCheck)
        Catch ex As Exception
            Throw New Exception("clsListView Sub ListViewMakeRow " & ex.Message)
        End Try
    End Sub
    'เพิ่มสี่ให้แถวตามๆกัน
    'Release Date: 17/03/2009
    'OUT:''''
    'PRE:''''
    'POST:''''
    'Example:  Call ListViewMakeForeColor(lvw, ListViewItem.Count, Color.Crimson)
    'Called FORMS   : frmMain
    'CALL SUB FORMS : - 
    'CALL FUNC FORMS: - 
    'CALL SUB MODULE: -
    'CALL FUNC MODULE:
    'Memo:  Public Sub ListViewMakeForeColor(ByVal lvw As ListView, _
    '  ByVal image_index As Integer, ByVal ForeColor As Color)
    'Error Condition:
    '
    Public Sub ListViewMakeForeColor(ByVal lvw As ListView, ByVal image_index As Integer, ByVal ForeColor As Color)
        Dim newitem As ListViewItem
        Try
            ' image_index is used as the row position here, not an icon index; an out-of-range
            ' value fails with "clsListView Sub ListViewMakeForeColor".
            newitem = lvw.Items.Item(image_index)
            newitem.ForeColor = ForeColor
        Catch ex As Exception
            Throw New Exception("clsListView Sub ListViewMakeForeColor " & ex.Message)
        End Try
    End Sub

End Class
