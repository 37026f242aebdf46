''' <summary>
''' Fills WinForms ListView controls for the news window. Column headers come from a flat argument
''' list read in triples of text, alignment and width, and they replace any existing columns.
''' ListViewDataIn inserts each item at the top so newer entries come first, skips the image when
''' the index is -1, and keeps the caller's object in Tag, while the row builders append instead. As
''' ListViewMakeRowBCS adds subitems, it sets the first subitem's Tag to "1" or "0" according to
''' whether the news ID is in the read-message list. That ID is the text before the first semicolon,
''' and the list belongs to the wcNewsBCS given to the constructor. Failures are rethrown as new
''' exceptions prefixed with the class name.
''' </summary>
Public Class clsListView
    Private RefMain As wcNewsBCS = Nothing

    Public Sub ListViewMakeColumnHeaders(ByVal lvw As ListView, _
        ByVal ParamArray header_info() As Object)
        Dim col_header As ColumnHeader '(0)-text, (1)-alignment (2)- width
        Try
            lvw.Columns.Clear()
            For i As Integer = header_info.GetLowerBound(0) To header_info.GetUpperBound(0) Step 3
                col_header = lvw.Columns.Add(DirectCast(header_info(i), String), -1, DirectCast(header_info(i + 1), HorizontalAlignment))
                col_header.Width = DirectCast(header_info(i + 2), Integer)
            Next
        Catch ex As Exception
            Throw New Exception("clsListView Sub ListViewMakeColumnHeaders " & ex.Message)
        End Try
    End Sub

    Public Function ListViewDataIn(ByVal lvw As ListView, _
                                    ByVal image_index As Integer, _
                                    ByVal item_title As String, _
                                    ByVal subitem_titles As String, _
                                    ByVal oitem As Object) As ListViewItem
        Dim lvi As ListViewItem
        Try
            If image_index = -1 Then
                lvi = lvw.Items.Insert(0, item_title)
            Else
                lvi = lvw.Items.Insert(0, item_title, image_index)
            End If
            If TypeOf (oitem) Is String Then
                lvi.Tag = oitem
            Else
                lvi.Tag = oitem
            End If
            lvi.SubItems.Add(subitem_titles)
        Catch ex As Exception
            Throw New Exception("clsListView Function ListViewDataIn " & ex.Message)
        End Try
        Return lvi
    End Function


    Public Sub ListViewMakeRow(ByVal lvw As ListView, _
        ByVal image_index As Integer, _
        ByVal item_title As String, _
        ByVal strSymbol As String, _
        ByVal ParamArray subitem_titles() As String)
        Dim lvi As ListViewItem
        Try
            lvi = lvw.Items.Add(item_title, image_index)
            lvi.Tag = strSymbol
            For i As Integer = subitem_titles.GetLowerBound(0) To subitem_titles.GetUpperBound(0)
                lvi.SubItems.Add(subitem_titles(i))
            Next
        Catch ex As Exception
            Throw New Exception("clsListView Sub ListViewMakeRow " & ex.Message)
        End Try
    End Sub
    Public Function ListViewMakeRowBCS(ByVal lvw As ListView, _
       ByVal image_index As Integer, _
       ByVal item_title As String, _
       ByVal ParamArray subitem_titles() As String) As ListViewItem
        Dim lvi As ListViewItem
        Dim NewsID As String = ""
        Try
            NewsID = item_title.Split(";"c)(0)

            lvi = lvw.Items.Add(item_title, image_index)
            For i As Integer = subitem_titles.GetLowerBound(0) To subitem_titles.GetUpperBound(0)
                lvi.SubItems.Add(subitem_titles(i))
                If RefMain.oListOfReadMsg.ChkOpenMsg(NewsID) Then
                    lvi.SubItems.Item(0).Tag = "1"
                Else
                    lvi.SubItems.Item(0).Tag = "0"
                End If
            Next
        Catch ex As Exception
            Throw New Exception("clsListView Sub ListViewMakeRow " & ex.Message)
        End Try
        Return lvi
    End Function

    Public Sub ListViewMakeForeColor(ByVal lvw As ListView, _
    ByVal image_index As Integer, ByVal ForeColor As Color)
        Try
            Dim lvi As ListViewItem
            lvi = lvw.Items(image_index)

        Catch ex As Exception
            Throw New Exception("clsListView Sub ListViewMakeForeColor " & ex.Message)
        End Try
    End Sub
    Public Sub New(Main As wcNewsBCS)
        RefMain = Main
    End Sub
End Class
