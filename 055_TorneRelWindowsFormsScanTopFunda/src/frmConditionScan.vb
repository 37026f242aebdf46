' Lets the user edit a set of scan conditions and named criteria for the wcScanTop object, then
' hands the result back to it. The constructor fills the symbol type, industry and sector combos.
' SetNewFormSetting adds one ConditionControl row per clsCondition through a BackgroundWorker that
' marshals back to the UI thread. dictIndexControl maps 1-based screen positions to rows; the
' up/down handlers swap both positions and map entries, and GetConditionList walks the map in
' order to serialize the rows. On OK the rows are validated, serialized, compared with the
' selected criteria and pushed into wcScanTop. bLoaded and bActive keep combo events from acting
' while the form itself changes selections.
Imports TorneRel.Libraries.WebService.wsEOD
Imports TorneRel.Libraries.WebService.wsCalculationService
Imports System.Text
Imports System.Reflection
Imports System.ComponentModel

Public Class frmConditionScan

    ''' <summary>
    ''' Matches the signature of InitialControlProcess, so the background worker's Me.Invoke can run
    ''' that method on the form's thread with the condition as its single argument.
    ''' </summary>
    Public Delegate Sub InitialControlHandler(ByVal oCondition As clsCondition) 'clsCondition
    ''' <summary>
    ''' Shared model for the whole form: symbol type, industry, sector, the current and default
    ''' condition lists, and the saved criteria name. It is set in the constructor and read without
    ''' null checks everywhere else.
    ''' </summary>
    Public wcScanTop As wcScanTopFundamental = Nothing
    ''' <summary>
    ''' Stays False until frmConditionScan_Load finishes. cmbSymbolType_SelectedIndexChanged and
    ''' LoadCriteria ignore events while it is False, so selections made during setup neither
    ''' rewrite wcScanTop.SymbolType nor raise the load-criteria prompt.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' Holds the row most recently built by NewControlCondition and is reassigned on each call. Its
    ''' events are wired with AddHandler per instance, not through a Handles clause.
    ''' </summary>
    Friend WithEvents newControl As ConditionControl = Nothing
    ''' <summary>
    ''' Key is the 1-based position of a row on screen, value is the row. The up/down swaps and
    ''' SetUsableButton read keys 1 and Count, so the keys must stay contiguous. Because it is a
    ''' SortedDictionary, Values come out in position order, which is the order in which conditions
    ''' get their Seq.
    ''' </summary>
    Private dictIndexControl As New SortedDictionary(Of Integer, ConditionControl)
    ''' <summary>
    ''' Created on the first AddCriteria that needs a name and reused by later calls.
    ''' </summary>
    Private frmInputBox As frmInput = Nothing
    ''' <summary>
    ''' True while this form changes cmbProfile itself (adding, removing or loading a criteria), so
    ''' that LoadCriteria, raised by SelectedValueChanged, skips its confirmation prompt.
    ''' </summary>
    Private bActive As Boolean = False
    ''' <summary>
    ''' Ordered log of ADD, REPLACE and REMOVE actions on criteria, exposed through Temp for whoever
    ''' opened the form.
    ''' </summary>
    Private oTemp As List(Of clsTemp) = New List(Of clsTemp)

    Public Property Temp() As List(Of clsTemp)
        Get
            Return oTemp
        End Get
        Set(ByVal value As List(Of clsTemp))
            oTemp = value
        End Set
    End Property

    ''' <summary>
    ''' Set to True by LoadConditonDefault after the conditions are reset to the defaults.
    ''' </summary>
    Private bJustDefault As Boolean
    Public Property JustDefault() As Boolean
        Get
            Return bJustDefault
        End Get
        Set(ByVal value As Boolean)
            bJustDefault = value
        End Set
    End Property

#Region "Combo Event"

    ''' <summary>
    ''' Called by every row when its comparison combo changes. All four inputs are disabled first
    ''' and then re-enabled to suit the choice. None leaves all four disabled. Between and
    ''' NotBetween enable both values and the sort combo. Any other comparison enables only the
    ''' drop-down on a DropDown row, or value 1 and sort on other rows.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(ByVal oNewControl As ConditionControl)
        Dim oCondition As clsCondition = Nothing
        Try

            oCondition = CType(oNewControl.Tag, clsCondition)
            oNewControl.tstxtConditionValue1.Enabled = False
            oNewControl.tstxtConditionValue2.Enabled = False
            oNewControl.tscboSortType.Enabled = False
            oNewControl.tscboDropDown.Enabled = False

            If (oNewControl.tscmbConditionList.SelectedItem = enumComparisons.None.ToString) Then
                oNewControl.tstxtConditionValue1.Enabled = False
                oNewControl.tstxtConditionValue2.Enabled = False
                oNewControl.tscboSortType.Enabled = False
            ElseIf (oNewControl.tscmbConditionList.SelectedItem = enumComparisons.Between.ToString) OrElse (oNewControl.tscmbConditionList.SelectedItem = GetComparisionString(enumComparisons.NotBetween)) Then
                oNewControl.tstxtConditionValue1.Enabled = True
                oNewControl.tstxtConditionValue2.Enabled = True
                oNewControl.tscboSortType.Enabled = True
            Else
                If oNewControl.ControlType = enumControlType.DropDown Then
                    oNewControl.tscboDropDown.Enabled = True
                Else
                    oNewControl.tstxtConditionValue1.Enabled = True
                    oNewControl.tstxtConditionValue2.Enabled = False
                    oNewControl.tscboSortType.Enabled = True
                End If

            End If
        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

#End Region

