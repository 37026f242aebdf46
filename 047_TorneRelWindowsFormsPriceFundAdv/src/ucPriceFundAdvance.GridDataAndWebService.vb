' Loads advanced fund data for the symbol that is active in the grid and stores the returned
' fields on that symbol's row object. GetWebService writes the symbol into column 1 of the active
' row, raises StartGetWs and posts a JSON request to the web service without waiting for the
' reply. SetValueToList takes one key/value string pair at a time and copies it, with defaults for
' blanks, onto oPages.ActiveSymbol. Both methods work on the same oPages.ActiveSymbol, so that
' symbol must stay selected until all of its values have been stored. The bGetWs flag controls
' whether GetWebService sends a request at all.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebServiceAPI
Imports Newtonsoft.Json

Imports System.Web.Services
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.Compression


Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl

#Region " Variables "


#End Region

#Region " Grid Data "

    ''' <summary>
    ''' Stores one field on the active symbol. The key string is compared as a number against each
    ''' Case, so "4" selects the percent-change branch. Text fields that are blank or all spaces
    ''' become "-". Numeric fields that are blank become 0. A key with no matching Case changes no
    ''' field, but it still reaches SetDictColumnGetWs at the end.
    ''' </summary>
    Private Sub SetValueToList(ByVal strKey As String, ByVal strValue As String)
        Try
            With oPages.ActiveSymbol
                Select Case strKey
                    Case 0 '#Symbol
                        ' The symbol arrives encoded. After decoding, the "[sharp;]" marker is
                        ' turned back into "#" and the result is upper-cased, so "abc[sharp;]1"
                        ' becomes "ABC#1".
                        .Symbol = oEncryptDecrypt.Decode(strValue).Replace("[sharp;]", "#").ToUpper
                        ' KeySymbol maps each symbol to its grid row. If a symbol is already
                        ' present, the first row recorded for it is kept and the new row is not
                        ' added.
                        If Not oPages.ActivePage.KeySymbol.ContainsKey(.Symbol) Then
                            oPages.ActivePage.KeySymbol.Add(.Symbol, .Row)
                        End If
                    Case 1 ' FundType
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .FundType = strValue
                    Case 55 'FundTypeName
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .FundTypeName = strValue
                    Case 5 '#chg
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        ' CDbl throws on text that is not a number. The exception jumps to the
                        ' Catch, so SetDictColumnGetWs is skipped for this key.
                        .chg = CDbl(strValue)
                    Case 4 '#pchg
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .PChg = CDbl(strValue)

                    Case 17 'Dividend
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .Dividend = strValue
                        ' The flag is cleared first so it never keeps a value from an earlier
                        ' symbol. It becomes True only for "y" or "yes" in any letter case. The
                        ' "-" placeholder gives False.
                        .IsDividend = False
                        If .Dividend.ToLower = "y" OrElse .Dividend.ToLower = "yes" Then
                            .IsDividend = True
                        End If
                    Case 16 'Date :dividend date
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .Date = strValue

                    Case 7 'return1M
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .return_1m = CDbl(strValue)
                    Case 11 'Return1Y
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .return_1y = CDbl(strValue)
                    Case 3 'NAV  
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .Nav = CDbl(strValue)
                    Case 18 'RiskLevel
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .risk_level = strValue
                    Case 2 'AsstMgmtCompName
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .AssetManagement = strValue
                    Case 6
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        ' The return-percentage fields from key 6 to key 15 keep the value as
                        ' given, with "0" used for blanks. Unlike keys 3, 4, 5, 7 and 11, they are
                        ' not converted with CDbl here.
                        .ReturnPer1W = strValue
                    Case 8
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .ReturnPer3M = strValue
                    Case 9
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .ReturnPer6M = strValue
                    Case 10
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .ReturnPerYTD = strValue
                    Case 12
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .ReturnPer3Y = strValue
                    Case 13
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .ReturnPer5Y = strValue
                    Case 14
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .ReturnPer10Y = strValue
                    Case 15
                        If strValue.Trim = "" Then
                            strValue = 0
                        End If
                        .ReturnPerMax = strValue
                    Case 56
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .FactSheet = strValue
                    Case 19
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        ' Keys 19 to 24 fill the fee values labelled FactSheet, and keys 49 to 54
                        ' fill the ones labelled Actual. Both groups are text fields that default
                        ' to "-".
                        .FrontendFeeFactSheet = strValue
                    Case 20
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .BackendFeeFactSheet = strValue
                    Case 21
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .SwitchingInFactSheet = strValue
                    Case 22
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .SwitchingOutFactSheet = strValue
                    Case 23
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .ManagementFeeFactSheet = strValue
                    Case 24
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .TotalFeeFactSheet = strValue
                    Case 49
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .FrontendFeeActual = strValue
                    Case 50
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .BackendFeeActual = strValue
                    Case 51
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .SwitchingInActual = strValue
                    Case 52
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .SwitchingOutActual = strValue
                    Case 53
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .ManagementFeeActual = strValue
                    Case 54
                        If strValue.Trim = "" Then
                            strValue = "-"
                        End If
                        .TotalFeeActual = strValue
                    ' From here to key 42, only a value that is exactly empty is replaced with 0.
                    ' A value made only of spaces is stored as it is, because these cases do not
                    ' trim.
                    Case 25 'UpCapture
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .UpCapture = strValue
                    Case 26 'ExcessReturen
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .ExcessReturn = strValue
                    Case 27 'Skewness
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .Skewness = strValue
                    Case 28 'StandardDeviation
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .StandardDeviation = strValue
                    Case 29 'DownsideDeviation	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .DownsideDeviation = strValue
                    Case 30 'RSquare	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .RSquare = strValue
                    Case 31 'Beta	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .Beta = strValue
                    Case 32 'DownCapture	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .DownCapture = strValue
                    Case 33 'PainRatio	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .PainRatio = strValue
                    Case 34 'MaximumDrawdown	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .MaximumDrawdown = strValue
                    Case 35 'Kurtosis	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .Kurtosis = strValue
                    Case 36 'ValueAtRisk	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .ValueAtRisk = strValue
                    Case 37 'SharpRatio	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .SharpRatio = strValue
                    Case 38 'SortinoRatio	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .SortinoRatio = strValue
                    Case 39 'Alpha	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .Alpha = strValue
                    Case 40 'InformationRatio	
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .InformationRatio = strValue
                    Case 42 'Omega
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .Omega = strValue
                    Case 41 'PainIndex
                        If strValue = "" Then
                            strValue = 0
                        End If
                        .PainIndex = strValue
                    ' Key 45 has no assignment, so no field on the symbol changes. It still falls
                    ' through to SetDictColumnGetWs below.
                    Case 45 'symbolcountry
                    Case 46
                        ' Here the test is IsNumeric rather than empty, so any non-numeric text
                        ' becomes 0 before CDbl. For example, "-" gives a PreNav of 0 instead of
                        ' raising an exception.
                        If Not IsNumeric(strValue) Then
                            strValue = 0
                        End If
                        .PreNav = CDbl(strValue)
                    Case 43
                        ' Keys 43, 44, 47 and 48 are stored exactly as received, with no
                        ' placeholder for blank values.
                        .FullName = strValue
                    Case 44
                        .FundAsset = strValue
                    Case 47 'PorjectID
                        .Projectid = strValue
                    Case 48 'uniqueID
                        .Uniqueid = strValue
                End Select

                ' This runs after every key that did not throw, matched or not. It uses the symbol
                ' held by ActiveSymbol at that moment, which for key 0 is the newly decoded one.
                oPages.ActivePage.SetDictColumnGetWs(strKey, .Symbol)
            End With

        Catch ex As Exception
            ' The error is logged with the declaring type and the method signature. The exception
            ' is not passed on, so the caller goes on to its next pair.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

