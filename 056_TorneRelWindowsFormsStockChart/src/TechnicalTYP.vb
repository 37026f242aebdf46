' Averages each record's High, Low and Close into one typical-price series covering every record.
' Values are read by absolute index, so the cursor only keeps step and is rewound at the end.
' TechnicalCCI reads this result by the field name "TYP".
Imports System.Math

Public Class TechnicalTYP
    Inherits Technical

#Region "Local Const(s)"
    Public Const TYP_STRING = "TYP"
#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Typical Price"
        Symbol = TYP_STRING
        Group = GroupTypes.General
        Dim serie1 As LineSerie = New LineSerie(TYP_STRING, Drawing.Color.BurlyWood)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True
        Description = "A Typical Price is simply an average of one period’s high, low and close values."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldTYP As New Field
        Dim rsMain As Recordset
        Dim i As Integer
        Dim records As Integer
        Dim rstResult As New Recordset
        ' The output name is fixed to TYP_STRING and FieldNameResult is not read here, so callers
        ' can always fetch "TYP".
        Dim fieldNameTYP As String = TYP_STRING
        Dim typical As Double

        On Error GoTo EH

        dbMain = Db
        rsMain = Rs
        records = dbMain.getRecordCount
        fieldTYP.initialize(records, fieldNameTYP)
        dbMain.MoveFirst()

        For i = 1 To records
            ' For example, High 12, Low 10 and Close 11 give 11.
            typical = (rsMain.getField("High").getValue(i) + rsMain.getField("Low").getValue(i) + rsMain.getField("Close").getValue(i)) / 3
            fieldTYP.setValue(i, typical)
            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()
        rstResult.addField(fieldTYP)
        Me.Result = rstResult

        Exit Sub

EH:
        Err.Raise(1105, "General.TypicalPrice.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
