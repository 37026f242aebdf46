' Builds a symbol's context-menu entries and maintains the window title of a module form that
' shows market data. ModifiedOpenCompareGraph looks the symbol up in the industry, sector, SET and
' TFEX combination dictionaries and turns the result into comma-joined Compare Graph entries, each
' wired to OpenCompareGraph_Click. ModiFiedOpenWithAlertSetting shows or hides the Alert item.
' Captions flow from Controller through Deactive and TextFormChange into SetTextForm, which
' marshals onto the UI thread and adds link tags and the graph name. Setting Controller also
' copies its FeatureTypeId into FeatureTypeID, so Controller must be assigned before any caption
' code runs.
Option Explicit On

Imports System.Reflection
Imports System.Threading

Partial Public Class frmMainModule
    Inherits MasterForm

    Implements IFormModule

#Region "Inteface"


    ''' <summary>
    ''' Rebuilds the Compare Graph submenu for strSymbol. The dictionaries are tried in a fixed
    ''' order (industry, sector, SET symbol, TFEX combination), so the first match decides the
    ''' market tag tSet. If tSet is still empty after that lookup, no entries are added and the item
    ''' stays disabled. Each entry's text is a comma list, and the clicked item is passed as the
    ''' sender to OpenCompareGraph_Click.
    ''' </summary>
    Private Sub ModifiedOpenCompareGraph(ByVal strSymbol As String)
        Try
            Dim tSet = ""

            Dim TSector As String
            Dim TIndustry As String
            Dim SymbolNameSeries1 As String = ""
            Dim SymbolNameSeries2 As String = ""
            Dim TFEXSeries1 As String
            Dim TFEXSeries2 As String


            TSector = ""
            TIndustry = ""


            TFEXSeries1 = ""
            TFEXSeries2 = ""


            ' Clearing and disabling first makes every call start from an empty, inactive submenu,
            ' so entries for the previous symbol never remain. The item is enabled again only at
            ' the end, and only when at least one entry was added.
            CompareGraphWithToolStripMenuItem.DropDownItems.Clear()
            CompareGraphWithToolStripMenuItem.Enabled = False
            Try

                ' A permission value of "N" skips the lookup. tSet then stays empty, so the method
                ' exits below with the submenu still cleared and disabled.
                If GetValuePermission(FeatureType.OpenWithCompareGraph, mdiPortal.PermissionString.TEXT_ENABLE.ToString) = "N" Then
                    CompareGraphWithToolStripMenuItem.Enabled = False

                    Exit Try
                End If


                ' Industry and sector keys always map to the SET market. Only names are stored for
                ' them and the series names stay empty, so the branch further down builds
                ' index-level entries.
                If dicIndustry.ContainsKey(strSymbol) Then

                    Dim objIndustry As clsIndustry = dicIndustry.Item(strSymbol)
                    TIndustry = objIndustry.Name
                    tSet = "SET"
                ElseIf dicSector.ContainsKey(strSymbol) Then
                    Dim objSector As clsSector = dicSector.Item(strSymbol)
                    TSector = objSector.Name
                    TIndustry = objSector.IndustryName
                    tSet = "SET"
                ElseIf dicSET.ContainsKey(strSymbol) Then
                    Dim objSymbol As clsSymbol = dicSET.Item(strSymbol)
                    ' A symbol containing "-W" is paired with its base: the text before the first
                    ' "-" becomes series 1 and the full symbol becomes series 2. For example,
                    ' "ABC-W2" gives series 1 "ABC" and series 2 "ABC-W2". The base's industry and
                    ' sector are copied only when the base is itself in dicSET.
                    If InStr(strSymbol, "-W") > 0 Then
                        SymbolNameSeries1 = strSymbol.Split("-")(0)
                        SymbolNameSeries2 = strSymbol
                        If dicSET.ContainsKey(SymbolNameSeries1) Then
                            Dim objSymbol2 As clsSymbol = dicSET.Item(SymbolNameSeries1)
                            TIndustry = objSymbol2.IndustryName
                            TSector = objSymbol2.SectorName
                        End If

                    Else
                        SymbolNameSeries1 = strSymbol
                    End If

                    ' Non-empty industry and sector names on the symbol itself override the ones
                    ' copied from the base symbol.
                    If objSymbol.IndustryName <> "" Then
                        TIndustry = objSymbol.IndustryName

                    End If

                    If objSymbol.SectorName <> "" Then
                        TSector = objSymbol.SectorName
                    End If

                    ' Types "U" and "UT" clear tSet, so no menu is built for them. Otherwise
                    ' market ID "A" maps to SET and "S" to MAI. Any other market ID also leaves
                    ' tSet empty, because nothing in this branch sets it.
                    If objSymbol.SymbolType = "U" OrElse objSymbol.SymbolType = "UT" Then
                        tSet = ""
                    ElseIf objSymbol.MarketID = "A" Then
                        tSet = "SET"
                    ElseIf objSymbol.MarketID = "S" Then
                        tSet = "MAI"
                    End If
                ElseIf dictTFEXCombinationSeries.ContainsKey(strSymbol) Then

                    ' A TFEX combination carries its two leg series, and these become its single
                    ' menu entry.
                    Dim objTFEX As clsTFEXCombinationSeries = dictTFEXCombinationSeries.Item(strSymbol)
                    tSet = "TFEX"
                    TFEXSeries1 = objTFEX.Series1
                    TFEXSeries2 = objTFEX.Series2

                End If
            Catch ex As Exception
                ' An exception during the lookup is logged, and execution continues to the menu
                ' building with whatever tSet and names were set before the exception.
                AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try


            If tSet = "" Then
                Exit Sub
            End If

            If tSet <> "TFEX" Then
                ' WinForms reads a single "&" in a menu caption as a mnemonic marker, so it is
                ' doubled here to display literally.
                SymbolNameSeries1 = SymbolNameSeries1.Replace("&", "&&")
                If SymbolNameSeries2 <> "" Then

                    ' When both a base and a "-W" symbol are present, entries run from widest to
                    ' narrowest: the pair with sector and industry, then series 2 with sector and
                    ' industry, then with sector only, then alone. For example:
                    ' "ABC,ABC-W2,SEC,IND,SET" first and "ABC-W2,SET" last.
                    If TSector <> "" AndAlso TIndustry <> "" Then


                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries1 & "," & SymbolNameSeries2 & "," & TSector & "," & TIndustry & "," & tSet)
                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries2 & "," & TSector & "," & TIndustry & "," & tSet)
                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries2 & "," & TSector & "," & tSet)
                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries2 & "," & tSet)
                    Else

                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries1 & "," & SymbolNameSeries2 & "," & tSet)
                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries2 & "," & tSet)
                    End If

                ElseIf SymbolNameSeries1 <> "" Then
                    ' A plain stock gets three entries when both its sector and industry are
                    ' known; otherwise it gets only "symbol,market".
                    If TSector <> "" AndAlso TIndustry <> "" Then

                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries1 & "," & TSector & "," & TIndustry & "," & tSet)
                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries1 & "," & TSector & "," & tSet)
                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries1 & "," & tSet)

                    Else
                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(SymbolNameSeries1 & "," & tSet)

                    End If

                Else



                    ' This branch is reached for industry and sector keys, where no series names
                    ' were set. A sector lists itself with its industry and then alone. An
                    ' industry gets the fixed "All INDUSTIES" entry followed by its own name.
                    If TSector <> "" Then

                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(TSector & "," & TIndustry & "," & tSet)
                        CompareGraphWithToolStripMenuItem.DropDownItems.Add(TSector & "," & tSet)

                    Else
                        If TIndustry <> "" Then
                            CompareGraphWithToolStripMenuItem.DropDownItems.Add("All INDUSTIES" & "," & tSet)
                            CompareGraphWithToolStripMenuItem.DropDownItems.Add(TIndustry & "," & tSet)

                        End If
                    End If

                End If

            ElseIf tSet = "TFEX" Then

                ' TFEX entries carry no market tag, only the two series joined by a comma.
                CompareGraphWithToolStripMenuItem.DropDownItems.Add(TFEXSeries1 & "," & TFEXSeries2)

            End If


            ' Click handlers are attached only to the items just added. Because the list was
            ' cleared at the start, each item gets exactly one handler.
            If CompareGraphWithToolStripMenuItem.DropDownItems.Count > 0 Then
                CompareGraphWithToolStripMenuItem.Enabled = True
                For Each ObjTool As ToolStripItem In CompareGraphWithToolStripMenuItem.DropDownItems


                    AddHandler ObjTool.Click, AddressOf OpenCompareGraph_Click
                Next

            End If


        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows the Alert item and its separator only when the feature is in dictPermission and
    ''' strSymbol is a non-empty member of AutoCPCustomSourceAlert. When the feature is absent,
    ''' visibility and Enabled are left as they were.
    ''' </summary>
    Private Sub ModiFiedOpenWithAlertSetting(ByVal strSymbol As String)
        Try

            If dictPermission.ContainsKey(FeatureType.OpenWithAlert) Then
                AlertToolStripMenuItem.Visible = False
                ToolStripAlertSplit.Visible = False

                If strSymbol <> "" Then
                    If AutoCPCustomSourceAlert.Contains(strSymbol) Then
                        AlertToolStripMenuItem.Visible = True
                        ToolStripAlertSplit.Visible = True
                    End If
                End If

                ' This method only ever clears Enabled; it never sets it back to True.
                If AlertToolStripMenuItem.Enabled Then
                    If GetValuePermission(FeatureType.OpenWithAlert, mdiPortal.PermissionString.TEXT_ENABLE.ToString) = "N" Then
                        AlertToolStripMenuItem.Enabled = False
                    End If
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so its handlers must marshal
    ''' before touching controls, as SetTextForm does.
    ''' </summary>
    Public WithEvents tmDataIn As Timers.Timer

    ''' <summary>
    ''' The Windows Forms timer raises Tick on the UI thread, so its handlers can touch controls
    ''' directly.
    ''' </summary>
    Public WithEvents TimerDataIn As System.Windows.Forms.Timer


    Public Property FeatureTypeID() As FeatureType
        Get
            Return _FeatureTypeID
        End Get
        Set(ByVal Value As FeatureType)
            _FeatureTypeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a controller also copies its FeatureTypeId, which Deactive and SetTextForm switch
    ''' on. The value must not be Nothing, because its FeatureTypeId is read right after it is
    ''' stored.
    ''' </summary>
    Public Overridable Property Controller() As ModuleController
        Get
            Return _Controller
        End Get
        Set(ByVal Value As ModuleController)
            _Controller = Value
            Me.FeatureTypeID = Controller.FeatureTypeId
        End Set
    End Property

    ''' <summary>
    ''' Holds the control that SetControlFocusProcess focuses. It is typed Object, so the Focus call
    ''' made there is late-bound.
    ''' </summary>
    Public Property RefControl() As Object
        Get
            If _RefControl IsNot Nothing Then
                Return _RefControl
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            Try
                _RefControl = value
            Catch ex As Exception
                AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        End Set
    End Property
    Public Overridable Property Authorize() As Boolean
        Get
            Return _bAuthorize
        End Get
        Set(ByVal value As Boolean)
            _bAuthorize = value
        End Set
    End Property

    Public Property BuildIn() As Boolean
        Get
            Return _bBuildIn
        End Get
        Set(ByVal value As Boolean)
            _bBuildIn = value
        End Set
    End Property

    Public Property DialogCancelled() As Boolean
        Get
            Return _DialogCancelled
        End Get
        Set(ByVal Value As Boolean)
            _DialogCancelled = Value
        End Set
    End Property

    Public Property FormKeyStandardTemplate() As Short Implements IFormModule.FormKeyStandardTemplate
        Get
            Return _FormKeyStandardTemplate
        End Get
        Set(ByVal Value As Short)
            _FormKeyStandardTemplate = Value
        End Set
    End Property

    Public Property FormName() As String Implements IFormModule.FormName
        Get
            Return _FormName
        End Get
        Set(ByVal Value As String)
            _FormName = Value
        End Set
    End Property

    Public Property ReceiveMsg() As String Implements IFormModule.ReceiveMsg
        Get
            Return _ReceiveMsg
        End Get
        Set(ByVal Value As String)
            _ReceiveMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' FormLink is the interface member and is backed by _FormLink1. FormLink2 to FormLink4 are
    ''' separate flags that IFormModule does not expose.
    ''' </summary>
    Public Property FormLink() As Boolean Implements IFormModule.FormLink
        Get
            Return _FormLink1
        End Get
        Set(ByVal Value As Boolean)
            _FormLink1 = Value
        End Set
    End Property

    Public Property FormLink2() As Boolean
        Get
            Return _FormLink2
        End Get
        Set(ByVal Value As Boolean)
            _FormLink2 = Value
        End Set
    End Property

    Public Property FormLink3() As Boolean
        Get
            Return _FormLink3
        End Get
        Set(ByVal Value As Boolean)
            _FormLink3 = Value
        End Set
    End Property

    Public Property FormLink4() As Boolean
        Get
            Return _FormLink4
        End Get
        Set(ByVal Value As Boolean)
            _FormLink4 = Value
        End Set
    End Property

    ''' <summary>
    ''' Repaints the form in the inactive colours and rebuilds its caption. If the form already has
    ''' the inactive colour, nothing happens, so repeated calls do no work.
    ''' </summary>
    Public Overridable Sub Deactive()
        If FormColor <> MainColor.DeActiveFormColor Then
            FormColor = MainColor.DeActiveFormColor
            FontColor = MainColor.TitleFontColor
            Me.Invalidate() ' the whole window: Mono throws on Invalidate(Region) with no Region set

            Dim tMarket As String = ""
            Try

                ' A caption containing "Loading" or "Wait" is kept so the progress text is not
                ' overwritten. The colour change above still applies in that case.
                If InStr(Me.Text, "Loading") > 0 OrElse InStr(Me.Text, "Wait") > 0 Then
                    Exit Sub
                End If

                ' Only the listed feature types get a rebuilt caption and a hot-key press. Any
                ' other type keeps only the colour change.
                Select Case Me.FeatureTypeID
                    Case FeatureType.ThreeBestBidOffer, FeatureType.BidOffer10Spread, FeatureType.ThreeBestBidOfferTFEX, FeatureType.PriceNormal, FeatureType.PriceTFEX, FeatureType.Warrant, FeatureType.StockInfoAnalysis, FeatureType.Fundamental, FeatureType.Graph,
                    FeatureType.PortfolioSET, FeatureType.PortfolioTFEX, FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.BidOfferVol10Spread,
                    FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX, FeatureType.TradeLog, FeatureType.TradLogTFEX, FeatureType.Form246_2, FeatureType.ImpactStock,
                     FeatureType.PriceANDFundamental, FeatureType.PriceHighLow,
                    FeatureType.PriceMAI, FeatureType.PriceSector, FeatureType.PriceSET50, FeatureType.PriceSET100, FeatureType.PriceSETHD, FeatureType.PricesSET, FeatureType.PriceSETCLMV, FeatureType.PriceSETTHSI, FeatureType.PriceSET100FF, FeatureType.PriceSET50FF, FeatureType.PriceSETWB, FeatureType.Forecast, FeatureType.OptionQuoteTFEX, FeatureType.SectorIndex, FeatureType.NetProfileAnalysis, FeatureType.DividendAnalysis, FeatureType.ShortFinancialAnalysis

                        ' Permitted features show the caption, the full name and, for the three
                        ' bid-offer form types, the trimmed market status description. Features
                        ' without a permission entry show only the caption.
                        If dictPermission.ContainsKey(FeatureTypeID) Then

                            If TypeOf Controller.Form Is BidOfferSET Then
                                tMarket = Trim(CType(Controller.Form, BidOfferSET).wcBidOfferSET1.GetMarketSETStatusDesc)
                            ElseIf TypeOf Controller.Form Is BidOfferTFEX Then
                                tMarket = Trim(CType(Controller.Form, BidOfferTFEX).wcBidOfferTFEX1.GetMarketSETStatusDesc)
                            ElseIf TypeOf Controller.Form Is frmBidOfferSet10 Then
                                tMarket = Trim(CType(Controller.Form, frmBidOfferSet10).wcBidOfferSET10.GetMarketSETStatusDesc)
                            End If

                            ' The leading space is added only when the status is non-empty, so an
                            ' empty status adds nothing to the caption.
                            If tMarket <> "" Then

                                tMarket = " " & tMarket
                            End If

                            SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & tMarket)
                        Else
                            SetTextForm(" " & Trim(Controller.Caption))
                        End If

                        PressHotKey(300)

                End Select


            Catch ex As Exception
                AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Writes the title as an optional link tag, an optional graph-name prefix and the trimmed
    ''' text. For example, with Link2 set and GraphName "G1", the text " X " becomes " [Link2]  %G1
    ''' - X". The method exits without any change when no Controller is set.
    ''' </summary>
    Public Sub SetTextForm(text As String)
        Try
            ' InvokeRequired required compares the thread ID of the
            ' calling thread to the thread ID of the creating thread.
            ' If these threads are different, it returns true.

            If Me.InvokeRequired Then
                ' Invoke blocks until the UI thread has run this same method with the same text;
                ' on that thread InvokeRequired is false, so the else branch runs.
                Dim d = New SetTextCallBack(AddressOf SetTextForm)
                Invoke(d, text)
            Else
                Dim tGraphName As String = ""
                If Controller Is Nothing Then
                    Exit Sub
                End If

                If Controller IsNot Nothing AndAlso Controller.GraphName <> "" Then
                    tGraphName = " %" & Controller.GraphName & " - "
                End If

                ' These two widget types never show a link tag. For all other types, the first
                ' link flag that is set, checked in order 1 to 4, decides the tag.
                If FeatureTypeID = FeatureType.fenriVanBuySellWidget OrElse FeatureTypeID = FeatureType.valsaTecWindowInfo Then
                    Me.Text = " " & tGraphName & text.Trim
                ElseIf Controller.Link1 Then
                    Me.Text = " [Link1] " & tGraphName & text.Trim
                ElseIf Controller.Link2 Then
                    Me.Text = " [Link2] " & tGraphName & text.Trim
                ElseIf Controller.Link3 Then
                    Me.Text = " [Link3] " & tGraphName & text.Trim
                ElseIf Controller.Link4 Then
                    Me.Text = " [Link4] " & tGraphName & text.Trim
                Else
                    Me.Text = " " & tGraphName & text.Trim
                End If
                Me.Invalidate()

            End If

            Exit Sub

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Handles only TypeSymbol "TFEX". For an empty symbol or any other type, it returns an empty
    ''' string and leaves the caption unchanged. For a known series, it maps Status to a bracketed
    ''' label, updates the Controller's full name and caption, sets the title and returns the label.
    ''' </summary>
    Protected Function TextFormChange(ByVal Symbol As String, ByVal TypeSymbol As String, ByVal Status As String) As String
        Dim tMarket As String = ""
        Try
            If Symbol <> "" Then
                Select Case TypeSymbol
                    Case "TFEX"
                        Dim objSymbolTFEX As clsSymbolTFEX

                        If dicTFEXALL.ContainsKey(Symbol) Then
                            objSymbolTFEX = dicTFEXALL.Item(Symbol)

                            If Status <> "" Then
                                If Status <> "" Then
                                    ' Status "1" gives no label and "2" gives "<Suspended>". Any
                                    ' other code has its angle brackets stripped before matching,
                                    ' so "<SP>" and "SP" both give "<Suspended>", and an
                                    ' unrecognised code gives an empty label.
                                    Select Case Status
                                        Case "1"
                                            tMarket = ""
                                        Case "2"
                                            tMarket = "<Suspended>"
                                        Case Else


                                            ' Both kinds of bracket are removed, ">" and then
                                            ' "<".
                                            If InStr(Status, ">", CompareMethod.Text) > 0 Then
                                                Status = Status.Replace(">", "")
                                            End If
                                            If InStr(Status, "<", CompareMethod.Text) > 0 Then
                                                Status = Status.Replace("<", "")
                                            End If


                                            Select Case Status
                                                Case "SP"
                                                    tMarket = "<Suspended>"
                                                Case "H"
                                                    tMarket = "<Halt>"
                                                Case "UH"
                                                    tMarket = "<Price Break>"
                                                Case "CB"
                                                    tMarket = "<Circuit Breaker>"
                                            End Select
                                    End Select
                                End If
                            End If

                            ' Controller is updated before SetTextForm is called, so a later
                            ' Deactive rebuilds the caption from the same full name and caption.
                            Controller.FullName = objSymbolTFEX.SerieName

                            ' The SET and TFEX variants of the three-best bid-offer feature, and
                            ' of the bid-offer volume feature, share one TFEX caption here; each
                            ' 10-spread feature has its own caption.
                            If Controller.FeatureTypeId = FeatureType.ThreeBestBidOffer OrElse Controller.FeatureTypeId = FeatureType.ThreeBestBidOfferTFEX Then
                                Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_TFEX
                            End If
                            If Controller.FeatureTypeId = FeatureType.BidOfferVolumeTFEX OrElse Controller.FeatureTypeId = FeatureType.BidOfferVolume Then
                                Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL_TFEX
                            End If
                            If Controller.FeatureTypeId = FeatureType.BidOfferVol10Spread Then
                                Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL_10_SPREAD 'Bid-Offer Volume (10 Price Spreads)
                            End If
                            If Controller.FeatureTypeId = FeatureType.BidOffer10Spread Then
                                Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_10_SPREAD
                            End If

                            ' The label follows a space, so an empty label leaves a trailing
                            ' blank, which SetTextForm trims off.
                            SetTextForm(" " & Controller.Caption & Controller.FullName & " " & tMarket)
                            Return tMarket
                        Else
                            ' A symbol missing from dicTFEXALL shows only the caption and returns
                            ' the empty label.
                            SetTextForm(" " & Controller.Caption)
                            Return tMarket
                        End If
                End Select
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return tMarket
    End Function

    ''' <summary>
    ''' Makes RefControl.Focus run on the UI thread. When called from another thread, Invoke waits
    ''' until focusing has finished.
    ''' </summary>
    Private Sub SetControlFocus()
        Try
            If InvokeRequired Then
                Invoke(New SetControlFocusHandler(AddressOf SetControlFocusProcess))
            Else
                SetControlFocusProcess()
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub SetControlFocusProcess()
        Try
            ' If RefControl is Nothing or has no Focus member, the late-bound call throws, and the
            ' error is only logged.
            RefControl.Focus()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

#End Region
End Class
