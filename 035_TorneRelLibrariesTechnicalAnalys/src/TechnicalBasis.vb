' Defines the Basis series, the difference between a record's Close and its CloseUnderly value.
' Calculate fills a result field over all rows, or in partial mode only the newest, publishes it
' as Result and caches it in CalculateFields. Any exception sets Result to Nothing instead of
' raising.
Imports System.Drawing

Public Class TechnicalBasis
    Inherits Technical

    Public Const BASIS_STRING As String = "Basis"

    Public Sub New()
        Name = BASIS_STRING
        Symbol = BASIS_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"
        Dim S2 As New LineSerie(BASIS_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        S2.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(S2)
        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "Basis."
        TickVisibled = False
        CreateOnActivePanel = False
        SupportOverlays = True
        isOverlaysOnly = False
        DecimalPlaces = 3
        UsingPRSTFEX = True
        SupportDisplayUpDownColor = False
        DisplayUpDownType = ""
        exceptUsing = False

        usingUnderlyingSymbol = True
    End Sub

    Public Overrides Sub Calculate()

        MyBase.Calculate()

        Dim key As String = BASIS_STRING
        If key = "" Then
            key = BASIS_STRING
        End If

        Try

            Dim Db As Database = Me.Db
            Dim Rs As Recordset = Me.Rs


            Dim Cu As Field = Rs.GetField("CloseUnderly")
            Dim C1 As Field = Rs.GetField("Close")

            LineSeries(0).DisplayName = String.Format(".{0} {1}", BASIS_STRING, getOptionalString())

            Dim D1 As Double
            Dim total As Integer = CInt(Db.GetRecordCount())
            Dim startAt As Integer = 0

            Dim field As Field = Nothing
            If (CalculateMode = CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(key) Then
                field = CalculateFields.Item(key)
                ' Appends one NULL_VALUE placeholder per record the cached field lacks, none when
                ' it is already as long, before recomputing only the last index.
                For i As Integer = 1 To total - field.Items.Count()
                    field.Items.Add(CStr(NULL_VALUE))
                Next
                startAt = total - 1
            Else
                field = New Field(key, total)
            End If

            Dim Cv, Cu2 As Double
            For I As Integer = startAt To total - 1
                Cv = C1.GetValue(I)
                Cu2 = Cu.GetValue(I)
                ' With both values present, basis is Close minus CloseUnderly, e.g. 1000 - 995 =
                ' 5.
                If Cv <> NULL_VALUE AndAlso Cu2 <> NULL_VALUE Then
                    D1 = Cv - Cu2
                Else
                    ' With only Close present, the value stored under LastUnderlying in
                    ' CalculateValues stands in for the missing underlying; without that key, or
                    ' without Close, the row is NULL_VALUE.
                    If Cv <> NULL_VALUE Then
                        If CalculateValues.ContainsKey("LastUnderlying") Then
                            Cu2 = CalculateValues.Item("LastUnderlying")
                            D1 = Cv - Cu2
                        Else
                            D1 = NULL_VALUE
                        End If
                    Else
                        D1 = NULL_VALUE
                    End If
                End If

                If Not IsNotNullResult AndAlso D1 <> NULL_VALUE Then
                    IsNotNullResult = True
                End If
                field.SetValue(I, D1)
            Next

            Dim Rst As New Recordset()

            If Result IsNot Nothing Then
                Result.Dispose()
            End If

            Rst.AddField(field)
            ' Among these series, only Basis passes its field to UpdateFiledInfo before caching
            ' it.
            UpdateFiledInfo(field)

            If CalculateFields.ContainsKey(field.Fieldname) Then
                CalculateFields.Item(field.Fieldname) = field
            Else
                CalculateFields.Add(field.Fieldname, field)
            End If

            Result = Rst
        Catch ex As Exception
            Result = Nothing
        End Try
    End Sub


End Class
