' Defines the Average Price series, which reports each record's Avg value and derives one from
' Value, Volume, Low and High when Avg is 0 or -900000000.0. Calculate writes each derived value
' back into the source Recordset's Avg column as well as into its own result field. It then
' publishes the field as Result and caches it in CalculateFields under AVG, rebuilding all rows
' or, in partial mode, only the newest.
Imports System.Drawing

Public Class TechnicalAVGPrice
    Inherits Technical

    Public Const AVG_STRING As String = "AVG"

    Public Sub New()
        Name = "Average Price"
        Symbol = AVG_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim S1 As New LineSerie(AVG_STRING, Color.BurlyWood)
        LineSeries.Add(S1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True
        Description = "The Average Price is the average of the Value/Volume of a bar. It can be used to smooth an indicator that normally takes just the closing price as input."
        SupportOverlays = True
        isOverlaysOnly = False
        UsingPRSTFEX = True
    End Sub

    ''' <summary>
    ''' Unlike TechnicalADV and TechnicalBasis, this method does not call MyBase.Calculate first.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim key As String = AVG_STRING

        On Error GoTo DefaultError

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs

        Dim total As Integer = CInt(Db.GetRecordCount())

        LineSeries(0).DisplayName = String.Format(".{0} {1}", AVG_STRING, getOptionalString())
        Dim startAt As Integer = 0

        Dim field As Field = Nothing
        ' Partial mode reuses the cached field, appends one placeholder when its length differs
        ' from the record count, and recomputes only the last index.
        If (CalculateMode = CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(key) Then
            field = CalculateFields.Item(key)
            If total <> field.Items.Count() Then
                field.Items.Add(CStr(NULL_VALUE))
            End If
            startAt = total - 1
        Else
            field = New Field(key, total)
        End If

        Dim Avg_Price As Double
        For I As Integer = startAt To total - 1
            ' Refreshes row I's average in the Recordset before reading it, so the fallback below
            ' applies only when the refresh still leaves 0 or -900000000.0.
            Rs.UpdateAvgValue(I)
            Avg_Price = Rs.GetField("Avg").GetValue(I)
            If Avg_Price = 0 OrElse Avg_Price = -900000000.0 Then
                ' For example, Value 5000 and Volume 100 give 5000 * 10 / 100 = 500. Volume 0
                ' gives Infinity, which the range check below replaces, or NaN when Value is also
                ' 0, which the check also replaces.
                Avg_Price = Rs.GetField("Value").GetValue(I) * 10 / Rs.GetField("Volume").GetValue(I)
                ' A derived price outside the bar's Low-High range is replaced by the midpoint;
                ' e.g. Low 10 and High 12 give 11.
                If Not (Avg_Price >= Rs.GetField("Low").GetValue(I) AndAlso Avg_Price <= Rs.GetField("High").GetValue(I)) Then
                    Avg_Price = (Rs.GetField("Low").GetValue(I) + Rs.GetField("High").GetValue(I)) / 2
                End If
                ' Writes into the shared source field, so later reads of Avg for this row get the
                ' derived price.
                Rs.GetField("Avg").SetValue(I, Avg_Price)
            End If

            If Not IsNotNullResult AndAlso Avg_Price <> NULL_VALUE Then
                IsNotNullResult = True
            End If
            field.SetValue(I, Avg_Price)
        Next

        Dim Rst As Recordset = New Recordset()

        If Result IsNot Nothing Then
            Result.Dispose()
        End If
        Rst.AddField(field)
        If CalculateFields.ContainsKey(field.Fieldname) Then
            CalculateFields.Item(field.Fieldname) = field
        Else
            CalculateFields.Add(field.Fieldname, field)
        End If

        Result = Rst
        Exit Sub
DefaultError:
        Err.Raise(1105, "General.AvgPrice.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
