' Hosts a futures-analysis grid (wcFuturesAnalysis1) in a module window and keeps its pages of
' symbol rows in step with the Controller's page collection and with a strip of page buttons in
' tsPageNumber. LoadTemplate builds the pages in one of three ways: from saved pages, from a
' "GROUP;ROWS#symbols" initial value, or from defaults or the matrix dialog. It then creates one
' button per page and fills the TFEX group combo box. Choosing a group in that box either opens a
' new window with such an initial value or rewrites pages of this window through ReloadGroupTFEX.
' The page buttons, the rename box and the Add, Remove and Clear buttons all share curPageName and
' curPageIndex, and a button's Tag marks whether its page's symbols are already loaded into the
' grid.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports TorneRel.Windows.Forms.FuturesAnalysis


''' <summary>
''' Inherits frmMainModule, whose Controller, UpdateTemplate, Active, LoadComplete and logging
''' members are called throughout this class.
''' </summary>
Public Class FuturesAnalysis
    Inherits frmMainModule

    ''' <summary>
    ''' Name of the current page as stored in Controller.Pages, which is also each page button's
    ''' Name and the key GetIndexOFPageCollectionByName looks up. It is not the display TextName,
    ''' and it is saved as the TEXT_CURRENT_PAGE parameter.
    ''' </summary>
    Dim curPageName As String
    ''' <summary>
    ''' Zero-based position of curPageName in Controller.Pages. ClickButton compares it with the
    ''' looked-up index so the page already shown is not reloaded.
    ''' </summary>
    Dim curPageIndex As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' One rename box shared by all page buttons. DoubleClickButton inserts it in place of the
    ''' hidden current button and stores that button in its Tag, and TxtKeyDown copies the text back
    ''' and removes the box.
    ''' </summary>
    Private TextBoxName As New ToolStripTextBox
    ''' <summary>
    ''' True only while LoadTemplate builds pages from an initial value. OpenTfexSymbol returns at
    ''' once while it is set, so selecting the stored group in LoadListOfTFEX does not open the
    ''' group again.
    ''' </summary>
    Private bDoCombobox As Boolean

    ''' <summary>
    ''' Page and row limits are kept as strings and converted with CInt where they are used. The "1"
    ''' values hold until LoadTemplate replaces them from resources.
    ''' </summary>
    Private DefaultP As String = "1"
    Private MinP As String = "1"
    Private MaxP As String = "1"
    Private DefaultR As String = "1"
    Private MinR As String = "1"
    Private MaxR As String = "1"

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Creates the grid control and copies the connection settings from MainConfig: user key,
    ''' proxy, HTTP and SOAP versions, keep-alive, timeout and service URL. It then registers the
    ''' control as this module's content. AddSetColorControls runs last because it reads
    ''' wcFuturesAnalysis1.ComboBox, which exists only after the control is created.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            InitializeComponent()

            With Me
                .wcFuturesAnalysis1 = New wcFuturesAnalysis
                .wcFuturesAnalysis1.Name = "wcFuturesAnalysis1"
                .wcFuturesAnalysis1.KeyAuth = MainConfig.UserID
                .wcFuturesAnalysis1.SetIProxy = MainConfig.Myproxy
                .wcFuturesAnalysis1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcFuturesAnalysis1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcFuturesAnalysis1.SetMySoapVersion = MainConfig.SoapVersion
                .wcFuturesAnalysis1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcFuturesAnalysis1.URL = MainConfig.WebService
                .wcFuturesAnalysis1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceFutureAnalysis
                .wcFuturesAnalysis1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .wcFuturesAnalysis1.ContextMenuStrip = ContextMenuStrip1
                .wcFuturesAnalysis1.Dock = DockStyle.Fill
                ' Offsets the grid list by the page-button strip's height plus one, so its top
                ' position follows tsPageNumber.
                .wcFuturesAnalysis1.oGridlist.TopPos = tsPageNumber.Height + 1
                .AddControl(.wcFuturesAnalysis1)
                .RefControl = .wcFuturesAnalysis1
            End With
            MyBase.AddContextMenu()
            Me.UseQueue(DataQueue.eDataQueue, False)
            Me.AddSetColorControls()
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Names permission parameters by member name. LoadListOfTFEX compares
    ''' REMOVE_INSTRUMENT_TYPE.ToString(), uppercased, with each permission parameter's uppercased
    ''' name.
    ''' </summary>
    Public Enum ParameterString As Integer
        REMOVE_INSTRUMENT_TYPE
    End Enum

    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization of this form. Setting the property
    ''' reloads the template when the user is authorized, so assigning Controller is what drives
    ''' LoadTemplate.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            MyBase.Controller = Value
            If Authorize Then Me.LoadTemplate()
        End Set
    End Property

    ''' <summary>
    ''' Picks one of three ways to build pages: restore saved pages, split Controller.InitialValue
    ''' into a group and its symbols, or create empty pages from defaults or the matrix dialog.
    ''' Unless the dialog was cancelled, it then adds one button per page, fills the group combo box
    ''' and calls LoadControl.
    ''' </summary>
    Public Overrides Sub LoadTemplate()

        Dim SymbolLists As String

        Try
            ' These limits come from resource strings and must parse as integers, because CInt is
            ' applied to them below. They are set before any branch reads them.
            DefaultP = My.Resources.resStrRowsColumn.TEXT_FUTURESANALYSIS_DEFAULT_PAGE
            DefaultR = My.Resources.resStrRowsColumn.TEXT_FUTURESANALYSIS_DEFAULT_ROW

            MinP = My.Resources.resStrRowsColumn.TEXT_FUTURESANALYSIS_MIN_PAGE
            MaxP = My.Resources.resStrRowsColumn.TEXT_FUTURESANALYSIS_MAX_PAGE
            MinR = My.Resources.resStrRowsColumn.TEXT_FUTURESANALYSIS_MIN_ROW
            MaxR = My.Resources.resStrRowsColumn.TEXT_FUTURESANALYSIS_MAX_ROW

            Me.ToolStripComboBox1.Text = "Select Group"


            ' Saved pages exist, so the stored current page name is reused. An empty name or "0"
            ' falls back to "1", and that fallback is written back to the controller.
            If Controller.Pages.Count <> 0 Then
                '-----------------------  old version ----------------------------
                curPageName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Nothing)
                If curPageName = "" Or curPageName = "0" Then
                    curPageName = "1"
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                End If

                ' The grid is sized with the page count and the current page's row count, then
                ' given the current page's symbols. A list made only of semicolons counts as empty
                ' and is not loaded.
                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)

                wcFuturesAnalysis1.InnitialPages(Controller.Pages.Count, Controller.Pages(curPageIndex).Matrixs.Count)

                SymbolLists = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcFuturesAnalysis1.nPageIndex = curPageIndex
                If SymbolLists.Replace(";", "") <> "" Then
                    wcFuturesAnalysis1.SymbolList = SymbolLists
                End If
                '-----------------------------------------------------------------
            ElseIf Controller.InitialValue <> "" Then

                ' Set before the combo box is filled further down, and cleared once LoadTemplate
                ' finishes.
                bDoCombobox = True
                Dim ObjectData() As String = Split(Controller.InitialValue, "#")
                Me.ToolStripComboBox1.Tag = Split(ObjectData(0), ";")(0)
                Dim arrAllSymbolLists() As String = Split(ObjectData(1), ";")

                ' The page count is first computed with DefaultR rows, so it already has a value
                ' if reading the row count fails.
                Dim numberOfPage As Integer = CInt(DefaultP)
                Dim numberOfRows As Integer = CInt(DefaultR)
                Dim tempIndex As Integer = 0
                ' Any failure while reading ROWS is caught: a missing part, a non-number, or a
                ' zero whose division gives Infinity and overflows Integer. Rows then fall back to
                ' DefaultR, and numberOfPage keeps the value computed with DefaultR.
                Try
                    'Get Number Page
                    numberOfPage = Math.Ceiling(arrAllSymbolLists.Length / numberOfRows)


                    '------------------row----------------------
                    numberOfRows = Split(ObjectData(0), ";")(1)

                    numberOfPage = Math.Ceiling(arrAllSymbolLists.Length / numberOfRows)
                Catch ex As Exception
                    numberOfRows = CInt(DefaultR)

                End Try

                ' A page count above MaxP is cut to MaxP. The fill loops below place at most
                ' Controller.Pages.Count times numberOfRows symbols, so any symbols beyond that
                ' are not placed.
                If numberOfPage > MaxP Then
                    numberOfPage = CInt(MaxP)
                End If

                Controller.InitialPage(numberOfPage, numberOfRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)


                ' Every page gets the uppercased group name with a 1-based suffix: GRP(1), GRP(2),
                ' GRP(3).
                For i As Integer = 0 To Controller.Pages.Count - 1
                    'Set default value
                    Controller.Pages(i).TextName = ToolStripComboBox1.Tag.ToString().ToUpper() + "(" + CStr(i + 1) + ")"
                Next

                ' Symbols fill row by row, then page by page, from one running tempIndex. Once
                ' they run out, the inner loop exits at once on each remaining page and leaves
                ' those rows unset. With 25 symbols and 10 rows, page 0 takes symbols 0-9, page 1
                ' takes 10-19 and page 2 takes 20-24.
                For i As Integer = 0 To Controller.Pages.Count - 1
                    For j As Integer = 0 To numberOfRows - 1
                        If arrAllSymbolLists.Length <= tempIndex Then Exit For
                        Controller.SetPageMatrixParameter(i, j, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, arrAllSymbolLists(tempIndex))

                        tempIndex += 1

                    Next
                Next

                ' Only page 0 is loaded into the grid here. The other pages load when their
                ' buttons are first clicked, because their Tag starts empty.
                wcFuturesAnalysis1.InnitialPages(numberOfPage, numberOfRows)
                wcFuturesAnalysis1.LoadSymbolList(Controller.Pages(0).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), 0)
                curPageName = "1"
                ' curPageIndex is an Integer, so "0" converts to 0, the page just loaded.
                curPageIndex = "0"

                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

            Else
                ' A builtin template whose parent name starts with "@" gets DefaultP pages of
                ' DefaultR rows without asking. Any other new template goes through
                ' SetMatrixCollection.
                If Mid(Controller.ParentTemplate, 1, 1) = "@" And Controller.Builtin Then
                    Controller.InitialPage(CInt(DefaultP), CInt(DefaultR), My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    wcFuturesAnalysis1.InnitialPages(CInt(DefaultP), CInt(DefaultR))

                Else
                    ' SetMatrixCollection is given the default, minimum and maximum rows and
                    ' pages. Its outcome is read back from _DialogCancelled, SetPages and SetRows.
                    SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_FUTURESANALYSIS, "FuturesAnalysis", CInt(DefaultR), CInt(MinR), CInt(MaxR), 0, 0, 0, CInt(DefaultP), CInt(MinP), CInt(MaxP), False)

                    If _DialogCancelled = False Then
                        Controller.InitialPage(SetPages, SetRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                        wcFuturesAnalysis1.InnitialPages(SetPages, SetRows)
                    End If
                End If
                curPageName = "1"
                curPageIndex = "0"
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, "1")

            End If

            ' When the dialog was cancelled, no buttons, group list or grid load are created.
            If _DialogCancelled = False Then
                If Controller.Pages.Count > 0 Then
                    ' CreatePageButton takes 1-based page numbers, so the loop runs from 1 to
                    ' Count.
                    For iPage As Integer = 1 To Controller.Pages.Count
                        CreatePageButton(iPage)
                    Next
                End If

                'Load List Of TFEX
                LoadListOfTFEX()

                wcFuturesAnalysis1.LoadControl()
            End If
            bDoCombobox = False
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Event from control"

    ''' <summary>
    ''' Pressing Enter in the group combo box opens the group shown, the same as picking it from the
    ''' list.
    ''' </summary>
    Private Sub ToolStripComboBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            OpenTfexSymbol()
        End If
    End Sub

    ''' <summary>
    ''' Opens the group chosen in ToolStripComboBox1. It looks up the group's symbols in
    ''' dicGroupTFEX and packs them as GROUP;ROWS#SYM1;SYM2, with ROWS taken from page 0's row
    ''' count. It then either opens a new window with that string or, after a second confirmation,
    ''' rewrites pages of this window through ReloadGroupTFEX.
    ''' </summary>
    Private Sub OpenTfexSymbol()
        Try
            Dim Result As MsgBoxResult = Nothing
            Dim SelectName As String = ""
            Dim SymbolsList As String = ""
            Dim listSymbol As String() = Nothing

            Try
                ' Returns while LoadTemplate is setting the stored group, and while the
                ' placeholder is shown.
                If bDoCombobox Or ToolStripComboBox1.Text = "Select Group" Then Exit Sub
                '---------------------------------------------------------------------------------
                Result = MsgBox("Do you want to open with new window?", vbQuestion + vbOKCancel + vbAbortRetryIgnore, "Confirm")


                ' The text is uppercased and trimmed so it matches the group key used in
                ' dicGroupTFEX.
                SelectName = ToolStripComboBox1.Text.ToUpper().Trim()
                listSymbol = dicGroupTFEX(SelectName).ToArray()
                SymbolsList = String.Join(";", listSymbol)
                ' Example: group GRP with symbols A, B and C and 10 rows on page 0 gives
                ' "GRP;10#A;B;C", the same form LoadTemplate splits from InitialValue.
                SymbolsList = SelectName & ";" & Controller.Pages(0).Matrixs.Count & "#" & SymbolsList

                ' The question above adds vbOKCancel (1) and vbAbortRetryIgnore (2) to make 3, the
                ' Yes/No/Cancel button set, which is why Yes, No and Cancel are the answers tested
                ' here.
                If Result = MsgBoxResult.Yes Then
                    'Open new windows
                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.FuturesAnalysis, 10, 35, 80, 50, False, SymbolsList, False)

                ElseIf Result = MsgBoxResult.No Then
                    '---------------------------------------------------------------------------------
                    'Ask for reload
                    If MsgBox("Do you want to clear window?", vbQuestion + vbYesNo, "Confirm") = MsgBoxResult.Yes Then
                        ' A No answer keeps the current window. Only a second Yes overwrites
                        ' pages, starting at the current one.
                        ReloadGroupTFEX(SelectName, listSymbol)
                    End If
                ElseIf Result = MsgBoxResult.Cancel Then
                    Exit Sub
                End If

            Catch ex As Exception
                AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try

        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Also fires when LoadListOfTFEX sets SelectedIndex or SelectedItem. The placeholder is
    ''' ignored here, and bDoCombobox stops the stored group from being opened again.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If ToolStripComboBox1.SelectedItem <> "Select Group" Then
            OpenTfexSymbol()
        End If
    End Sub

    ''' <summary>
    ''' Writes a group's symbols into the current page and the pages after it. It adds pages through
    ''' AddButton_Click when needed, up to MaxP, and renames each page it uses GROUP(1), GROUP(2)
    ''' and so on. Only the current page is loaded into the grid. Rows per page are taken from page
    ''' 0's row count.
    ''' </summary>
    Private Sub ReloadGroupTFEX(ByVal TypeNameGroupTFEX As String, ByVal ArrGroupSymbol As String())
        Try
            Dim maxSize As Integer
            Dim maxPage As Integer
            Dim curPage As Integer
            Dim addPageCount As Integer
            Dim currentButton As ToolStripButton
            Dim indexButton As Integer = 1
            Dim lastIndex As Integer = 0

            ' Pages needed. With 25 symbols and 10 rows, Math.Ceiling(2.5) gives 3.
            maxSize = Math.Ceiling(ArrGroupSymbol.Length / Controller.Pages(0).Matrixs.Count)
            ' maxPage is how many pages may still be added. curPage counts the current page plus
            ' those after it.
            maxPage = MaxP - Controller.Pages.Count
            curPage = Controller.Pages.Count - curPageIndex

            ' Worked case: MaxP 5, two pages, current index 1, 25 symbols, 10 rows. Then maxPage =
            ' 3, curPage = 1 and addPageCount = 3 - 1 = 2, which is below 3 and so is kept. A
            ' result of zero or less adds nothing, because the For below starts at 1.
            addPageCount = maxSize - curPage
            ' A need at or above the room left is capped to that room.
            If addPageCount > 0 And addPageCount >= maxPage Then
                addPageCount = maxPage
            ElseIf addPageCount > 0 And addPageCount < maxPage Then
                addPageCount = addPageCount
            End If

            ' Each call adds one page and its button and saves the template.
            For index As Integer = 1 To addPageCount Step 1
                AddButton_Click(Me, New EventArgs)
            Next

            Dim lastPage As Integer = 0

            ' Continuing the case: lastPage = 1 + 1 - 1 + 2 = 3, so indices 1 to 3 are written.
            ' With no pages added, lastPage is curPageIndex - 1 + maxSize; for example, 0 - 1 + 2
            ' = 1.
            If addPageCount > 0 Then
                lastPage = curPageIndex + curPage - 1 + addPageCount
            Else
                lastPage = curPageIndex - 1 + maxSize
            End If

            ' Keeps lastPage within the last index MaxP allows.
            If lastPage > MaxP - 1 Then lastPage = MaxP - 1

            ' Each page is titled with a running 1-based number. Every page except the current one
            ' has its button Tag cleared, so ClickButton reloads that page's symbols from the
            ' controller on the next visit.
            For indexCurPage As Integer = curPageIndex To lastPage Step 1
                ' The page index is passed as a string and matched against a count of
                ' ToolStripButtons only.
                currentButton = GetButtonIndexByPageIndex(CStr(indexCurPage))
                currentButton.Text = TypeNameGroupTFEX.ToUpper & "(" & indexButton & ")"
                If Not indexCurPage = curPageIndex Then currentButton.Tag = Nothing

                Controller.Pages(indexCurPage).TextName = TypeNameGroupTFEX.ToUpper & "(" & indexButton & ")"
                For indexTempIndex As Integer = 0 To Controller.Pages(0).Matrixs.Count - 1 Step 1
                    ' After the symbols run out, the remaining rows of the page are blanked and the
                    ' loop stops at the last row.
                    If lastIndex >= ArrGroupSymbol.Length Then
                        Controller.SetPageMatrixParameter(indexCurPage, indexTempIndex, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                        Continue For
                    End If
                    ' Continuing the case: page 1 gets symbols 0-9, page 2 gets 10-19, and page 3
                    ' gets 20-24 with its last five rows blanked.
                    Controller.SetPageMatrixParameter(indexCurPage, indexTempIndex, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, ArrGroupSymbol(lastIndex))

                    lastIndex += 1
                Next
                indexButton += 1
                ' Stops after the planned number of pages, or after the last existing page. In the
                ' case, indexButton reaches 4 after page 3, and 4 > 3 - 1 + 1 ends the loop.
                If indexButton > lastPage - curPageIndex + 1 OrElse (indexCurPage + 1) > Controller.Pages.Count - 1 Then
                    Exit For
                End If
            Next

            ' Only the current page is pushed to the grid. The current-page parameter and the
            ' controller are saved afterwards.
            wcFuturesAnalysis1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)

            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            UpdateController()

            Exit Sub
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub

    ''' <summary>
    ''' Returns the ToolStripButton at the given zero-based position, counting ToolStripButtons
    ''' only, so the separator placed after each page button does not shift the count. The string
    ''' index is compared with the Integer counter by conversion. Returns Nothing when no such
    ''' button exists.
    ''' </summary>
    Private Function GetButtonIndexByPageIndex(ByVal strPageIndex As String) As ToolStripButton
        Dim countButton As Integer
        Dim resultButton As ToolStripButton = Nothing
        Try
            For Each item In tsPageNumber.Items
                If TypeOf item Is ToolStripButton Then
                    If strPageIndex = countButton Then
                        resultButton = item
                        Exit For
                    End If
                    countButton += 1
                End If
            Next

        Catch ex As Exception

        End Try

        Return resultButton
    End Function
