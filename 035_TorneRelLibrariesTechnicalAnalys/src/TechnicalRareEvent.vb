#Region "Exclusive"

''' <summary>
''' Exclusive.
''' </summary>
Public Class TechnicalExclusive
    Inherits Technical

    Public Const EXCLUSIVE_STRING As String = "Exclusive"

    ''' <summary>
    ''' Registers a dash-dot label series shown as a down arrow with label text E. The series is
    ''' overlay-only and flagged with UsingNews.
    ''' </summary>
    Public Sub New()
        Me.Name = EXCLUSIVE_STRING
        Me.Symbol = "EXCLUSIVE"
        Me.Group = Technical.GroupTypes.eFin
        Me.LabelName = "E"

        Dim tmpLs1 As LineSerie
        tmpLs1 = New LineSerie(EXCLUSIVE_STRING, System.Drawing.ColorTranslator.FromHtml("#FF8000"))
        tmpLs1.DisplayType = LineSerie.LineSerieTypes.Label
        tmpLs1.LineStyle = Technical.LineStyles.DashDot
        LineSeries.Add(tmpLs1)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = True
        Description = EXCLUSIVE_STRING
        TickVisibled = False
        CreateOnActivePanel = False

        SupportOverlays = True
        isOverlaysOnly = True 'Chi ve Overlays
        LabelType = Technical.LabelTypes.DownArrow
        UsingNews = True
    End Sub

    ''' <summary>
    ''' Marks each record whose Exclusive source value is not NULL_VALUE with that record's Close
    ''' price, and leaves every other record as NULL_VALUE. For example, an event on a bar closing
    ''' at 25.4 yields 25.4 there.
    ''' </summary>
    Public Overrides Sub Calculate()
        ' MyBase.Calculate runs before On Error is set, so its exceptions reach the caller.
        ' Any later error jumps to ErrHandler, which raises it to the caller.
        MyBase.Calculate()
        Dim sResultName As String = EXCLUSIVE_STRING
        If sResultName = "" Then sResultName = EXCLUSIVE_STRING

        On Error GoTo ErrHandler
        Dim objDb As Database = Db
        Dim objRs As Recordset = Rs
        ' Rs is expected to contain a field named Exclusive as well as a Close field.
        Dim objFSource As Field = objRs.GetField(EXCLUSIVE_STRING)
        LineSeries(0).DisplayName = String.Format(".{0} {1}", EXCLUSIVE_STRING, getOptionalString())
        Dim iRecordCount, iStartIndex As Integer
        iRecordCount = objDb.GetRecordCount
        iStartIndex = 0
        Dim objResultField As Field = Nothing
        ' In PartialRecords mode a cached result field gets one NULL_VALUE slot when the record
        ' count changed, and only the last record is recomputed. Otherwise a new field is filled
        ' from index 0.
        If CalculateMode = Technical.CalculationModes.PartialRecords Then
            If CalculateFields.ContainsKey(sResultName) Then
                objResultField = CalculateFields(sResultName)
                If iRecordCount <> objResultField.Items.Count Then
                    objResultField.Items.Add(Technical.NULL_VALUE)
                End If
                iStartIndex = iRecordCount - 1
            Else
                objResultField = New Field(sResultName, iRecordCount)
            End If
        Else
            objResultField = New Field(sResultName, iRecordCount)
        End If
        Dim i As Integer
        For i = iStartIndex To iRecordCount - 1
            Dim dbValue As Double = objFSource.GetValue(i)
            ' Only whether the source value is NULL_VALUE matters; a present value is replaced by
            ' the close.
            If dbValue <> Technical.NULL_VALUE Then dbValue = objRs.GetField("Close").Items(i)

            If Not Me.IsNotNullResult AndAlso dbValue <> Technical.NULL_VALUE Then Me.IsNotNullResult = True
            objResultField.SetValue(i, dbValue)
        Next

        Dim objResult As Recordset = New Recordset
        ' The previous Result is disposed and replaced, and the result field is stored in
        ' CalculateFields under its name so the next partial call finds it.
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        objResult.AddField(objResultField)
        If Me.CalculateFields.ContainsKey(objResultField.Fieldname) Then
            Me.CalculateFields(objResultField.Fieldname) = objResultField
        Else
            Me.CalculateFields.Add(objResultField.Fieldname, objResultField)
        End If
        Me.Result = objResult
        Exit Sub