#Region "Control Click Event"

    ''' <summary>
    ''' Moves a row one place up by swapping it with the row at the position above. At position 1
    ''' the target becomes Count, so the first and last rows trade places; for example, with rows at
    ''' positions 1..3, clicking the first row swaps it with row 3. SetUsableButton normally
    ''' disables tsbtnImg1 on the first row.
    ''' </summary>
    Private Sub ControlClickUp(oNewControl As ConditionControl)
        Dim nControlIndex As Integer = 1
        Dim nIndex As Integer = 1
        Dim nMoveTo As Integer = 0
        Dim nMoveFrom As Integer = 0

        Dim oNewFocusControl As ConditionControl = Nothing

        Try

            ' The For Each reuses nControlIndex as its loop variable, so after Exit For it still
            ' holds the clicked row's position, which is used at the swap below.
            For Each nControlIndex In dictIndexControl.Keys

                ' Rows are matched by Name, compared case-insensitively. NewControlCondition sets
                ' the name from the condition's Tag.
                If (oNewControl.Name.ToLower() = dictIndexControl(nControlIndex).Name.ToLower()) Then
                    If (nControlIndex > 1) Then
                        nIndex = nControlIndex - 1
                    Else
                        nIndex = dictIndexControl.Count()
                    End If

                    Exit For

                End If

            Next

            ' Guards against a target position that has no row, for example when the dictionary is
            ' empty.
            If (dictIndexControl.ContainsKey(nIndex)) Then

                nMoveFrom = oNewControl.Top
                nMoveTo = dictIndexControl(nIndex).Top

                ' The row currently at the target position. It is fetched from the panel by name
                ' so that the same control is moved on screen and re-keyed below.
                oNewFocusControl = CType(pnlConditions.Controls(dictIndexControl(nIndex).Name), ConditionControl)

                ' Swaps the Top values. If the clicked row sits at Top 40 and the row above at Top
                ' 20, the clicked row moves to 20 and the other row to 40.
                pnlConditions.Controls.Item(dictIndexControl(nIndex).Name).Top = nMoveFrom
                pnlConditions.Controls.Item(oNewControl.Name).Top = nMoveTo

                ' Swaps the map entries as well, so that enumerating dictIndexControl.Values still
                ' follows the screen order used by GetConditionList.
                dictIndexControl(nIndex) = oNewControl
                dictIndexControl(nControlIndex) = oNewFocusControl

            End If

            ' The first and last rows may have changed, so the enabled state of the move buttons
            ' is recomputed.
            SetUsableButton()


        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves a row one place down by swapping it with the next position. When the row is already
    ''' last, nIndex keeps its initial 1, so ContainsKey(1) succeeds and the last row swaps with the
    ''' first. SetUsableButton normally disables tsbtnImg2 on the last row.
    ''' </summary>
    Private Sub ControlClickDown(oNewControl As ConditionControl)
        Dim nControlIndex As Integer = 1
        Dim nIndex As Integer = 1
        Dim nMoveTo As Integer = 0
        Dim nMoveFrom As Integer = 0

        Dim oNewFocusControl As ConditionControl = Nothing

        Try

            For Each nControlIndex In dictIndexControl.Keys
                If (oNewControl.Name.ToLower() = dictIndexControl(nControlIndex).Name.ToLower()) Then
                    ' Only a row below the last position gets a real next index; the last row
                    ' leaves the loop with nIndex unchanged.
                    If (nControlIndex < (dictIndexControl.Count())) Then
                        nIndex = nControlIndex + 1
                    Else
                        Exit For
                    End If

                    Exit For

                End If

            Next

            If (dictIndexControl.ContainsKey(nIndex)) Then

                nMoveFrom = oNewControl.Top
                nMoveTo = dictIndexControl(nIndex).Top

                oNewFocusControl = CType(pnlConditions.Controls(dictIndexControl(nIndex).Name), ConditionControl)

                ' Same Top swap as in ControlClickUp, written with the two assignments in the
                ' opposite order; the outcome is identical.
                pnlConditions.Controls.Item(oNewControl.Name).Top = nMoveTo
                pnlConditions.Controls.Item(dictIndexControl(nIndex).Name).Top = nMoveFrom

                dictIndexControl(nIndex) = oNewControl
                dictIndexControl(nControlIndex) = oNewFocusControl

            End If

            SetUsableButton()

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

#End Region

#Region "Selected change from condition list"

    ''' <summary>
    ''' Shows the industry combo only for TypeIndustry and the sector combo only for TypeSector, and
    ''' focuses whichever is shown; any other type hides both. btnOK_Click reads this Visible state
    ''' to blank industry and sector for default criteria.
    ''' </summary>
    Public Sub SetSymbolType()
        Try
            Select Case wcScanTop.SymbolType
                Case enumSymbolType.TypeIndustry
                    cmbSector.Visible = False
                    cmbIndustry.Visible = True
                    cmbIndustry.Focus()
                Case enumSymbolType.TypeSector
                    cmbIndustry.Visible = False
                    cmbSector.Visible = True
                    cmbSector.Focus()
                Case Else
                    cmbIndustry.Visible = False
                    cmbSector.Visible = False
            End Select

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds wcScanTop.oConditions.Conditions from the rows in position order. Each row's
    ''' current UI values are written into the clsCondition held in its Tag, Seq is set to the
    ''' 0-based position, and the list is then sorted. Unlike GetConditionList, it stores a
    ''' drop-down value as selected, without ChgNumberToString, and builds no string.
    ''' </summary>
    Public Sub SetConditionsProcess()
        Dim oNewControl As ConditionControl = Nothing
        Dim oCondition As clsCondition = Nothing

        Dim nIndex As Integer = Nothing

        Try

            nIndex = 0

            ' Cleared first so that the list holds only the conditions of rows still on screen.
            wcScanTop.oConditions.Conditions.Clear()

            For Each oTagControl As ConditionControl In dictIndexControl.Values

                If (TypeOf oTagControl Is ConditionControl AndAlso oTagControl.Tag IsNot Nothing) Then
                    oNewControl = CType(oTagControl, ConditionControl)
                    oCondition = CType(oNewControl.Tag, clsCondition)

                    ' Display comes from the row's checkbox only for Showed rows; other rows keep
                    ' the Display they already had.
                    If oCondition.ControlType = enumControlType.Showed Then
                        oCondition.Display = oNewControl.CheckBox.Checked
                    End If

                    oCondition.Comparision = ConvertToComparision(oNewControl.tscmbConditionList.SelectedItem)

                    If oNewControl.ControlType = enumControlType.DropDown Then
                        oCondition.Value1 = CStr(oNewControl.tscboDropDown.SelectedItem)
                    Else
                        oCondition.Value1 = FormatNumber(oNewControl.tstxtConditionValue1.Text)
                    End If

                    oCondition.Value2 = FormatNumber(oNewControl.tstxtConditionValue2.Text)

                    ' Sortable rows take the sort from their combo; other rows keep the fixed text
                    ' shown in their label.
                    If oCondition.Sortable = True Then
                        oCondition.SortType = ConvertSortType(oNewControl.tscboSortType.SelectedItem)
                    Else
                        oCondition.SortType = ConvertSortType(oNewControl.tslblSortType.Text)
                    End If

                    ' Seq is 0-based here. NewControlCondition places a row at Seq times the
                    ' header height, so Seq 0 is the top row.
                    oCondition.Seq = nIndex
                    oNewControl.Tag = oCondition
                    wcScanTop.oConditions.Conditions.Add(oCondition)

                    nIndex += 1
                End If

            Next

            wcScanTop.oConditions.Conditions.Sort(AddressOf Sort)

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try


    End Sub

    ''' <summary>
    ''' Counts the panel's ConditionControl rows that carry a Tag and adds one. With three tagged
    ''' rows it returns 4, the next 1-based position.
    ''' </summary>
    Private Function GetTopNewControl() As Integer
        Dim oControl As Control = Nothing
        Dim nControlIndex As Integer = 1

        For Each oControl In pnlConditions.Controls

            If (oControl IsNot Nothing) Then
                If (TypeOf oControl Is ConditionControl AndAlso CType(oControl, ConditionControl).Tag IsNot Nothing) Then
                    nControlIndex += 1
                End If
            End If

        Next

        Return nControlIndex
    End Function

    ''' <summary>
    ''' Linear, case-insensitive search of the panel's ConditionControl rows by name. Rows with an
    ''' empty name are skipped, and Nothing is returned when there is no match or an error occurs.
    ''' </summary>
    Private Function GetControlByName(strName As String) As Object
        Dim oNewControl As ConditionControl = Nothing
        Dim oControl As Object = Nothing

        Try

            For Each oControl In pnlConditions.Controls
                If (TypeOf oControl Is ConditionControl AndAlso CType(oControl, ConditionControl).Name <> "") Then
                    If (CType(oControl, ConditionControl).Name.ToLower() = strName.ToLower()) Then
                        oNewControl = CType(oControl, ConditionControl)
                        Exit For
                    End If
                End If
            Next

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

        Return oNewControl
    End Function

    ''' <summary>
    ''' Builds one row for a condition, wires its three events to this form, sizes it to the header
    ''' strip, adds it to the panel and registers it in dictIndexControl.
    ''' </summary>
    Public Sub NewControlCondition(oCon As clsCondition)
        Dim nAddIndex As Integer = 0
        Try

            newControl = New ConditionControl
            newControl.Tag = oCon

            ' Each event passes the row itself, so one set of form methods serves every row.
            AddHandler newControl.OrderingUp_Click, AddressOf ControlClickUp
            AddHandler newControl.OrderingDown_Click, AddressOf ControlClickDown
            AddHandler newControl.ComboBox_SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged

            With newControl
                .Width = tsHeader.Width - 20
                .Height = tsHeader.Height
                ' Stacks rows by sequence. For example, with a header 25 pixels high, Seq 2 gives
                ' Top 50.
                .Top = tsHeader.Height * CInt(oCon.Seq)
                ' The row's Name is the condition's Tag. LoadConditionSetting, CheckIsValid and
                ' SetConditionsCancel find rows with pnlConditions.Controls(oCon.Tag), and the
                ' move and button code compares these names.
                .Name = oCon.Tag
                .ControlType = oCon.ControlType
                .Checked = oCon.Display
                .ConditionList = oCon.ConditionList
                .ComparisionName = GetComparisionString(oCon.Comparision)

                ' Drop-down values are shown as whole numbers with digit grouping; for example,
                ' 1500 becomes "1,500". A non-numeric Value1 makes CDbl throw before Controls.Add,
                ' so that row is not added.
                If (oCon.ControlType = enumControlType.DropDown) Then
                    .ValueCondition1 = Format(CDbl(oCon.Value1), "#,##0")
                Else
                    .ValueCondition1 = FormatNumber(oCon.Value1)
                End If

                .ValueCondition2 = FormatNumber(oCon.Value2)
                .ValueList = oCon.ValueList
                .ConditionName = oCon.strDisplay
                .Sortable = oCon.Sortable
                .SortType = oCon.SortType

            End With

            pnlConditions.Controls.Add(newControl)

            ' The key is the panel child index plus one. Because Controls.Add appends, a row added
            ' to a panel that already holds n controls gets key n + 1. A key that already exists
            ' makes Add throw, and the catch below reports it.
            nAddIndex = pnlConditions.Controls.GetChildIndex(newControl) + 1

            dictIndexControl.Add(nAddIndex, newControl)

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the ';'-joined list of market choices and loads it into cmbSymbolType. Index 0 is
    ''' "ALL MARKET", which SetSelectedSymbolType and SetDefaultConditions fall back to. The item
    ''' texts, upper-cased, must match the Case labels in cmbSymbolType_SelectedIndexChanged.
    ''' </summary>
    Private Sub InitialSymbolType()

        Dim arrSymbol() As String = Nothing
        Dim strSymbolType As String = ""
        Dim strSET50FF As String = ""
        Dim strSET100FF As String = ""

        ' The optional SET50 and SET100 variants are placed directly after their base index by
        ' prefixing ';' to the name. When the flag is off the added text is empty, so no extra
        ' item appears.
        If (bIsSupportSET50FF) Then
            strSET50FF = ";" & strSET50FFUseName
        End If

        If (bIsSupportSET100FF) Then
            strSET100FF = ";" & strSET100FFUseName
        End If

        strSymbolType = "ALL MARKET" & ";" & "SET" & ";" & strSETExcludeDW & ";" & "MAI" & ";" & "SET50" & strSET50FF & ";" & "SET100" & strSET100FF & ";" & "sSET;SETCLMV;SETHD;" & strSETTHSIUseName & ";" & "SETWB;INDUSTRY;SECTOR;" & strDW

        ' DR and DRx are appended near the end only when their support flags are set; ETF and L&I
        ' ETF always close the list.
        If (bIsSupportDRGroup) Then
            strSymbolType = strSymbolType & ";" & "DR"
        End If

        If (bIsSupportDRxGroup) Then
            strSymbolType = strSymbolType & ";" & "DRx"
        End If

        strSymbolType = strSymbolType & ";" & "ETF;L&I ETF"

        Try
            arrSymbol = Split(strSymbolType, ";")

            cmbSymbolType.Items.Clear()
            cmbSymbolType.Items.AddRange(arrSymbol)

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' ListOfIndustry holds '|'-separated entries of the form name;number. For example, "A;1|B;2|"
    ''' yields items A and B, and the trailing empty piece is skipped. Only the name reaches the
    ''' combo. An entry without ';' makes arrValues(1) throw, which ends the loop with the earlier
    ''' names already added. Items are appended without clearing; here the method is called once,
    ''' from the constructor.
    ''' </summary>
    Private Sub InitialIndustry()
        Dim arrList() As String = Nothing
        Dim arrValues() As String = Nothing
        Dim nRow As Integer = 0
        Dim oSymbol As clsSymbolType = Nothing

        Try

            If (wcScanTop.ListOfIndustry <> "") Then
                arrValues = Nothing
                arrList = Split(wcScanTop.ListOfIndustry, "|")

                For nRow = 0 To arrList.Length() - 1
                    If (arrList(nRow) <> "") Then
                        arrValues = Split(arrList(nRow), ";")
                        If (arrValues(0) <> "") Then
                            oSymbol = New clsSymbolType()
                            oSymbol.Name = arrValues(0)
                            oSymbol.No = arrValues(1)
                            cmbIndustry.Items.Add(oSymbol.Name)
                        End If
                    End If
                Next
            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as InitialIndustry, applied to ListOfSector, except that the combo is cleared
    ''' first so that repeated calls do not duplicate items.
    ''' </summary>
    Private Sub InitialSector()
        Dim arrList() As String = Nothing
        Dim arrValues() As String = Nothing
        Dim nRow As Integer = 0
        Dim oSymbol As clsSymbolType = Nothing

        Try

            If (wcScanTop.ListOfSector <> "") Then
                cmbSector.Items.Clear()
                arrValues = Nothing
                arrList = Split(wcScanTop.ListOfSector, "|")

                For nRow = 0 To arrList.Length() - 1
                    If (arrList(nRow) <> "") Then
                        arrValues = Split(arrList(nRow), ";")
                        If (arrValues(0) <> "") Then
                            oSymbol = New clsSymbolType()
                            oSymbol.Name = arrValues(0)
                            oSymbol.No = arrValues(1)
                            cmbSector.Items.Add(oSymbol.Name)
                        End If
                    End If
                Next
            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' When wcScanTop has no sector and choices exist, selects the first one and writes it back, so
    ''' the model gets a sector. Otherwise the combo is selected by the stored name. Setting the
    ''' selection also raises cmbSector_SelectedIndexChanged, which writes the same value into
    ''' wcScanTop.
    ''' </summary>
    Private Sub SetSelectedSector()
        Try
            If (wcScanTop.Sector = "" AndAlso cmbSector.Items.Count() <> 0) Then
                cmbSector.SelectedIndex = 0
                wcScanTop.Sector = cmbSector.SelectedItem
            Else
                cmbSector.SelectedItem = wcScanTop.Sector

            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as SetSelectedSector, applied to the industry combo and wcScanTop.Industry.
    ''' </summary>
    Private Sub SetSelectedIndustry()

        Try
            If (wcScanTop.Industry = "" AndAlso cmbIndustry.Items.Count() <> 0) Then
                cmbIndustry.SelectedIndex = 0
                wcScanTop.Industry = cmbIndustry.SelectedItem
            Else
                cmbIndustry.SelectedItem = wcScanTop.Industry
            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' A positive numeric SymbolType is turned into the matching item through GetSymbolTypeIndex;
    ''' anything else selects index 0, "ALL MARKET". Nothing happens while the combo is empty.
    ''' </summary>
    Private Sub SetSelectedSymbolType()

        Try

            If (cmbSymbolType.Items.Count > 0) Then
                If (IsNumeric(wcScanTop.SymbolType) AndAlso wcScanTop.SymbolType > 0) Then
                    cmbSymbolType.SelectedItem = GetSymbolTypeIndex(CStr(wcScanTop.SymbolType))
                Else
                    cmbSymbolType.SelectedIndex = 0
                End If
            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

#End Region

#Region "Constructor: New"

    ''' <summary>
    ''' Runs before the form is shown. The combos are filled from wcScanTop, and SetSymbolType then
    ''' sets industry and sector visibility from the incoming SymbolType. bLoaded is still False, so
    ''' selection events raised here do not change the model.
    ''' </summary>
    Public Sub New(ByRef ScanTopFundamental As wcScanTopFundamental)
        InitializeComponent()

        wcScanTop = ScanTopFundamental

        InitialSymbolType()
        InitialIndustry()
        InitialSector()

        SetSymbolType()


    End Sub

