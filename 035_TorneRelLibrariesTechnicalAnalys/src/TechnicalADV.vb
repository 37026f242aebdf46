' Defines the Advances data series, which copies each record's Adv column into a cached result
' field for charting and shows missing values as 0. The constructor sets display metadata and one
' line series; Calculate either rebuilds the whole field or, in partial mode, extends the cached
' field and recomputes only the newest record, then publishes it as Result and stores it in
' CalculateFields under ADV.
Imports System.Drawing

Public Class TechnicalADV
    Inherits Technical

#Region "Constants"
    Public Const ADV_STRING As String = "ADV"
#End Region

    Public Sub New()
        Name = "Advances"
        Symbol = ADV_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim S2 As New LineSerie(ADV_STRING, ColorTranslator.FromHtml("#32DD13"))
        S2.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(S2)
        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False
        Description = "Advance shares"
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim key As String = ADV_STRING
        If key = "" Then
            key = ADV_STRING
        End If
        On Error GoTo DefaultError

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs

        Dim ADV As Field = Rs.GetField("Adv")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", ADV_STRING, getOptionalString())

        Dim total As Integer = CInt(Db.GetRecordCount())
        Dim startAt As Integer = 0

        Dim field As Field = Nothing
        ' Partial mode reuses the cached field, appends one NULL_VALUE placeholder when its length
        ' differs from the record count, and recomputes only the last index; e.g. 101 records and
        ' 100 cached items give one added item and startAt 100.
        If (CalculateMode = CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(key) Then
            field = CalculateFields.Item(key)
            If total <> field.Items.Count() Then
                field.Items.Add(CStr(NULL_VALUE))
            End If
            startAt = total - 1
        Else
            field = New Field(key, total)
        End If

        Dim d As Double
        For I As Integer = startAt To total - 1
            d = ADV.GetValue(I)
            ' Missing advances are written as 0 rather than NULL_VALUE.
            If d = NULL_VALUE Then
                d = 0
            End If
            If Not IsNotNullResult AndAlso d <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            field.SetValue(I, d)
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
        ' Any runtime error in the method is raised again as error 1105 with this source and
        ' message, so the original error's details are not passed on.
        Err.Raise(1105, "General.ADV.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