' Errors raised after On Error land here and are raised again to the caller.
ErrHandler:
        Throw Err.GetException()

    End Sub
End Class

#End Region

#Region "Hotnews"

''' <summary>
''' Hotnews.
''' </summary>
Public Class TechnicalHotnews
    Inherits Technical

    Public Const HOTNEWS_STRING As String = "Hotnews"

    ''' <summary>
    ''' Set up like Exclusive, except that it reads the Hotnews field, draws a rounded-rectangle
    ''' label and uses the label text Hot.
    ''' </summary>
    Public Sub New()
        Me.Name = HOTNEWS_STRING
        Me.Symbol = "HOTNEWS"
        Me.Group = Technical.GroupTypes.eFin
        Me.LabelName = "Hot"

        Dim tmpLs1 As LineSerie
        tmpLs1 = New LineSerie(HOTNEWS_STRING, System.Drawing.ColorTranslator.FromHtml("#FF0000"))
        tmpLs1.DisplayType = LineSerie.LineSerieTypes.Label
        tmpLs1.LineStyle = Technical.LineStyles.DashDot
        LineSeries.Add(tmpLs1)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = True
        Description = HOTNEWS_STRING
        TickVisibled = False
        CreateOnActivePanel = False

        SupportOverlays = True
        isOverlaysOnly = True 'Chi ve Overlays
        LabelType = Technical.LabelTypes.RoundRect
        UsingNews = True
    End Sub

    ''' <summary>
    ''' Produces the same event-to-close mapping as TechnicalExclusive, using the Hotnews source
    ''' field.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim sResultName As String = HOTNEWS_STRING
        If sResultName = "" Then sResultName = HOTNEWS_STRING

        On Error GoTo ErrHandler
        Dim objDb As Database = Db
        Dim objRs As Recordset = Rs
        Dim objFSource As Field = objRs.GetField(HOTNEWS_STRING)
        LineSeries(0).DisplayName = String.Format(".{0} {1}", HOTNEWS_STRING, getOptionalString())
        Dim iRecordCount, iStartIndex As Integer
        iRecordCount = objDb.GetRecordCount
        iStartIndex = 0
        Dim objResultField As Field = Nothing
        ' A cached field is extended by one NULL_VALUE slot when the record count changed, and
        ' only its last record is refreshed. Full mode, or an empty cache, fills a new field from
        ' index 0.
        If CalculateMode = Technical.CalculationModes.PartialRecords Then
            If CalculateFields.ContainsKey(sResultName) Then
                objResultField = CalculateFields(sResultName)
                If iRecordCount <> objResultField.Items.Count Then
                    objResultField.Items.Add(Technical.NULL_VALUE)
                End If
                iStartIndex = iRecordCount - 1
            Else
                objResultField = New Field(sResultName, iRecordCount)
            End If
        Else
            objResultField = New Field(sResultName, iRecordCount)
        End If
        Dim i As Integer
        For i = iStartIndex To iRecordCount - 1
            Dim dbValue As Double = objFSource.GetValue(i)
            ' A record with a non-null Hotnews value takes its Close price, so the label is drawn
            ' at the close.
            If dbValue <> Technical.NULL_VALUE Then dbValue = objRs.GetField("Close").Items(i)

            If Not Me.IsNotNullResult AndAlso dbValue <> Technical.NULL_VALUE Then Me.IsNotNullResult = True
            objResultField.SetValue(i, dbValue)
        Next

        Dim objResult As Recordset = New Recordset
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        objResult.AddField(objResultField)
        If Me.CalculateFields.ContainsKey(objResultField.Fieldname) Then
            Me.CalculateFields(objResultField.Fieldname) = objResultField
        Else
            Me.CalculateFields.Add(objResultField.Fieldname, objResultField)
        End If
        Me.Result = objResult
        Exit Sub
