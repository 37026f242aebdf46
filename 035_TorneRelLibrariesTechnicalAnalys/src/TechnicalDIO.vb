''' <summary>
''' Produces the directional movement oscillator, DI+ minus DI- for each bar. It runs a TechnicalDX
''' instance and reads the DI+ and DI- fields from the TDIP and TDIN technicals that the DX instance
''' holds in its CalculateTechnicals. The DX instance is cached under TDX so PartialRecords runs can
''' recalculate it in place. A full run builds a fresh one with this indicator's period and disposes
''' the one it replaces along with its two children.
''' </summary>
Public Class TechnicalDIO
    Inherits Technical

    Public Const DIO_STRING As String = "DIO"
    Public Const ADX_UpDMI_STRING As String = "ADX.UpDMI"
    Public Const ADX_DnDMI_STRING As String = "ADX.DnDMI"
    ''' <summary>
    ''' These names must match the field names that the DX, DI+ and DI- technicals put in their
    ''' results.
    ''' </summary>
    Public Const ADX_DIN_STRING As String = "DI-"
    Public Const ADX_DIP_STRING As String = "DI+"
    Public Const ADX_DX_STRING As String = "DX"
    Public Const ADX_ADXF_STRING As String = "ADX"
    Public Const ADX_ADXR_STRING As String = "ADX.ADXR"
    Public Const ADX_BUY_STRING As String = "ADX.Buy"
    Public Const ADX_SELL_STRING As String = "ADX.Sell"


    ' ----------------------------------
    ' New Object Initialization 
    ' ----------------------------------
    Public Sub New()
        Name = "Directional Movement Oscillator"
        Symbol = DIO_STRING
        Group = Technical.GroupTypes.Oscillator

        ' Add Parameter 
        Dim P As New Parameter("Periods", 12, 65500, 1, 1)
        Parameters.Add(P)

        ' Add LineSerie
        Dim LS As LineSerie
        LS = New LineSerie(DIO_STRING, ColorTranslator.FromHtml("#FFFF00"))
        LineSeries.Add(LS)

        ' Define Style
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        ' Description
        Description = "The Directional movement oscillator the two lines of the DMI into a single oscillator that fluctuates above and below zero. " + vbCrLf + "A directional movement oscillator is calculated by subtracting the -DI from the +DI."

        ' PRS Features
        UsingPRSTFEX = True

    End Sub

    ' ----------------------------------
    ' Calculation
    ' ----------------------------------
    Public Overrides Sub Calculate()
        Dim fname As String
        If FieldResult Is Nothing Then
            fname = DIO_STRING
        Else
            fname = FieldResult.Fieldname
        End If

        ' Load Settings
        Dim Db As Database
        Db = Me.Db
        Dim numdays As Single = Parameters(0).Value

        ' Set Display Name
        LineSeries(0).DisplayName = String.Format(".{0} {1}", DIO_STRING, getOptionalString())

        ' Get Recordcount
        Dim NumRecords As Integer = Db.GetRecordCount()

        ' calculates the DX component of the ADX that is needed to calculate the DIO
        Dim TDX As Technical
        Dim D As Field, DIP As Field, DIN As Field
        Dim ixStart As Integer

        ' The partial path reuses the cached DX, which keeps the period set when it was built and
        ' only receives the current Db.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("TDX") Then
            ' Recalculate changed/added records only
            TDX = Me.CalculateTechnicals("TDX")
            TDX.CalculateMode = CalculationModes.PartialRecords
            TDX.Db = Me.Db
            TDX.Calculate()
            ixStart = NumRecords - 1
        Else
            ' Full recalculate
            TDX = New TechnicalDX()
            ' Passes this indicator's period to the DX calculation.
            TDX.Parameters(0).Value = numdays
            TDX.Db = Me.Db
            TDX.Calculate()

            If Me.CalculateTechnicals.ContainsKey("TDX") Then
                ' Release the DX calculation being replaced
                Dim OldDX As Technical = Me.CalculateTechnicals("TDX")
                OldDX.CalculateTechnicals("TDIP").Dispose()
                OldDX.CalculateTechnicals("TDIN").Dispose()
                OldDX.Dispose()
                Me.CalculateTechnicals("TDX") = TDX
            Else
                Me.CalculateTechnicals.Add("TDX", TDX)
            End If
            ixStart = 0
        End If

        Dim TDIP As Technical, TDIN As Technical
        Dim FDX As Field = TDX.Result.GetField(ADX_DX_STRING)
        ' Calculate on the DX must have left TDIP and TDIN in its CalculateTechnicals; both
        ' lookups depend on that.
        TDIP = TDX.CalculateTechnicals("TDIP")
        TDIN = TDX.CalculateTechnicals("TDIN")
        DIP = TDIP.Result.GetField(ADX_DIP_STRING)
        DIN = TDIN.Result.GetField(ADX_DIN_STRING)

        ' Calculate DIO
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(DIO_STRING) Then
            ' Partial mode reuses the cached output field and rewrites only the last bar;
            ' otherwise a new field covers every record from index 0.
            D = Me.CalculateFields(DIO_STRING)
            ixStart = NumRecords - 1
        Else
            D = New Field(DIO_STRING, NumRecords)
            ixStart = 0
        End If

        Dim i As Integer
        Dim diovalue As Double
        For i = ixStart To NumRecords - 1
            ' Bars where either DI is NULL_VALUE are skipped and keep the field's initial value.
            ' Otherwise DI+ 30 and DI- 18 give 12, and a negative result means DI- dominates.
            If DIP.GetValue(i) <> TechnicalDIP.NULL_VALUE AndAlso DIN.GetValue(i) <> TechnicalDIN.NULL_VALUE Then
                ' +DI  -  -DI = DIO
                diovalue = DIP.GetValue(i) - DIN.GetValue(i)
                D.SetValue(i, diovalue)
            End If
        Next

        ' Release Existing Recordset
        If Not Me.Result Is Nothing Then Me.Result.Dispose()

        ' Dataset Resulted
        Dim Rs1 As New Recordset
        Rs1.AddField(D)
        Me.UpdateFiledInfo(D)

        ' Save Field Calculated
        If Me.CalculateFields.ContainsKey(DIO_STRING) Then
            ' Caching D is what lets the next PartialRecords call take the short path.
            Me.CalculateFields(DIO_STRING) = D
        Else
            Me.CalculateFields.Add(DIO_STRING, D)
        End If

        ' Return calculation
        Me.Result = Rs1
    End Sub

End Class
