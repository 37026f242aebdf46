''' <summary>
''' Carries the "ROP" field of the source recordset forward into a result line. Each bar shows the
''' latest non-null ROP value seen so far in the pass, except that the final bar shows null when its
''' own ROP is null. MyBase.Calculate runs first; the field is then filled and cached in
''' CalculateFields, so partial-records calls recompute only the last bar.
''' </summary>
Public Class TechnicalROP
    Inherits Technical

    Public Const ROP_STRING As String = "ROP"

    Public Sub New()
        Name = "Return of Probability"
        Symbol = ROP_STRING
        Group = GroupTypes.eFin

        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim lsTmp As LineSerie
        lsTmp = New LineSerie(ROP_STRING, System.Drawing.ColorTranslator.FromHtml("#E3E9FD"))
        lsTmp.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(lsTmp)

        LineSize = TechnicalAnalysis.Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "Return of Probability"

        TickVisibled = False
        CreateOnActivePanel = False

        UsingReference = True
    End Sub

    Public Overrides Sub Calculate()

        MyBase.Calculate()

        Dim dbSource As Database
        Dim fdResult As Field
        Dim rsSource As Recordset
        Dim i, iLen As Integer
        Dim rsT As Recordset
        Dim fdROP As Field
        Dim fdInd As Integer
        Dim sLineName As String


        sLineName = ROP_STRING

        If sLineName = "" Then
            sLineName = ROP_STRING
        End If

        On Error GoTo ErrorHandler 'ignore error

        dbSource = Db
        rsSource = Rs
        ' The source recordset must contain a field named "ROP". A missing field or any later
        ' error jumps to ErrorHandler, which exits without raising anything.
        fdROP = rsSource.GetField(ROP_STRING)

        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", ROP_STRING, getOptionalString())

        iLen = dbSource.GetRecordCount

        '===== Arithmetic start Here =======
        fdInd = 0


        fdResult = Nothing

        ' In partial mode the cached field is reused, grown by one slot if a bar was appended, and
        ' only the last index is recomputed.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(sLineName) Then
            'Partial records

            fdResult = CalculateFields.Item(sLineName)

            If iLen <> fdResult.Items.Count Then
                'New record has been added
                fdResult.Items.Add(Technical.NULL_VALUE)
            End If

            fdInd = iLen - 1
        Else
            'new field value
            fdResult = New Field(sLineName, iLen)

        End If
        Dim dROPOld, dROPCurr As Double
        ' The carried value starts as null on every call. In partial mode, where only the last bar
        ' is visited, that bar therefore gets its own ROP value or null.
        dROPOld = NULL_VALUE
        For i = fdInd To iLen - 1


            dROPCurr = fdROP.GetValue(i)


            ' Example in full mode: ROP values null, 5, null, 7, null give null, 5, 5, 7, null.
            ' Leading nulls stay null, and only the last bar's null is passed through.
            If dROPCurr <> NULL_VALUE Then
                dROPOld = dROPCurr
            Else
                If i = iLen - 1 Then
                    dROPOld = NULL_VALUE
                End If
            End If

            ' The flag turns on at the first non-null output and is never reset here.
            If Not IsNotNullResult AndAlso dROPOld <> NULL_VALUE Then
                IsNotNullResult = True

            End If

            fdResult.SetValue(i, dROPOld)


        Next

        rsT = New Recordset

        If Not Result Is Nothing Then
            Result.Dispose()
        End If

        rsT.AddField(fdResult)

        If CalculateFields.ContainsKey(fdResult.Fieldname) Then
            CalculateFields.Item(fdResult.Fieldname) = fdResult
        Else
            CalculateFields.Add(fdResult.Fieldname, fdResult)
        End If


        Result = rsT

        Exit Sub
ErrorHandler:
    End Sub
End Class