#End Region

#Region "Load form: SetConditionsCancel"

    ''' <summary>
    ''' Rebuilds only the position map: rows are looked up by the Tag of each condition in
    ''' wcScanTop.oConditions and keyed 1, 2, 3 in list order. Row Top values on screen are not
    ''' touched.
    ''' </summary>
    Public Sub SetConditionsCancel()
        Dim oControl As ConditionControl = Nothing
        Dim nIndex As Integer = 1

        Try
            dictIndexControl.Clear()

            For Each oCon As clsCondition In wcScanTop.oConditions.Conditions

                ' Looking up a missing name returns Nothing, which fails the TypeOf test, so
                ' conditions without a row are skipped and keep the keys contiguous.
                oControl = CType(pnlConditions.Controls(oCon.Tag), ConditionControl)

                If TypeOf oControl Is ConditionControl AndAlso oControl.Tag IsNot Nothing Then
                    dictIndexControl.Add(nIndex, oControl)
                    nIndex += 1
                End If

            Next

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the enabled state of the two move buttons on each tagged row. Only Ordering rows can
    ''' move: the row at key 1 gets tsbtnImg1 disabled, the row at key Count gets tsbtnImg2
    ''' disabled, and rows in between get both enabled. Rows of any other type get both disabled.
    ''' When one row is both first and last, the first-row branch wins.
    ''' </summary>
    Private Sub SetUsableButton()
        Dim oFirstControl As ConditionControl = Nothing
        Dim oLastControl As ConditionControl = Nothing

        Dim oControl As Object = Nothing

        Try

            ' With an empty map, keys 1 and Count do not exist, so the method leaves every button
            ' as it is.
            If (dictIndexControl.Count > 0) Then

                oFirstControl = CType(dictIndexControl(1), ConditionControl)
                oLastControl = CType(dictIndexControl(dictIndexControl.Count()), ConditionControl)

                For Each oControl In pnlConditions.Controls

                    If (TypeOf oControl Is ConditionControl AndAlso CType(oControl, ConditionControl).Tag IsNot Nothing) Then

                        If (CType(oControl, ConditionControl).ControlType = enumControlType.Ordering) Then

                            If CType(oControl, ConditionControl).Name.ToLower() = oFirstControl.Name.ToLower() Then
                                CType(oControl, ConditionControl).tsbtnImg1.Enabled = False
                                CType(oControl, ConditionControl).tsbtnImg2.Enabled = True
                            ElseIf CType(oControl, ConditionControl).Name.ToLower() = oLastControl.Name.ToLower() Then
                                CType(oControl, ConditionControl).tsbtnImg1.Enabled = True
                                CType(oControl, ConditionControl).tsbtnImg2.Enabled = False
                            Else
                                CType(oControl, ConditionControl).tsbtnImg1.Enabled = True
                                CType(oControl, ConditionControl).tsbtnImg2.Enabled = True
                            End If

                        Else
                            CType(oControl, ConditionControl).tsbtnImg1.Enabled = False
                            CType(oControl, ConditionControl).tsbtnImg2.Enabled = False
                        End If

                    End If

                Next

            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

#End Region

#Region "btnOK_Click: Check is valid"

    ''' <summary>
    ''' Walks the conditions in wcScanTop.oConditions order and checks each matching row's text
    ''' inputs. Between and NotBetween need two numbers with value 1 not above value 2; for example,
    ''' 10 and 5 fail and focus value 1. Other comparisons except None need a numeric value 1, and
    ''' DropDown rows are not checked. The first failing row gets focus and ends the loop.
    ''' </summary>
    Private Function CheckIsValid() As Boolean
        Dim bIsValid As Boolean = True
        Dim strRet As String = ""
        Dim oControl As ConditionControl = Nothing

        Try

            For Each oCon As clsCondition In wcScanTop.oConditions.Conditions

                oControl = CType(pnlConditions.Controls(oCon.Tag), ConditionControl)

                If TypeOf oControl Is ConditionControl AndAlso oControl.Tag IsNot Nothing Then

                    ' Taken before the checks, so when the loop stops early strRet names the row
                    ' that failed and the message can point to it.
                    strRet = oControl.tslblConditionName.Text

                    If ((oControl.tscmbConditionList.SelectedItem = enumComparisons.Between.ToString) OrElse (oControl.tscmbConditionList.SelectedItem = GetComparisionString(enumComparisons.NotBetween))) Then
                        If Not IsNumeric(oControl.tstxtConditionValue1.Text) Then
                            bIsValid = False
                            oControl.tstxtConditionValue1.Focus()
                            Exit For
                        ElseIf Not IsNumeric(oControl.tstxtConditionValue2.Text) Then
                            bIsValid = False
                            oControl.tstxtConditionValue2.Focus()
                            Exit For
                        Else
                            If (CDbl(oControl.tstxtConditionValue1.Text) > CDbl(oControl.tstxtConditionValue2.Text)) Then
                                bIsValid = False
                                oControl.tstxtConditionValue1.Focus()
                                Exit For
                            End If
                        End If
                    Else
                        If ((oControl.tscmbConditionList.SelectedItem <> enumComparisons.None.ToString) AndAlso (oControl.ControlType <> enumControlType.DropDown)) Then
                            If Not IsNumeric(oControl.tstxtConditionValue1.Text) Then
                                bIsValid = False
                                oControl.tstxtConditionValue1.Focus()
                                Exit For
                            End If
                        End If
                    End If
                End If

            Next

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

        If Not bIsValid Then

            ShowMsgBox(strRet)

        End If

        Return bIsValid

    End Function

    ''' <summary>
    ''' Removes '*' characters and surrounding spaces from the row label before showing it; for
    ''' example, " P/E * " becomes "P/E".
    ''' </summary>
    Private Sub ShowMsgBox(strRet As String)
        strRet = strRet.Replace("*", "")
        strRet = strRet.Trim()
        MsgBox("Condition value is invalid in '" & strRet & "' option. Please check your condition again.", MsgBoxStyle.Exclamation, "Alert Warning")

    End Sub

#End Region

#Region "Enable default condition"

    ''' <summary>
    ''' Resets the market choice to "ALL MARKET" and the industry and sector combos to their first
    ''' items, then refills the current condition list from oDefaultConditions. dictIndexControl is
    ''' emptied, and the rows on screen are not rebuilt here. Changing cmbSymbolType raises its
    ''' handler, which after load also maps the first item to TypeAll.
    ''' </summary>
    Public Sub SetDefaultConditions()

        Try

            wcScanTop.SymbolType = enumSymbolType.TypeAll

            If (cmbSymbolType.SelectedIndex > 0) Then
                cmbSymbolType.SelectedIndex = 0
            End If

            If cmbIndustry.SelectedIndex > 0 Then
                cmbIndustry.SelectedIndex = 0
            End If

            If cmbSector.SelectedIndex > 0 Then
                cmbSector.SelectedIndex = 0
            End If

            wcScanTop.oConditions.Conditions.Clear()
            dictIndexControl.Clear()

            For Each oCon As clsCondition In wcScanTop.oDefaultConditions.Conditions
                wcScanTop.oConditions.Conditions.Add(oCon)
            Next

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds cmbProfile: the "Select Criteria" placeholder at index 0, default criteria sorted
    ''' by name, then a separator and the other criteria sorted by name. A CriteriaName repeated
    ''' within one group makes SortedList.Add throw, which the catch reports with the list partly
    ''' filled. Callers set bLoaded False or bActive True first, because the selection made here
    ''' raises SelectedValueChanged and so LoadCriteria.
    ''' </summary>
    Private Sub InitialCriteria(Optional strAdded As String = "")
        Dim oCriteria As clsCriteria = Nothing
        Dim sKey As String = ""

        Try
            cmbProfile.Items.Clear()
            cmbProfile.AutoCompleteCustomSource.Clear()
            cmbProfile.Items.Add("Select Criteria")

            If wcScanTop.Criteria IsNot Nothing AndAlso wcScanTop.Criteria.Count > 0 Then

                oCriteria = Nothing
                Dim listDefault As New SortedList(Of String, clsCriteria)
                Dim listNormal As New SortedList(Of String, clsCriteria)

                For Each sKey In wcScanTop.Criteria.Keys
                    oCriteria = wcScanTop.Criteria(sKey)
                    If oCriteria.IsDefault Then
                        listDefault.Add(oCriteria.CriteriaName, oCriteria)
                    Else
                        listNormal.Add(oCriteria.CriteriaName, oCriteria)
                    End If
                Next

                For Each oCriteria In listDefault.Values
                    cmbProfile.Items.Add(oCriteria)
                Next

                If listNormal.Count > 0 Then
                    ' AddCriteria recognizes this exact separator text and ignores it as a
                    ' selection.
                    cmbProfile.Items.Add("--------------------------------")
                    For Each oCriteria In listNormal.Values
                        cmbProfile.Items.Add(oCriteria)
                    Next
                End If

                ' strAdded, when given, wins. Otherwise the placeholder is chosen when
                ' SaveCriteria is the placeholder, or is empty while a non-All market is set. A
                ' saved name known to dictCriteria is chosen next, and DefaultProfileName is the
                ' last resort. The items come from wcScanTop.Criteria, while the name check uses
                ' dictCriteria.
                If strAdded = "" Then

                    If (wcScanTop.SaveCriteria = "Select Criteria" OrElse (wcScanTop.SaveCriteria = "" AndAlso wcScanTop.SymbolType <> enumSymbolType.TypeAll)) Then
                        cmbProfile.SelectedIndex = 0
                    ElseIf (wcScanTop.SaveCriteria <> "" AndAlso dictCriteria.ContainsKey(wcScanTop.SaveCriteria)) Then
                        cmbProfile.Text = wcScanTop.SaveCriteria
                    Else
                        cmbProfile.Text = wcScanTop.DefaultProfileName
                    End If
                Else
                    cmbProfile.Text = strAdded
                End If


            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

