' Computes a weighted close for every record, averaging High, Low and Close with the Close counted
' twice. Values are read by absolute index, while the cursor is stepped alongside and rewound at
' the end. The output field takes FieldNameResult, or "WC" when that is empty.
Imports System.Math

Public Class TechnicalWC
    Inherits Technical

#Region "Local Const(s)"

    Public Const WC_STRING = "WC"

#End Region

#Region "Constructors"

    Public Sub New()
        Name = "Weighted Close"
        Symbol = WC_STRING
        Group = GroupTypes.General
        Dim serie1 As LineSerie = New LineSerie(WC_STRING, Drawing.Color.DarkGoldenrod)
        LineSeries.Add(serie1)
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True
        Description = "Weighted Close is an average of each day’s open, high, low, and close, where more weight is placed on the close."
    End Sub

#End Region

#Region "Calculate Implementation"

    Public Overrides Sub Calculate()

        Dim dbMain As Database
        Dim fieldWC As New Field
        Dim rsMain As Recordset
        Dim i As Integer
        Dim records As Integer
        Dim rstResult As New Recordset
        Dim fieldNameWC As String
        Dim wCloseValue As Double

        On Error GoTo EH

        If FieldNameResult.Length = 0 Then
            fieldNameWC = WC_STRING
        Else
            fieldNameWC = FieldNameResult
        End If

        dbMain = Db
        rsMain = Rs
        records = dbMain.getRecordCount
        fieldWC.initialize(records, fieldNameWC)

        dbMain.MoveFirst()
        For i = 1 To records
            ' Weights are 1, 1 and 2 over 4. For example, High 12, Low 10 and Close 11.5 give (12
            ' + 10 + 23) / 4 = 11.25.
            wCloseValue = (rsMain.getField("High").getValue(i) + rsMain.getField("Low").getValue(i) + rsMain.getField("Close").getValue(i) * 2) / 4
            fieldWC.setValue(i, wCloseValue)
            dbMain.MoveNext()
        Next
        dbMain.MoveFirst()
        rstResult.addField(fieldWC)
        Me.Result = rstResult
        Exit Sub

EH:
        Err.Raise(1105, "General.WeightedClose.UnexpectedError", "An unexpected error has occured")

    End Sub

#End Region

End Class