#End Region

#Region "API Data"
    ''' <summary>
    ''' Starts a fetch for Symbol on the active row. It returns at once, without raising any events,
    ''' when there is no page set or no active symbol.
    ''' </summary>
    Private Sub GetWebService(ByVal Symbol As String)
        If oPages Is Nothing Then Return
        If oPages.ActiveSymbol Is Nothing Then Return
        Try
            ' bGetWs decides whether a request is sent. It is cleared before any work, so later
            ' calls send nothing until the flag is True again. This method sets it back to True
            ' only when an exception occurs.
            If bGetWs = True Then
                bGetWs = False

                ' If column 1 of the row already holds text, the whole row is cleared first. This
                ' stops values from the previous symbol staying next to the new one.
                If oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1) <> "" Then
                    ClearGridList(oPages.ActiveSymbol.Row)
                End If
                RefreshTextMatrix(oPages.ActiveSymbol.Row, 1, Symbol)

                ' The new symbol text is drawn in the no-change color, because no price movement
                ' is known yet.
                RefreshFontColor(oPages.ActiveSymbol.Row, 1, m_NoChgColor)

                ' ActiveSymbol.Symbol is set before the event is raised, so handlers of StartGetWs
                ' already see the new symbol on the active row.
                oPages.ActiveSymbol.Symbol = Symbol
                RaiseEvent StartGetWs(Symbol, "FUND")

                ' The old parameters are removed first so nothing from an earlier request is sent
                ' with this one.
                ws2.ClearParameters()
                ' The JSON body has two properties, Param and userID. Param joins the two built
                ' strings with a pipe, so if they returned "P" and "C" the body would be
                ' {"Param":"P|C","userID":...}.
                Dim body As String = JsonConvert.SerializeObject(New With {.Param = InitialString(Symbol) & "|" & InitialColumnGetWs(Symbol), .userID = KeyAuth})
                ws2.SetRawBody(body, "application/json")
                ' This call is not awaited, so the method finishes before any response arrives.
                ' The response is handled outside this method.
                ws2.GetDataValueAsync("", "/GetPriceFundAdvance", RestSharp.Method.Post)

            End If
        Catch ex As Exception
            ' The flag is restored so that a later call can try the request again after the
            ' failure.
            bGetWs = True
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            ' EnableLoading is raised on every path that enters the Try. That includes calls where
            ' bGetWs was already False and nothing was sent. It is not raised for the two early
            ' returns above.
            RaiseEvent EnableLoading()
        End Try
    End Sub

#End Region

End Class
