' Computes, for each bar after the first, the percent change from the previous bar's close to the
' current low. The result is stored in a field named by FieldResult or "PLPC" and cached in
' CalculateFields, so partial-records calls recompute only the newest bar.
Imports System.Drawing

Public Class TechnicalPLPC
    Inherits Technical

    Public Const PLPC_STRING As String = "PLPC"
    Public Sub New()

        Name = "Percent Low Previous Close"
        Symbol = PLPC_STRING
        Group = GroupTypes.eFin

        Dim lsTmp As LineSerie

        lsTmp = New LineSerie(PLPC_STRING, Color.BurlyWood)
        LineSeries.Add(lsTmp)

        LineSize = TechnicalAnalysis.Technical.LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "Percent change of low value with previous close"
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()

        Dim dbSource As Database
        Dim fdResult As Field
        Dim dLow, dResult, dPreClose As Double

        Dim rsSource As Recordset
        Dim i, iLen As Integer
        Dim rsT As Recordset
        Dim fdInd As Integer
        Dim sLineName As String


        If Me.FieldResult Is Nothing Then
            sLineName = PLPC_STRING
        Else
            sLineName = Me.FieldResult.Fieldname
        End If

        On Error GoTo ErrorHandler

        dbSource = Db
        rsSource = Rs

        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", PLPC_STRING, getOptionalString())

        iLen = dbSource.GetRecordCount

        '===== Arithmetic start Here =======
        fdInd = 1


        ' Check for existing field name
        fdResult = Nothing
        ' Partial mode reuses the cached field and appends a slot when a bar was added. Math.Max
        ' keeps the start index at 1 or more, so the previous close is always at a valid index.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(sLineName) AndAlso CalculateFields.Item(sLineName) IsNot Nothing Then
            'Partial records

            fdResult = CalculateFields.Item(sLineName)

            If iLen <> fdResult.Items.Count Then
                'New record has been added
                fdResult.Items.Add(Technical.NULL_VALUE.ToString)
            End If

            fdInd = Math.Max(1, iLen - 1)
        Else
            'new field value
            fdResult = New Field(sLineName, iLen)

        End If

        ' Bar 0 is left unwritten. In full mode every later bar is computed; in partial mode only
        ' the last bar is.
        For i = fdInd To iLen - 1

            dPreClose = rsSource.GetField("Close").Items(i - 1)
            dLow = rsSource.GetField("Low").Items(i)

            ' Example: a low of 97 after a close of 100 gives (-3 * 100) / 100 = -3. The value is
            ' negative whenever the low is below the previous close.
            dResult = ((dLow - dPreClose) * 100) / dPreClose

            If Not IsNotNullResult AndAlso dResult <> NULL_VALUE Then
                IsNotNullResult = True

            End If

            fdResult.SetValue(i, dResult)

        Next


        rsT = New Recordset

        If Not Result Is Nothing Then
            Result.Dispose()
        End If

        rsT.AddField(fdResult)

        ' Caching under the field name lets the next partial call pick up this field.
        If CalculateFields.ContainsKey(fdResult.Fieldname) Then
            CalculateFields.Item(fdResult.Fieldname) = fdResult
        Else
            CalculateFields.Add(fdResult.Fieldname, fdResult)
        End If


        Result = rsT


        Exit Sub
ErrorHandler:


        ' Any failure in the block above surfaces as error 1105 with a fixed message.
        Err.Raise(1105, "General.HHV.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class
