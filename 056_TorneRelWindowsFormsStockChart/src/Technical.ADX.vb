Imports System.Math

''' <summary>
''' The Welles Wilder's Directional Movement System contains five indicators; ADX, DI+, DI-, DX, and ADXR. <br></br>
''' The ADX (Average Directional Movement Index) is an indicator of how much the market is trending, either up or 
''' down: the higher the ADX line, the more the market is trending and the more suitable it becomes for a trend-
''' following system. This indicator consists of two lines: DI+ and DI-, the first one being a measure of 
''' uptrend and the second one a measure of downtrend.Detailed information about this indicator and formulas can be 
''' found in Welles Wilder's book, New Concepts in Technical Trading Systems.The standard Directional Movement 
''' System draws a 14 period DI+ and a 14 period DI- in the same chart panel. ADX is also sometimes shown in the 
''' same chart panel.
''' </summary>
Public Class TechnicalADX
	Inherits TorneRel.Windows.Forms.StockChart.Technical

#Region " Constructors "
    ''' <summary>
    ''' Line series are added as ADX, DI+ and DI-, and Calculate returns its fields in the same
    ''' order.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        With Me
            .Name = "Average Directional Movement Index"
            .Symbol = ADX_STRING
            .Group = GroupTypes.Oscillator

            Dim lp As Parameter
            Dim ls As LineSerie

            ' Params
            lp = New Parameter("Periods", 14, 65500, 1, 1)
            Parameters.Add(lp)

            ' Lines
            ls = New LineSerie(ADX_STRING, ColorTranslator.FromHtml("#FFFFC0"))
            LineSeries.Add(ls)

            ls = New LineSerie(ADX_DIP_STRING, ColorTranslator.FromHtml("#C0FFC0"))
            LineSeries.Add(ls)

            ls = New LineSerie(ADX_DIN_STRING, ColorTranslator.FromHtml("#FF8080"))
            LineSeries.Add(ls)

            LineSize = LineSizes.Thin
            .CreateOnDefaultPanel = False

            .Description = "The Welles Wilder's Directional Movement System contains five indicators; ADX, DI+, DI-, DX, and ADXR." & ControlChars.NewLine & _
                "The ADX (Average Directional Movement Index) is an indicator of how much the market is trending, either up or down: the higher" & _
                " the ADX line, the more the market is trending and the more suitable it becomes for a trend-following system. This indicator " & _
                "consists of two lines: DI+ and DI-, the first one being a measure of uptrend and the second one a measure of downtrend." & _
                "Detailed information about this indicator and formulas can be found in Welles Wilder's book, New Concepts in Technical Trading" & _
                " Systems." & _
                "The standard Directional Movement System draws a 14 period DI+ and a 14 period DI- in the same chart panel. ADX is also sometimes" & _
                " shown in the same chart panel."

		End With
	End Sub
#End Region 'Constructors

#Region " Technical Strings Defined "

    Public Const ADX_STRING As String = "ADX"

    Public Const ADX_UpDMI_STRING As String = ADX_STRING & ".UpDMI"
	Public Const ADX_DnDMI_STRING As String = ADX_STRING & ".DnDMI"
    Public Const ADX_DIN_STRING As String = "DI" & "-"
    Public Const ADX_DIP_STRING As String = "DI" + "+"
    Public Const ADX_DX_STRING As String = ADX_STRING & ".DX"
    Public Const ADX_ADXF_STRING As String = ADX_STRING
	Public Const ADX_ADXR_STRING As String = ADX_STRING & ".ADXR"

#End Region 'Technical Strings Defined

#Region " Methods "

    Public Overrides Sub Calculate()
        Dim fld As New Field
        Dim tblHL(1, 1) As Double
        Dim currentDb As Database
        Dim DMIpresent As Object
        Dim DMInpresent As Object
        Dim MovUP As Object
        Dim MovDO As Object
        Dim DMIp As Object
        Dim DMIn As Object
        Dim rsAdx As New Recordset
        Dim fldADX As New Field
        Dim vSum As Object
        Dim vSump As Object
        Dim vSumn As Object
        Dim ADX As Object
        Dim DX As Object
        Dim i As Integer
        Dim period As Single
        Dim periodi As Integer
        Dim numRows As Integer
        Dim rsHLC As Recordset
        Dim resultName As String
        Dim UpDMI, DnDMI, PlusDMI, MinusDMI, DX_DnDMI, DX_DX As String
        Dim y, x, cc, D1, D2, l As Object
        Dim fldUpDMI As New Field
        Dim fldDnDMI As New Field
        Dim fldP_DMI As New Field
        Dim fldN_DMI As New Field
        Dim fldDX_DX As New Field

        UpDMI = ADX_UpDMI_STRING
        DnDMI = ADX_DnDMI_STRING
        MinusDMI = ADX_DIN_STRING
        PlusDMI = ADX_DIP_STRING
        DX_DX = ADX_DX_STRING
        ' The ADX series is written under the result name; its extra copy goes under the ADXR name.
        DX_DnDMI = ADX_ADXR_STRING

        If FieldNameResult.Length = 0 Then
            resultName = ADX_STRING
        Else
            resultName = FieldNameResult
        End If


        currentDb = Db
        rsHLC = Rs
        period = Parameters(0).Value

        numRows = currentDb.getRecordCount
        periodi = CInt(period)

        fldUpDMI.initialize(numRows, UpDMI)
        fldDnDMI.initialize(numRows, DnDMI)
        ' Variable names are swapped relative to content. fldP_DMI is named DI- and receives the
        ' down value; fldN_DMI is named DI+ and receives the up value.
        fldP_DMI.initialize(numRows, MinusDMI)
        fldN_DMI.initialize(numRows, PlusDMI)
        fldDX_DX.initialize(numRows, DX_DX)
        fld.initialize(numRows, resultName)
        rsAdx.addField(fld)
        fldADX.initialize(numRows, DX_DnDMI)

        ' With no rows, or fewer rows than Periods, Result is set to Nothing and nothing is
        ' computed.
        If numRows = 0 Or numRows < periodi Then
            Result = Nothing
            Exit Sub
        End If

        ' There is one row per pair of consecutive records. Column 0 holds the signed directional
        ' move and column 1 the true range.
        ReDim tblHL(numRows - 2, 1)

        vSum = 0
        vSump = 0
        vSumn = 0

        ' build high low matrix
        For i = 1 To numRows - 1
            ' Records are read 1-based. y is the rise in high and x the drop in low from record i
            ' to record i + 1.
            y = rsHLC.getValue("High", i + 1) - rsHLC.getValue("High", i)
            x = rsHLC.getValue("Low", i) - rsHLC.getValue("Low", i + 1)
            l = rsHLC.getValue("Close", i)
            cc = rsHLC.getValue("High", i + 1)
            D1 = rsHLC.getValue("Low", i + 1)

            ' A positive D2 is plus movement and a negative D2 is minus movement. It is zero when
            ' neither dominates or both are not positive. Example: high up 2 and low down 1 give
            ' D2 = 2.
            If y > x And y > 0 Then
                D2 = y
            ElseIf x > y And x > 0 Then
                D2 = -x
            Else
                D2 = 0
            End If

            ' Widening the later bar's high and low to the previous close gives the true range.
            ' Previous close 10, high 12 and low 11 give 2.
            If l >= cc Then
                cc = l
            End If

            If l <= D1 Then
                D1 = l
            End If

            tblHL(i - 1, 0) = D2

            tblHL(i - 1, 1) = cc - D1
        Next i
        '-----------------------

        vSum = 0
        vSump = 0
        vSumn = 0
        ADX = 0


        'standard true range
        For i = periodi - 1 To UBound(tblHL)
            ' Running sums start at zero rather than at a seeded total, so early values build up
            ' over about Periods bars.
            If tblHL(i, 0) > 0 Then
                DMIp = tblHL(i, 0)
            Else
                DMIp = 0
            End If

            ' This is a Wilder running sum: drop one Nth and add today's move. With 14 periods, a
            ' sum of 28 and a move of 3 give 29.
            DMIpresent = vSump - (vSump / periodi) + DMIp

            If tblHL(i, 0) < 0 Then
                DMIn = System.Math.Abs(tblHL(i, 0))
            Else
                DMIn = 0
            End If

            DMInpresent = vSumn - (vSumn / periodi) + DMIn

            ' DMIn is reused here to carry the true range.
            DMIn = tblHL(i, 1)

            vSum = vSum - (vSum / periodi) + DMIn
            vSump = DMIpresent
            vSumn = DMInpresent

            ' Avoids dividing by a zero true-range sum.
            If vSum > 0 Then
                MovUP = DMIpresent / vSum * 100
                MovDO = DMInpresent / vSum * 100
            Else
                MovUP = 0
                MovDO = 0
            End If

            ' Table row i describes records i + 1 and i + 2, so values land on the later record.
            fldN_DMI.setValue(i + 2, System.Math.Round(MovUP, 2))

            fldP_DMI.setValue(i + 2, System.Math.Round(MovDO, 2))

            If DMInpresent = 0 And DMIpresent = 0 Then
                DX = 0
            Else
                ' vSum cancels out, leaving |DI+ - DI-| / (DI+ + DI-) * 100. Values of 30 and 10
                ' give 50.
                DX = System.Math.Abs(((DMIpresent / vSum) - (DMInpresent / vSum)) / ((DMIpresent / vSum) + (DMInpresent / vSum))) * 100
            End If

            ' ADX is Wilder-smoothed from zero, so it rises from 0 during the first bars.
            ADX = (((ADX * (periodi - 1)) + DX) / periodi)
            rsAdx.setValue(resultName, i + 2, System.Math.Round(ADX, 2))

            fldADX.setValue(i + 2, System.Math.Round(ADX, 2))
        Next i

        currentDb.MoveFirst()

        Dim rs2 As New Recordset
        rs2.addField(rsAdx.getField(resultName))
        rs2.addField(fldN_DMI)
        rs2.addField(fldP_DMI)
        Result = rs2

    End Sub

#End Region  'Methods

End Class
