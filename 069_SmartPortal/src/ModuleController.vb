' Holds the saved settings of one portal window and turns them into a live form inside the portal
' panel. The settings are colours, fonts, link flags, position and size, named parameters, and
' pages of parameter rows; the class inherits SerializeProvider and carries XML attributes.
' CreateNewForm drives the build. It asks CreateElementClient for a form class chosen by
' FeatureTypeId, which may also decide Authorize. LoadElementContent then fills the form,
' CreateNewForm places it from percentages or from OUT_* parameters, and writes the final geometry
' back. SetParameter, UpdateParameter, AddPage and AddPageAdvance also mark the active template as
' changed through SetTemplateIsCanUpdate.
Imports System
Imports TorneRel.Libraries.Serialization
Imports System.Xml.Serialization
Imports SmartPortal.Commission
Imports System.Windows.Forms
''' <summary>
''' One instance per window. The public properties and fields not marked XmlIgnore are what the XML
''' form of a template keeps for the window, while Form links to the live window.
''' </summary>
Public Class ModuleController
    Inherits TorneRel.Libraries.Serialization.SerializeProvider
    Public indexRemoveGraph As Integer = -1
    ''' <summary>
    ''' Colours are kept as HTML colour strings produced by ColorTranslator.ToHtml, either a known
    ''' colour name or a #RRGGBB value. Each new instance takes the current MainColor values as its
    ''' defaults.
    ''' </summary>
    Private _BgColor As String = ColorTranslator.ToHtml(MainColor.Bg)
    Private _GridColor As String = ColorTranslator.ToHtml(MainColor.Grid)
    Private _FlashColor As String = ColorTranslator.ToHtml(MainColor.Flash)
    Private _FontColor As String = ColorTranslator.ToHtml(MainColor.FontNews)
    Private _HotnewsColor As String = ColorTranslator.ToHtml(MainColor.HotNews)
    ''' <summary>
    ''' Font defaults are copied from MainFont when the instance is created, so later changes to
    ''' MainFont do not reach instances that already exist.
    ''' </summary>
    Private _FontName As String = MainFont.FontName
    Private _FontSize As Integer = MainFont.FontSize
    Private _InitialValue As String = ""
    Private _WebTitle As String = ""
    ''' <summary>
    ''' Only the first link flag starts on. The Link1 to Link4 setters copy each flag to the form
    ''' once one exists.
    ''' </summary>
    Private _Link As Boolean = True
    Private _Link2 As Boolean = False
    Private _Link3 As Boolean = False
    Private _Link4 As Boolean = False
    Private _Caption As String = ""
    Private _FullName As String = ""
    ''' <summary>
    ''' Left and Top hold percentages of MainVar.MaxWidth and MaxHeight, offset by LeftPos and
    ''' TopPos; Width and Height hold percentages without an offset. CreateNewForm converts them to
    ''' pixels and back.
    ''' </summary>
    Private _Left As Single = 0
    Private _Top As Single = 0
    Private _Width As Single = 0
    Private _Height As Single = 0
    Private _FormID As String = ""
    Private _FeatureTypeId As FeatureType
    Private _Builtin As Boolean = False
    Private _ParentTemplate As String = ""
    ''' <summary>
    ''' Named string values for this window, read and written through GetParameter, SetParameter and
    ''' UpdateParameter. Lookups take the first entry whose Name matches.
    ''' </summary>
    Private _Parameters As New List(Of Parameter)
    ''' <summary>
    ''' Each page holds a list of matrix rows, and each row holds its own Parameter list whose names
    ''' are set by InitialPage, AddPage, AddPageAdvance or AddRowsPageMatrixs.
    ''' </summary>
    Private _Pages As New List(Of PageViewCollection)
    ''' <summary>
    ''' Stays Nothing until CreateNewForm builds a window. Close and the Link setters act on this
    ''' form.
    ''' </summary>
    Private WithEvents _Form As frmMainModule = Nothing
    Private _Chart As New ChartViewCollection

    Private _UnderConstruction As Boolean = False
    ''' <summary>
    ''' Holds no value until something assigns Commissions; nothing in this class creates it.
    ''' </summary>
    Private _Commissions As TorneRel.Windows.Forms.PortfolioTFEX.clsCommissionCollection = Nothing
    ' Check permission of each windows on load event
    Private _Authorize As Boolean = True

    <XmlIgnore()>
    Public doCompare As Boolean
    Public doAwayDefaultRecords As Boolean = True

    ' [FormCollectionManager] Begin
    Public PeriodVersion As String = ""
    ''' <summary>
    ''' When True, CreateNewForm takes pixel geometry from the OUT_LEFT, OUT_TOP, OUT_WIDTH and
    ''' OUT_HEIGHT parameters and stores it back there, instead of using the percentage fields.
    ''' </summary>
    Public FormInOut As Boolean = False
    ' [FormCollectionManager] End
    Public _GraphName As String = ""
    <XmlIgnore()>
    Public bIsClone As Boolean = False

    ''' <summary>
    ''' GraphName is both a property and a public field, _GraphName, and only the property setter
    ''' notifies the graph service.
    ''' </summary>
    Public Property GraphName As String
        Get
            Return _GraphName
        End Get
        Set(value As String)
            ' The name is stored before the notification is tried, so a failed notification never
            ' undoes the rename.
            _GraphName = value

            Try
                If FeatureTypeId = FeatureType.Graph Then
                    ' Sends the new name with the chart's last record value. If Form is still
                    ' Nothing, for example before CreateNewForm has run, the cast yields Nothing,
                    ' the call throws, and the exception is only logged.
                    mdiPortal.IpDamons.GraphChangeName(_GraphName, CType(Form, StockChart).GetLastRecordValue())
                End If
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        End Set
    End Property

    ''' <summary>
    ''' This value is not written to XML. A new instance starts True, CreateNewForm sets it False
    ''' when the feature is missing from dictPermission, and CreateElementClient may set it again
    ''' for some features.
    ''' </summary>
    <XmlIgnore()>
    Public Property Authorize() As Boolean
        Get
            Return _Authorize
        End Get
        Set(ByVal Value As Boolean)
            _Authorize = Value
        End Set
    End Property
    Public Property HotnewsColor() As String
        Get
            Return _HotnewsColor
        End Get
        Set(ByVal Value As String)
            _HotnewsColor = Value
        End Set
    End Property
    Public Property Commissions() As TorneRel.Windows.Forms.PortfolioTFEX.clsCommissionCollection
        Get
            Return _Commissions
        End Get
        Set(ByVal Value As TorneRel.Windows.Forms.PortfolioTFEX.clsCommissionCollection)
            _Commissions = Value
        End Set
    End Property

    Public Property UnderConstruction() As Boolean
        Get
            Return _UnderConstruction
        End Get
        Set(ByVal Value As Boolean)
            _UnderConstruction = Value
        End Set
    End Property

    Public Property Chart() As ChartViewCollection
        Get
            Return _Chart
        End Get
        Set(ByVal Value As ChartViewCollection)
            _Chart = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter adds a separator to any non-empty name, so a stored "ABC" reads back as " - ABC"
    ''' and is ready to append to a title. An empty name reads back as "".
    ''' </summary>
    Public Property FullName() As String
        Get
            If _FullName = "" Then
                Return ""
            Else
                Return " - " + _FullName
            End If
        End Get
        Set(ByVal Value As String)
            _FullName = Value
        End Set
    End Property
    Public Property WebTitle() As String
        Get
            Return _WebTitle
        End Get
        Set(ByVal Value As String)
            _WebTitle = Value
        End Set
    End Property
    Public Property FormID() As String
        Get
            Return _FormID
        End Get
        Set(ByVal Value As String)
            _FormID = Value
        End Set
    End Property
    Public Property InitialValue() As String
        Get
            Return _InitialValue
        End Get
        Set(ByVal Value As String)
            _InitialValue = Value
        End Set
    End Property
    Public Property Pages() As List(Of PageViewCollection)
        Get
            Return _Pages
        End Get
        Set(ByVal Value As List(Of PageViewCollection))
            _Pages = Value
        End Set
    End Property
    Public Property Parameters() As List(Of Parameter)
        Get
            Return _Parameters
        End Get
        Set(ByVal Value As List(Of Parameter))
            _Parameters = Value
        End Set
    End Property
    Public Property ParentTemplate() As String
        Get
            Return _ParentTemplate
        End Get
        Set(ByVal Value As String)
            _ParentTemplate = Value
        End Set
    End Property
    ''' <summary>
    ''' The live form is left out of XML, so a deserialised controller has no window until
    ''' CreateNewForm runs.
    ''' </summary>
    <XmlIgnore()>
    Public Property Form() As frmMainModule
        Get
            Return _Form
        End Get
        Set(ByVal Value As frmMainModule)
            _Form = Value
        End Set
    End Property
    Public Property Builtin() As Boolean
        Get
            Return _Builtin
        End Get
        Set(ByVal Value As Boolean)
            _Builtin = Value
        End Set
    End Property
    Public Property Height() As Single
        Get
            Return _Height
        End Get
        Set(ByVal Value As Single)
            _Height = Value
        End Set
    End Property
    Public Property Width() As Single
        Get
            Return _Width
        End Get
        Set(ByVal Value As Single)
            _Width = Value
        End Set
    End Property
    Public Property Top() As Single
        Get
            Return _Top
        End Get
        Set(ByVal Value As Single)
            _Top = Value
        End Set
    End Property
    Public Property Left() As Single
        Get
            Return _Left
        End Get
        Set(ByVal Value As Single)
            _Left = Value
        End Set
    End Property
    ''' <summary>
    ''' Saved as the XML attribute "Link". Setting it while a form exists also updates
    ''' Form.FormLink, and any exception from the form is swallowed, after the field has already
    ''' changed.
    ''' </summary>
    <XmlAttribute("Link")> _
    Public Property Link1() As Boolean
        Get
            Return _Link
        End Get
        Set(ByVal Value As Boolean)
            Try
                _Link = Value
                If Form IsNot Nothing Then
                    Form.FormLink = _Link
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as Link1: the field changes first, then Form.FormLink2 follows when a form
    ''' exists.
    ''' </summary>
    <XmlAttribute("Link2")> _
    Public Property Link2() As Boolean
        Get
            Return _Link2
        End Get
        Set(ByVal Value As Boolean)
            Try
                _Link2 = Value
                If Form IsNot Nothing Then
                    Form.FormLink2 = _Link2
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property


    ''' <summary>
    ''' Same pattern as Link1, pushing the value to Form.FormLink3.
    ''' </summary>
    <XmlAttribute("Link3")> _
    Public Property Link3() As Boolean
        Get
            Return _Link3
        End Get
        Set(ByVal Value As Boolean)
            Try
                _Link3 = Value
                If Form IsNot Nothing Then
                    Form.FormLink3 = _Link3
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Link1, pushing the value to Form.FormLink4.
    ''' </summary>
    <XmlAttribute("Link4")>
    Public Property Link4() As Boolean
        Get
            Return _Link4
        End Get
        Set(ByVal value As Boolean)
            Try
                _Link4 = value
                If Form IsNot Nothing Then
                    Form.FormLink4 = _Link4
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property
    <XmlAttribute("Caption")> _
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal Value As String)
            _Caption = Value
        End Set
    End Property
    <XmlAttribute("FontName")> _
    Public Property FontName() As String
        Get
            Return _FontName
        End Get
        Set(ByVal Value As String)
            Try
                _FontName = Value
            Catch ex As Exception
            End Try
        End Set
    End Property
    ''' <summary>
    ''' The property is a String over an Integer field. The getter converts the size to text, and
    ''' the setter converts text to Integer; text that cannot be converted throws inside the Try, so
    ''' the previous size stays.
    ''' </summary>
    <XmlAttribute("FontSize")> _
    Public Property FontSize() As String
        Get
            Return _FontSize
        End Get
        Set(ByVal Value As String)
            Try
                _FontSize = Value
            Catch ex As Exception

            End Try
        End Set
    End Property
    <XmlAttribute("BgColor")> _
    Public Property BgColor() As String
        Get
            Return _BgColor
        End Get
        Set(ByVal Value As String)
            Try
                _BgColor = Value
            Catch ex As Exception

            End Try
        End Set
    End Property
    <XmlAttribute("FontColor")> _
    Public Property FontColor() As String
        Get
            Return _FontColor
        End Get
        Set(ByVal Value As String)
            Try
                _FontColor = Value
            Catch ex As Exception

            End Try
        End Set
    End Property
    <XmlAttribute("FlashColor")> _
     Public Property FlashColor() As String
        Get
            Return _FlashColor
        End Get
        Set(ByVal Value As String)
            _FlashColor = Value
        End Set
    End Property
    <XmlAttribute("GridColor")> _
    Public Property GridColor() As String
        Get
            Return _GridColor
        End Get
        Set(ByVal Value As String)
            Try
                _GridColor = Value
            Catch ex As Exception
            End Try
        End Set
    End Property
    ''' <summary>
    ''' CreateElementClient can rewrite this value (StockInfoAnalysis becomes PriceANDFundamental),
    ''' and the rewritten ID is what later steps and the saved XML see.
    ''' </summary>
    Public Property FeatureTypeId() As FeatureType
        Get
            Return _FeatureTypeId
        End Get
        Set(ByVal Value As FeatureType)
            _FeatureTypeId = Value
        End Set
    End Property

    ''' <summary>
    ''' CreateNewForm must have produced a form first; with _Form still Nothing this call throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub Close()
        _Form.Close()
    End Sub

    ''' <summary>
    ''' Exceptions anywhere in the build are logged and not rethrown. If CreateElementClient returns
    ''' Nothing, nothing is added to the panel and the stored geometry is left unchanged.
    ''' </summary>
    Public Sub CreateNewForm()

        Try
            ' Only user's package has windows permission, it will be checked
            If dictPermission.ContainsKey(_FeatureTypeId) Then
            Else
                ' A feature found in dictPermission leaves Authorize as it was, since the Then
                ' branch is empty; only a missing feature forces it False.
                Authorize = False
            End If

            Dim frmMain As frmMainModule = Nothing
            ' Must run after the permission check above, because several branches of
            ' CreateElementClient overwrite Authorize for their feature.
            frmMain = CreateElementClient()

            ' A usage entry is queued only when a window was actually built and the user holds the
            ' KeepLogUsageFeature permission.
            If frmMain IsNot Nothing AndAlso dictPermission.ContainsKey(FeatureType.KeepLogUsageFeature) Then
                oQueueUsageFeatureLog.Enqueue(FeatureTypeId)
            End If

            If frmMain IsNot Nothing Then
                Form = frmMain

                If Form Is Nothing Then
                    Exit Sub
                End If

                ' Both values are set before LoadElementContent, because LoadElementContent reads
                ' Authorize to decide whether to build controls, and reads Builtin for the
                ' statistics and F11 checks.
                Form.Authorize = Authorize
                Form.BuildIn = Builtin

                LoadElementContent()


                ' Converts percentages to pixels and rounds down. For example, Left 10, MaxWidth
                ' 1200 and LeftPos 50 give 10*1200/100+50 = 170, and Width 30 gives 360. The
                ' buy/sell widget always gets a fixed width of 440 pixels here.
                If Not FormInOut Then
                    Form.Left = Math.Floor(Left * MainVar.MaxWidth / 100 + MainVar.LeftPos)
                    Form.Top = Math.Floor(Top * MainVar.MaxHeight / 100 + MainVar.TopPos)
                    If FeatureTypeId <> FeatureType.tordanoTradeBuySellWidget Then
                        Form.Width = Math.Floor(Width * MainVar.MaxWidth / 100)
                    Else
                        Form.Width = 440
                    End If
                    Form.Height = Math.Floor(Height * MainVar.MaxHeight / 100)
                Else
                    ' All four OUT_* values must be non-empty; otherwise the percentage geometry
                    ' is used. GetParameter returns "" for a missing name when no ReturnType is
                    ' given, which is what makes this test work.
                    If GetParameter("OUT_LEFT", Nothing) <> "" AndAlso
                        GetParameter("OUT_TOP", Nothing) <> "" AndAlso
                        GetParameter("OUT_WIDTH", Nothing) <> "" AndAlso
                        GetParameter("OUT_HEIGHT", Nothing) <> "" Then

                        ' A negative saved position is clamped to 0, so OUT_LEFT "-30" places the
                        ' form at 0. A value that is not numeric makes CDbl throw, which ends the
                        ' build through the outer Catch.
                        If CDbl(GetParameter("OUT_LEFT", Nothing)) < 0 Then
                            Form.Left = 0
                        Else
                            Form.Left = CInt(GetParameter("OUT_LEFT", Nothing))
                        End If
                        If CDbl(GetParameter("OUT_TOP", Nothing)) < 0 Then
                            Form.Top = 0
                        Else
                            Form.Top = CInt(GetParameter("OUT_TOP", Nothing))
                        End If
                        Form.Width = CInt(GetParameter("OUT_WIDTH", Nothing))
                        Form.Height = CInt(GetParameter("OUT_HEIGHT", Nothing))
                    Else
                        ' This fallback uses the percentage formula for every feature, including
                        ' the buy/sell widget, so its fixed 440-pixel width is not applied in this
                        ' branch.
                        Form.Left = Math.Floor(Left * MainVar.MaxWidth / 100 + MainVar.LeftPos)
                        Form.Top = Math.Floor(Top * MainVar.MaxHeight / 100 + MainVar.TopPos)
                        Form.Width = Math.Floor(Width * MainVar.MaxWidth / 100)
                        Form.Height = Math.Floor(Height * MainVar.MaxHeight / 100)
                    End If
                End If

                ' The title band with its buttons and the grip border, as ResizeTemplate and
                ' SetFormClientSize give the windows already open (pnlClient lies inside them).
                Form.GripSize = SizeGripBorder
                ' These sizes must be set before ResizepnlClient, which lays out the client panel
                ' inside the title band and grip.
                Form.TitleHeight = SizeTitleBar
                Form.titleFont = New Font(objFontName, objFontSize, FontStyle.Bold)
                Form.ResizepnlClient()

                If Not Builtin Then
                    Form.StartPosition = FormStartPosition.WindowsDefaultLocation
                End If

                ' A form must stop being top-level before it can be added to another control's
                ' Controls collection; WinForms throws an exception otherwise.
                Form.TopLevel = False
                ' Moved and resized by its title band and grips inside the panel (MasterForm).
                Form.userResizable = True
                ' The form keeps a reference to the panel it lives in, and the next line makes it
                ' a child of that same panel.
                Form.pnlRef = mdiPortal.PanelMdi
                mdiPortal.PanelMdi.Controls.Add(Form)
                Form.BringToFront()

                ' Built-in windows and windows whose dialog was cancelled stay in the panel, but
                ' Show is not called for them here.
                If Not Form.DialogCancelled AndAlso Not Builtin Then
                    Form.StartPosition = FormStartPosition.Manual
                    If Not FormInOut Then
                        ' Stores the position the form actually ended up at, inverting the formula
                        ' above. For example, Form.Left 170 with LeftPos 50 and MaxWidth 1200
                        ' gives (170-50)*100/1200 = 10.
                        Left = ((Form.Left - MainVar.LeftPos) * 100) / MainVar.MaxWidth
                        Top = ((Form.Top - MainVar.TopPos) * 100) / MainVar.MaxHeight
                        Width = (Form.Width * 100) / MainVar.MaxWidth
                        Height = (Form.Height * 100) / MainVar.MaxHeight
                    Else
                        ' In OUT mode the pixel geometry is saved back, with negative positions
                        ' stored as 0. Each SetParameter call also marks the active template as
                        ' changed.
                        If (Form.Left < 0) Then
                            SetParameter("OUT_LEFT", 0)
                        Else
                            SetParameter("OUT_LEFT", Form.Left)
                        End If
                        If (Form.Top < 0) Then
                            SetParameter("OUT_TOP", 0)
                        Else
                            SetParameter("OUT_TOP", Form.Top)
                        End If

                        SetParameter("OUT_WIDTH", Form.Width)
                        SetParameter("OUT_HEIGHT", Form.Height)
                    End If

                    Form.BringToFront()
                    Form.Show()

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Every window starts titled with its feature's caption (its control may title it further);
    ''' an unauthorised one gets nothing more. It builds no controls and subscribes to no
    ''' messages. Controller is set last in both branches, so an earlier exception, such as having
    ''' no active template, leaves it unset.
    ''' </summary>
    Public Sub LoadElementContent()

        ' A single Try covers everything, so any failure, including one inside the message loop,
        ' is logged and skips the remaining steps, including setting Controller.
        Try
            Form.Text = GetWindowCaption(FeatureTypeId)
            If Authorize Then
                Form.NewControl()
                Form.UpdateAutoComplete()
                Form.UpdateFlash()
                Form.UpdateColor()
                Form.UpdateFont()
                ' The receive list is a comma-separated string. For example, "'A','B'" loses its
                ' quotes and splits into "A" and "B". Spaces are not trimmed, so "'A', 'B'" gives
                ' "A" and " B".
                Form.ReceiveMsg = GetWindowReceiveMsg(FeatureTypeId)
                If Form.ReceiveMsg <> "" Then
                    Dim _ReceiveMsg1 As String() = Form.ReceiveMsg.Replace("'", "").Split(",")
                    Dim Template1 As Template = TemplateList.ActiveTemplate
                    For i = 0 To _ReceiveMsg1.Length - 1
                        ' Each message name is added once to the active template's list and
                        ' dictionary. The form's own dictionary stores it in quoted form, such as
                        ' "'A'", so repeated loads add no duplicates.
                        If Not Template1.RecieveDataIn.Contains(_ReceiveMsg1(i)) Then
                            Template1.RecieveDataIn.Add(_ReceiveMsg1(i))
                        End If
                        If Not Template1.dictReceiveDataIn.ContainsKey(_ReceiveMsg1(i)) Then
                            Template1.dictReceiveDataIn.Add(_ReceiveMsg1(i), _ReceiveMsg1(i))
                        End If
                        If Not Form.dictReceiveMsg.ContainsKey("'" & _ReceiveMsg1(i) & "'") Then
                            Form.dictReceiveMsg.Add("'" & _ReceiveMsg1(i) & "'", "'" & _ReceiveMsg1(i) & "'")
                        End If
                    Next
                End If

                ' Usage statistics are sent for every window except a built-in window of a
                ' standard template.
                If Not IsStandardTemplate(ParentTemplate) OrElse Not Builtin Then
                    SendTrueHitsStat(Caption, False)
                End If

                ' Only a built-in graph in the stock-info standard template gets the isF11 flag.
                If ParentTemplate = My.Resources.resStandardTemplate.STOCKINFO_TEMPLATE AndAlso FeatureTypeId = FeatureType.Graph AndAlso Builtin Then
                    Form.isF11 = True
                End If

            End If
            Form.Controller = Me
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Maps FeatureTypeId to a new form instance. An ID with no matching Case returns Nothing, and
    ''' a constructor exception is logged and also returns Nothing unless a form was already
    ''' assigned. Some branches change Authorize: several force it True, TradeLineOrder and
    ''' TradeLineOrderLog follow the TradeLineOrder permission, and StockAnalysisWeb asks
    ''' CheckPermissionStockAnalysis.
    ''' </summary>
    Private Function CreateElementClient() As frmMainModule
        Dim ElementWin As frmMainModule = Nothing


        Try
            Select Case FeatureTypeId
                Case FeatureType.FundInfo
                    ElementWin = New wcFundInfoF
                Case FeatureType.StockAnalysisWeb
                    ' The form is created before the permission call, so a failure in
                    ' CheckPermissionStockAnalysis still returns the form, with Authorize left
                    ' unchanged.
                    ElementWin = New frmStockAnalysisWebF
                    ' Adding to choose GUI permission
                    Authorize = CheckPermissionStockAnalysis()
                Case FeatureType.OffensiveStrength, FeatureType.DefensiveStrength
                    ' Offensive strength Studies
                    Dim wc As New OffensiveStrength
                    ElementWin = wc
                Case FeatureType.ForeignInvestment, FeatureType.CPIVsInterestRate
                    ' Investment Studies
                    Dim wc As New OffensiveStrength
                    ' Uses the same OffensiveStrength class as the branch above; only the feature
                    ' ID that selected it differs.
                    ElementWin = wc
                Case FeatureType.TradeLineOrderLog
                    ' The order log window is authorised by the TradeLineOrder permission, not by
                    ' its own ID.
                    Authorize = dictPermission.ContainsKey(FeatureType.TradeLineOrder)
                    Dim frmTradeLineOrderLogProSET As New frmTradeLineOrderLog
                    ElementWin = frmTradeLineOrderLogProSET
                Case FeatureType.TradeLineOrder
                    Authorize = dictPermission.ContainsKey(FeatureType.TradeLineOrder)
                    Dim frmTradeLineOrderLogProSET As New frmTradeLineOrder
                    ElementWin = frmTradeLineOrderLogProSET
                Case FeatureType.tordanoTradeBuySellWidget
                    ' This widget is always authorised, whatever the dictPermission check in
                    ' CreateNewForm decided.
                    Authorize = True
                    Dim frmTradeLineOrderLogProSET As New efinTradeBuySellWidgetF
                    ElementWin = frmTradeLineOrderLogProSET
                Case FeatureType.PriceFundNormal
                    ElementWin = New wcFundPriceNormal
                Case FeatureType.FundRanking
                    ElementWin = New frmFundRanking
                Case FeatureType.BidOfferVol10Spread
                    Dim frmBidOfferVol10 As New frmBidOfferVol10
                    ElementWin = frmBidOfferVol10
                Case FeatureType.BidOffer10Spread
                    Dim frmBidOfferSet10 As New frmBidOfferSet10
                    ElementWin = frmBidOfferSet10
                Case FeatureType.PriceFundAdvance
                    Dim wcPriceFundAdvance As New PriceFundAdvance
                    ElementWin = wcPriceFundAdvance
                Case FeatureType.FundScreener
                    ElementWin = New wcFundScreener
                Case FeatureType.PePbvZoneAnalysis
                    ElementWin = New PePbvZoneAnalysis
                Case FeatureType.ThreeBestBidOffer
                    ElementWin = New BidOfferSET
                Case FeatureType.ThreeBestBidOfferTFEX
                    ElementWin = New BidOfferTFEX
                Case FeatureType.PriceNormal, FeatureType.PriceSector, FeatureType.PriceSET50, FeatureType.PriceSET100, FeatureType.PriceMAI, FeatureType.PriceWarrant, FeatureType.PricesSET, FeatureType.PriceSETCLMV, FeatureType.PriceSETTHSI, FeatureType.PriceSETWB, FeatureType.PriceSET50FF, FeatureType.PriceSET100FF
                    Dim wc As New PriceSET
                    ElementWin = wc
                Case FeatureType.TickerNormal, FeatureType.TickerExpand, FeatureType.TickerTFEX, FeatureType.TickerTFEXExpand, FeatureType.TickerBigLotBSSet, FeatureType.TickerBigLotBSTfex
                    Dim wc As New Ticker
                    ElementWin = wc
                Case FeatureType.PriceANDFundamental, FeatureType.StockInfoAnalysis
                    ' The rewrite happens after CreateNewForm has already checked permission with
                    ' the original ID. The caption lookup in LoadElementContent, and any later
                    ' save, then use PriceANDFundamental.
                    If FeatureTypeId = FeatureType.StockInfoAnalysis Then FeatureTypeId = FeatureType.PriceANDFundamental
                    Dim wc As New StockInfo
                    ElementWin = wc
                Case FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX
                    Dim BidOfferVol As New BidOfferVol
                    ElementWin = BidOfferVol
                Case FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX
                    Dim VolumeAtPrice As New VolumeAtPrice
                    ElementWin = VolumeAtPrice
                Case FeatureType.ImpactGainer, FeatureType.ImpactLoser, FeatureType.MostActiveMainBoardVolume, FeatureType.MostActiveMainBoardValue, FeatureType.MostActiveMainBoardGainer, FeatureType.MostActiveMainBoardLoser, FeatureType.MostActiveForeignVolume, FeatureType.MostActiveForeignValue, FeatureType.MostActiveForeignGainer, FeatureType.MostActiveForeignLoser, FeatureType.MostActiveVolumeTFEX, FeatureType.MostActiveValueTFEX, FeatureType.MostActiveGainerTFEX, FeatureType.MostActiveLoserTFEX, FeatureType.MostActiveOpenIntTFEX, FeatureType.ProjectOpenGainer, FeatureType.ProjectOpenLoser, FeatureType.MostActiveVolumeTFEXOption, FeatureType.MostActiveValueTFEXOption, FeatureType.MostActiveGainerTFEXOption, FeatureType.MostActiveLoserTFEXOption, FeatureType.MostActiveOpenIntTFEXOption, FeatureType.MostActiveMAIVolume, FeatureType.MostActiveMAIValue, FeatureType.MostActiveMAIGainer, FeatureType.MostActiveMAILoser, FeatureType.MostSwingMainboard, FeatureType.MostSwingForeign, FeatureType.MostSwingMAI, FeatureType.MostActiveGainerTfexSingleStk, FeatureType.MostActiveLoserTfexSingleStk, FeatureType.MostActiveOpenIntTfexSingleStk, FeatureType.MostActiveVolumeTfexSingleStk, FeatureType.MostActiveValueTfexSingleStk, FeatureType.MostActiveDerivativeBoardVolume, FeatureType.MostActiveDerivativeBoardValue, FeatureType.MostActiveDerivativeBoardGainer, FeatureType.MostActiveDerivativeBoardLoser, FeatureType.MostActiveDRBoardVolume, FeatureType.MostActiveDRBoardValue, FeatureType.MostActiveDRBoardGainer, FeatureType.MostActiveDRBoardLoser, FeatureType.MostActiveETFBoardVolume, FeatureType.MostActiveETFBoardValue, FeatureType.MostActiveETFBoardGainer, FeatureType.MostActiveETFBoardLoser
                    Dim frm As New Ranking
                    ElementWin = frm
                Case FeatureType.CompareAvgVol5Vertical, FeatureType.CompareAvgVol5Horizontal
                    Dim CompareAvgVol As New CompareAvgVol
                    ElementWin = CompareAvgVol
                Case FeatureType.SpreadPriceAnalysis
                    Dim frm As New SpreadPriceAnalysis
                    ElementWin = frm
                Case FeatureType.ForeignIndex, FeatureType.ForeignExchange, FeatureType.Commodities
                    Dim Foreign As New Foreign
                    ElementWin = Foreign
                    Authorize = True
                Case FeatureType.Warrant
                    Dim Warrant As New Warrant
                    ElementWin = Warrant
                Case FeatureType.PriceTFEX
                    Dim TFEX As New PriceTFEX
                    ElementWin = TFEX
                Case FeatureType.ImpactStock
                    Dim frmimpactstock As New ImpactStock
                    ElementWin = frmimpactstock
                Case FeatureType.ImpactSector
                    Dim frmimpactByBoard As New ImpactSector
                    ElementWin = frmimpactByBoard
                Case FeatureType.Graph
                    ElementWin = New StockChart
                Case FeatureType.News
                    ElementWin = New News
                Case FeatureType.SectorIndex
                    ElementWin = New SectorIndex
                Case FeatureType.Fundamental
                    ElementWin = New Fundamental
                Case FeatureType.Forecast
                    ElementWin = New Forecast
                Case FeatureType.Form246_2
                    ElementWin = New Form246
                Case FeatureType.SectorSummary
                    ElementWin = New SectoralIndices
                Case FeatureType.LastOddLot
                    ElementWin = New LastOddLot
                Case FeatureType.MarketInfo
                    ElementWin = New MarketInfo
                Case FeatureType.IndustryIndex
                    ElementWin = New IndustryIndex
                Case FeatureType.MostActivePeriodTrade, FeatureType.MostActivePeriodVolume, FeatureType.MostActivePeriodValue

                    ' Holding any of the three period permissions authorises all three windows.
                    ' This branch never sets Authorize False, so without any of them the value
                    ' from CreateNewForm stays.
                    If dictPermission.ContainsKey(FeatureType.MostActivePeriodTrade) OrElse _
                        dictPermission.ContainsKey(FeatureType.MostActivePeriodVolume) OrElse _
                        dictPermission.ContainsKey(FeatureType.MostActivePeriodValue) Then

                        Authorize = True
                    End If
                    ElementWin = New MostActiveByPeriod
                Case FeatureType.PortfolioTFEX
                    ElementWin = New PortfolioTFEX
                Case FeatureType.TopActive
                    ElementWin = New TopActive
                Case FeatureType.PriceHighLow
                    ElementWin = New PriceHighLow
                Case FeatureType.PortfolioSET
                    ElementWin = New PortfolioSet
                Case FeatureType.SmartBrowser, FeatureType.WebTechnicalAnalysis, FeatureType.HelpOnline, FeatureType.Bond, FeatureType.InterBankRates, FeatureType.LoanRates, FeatureType.DepositRates, FeatureType.RPRates, FeatureType.tordaNoTrade, FeatureType.AnnualRegistrationStatement, FeatureType.SAAConsensus, FeatureType.StockInsightNews
                    ' The value decided so far is kept in webbr before Authorize is forced True.
                    ' The browser window therefore always goes through the authorised part of
                    ' LoadElementContent, while RealAuthurize receives the earlier value.
                    Dim webbr = Authorize
                    Authorize = True
                    ElementWin = New WebBrowser
                    CType(ElementWin, WebBrowser).RealAuthurize = webbr
                Case FeatureType.SmartRankingSET, FeatureType.SmartRankingTFEX
                    ' Both smart ranking IDs share the PriceSETAdvance class with the
                    ' PriceSETAdvance and PriceTFEXAdvance IDs further down.
                    ElementWin = New PriceSETAdvance
                Case FeatureType.BlockTradeSummary
                    ElementWin = New BlockTradeSummary
                Case FeatureType.DividendAnalysis
                    ElementWin = New DividendAnalysis
                Case FeatureType.NetProfileAnalysis
                    ElementWin = New NetProfitAnalysis
                Case FeatureType.ShortFinancialAnalysis
                    ElementWin = New ShortFinancial
                Case FeatureType.OptionQuoteTFEX
                    ElementWin = New OptionQuoteTFEX
                Case FeatureType.ReturnAnalysis
                    ElementWin = New ReturnAnalysis
                Case FeatureType.BetaViewBySymbol
                    ElementWin = New BetaView
                Case FeatureType.TradeLog, FeatureType.TradLogTFEX
                    ElementWin = New TradeLog
                Case FeatureType.TopPBV, FeatureType.Top30DividendYield, FeatureType.TopEarningPerShare
                    ElementWin = New TopRanking
                Case FeatureType.Top30PE
                    ElementWin = New Top30PE()
                Case FeatureType.ScanBuySellTrend
                    ElementWin = New ScanBuySellTrend
                Case FeatureType.CombinationSeries
                    ElementWin = New CombinationSeries
                Case FeatureType.BetaViewBySector
                    ElementWin = New BetaViewBySector
                Case FeatureType.PriceSETAdvance, FeatureType.PriceTFEXAdvance
                    ElementWin = New PriceSETAdvance
                Case FeatureType.ScanTopFundamental
                    ElementWin = New ScanTopFundamental
                Case FeatureType.TechnicalAnalysis
                    ElementWin = New TechnicalAnalysis
                Case FeatureType.TotalScan
                    ElementWin = New TotalScan()
                Case FeatureType.FuturesAnalysis
                    ElementWin = New FuturesAnalysis
                Case FeatureType.ProbabilityAnalysis
                    ElementWin = New ProbabilityAnalysis
                Case FeatureType.XDRanking
                    ElementWin = New XDRanking
                Case FeatureType.Top30Warrant
                    ElementWin = New Top30Warrant
                Case FeatureType.FScoreGScoreAnalysis
                    ElementWin = New frmFScoreGScoreAnalysis
                Case FeatureType.PriceSETHD
                    ' The HD price feature reuses the PriceSET class from the price group above.
                    ElementWin = New PriceSET
                Case FeatureType.MarketInfoTFEX
                    ' A constructor failure here is swallowed without logging, so the function
                    ' returns Nothing and CreateNewForm builds no window.
                    Try
                        ElementWin = New MarketInfoTfex
                    Catch ex As Exception

                    End Try

                Case FeatureType.TradeReportSummary, FeatureType.PutThroughSummary, FeatureType.DealSummary
                    ElementWin = New TradeReportSummary
                Case FeatureType.EfinanceThaiTV
                    ElementWin = New eInvestorChannel
                Case FeatureType.i2TradeWindowInfo
                    ElementWin = New i2TradeInfo
                Case FeatureType.valsaTecWindowInfo
                    ElementWin = New valsaTecF
                    ' As with the buy/sell widget, this window is always authorised.
                    Authorize = True
                Case FeatureType.PePbvAvgAnalysis
                    ElementWin = New frmPePbvAvgAnalysis
                Case FeatureType.RevenueAnalysis
                    ElementWin = New RevenueAnalysis
                Case FeatureType.PerNetProfitMarginAnalysis
                    ElementWin = New PerNetProfitMarginAnalysis
                Case FeatureType.AccumulateNVDRRanking
                    ElementWin = New AccNvdrRanking
                Case FeatureType.NVDRCostAverage
                    ElementWin = New NVDRCostAverageAnalysis
                Case FeatureType.FundamentalStatus
                    ElementWin = New FundamentalStatus
                Case FeatureType.FundamentalRanking
                    ElementWin = New FundamentalRanking
                Case FeatureType.ComparativeRelativeStrength
                    ElementWin = New frmComparativeRelativeStrength
                Case FeatureType.PercentNVDRTradeRanking
                    ElementWin = New PercentNVDRTradeRanking
            End Select

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return ElementWin
    End Function
    ''' <summary>
    ''' Adds or replaces a named value in the window's parameter list. Non-string arguments, such as
    ''' Form.Left, are converted to text by the call.
    ''' </summary>
    Public Sub SetParameter(ByVal Name As String, ByVal Value As String)
        Try
            UpdateParameter(_Parameters, Name, Value)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only updates a name that already exists in the row. A missing name is not added, and an
    ''' index outside Pages or Matrixs throws, which is logged. Unlike SetParameter, this does not
    ''' mark the template as changed.
    ''' </summary>
    Public Sub SetPageMatrixParameter(ByVal PageIndex As Integer, ByVal RowIndex As Integer, ByVal Name As String, ByVal Value As String)
        Try
            For Each Pr In _Pages(PageIndex).Matrixs(RowIndex).Parameters
                If Pr.Name = Name Then
                    Pr.Value = Value
                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Marks the active template as changed. It does nothing when there is no template list or no
    ''' active template.
    ''' </summary>
    Private Sub SetTemplateIsCanUpdate()
        Try
            If TemplateList IsNot Nothing AndAlso TemplateList.ActiveTemplate IsNot Nothing Then
                TemplateList.ActiveTemplate.IsCanUpdate = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Updates the first entry with a matching name, or appends a new entry when none matches. The
    ''' append always goes to _Parameters; its only caller here also passes _Parameters, so search
    ''' and append use the same list. The template is marked as changed even when the value is the
    ''' same.
    ''' </summary>
    Private Sub UpdateParameter(ByVal Params As List(Of Parameter), ByVal Name As String, ByVal Value As String)
        Try
            Dim Found As Boolean = False
            For Each Pr In Params
                If Pr.Name = Name Then
                    Found = True
                    Pr.Value = Value
                    Exit For
                End If
            Next
            If Not Found Then
                _Parameters.Add(ParameterBuilder(Name, Value))
            End If

            SetTemplateIsCanUpdate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Appends pages and does not clear existing ones, so calling it twice repeats the names. For
    ''' example, InitialPage(2, 3, "A", "B") adds pages named 1 and 2, each with 3 rows, and each
    ''' row holds A="" and B="". Zero pages or zero rows add nothing.
    ''' </summary>
    Public Sub InitialPage(ByVal nPages As Integer, ByVal nRows As Integer, ByVal ParamArray Param() As String)
        Dim PageControl As PageViewCollection

        Try
            For i As Integer = 1 To nPages
                PageControl = New PageViewCollection
                PageControl.Name = i
                PageControl.RowPerPage = nRows
                For j = 1 To nRows
                    Dim MatrixControl As New MatrixViewCollection
                    ' Each row gets its own new Parameter objects, so editing one row's values
                    ' never changes another row.
                    For k As Integer = Param.GetLowerBound(0) To Param.GetUpperBound(0)
                        MatrixControl.Parameters.Add(ParameterBuilder(Param(k), ""))
                    Next
                    PageControl.Matrixs.Add(MatrixControl)
                Next
                Pages.Add(PageControl)
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Appends nRows rows, each with empty values for the given names, to the page at IdxPage. A
    ''' bad index throws and is logged, and the template is not marked as changed.
    ''' </summary>
    Public Sub AddRowsPageMatrixs(ByVal IdxPage As Integer, ByVal nRows As Integer, ByVal ParamArray Param() As String)

        Try
            For j As Integer = 1 To nRows
                Dim MatrixControl As New MatrixViewCollection
                For k As Integer = Param.GetLowerBound(0) To Param.GetUpperBound(0)
                    MatrixControl.Parameters.Add(ParameterBuilder(Param(k), ""))
                Next
                _Pages(IdxPage).Matrixs.Add(MatrixControl)
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Cuts the page down to its first nRows rows, working from the end. For example, a page with 5
    ''' rows and nRows 3 loses rows 4 and 3. If nRows is at least the row count, nothing is removed.
    ''' </summary>
    Public Sub RemoveRowsPageMatrixs(ByVal IdxPage As Integer, ByVal nRows As Integer)

        Try
            For j As Integer = _Pages(IdxPage).Matrixs.Count - 1 To nRows Step -1
                _Pages(IdxPage).Matrixs.Remove(_Pages(IdxPage).Matrixs(j))
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Returns the value of the first matching name. With no match the result depends on
    ''' ReturnType: Boolean gives "False" and Integer gives "0", because the function returns a
    ''' String; any other type, or no type, gives "".
    ''' </summary>
    Public Function GetParameter(ByVal Name As String, Optional ByVal ReturnType As Type = Nothing) As String

        Try
            For Each Pr In _Parameters
                If Pr.Name = Name Then
                    Return Pr.Value
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        If ReturnType IsNot Nothing Then
            If ReturnType Is GetType(Boolean) Then
                Return False
            ElseIf ReturnType Is GetType(Integer) Then
                Return 0
            End If
        End If

        Return ""
    End Function

    ''' <summary>
    ''' A linear search that returns the index of the first page with that name, or -1 when none
    ''' matches, including when there are no pages.
    ''' </summary>
    Public Function GetIndexOFPageCollectionByName(ByVal Name As String) As Integer
        For i As Integer = 0 To Pages.Count - 1
            If Pages(i).Name = Name Then
                Return i
            End If
        Next

        Return -1
    End Function

    Public Function ParameterBuilder(ByVal Name As String, ByVal Value As String) As Parameter
        Dim Param As New Parameter()
        Param.Name = Name
        Param.Value = Value
        Return Param
    End Function
    ''' <summary>
    ''' Picks a numeric name starting at Pages.Count+1 and steps up, rescanning after each clash;
    ''' names that are not numeric are ignored. For example, pages named 1, 3 and 4 give 5, even
    ''' though 2 is free. The row count is copied from the last page, so with no pages the index -1
    ''' throws, which is logged, and no page is added.
    ''' </summary>
    Public Sub AddPage(ByVal ParamArray Param() As String)
        Dim NewPage As PageViewCollection
        Dim Success As Boolean
        Dim i, j As Integer

        Try
            NewPage = New PageViewCollection

            i = Pages.Count + 1
            Do
                Success = True
                For j = 0 To Pages.Count - 1
                    If IsNumeric(Pages(j).Name) Then
                        If CDbl(Pages(j).Name) = i Then
                            i += 1
                            Success = False
                            Exit For
                        End If
                    End If
                Next
            Loop While Not Success
            NewPage.Name = i
            ' The new page copies only the last page's number of rows; its parameters get the
            ' names passed in, with empty values, and RowPerPage is not set.
            For j = 0 To Pages(Pages.Count - 1).Matrixs.Count - 1
                Dim MatrixControl As New MatrixViewCollection
                For k As Integer = Param.GetLowerBound(0) To Param.GetUpperBound(0)
                    MatrixControl.Parameters.Add(ParameterBuilder(Param(k), ""))
                Next
                NewPage.Matrixs.Add(MatrixControl)
            Next
            Pages.Add(NewPage)
            SetTemplateIsCanUpdate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same naming as AddPage but takes its row count from nRows and sets RowPerPage. It
    ''' therefore also works when Pages is empty, where the first page is named 1.
    ''' </summary>
    Public Sub AddPageAdvance(ByVal nRows As Integer, ByVal ParamArray Param() As String)
        Dim NewPage As PageViewCollection
        Dim Success As Boolean
        Dim i, j As Integer

        Try
            NewPage = New PageViewCollection

            i = Pages.Count + 1
            Do
                Success = True
                For j = 0 To Pages.Count - 1
                    If IsNumeric(Pages(j).Name) Then
                        If CDbl(Pages(j).Name) = i Then
                            i += 1
                            Success = False
                            Exit For
                        End If
                    End If
                Next
            Loop While Not Success
            NewPage.Name = i
            For j = 0 To nRows - 1
                Dim MatrixControl As New MatrixViewCollection
                For k As Integer = Param.GetLowerBound(0) To Param.GetUpperBound(0)
                    MatrixControl.Parameters.Add(ParameterBuilder(Param(k), ""))
                Next
                NewPage.Matrixs.Add(MatrixControl)
            Next
            NewPage.RowPerPage = nRows
            Pages.Add(NewPage)
            SetTemplateIsCanUpdate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Removes the first page with a matching name; if none matches, nothing changes. The template
    ''' is not marked as changed.
    ''' </summary>
    Public Sub RemovePageByName(ByVal Name As String)
        Dim Page As PageViewCollection

        Try
            For Each Page In _Pages
                If Page.Name = Name Then
                    ' Leaving the loop right after Remove matters, because continuing to enumerate
                    ' a List that has just been changed throws an InvalidOperationException.
                    _Pages.Remove(Page)
                    Exit For
                End If
            Next
        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
