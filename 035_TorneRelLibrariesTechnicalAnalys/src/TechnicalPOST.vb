' Computes the Positive Volume Index on the source price field, which defaults to the close. The
' index starts at 1000 on the first usable record. On bars whose volume exceeds the previous
' bar's, it moves by the price's percentage change; on other bars it carries forward. Calculate
' either rebuilds the whole field or, in partial mode, reuses the cached field and recomputes only
' the last record. It then publishes the field as Result and caches it for the next call.
Imports System.Drawing

Public Class TechnicalPOST
    Inherits Technical

    ' Constant values
    Public Const POST_STRING As String = "POST"

    ' Constructor
    Sub New()
        ' **************************************************************************************************************
        ' Provide header information
        ' **************************************************************************************************************
        Name = "Positive Volume"
        Symbol = POST_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        ' **************************************************************************************************************
        ' Provide series information
        ' **************************************************************************************************************
        ' MSFT.D.POST
        Dim LineData As New LineSerie(POST_STRING, Color.BurlyWood)
        LineSeries.Add(LineData)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "The Positive Volume Index shows focus on periods when volume increases from the previous period."
        UsingPRSTFEX = True
    End Sub

    ' **************************************************************************************************************
    ' Calculate function
    ' **************************************************************************************************************
    Public Overrides Sub Calculate()
        ' **************************************************************************************************************
        ' Provide function local variables
        ' **************************************************************************************************************

        Dim oDb As Database
        Dim FPOST, FVolume As Field  ' Used for storing the output stream
        Dim POSTValue As Double
        Dim x, iRecordCount As Integer
        Dim oRs As Recordset
        Dim iStartPeriod, SI As Integer
        Dim CurrentField As Field

        Dim CurrentFieldName As String
        CurrentFieldName = POST_STRING

        ' An assigned FieldResult overrides the output name, which is also the key used to find
        ' the cached field in partial mode.
        If FieldResult Is Nothing Then
            CurrentFieldName = POST_STRING
        Else
            CurrentFieldName = FieldResult.Fieldname
        End If

        ' **************************************************************************************************************
        ' Get common fields 
        ' **************************************************************************************************************
        oDb = Me.Db
        ' FieldSource supplies the price that the percentage change is measured on; volume is
        ' always fetched separately, whatever the source.
        CurrentField = Me.FieldSource

        FVolume = GetFieldSource(SourceTypes.Volume)

        ' **************************************************************************************************************
        ' Read function paramters
        ' **************************************************************************************************************
        ' None
        ' **************************************************************************************************************
        ' Update plotter information
        ' **************************************************************************************************************
        LineSeries(0).DisplayName = String.Format(".{0} {1}", POST_STRING, getOptionalString)
        iRecordCount = oDb.GetRecordCount()

        ' **************************************************************************************************************
        ' Calculate the required data on exception enable
        ' **************************************************************************************************************
        On Error GoTo Err_
        ' Using GetStartRecord to determine the First Data Record
        iStartPeriod = GetStartRecord(CurrentField)
        SI = iStartPeriod + 1

        ' **************************************************************************************************************
        ' Perform the calculation on the output field
        ' **************************************************************************************************************
        FPOST = Nothing

        ' Partial mode needs a non-null cached field under the current name. It then computes just
        ' the last record, reading the previous value already held in the cache.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CurrentFieldName) AndAlso CalculateFields(CurrentFieldName) IsNot Nothing Then
            FPOST = CalculateFields(CurrentFieldName)

            ' A count mismatch means a new bar arrived, so one NULL slot is appended for it. Equal
            ' counts mean the last bar is recomputed in place from the unchanged value before it.
            ' Only one slot is added, so each partial call covers at most one new record.
            If iRecordCount <> FPOST.Items.Count Then
                FPOST.Items.Add(NULL_VALUE)
            End If

            SI = iRecordCount - 1
        Else
            FPOST = New Field(CurrentFieldName, iRecordCount)
            ' A full rebuild seeds the base value 1000 at the start record, and every later value
            ' is derived from it.
            FPOST.SetValue(iStartPeriod, 1000.0F)
        End If

        ' Positions inside the loop come from the database cursor, which is set here to SI and
        ' advanced by MoveNext on each pass; x only counts iterations.
        oDb.SetPosition(SI)

        For x = SI To iRecordCount - 1
            ' Example: with a previous index of 1000 and a price move from 50 to 51 on rising
            ' volume, the result is 1000 + (1 / 50) * 1000 = 1020. With flat or lower volume the
            ' index stays at 1000.
            If FVolume.GetValue(oDb.GetPosition()) > FVolume.GetValue(oDb.GetPosition() - 1) Then
                POSTValue = FPOST.GetValue(oDb.GetPosition() - 1) + (CurrentField.GetValue(oDb.GetPosition()) - CurrentField.GetValue(oDb.GetPosition() - 1)) / CurrentField.GetValue(oDb.GetPosition() - 1) * FPOST.GetValue(oDb.GetPosition() - 1)
            Else
                POSTValue = FPOST.GetValue(oDb.GetPosition() - 1)
            End If

            ' IsNotNullResult latches true on the first non-null value and is not reset here.
            If IsNotNullResult = False AndAlso POSTValue <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            FPOST.SetValue(oDb.GetPosition(), POSTValue)
            oDb.MoveNext()
        Next

        If Result IsNot Nothing Then
            Result.Dispose()
        End If
        oRs = New Recordset()
        oRs.AddField(FPOST)

        If Me.CalculateFields.ContainsKey(FPOST.Fieldname) Then
            Me.CalculateFields(FPOST.Fieldname) = FPOST
        Else : Me.CalculateFields.Add(FPOST.Fieldname, FPOST)
        End If

        Result = oRs

        Exit Sub
        ' **************************************************************************************************************
        ' Error handler
        ' **************************************************************************************************************
Err_:
        ' Do not display error message. Exception can be handled at the Source directly
        Err.Raise(1105, "Index.PositiveVolumeIndex.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