' Errors land here and are raised again to the caller.
ErrHandler:
        Throw Err.GetException()

    End Sub
End Class

#End Region

#Region "News"

''' <summary>
''' News.
''' </summary>
Public Class TechnicalNEWS
    Inherits Technical

    Public Const NEWS_STRING As String = "News"

    ''' <summary>
    ''' Set up like Exclusive, but with an ellipse label and the text N.
    ''' </summary>
    Public Sub New()
        Me.Name = NEWS_STRING
        Me.Symbol = "NEWS"
        Me.Group = Technical.GroupTypes.eFin
        Me.LabelName = "N"

        Dim tmpLs1 As LineSerie
        tmpLs1 = New LineSerie(NEWS_STRING, System.Drawing.ColorTranslator.FromHtml("#FF04FF"))
        tmpLs1.DisplayType = LineSerie.LineSerieTypes.Label
        tmpLs1.LineStyle = Technical.LineStyles.DashDot
        LineSeries.Add(tmpLs1)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = True
        Description = NEWS_STRING
        TickVisibled = False
        CreateOnActivePanel = False

        LabelType = Technical.LabelTypes.Ellipse
        SupportOverlays = True
        isOverlaysOnly = True 'Chi ve Overlays
        UsingNews = True
    End Sub

    ''' <summary>
    ''' Maps each News event to that record's Close price like the other two event classes, and adds
    ''' a DisplayAsNullValue switch.
    ''' </summary>
    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim sResultName As String = NEWS_STRING
        If sResultName = "" Then sResultName = NEWS_STRING

        On Error GoTo ErrHandler
        Dim objDb As Database = Db
        Dim objRs As Recordset = Rs
        Dim objFSource As Field = objRs.GetField(NEWS_STRING)
        LineSeries(0).DisplayName = String.Format(".{0} {1}", NEWS_STRING, getOptionalString())
        Dim iRecordCount, iStartIndex As Integer
        iRecordCount = objDb.GetRecordCount
        iStartIndex = 0
        Dim objResultField As Field = Nothing
        If CalculateMode = Technical.CalculationModes.PartialRecords Then
            If CalculateFields.ContainsKey(sResultName) Then
                objResultField = CalculateFields(sResultName)
                If iRecordCount <> objResultField.Items.Count Then
                    objResultField.Items.Add(Technical.NULL_VALUE)
                End If
                iStartIndex = iRecordCount - 1
            Else
                objResultField = New Field(sResultName, iRecordCount)
            End If
        Else
            objResultField = New Field(sResultName, iRecordCount)
        End If
        Dim i As Integer
        For i = iStartIndex To iRecordCount - 1
            Dim dbValue As Double = objFSource.GetValue(i)
            If dbValue <> Technical.NULL_VALUE Then dbValue = objRs.GetField("Close").Items(i)

            If Not Me.IsNotNullResult AndAlso dbValue <> Technical.NULL_VALUE Then Me.IsNotNullResult = True

            ' With DisplayAsNullValue, every computed slot is written as NULL_VALUE.
            ' IsNotNullResult above still reflects the real values, so the indicator can report
            ' data while drawing nothing.
            If DisplayAsNullValue Then
                objResultField.SetValue(i, Technical.NULL_VALUE)
            Else
                objResultField.SetValue(i, dbValue)
            End If
        Next

        Dim objResult As Recordset = New Recordset
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        objResult.AddField(objResultField)
        If Me.CalculateFields.ContainsKey(objResultField.Fieldname) Then
            Me.CalculateFields(objResultField.Fieldname) = objResultField
        Else
            Me.CalculateFields.Add(objResultField.Fieldname, objResultField)
        End If
        Me.Result = objResult
        Exit Sub
' Errors land here and are raised again to the caller.
ErrHandler:
        Throw Err.GetException()

    End Sub
End Class

#End Region
