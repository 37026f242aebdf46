' Publishes the percent-high and percent-low versus previous close series together as one two-line
' technical. Calculate runs or refreshes a TechnicalPHPC and a TechnicalPLPC child and caches them
' in CalculateTechnicals. It then copies their first result fields bar by bar into its own two
' fields. Both fields are stored in CalculateFields, so a partial-records call can extend them and
' refresh only the last bar.
Imports System.Drawing

Public Class TechnicalPHLPC
    Inherits Technical

    Public Const PHPC_STRING As String = "PHPC"
    Public Const PLPC_STRING As String = "PLPC"
    Public Sub New()
        'Constructor

        Name = "Percent High/Low Previous Close"
        Symbol = "PHLPC"
        Group = GroupTypes.eFin

        Dim lsTmp As LineSerie

        lsTmp = New LineSerie(PHPC_STRING, Color.Green)
        LineSeries.Add(lsTmp)

        lsTmp = New LineSerie(PLPC_STRING, Color.Red)
        LineSeries.Add(lsTmp)

        LineSize = TechnicalAnalysis.Technical.LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "Percent change of high/low value with previous close"
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        'Calculate technical



        Dim dbSource As Database
        Dim fd1Result, fd2Result As Field
        Dim rsSource As Recordset

        Dim tPHPC, tPLPC As Technical
        Dim i, iLen As Integer

        Dim rsT As Recordset
        '=============================


        Dim fdIndex As Integer
        Dim strFd1, strFd2 As String


        ' When FieldResult is set, its name is used for the high line and the same name plus
        ' "_PLPC" for the low line, which keeps the two CalculateFields keys distinct. Otherwise
        ' the constants are used.
        If Me.FieldResult Is Nothing Then
            strFd1 = PHPC_STRING
        Else
            strFd1 = Me.FieldResult.Fieldname
        End If

        If Me.FieldResult Is Nothing Then
            strFd2 = PLPC_STRING
        Else
            strFd2 = Me.FieldResult.Fieldname & "_" & PLPC_STRING
        End If

        ' Any runtime error from here on jumps to ErrorHandler, which replaces it with error 1105,
        ' so callers do not see the original error.
        On Error GoTo ErrorHandler



        dbSource = Db
        rsSource = Rs

        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", PHPC_STRING, getOptionalString())
        LineSeries.Item(1).DisplayName = String.Format(".{0} {1}", PLPC_STRING, getOptionalString())

        iLen = dbSource.GetRecordCount

        '==========================================================
        ''check for PHPC
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey(PHPC_STRING) Then

            ' A cached child is recalculated in partial mode, so only its newest value is
            ' refreshed. The else branch computes a new child fully and caches it under the same
            ' key.
            tPHPC = CalculateTechnicals.Item(PHPC_STRING)
            tPHPC.CalculateMode = CalculationModes.PartialRecords
            tPHPC.Db = Db
            tPHPC.Calculate()
        Else

            tPHPC = New TechnicalPHPC
            tPHPC.Db = dbSource
            tPHPC.Calculate()
            If CalculateTechnicals.ContainsKey(PHPC_STRING) Then
                CalculateTechnicals.Item(PHPC_STRING) = tPHPC
            Else
                CalculateTechnicals.Add(PHPC_STRING, tPHPC)
            End If

        End If

        'check PLPC
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey(PLPC_STRING) Then
            ' The low child follows the same reuse-or-create rule as the high child, under its own
            ' key.
            tPLPC = CalculateTechnicals.Item(PLPC_STRING)
            tPLPC.CalculateMode = CalculationModes.PartialRecords
            tPLPC.Db = Db
            tPLPC.Calculate()
        Else
            tPLPC = New TechnicalPLPC
            tPLPC.Db = dbSource
            tPLPC.Calculate()

            If CalculateTechnicals.ContainsKey(PLPC_STRING) Then
                CalculateTechnicals.Item(PLPC_STRING) = tPLPC
            Else
                CalculateTechnicals.Add(PLPC_STRING, tPLPC)
            End If

        End If

        '================================================================


        fdIndex = 1
        ' Check for existing field name
        fd1Result = Nothing
        ' Full mode starts copying at index 1, because each child's values start at the second
        ' bar, which needs a previous close. Partial mode narrows to the last bar and first
        ' appends a NULL_VALUE slot if a bar was added.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(strFd1) AndAlso CalculateFields.Item(strFd1) IsNot Nothing Then
            'Partial records

            fd1Result = CalculateFields.Item(strFd1)

            If iLen <> fd1Result.Items.Count Then
                'New record has been added
                fd1Result.Items.Add(Technical.NULL_VALUE)
            End If

            fdIndex = iLen - 1
        Else
            'new field value
            fd1Result = New Field(strFd1, iLen)

        End If


        ' Check for existing field name
        fd2Result = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(strFd2) AndAlso CalculateFields.Item(strFd2) IsNot Nothing Then
            'Partial records

            fd2Result = CalculateFields.Item(strFd2)

            If iLen <> fd2Result.Items.Count Then
                'New record has been added
                fd2Result.Items.Add(Technical.NULL_VALUE)
            End If

            fdIndex = iLen - 1
        Else
            'new field value
            fd2Result = New Field(strFd2, iLen)

        End If


        ' Values are copied unchanged, so the children's results must cover the same iLen bar
        ' positions as this technical's fields.
        For i = fdIndex To iLen - 1

            fd1Result.SetValue(i, tPHPC.Result.Fields(0).GetValue(i))
            fd2Result.SetValue(i, tPLPC.Result.Fields(0).GetValue(i))


        Next

        'append
        rsT = New Recordset

        If Not Result Is Nothing Then
            Result.Dispose()
        End If

        ' The high field is added first and the low field second, matching the order of the two
        ' line series.
        rsT.AddField(fd1Result)
        rsT.AddField(fd2Result)

        If CalculateFields.ContainsKey(fd1Result.Fieldname) Then
            CalculateFields.Item(fd1Result.Fieldname) = fd1Result
        Else
            CalculateFields.Add(fd1Result.Fieldname, fd1Result)
        End If

        ' Caching under Fieldname lets the next partial call find both fields under strFd1 and
        ' strFd2.
        If CalculateFields.ContainsKey(fd2Result.Fieldname) Then
            CalculateFields.Item(fd2Result.Fieldname) = fd2Result
        Else
            CalculateFields.Add(fd2Result.Fieldname, fd2Result)
        End If

        Result = rsT

        Exit Sub
ErrorHandler:


        ' The raised error carries a fixed source and description, whichever step failed.
        Err.Raise(1105, "General.HHV.UnexpectedError", "An unexpected error has occured")


    End Sub

End Class