#End Region


    ''' <summary>
    ''' Refills the grid's symbol combo box with the single TFEX symbols and the option quote
    ''' symbols, then sorts it. Clearing first keeps repeated calls from duplicating entries.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If IsNothing(wcFuturesAnalysis1) = False Then
                wcFuturesAnalysis1.ComboBox.Items.Clear()
                wcFuturesAnalysis1.ComboBox.Items.AddRange(arrListTfexSingle.ToArray)
                wcFuturesAnalysis1.ComboBox.Items.AddRange(arrListTfexOptionQuoteSymbol.ToArray())
                wcFuturesAnalysis1.ComboBox.Sorted = True
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "On Refresh"

    ''' <summary>
    ''' Registers this window's tool strips and combo boxes in ControlToolStrips, ControlComboBoxs
    ''' and ControlToolStripComboBoxs, replacing any earlier lists. Nothing is registered without
    ''' authorization.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try

            If Authorize = False Then Exit Sub
            ControlToolStrips = New List(Of ToolStrip)
            ControlToolStrips.Add(ToolStrip2)
            ControlToolStrips.Add(tsPageNumber)

            ControlComboBoxs = New List(Of ComboBox)
            ControlComboBoxs.Add(wcFuturesAnalysis1.ComboBox)

            ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
            ControlToolStripComboBoxs.Add(ToolStripComboBox1)

        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Messages of type "3S" go only to the base handler. Every other type is passed as text to the
    ''' grid, and Symbol is not used on that path.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If MsgType = "3S" Then
                MyBase.DataInText(Text, MsgType, Symbol)
                Exit Sub
            End If
            wcFuturesAnalysis1.DataIn(Text)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Create pageButton"

    ''' <summary>
    ''' Adds one button for the 1-based page number, followed by a separator. Numbers above the page
    ''' count are clamped to the last page, which AddButton_Click relies on when it passes Count +
    ''' 1. The button's Name is the page Name used as a key. Its Text is the page's TextName, which
    ''' is set to the Name when empty.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim tsButton As New ToolStripButton
        Dim tsSparator As New ToolStripSeparator

        'Add button page Page 
        Try
            tsButton.DisplayStyle = ToolStripItemDisplayStyle.Text
            If IndexPage > Controller.Pages.Count Then
                IndexPage = Controller.Pages.Count
            End If

            tsButton.Name = Controller.Pages(IndexPage - 1).Name
            tsButton.Size = New System.Drawing.Size(34, 22)
            tsButton.ToolTipText = "Double click for rename page"
            tsButton.CheckOnClick = True
            If Controller.Pages(IndexPage - 1).TextName = "" Then
                tsButton.Text = tsButton.Name
                Controller.Pages(IndexPage - 1).TextName = tsButton.Name
            Else
                tsButton.Text = Controller.Pages(IndexPage - 1).TextName
            End If

            ' The current page's button starts checked with Tag 1, meaning its symbols are already
            ' in the grid. The other buttons start with an empty Tag, so their first click loads
            ' them.
            If IndexPage = (Controller.GetIndexOFPageCollectionByName(curPageName) + 1) Then
                tsButton.Checked = True

                tsButton.Tag = 1

                curPageName = tsButton.Name

                TextBoxName.Name = "txtName"
                TextBoxName.Size = New System.Drawing.Size(40, 20)
                ' Removing the handler before adding it keeps a single KeyDown handler on the
                ' shared rename box, however often this runs.
                RemoveHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                AddHandler TextBoxName.KeyDown, AddressOf TxtKeyDown

            End If

            tsButton.DoubleClickEnabled = True
            tsButton.Enabled = True
            AddHandler tsButton.DoubleClick, AddressOf DoubleClickButton
            AddHandler tsButton.Click, AddressOf ClickButton
            tsPageNumber.Items.Add(tsButton)
            tsPageNumber.Items.Add(tsSparator)

        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

#End Region

#End Region

#Region "On WebControl1 market event"

    ''' <summary>
    ''' Fills the group combo box with "Select Group" followed by the TFEX groups in
    ''' ComboboxListTFEX, leaving out those named in the REMOVE_INSTRUMENT_TYPE permission. It then
    ''' selects either the placeholder or the group stored in Tag.
    ''' </summary>
    Private Sub LoadListOfTFEX()
        Try
            ' The decoded removal list is read from the FuturesAnalysis permission only while
            ' strRemoveInstrumentType is empty. Once it holds a value, it is reused on later
            ' calls.
            If strRemoveInstrumentType = "" Then
                Dim clsPermission As clsPermission = Nothing
                If dictPermission.ContainsKey(FeatureType.FuturesAnalysis) Then
                    clsPermission = dictPermission.Item(FeatureType.FuturesAnalysis)
                    If Not clsPermission Is Nothing Then
                        For i As Integer = 0 To clsPermission.ParamList.Count - 1
                            Dim strKey As String = clsPermission.ParamList(i).Name.ToUpper
                            If strKey = SmartPortal.FuturesAnalysis.ParameterString.REMOVE_INSTRUMENT_TYPE.ToString().ToUpper Then
                                strRemoveInstrumentType = Decode(clsPermission.ParamList(i).Value)
                            End If
                        Next
                    End If
                End If
            End If


            '=========================================================================================================================
            Dim listRemoveElement As New List(Of String)
            If strRemoveInstrumentType <> "" Then
                ' The names are semicolon-separated and trimmed, so "A; B" removes A and B.
                Dim element() As String = strRemoveInstrumentType.Split(";")
                For i As Integer = 0 To UBound(element)
                    If Not listRemoveElement.Contains(element(i)) Then listRemoveElement.Add(element(i).Trim)
                Next
            End If

            ' The placeholder sits at index 0. The list is made drop-down only, so its text can
            ' only be one of the items.
            ToolStripComboBox1.Items.Add("Select Group")
            ToolStripComboBox1.DropDownStyle = ComboBoxStyle.DropDownList

            Dim listShowElement As New List(Of String)
            For i As Integer = 0 To UBound(ComboboxListTFEX)
                If Not listRemoveElement.Contains(ComboboxListTFEX(i)) Then listShowElement.Add(ComboboxListTFEX(i))
            Next


            ToolStripComboBox1.Items.AddRange(listShowElement.ToArray)
            ' Removes the item at index 1, the first group after the placeholder.
            ToolStripComboBox1.Items.RemoveAt(1)
            ' Tag holds the group taken from an initial value. When no group is stored, Tag
            ' compares equal to "" and the placeholder is selected.
            If ToolStripComboBox1.Tag = "" Then
                ToolStripComboBox1.SelectedIndex = 0
            Else
                ToolStripComboBox1.SelectedItem = ToolStripComboBox1.Tag
            End If
            '=========================================================================================================================

        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards hovering over a grid column to the main portal, together with the grid's picture
    ''' box.
    ''' </summary>
    Private Sub wcFuturesAnalysis1_MouseOverColumn(ByVal strColumn As String) Handles wcFuturesAnalysis1.MouseOverColumn
        Try
            If IsNothing(wcFuturesAnalysis1) = False Then
                Call mdiPortal.MouseOverColumn(wcFuturesAnalysis1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFuturesAnalysis1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcFuturesAnalysis1.MouseLeaveColumn
        Try
            If IsNothing(wcFuturesAnalysis1) = False Then
                Call mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


#Region "Overrides"

    ''' <summary>
    ''' On the grid's OpenWith event, the NetProfit, DividendAnalysis and Fundamental menu items are
    ''' disabled before the base handles the symbol.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcFuturesAnalysis1.OpenWith
        Me.NetProfitToolStripMenuItem.Enabled = False
        Me.DividendAnalysisToolStripMenuItem.Enabled = False
        Me.FundamentalToolStripMenuItem.Enabled = False
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

#End Region

    ''' <summary>
    ''' Switches pages when a page button is clicked. It first saves any open rename, checks only
    ''' the clicked button and stores its name as TEXT_CURRENT_PAGE. On the first visit (Tag
    ''' Nothing) it loads the page's symbols into the grid; otherwise it only moves the grid to that
    ''' page index.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim oObject As ToolStripButton
            If sender.GetType Is GetType(ToolStripButton) Then
                oObject = sender
            Else
                Exit Sub
            End If

            ' While wcFuturesAnalysis1.bGetWs is False, the switch is refused. CheckOnClick has
            ' already toggled the button, so its Checked state is set back to match whether it is
            ' the current page.
            If wcFuturesAnalysis1.bGetWs = False Then
                If oObject.Name <> curPageName Then
                    oObject.Checked = False

                Else
                    oObject.Checked = True
                End If
                TextBoxName.Focus()
                Exit Sub
            End If

            For Each eButton As ToolStripItem In tsPageNumber.Items
                If eButton.GetType Is GetType(ToolStripButton) Then
                    ' A hidden button is the one the rename box replaced. Enter is simulated so
                    ' the rename is saved before the switch.
                    If eButton.Visible = False Then
                        '               textBoxName rename page
                        TxtKeyDown(Me, New KeyEventArgs(Windows.Forms.Keys.Enter))
                        CType(eButton, ToolStripButton).Checked = False
                        Exit For
                    End If

                End If
            Next

            curPageName = oObject.Name

            For Each eButton As ToolStripItem In tsPageNumber.Items
                If eButton.GetType Is GetType(ToolStripButton) Then
                    If eButton.Name = curPageName Then
                        CType(eButton, ToolStripButton).Checked = True

                    Else
                        CType(eButton, ToolStripButton).Checked = False

                    End If
                End If
            Next

            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

            ' Clicking the page already shown changes nothing more. An unknown name (-1) also
            ' stops here.
            If curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName) Then
                Exit Sub
            Else
                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)

                If curPageIndex = -1 Then Exit Sub

                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                ' On the first visit since the Tag was cleared, the grid is cleared and refilled
                ' from the controller's symbol list. If that list is only semicolons, control
                ' falls through to SetPageIndex instead.
                If oObject.Tag = Nothing Then

                    oObject.Tag = 1

                    Dim SymbolLists As String
                    SymbolLists = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)

                    If SymbolLists.Replace(";", "") <> "" Then
                        wcFuturesAnalysis1.ClearAllGridList()
                        wcFuturesAnalysis1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                        Exit Sub
                    End If
                End If
                wcFuturesAnalysis1.SetPageIndex(curPageIndex)

            End If

        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Starts renaming the button whose Name equals curPageName, which may not be the button
    ''' clicked. That button is hidden and stored in TextBoxName.Tag, and the rename box is inserted
    ''' at its position. Nothing happens while bGetWs is False.
    ''' </summary>
    Private Sub DoubleClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If wcFuturesAnalysis1.bGetWs = False Then Exit Sub

            For Each eButton As ToolStripItem In tsPageNumber.Items
                If eButton.Name = curPageName Then

                    TextBoxName.Tag = tsPageNumber.Items(tsPageNumber.Items.IndexOf(eButton))
                    TextBoxName.Text = tsPageNumber.Items(tsPageNumber.Items.IndexOf(eButton)).Text

                    tsPageNumber.Items(tsPageNumber.Items.IndexOf(eButton)).Visible = False
                    tsPageNumber.Items.Insert(tsPageNumber.Items.IndexOf(eButton), TextBoxName)
                    TextBoxName.Focus()
                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Saves a rename when Enter is pressed. The hidden button is shown again with the new text, or
    ''' with the page's saved TextName when the box is empty. The page's TextName is updated, the
    ''' box is removed and the template is saved. Tag is used late-bound, so it must hold the
    ''' ToolStripButton that DoubleClickButton stored.
    ''' </summary>
    Private Sub TxtKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Then
                TextBoxName.Tag.Visible = True
                If TextBoxName.Text = "" Then
                    TextBoxName.Text = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName
                End If
                TextBoxName.Tag.Text = TextBoxName.Text
                TextBoxName.Tag.Checked = True


                Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName = TextBoxName.Text
                Me.curPageName = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).Name
                TextBoxName.Text = ""
                RemoveRenameBox(tsPageNumber, TextBoxName)
                MyBase.UpdateTemplate()
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "Click on property item"

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Applies the global flash option to the grid, and does nothing before the control exists.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If IsNothing(wcFuturesAnalysis1) = False Then
            wcFuturesAnalysis1.Flash = ConvertFlagOption(mdlMain.MainGeneral.Flash)
        End If
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If IsNothing(wcFuturesAnalysis1) = False Then
            wcFuturesAnalysis1.AutoComplete = ConvertFlagOption(mdlMain.MainGeneral.AutoComplete)
        End If
    End Sub


    ''' <summary>
    ''' Copies the controller's HTML color strings, font and four link flags to the grid and the
    ''' form. Each link menu item is matched by its text and shows image 3 of ImageList1 when its
    ''' link is on, and no image otherwise.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If IsNothing(wcFuturesAnalysis1) = False Then
                wcFuturesAnalysis1.FlashColor = System.Drawing.ColorTranslator.FromHtml(Controller.FlashColor)
                wcFuturesAnalysis1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
                wcFuturesAnalysis1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
                wcFuturesAnalysis1.FontSize = Controller.FontSize
                wcFuturesAnalysis1.FontName = Controller.FontName

                FormLink = Controller.Link1
                FormLink2 = Controller.Link2
                FormLink3 = Controller.Link3
                FormLink4 = Controller.Link4

                Dim eToolStripMenuItem As ToolStripItem

                For Each eToolStripMenuItem In LinkToolStripMenuItem.DropDownItems

                    Select Case eToolStripMenuItem.Text

                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                            If FormLink Then
                                eToolStripMenuItem.Image = ImageList1.Images(3)
                            Else
                                eToolStripMenuItem.Image = Nothing
                            End If

                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                            If FormLink2 Then
                                eToolStripMenuItem.Image = ImageList1.Images(3)
                            Else
                                eToolStripMenuItem.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                            If FormLink3 Then
                                eToolStripMenuItem.Image = ImageList1.Images(3)
                            Else
                                eToolStripMenuItem.Image = Nothing
                            End If

                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                            If FormLink4 Then
                                eToolStripMenuItem.Image = ImageList1.Images(3)

                            Else
                                eToolStripMenuItem.Image = Nothing
                            End If

                    End Select
                Next


            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Copies the global palette to the grid. The Exit Sub inside the Try leaves the method, so the
    ''' base UpdateColor runs only when the grid exists. An exception while copying is logged, and
    ''' the base call still runs.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If IsNothing(wcFuturesAnalysis1) Then Exit Sub
            With wcFuturesAnalysis1
                .BgColor = mdlMain.MainColor.Bg
                .CeilingColor = mdlMain.MainColor.Ceiling
                .DateTimeColor = mdlMain.MainColor.DateTime
                .DownColor = mdlMain.MainColor.Down
                .FlashColor = mdlMain.MainColor.Flash
                .FloorColor = mdlMain.MainColor.Floor
                .GridColor = mdlMain.MainColor.Grid
                .NoChgColor = mdlMain.MainColor.NoChg
                .UpColor = mdlMain.MainColor.Up
                .ValueColor = mdlMain.MainColor.Value
                .HeaderBgColor = mdlMain.MainColor.HeaderBg
                .FontHeaderColor = mdlMain.MainColor.FontHeader
                .SortHeaderBgColor = mdlMain.MainColor.SortHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()

    End Sub

#End Region

    Private Sub wcFuturesAnalysis1_Activated() Handles wcFuturesAnalysis1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Column 2 opens a graph for the symbol. Columns 3 and 4 send "TFEX;symbol" through the main
    ''' portal's worker when any link is on. Links are tried in order 1 to 4, so the lowest enabled
    ''' number is used. The request is dropped if the worker is busy.
    ''' </summary>
    Private Sub wcFuturesAnalysis1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcFuturesAnalysis1.DoubleClickColumn
        Try
            If Col = 2 Then
                If Symbol <> "" Then
                    mdiPortal.OpenGraph(Symbol)
                End If

            Else
                If Col = 3 OrElse Col = 4 Then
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

                        If LinkModuleNumber <> -1 Then
                            If mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then
                                mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("TFEX" & ";" & Symbol.Trim)
                            End If
                        End If

                    End If
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub wcFuturesAnalysis1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcFuturesAnalysis1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' Writes an edited row back to the controller, so ClickButton's reload from the controller
    ''' keeps the change. Page arrives as a Single and is converted with CInt.
    ''' </summary>
    Private Sub wcFuturesAnalysis1_ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte) Handles wcFuturesAnalysis1.ItemChange
        Try
            Controller.SetPageMatrixParameter(CInt(Page), Row, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' StartGetWs disables the group combo box and this handler enables it again, so no group can
    ''' be reloaded between those two events.
    ''' </summary>
    Private Sub wcFuturesAnalysis1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFuturesAnalysis1.LoadComplete
        Try
            MyBase.LoadComplete(Symbol, TypeSymbol)
            ToolStripComboBox1.Enabled = True
        Catch ex As Exception

        End Try
        tsPageNumber.Focus()
    End Sub

    Private Sub wcFuturesAnalysis1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcFuturesAnalysis1.SendErrorMsg
        MyBase.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcFuturesAnalysis1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFuturesAnalysis1.StartGetWs
        MyBase.StartGetWs(Symbol, TypeSymbol)
        ToolStripComboBox1.Enabled = False
    End Sub

#End Region


#Region "Top-left controls"

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    ''' <summary>
    ''' Adds a page at the end when fewer than MaxP pages exist, saving any open rename first. The
    ''' new button is at Items.Count - 2, because a separator follows it. Its title is set to "New
    ''' Page" after the template is saved.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        If TextBoxName.Visible Then TxtKeyDown(Me, New KeyEventArgs(Windows.Forms.Keys.Enter))
        Try
            If Controller.Pages.Count < MaxP Then
                Controller.AddPage(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcFuturesAnalysis1.AddPage()

                CreatePageButton(Controller.Pages.Count + 1)

                UpdateTemplate()

                Controller.Pages(Controller.Pages.Count - 1).TextName = "New Page"
                tsPageNumber.Items(tsPageNumber.Items.Count - 2).Text = "New Page"

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Removes the current page after confirmation. At least two pages must exist, and bGetWs must
    ''' be True.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Try
            If Controller.Pages.Count <= 1 Then Exit Sub
            If wcFuturesAnalysis1.bGetWs = False Then Exit Sub

            '---Rename-----------------------------------
            If TextBoxName.Visible Then TxtKeyDown(Me, New KeyEventArgs(Windows.Forms.Keys.Enter))


            If MsgBox("Do you want to remove page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "'?", vbQuestion + vbYesNo, "Confirm") <> vbYes Then Exit Sub
            Controller.RemovePageByName(curPageName)
            wcFuturesAnalysis1.RemovePage(curPageIndex)

            For Each eButton As ToolStripItem In tsPageNumber.Items

                If eButton.Name = curPageName Then
                    Dim i As Integer
                    i = tsPageNumber.Items.IndexOf(eButton)
                    ' The separator is removed first and then the button, so index i still points
                    ' at the button. Afterwards, i holds whatever followed, normally the next
                    ' page's button.
                    tsPageNumber.Items.RemoveAt(i + 1)
                    tsPageNumber.Items.RemoveAt(i)

                    ' When the removed page was the last, Items(i) is past the end and throws. The
                    ' Catch then selects the item at index 2 as page 0. In both paths, the
                    ' selected page loads its symbols if its Tag is empty; otherwise the grid only
                    ' changes index.
                    Try

                        If tsPageNumber.Items.Count > 0 Then
                            CType(tsPageNumber.Items(i), ToolStripButton).Checked = True

                            curPageIndex = Controller.GetIndexOFPageCollectionByName(CType(tsPageNumber.Items(i), ToolStripButton).Name)
                            curPageName = tsPageNumber.Items(i).Name
                            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                            If tsPageNumber.Items(i).Tag Is Nothing Then
                                tsPageNumber.Items(i).Tag = 1
                                wcFuturesAnalysis1.ClearAllGridList()
                                If Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") <> "" Then
                                    wcFuturesAnalysis1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                End If
                            Else
                                tsPageNumber.Items(i).Tag = 1
                                wcFuturesAnalysis1.SetPageIndex(curPageIndex)   'New method for wcFuturesAnalysis1
                            End If

                        End If

                    Catch ex As Exception
                        If tsPageNumber.Items.Count > 0 Then
                            CType(tsPageNumber.Items(2), ToolStripButton).Checked = True

                            curPageIndex = 0
                            curPageName = tsPageNumber.Items(2).Name
                            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

                            If CType(tsPageNumber.Items(2), ToolStripButton).Tag Is Nothing Then
                                tsPageNumber.Items(2).Tag = 1
                                wcFuturesAnalysis1.ClearAllGridList()
                                If Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") <> "" Then
                                    wcFuturesAnalysis1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                End If
                            Else
                                tsPageNumber.Items(2).Tag = 1
                                wcFuturesAnalysis1.SetPageIndex(0) ''New method for wcFuturesAnalysis1

                            End If

                        End If
                    End Try

                    Exit For
                End If

            Next
            ' Runs after either path, so the grid gets the new current index before the template
            ' is saved.
            wcFuturesAnalysis1.SetNewPageIndex(curPageIndex)
            UpdateTemplate()

        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Clears the symbols shown in the grid for the current page after confirmation. The
    ''' controller's stored symbol list is not touched here.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If TextBoxName.Visible Then TxtKeyDown(Me, New KeyEventArgs(Windows.Forms.Keys.Enter))

        If wcFuturesAnalysis1.bGetWs = False Then Exit Sub
        If MsgBox("Do you want to clear data of page '" & Controller.Pages(curPageIndex).TextName & "'?", vbQuestion + vbYesNo, "Confirm") <> vbYes Then Exit Sub

        ' The worker's DoWork only marshals ClearDataInPage back to the UI thread with Invoke, so
        ' the grid is changed on the thread that owns it. The completed handler disposes the
        ' worker.
        Dim bgWorker As New System.ComponentModel.BackgroundWorker()
        AddHandler bgWorker.DoWork, AddressOf ClearBgWorker_DoWork
        AddHandler bgWorker.RunWorkerCompleted, AddressOf ClearBgWorker_Complate
        bgWorker.RunWorkerAsync()
    End Sub

    Private Sub ClearBgWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage))
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ClearBgWorker_Complate(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Delegate type used by that Invoke call.
    ''' </summary>
    Public Delegate Sub ClearBgWorkerCallBack()
    Private Sub ClearDataInPage()
        If IsNothing(wcFuturesAnalysis1) = False Then
            wcFuturesAnalysis1.ClearListOfSymbol()
        End If
    End Sub

    ''' <summary>
    ''' Clicks on either tool strip, like activation of the form, mark this module as active in the
    ''' base.
    ''' </summary>
    Private Sub ToolStrip2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip2.Click, tsPageNumber.Click
        MyBase.Active()
    End Sub

    Private Sub FuturesAnalysis_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        MyBase.Active()
    End Sub

#End Region

End Class

''' <summary>
''' Queue interval (milliseconds) of this window's broadcast data, the 1 that most windows pass
''' to UseQueue.
''' </summary>
Public Enum DataQueue
    eDataQueue = 1
End Enum
