' Translates between three forms of a grid column's identity and sizes the columns. The three
' forms are row-model cell keys, ParamPriceFundAdvance member names, and header display texts.
' ColumIDColumn turns a cell key into a column index through the enum. GetNameColumnByEnum and
' GetNameEnumByColumn map member names to header texts and back, so a label changed in one must be
' changed in the other. SetArrTextColumn fills arrTextColumn with sample texts that
' SetMinColumnWidth measures into arrMinWidthColumn using PictureBox1 and m_FontName/m_FontSize,
' so it must run first. Except for ColumIDColumn, each method catches its own exceptions and logs
' them through DetectErrorMsg.
Imports System.Drawing.Printing
Imports TorneRel.Libraries.StockGridView.MZFSGridView
Imports System.Drawing.Imaging
Imports TorneRel.Libraries.WebServiceAPI
Imports Newtonsoft.Json
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.Compression
Imports TorneRel.Libraries.WebService
Imports TorneRel.Windows.Forms.Download
Imports TorneRel.Windows.Forms.ChartPanel
Imports TorneRel.Libraries.StockGridView
Imports System.Text.RegularExpressions

Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl

#Region "Method"
    ''' <summary>
    ''' The grid column of a row model's cell key ("col_nav", "col_return_1m", "colAlpha" ...).
    ''' DrawHeadTable adds one column a ParamPriceFundAdvance member in enum order, from column 1.
    ''' </summary>
    Public Function ColumIDColumn(ByVal strKey As String) As Integer
        ' Keys that start with "col_" lose 4 characters and any other key loses 3; underscores are
        ' then removed and the rest is upper-cased. Example: "col_return_1m" becomes "return_1m",
        ' then "RETURN1M". "colAlpha" becomes "ALPHA". A key shorter than 3 characters, or
        ' Nothing, throws here, and nothing in this method catches it.
        Dim strName As String = strKey.Substring(If(strKey.StartsWith("col_"), 4, 3)).Replace("_", "").ToUpper
        ' Only the six factsheet fee members have short forms. Every other member, including the
        ' Actual fees, must appear in the key as its full enum name with underscores anywhere,
        ' such as "col_frontend_fee_actual" becoming "FRONTENDFEEACTUAL".
        Select Case strName
            Case "FEFACT" : strName = "FrontendFeeFactSheet"
            Case "BAFACT" : strName = "BackendFeeFactSheet"
            Case "SWIFACT" : strName = "SwitchingInFactSheet"
            Case "SWOFACT" : strName = "SwitchingOutFactSheet"
            Case "FEEFACT" : strName = "ManagementFeeFactSheet"
            Case "TOTFACT" : strName = "TotalFeeFactSheet"
            Case Else
                ' The Return columns drop the "Per" of the member name in the key. "RETURN1M"
                ' keeps its 6-letter prefix out, takes "1M" from index 6 and becomes
                ' "ReturnPer1M". "RETURNYTD" becomes "ReturnPerYTD".
                If strName.StartsWith("RETURN") Then strName = "ReturnPer" & strName.Substring(6)
        End Select
        ' Enum.Parse ignores case, so "ALPHA" matches Alpha. It throws ArgumentException for a
        ' name that is not a member, and that exception reaches the caller. Numeric text also
        ' parses: "col_5" gives value 5 and column 6. The +1 turns a member's value into its
        ' column number, so a member with value 0 lands in column 1.
        Return CInt([Enum].Parse(GetType(ParamPriceFundAdvance), strName, True)) + 1
    End Function

    ''' <summary>
    ''' Returns the header text for a ParamPriceFundAdvance member name, matched without regard to
    ''' case. Any text that matches no member comes back unchanged.
    ''' </summary>
    Public Function GetNameColumnByEnum(ByVal strEnum As String) As String
        Try
            ' Both the input and every member name are upper-cased before comparing, so "nav",
            ' "Nav" and "NAV" all give "NAV". Cases are tested in order and the first match
            ' returns. A Nothing input throws here; the exception is logged and Nothing is
            ' returned.
            Select Case strEnum.ToUpper()
                Case ParamPriceFundAdvance.Symbol.ToString.ToUpper()
                    Return "Symbol"
                Case ParamPriceFundAdvance.AssetManagement.ToString.ToUpper()
                    Return "Asset Management"
                Case ParamPriceFundAdvance.FundType.ToString.ToUpper()
                    Return "Fund Type"
                Case ParamPriceFundAdvance.Nav.ToString.ToUpper()
                    Return "NAV"
                Case ParamPriceFundAdvance.Chg.ToString.ToUpper()
                    Return "Chg"
                Case ParamPriceFundAdvance.PChg.ToString.ToUpper()
                    Return "%Chg"
                Case ParamPriceFundAdvance.Dividend.ToString.ToUpper()
                    Return "Dividend"
                Case ParamPriceFundAdvance.RiskLevel.ToString.ToUpper()
                    Return "Risk Level"
                Case ParamPriceFundAdvance.Date.ToString.ToUpper()
                    Return "Date"
                Case ParamPriceFundAdvance.FactSheet.ToString.Trim.ToUpper()
                    Return "Fact Sheet"
                Case ParamPriceFundAdvance.ReturnPer1M.ToString.ToUpper()
                    Return "Return (%) 1M"
                Case ParamPriceFundAdvance.ReturnPer1Y.ToString.ToUpper()
                    Return "Return (%) 1Y"
                Case ParamPriceFundAdvance.ReturnPer1W.ToString.ToUpper()
                    Return "Return (%) 1W"
                Case ParamPriceFundAdvance.ReturnPer3M.ToString.ToUpper()
                    Return "Return (%) 3M"
                Case ParamPriceFundAdvance.ReturnPer6M.ToString.ToUpper()
                    Return "Return (%) 6M"
                Case ParamPriceFundAdvance.ReturnPer3Y.ToString.ToUpper()
                    Return "Return (%) 3Y"
                Case ParamPriceFundAdvance.ReturnPer5Y.ToString.ToUpper()
                    Return "Return (%) 5Y"
                Case ParamPriceFundAdvance.ReturnPer10Y.ToString.ToUpper()
                    Return "Return (%) 10Y"
                Case ParamPriceFundAdvance.ReturnPerMax.ToString.ToUpper()
                    Return "Return (%) MAX"
                Case ParamPriceFundAdvance.ReturnPerYTD.ToString.ToUpper()
                    Return "Return (%) YTD"
                Case ParamPriceFundAdvance.FrontendFeeFactSheet.ToString.ToUpper()
                    Return "Front-end Fee (Factsheet)"
                Case ParamPriceFundAdvance.BackendFeeFactSheet.ToString.ToUpper()
                    Return "Back-end Fee (Factsheet)"
                Case ParamPriceFundAdvance.SwitchingInFactSheet.ToString.ToUpper()
                    Return "Switching In (Factsheet)"
                Case ParamPriceFundAdvance.SwitchingOutFactSheet.ToString.ToUpper()
                    Return "Switching Out (Factsheet)"
                Case ParamPriceFundAdvance.ManagementFeeFactSheet.ToString.ToUpper()
                    Return "Management Fee (Factsheet)"
                Case ParamPriceFundAdvance.TotalFeeFactSheet.ToString.ToUpper()
                    Return "Total Fee (Factsheet)"
                Case ParamPriceFundAdvance.FrontendFeeActual.ToString.ToUpper()
                    Return "Front-end Fee (Actual)"
                Case ParamPriceFundAdvance.BackendFeeActual.ToString.ToUpper()
                    Return "Back-end Fee (Actual)"
                Case ParamPriceFundAdvance.SwitchingInActual.ToString.ToUpper()
                    Return "Switching In (Actual)"
                Case ParamPriceFundAdvance.SwitchingOutActual.ToString.ToUpper()
                    Return "Switching Out (Actual)"
                Case ParamPriceFundAdvance.ManagementFeeActual.ToString.ToUpper()
                    Return "Management Fee (Actual)"
                Case ParamPriceFundAdvance.TotalFeeActual.ToString.ToUpper()
                    Return "Total Fee (Actual)"
                Case ParamPriceFundAdvance.UpCapture.ToString.ToUpper()
                    Return "Up Capture YTD"
                Case ParamPriceFundAdvance.ExcessReturn.ToString.ToUpper()
                    Return "Excess Return YTD"
                Case ParamPriceFundAdvance.Skewness.ToString.ToUpper()
                    Return "Skewness YTD"
                Case ParamPriceFundAdvance.StandardDeviation.ToString.ToUpper()
                    Return "Standard Deviation YTD"
                Case ParamPriceFundAdvance.DownsideDeviation.ToString.ToUpper()
                    Return "Downside Deviation YTD"
                Case ParamPriceFundAdvance.RSquare.ToString.ToUpper()
                    Return "R-Square YTD"
                Case ParamPriceFundAdvance.Beta.ToString.ToUpper()
                    Return "Beta YTD"
                Case ParamPriceFundAdvance.DownCapture.ToString.ToUpper()
                    Return "Down Capture YTD"
                Case ParamPriceFundAdvance.PainRatio.ToString.ToUpper()
                    Return "Pain Ratio YTD"
                Case ParamPriceFundAdvance.MaximumDrawdown.ToString.ToUpper()
                    Return "Maximum Drawdown YTD"
                Case ParamPriceFundAdvance.Kurtosis.ToString.ToUpper()
                    Return "Kurtosis YTD"
                Case ParamPriceFundAdvance.ValueAtRisk.ToString.ToUpper()
                    Return "Value at Risk YTD"
                Case ParamPriceFundAdvance.SharpRatio.ToString.ToUpper()
                    Return "Sharp Ratio YTD"
                Case ParamPriceFundAdvance.SortinoRatio.ToString.ToUpper()
                    Return "Sortino Ratio YTD"
                Case ParamPriceFundAdvance.Alpha.ToString.ToUpper()
                    Return "Alpha YTD"
                Case ParamPriceFundAdvance.InformationRatio.ToString.ToUpper()
                    Return "Information Ratio YTD"
                Case ParamPriceFundAdvance.PainIndex.ToString.ToUpper()
                    Return "Pain Index YTD"
                Case ParamPriceFundAdvance.Omega.ToString.ToUpper()
                    Return "Omega YTD"
                ' FundTypeName is shown as "AIMC Category". GetNameEnumByColumn accepts that text
                ' as well as "Fund Type Name", so a header produced here maps back to
                ' FundTypeName.
                Case ParamPriceFundAdvance.FundTypeName.ToString.ToUpper()
                    Return "AIMC Category"
            End Select
        Catch ex As Exception
            ' After logging, control falls out of the Try to the final Return, so the caller still
            ' receives its own input.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
        ' Reached for unmatched names and after a logged exception. Callers cannot tell a real
        ' header from an unmatched name.
        Return strEnum
    End Function

    ''' <summary>
    ''' Inverse of GetNameColumnByEnum: it maps a header text to the member name. Unlike that
    ''' method, the comparison here is exact and case-sensitive, so "nav" does not match "NAV" and
    ''' comes back unchanged.
    ''' </summary>
    Public Function GetNameEnumByColumn(ByVal strCol As String) As String
        Try
            ' A VB string Select Case compares Nothing as an empty string, so a Nothing input
            ' matches no case and falls through to return Nothing.
            Select Case strCol
                Case "Symbol"
                    Return ParamPriceFundAdvance.Symbol.ToString
                Case "Fund Type"
                    Return ParamPriceFundAdvance.FundType.ToString
                Case "Fact Sheet"
                    Return ParamPriceFundAdvance.FactSheet.ToString
                Case "%Chg"
                    Return ParamPriceFundAdvance.PChg.ToString
                Case "Chg"
                    Return ParamPriceFundAdvance.Chg.ToString
                Case "NAV"
                    Return ParamPriceFundAdvance.Nav.ToString
                Case "Asset Management"
                    Return ParamPriceFundAdvance.AssetManagement.ToString
                Case "Return (%) 1M"
                    Return ParamPriceFundAdvance.ReturnPer1M.ToString
                Case "Return (%) 1Y"
                    Return ParamPriceFundAdvance.ReturnPer1Y.ToString
                Case "Dividend"
                    Return ParamPriceFundAdvance.Dividend.ToString
                Case "Risk Level"
                    Return ParamPriceFundAdvance.RiskLevel.ToString
                Case "Date"
                    Return ParamPriceFundAdvance.Date.ToString
                Case "Return (%) 1W"
                    Return ParamPriceFundAdvance.ReturnPer1W.ToString
                Case "Return (%) 3M"
                    Return ParamPriceFundAdvance.ReturnPer3M.ToString
                Case "Return (%) 6M"
                    Return ParamPriceFundAdvance.ReturnPer6M.ToString
                Case "Return (%) 3Y"
                    Return ParamPriceFundAdvance.ReturnPer3Y.ToString
                Case "Return (%) 5Y"
                    Return ParamPriceFundAdvance.ReturnPer5Y.ToString
                Case "Return (%) 10Y"
                    Return ParamPriceFundAdvance.ReturnPer10Y.ToString
                Case "Return (%) MAX"
                    Return ParamPriceFundAdvance.ReturnPerMax.ToString
                Case "Return (%) YTD"
                    Return ParamPriceFundAdvance.ReturnPerYTD.ToString
                Case "Front-end Fee (Factsheet)"
                    Return ParamPriceFundAdvance.FrontendFeeFactSheet.ToString
                Case "Back-end Fee (Factsheet)"
                    Return ParamPriceFundAdvance.BackendFeeFactSheet.ToString
                Case "Switching In (Factsheet)"
                    Return ParamPriceFundAdvance.SwitchingInFactSheet.ToString
                Case "Switching Out (Factsheet)"
                    Return ParamPriceFundAdvance.SwitchingOutFactSheet.ToString
                Case "Management Fee (Factsheet)"
                    Return ParamPriceFundAdvance.ManagementFeeFactSheet.ToString
                Case "Total Fee (Factsheet)"
                    Return ParamPriceFundAdvance.TotalFeeFactSheet.ToString
                Case "Front-end Fee (Actual)"
                    Return ParamPriceFundAdvance.FrontendFeeActual.ToString
                Case "Back-end Fee (Actual)"
                    Return ParamPriceFundAdvance.BackendFeeActual.ToString
                Case "Switching In (Actual)"
                    Return ParamPriceFundAdvance.SwitchingInActual.ToString
                Case "Switching Out (Actual)"
                    Return ParamPriceFundAdvance.SwitchingOutActual.ToString
                Case "Management Fee (Actual)"
                    Return ParamPriceFundAdvance.ManagementFeeActual.ToString
                Case "Total Fee (Actual)"
                    Return ParamPriceFundAdvance.TotalFeeActual.ToString
                Case "Up Capture YTD"
                    Return ParamPriceFundAdvance.UpCapture.ToString
                Case "Excess Return YTD"
                    Return ParamPriceFundAdvance.ExcessReturn.ToString
                Case "Skewness YTD"
                    Return ParamPriceFundAdvance.Skewness.ToString
                Case "Standard Deviation YTD"
                    Return ParamPriceFundAdvance.StandardDeviation.ToString
                Case "Downside Deviation YTD"
                    Return ParamPriceFundAdvance.DownsideDeviation.ToString
                Case "R-Square YTD"
                    Return ParamPriceFundAdvance.RSquare.ToString
                Case "Beta YTD"
                    Return ParamPriceFundAdvance.Beta.ToString
                Case "Down Capture YTD"
                    Return ParamPriceFundAdvance.DownCapture.ToString
                Case "Pain Ratio YTD"
                    Return ParamPriceFundAdvance.PainRatio.ToString
                Case "Maximum Drawdown YTD"
                    Return ParamPriceFundAdvance.MaximumDrawdown.ToString
                Case "Kurtosis YTD"
                    Return ParamPriceFundAdvance.Kurtosis.ToString
                Case "Value at Risk YTD"
                    Return ParamPriceFundAdvance.ValueAtRisk.ToString
                Case "Sharp Ratio YTD"
                    Return ParamPriceFundAdvance.SharpRatio.ToString
                Case "Sortino Ratio YTD"
                    Return ParamPriceFundAdvance.SortinoRatio.ToString
                Case "Alpha YTD"
                    Return ParamPriceFundAdvance.Alpha.ToString
                Case "Information Ratio YTD"
                    Return ParamPriceFundAdvance.InformationRatio.ToString
                Case "Pain Index YTD"
                    Return ParamPriceFundAdvance.PainIndex.ToString
                Case "Omega YTD"
                    Return ParamPriceFundAdvance.Omega.ToString
                ' Two header spellings lead to the same member. The display side emits only "AIMC
                ' Category"; "Fund Type Name" is also accepted here.
                Case "Fund Type Name", "AIMC Category"
                    Return ParamPriceFundAdvance.FundTypeName.ToString
            End Select
        Catch ex As Exception
            ' As in GetNameColumnByEnum, a logged exception still ends with the input being
            ' returned below.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
        ' Text that matches no header, including a member name that is already in enum form, is
        ' returned as given.
        Return strCol
    End Function


    ''' <summary>
    ''' Fills the first 11 entries of arrTextColumn with sample strings whose drawn width sets each
    ''' column's minimum. SetMinColumnWidth reads these entries, so this method must run before it.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            ' The 'x' padding around a word, and the digits, separators and colons in the numeric
            ' samples, make the measured string as wide as the widest value the column should fit.
            ' Lengthening a sample widens its column.
            Me.arrTextColumn(0) = "xxxxxSymbolxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxxx"
            Me.arrTextColumn(1) = "xxFundTypexx"
            Me.arrTextColumn(2) = "x0,000.00x"
            Me.arrTextColumn(3) = "00.0000"
            Me.arrTextColumn(4) = "00.0000"
            Me.arrTextColumn(5) = "00.0000"
            Me.arrTextColumn(6) = "00.0000"
            Me.arrTextColumn(7) = "000.0000"
            Me.arrTextColumn(8) = "0,000,000"
            Me.arrTextColumn(9) = "00:00:00"
            Me.arrTextColumn(10) = "examplefunds"
        Catch ex As Exception
            ' If arrTextColumn has fewer than 11 slots, the first out-of-range assignment throws
            ' and is logged here. The entries already written stay set.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Measures each sample text in the configured font and stores its rounded pixel width as that
    ''' column's minimum.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim gr As Graphics = Nothing
        Dim f As Font = Nothing
        Try
            Dim SizeIn100 As New SizeF()
            ' The Graphics object comes from PictureBox1's window handle, so widths are measured
            ' for that control's device. Reading Handle creates the handle if it does not exist
            ' yet.
            gr = Graphics.FromHwnd(Me.PictureBox1.Handle)

            ' The size is taken in points. A size of zero or less, or any other Font constructor
            ' failure, is logged below and leaves every minimum width unchanged.
            f = New Font(m_FontName, m_FontSize)

            ' The loop bound comes from arrMinWidthColumn, so arrTextColumn must be at least as
            ' long. Otherwise the first missing index throws, widths from earlier indexes are kept
            ' and the rest keep their old values.
            For i As Integer = 0 To UBound(Me.arrMinWidthColumn)
                SizeIn100 = gr.MeasureString(Me.arrTextColumn(i), f)
                ' Math.Round rounds halves to even by default, so a width of 72.5 becomes 72 and
                ' 73.5 becomes 74. Other fractions round to the nearest whole pixel.
                Me.arrMinWidthColumn(i) = Math.Round(SizeIn100.Width)
            Next

        Catch ex As Exception
            ' A failure partway through is only logged. The Finally block still releases the font
            ' and the Graphics object.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            ' Remember to dispose of objects that are IDisposable
            If f IsNot Nothing Then f.Dispose()
            ' The Nothing check covers a failure in Graphics.FromHwnd, which leaves gr unassigned.
            ' Disposing here releases the device context even when measuring threw.
            If gr IsNot Nothing Then gr.Dispose()
        End Try
    End Sub
#End Region

End Class
