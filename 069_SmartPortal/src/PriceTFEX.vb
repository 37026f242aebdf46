' Shows TFEX prices on a paged board. NewControl creates and configures the wcPriceTfexMultiPages
' grid, and assigning Controller runs LoadTemplate. LoadTemplate sizes the pages from the saved
' template, from an initial "GROUP;rows#sym;sym" string, or from the default limits, then builds a
' toolbar button for each page. The click, rename, add and remove handlers keep four things in
' step: the page toolbar, the controller's TEXT_CURRENT_PAGE parameter, curPageName and
' curPageIndex. Choosing a group in ToolStripComboBox1 either opens a new window seeded with that
' group or refills the current pages through ReloadGroupTFEX. Events raised by the grid go on to
' the portal, to linked windows and to the controller's stored symbol lists.
Imports SmartPortal.My.Resources

Public Class PriceTFEX
    Inherits frmMainModule
    ''' <summary>
    ''' Name of the selected page. It is matched against each page button's Name and each controller
    ''' page's Name, and it is also stored as TEXT_CURRENT_PAGE.
    ''' </summary>
    Private curPageName As String
    ''' <summary>
    ''' Zero-based index of curPageName in Controller.Pages. ClickButton compares it with a fresh
    ''' lookup to skip switching to the page already shown.
    ''' </summary>
    Private curPageIndex As Integer
    ''' <summary>
    ''' One rename box shared by all page buttons. DoubleClickButton puts it in place of the button
    ''' it then hides and keeps in Tag, and TxtKeyDown takes it out again.
    ''' </summary>
    Private TextBoxName As New System.Windows.Forms.ToolStripTextBox
    ''' <summary>
    ''' True while LoadTemplate applies a group from Controller.InitialValue, so the selection
    ''' LoadListOfTFEX makes does not start OpenTfexSymbol again.
    ''' </summary>
    Private bDoCombobox As Boolean
    ''' <summary>
    ''' Page and row limits held as text. LoadTemplate replaces them from resStrRowsColumn, and they
    ''' are converted with CInt or CDbl wherever they are used.
    ''' </summary>
    Private DefaultP As String = "1"
    Private MinP As String = "1"
    Private MaxP As String = "1"
    Private DefaultR As String = "1"
    Private MinR As String = "1"
    Private MaxR As String = "1"

    ''' <summary>
    ''' Lets ClearBgWorker_DoWork marshal ClearDataInPage onto the form's thread with Invoke.
    ''' </summary>
    Delegate Sub ClearBgWorkerCallBack()


#Region "Initial"
    ''' <summary>
    ''' Passes the decoded trading-hours text from GetMPTIME to the grid. An empty result leaves the
    ''' grid's hours untouched.
    ''' </summary>
    Private Sub SetToGetTradingHours()
        Dim StrMPTime As String
        Try
            StrMPTime = GetMPTIME()
            If StrMPTime <> "" Then
                wcPriceTfex1.SetTradingHours(Decode(StrMPTime))
            End If
        Catch ex As Exception
            ' The log line holds the declaring type, the method signature, the message and the
            ' line number from GetErrorLineNumber. Every logging Catch in this class uses the same
            ' format.
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Hands two permission texts under FeatureType.MP_TIME to the grid, each decoded and only when
    ''' not empty: TEXT_DISPLAY_MP goes to InitialDisplayMP and TEXT_DISPLAY_PO_PC goes to
    ''' InitialWordingPOPC.
    ''' </summary>
    Private Sub SetParameter()
        Dim StrDisplayMP As String = "P1;MP;1|P2;MP;1|PN;MP;1|PT;MP;1"
        Try
            StrDisplayMP = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_MP")
            If StrDisplayMP <> "" Then
                wcPriceTfex1.InitialDisplayMP(Decode(StrDisplayMP))
            End If

            Dim StrDispPOAPC As String = "TXIF:TXI:P1,O1,I,P2,O2,PT;PO|IN,PN,ON,K,Z;PC"
            ' Has its own Try, so a failure reading the PO/PC wording is dropped without logging
            ' and without undoing the MP display already set.
            Try
                StrDispPOAPC = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_PO_PC")
                If StrDispPOAPC <> "" Then
                    wcPriceTfex1.InitialWordingPOPC(Decode(StrDispPOAPC))
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Filters pushed data. A message that carries a symbol reaches MyBase.DataInText only if some
    ''' entry of wcPriceTfex1.oPages.ListOfSymbols has that symbol in its dictSymbols. Messages with
    ''' an empty symbol pass straight through.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            Try
                If Symbol <> "" Then
                    Dim I As Integer = 0
                    For I = 0 To wcPriceTfex1.oPages.ListOfSymbols.Count - 1
                        If wcPriceTfex1.oPages.ListOfSymbols(I).dictSymbols.ContainsKey(Symbol) = True Then
                            ' Exit Try leaves the inner Try and continues at MyBase.DataInText,
                            ' skipping the Exit Sub that drops symbols no page shows.
                            Exit Try
                        End If
                    Next
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            ' If the symbol lookup throws, the inner Catch ignores it and the message is still
            ' forwarded.
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Creates and wires the grid. LoadTemplate, run by the Controller setter, calls wcPriceTfex1
    ''' throughout, so the grid must already exist from here.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            InitializeComponent()
            With Me
                wcPriceTfex1 = New TorneRel.Windows.Forms.PriceTfexMultiPages.wcPriceTfexMultiPages
                wcPriceTfex1.Name = "wcPriceTfex1"

                ' KeyAuth takes the user ID. The proxy, HTTP version, keep-alive, SOAP, timeout
                ' and URL settings that follow all come from MainConfig.
                wcPriceTfex1.KeyAuth = MainConfig.UserID

                SetToGetTradingHours()

                wcPriceTfex1.SetIProxy = MainConfig.MyProxy
                wcPriceTfex1.SetMyHttpVersion = MainConfig.ProtocalVersion
                wcPriceTfex1.SetMyKeepAlive = MainConfig.KeepAlive
                wcPriceTfex1.SetMySoapVersion = MainConfig.SoapVersion
                wcPriceTfex1.SetMyTimeOut = MainConfig.TimeoutWS
                wcPriceTfex1.URL = MainConfig.WebService

                wcPriceTfex1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)


                wcPriceTfex1.ContextMenuStrip = ContextMenuStrip1
                wcPriceTfex1.Dock = DockStyle.Fill

                ' Offsets the grid list by the page toolbar's height plus one, so its rows begin
                ' below tsPageNumber.
                wcPriceTfex1.oGridList.TopPos = tsPageNumber.Height + 1

                .AddControl(wcPriceTfex1)

                .RefControl = wcPriceTfex1
                MyBase.AddContextMenu()

                wcPriceTfex1.TimeServer = MainConfig.DateTimeServer

                UseQueue(1, False)

                ' Registration of themed controls comes last because it adds
                ' wcPriceTfex1.ComboBox, which exists only once the grid has been created.
                AddSetColorControls()

            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' For authorized users, fills ControlToolStrips, ControlComboBoxs and
    ''' ControlToolStripComboBoxs. Each list is created anew on every call rather than appended to.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Me.Authorize Then
                Me.ControlToolStrips = New List(Of ToolStrip)
                Me.ControlToolStrips.Add(ToolStrip2)
                Me.ControlToolStrips.Add(tsPageNumber)

                Me.ControlComboBoxs = New List(Of ComboBox)
                Me.ControlComboBoxs.Add(wcPriceTfex1.ComboBox)

                Me.ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                Me.ControlToolStripComboBoxs.Add(ToolStripComboBox1)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Builds the group list from the portal's TFEX index menu. "Select Group" comes first. Each
    ''' second-level menu item adds a "-- name --" heading, followed by its non-blank third-level
    ''' items indented by five spaces. Top-level items titled "All" or not on a dropdown are
    ''' skipped.
    ''' </summary>
    Private Sub LoadListOfTFEX()
        Try
            ToolStripComboBox1.Items.Add("Select Group")
            ToolStripComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
            For Each item1 As ToolStripMenuItem In mdiPortal.CMIndexBoardMainTFEX.Items
                If item1.Text <> "All" AndAlso item1.IsOnDropDown Then
                    For Each item2 As ToolStripMenuItem In item1.DropDownItems
                        ToolStripComboBox1.Items.Add("-- " & item2.Text & " --")
                        If item1.IsOnDropDown Then
                            For Each item3 As ToolStripMenuItem In item2.DropDownItems
                                If item3.Text.Trim <> "" Then
                                    ToolStripComboBox1.Items.Add("     " & item3.Text)
                                End If
                            Next
                        End If
                    Next
                End If
            Next

            ' Tag holds a group name only when LoadTemplate came from an InitialValue. The
            ' five-space prefix matches how group rows were added, so Tag "ABC" selects "
            ' ABC". Otherwise index 0, "Select Group", is chosen, which SelectedIndexChanged
            ' ignores.
            If ToolStripComboBox1.Tag = "" Then
                ToolStripComboBox1.SelectedIndex = 0
            Else
                ToolStripComboBox1.SelectedItem = "     " & Trim(ToolStripComboBox1.Tag)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Enter opens whatever group is in the box, including the one already selected, for which
    ''' SelectedIndexChanged would not fire.
    ''' </summary>
    Private Sub ToolStripComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            OpenTfexSymbol()
        End If
    End Sub

    ''' <summary>
    ''' Asks where to show the chosen group, then either opens a new PriceTFEX window or refills
    ''' this one.
    ''' </summary>
    Private Sub OpenTfexSymbol()
        Try
            Dim MsgReturn As MsgBoxResult
            Dim TypeNameGroupTFEX As String = ""
            Dim ArrGroupSymbol() As String = Nothing

            Dim StrGroupSymbol As String = ""
            Dim StrSymbolForm As String = ""

            ' True only during LoadTemplate's InitialValue path, so the selection made there does
            ' not prompt.
            If bDoCombobox Then
                Exit Sub
            End If

            If ToolStripComboBox1.Text = "Select Group" Then
                Exit Sub
            End If

            ' Question (32) + AbortRetryIgnore (2) + OKCancel (1) gives 35, which is the Question
            ' icon with YesNoCancel (3) buttons. That is why the answers compared below are Yes,
            ' No and Cancel.
            MsgReturn = MsgBox("Do you want to open with new window?", MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, "Confirm")

            ' Upper-casing and trimming turn an indented row "     abc" into the dicGroupTFEX key
            ' "ABC". A heading row or other unknown text is not a key, so it throws here and is
            ' logged.
            TypeNameGroupTFEX = ToolStripComboBox1.Text.ToUpper.Trim
            ArrGroupSymbol = dicGroupTFEX(TypeNameGroupTFEX).ToArray
            StrGroupSymbol = String.Join(";", ArrGroupSymbol)
            ' Uses the same format LoadTemplate parses from InitialValue: group, the row count of
            ' page 0, "#", then the symbols. Example: group ABC with 5 rows and symbols X and Y
            ' gives "ABC;5#X;Y".
            StrSymbolForm = TypeNameGroupTFEX & ";" & Controller.Pages(0).Matrixs.Count & "#" & StrGroupSymbol

            If (MsgReturn = Windows.Forms.DialogResult.Yes) Then
                ' Yes opens a new window seeded with StrSymbolForm. No asks a second question, and
                ' on Yes the group replaces this window's contents from the current page onward.
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceTFEX, 10, 35, 80, 50, False, StrSymbolForm, False)
            ElseIf (MsgReturn = Windows.Forms.DialogResult.No) Then
                If MsgBox("Do you want to clear window?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                    ReloadGroupTFEX(TypeNameGroupTFEX, ArrGroupSymbol)
                End If
            ElseIf (MsgReturn = Windows.Forms.DialogResult.Cancel) Then
                Exit Sub
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Heading rows start with "--" and are not groups, so only indented rows trigger
    ''' OpenTfexSymbol; "Select Group" never does.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Dim StrComboBox As String

        If ToolStripComboBox1.SelectedItem <> "Select Group" Then
            ' Every item other than "Select Group" is at least two characters long, so
            ' Substring(0, 2) does not go out of range.
            StrComboBox = ToolStripComboBox1.SelectedItem.ToString.Substring(0, 2)
            If StrComboBox <> "--" Then
                OpenTfexSymbol()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Spreads the group's symbols over the pages from curPageIndex onward, adding pages up to
    ''' MaxP. It renames those pages GROUP(1), GROUP(2) and so on, then reloads the current page.
    ''' </summary>
    Private Sub ReloadGroupTFEX(ByVal TypeNameGroupTFEX As String, ByVal ArrGroupSymbol As String())
        Try
            ' Number of pages the group needs. "/" is floating-point division, so 12 symbols on
            ' 5-row pages give Ceiling(2.4) = 3.
            Dim nCeil As Integer = Math.Ceiling(ArrGroupSymbol.Length / Controller.Pages(0).Matrixs.Count)
            ' nMaxPageAvailable is how many more pages MaxP allows, and nCountPageAvailable is how
            ' many pages exist from the current one to the end. Example: MaxP 10, 2 pages and
            ' current index 1 give 8 and 1, so with nCeil 3 two more pages are needed.
            Dim nMaxPageAvailable As Integer = CDbl(MaxP) - Controller.Pages.Count
            Dim nCountPageAvailable As Integer = Controller.Pages.Count - curPageIndex
            Dim nCountPageNeedToAdd As Integer = nCeil - nCountPageAvailable

            Dim nPageCanAdd As Integer = 0
            ' The pages to add are capped by what MaxP allows, and a need of zero or less adds
            ' none. In the example, 2 < 8, so two pages are added through AddButton_Click. That
            ' method names them "New Page" before the loop below renames them.
            If nCountPageNeedToAdd > 0 AndAlso nCountPageNeedToAdd >= nMaxPageAvailable Then
                nPageCanAdd = nMaxPageAvailable
            ElseIf nCountPageNeedToAdd > 0 AndAlso nCountPageNeedToAdd < nMaxPageAvailable Then
                nPageCanAdd = nCountPageNeedToAdd
            End If
            For i As Integer = 1 To nPageCanAdd
                AddButton_Click(Me, New EventArgs)
            Next

            Dim nLastIndex As Integer = 0
            Dim nPageIndex As Integer = 1
            Dim nSymbolIndex As Integer = 0
            ' Index of the last page to fill. With added pages it runs from the current page to
            ' the new end (example: 1 + 1 - 1 + 2 = 3); without, it covers nCeil pages from the
            ' current one. It is then clamped to MaxP - 1.
            If nPageCanAdd > 0 Then
                nLastIndex = curPageIndex + nCountPageAvailable - 1 + nPageCanAdd
            Else
                nLastIndex = curPageIndex - 1 + nCeil
            End If

            If nLastIndex > (CDbl(MaxP) - 1) Then
                nLastIndex = CDbl(MaxP) - 1
            End If

            Dim IBT As ToolStripButton
            ' Walks page buttons and pages together. GetButtonIndexByPageIndex maps a page index
            ' to the matching ToolStripButton on tsPageNumber.
            For Ic As Integer = curPageIndex To nLastIndex
                IBT = GetButtonIndexByPageIndex(Ic)
                IBT.Text = TypeNameGroupTFEX.ToUpper & "(" & nPageIndex & ")"
                ' Only the current page keeps its Tag. Clearing the others makes ClickButton load
                ' their new symbol list the first time each is shown.
                If Ic <> curPageIndex Then
                    IBT.Tag = Nothing
                End If

                Controller.Pages(Ic).TextName = TypeNameGroupTFEX.ToUpper & "(" & nPageIndex & ")"

                ' Fills slots in order across the pages. Once the symbols run out, slots get an
                ' empty symbol, and blanking stops after the slot at DefaultR - 1. Example with
                ' DefaultR 5: of 12 symbols, numbers 10 and 11 (zero-based) land in slots 0 and 1
                ' of the third page, and slots 2 to 4 are blanked.
                For ICol As Integer = 0 To Controller.Pages(0).Matrixs.Count - 1
                    If nSymbolIndex >= ArrGroupSymbol.Length Then
                        Controller.SetPageMatrixParameter(Ic, ICol, resModuleProperty.TEXT_SYMBOL_LIST, "")
                        If ICol = (CDbl(DefaultR) - 1) Then
                            Exit For
                        End If
                    Else
                        Controller.SetPageMatrixParameter(Ic, ICol, resModuleProperty.TEXT_SYMBOL_LIST, ArrGroupSymbol(nSymbolIndex))
                    End If
                    nSymbolIndex += 1
                Next
                nPageIndex += 1
                ' Stops after the planned number of pages, or when the next index would pass the
                ' last existing page.
                If nPageIndex > (nLastIndex - curPageIndex + 1) OrElse Ic + 1 > Controller.Pages.Count - 1 Then
                    Exit For
                End If
            Next

            ' Only the current page is loaded into the grid now. The other pages load on their
            ' first click because their Tag was cleared.
            wcPriceTfex1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
            Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            UpdateController()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ToolStripButton whose zero-based position, counting only ToolStripButtons on
    ''' tsPageNumber, equals the number in strPageIndex. Separators and other item kinds are
    ''' skipped. It returns Nothing when no such button exists or the scan throws.
    ''' </summary>
    Private Function GetButtonIndexByPageIndex(ByVal strPageIndex As String) As ToolStripButton
        Dim IBT As ToolStripButton = Nothing
        Dim ICol As Double
        Try
            For Each i In tsPageNumber.Items
                If TypeOf i Is ToolStripButton Then
                    ' Compares String to Double by implicit conversion, so the Integer page index
                    ' that ReloadGroupTFEX passes in compares numerically.
                    If strPageIndex = ICol Then
                        IBT = i
                        Exit For
                    Else
                        ICol += 1
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return IBT
    End Function

    ''' <summary>
    ''' Refills the symbol dropdown from the shared future list, then the option list. Clearing
    ''' first stops repeated calls from duplicating entries.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If Not wcPriceTfex1 Is Nothing Then

                wcPriceTfex1.ComboBox.Items.Clear()
                wcPriceTfex1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceTFEX
                wcPriceTfex1.ComboBox.Items.AddRange(arrListTfexFutureSymbol.ToArray)
                wcPriceTfex1.ComboBox.Items.AddRange(arrListTfexOptionSymbol.ToArray)

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "Template"
    ''' <summary>
    ''' Kept out of XML serialization. Assigning a controller for an authorized user is what runs
    ''' LoadTemplate and builds the pages.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Me.Authorize Then
                LoadTemplate()
            End If
        End Set
        Get
            Return MyBase.Controller
        End Get
    End Property

    ''' <summary>
    ''' Sizes and fills the pages from one of three sources. Unless the sizing dialog was cancelled,
    ''' it then creates the page buttons, fills the group list and loads the grid.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            ' The limits are read from resources before any branch uses them. ReloadGroupTFEX and
            ' AddButton_Click read MaxP later.
            DefaultP = resStrRowsColumn.TEXT_PRICE_TFEX_DEFAULT_PAGE
            DefaultR = resStrRowsColumn.TEXT_PRICE_TFEX_DEFAULT_ROW
            MinP = resStrRowsColumn.TEXT_PRICE_TFEX_MIN_PAGE
            MaxP = resStrRowsColumn.TEXT_PRICE_TFEX_MAX_PAGE
            MinR = resStrRowsColumn.TEXT_PRICE_TFEX_MIN_ROW
            MaxR = resStrRowsColumn.TEXT_PRICE_TFEX_MAX_ROW

            Dim strGroup As String
            SetParameter()
            Me.ToolStripComboBox1.Text = "Select Group"

            ' Saved-template path. Restores the current page, treating an empty or "0" name as
            ' page "1", and loads that page's symbols if any are set.
            If Controller.Pages.Count <> 0 Then

                curPageName = Controller.GetParameter(resModuleProperty.TEXT_CURRENT_PAGE, Nothing)
                If curPageName = "" OrElse curPageName = "0" Then
                    curPageName = "1"
                    Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                End If
                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
                wcPriceTfex1.InnitialPages(Controller.Pages.Count, Controller.Pages(curPageIndex).Matrixs.Count)
                strGroup = Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST)
                wcPriceTfex1.nPageIndex = curPageIndex
                ' Stripping the separators tests for at least one non-empty symbol; ";;;" becomes
                ' "" and nothing is loaded.
                If strGroup.Replace(";", "") <> "" Then
                    wcPriceTfex1.SymbolList = strGroup
                End If

            ElseIf Controller.InitialValue <> "" Then
                ' InitialValue path, in the form OpenTfexSymbol builds:
                ' "GROUP;rows#sym1;sym2;...". The group becomes ToolStripComboBox1.Tag, and the
                ' rows value sizes each page.
                bDoCombobox = True
                Dim arrInitialValue() As String = Split(Controller.InitialValue, "#")
                ToolStripComboBox1.Tag = Split(arrInitialValue(0), ";")(0)
                ' A value without "#" throws here and is logged by the outer Catch.
                Dim arrStrGroupSymbol() As String = Split(arrInitialValue(1), ";")
                Dim nPage As Integer = CInt(DefaultP)
                Dim nRow As Integer = CInt(DefaultR)
                Dim nPageIndex As Integer = 0
                Try
                    ' nPage is first computed with DefaultR so that, if the rows part is missing
                    ' or not a number, the Catch resets nRow and this page count still matches it.
                    ' "ABC;5#A;B;C;D;E;F;G" gives nRow 5 and nPage Ceiling(7/5) = 2. "ABC#" with
                    ' the same 7 symbols and DefaultR 5 also ends with 2, taken from this first
                    ' line.
                    nPage = Math.Ceiling(arrStrGroupSymbol.Length / nRow)
                    nRow = CInt(Split(arrInitialValue(0), ";")(1))
                    nPage = Math.Ceiling(arrStrGroupSymbol.Length / nRow)
                Catch ex As Exception
                    nRow = CInt(DefaultR)

                End Try

                ' Pages beyond MaxP are not created, so the fill loop below leaves out any symbols
                ' past MaxP times the row count.
                If nPage > CDbl(MaxP) Then
                    nPage = CInt(MaxP)
                End If

                Controller.InitialPage(nPage, nRow, resModuleProperty.TEXT_SYMBOL_LIST)

                ' Pages are named GROUP(1), GROUP(2) and so on, from the upper-cased Tag.
                For Ic As Integer = 0 To Controller.Pages.Count - 1
                    Controller.Pages(Ic).TextName = (ToolStripComboBox1.Tag.ToString.ToUpper & "(" & Ic + 1 & ")")
                Next

                ' Fills rows page by page from one running index, and ends the row loop once the
                ' symbols run out.
                For i As Integer = 0 To Controller.Pages.Count - 1
                    For j As Integer = 0 To nRow - 1
                        If arrStrGroupSymbol.Length <= nPageIndex Then
                            Exit For
                        End If
                        Controller.SetPageMatrixParameter(i, j, resModuleProperty.TEXT_SYMBOL_LIST, arrStrGroupSymbol(nPageIndex))
                        nPageIndex += 1
                    Next
                Next

                ' Only page 0 is loaded into the grid. The other pages load on their first click
                ' because CreatePageButton gives a Tag only to the current page's button.
                wcPriceTfex1.InnitialPages(nPage, nRow)
                wcPriceTfex1.LoadSymbolList(Controller.Pages(0).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), 0)
                curPageName = "1"
                ' curPageIndex is an Integer, so the string "0" converts to 0.
                curPageIndex = "0"
                Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            Else
                ' Built-in templates whose parent name starts with "@" take the default size
                ' directly. Other templates go through SetMatrixCollection with the default,
                ' minimum and maximum rows and pages, and use its SetPages and SetRows unless
                ' _DialogCancelled is set.
                If Mid(Controller.ParentTemplate, 1, 1) = "@" AndAlso Controller.Builtin Then
                    Controller.InitialPage(DefaultP, DefaultR, resModuleProperty.TEXT_SYMBOL_LIST)
                    wcPriceTfex1.InnitialPages(DefaultP, DefaultR)
                Else
                    SetMatrixCollection(resStrRowsColumn.TEXT_PRICE_TFEX, "PriceTfex", DefaultR, MinR, MaxR, 0, 0, 0, DefaultP, MinP, MaxP, False)

                    If Not _DialogCancelled Then
                        Controller.InitialPage(SetPages, SetRows, resModuleProperty.TEXT_SYMBOL_LIST)
                        wcPriceTfex1.InnitialPages(SetPages, SetRows)
                    End If
                End If

                curPageName = "1"
                curPageIndex = "0"
                Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, "1")
            End If

            ' When sizing was cancelled, none of the following runs: no page buttons, no group
            ' list, no grid load.
            If Not _DialogCancelled Then

                If Controller.Pages.Count > 0 Then
                    For I As Integer = 1 To Controller.Pages.Count
                        ' Creates one button per page, in page order, each followed by a
                        ' separator.
                        CreatePageButton(I)
                    Next
                End If

                LoadListOfTFEX()

                wcPriceTfex1.LoadControl()
            End If
            ' Reset only after LoadListOfTFEX, so the selection of Tag made there did not start
            ' OpenTfexSymbol.
            bDoCombobox = False
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds a button and a separator for the 1-based page IndexPage. An index past the end is
    ''' clamped to the last page, which is how AddButton_Click's Count + 1 reaches the page it just
    ''' added.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim IBT As New ToolStripButton
        Dim ToolStripSeparator1 As New ToolStripSeparator
        Try
            IBT.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text

            If IndexPage > Controller.Pages.Count Then
                IndexPage = Controller.Pages.Count
            End If
            ' The button's Name is the page Name. curPageName, ClickButton, the rename code and
            ' the removal code all find buttons by this name.
            IBT.Name = Controller.Pages.Item(IndexPage - 1).Name
            IBT.Size = New System.Drawing.Size(34, 22)
            IBT.ToolTipText = "Double click for rename page"
            IBT.CheckOnClick = True

            ' A page without a display name takes its Name, both on the button and in the
            ' controller.
            If (Controller.Pages(IndexPage - 1).TextName = "") Then
                IBT.Text = IBT.Name
                Controller.Pages(IndexPage - 1).TextName = IBT.Name
            Else
                IBT.Text = Controller.Pages.Item(IndexPage - 1).TextName
            End If

            ' The current page's button starts checked with Tag 1, marking its symbols as already
            ' loaded, and the rename box is prepared.
            If IndexPage = Controller.GetIndexOFPageCollectionByName(curPageName) + 1 Then

                IBT.Checked = True
                IBT.Tag = 1
                curPageName = IBT.Name

                TextBoxName.Name = "txtName"
                TextBoxName.Size = New System.Drawing.Size(40, 20)

                ' Removing the handler before adding it keeps a single TxtKeyDown handler however
                ' often this branch runs.
                RemoveHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                AddHandler TextBoxName.KeyDown, AddressOf TxtKeyDown

            End If

            IBT.DoubleClickEnabled = True
            IBT.Enabled = True
            AddHandler IBT.DoubleClick, AddressOf DoubleClickButton
            AddHandler IBT.Click, AddressOf ClickButton

            Me.tsPageNumber.Items.Add(IBT)
            ' AddButton_Click and RemoveButton_Click both rely on this separator directly
            ' following each page button.
            Me.tsPageNumber.Items.Add(ToolStripSeparator1)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Re-reads the server time when the grid asks, for authorized users only.
    ''' </summary>
    Private Sub wcPriceTfex1_GetDateTimeServer() Handles wcPriceTfex1.GetDateTimeServer
        If Authorize Then
            wcPriceTfex1.TimeServer = MainConfig.DateTimeServer
        End If
    End Sub

    ''' <summary>
    ''' Forwards the hovered column and the grid's PictureBox to the portal; the leave handler below
    ''' forwards the tooltip flag the same way.
    ''' </summary>
    Private Sub wcPriceTfex1_MouseOverColumn(ByVal strColumn As String) Handles wcPriceTfex1.MouseOverColumn
        Try

            If Not wcPriceTfex1 Is Nothing Then
                mdiPortal.MouseOverColumn(wcPriceTfex1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceTfex1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcPriceTfex1.MouseLeaveColumn
        Try
            If Not wcPriceTfex1 Is Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Turns off the net profit, dividend and fundamental items, then lets the base class handle
    ''' the symbol.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcPriceTfex1.OpenWith
        NetProfitToolStripMenuItem.Enabled = False
        DividendAnalysisToolStripMenuItem.Enabled = False
        FundamentalToolStripMenuItem.Enabled = False
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
    ''' <summary>
    ''' Switches to the clicked page. While wcPriceTfex1.bIsGetWs is False, the click is undone and
    ''' the page does not change.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim TSB As ToolStripButton, i As Integer
            If sender.GetType Is GetType(ToolStripButton) Then
                TSB = sender
            Else
                Exit Sub
            End If

            If wcPriceTfex1.bIsGetWs = False Then

                ' Undoes CheckOnClick so that only the button for curPageName stays checked, then
                ' moves focus to the rename box.
                If TSB.Name <> curPageName Then
                    TSB.Checked = False
                Else
                    TSB.Checked = True
                End If
                TextBoxName.Focus()
                Exit Sub

            End If

            ' A hidden page button means a rename is open. A synthetic Enter commits it, and the
            ' button is then unchecked because TxtKeyDown checks it.
            For Each item As ToolStripItem In tsPageNumber.Items
                If item.GetType Is GetType(ToolStripButton) Then
                    If Not item.Visible Then
                        TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
                        DirectCast(item, ToolStripButton).Checked = False
                        Exit For
                    End If
                End If
            Next

            ' Makes the clicked button the only checked one and stores its name as the current
            ' page.
            curPageName = TSB.Name
            For Each item As ToolStripItem In tsPageNumber.Items
                If item.GetType Is GetType(ToolStripButton) Then
                    If item.Name = curPageName Then
                        DirectCast(item, ToolStripButton).Checked = True
                    Else
                        DirectCast(item, ToolStripButton).Checked = False
                    End If
                End If
            Next

            Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

            ' Clicking the page already shown stops here, after the checks are refreshed.
            If curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName) Then
                Exit Sub
            End If

            curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)

            ' -1 means no controller page has this name.
            If curPageIndex = -1 Then
                Exit Sub
            End If

            Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

            ' Tag Nothing means this page's symbols were never loaded into the grid, so the first
            ' visit clears the grid lists and loads them instead of just switching. A page with no
            ' symbols falls through to SetPageIndex.
            If TSB.Tag = Nothing Then
                TSB.Tag = 1
                Dim strGroup As String = Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST)
                If strGroup.Replace(";", "") <> "" Then
                    wcPriceTfex1.ClearAllGridList()
                    wcPriceTfex1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                    Exit Sub
                End If
            End If
            wcPriceTfex1.SetPageIndex(curPageIndex)

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Starts renaming the current page. The rename box, seeded with the button text, is inserted
    ''' at the button's position and the button is hidden. It does nothing unless bIsGetWs is True.
    ''' </summary>
    Private Sub DoubleClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            If wcPriceTfex1.bIsGetWs = False Then
                Exit Sub
            End If
            For Each item As ToolStripItem In tsPageNumber.Items
                ' Acts on the button named curPageName, not on sender.
                If item.Name = curPageName Then
                    TextBoxName.Tag = tsPageNumber.Items(tsPageNumber.Items.IndexOf(item))
                    TextBoxName.Text = tsPageNumber.Items(tsPageNumber.Items.IndexOf(item)).Text
                    tsPageNumber.Items(tsPageNumber.Items.IndexOf(item)).Visible = False
                    tsPageNumber.Items.Insert(tsPageNumber.Items.IndexOf(item), TextBoxName)
                    TextBoxName.Focus()
                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' On Enter (key code 13) ends a rename. It shows the button again, writes the text to the
    ''' button and the page, removes the box and saves the template, and an empty text keeps the
    ''' page's existing name. Other handlers call it with a made-up Enter to commit a pending
    ''' rename, and its errors are dropped silently.
    ''' </summary>
    Private Sub TxtKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = 13 Then
                TextBoxName.Tag.Visible = True
                If TextBoxName.Text = "" Then
                    TextBoxName.Text = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName
                End If
                TextBoxName.Tag.Text = TextBoxName.Text
                TextBoxName.Tag.Checked = True
                Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName = TextBoxName.Text
                curPageName = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).Name
                TextBoxName.Text = ""
                RemoveRenameBox(tsPageNumber, TextBoxName)
                MyBase.UpdateTemplate()
                Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    ''' <summary>
    ''' Both flash flags follow MainGeneral.Flash.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If Not wcPriceTfex1 Is Nothing Then
            wcPriceTfex1.Flash = ConvertFlagOption(MainGeneral.Flash)
            wcPriceTfex1.FlashBidOffVol = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Not wcPriceTfex1 Is Nothing Then
            wcPriceTfex1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    ''' <summary>
    ''' Copies the controller's colors, parsed from HTML color strings, and its font to the grid. It
    ''' then marks each of the four link menu items with image 3 of ImageList1 when that link's flag
    ''' is on.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcPriceTfex1 Is Nothing Then
                Exit Sub
            End If

            wcPriceTfex1.FlashColor = System.Drawing.ColorTranslator.FromHtml(Controller.FlashColor)
            wcPriceTfex1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcPriceTfex1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcPriceTfex1.FontSize = Controller.FontSize
            wcPriceTfex1.FontName = Controller.FontName
            wcPriceTfex1.BidOffVolUpColor = mdlMain.BidOffVolUpColor
            wcPriceTfex1.BidOffVolDownColor = mdlMain.BidOffVolDownColor

            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            Dim c As ToolStripItem
            For Each c In LinkToolStripMenuItem.DropDownItems
                Dim sLinkText As String = c.Text
                ' Menu items are matched by their text against the resContextMenu link labels; any
                ' other item is left alone.
                Select Case sLinkText
                    Case resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            c.Image = ImageList1.Images(3)
                        Else
                            c.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            c.Image = ImageList1.Images(3)
                        Else
                            c.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            c.Image = ImageList1.Images(3)
                        Else
                            c.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            c.Image = ImageList1.Images(3)
                        Else
                            c.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the portal-wide palette onto the grid. MyBase.UpdateColor sits outside the Try, so it
    ''' runs even when the grid is missing or a setter throws.
    ''' </summary>
    Public Overrides Sub UpdateColor()

        Try
            If wcPriceTfex1 Is Nothing Then
                Exit Sub
            End If
            With wcPriceTfex1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .NormalColor = MainColor.Normal
                .DownColor = MainColor.Down
                .DateTimeColor = MainColor.DateTime
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .PrevColor = MainColor.Prev
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .PoColor = MainColor.POpen
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FlashColor = MainColor.Flash

                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .BidOffVolUpColor = mdlMain.BidOffVolUpColor
                .BidOffVolDownColor = mdlMain.BidOffVolDownColor

            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        MyBase.UpdateColor()
    End Sub