#End Region

#Region "Load form: LoadConditionSetting"

    ''' <summary>
    ''' Scrolls the panel back to the top, setting VerticalScroll and also AutoScrollPosition while
    ''' keeping its X. Row Top values are computed from 0 and are relative to the current scroll, so
    ''' this must run before rows are restacked.
    ''' </summary>
    Private Sub SetScrollBarPosition()
        Try
            Me.pnlConditions.VerticalScroll.Value = 0
            Me.pnlConditions.AutoScrollPosition = New Point(Me.pnlConditions.AutoScrollPosition.X, 0)
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Pushes wcScanTop.oConditions into the existing rows, found by Tag name, in list order. Each
    ''' row gets its comparison, values and sort, is restacked at (n - 1) times the header height
    ''' and is keyed n in dictIndexControl. For example, with a 25-pixel header, the third condition
    ''' goes to Top 50 under key 3. Conditions without a row are skipped.
    ''' </summary>
    Private Sub LoadConditionSetting()
        Dim oControl As ConditionControl = Nothing
        Dim oCon As clsCondition = Nothing

        Dim nIndex As Integer = 1

        Try

            dictIndexControl.Clear()
            SetScrollBarPosition()

            For Each oCon In wcScanTop.oConditions.Conditions

                oControl = CType(pnlConditions.Controls(oCon.Tag), ConditionControl)

                If TypeOf oControl Is ConditionControl AndAlso oControl.Tag IsNot Nothing Then
                    ' Drop-down rows show Value1 through ChgNumberToString and leave the checkbox
                    ' and sort untouched.
                    If (oControl.ControlType = enumControlType.DropDown) Then
                        oControl.tscmbConditionList.SelectedItem = GetComparisionString(oCon.Comparision)
                        oControl.tscboDropDown.SelectedItem = ChgNumberToString(oCon.Value1)
                    Else
                        oControl.Checked = oCon.Display
                        oControl.tscmbConditionList.SelectedItem = GetComparisionString(oCon.Comparision)
                        oControl.tstxtConditionValue1.Text = FormatNumber(oCon.Value1)
                        oControl.tstxtConditionValue2.Text = FormatNumber(oCon.Value2)
                        If oCon.Sortable = True Then
                            oControl.tscboSortType.SelectedItem = GetSortTypeString(oCon.SortType)
                        Else
                            oControl.tslblSortType.Text = GetSortTypeString(oCon.SortType)
                        End If

                    End If
                    ' The row now holds this list's condition object, so later reads such as
                    ' GetConditionList write the UI values into it.
                    oControl.Tag = oCon
                    oControl.Top = tsHeader.Height * (nIndex - 1)
                    dictIndexControl.Add(nIndex, oControl)
                    nIndex += 1
                End If
            Next


        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        Finally
            ' Runs even after an error: the market combo is selected first, then industry and
            ' sector, then visibility, then the move buttons, so the combos always reflect the
            ' model after a load.
            SetSelectedSymbolType()
            SetSelectedIndustry()
            SetSelectedSector()
            SetSymbolType()

            SetUsableButton()
        End Try

    End Sub

    ''' <summary>
    ''' Adds one row asynchronously. A new BackgroundWorker per call runs DoWork on a pool thread,
    ''' which only invokes back onto the form's thread, where the control is created. When several
    ''' calls run close together, rows are added in the order the invokes arrive, while their Top
    ''' still comes from Seq.
    ''' </summary>
    Public Sub SetNewFormSetting(oCondition As clsCondition)
        Dim bwInitialControl As BackgroundWorker = Nothing
        Try

            bwInitialControl = New BackgroundWorker()
            AddHandler bwInitialControl.DoWork, AddressOf InitialControlBgWorker_DoWork
            bwInitialControl.RunWorkerAsync(oCondition)

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    Private Sub InitialControlBgWorker_DoWork(sender As Object, e As DoWorkEventArgs)
        Try

            ' Me.Invoke blocks the worker until InitialControlProcess has finished on the UI
            ' thread. e.Argument is the clsCondition given to RunWorkerAsync.
            Me.Invoke(New InitialControlHandler(AddressOf InitialControlProcess), New Object() {e.Argument})

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    Private Sub InitialControlProcess(ByVal oCondition As clsCondition) 'clsCondition 
        Try
            NewControlCondition(oCondition)

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns auto-scrolling off while the conditions are reset, refreshes the move buttons and
    ''' marks JustDefault before turning auto-scrolling back on.
    ''' </summary>
    Private Sub LoadConditonDefault()
        pnlConditions.AutoScroll = False
        SetDefaultConditions()
        SetUsableButton()
        JustDefault = True
        pnlConditions.AutoScroll = True
    End Sub
#End Region

#Region "Criteria List"

    ''' <summary>
    ''' Serializes the rows in position order and also writes each row's UI values back into its
    ''' condition, with Seq set to the 0-based position. Each condition becomes 13 ';'-separated
    ''' fields followed by '|': position, Tag, comparison, Value1, Value2, sort, Display flag,
    ''' Permission, control type, Sortable flag, drop-down list, ValueList and strDisplay.
    ''' btnOK_Click compares this string case-insensitively with a saved criteria's Conditions.
    ''' </summary>
    Private Function GetConditionList()
        Dim sRet As String = ""
        Dim oNewControl As ConditionControl = Nothing
        Dim oCondition As clsCondition = Nothing
        Dim strDropDownList As String = ""
        Dim sbFields As New StringBuilder()

        Dim nIndex As Integer = Nothing
        Try

            nIndex = 0

            For Each oTagControl As ConditionControl In dictIndexControl.Values

                If (TypeOf oTagControl Is ConditionControl AndAlso oTagControl.Tag IsNot Nothing) Then
                    oNewControl = CType(oTagControl, ConditionControl)
                    oCondition = CType(oNewControl.Tag, clsCondition)

                    If oCondition.ControlType = enumControlType.Showed Then
                        oCondition.Display = oNewControl.CheckBox.Checked
                    End If

                    oCondition.Comparision = ConvertToComparision(oNewControl.tscmbConditionList.SelectedItem)

                    ' Drop-down values pass through ChgNumberToString here, matching the
                    ' conversion LoadConditionSetting applies when it shows them.
                    If oNewControl.ControlType = enumControlType.DropDown Then
                        oCondition.Value1 = ChgNumberToString(CStr(oNewControl.tscboDropDown.SelectedItem))
                    Else
                        oCondition.Value1 = FormatNumber(oNewControl.tstxtConditionValue1.Text)
                    End If

                    oCondition.Value2 = FormatNumber(oNewControl.tstxtConditionValue2.Text)

                    ' Drop-down rows keep their existing SortType and contribute their
                    ' ConditionList as the drop-down field; for other rows that field is written
                    ' empty.
                    If oCondition.ControlType <> enumControlType.DropDown Then
                        If oCondition.Sortable = True Then
                            oCondition.SortType = ConvertSortType(oNewControl.tscboSortType.SelectedItem)
                        Else
                            oCondition.SortType = ConvertSortType(oNewControl.tslblSortType.Text)
                        End If
                    Else
                        strDropDownList = oCondition.ConditionList
                    End If

                    oCondition.Seq = nIndex

                    With sbFields
                        .Append(nIndex)
                        .Append(";").Append(oCondition.Tag)
                        .Append(";").Append(oCondition.Comparision)
                        .Append(";").Append(oCondition.Value1)
                        .Append(";").Append(oCondition.Value2)
                        .Append(";").Append(oCondition.SortType)
                        .Append(";").Append(GetFlagByBoolean(oCondition.Display))
                        .Append(";").Append(oCondition.Permission)
                        .Append(";").Append(oCondition.ControlType)
                        .Append(";").Append(GetFlagByBoolean(oCondition.Sortable))
                        .Append(";").Append(strDropDownList)
                        .Append(";").Append(oCondition.ValueList)
                        .Append(";").Append(oCondition.strDisplay)
                        .Append("|")
                    End With

                    nIndex += 1
                    ' Reset after each row so the next row does not inherit a drop-down list.
                    strDropDownList = ""
                End If

            Next

            sRet = sbFields.ToString()
            NormalizeString(sRet)

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

        Return sRet
    End Function

    ''' <summary>
    ''' Saves the current settings as a criteria. A selected separator does nothing. A selected
    ''' default profile goes straight to a name prompt for a new criteria. Any other criteria, or
    ''' typed text other than the placeholder, first asks whether to replace it: Yes replaces, No
    ''' falls through to the name prompt, and Cancel stops. With the placeholder selected, the user
    ''' is asked for a name directly. A name the user confirms becomes a new criteria from
    ''' wcScanTop's state, logged as ADD, and the list is rebuilt with it selected.
    ''' </summary>
    Private Sub AddCriteria()
        Dim bNotShowWarning As Boolean = False
        Dim oCriteria As clsCriteria = Nothing
        Dim oTemp As clsTemp = Nothing
        Dim strInput As String = ""

        Try


            If (cmbProfile.SelectedItem IsNot Nothing) Then

                bNotShowWarning = False
                If Not (TypeOf cmbProfile.SelectedItem Is clsCriteria) AndAlso cmbProfile.Text = "--------------------------------" Then
                    Exit Sub
                End If

                If TypeOf cmbProfile.SelectedItem Is clsCriteria Then
                    oCriteria = CType(cmbProfile.SelectedItem, clsCriteria)
                End If

                ' An empty branch on purpose: the default profile skips the replace question and
                ' continues to the new-name path below.
                If (oCriteria IsNot Nothing AndAlso oCriteria.CriteriaName.ToLower() = wcScanTop.DefaultProfileName.ToLower()) Then

                ElseIf TypeOf cmbProfile.SelectedItem Is clsCriteria OrElse cmbProfile.Text <> "Select Criteria" Then
                    GoTo SHOWWARNING
                End If

                bNotShowWarning = True
                GoTo NOTSHOW

