''' <summary>
''' Divides one source series by a second, record by record, to give a relative-strength line. The
''' constructor sets both sources to Close, and the caller can change them. Calculate takes the
''' later of the two starts returned by GetStartRecord and moves the cursor there. It then writes
''' the ratio at every position up to the record count. Positions before that start keep the values
''' Field.initialize gave them.
''' </summary>
Public Class TechnicalCRS
    Inherits Technical

#Region "Local Const(s)"
    Public Const CRS_STRING = "CRS"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Compare Relative Strength"
        Symbol = CRS_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        Source2 = SourceTypes.Close
        Dim serie1 As LineSerie = New LineSerie(CRS_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Comparative Relative Strength index divides one price field by another price field."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldCRS As New Field
        Dim relativeValue As Double
        Dim currentCRS As Field
        Dim currentCRS2 As Field
        Dim i As Integer
        Dim records As Integer
        Dim rstResult As Recordset
        Dim fieldNameCRS As String
        Dim sPosition As Integer
        Dim sPosition2 As Integer
        Dim startPosition As Integer

        If FieldNameResult.Length = 0 Then
            fieldNameCRS = CRS_STRING
        Else
            fieldNameCRS = FieldNameResult
        End If

        dbMain = Db
        currentCRS = FieldSource
        currentCRS2 = FieldSource2
        sPosition = Me.GetStartRecord(currentCRS)
        sPosition2 = Me.GetStartRecord(currentCRS2)
        ' Taking the later start means both series already have values at every divided position.
        ' For example, starts 5 and 9 give 9.
        If sPosition > sPosition2 Then
            startPosition = sPosition
        Else
            startPosition = sPosition2
        End If

        records = dbMain.getRecordCount

        On Error GoTo EH

        fieldCRS.initialize(records, fieldNameCRS)

        dbMain.MoveFirst()
        ' Each MoveNext advances one record, so from position p this loop runs startPosition - p
        ' times and leaves the cursor on startPosition.
        For i = dbMain.getPosition() + 1 To startPosition
            dbMain.MoveNext()
        Next

        For i = startPosition To records
            ' The cursor position serves as the record index for both sources and the output. For
            ' example, 50 over 25 gives 2.
            relativeValue = currentCRS.getValue(dbMain.getPosition()) / currentCRS2.getValue(dbMain.getPosition)
            fieldCRS.setValue(dbMain.getPosition(), relativeValue)
            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()
        rstResult = New Recordset
        rstResult.addField(fieldCRS)
        Me.Result = rstResult
        Exit Sub

EH:
        Err.Raise(1105, "Index.ComparativeRelativeStrength.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