#End Region

#Region "Control Events"
    Private Sub wcPriceTfex1_Activated() Handles wcPriceTfex1.Activated
        MyBase.Active()
    End Sub


    ''' <summary>
    ''' Column 2 opens a graph. Columns 3 and 4 send the symbol to linked windows, using the first
    ''' enabled link in the order 1 to 4.
    ''' </summary>
    Private Sub wcPriceTfex1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcPriceTfex1.DoubleClickColumn
        Try

            If Col = 2 AndAlso Symbol <> "" Then
                mdiPortal.OpenGraph(Symbol)
            ElseIf Col = 3 OrElse Col = 4 Then
                If Symbol <> "" Then
                    If FormLink Then
                        LinkModuleNumber = 1
                    ElseIf FormLink2 Then
                        LinkModuleNumber = 2
                    ElseIf FormLink3 Then
                        LinkModuleNumber = 3
                    ElseIf FormLink4 Then
                        LinkModuleNumber = 4
                    Else
                        LinkModuleNumber = -1
                    End If

                    ' "TFEX;symbol" goes to the portal's background worker; if that worker is
                    ' busy, the double click does nothing.
                    If LinkModuleNumber <> -1 AndAlso mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("TFEX;" & Symbol.Trim)
                    End If

                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub wcPriceTfex1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcPriceTfex1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' Writes a symbol edited in the grid back to the controller's page matrix, so the template
    ''' keeps it.
    ''' </summary>
    Private Sub wcPriceTfex1_ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte) Handles wcPriceTfex1.ItemChange
        Try
            Controller.SetPageMatrixParameter(Page, Row, resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the group combobox that StartGetWs disabled. tsPageNumber gets focus even if
    ''' LoadComplete throws.
    ''' </summary>
    Private Sub wcPriceTfex1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceTfex1.LoadComplete
        Try

            LoadComplete(Symbol, TypeSymbol)

            Me.ToolStripComboBox1.Enabled = True

        Catch ex As Exception

        End Try

        Me.tsPageNumber.Focus()
    End Sub

    Private Sub wcPriceTfex1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcPriceTfex1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Group selection stays disabled from StartGetWs until LoadComplete.
    ''' </summary>
    Private Sub wcPriceTfex1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceTfex1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
        Me.ToolStripComboBox1.Enabled = False
    End Sub

#End Region

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Private Sub Set_NewIndexController()

    End Sub

    ''' <summary>
    ''' Adds one page at the end, up to MaxP pages, with its button named "New Page". Any open
    ''' rename is committed first, and errors are dropped.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        If TextBoxName.Visible Then
            TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
        End If

        Try

            If Controller.Pages.Count >= CDbl(MaxP) Then
                Exit Sub
            End If
            Controller.AddPage(resModuleProperty.TEXT_SYMBOL_LIST)
            wcPriceTfex1.AddPage()

            ' CreatePageButton clamps Count + 1 to the new last page.
            CreatePageButton(Controller.Pages.Count + 1)
            UpdateTemplate()
            Controller.Pages(Controller.Pages.Count - 1).TextName = "New Page"
            ' Count - 2 is the new button, because the separator added after it is the last item.
            tsPageNumber.Items(tsPageNumber.Items.Count - 2).Text = "New Page"

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes the current page after confirmation, then selects the button that takes its place.
    ''' It runs only when more than one page exists and bIsGetWs is True.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Try
            Dim PagesName As String
            Dim index As Integer
            If Controller.Pages.Count > 1 Then
                If wcPriceTfex1.bIsGetWs Then

                    If TextBoxName.Visible Then
                        TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
                    End If

                    PagesName = Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName
                    If MsgBox("Do you want to remove page '" & PagesName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                        Controller.RemovePageByName(curPageName)
                        wcPriceTfex1.RemovePage(curPageIndex)
                        For Each item As ToolStripItem In tsPageNumber.Items
                            If item.Name = curPageName Then
                                index = tsPageNumber.Items.IndexOf(item)
                                ' The separator at index + 1 goes first; removing the button first
                                ' would shift the separator down to index.
                                tsPageNumber.Items.RemoveAt(index + 1)
                                tsPageNumber.Items.RemoveAt(index)
                                Try
                                    If tsPageNumber.Items.Count > 0 Then
                                        ' After the pair is removed, index holds the next page's
                                        ' button. If the last page was removed, nothing is at
                                        ' index, and the Catch falls back to the item at position
                                        ' 2 and page index 0.
                                        DirectCast(tsPageNumber.Items(index), ToolStripButton).Checked = True
                                        curPageIndex = Controller.GetIndexOFPageCollectionByName(DirectCast(tsPageNumber.Items(index), ToolStripButton).Name)
                                        curPageName = tsPageNumber.Items(index).Name

                                        Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                                        ' Follows the same first-visit rule as ClickButton: an
                                        ' unloaded page has its symbols loaded, while a loaded one
                                        ' is just shown.
                                        If tsPageNumber.Items(index).Tag Is Nothing Then
                                            tsPageNumber.Items(index).Tag = 1

                                            wcPriceTfex1.ClearAllGridList()

                                            If Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") <> "" Then
                                                wcPriceTfex1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                            End If
                                        Else
                                            tsPageNumber.Items(index).Tag = 1
                                            wcPriceTfex1.SetPageIndex(curPageIndex)
                                        End If
                                    End If
                                    ' Exit For in both branches ends the For Each right after the
                                    ' item collection changed.
                                    Exit For
                                Catch ex As Exception
                                    If tsPageNumber.Items.Count > 0 Then
                                        DirectCast(tsPageNumber.Items(2), ToolStripButton).Checked = True
                                        curPageIndex = 0
                                        curPageName = tsPageNumber.Items(2).Name

                                        Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                                        If DirectCast(tsPageNumber.Items(2), ToolStripButton).Tag Is Nothing Then
                                            tsPageNumber.Items(2).Tag = 1

                                            wcPriceTfex1.ClearAllGridList()

                                            If Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") <> "" Then
                                                wcPriceTfex1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                            End If
                                        Else
                                            tsPageNumber.Items(2).Tag = 1
                                            wcPriceTfex1.SetPageIndex(0)
                                        End If
                                    End If
                                    Exit For
                                End Try
                            End If
                        Next
                        ' Tells the grid the new current index, then saves the template.
                        wcPriceTfex1.SetNewPageIndex(curPageIndex)
                        Me.UpdateTemplate()
                    End If

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Clears the current page's symbols after confirmation. It commits any open rename first and
    ''' does nothing unless bIsGetWs is True.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If TextBoxName.Visible Then
            TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
        End If

        If Not wcPriceTfex1.bIsGetWs Then
            Exit Sub
        End If

        If MsgBox("Do you want to clear data of page '" & Controller.Pages(curPageIndex).TextName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        ' The worker's DoWork marshals ClearDataInPage back with Invoke, and the completion
        ' handler disposes the worker.
        Dim BgWork As New ComponentModel.BackgroundWorker
        AddHandler BgWork.DoWork, AddressOf ClearBgWorker_DoWork
        AddHandler BgWork.RunWorkerCompleted, AddressOf ClearBgWorker_Complate
        BgWork.RunWorkerAsync()
    End Sub

    Private Sub ClearBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub ClearBgWorker_Complate(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ClearDataInPage()
        If Not wcPriceTfex1 Is Nothing Then
            wcPriceTfex1.ClearListOfSymbol()
        End If
    End Sub

    ''' <summary>
    ''' Clicks on either toolbar, like form activation below, mark this window active through the
    ''' base class.
    ''' </summary>
    Private Sub ToolStrip2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsPageNumber.Click, ToolStrip2.Click
        MyBase.Active()
    End Sub

    Private Sub PriceTFEX_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Opens or retargets a bid/offer volume window. It uses BidOfferVolume when the symbol is in
    ''' dicSET and that feature is permitted, and otherwise uses BidOfferVolumeTFEX if that feature
    ''' is permitted.
    ''' </summary>
    Private Sub wcPriceTfex1_OpenBidOffPVol(ByVal Symbol As String) Handles wcPriceTfex1.OpenBidOffPVol
        Try

            If Symbol <> "" Then
                ' UniqID_BidVol names a window of this template. If a window with that FormID
                ' exists, it gets the symbol and is activated; otherwise a new window is created
                ' with "Symbol:" as its initial value.
                Dim UniqID As String = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_BidVol
                If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then

                    If UniqID = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        Try
                            For Each WinController As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If WinController.FormID = UniqID Then
                                    DirectCast(WinController.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    DirectCast(WinController.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception

                        End Try

                        ' Reached when no window matches or the search throws.
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                    If UniqID = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)

                    Else
                        Try
                            For Each WinController As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If WinController.FormID = UniqID Then
                                    DirectCast(WinController.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    DirectCast(WinController.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)

                    End If

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Passes a clicked bid or offer value to the portal's SetValueToKETrade, but only for a
    ''' non-empty symbol.
    ''' </summary>
    Private Sub wcPriceTfex1_SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) Handles wcPriceTfex1.SendBidOff
        Try
            If Symbol <> "" Then
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub
End Class