SHOWWARNING:                'Case : Overwrite
                Dim dlgReply As DialogResult = MessageBox.Show("Do you want replace criteria '" & cmbProfile.Text.Trim() & "'?", "Confirm", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                Select Case dlgReply
                    Case System.Windows.Forms.DialogResult.No
                        bNotShowWarning = True
                    Case System.Windows.Forms.DialogResult.Yes
                        AddReplaceCriteria()
                End Select

NOTSHOW:
                If bNotShowWarning Then

                    strInput = ""
                    oCriteria = New clsCriteria()

                    If frmInputBox Is Nothing Then
                        frmInputBox = New frmInput()
                    End If

                    frmInputBox.ShowDialog()

                    If frmInputBox.DialogResult = System.Windows.Forms.DialogResult.OK Then
                        bActive = True
                        strInput = frmInputBox.Input
                        oCriteria.CriteriaName = strInput
                        oCriteria.Conditions = GetConditionList()
                        oCriteria.Industry = wcScanTop.Industry
                        oCriteria.Sector = wcScanTop.Sector
                        oCriteria.SymbolType = wcScanTop.SymbolType
                        ' dictCriteria.Add throws when the name already exists, so nothing is
                        ' logged or rebuilt for a duplicate name.
                        dictCriteria.Add(oCriteria.CriteriaName, oCriteria)
                        oTemp = New clsTemp()
                        oTemp.Action = enumAction.ADD
                        oTemp.Criteria = oCriteria
                        Temp.Add(oTemp)
                        InitialCriteria(oCriteria.CriteriaName)
                        bActive = False
                    End If

                End If
            Else
                MsgBox("Please select a condition.", MsgBoxStyle.Exclamation, "Alert Warning")
            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the selected criteria, looked up by its trimmed name in dictCriteria, with the
    ''' current conditions string and the current combo values. The same values are then copied onto
    ''' the combo item, and a REPLACE action referencing that item is logged. When the name is not a
    ''' key, nothing changes.
    ''' </summary>
    Private Sub AddReplaceCriteria()
        Dim strName As String = ""
        Dim oCriteria As clsCriteria = Nothing
        Dim oTemp As clsTemp = Nothing

        Try
            If (cmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf cmbProfile.SelectedItem Is clsCriteria) Then
                oCriteria = CType(cmbProfile.SelectedItem, clsCriteria)
                strName = oCriteria.CriteriaName.Trim()
                If (dictCriteria.ContainsKey(strName)) Then
                    dictCriteria(strName).CriteriaName = strName
                    dictCriteria(strName).Conditions = GetConditionList()
                    dictCriteria(strName).SymbolType = GetSymbolType(CStr(cmbSymbolType.SelectedItem))
                    dictCriteria(strName).Industry = CStr(cmbIndustry.SelectedItem)
                    dictCriteria(strName).Sector = CStr(cmbSector.SelectedItem)
                    CType(cmbProfile.SelectedItem, clsCriteria).CriteriaName = dictCriteria(strName).CriteriaName
                    CType(cmbProfile.SelectedItem, clsCriteria).Conditions = dictCriteria(strName).Conditions
                    CType(cmbProfile.SelectedItem, clsCriteria).SymbolType = dictCriteria(strName).SymbolType
                    CType(cmbProfile.SelectedItem, clsCriteria).Industry = dictCriteria(strName).Industry
                    CType(cmbProfile.SelectedItem, clsCriteria).Sector = dictCriteria(strName).Sector
                    oTemp = New clsTemp()
                    oTemp.Action = enumAction.REPLACE
                    oTemp.Criteria = CType(cmbProfile.SelectedItem, clsCriteria)
                    Temp.Add(oTemp)
                End If
            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected criteria after confirmation, with No as the default button. Default
    ''' criteria are refused. The entry is removed from dictCriteria and logged as REMOVE,
    ''' SaveCriteria falls back to the placeholder when it named the removed criteria (compared
    ''' case-insensitively), and the list is rebuilt.
    ''' </summary>
    Private Sub RemoveCriteria()
        Dim oCriteria As clsCriteria = Nothing
        Dim oTemp As clsTemp = Nothing

        Try
            If (cmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf cmbProfile.SelectedItem Is clsCriteria) Then

                oCriteria = Nothing
                oCriteria = CType(cmbProfile.SelectedItem, clsCriteria)

                If oCriteria.IsDefault Then
                    MessageBox.Show("Can not to remove criteria '" & oCriteria.CriteriaName & "', this is default criteria.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                If dictCriteria.ContainsKey(oCriteria.CriteriaName) Then
                    Dim dlgReply As DialogResult = MessageBox.Show("Do you want to remove criteria '" & oCriteria.CriteriaName & "'?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

                    If dlgReply = System.Windows.Forms.DialogResult.Yes Then
                        bActive = True

                        dictCriteria.Remove(oCriteria.CriteriaName)
                        oTemp = New clsTemp()
                        oTemp.Action = enumAction.REMOVE
                        oTemp.Criteria = oCriteria
                        Temp.Add(oTemp)

                        If wcScanTop.SaveCriteria.ToLower() = oCriteria.CriteriaName.ToLower() Then
                            wcScanTop.SaveCriteria = "Select Criteria"
                        End If


                        InitialCriteria("")
                        bActive = False
                    End If

                End If
            End If
        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

#End Region

#Region "Form Load or form shown"

    ''' <summary>
    ''' Runs with bLoaded False and auto-scroll off. The criteria list is built first. When a saved
    ''' name exists and is in dictCriteria, its market, industry, sector and conditions string are
    ''' applied before LoadConditionSetting. An unknown saved name still reloads the current
    ''' conditions, and an empty name only refreshes the move buttons. The Finally enables events
    ''' and scrolling whether or not setup failed.
    ''' </summary>
    Private Sub frmConditionScan_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try

            bLoaded = False
            pnlConditions.AutoScroll = False
            InitialCriteria("")

            If (wcScanTop.SaveCriteria <> "") Then

                'Case : The current condition setting is show.
                If dictCriteria.ContainsKey(wcScanTop.SaveCriteria) Then

                    Dim crit As clsCriteria = dictCriteria(wcScanTop.SaveCriteria)

                    If crit IsNot Nothing Then
                        wcScanTop.SymbolType = crit.SymbolType
                        wcScanTop.Industry = crit.Industry
                        wcScanTop.Sector = crit.Sector

                        wcScanTop.InitialConditions(crit.Conditions)

                    End If
                End If

                LoadConditionSetting()
            Else
                SetUsableButton()
            End If

        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        Finally
            bLoaded = True
            pnlConditions.AutoScroll = True
        End Try
    End Sub


    ''' <summary>
    ''' Does nothing when validation fails. Otherwise the result name is the profile text, unless no
    ''' criteria is selected or the selected one differs from the screen. The model then receives
    ''' that name and the conditions string, re-initializes its conditions, calls GetWebService, and
    ''' the form closes with Yes.
    ''' </summary>
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Dim strResult As String = ""
        Dim strConditions As String = ""
        Dim strIndustry As String = ""
        Dim strSector As String = ""

        If CheckIsValid() Then

            strResult = ""
            strConditions = ""

            strIndustry = ""
            strSector = ""

            strResult = cmbProfile.Text
            strConditions = GetConditionList()

            If cmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf cmbProfile.SelectedItem Is clsCriteria Then
                Dim oCriteria As clsCriteria = CType(cmbProfile.SelectedItem, clsCriteria)
                Dim bIsFindCriteria As Boolean = False

                If oCriteria IsNot Nothing Then

                    strIndustry = CStr(cmbIndustry.SelectedItem)
                    strSector = CStr(cmbSector.SelectedItem)

                    ' For default criteria, a hidden industry or sector combo counts as empty, so
                    ' a default saved without them still matches.
                    If oCriteria.IsDefault Then
                        If Not cmbIndustry.Visible Then
                            strIndustry = ""
                        End If
                        If Not cmbSector.Visible Then
                            strSector = ""
                        End If
                    End If

                    ' Any difference in market, industry, sector or conditions text turns the
                    ' result into the placeholder. For example, a criteria saved for SET while MAI
                    ' is now selected is returned as "Select Criteria".
                    If oCriteria.SymbolType <> (GetSymbolType(CStr(cmbSymbolType.SelectedItem))) Then
                        bIsFindCriteria = True
                    ElseIf (oCriteria.Industry <> strIndustry) Then
                        bIsFindCriteria = True
                    ElseIf (oCriteria.Sector <> strSector) Then
                        bIsFindCriteria = True
                    ElseIf Not oCriteria.Conditions.ToLower.Equals(strConditions.ToLower()) Then
                        bIsFindCriteria = True
                    End If

                    If bIsFindCriteria Then
                        strResult = "Select Criteria"
                    End If

                End If

            Else
                strResult = "Select Criteria"
            End If

            ' The result may be the placeholder itself; if dictCriteria holds an entry under that
            ' name, the current settings are stored there.
            If dictCriteria.ContainsKey(strResult) Then
                dictCriteria(strResult).CriteriaName = strResult
                dictCriteria(strResult).Conditions = strConditions
                dictCriteria(strResult).SymbolType = GetSymbolType(CStr(cmbSymbolType.SelectedItem))
                dictCriteria(strResult).Industry = CStr(cmbIndustry.SelectedItem)
                dictCriteria(strResult).Sector = CStr(cmbSector.SelectedItem)
            End If

            wcScanTop.SaveCriteria = strResult
            wcScanTop.Condition = strConditions

            wcScanTop.InitialConditions(strConditions)
            wcScanTop.GetWebService()

            Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        End If
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

#Region "On selected active"

    ''' <summary>
    ''' Acts only after load. The selected text is upper-cased and mapped to a symbol type; for
    ''' example, the item "DRx" becomes "DRX". The Cases that use name variables compare against
    ''' this upper-cased text. Unmatched text leaves SymbolType unchanged, and SetSymbolType then
    ''' updates the industry and sector visibility.
    ''' </summary>
    Private Sub cmbSymbolType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbSymbolType.SelectedIndexChanged
        If bLoaded Then
            If (cmbSymbolType IsNot Nothing AndAlso cmbSymbolType.Items.Count > 0 AndAlso cmbSymbolType.SelectedItem IsNot Nothing) Then
                Select Case cmbSymbolType.SelectedItem.ToString.ToUpper
                    Case "ALL MARKET"
                        wcScanTop.SymbolType = enumSymbolType.TypeAll
                    Case "SET"
                        wcScanTop.SymbolType = enumSymbolType.TypeSet
                    Case "SET50"
                        wcScanTop.SymbolType = enumSymbolType.TypeSet50
                    Case "SET100"
                        wcScanTop.SymbolType = enumSymbolType.TypeSet100
                    Case "MAI"
                        wcScanTop.SymbolType = enumSymbolType.TypeMai
                    Case "INDUSTRY"
                        wcScanTop.SymbolType = enumSymbolType.TypeIndustry
                    Case "SECTOR"
                        wcScanTop.SymbolType = enumSymbolType.TypeSector
                    Case "DR"
                        wcScanTop.SymbolType = enumSymbolType.TypeDR
                    Case "DRX"
                        wcScanTop.SymbolType = enumSymbolType.TypeDRx
                    Case "ETF"
                        wcScanTop.SymbolType = enumSymbolType.TypeETF
                    Case "L&I ETF"
                        wcScanTop.SymbolType = enumSymbolType.Type_L_I_ETF
                    Case "SETHD"
                        wcScanTop.SymbolType = enumSymbolType.TypeSETHD
                    Case "SSET"
                        wcScanTop.SymbolType = enumSymbolType.TypesSET
                    Case "SETCLMV"
                        wcScanTop.SymbolType = enumSymbolType.TypeSETCLMV
                    Case "SETTHSI", strSETTHSIUseName
                        wcScanTop.SymbolType = enumSymbolType.TypeSETTHSI
                    Case strSET50FFUseName
                        wcScanTop.SymbolType = enumSymbolType.TypeSET50FF
                    Case strSET100FFUseName
                        wcScanTop.SymbolType = enumSymbolType.TypeSET100FF
                    Case "SETWB"
                        wcScanTop.SymbolType = enumSymbolType.TypeSETWB
                    Case strSETExcludeDW
                        wcScanTop.SymbolType = enumSymbolType.TypeSetExcludeDW
                    Case strDW
                        wcScanTop.SymbolType = enumSymbolType.TypeDerivativeWarrant
                End Select
                SetSymbolType()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the industry selection into wcScanTop with no bLoaded guard, so programmatic
    ''' selections such as SetSelectedIndustry also update the model.
    ''' </summary>
    Private Sub cmbIndustry_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbIndustry.SelectedIndexChanged
        If cmbIndustry.SelectedItem IsNot Nothing Then
            wcScanTop.Industry = cmbIndustry.SelectedItem
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the sector selection into wcScanTop, also for programmatic selections such as
    ''' SetSelectedSector and SetDefaultConditions.
    ''' </summary>
    Private Sub cmbSector_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbSector.SelectedIndexChanged
        If cmbSector.SelectedItem IsNot Nothing Then
            wcScanTop.Sector = cmbSector.SelectedItem
        End If
    End Sub

    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        AddCriteria()
    End Sub

    Private Sub btnRemove_Click(sender As System.Object, e As System.EventArgs) Handles btnRemove.Click
        RemoveCriteria()
    End Sub

#End Region

#Region "Criteria List Changed"

    ''' <summary>
    ''' After load, and unless the form itself is changing the list, selecting a saved criteria asks
    ''' whether to load it. Yes applies its market, industry, sector and conditions string to
    ''' wcScanTop and refreshes the rows through LoadConditionSetting. bActive is held True during
    ''' the load so nested selection changes do not prompt again, and the Finally clears it. Focus
    ''' then moves to OK.
    ''' </summary>
    Private Sub LoadCriteria()
        Dim oCriteria As clsCriteria = Nothing

        Try

            If bLoaded Then
                If Not bActive Then
                    If (cmbProfile.SelectedItem IsNot Nothing AndAlso TypeOf cmbProfile.SelectedItem Is clsCriteria) Then
                        If (MsgBox("Do you want to load new condition ?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), "Confirm") = MsgBoxResult.Yes) Then
                            oCriteria = Nothing

                            oCriteria = CType(cmbProfile.SelectedItem, clsCriteria)
                            If oCriteria IsNot Nothing Then
                                bActive = True
                                wcScanTop.SymbolType = oCriteria.SymbolType
                                wcScanTop.Industry = oCriteria.Industry
                                wcScanTop.Sector = oCriteria.Sector

                                wcScanTop.InitialConditions(oCriteria.Conditions)

                                LoadConditionSetting()
                            End If
                        End If
                    End If
                End If
            End If
            btnOK.Focus()
        Catch ex As System.Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        Finally
            bActive = False
        End Try
    End Sub

    ''' <summary>
    ''' SelectedValueChanged fires for user and programmatic changes alike, which is why
    ''' LoadCriteria checks bLoaded and bActive.
    ''' </summary>
    Private Sub cmbProfile_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbProfile.SelectedValueChanged
        LoadCriteria()
    End Sub

#End Region

    ''' <summary>
    ''' Resets the scroll once the form is visible, so the top row shows first.
    ''' </summary>
    Private Sub frmConditionScan_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        SetScrollBarPosition()
    End Sub

End Class
