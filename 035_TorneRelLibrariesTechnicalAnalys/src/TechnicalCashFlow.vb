' Copies fund-flow columns from the symbol's recordset into chart series, and splits two
' cost-average columns into long and short series by comparing each record with the record before
' it. Each class sets its display options in its constructor. Its Calculate override runs the base
' calculation first, then reads MyBase.Db and MyBase.Rs and fills one or two Field objects. It
' wraps them in a new Recordset assigned to Result and stores them in CalculateFields under their
' field names. In PartialRecords mode a later call reuses those cached fields and recomputes only
' the last record, so each cache key must stay equal to the field's own name.
Imports System
Imports System.Drawing

''' <summary>
''' Publishes the RealizedLocalInvestors column of the base recordset as one line series, copying
''' each record's value unchanged.
''' </summary>
Public Class TechnicalRealizedProfitInvestors
    Inherits Technical
    ''' <summary>
    ''' Used as the symbol, the line series name and the field name that Calculate caches in
    ''' CalculateFields, so renaming it also renames the cache key that partial recalculation looks
    ''' up.
    ''' </summary>
    Public Const RPC_STRING As String = "RP_C"
    Public Sub New()
        Name = "Realized Profits Local Investors (M฿)"
        Symbol = RPC_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim nLine As LineSerie
        nLine = New LineSerie(RPC_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        nLine.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(nLine)
        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False
        Description = "Realized Profits Local Investors (M฿)"
        ' Only set here, never read in this class; whatever depends on it lies outside this file.
        UsingCostAVGFundFlow = True
    End Sub

    Public Overrides Sub Calculate()
        ' The base calculation runs before Db and Rs are read below, so the method works on
        ' whatever state that call leaves behind.
        MyBase.Calculate()
        Dim idx, icount As Integer
        ' Fieldname is both the key for finding the cached output field and the name given to a
        ' freshly built one; both uses must agree for the PartialRecords path to find its cache.
        Dim Fieldname As String = RPC_STRING : If Fieldname = "" Then Fieldname = RPC_STRING
        ' From here on any runtime error, such as a failed field lookup or an index past the end
        ' of a field, jumps to Err_ and is re-raised as error 1105 with a fixed message, so the
        ' original error text is not passed on.
        On Error GoTo Err_
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs
        Dim fClose As Field
        Dim fRealizedLocalInvestors As Field = rs.GetField("RealizedLocalInvestors")
        ' The label is a leading dot, the symbol, a space, then getOptionalString(), for example
        ' ".RP_C " followed by that string.
        LineSeries(0).DisplayName = String.Format(".{0} {1}", RPC_STRING, getOptionalString())
        ' icount sets both the size of a new output field and the last index the loop visits,
        ' icount - 1.
        icount = db.GetRecordCount()
        Dim istart As Integer = 0
        fClose = Nothing
        ' Partial mode applies only when an earlier call has already cached this field; otherwise
        ' the method falls through to a full rebuild even in PartialRecords mode.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(Fieldname) Then
            fClose = CalculateFields.Item(Fieldname)
            ' When one record has been added since the last call, one placeholder item is appended
            ' so the field lines up with the database. For example, with 100 cached items and 101
            ' records, the count becomes 101 and only index 100 is computed. With equal counts
            ' nothing is appended and the last index, 99, is overwritten.
            If icount <> fClose.Items.Count Then fClose.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            ' A full rebuild allocates a field of icount items and leaves istart at 0, so every
            ' record is copied.
            fClose = New Field(Fieldname, icount)
        End If
        ' When Disabled, no values are copied, but the field is still wrapped into Result and
        ' cached below.
        If Not Disabled Then
            For idx = istart To icount - 1
                Dim Value As Double = fRealizedLocalInvestors.GetValue(idx)
                ' The flag turns True at the first copied value that is not NULL_VALUE and is
                ' never set back to False in this method, so it stays True across later partial
                ' calls.
                If IsNotNullResult = False AndAlso Value <> Technical.NULL_VALUE Then IsNotNullResult = True
                fClose.SetValue(idx, Value)
            Next
        End If
        ' The previous Result is disposed before the new recordset is assigned to it.
        Dim nrs As New Recordset : If Result IsNot Nothing Then Result.Dispose()
        nrs.AddField(fClose)
        ' The same Field object is stored back in the cache, so the next partial call appends to
        ' it instead of rebuilding it.
        If CalculateFields.ContainsKey(fClose.Fieldname) Then
            CalculateFields.Item(fClose.Fieldname) = fClose
        Else
            CalculateFields.Add(fClose.Fieldname, fClose)
        End If
        Result = nrs
        Exit Sub
Err_:
        ' Error 1105 carries a fixed source string and message, whatever the underlying failure
        ' was.
        Err.Raise(1105, "General.RPC_STRING.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
''' <summary>
''' Same copy pattern as the local-investor class, reading the RealizedProprietary column into a
''' series keyed RP_B.
''' </summary>
Public Class TechnicalRealizedProfitProp
    Inherits Technical
    Public Const RPP_STRING As String = "RP_B"
    Public Sub New()
        Name = "Realized Profits Broker (M฿)"
        Symbol = RPP_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim nLine As LineSerie
        nLine = New LineSerie(RPP_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        nLine.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(nLine)
        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False
        Description = "Realized Profits Broker (M฿)"
        UsingCostAVGFundFlow = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim idx, icount As Integer
        Dim Fieldname As String = RPP_STRING : If Fieldname = "" Then Fieldname = RPP_STRING
        On Error GoTo Err_
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs
        Dim fClose As Field
        ' Each record of RealizedProprietary is copied as is; no scaling or rounding is done here,
        ' and DecimalPlaces only sets display precision.
        Dim fRealizedProprietary As Field = rs.GetField("RealizedProprietary")
        LineSeries(0).DisplayName = String.Format(".{0} {1}", RPP_STRING, getOptionalString())
        icount = db.GetRecordCount()
        Dim istart As Integer = 0
        fClose = Nothing
        ' An existing cached RP_B field is reused in PartialRecords mode, with only its last index
        ' recomputed.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(Fieldname) Then
            fClose = CalculateFields.Item(Fieldname)
            If icount <> fClose.Items.Count Then fClose.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            fClose = New Field(Fieldname, icount)
        End If
        ' The loop runs only when not Disabled, matching the other single-series classes.
        If Not Disabled Then
            For idx = istart To icount - 1
                Dim Value As Double = fRealizedProprietary.GetValue(idx)
                If IsNotNullResult = False AndAlso Value <> Technical.NULL_VALUE Then IsNotNullResult = True
                fClose.SetValue(idx, Value)
            Next
        End If
        Dim nrs As New Recordset : If Result IsNot Nothing Then Result.Dispose()
        nrs.AddField(fClose)
        If CalculateFields.ContainsKey(fClose.Fieldname) Then
            CalculateFields.Item(fClose.Fieldname) = fClose
        Else
            CalculateFields.Add(fClose.Fieldname, fClose)
        End If
        Result = nrs
        Exit Sub
Err_:
        Err.Raise(1105, "General.RPP_STRING.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
''' <summary>
''' Publishes UnRealizedForeign as one histogram series. It enables up/down colouring with the
''' DISPLAY_COLOR_BY_ZERO mode, which the realized-profit classes do not set.
''' </summary>
Public Class TechnicalUnRealizedProfitForeign
    Inherits Technical
    Public Const URPF_STRING As String = "URP_F"
    Public Sub New()
        Name = "UnRealized Profits Foreign (M฿)"
        Symbol = URPF_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim nLine As LineSerie
        nLine = New LineSerie(URPF_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        ' The unrealized classes draw bars instead of a line, so values above and below zero can
        ' be told apart with the up/down colour settings below.
        nLine.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(nLine)
        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        Description = "UnRealized Profits Foreign (M฿)"
        UsingCostAVGFundFlow = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim idx, icount As Integer
        Dim Fieldname As String = URPF_STRING : If Fieldname = "" Then Fieldname = URPF_STRING
        On Error GoTo Err_
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs
        Dim fClose As Field
        ' The column is read from the base recordset Rs, while the record count comes from Db, so
        ' both must describe the same records for the loop bounds to hold.
        Dim fUnRealizedForeign As Field = rs.GetField("UnRealizedForeign")
        LineSeries(0).DisplayName = String.Format(".{0} {1}", URPF_STRING, getOptionalString())
        icount = db.GetRecordCount()
        Dim istart As Integer = 0
        fClose = Nothing
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(Fieldname) Then
            fClose = CalculateFields.Item(Fieldname)
            ' As in the other classes, a grown record count adds a single placeholder before the
            ' last index is recomputed.
            If icount <> fClose.Items.Count Then fClose.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            fClose = New Field(Fieldname, icount)
        End If
        If Not Disabled Then
            For idx = istart To icount - 1
                Dim Value As Double = fUnRealizedForeign.GetValue(idx)
                If IsNotNullResult = False AndAlso Value <> Technical.NULL_VALUE Then IsNotNullResult = True
                fClose.SetValue(idx, Value)
            Next
        End If
        ' The new Recordset holds only this class's single field.
        Dim nrs As New Recordset : If Result IsNot Nothing Then Result.Dispose()
        nrs.AddField(fClose)
        If CalculateFields.ContainsKey(fClose.Fieldname) Then
            CalculateFields.Item(fClose.Fieldname) = fClose
        Else
            CalculateFields.Add(fClose.Fieldname, fClose)
        End If
        Result = nrs
        Exit Sub
Err_:
        Err.Raise(1105, "General.URPF_STRING.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
''' <summary>
''' Publishes UnRealizedLocalInstitutions as a histogram series keyed URP_I, coloured by sign like
''' the foreign series.
''' </summary>
Public Class TechnicalUnRealizedProfitInstitutuions
    Inherits Technical
    Public Const URPI_STRING As String = "URP_I"
    Public Sub New()
        Name = "UnRealized Profits Institutions (M฿)"
        Symbol = URPI_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim nLine As LineSerie
        nLine = New LineSerie(URPI_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        nLine.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(nLine)
        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        Description = "UnRealized Profits Institutions (M฿)"
        UsingCostAVGFundFlow = True
    End Sub


    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim idx, icount As Integer
        Dim Fieldname As String = URPI_STRING : If Fieldname = "" Then Fieldname = URPI_STRING
        On Error GoTo Err_
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs
        Dim fClose As Field
        ' The column name here is UnRealizedLocalInstitutions, which differs from the series key
        ' URP_I.
        Dim fUnRealizedLocalInstitutions As Field = rs.GetField("UnRealizedLocalInstitutions")
        LineSeries(0).DisplayName = String.Format(".{0} {1}", URPI_STRING, getOptionalString())
        icount = db.GetRecordCount()
        Dim istart As Integer = 0
        fClose = Nothing
        ' Partial recomputation depends on the cached URP_I entry that a previous call stored at
        ' the end of this method.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(Fieldname) Then
            fClose = CalculateFields.Item(Fieldname)
            If icount <> fClose.Items.Count Then fClose.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            fClose = New Field(Fieldname, icount)
        End If
        If Not Disabled Then
            For idx = istart To icount - 1
                Dim Value As Double = fUnRealizedLocalInstitutions.GetValue(idx)
                If IsNotNullResult = False AndAlso Value <> Technical.NULL_VALUE Then IsNotNullResult = True
                fClose.SetValue(idx, Value)
            Next
        End If
        Dim nrs As New Recordset : If Result IsNot Nothing Then Result.Dispose()
        nrs.AddField(fClose)
        If CalculateFields.ContainsKey(fClose.Fieldname) Then
            CalculateFields.Item(fClose.Fieldname) = fClose
        Else
            CalculateFields.Add(fClose.Fieldname, fClose)
        End If
        Result = nrs
        Exit Sub
Err_:
        Err.Raise(1105, "General.URPI_STRING.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
''' <summary>
''' Publishes UnRealizedLocalInvestors as a histogram series keyed URP_C, coloured by sign.
''' </summary>
Public Class TechnicalUnRealizedProfitInvestors
    Inherits Technical
    Public Const URPC_STRING As String = "URP_C"
    Public Sub New()
        Name = "UnRealized Profits Local Investors (M฿)"
        Symbol = URPC_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim nLine As LineSerie
        nLine = New LineSerie(URPC_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        nLine.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(nLine)
        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        Description = "UnRealized Profits Local Investors (M฿)"
        UsingCostAVGFundFlow = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim idx, icount As Integer
        Dim Fieldname As String = URPC_STRING : If Fieldname = "" Then Fieldname = URPC_STRING
        On Error GoTo Err_
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs
        Dim fClose As Field
        ' Values are copied from UnRealizedLocalInvestors record by record; NULL_VALUE entries
        ' pass through unchanged.
        Dim fUnRealizedLocalInvestors As Field = rs.GetField("UnRealizedLocalInvestors")
        LineSeries(0).DisplayName = String.Format(".{0} {1}", URPC_STRING, getOptionalString())
        icount = db.GetRecordCount()
        Dim istart As Integer = 0
        fClose = Nothing
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(Fieldname) Then
            fClose = CalculateFields.Item(Fieldname)
            If icount <> fClose.Items.Count Then fClose.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            fClose = New Field(Fieldname, icount)
        End If
        If Not Disabled Then
            For idx = istart To icount - 1
                Dim Value As Double = fUnRealizedLocalInvestors.GetValue(idx)
                If IsNotNullResult = False AndAlso Value <> Technical.NULL_VALUE Then IsNotNullResult = True
                fClose.SetValue(idx, Value)
            Next
        End If
        Dim nrs As New Recordset : If Result IsNot Nothing Then Result.Dispose()
        nrs.AddField(fClose)
        ' Caching under URP_C lets the next PartialRecords call reuse this field.
        If CalculateFields.ContainsKey(fClose.Fieldname) Then
            CalculateFields.Item(fClose.Fieldname) = fClose
        Else
            CalculateFields.Add(fClose.Fieldname, fClose)
        End If
        Result = nrs
        Exit Sub
Err_:
        Err.Raise(1105, "General.RPC_STRING.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
''' <summary>
''' Publishes UnRealizedProprietary as a histogram series coloured by sign.
''' </summary>
Public Class TechnicalUnRealizedProfitProp
    Inherits Technical
    ''' <summary>
    ''' This constant has the same name as the one in TechnicalRealizedProfitProp but a different
    ''' value, URP_B. Each class reads its own, so this class's cache key and series name are URP_B.
    ''' </summary>
    Public Const RPP_STRING As String = "URP_B"
    Public Sub New()
        Name = "UnRealized Profits Broker (M฿)"
        Symbol = RPP_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim nLine As LineSerie
        nLine = New LineSerie(RPP_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        nLine.DisplayType = LineSerie.LineSerieTypes.Histogram
        LineSeries.Add(nLine)
        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        DisplayUpDownType = "DISPLAY_COLOR_BY_ZERO"
        Description = "UnRealized Profits Broker (M฿)"
        UsingCostAVGFundFlow = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim idx, icount As Integer
        Dim Fieldname As String = RPP_STRING : If Fieldname = "" Then Fieldname = RPP_STRING
        On Error GoTo Err_
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs
        Dim fClose As Field
        ' The UnRealizedProprietary column feeds the URP_B series.
        Dim fUnRealizedProprietary As Field = rs.GetField("UnRealizedProprietary")
        LineSeries(0).DisplayName = String.Format(".{0} {1}", RPP_STRING, getOptionalString())
        icount = db.GetRecordCount()
        Dim istart As Integer = 0
        fClose = Nothing
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(Fieldname) Then
            fClose = CalculateFields.Item(Fieldname)
            If icount <> fClose.Items.Count Then fClose.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            fClose = New Field(Fieldname, icount)
        End If
        If Not Disabled Then
            For idx = istart To icount - 1
                Dim Value As Double = fUnRealizedProprietary.GetValue(idx)
                If IsNotNullResult = False AndAlso Value <> Technical.NULL_VALUE Then IsNotNullResult = True
                fClose.SetValue(idx, Value)
            Next
        End If
        Dim nrs As New Recordset : If Result IsNot Nothing Then Result.Dispose()
        nrs.AddField(fClose)
        If CalculateFields.ContainsKey(fClose.Fieldname) Then
            CalculateFields.Item(fClose.Fieldname) = fClose
        Else
            CalculateFields.Add(fClose.Fieldname, fClose)
        End If
        Result = nrs
        Exit Sub
Err_:
        Err.Raise(1105, "General.URPP_STRING.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
''' <summary>
''' Splits the CostAVGTXIUC column into two line series on the default panel. A record's cost
''' average goes to the long series when APTXIUC rises above the previous cost average, and to the
''' short series otherwise, so at most one series has a value on any record.
''' </summary>
Public Class TechnicalCostAVGTXIUC
    Inherits Technical
    ''' <summary>
    ''' Each suffixed name serves as both the cache key and the field name for one of the two output
    ''' series, while the Symbol set below has no suffix.
    ''' </summary>
    Public Const CATXIUC_STRING_LONG As String = "COSTAVG_TXIUC_L"
    Public Const CATXIUC_STRING_SHORT As String = "COSTAVG_TXIUC_S"
    Public Sub New()
        Name = "Cost AVG TXIUC"
        Symbol = "COSTAVG_TXIUC"
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim nLine As LineSerie
        ' Series 0 must stay the long series and series 1 the short one, because Calculate sets
        ' their display names by index and adds the fields to Result in that order.
        nLine = New LineSerie(CATXIUC_STRING_LONG, ColorTranslator.FromHtml("#80CA51"))
        nLine.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(nLine)
        nLine = New LineSerie(CATXIUC_STRING_SHORT, ColorTranslator.FromHtml("#F80028"))
        nLine.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(nLine)
        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = True
        CreateOnActivePanel = False
        DecimalPlaces = 3
        Description = "Cost AVG TXIUC"
        ' This class sets UsingCostAVGFundFlowTFEX, not the UsingCostAVGFundFlow flag the
        ' single-series classes set; neither is read in this file.
        UsingCostAVGFundFlowTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim idx, icount As Integer
        On Error GoTo Err_
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs
        Dim fCostAVG As Field = rs.GetField("CostAVGTXIUC")
        ' APTXIUC is compared against the cost average; both fields are read by the same index.
        Dim fAPTXIUC As Field = rs.GetField("APTXIUC")
        Dim fProfit, fLoss As Field
        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", CATXIUC_STRING_LONG, getOptionalString())
        LineSeries.Item(1).DisplayName = String.Format(".{0} {1}", CATXIUC_STRING_SHORT, getOptionalString())
        icount = db.GetRecordCount()
        Dim istart As Integer = 0
        fProfit = Nothing
        ' The long and short fields are looked up in the cache separately, and each branch may set
        ' istart to icount - 1.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CATXIUC_STRING_LONG) Then
            fProfit = CalculateFields.Item(CATXIUC_STRING_LONG)
            If icount <> fProfit.Items.Count Then fProfit.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            fProfit = New Field(CATXIUC_STRING_LONG, icount)
        End If
        fLoss = Nothing
        ' If only the long field is cached, this branch still allocates a new short field, and
        ' istart keeps the value set for the long field.
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CATXIUC_STRING_SHORT) Then
            fLoss = CalculateFields.Item(CATXIUC_STRING_SHORT)
            If icount <> fLoss.Items.Count Then fLoss.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            fLoss = New Field(CATXIUC_STRING_SHORT, icount)
        End If
        ' Only idx - 1 of the source column is read, never a cached output value, so recomputing
        ' just the last record gives the same result as a full pass.
        For idx = istart To icount - 1
            Dim Value As Double = fCostAVG.GetValue(idx)
            If IsNotNullResult = False AndAlso Value <> Technical.NULL_VALUE Then IsNotNullResult = True
            ' The first record has no previous cost average to compare with, so both series get
            ' NULL_VALUE there.
            If idx = 0 Then
                fProfit.SetValue(idx, Technical.NULL_VALUE)
                fLoss.SetValue(idx, Technical.NULL_VALUE)
            ElseIf Value = 0.0 Then
                fLoss.SetValue(idx, Technical.NULL_VALUE)
                fProfit.SetValue(idx, Technical.NULL_VALUE)
            Else
                ' The comparison is strict. For example, with a previous cost average of 950 and a
                ' current one of 955, an APTXIUC of 960 puts 955 in the long series, while 950 or
                ' lower puts 955 in the short series.
                If fAPTXIUC.GetValue(idx) > fCostAVG.GetValue(idx - 1) Then
                    fProfit.SetValue(idx, Value)
                    fLoss.SetValue(idx, Technical.NULL_VALUE)
                Else
                    fLoss.SetValue(idx, Value)
                    fProfit.SetValue(idx, Technical.NULL_VALUE)
                End If
            End If
        Next
        ' Both fields go into one Recordset, long first, matching the order of the series in the
        ' constructor.
        Dim nrs As New Recordset : If Result IsNot Nothing Then Result.Dispose()
        nrs.AddField(fProfit)
        nrs.AddField(fLoss)
        ' Both fields are stored back under their own names so that a PartialRecords call can find
        ' either one.
        If CalculateFields.ContainsKey(fProfit.Fieldname) Then
            CalculateFields.Item(fProfit.Fieldname) = fProfit
        Else
            CalculateFields.Add(fProfit.Fieldname, fProfit)
        End If
        If CalculateFields.ContainsKey(fLoss.Fieldname) Then
            CalculateFields.Item(fLoss.Fieldname) = fLoss
        Else
            CalculateFields.Add(fLoss.Fieldname, fLoss)
        End If
        Result = nrs
        Exit Sub
Err_:
        ' Error 1105 is raised with a fixed message, whatever the failure was.
        Err.Raise(1105, "General.COSTAVG_TXIUC.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
''' <summary>
''' Same long/short split as TechnicalCostAVGTXIUC, applied to the CostAvgTXIUF and APTXIUF columns.
''' </summary>
Public Class TechnicalCostAVGTXIUF
    Inherits Technical
    Public Const CATXIUF_STRING_LONG As String = "COSTAVG_TXIUF_L"
    Public Const CATXIUF_STRING_SHORT As String = "COSTAVG_TXIUF_S"
    Public Sub New()
        Name = "Cost AVG TXIUF"
        Symbol = "COSTAVG_TXIUF"
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"
        Dim nLine As LineSerie
        nLine = New LineSerie(CATXIUF_STRING_LONG, ColorTranslator.FromHtml("#80CA51"))
        nLine.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(nLine)
        nLine = New LineSerie(CATXIUF_STRING_SHORT, ColorTranslator.FromHtml("#F80028"))
        nLine.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(nLine)
        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = True
        CreateOnActivePanel = False
        DecimalPlaces = 3
        Description = "Cost AVG TXIUF"
        UsingCostAVGFundFlowTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim idx, icount As Integer
        On Error GoTo Err_
        Dim db As Database = MyBase.Db
        Dim rs As Recordset = MyBase.Rs
        ' The column lookups here spell CostAvgTXIUF with lowercase "vg", unlike CostAVGTXIUC in
        ' the class above.
        Dim fCostAVG As Field = rs.GetField("CostAvgTXIUF")
        Dim fAPTXIUF As Field = rs.GetField("APTXIUF")
        Dim fLong, fShort As Field
        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", CATXIUF_STRING_LONG, getOptionalString())
        LineSeries.Item(1).DisplayName = String.Format(".{0} {1}", CATXIUF_STRING_SHORT, getOptionalString())
        icount = db.GetRecordCount()
        Dim istart As Integer = 0
        fLong = Nothing
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CATXIUF_STRING_LONG) Then
            fLong = CalculateFields.Item(CATXIUF_STRING_LONG)
            If icount <> fLong.Items.Count Then fLong.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            fLong = New Field(CATXIUF_STRING_LONG, icount)
        End If
        fShort = Nothing
        If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CATXIUF_STRING_SHORT) Then
            fShort = CalculateFields.Item(CATXIUF_STRING_SHORT)
            If icount <> fShort.Items.Count Then fShort.Items.Add(CStr(Technical.NULL_VALUE))
            istart = icount - 1
        Else
            fShort = New Field(CATXIUF_STRING_SHORT, icount)
        End If
        ' Each record from istart onward gets a value in at most one of the two series.
        For idx = istart To icount - 1
            Dim Value As Double = fCostAVG.GetValue(idx)
            If IsNotNullResult = False AndAlso Value <> Technical.NULL_VALUE Then IsNotNullResult = True
            If idx = 0 Then
                fLong.SetValue(idx, Technical.NULL_VALUE)
                fShort.SetValue(idx, Technical.NULL_VALUE)
            ElseIf Value = 0 Then
                fShort.SetValue(idx, Technical.NULL_VALUE)
                fLong.SetValue(idx, Technical.NULL_VALUE)
            Else
                ' Equality with the previous cost average counts as short, because only a strictly
                ' greater APTXIUF selects the long series.
                If fAPTXIUF.GetValue(idx) > fCostAVG.GetValue(idx - 1) Then
                    fLong.SetValue(idx, Value)
                    fShort.SetValue(idx, Technical.NULL_VALUE)
                Else
                    fShort.SetValue(idx, Value)
                    fLong.SetValue(idx, Technical.NULL_VALUE)
                End If
            End If
        Next
        ' The fields are added long then short, matching LineSeries indexes 0 and 1.
        Dim nrs As New Recordset : If Result IsNot Nothing Then Result.Dispose()
        nrs.AddField(fLong)
        nrs.AddField(fShort)
        If CalculateFields.ContainsKey(fLong.Fieldname) Then
            CalculateFields.Item(fLong.Fieldname) = fLong
        Else
            CalculateFields.Add(fLong.Fieldname, fLong)
        End If
        If CalculateFields.ContainsKey(fShort.Fieldname) Then
            CalculateFields.Item(fShort.Fieldname) = fShort
        Else
            CalculateFields.Add(fShort.Fieldname, fShort)
        End If
        Result = nrs
        Exit Sub
Err_:
        ' All failures in this method surface as error 1105 with this fixed source string.
        Err.Raise(1105, "General.CostAVGTXIUF.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
