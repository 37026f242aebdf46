' Hosts an embedded analysis user control inside a portal module window, configures its
' web-service connection and symbol lists, and forwards its events to the base form. NewControl
' creates and docks the control and must run first, because the other members dereference it.
' Assigning Controller triggers LoadTemplate when the user is authorized. LoadTemplate restores
' the saved symbol and type, applies permission flags through AssignParameter, and then calls
' LoadControls. BackGroundProcess refills the symbol combo box, and the colour, font and link
' updates are pushed from the controller and MainColor into the same control.
Imports System.Collections.Generic

Public Class frmFScoreGScoreAnalysis
    Inherits SmartPortal.frmMainModule

    ''' <summary>
    ''' The member names are matched case-insensitively against permission parameter names in
    ''' AssignParameter, so renaming a member changes which parameter it reads.
    ''' </summary>
    Enum ParameterString
        DISPLAY_FSCORE
        DISPLAY_GSCORE

    End Enum
    ''' <summary>
    ''' Connection settings, auto-complete and the context menu are all set on the control before it
    ''' is added, so it is fully configured when it becomes part of the form.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcFScoreGScoreAnalysis = New F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis
                .wcFScoreGScoreAnalysis.Name = "wcFScoreGScoreAnalysis"
                .wcFScoreGScoreAnalysis.KeyAuth = MainConfig.UserID
                .wcFScoreGScoreAnalysis.SetIProxy = MainConfig.Myproxy
                .wcFScoreGScoreAnalysis.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcFScoreGScoreAnalysis.SetMyKeepAlive = MainConfig.KeepAlive
                .wcFScoreGScoreAnalysis.SetMySoapVersion = MainConfig.SoapVersion
                .wcFScoreGScoreAnalysis.SetMyTimeOut = MainConfig.TimeoutWS
                .wcFScoreGScoreAnalysis.URL = MainConfig.WebService
                .wcFScoreGScoreAnalysis.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .wcFScoreGScoreAnalysis.ContextMenuStrip = Me.ContextMenuStrip1
                .wcFScoreGScoreAnalysis.Dock = DockStyle.Fill
                .AddControl(.wcFScoreGScoreAnalysis)
                ' RefControl and the combo-box registration in AddSetColorControls both need the
                ' control created above, so these lines must stay after its construction.
                Me.RefControl = .wcFScoreGScoreAnalysis
                MyBase.AddContextMenu()
                MyBase.UseQueue(1, False)
                Me.AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The combo-box list is built only for authorized users. A new list replaces any earlier one,
    ''' so repeated calls do not stack entries.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Me.Authorize Then
                Me.RefControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                Me.RefControlToolStripComboBoxs.Add(Me.wcFScoreGScoreAnalysis.ComboBox)
                Me.RefControlToolStripComboBoxs.Add(Me.wcFScoreGScoreAnalysis.ComboBox2)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Items are cleared before the range is added, so running this again does not duplicate
    ''' symbols. ExcludeDW "N" selects the full symbol list, and any other value selects the list
    ''' that excludes DW.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If Me.wcFScoreGScoreAnalysis IsNot Nothing Then
                Me.wcFScoreGScoreAnalysis.ComboBox.Items.Clear()
                Me.wcFScoreGScoreAnalysis.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
                If MainGeneral.ExcludeDW = "N" Then
                    Me.wcFScoreGScoreAnalysis.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    Me.wcFScoreGScoreAnalysis.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If


        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization of this form.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Me.Authorize Then
                Me.LoadTemplate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Saved module parameters take priority. When a parameter is empty, the value comes from
    ''' InitialValue, whose form is "encodedSymbol:type" or a single value.
    ''' </summary>
    Public Overrides Sub LoadTemplate()

        Try
            Dim SymbolList As String
            Dim TypeList As String = ""
            SymbolList = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            TypeList = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, Nothing)
            If MainGeneral.ExcludeDW = "N" Then
                Me.wcFScoreGScoreAnalysis.oListSymbols.AddRange(arrSymbolListSet.ToArray)
            Else
                Me.wcFScoreGScoreAnalysis.oListSymbols.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
            End If
            If SymbolList = "" Then
                If Controller.InitialValue <> "" Then
                    ' For InitialValue "X:5", InStr gives 2, so the symbol is Decode("X"). Without
                    ' a colon, the whole value is decoded as the symbol.
                    If InStr(Controller.InitialValue, ":") > 0 Then
                        SymbolList = oEncryptDecrypt.Decode(Controller.InitialValue.Split(":")(0))
                    Else
                        SymbolList = oEncryptDecrypt.Decode(Controller.InitialValue)
                    End If
                End If
            End If
            If TypeList = "" Then
                If Controller.InitialValue <> "" Then
                    ' This test requires the colon after the first character. For "X:5" the type
                    ' becomes "5". For ":5", InStr is 1, so the whole ":5" is taken, fails
                    ' IsNumeric below, and becomes "12".
                    If InStr(Controller.InitialValue, ":") > 1 Then
                        TypeList = Controller.InitialValue.Split(":")(1)
                    Else
                        TypeList = Controller.InitialValue
                    End If
                End If

            End If
            If TypeList Is Nothing Then
                TypeList = ""
            End If
            TypeList = TypeList.Trim
            ' Any missing, blank or non-numeric type falls back to "12". For example, "abc" and "
            ' " both end up as "12".
            If TypeList = "" OrElse Not IsNumeric(TypeList) Then
                TypeList = "12"
            End If
            If SymbolList <> "" Then
                Me.wcFScoreGScoreAnalysis.SymbolList = SymbolList
            End If
            If TypeList <> "" Then
                Me.wcFScoreGScoreAnalysis.TypeList = TypeList
            End If
            ' Permission flags are applied before LoadControls, so the control builds its view
            ' with the display settings already decided.
            Me.AssignParameter()
            Me.wcFScoreGScoreAnalysis.LoadControls()
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Me.wcFScoreGScoreAnalysis IsNot Nothing Then
            Me.wcFScoreGScoreAnalysis.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub
    ''' <summary>
    ''' The type is stored before the Try block, so it is saved even if clearing FullName fails. Any
    ''' exception from that step is swallowed without logging.
    ''' </summary>
    Private Sub wcFScoreGScoreAnalysis_ItemChange(ByVal Symbol As String, ByVal type As String) Handles wcFScoreGScoreAnalysis.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, type)
        Try
            If Symbol = "" Then
                Controller.FullName = ""
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The method exits quietly when the control has not been created yet. Colour strings go
    ''' through ColorTranslator.FromHtml, so "#FF0000" or a named colour such as "Red" both work.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If Me.wcFScoreGScoreAnalysis Is Nothing Then  Exit Sub 
            Me.wcFScoreGScoreAnalysis.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            Me.wcFScoreGScoreAnalysis.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            Me.wcFScoreGScoreAnalysis.FontSize = Controller.FontSize
            Me.wcFScoreGScoreAnalysis.FontName = Controller.FontName
            Me.FormLink = Controller.Link1
            Me.FormLink2 = Controller.Link2
            Me.FormLink3 = Controller.Link3
            Me.FormLink4 = Controller.Link4
            ' Each link menu item is found by its text and shows image 3 when its link flag is
            ' set, and no image otherwise. Items with any other text are left unchanged.
            For Each oChild As System.Windows.Forms.ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
                Select Case oChild.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            oChild.Image = Me.ImageList1.Images(3)
                        Else
                            oChild.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 = True Then
                            oChild.Image = Me.ImageList1.Images(3)
                        Else
                            oChild.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 = True Then
                            oChild.Image = Me.ImageList1.Images(3)
                        Else
                            oChild.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 = True Then
                            oChild.Image = Me.ImageList1.Images(3)
                        Else
                            oChild.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Both scores are first hidden, so a missing parameter means the score is not shown. Only the
    ''' exact values "Y" and "N" change a flag. Any other value leaves the score hidden, or keeps
    ''' whatever an earlier matching entry set.
    ''' </summary>
    Private Sub AssignParameter(Optional ByVal Symbol As String = "")
        Try
            Dim ref As clsPermission = Nothing
            ref = dictPermission.Item(FeatureType.FScoreGScoreAnalysis)
            If ref IsNot Nothing Then
                Me.wcFScoreGScoreAnalysis.DisplayGscore = False
                Me.wcFScoreGScoreAnalysis.DisplayFscore = False
                For j As Integer = 0 To ref.ParamList.Count - 1

                    ' Names are upper-cased on both sides, so "display_gscore" matches
                    ' DISPLAY_GSCORE. Values are compared case-sensitively, so "y" has no effect.
                    Select Case ref.ParamList.Item(j).Name.ToUpper
                        Case [Enum].GetName(GetType(ParameterString), ParameterString.DISPLAY_GSCORE).ToUpper
                            If ref.ParamList.Item(j).Value = "Y" Then
                                Me.wcFScoreGScoreAnalysis.DisplayGscore = True
                            ElseIf ref.ParamList.Item(j).Value = "N" Then
                                Me.wcFScoreGScoreAnalysis.DisplayGscore = False
                            End If
                        Case [Enum].GetName(GetType(ParameterString), ParameterString.DISPLAY_FSCORE).ToUpper
                            If ref.ParamList.Item(j).Value = "Y" Then
                                Me.wcFScoreGScoreAnalysis.DisplayFscore = True
                            ElseIf ref.ParamList.Item(j).Value = "N" Then
                                Me.wcFScoreGScoreAnalysis.DisplayFscore = False
                            End If

                    End Select
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Exit Sub returns before the base call, so MyBase.UpdateColor is skipped when the control
    ''' does not exist. It still runs if one of these assignments throws and is logged.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcFScoreGScoreAnalysis Is Nothing Then Exit Sub
            With Me.wcFScoreGScoreAnalysis
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FontHeaderColor = MainColor.FontHeader
                .HeaderBgColor = MainColor.HeaderBg
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .RemarkColor = MainColor.FontRemark
                .NormalColor = MainColor.Normal
                .ToolstripBgColor = MainColor.BgColorToolStrip
                .ToolstripFontColor = MainColor.FontColorToolStrip
                .ComboBoxBgColor = MainColor.BgColorComboBox
                .ComboBoxFontColor = MainColor.FontColorComboBox
            End With
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub
    Private Sub wcFScoreGScoreAnalysis_Activated() Handles wcFScoreGScoreAnalysis.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' The loading indicator is shown or hidden only while the control exists, so events raised
    ''' during teardown are ignored.
    ''' </summary>
    Private Sub wcFScoreGScoreAnalysis_Disableloading() Handles wcFScoreGScoreAnalysis.Disableloading
        If Me.wcFScoreGScoreAnalysis IsNot Nothing Then
            SetHideLoading()
        End If
    End Sub

    ''' <summary>
    ''' Dragging a symbol is passed on to the main application window together with its colour.
    ''' </summary>
    Private Sub wcFScoreGScoreAnalysis_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcFScoreGScoreAnalysis.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcFScoreGScoreAnalysis_EnableLoading() Handles wcFScoreGScoreAnalysis.EnableLoading
        If Me.wcFScoreGScoreAnalysis IsNot Nothing Then
            SetShowLoading()
        End If
    End Sub

    ''' <summary>
    ''' Errors from the base LoadComplete are logged here, so they do not propagate back into the
    ''' control's event raiser.
    ''' </summary>
    Private Sub wcFScoreGScoreAnalysis_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFScoreGScoreAnalysis.LoadComplete
        Try
            LoadComplete(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFScoreGScoreAnalysis_OpenWith(ByVal Symbol As String) Handles wcFScoreGScoreAnalysis.OpenWith
        MyBase.SetValue_OpenWith(Symbol)

    End Sub

    Private Sub wcFScoreGScoreAnalysis_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcFScoreGScoreAnalysis.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' The control's request to start a web-service fetch is handed to the base form's StartGetWs
    ''' with the same symbol and type.
    ''' </summary>
    Private Sub wcFScoreGScoreAnalysis_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFScoreGScoreAnalysis.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()

    End Sub
End Class
