' Holds one workspace layout: a list of ModuleController windows that it lays out, shows,
' activates, locks, links to one another and closes as a group. Window geometry is stored as
' percentages of the MainVar client area and turned into pixels in TaskShow and ResizeTemplate.
' Floating windows use their OUT_* parameters instead when all four are present. The CurrentForm
' setter deactivates the other windows and enables or disables the graph toolbar, and
' SetCurrentForm goes through it while remembering the previous window. The symbol-link methods
' read the shared LinkModuleNumber to pick link group 1 to 4, or -1 for all windows, push a symbol
' into the matching windows, and raise IsCanUpdate when something changed.
Imports System
Imports System.Collections
Imports System.Reflection
Imports System.Windows.Forms

Imports nsoftware.IPWorksSSL

Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebServiceAPI

Imports System.Threading
Imports System.Xml.Serialization


''' <summary>
''' Public fields and properties without XmlIgnore make up the saved layout. Runtime-only state such
''' as CurrentForm, BeforeForm, the lock flag and the success flag is kept out of XML serialization.
''' </summary>
Public Class Template
    Inherits SerializeProvider

    ''' <summary>
    ''' Backs Name, which ToString returns, so this is the text shown for the template wherever it
    ''' is listed.
    ''' </summary>
    Private _Name As String = ""
    ''' <summary>
    ''' Every loop in the class walks this list in order. That order decides which graph
    ''' GetSymbolFormGraph returns and the order in which windows are shown, created, linked and
    ''' closed.
    ''' </summary>
    Private _Windows As New List(Of ModuleController)

    ''' <summary>
    ''' Assigned only inside the CurrentForm setter, so the deactivation pass and the toolbar update
    ''' run on every change.
    ''' </summary>
    Private _CurrentForm As ModuleController = Nothing
    Public CurLinkSymbol As String = ""

    'Save Active Window 
    Private _ActiveWindow As ModuleController = Nothing
    ''' <summary>
    ''' Backs TemplateLocked. It is private and not serialized, so a freshly loaded template starts
    ''' unlocked until the property is set.
    ''' </summary>
    Private _TemplateLocked As Boolean = False

    ''' <summary>
    ''' Written as a plain string list when the template is serialized. The dictionary below is
    ''' excluded, because XmlSerializer cannot write types that implement IDictionary.
    ''' </summary>
    Public RecieveDataIn As New List(Of String)
    <XmlIgnore>
    Public dictReceiveDataIn As New Dictionary(Of String, String)

    Public DetialTemplate As String = ""
    Public UniqID_Ind_News As String = ""
    Public UniqID_BidVol As String = ""

    ''' <summary>
    ''' Setting the value stores it and pushes it to every window through Locked. Reading it returns
    ''' the last value set, not each form's own Locked flag.
    ''' </summary>
    <XmlIgnore>
    Public Property TemplateLocked() As Boolean
        Get
            Return _TemplateLocked
        End Get
        Set(ByVal Value As Boolean)
            _TemplateLocked = Value
            Locked(Value)
        End Set
    End Property

    ''' <summary>
    ''' Plain stored reference with no side effects, unlike CurrentForm. It has no XmlIgnore, so it
    ''' is written out with the template.
    ''' </summary>
    Public Property ActiveWindow() As ModuleController
        Get
            Return _ActiveWindow
        End Get
        Set(ByVal Value As ModuleController)
            _ActiveWindow = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter swaps the whole list by reference, so code still holding the old list no longer
    ''' sees later additions or removals.
    ''' </summary>
    Public Property Windows() As List(Of ModuleController)
        Get
            Return _Windows
        End Get
        Set(ByVal Value As List(Of ModuleController))
            _Windows = Value
        End Set
    End Property
    ''' <summary>
    ''' Changing the current window runs UI side effects: the other windows are deactivated, pending
    ''' graph drawing tools are restored or cancelled, and the graph toolbar follows the new window.
    ''' Not serialized.
    ''' </summary>
    <XmlIgnore>
    Public Property CurrentForm() As ModuleController
        Get
            Return _CurrentForm
        End Get
        Set(ByVal Value As ModuleController)
            ' The outer Try covers the toolbar update. The inner Try around the deactivation pass
            ' lets the toolbar still follow the new form when deactivating some window throws.
            Try
                ' Deactivation runs only when the window really changes. Assigning the same
                ' controller again skips it but still refreshes the toolbar below.
                If Not _CurrentForm Is Value Then
                    Try
                        _CurrentForm = Value

                        ' Every window other than the new current one that has a form gets
                        ' Deactive. Windows whose Form is Nothing are skipped.
                        For Each wTemp In Windows
                            If Not _CurrentForm Is wTemp Then
                                If wTemp.Form IsNot Nothing Then
                                    wTemp.Form.Deactive()

                                    ' Graph forms keep drawing state in Tag. A non-numeric Tag is
                                    ' parsed as a Boolean to restore the main point-line button;
                                    ' text other than True or False makes Boolean.Parse throw, and
                                    ' the inner Catch logs it and ends the pass. A numeric Tag is
                                    ' treated as an unfinished line study: it is cancelled, Tag
                                    ' and both tool flags are cleared, and the main tool buttons
                                    ' are reset.
                                    If wTemp.Form.FeatureTypeID = FeatureType.Graph Then
                                        If wTemp.Form.Tag IsNot Nothing Then

                                            If Not IsNumeric(wTemp.Form.Tag) Then
                                                frmMainAppRef.PointLineButton.Checked = Boolean.Parse(wTemp.Form.Tag)

                                            Else
                                                wTemp.Form.CancelLineStudy(wTemp.Form.Tag)
                                                wTemp.Form.Tag = Nothing
                                                wTemp.Form.SelectedTool = False
                                                wTemp.Form.ToolButtonClicked = False

                                                frmMainAppRef.ResetToolButton(Nothing)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' Windows opened from the browser drop-down are tracked through each
                        ' item's Tag. Tag is Object, so .form.visible is late-bound and resolved
                        ' at run time. Visible entries other than the new current controller are
                        ' deactivated as well.
                        For Each tStrip As ToolStripDropDownItem In frmMainAppRef.ToolStripBrowser.DropDownItems
                            If tStrip.Tag.form.visible = True Then
                                If Not tStrip.Tag Is _CurrentForm Then
                                    CType(tStrip.Tag, ModuleController).Form.Deactive()
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
                    End Try

                End If


                ' The graph toolbar controls are enabled only when the current window has a form
                ' of type Graph or GraphF7. With no current window, or a window with no Form, the
                ' same controls are disabled.
                If _CurrentForm IsNot Nothing AndAlso _CurrentForm.Form IsNot Nothing Then
                    If _CurrentForm.Form.FeatureTypeID = FeatureType.Graph OrElse _CurrentForm.Form.FeatureTypeID = FeatureType.GraphF7 Then
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ToolStripGraph1, True)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.PaneldtGraph, True)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ComboBoxChart, True)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ButtonAddXMLGraph, True)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ButtonRemoveXMLGraph, True)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ToolStripGraphRight, True)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.btFolderTemplateGraph, True)
                    Else

                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ToolStripGraph1, False)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.PaneldtGraph, False)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ComboBoxChart, False)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ButtonAddXMLGraph, False)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ButtonRemoveXMLGraph, False)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.ToolStripGraphRight, False)
                        frmMainAppRef.SetControlEnabled(frmMainAppRef.btFolderTemplateGraph, False)
                    End If

                Else
                    frmMainAppRef.SetControlEnabled(frmMainAppRef.ToolStripGraph1, False)
                    frmMainAppRef.SetControlEnabled(frmMainAppRef.PaneldtGraph, False)
                    frmMainAppRef.SetControlEnabled(frmMainAppRef.ComboBoxChart, False)
                    frmMainAppRef.SetControlEnabled(frmMainAppRef.ButtonAddXMLGraph, False)
                    frmMainAppRef.SetControlEnabled(frmMainAppRef.ButtonRemoveXMLGraph, False)
                    frmMainAppRef.SetControlEnabled(frmMainAppRef.ToolStripGraphRight, False)
                    frmMainAppRef.SetControlEnabled(frmMainAppRef.btFolderTemplateGraph, False)

                End If
            Catch ex As Exception
                AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
            End Try

        End Set
    End Property
    ''' <summary>
    ''' Arms or toggles a drawing tool on the current graph window. toolstripBT is Object, so its
    ''' Checked and Tag members are late-bound. The shared oCurLineType and
    ''' bReadyDrawingTradeLineOrder values record the choice for code elsewhere.
    ''' </summary>
    Public Sub CreateLineStudy(ByVal toolstripBT As Object, ByVal LineType As TorneRel.Windows.Forms.StockChart.LineStudy)

        Try
            ' Only graph windows take line studies; for any other current window the call does
            ' nothing. A Nothing CurrentForm or Form throws here and the exception is logged.
            If CurrentForm.Form.FeatureTypeID = FeatureType.Graph Then
                ' Draw mode is switched on first through the main window's own click handler, the
                ' same path a user click takes, and its button is marked checked.
                If CType(CurrentForm.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart).DrawMode = False Then
                    mdiPortal.ToolStripDrawMode_Click(toolstripBT, New EventArgs)
                    mdiPortal.ToolStripDrawMode.Checked = True

                End If

                ' Records the chosen tool and marks it as an ordinary line rather than a
                ' trade-line order. CreateTradeLineStudy sets the flag to True instead.
                oCurLineType = LineType
                bReadyDrawingTradeLineOrder = False
                mdiPortal.ResetToolButton(toolstripBT)

                ' Checked means the tool was just selected. The button remembers which form it was
                ' armed on, and the form's Tag holds the line type, which the CurrentForm setter
                ' later cancels if the user switches windows. An unchecked button that was armed
                ' on this same form means the tool was toggled off.
                If toolstripBT.Checked Then
                    toolstripBT.Tag = CurrentForm.Form
                    CurrentForm.Form.Tag = LineType
                    CurrentForm.Form.CreateLineStudy(LineType)

                ElseIf toolstripBT.Tag Is CurrentForm.Form Then
                    CurrentForm.Form.Tag = Nothing

                    ' When the toggled tool differs from the chart's last tool line, the study is
                    ' restarted. Toggling the same tool off cancels it and its pending timeout,
                    ' except NoLine, which is applied again.
                    If Not LineType = CType(CurrentForm.Form, StockChart).LastToolLine Then
                        CurrentForm.Form.CancelLineStudy(LineType)
                        CurrentForm.Form.CreateLineStudy(LineType)

                    Else
                        If LineType = TorneRel.Windows.Forms.StockChart.LineStudy.NoLine Then
                            CurrentForm.Form.CreateLineStudy(LineType)
                        Else
                            CurrentForm.Form.CancelLineStudy(LineType)
                            CType(CurrentForm.Form, StockChart).wcStockChart1.CancelTimeout()
                        End If

                    End If

                End If

                ' The form's flag mirrors the button: False after a toggle-off, True after a
                ' selection.
                CurrentForm.Form.ToolButtonClicked = toolstripBT.Checked


            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Trade-line variant of CreateLineStudy. It sets the shared trade-line flag, binds the button
    ''' to the current form on every call and always cancels and recreates the study of that type,
    ''' so repeated calls never toggle it off.
    ''' </summary>
    Public Sub CreateTradeLineStudy(ByVal toolstripBT As Object, ByVal LineType As TorneRel.Windows.Forms.StockChart.LineStudy)
        Try
            If CurrentForm.Form.FeatureTypeID = FeatureType.Graph Then
                If CType(CurrentForm.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart).DrawMode = False Then
                    mdiPortal.ToolStripDrawMode_Click(toolstripBT, New EventArgs)
                    mdiPortal.ToolStripDrawMode.Checked = True
                End If


                oCurLineType = LineType
                bReadyDrawingTradeLineOrder = True

                toolstripBT.Tag = CurrentForm.Form
                If toolstripBT.Tag Is CurrentForm.Form Then
                    CurrentForm.Form.Tag = Nothing
                    CurrentForm.Form.CancelLineStudy(LineType)
                    CurrentForm.Form.CreateLineStudy(LineType)
                End If


                ' Forced True whatever the button's checked state, unlike CreateLineStudy, which
                ' copies Checked.
                CurrentForm.Form.ToolButtonClicked = True

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    ''' <summary>
    ''' Controls that list objects, such as combo boxes and menus, display this value, so an empty
    ''' Name shows as a blank entry.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

    ''' <summary>
    ''' Defaults used when a template is created in code.
    ''' </summary>
    Public TemplateTypeId As enumTemplateTypeId = enumTemplateTypeId.customize_template
    Public Customizable As Boolean = False
    ''' <summary>
    ''' Raised by the SendSymbol link methods when a window's symbol is written. This class never
    ''' sets it back to False, so whoever reads it must clear it.
    ''' </summary>
    Public IsCanUpdate As Boolean = False
    ''' <summary>
    ''' Set True only at the end of a Show call that finished without an exception. Not serialized.
    ''' </summary>
    <XmlIgnore>
    Public booCreateTemplateSuccess As Boolean = False

    ''' <summary>
    ''' Reapplies appearance settings and geometry to every docked window, for example after the
    ''' main window or the shared size settings change.
    ''' </summary>
    Public Sub ResizeTemplate()
        Try

            For Each Window In Windows
                ' Floating (TopLevel) windows keep their own size and position; only windows
                ' docked in the main panel are laid out again.
                If Not Window.Form.TopLevel Then


                    ' Grip size, title height and title font come from shared settings, so a
                    ' resize also applies any changed appearance settings.
                    Window.Form.GripSize = SizeGripBorder
                    Window.Form.TitleHeight = SizeTitleBar
                    Window.Form.titleFont = New Font(objFontName, objFontSize, FontStyle.Bold)
                    ' A maximized window fills the whole client area given by LeftPos, TopPos,
                    ' MaxWidth and MaxHeight.
                    If Window.Form.doMaximunSize = True Then
                        Window.Form.Bounds = New Rectangle(MainVar.LeftPos, MainVar.TopPos, MainVar.MaxWidth, MainVar.MaxHeight)
                    Else

                        ' For a FormInOut window the saved OUT_LEFT, OUT_TOP, OUT_WIDTH and
                        ' OUT_HEIGHT are used only when all four are non-empty. A negative left or
                        ' top is clamped to 0. The values are compared and assigned through Visual
                        ' Basic's implicit conversions.
                        If Window.FormInOut Then
                            If Not Window.GetParameter("OUT_LEFT", Nothing) = "" AndAlso Not Window.GetParameter("OUT_TOP", Nothing) = "" AndAlso Not Window.GetParameter("OUT_WIDTH", Nothing) = "" AndAlso Not Window.GetParameter("OUT_HEIGHT", Nothing) = "" Then
                                If Window.GetParameter("OUT_LEFT", Nothing) < 0 Then
                                    Window.Form.Left = 0
                                Else
                                    Window.Form.Left = Window.GetParameter("OUT_LEFT", Nothing)
                                End If
                                If Window.GetParameter("OUT_TOP", Nothing) < 0 Then
                                    Window.Form.Top = 0
                                Else
                                    Window.Form.Top = Window.GetParameter("OUT_TOP", Nothing)
                                End If
                                Window.Form.Width = Window.GetParameter("OUT_WIDTH", Nothing)
                                Window.Form.Height = Window.GetParameter("OUT_HEIGHT", Nothing)

                            Else
                                ' Left, Top, Width and Height are percentages of the client area.
                                ' Example: Left 10, Top 20, Width 25, Height 50 with MaxWidth
                                ' 1000, MaxHeight 800, LeftPos 50 and TopPos 30 gives x 150, y
                                ' 190, width 250 and height 400. Fractional results are rounded on
                                ' conversion to Integer.
                                Window.Form.Bounds = New Rectangle(Window.Left * MainVar.MaxWidth / 100 + MainVar.LeftPos, Window.Top * MainVar.MaxHeight / 100 + MainVar.TopPos, Window.Width * MainVar.MaxWidth / 100, Window.Height * MainVar.MaxHeight / 100)
                            End If
                        Else

                            ' Same percentage layout for windows not marked FormInOut.
                            Window.Form.Bounds = New Rectangle(Window.Left * MainVar.MaxWidth / 100 + MainVar.LeftPos, Window.Top * MainVar.MaxHeight / 100 + MainVar.TopPos, Window.Width * MainVar.MaxWidth / 100, Window.Height * MainVar.MaxHeight / 100)
                        End If

                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows every window of the template, then activates the current one. This is the last step of
    ''' building a template, as the success flag set at the end records.
    ''' </summary>
    Public Sub Show()
        Try


            ' Show may be called from a worker thread. It then re-runs itself synchronously on the
            ' main form's UI thread and returns, so the body below runs only on the UI thread.
            If frmMainAppRef.InvokeRequired Then
                Dim x As New MethodInvoker(AddressOf Show)
                frmMainAppRef.Invoke(x)
                Exit Sub
            End If

            If mdiPortal.PanelLoading.Visible = True Then
                mdiPortal.PanelLoading.Visible = False
            End If

            ' Each window is laid out, clamped and shown through TaskShow, in list order.
            For Each Window In Windows

                TaskShow(Window, Nothing)

            Next


            ' The current window is activated, and the active template's current form is set
            ' through SetCurrentForm. That template may be a different instance from this one, and
            ' its setter refreshes the toolbar.
            If CurrentForm IsNot Nothing AndAlso Not CurrentForm.Form Is Nothing Then
                CurrentForm.Form.Active()

                If TemplateList.ActiveTemplate IsNot Nothing Then
                    TemplateList.ActiveTemplate.SetCurrentForm(CurrentForm)
                End If
            End If

            ' Reached only when nothing above threw.
            booCreateTemplateSuccess = True

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Matches TaskShow's signature so Control.Invoke can marshal both arguments to the UI thread.
    ''' </summary>
    Private Delegate Sub TaskShowHandler(ByVal window As ModuleController, ByVal oCancelTokenSource As CancellationTokenSource)

    ''' <summary>
    ''' Converts one window's stored percentages into pixel bounds, keeps it inside the client area,
    ''' detaches windows marked FormInOut into top-level windows, and makes sure the form is
    ''' visible.
    ''' </summary>
    Private Sub TaskShow(ByVal window As ModuleController, ByVal oCancelTokenSource As CancellationTokenSource)
        ' Extra width added when a window is pushed to the right edge: the QuickBarMenu width when
        ' that menu is visible, otherwise 0.
        Dim PopupAutoTradeWidth = 0
        Dim OrderWidth = 0
        Try

            ' Re-invokes itself on the UI thread with the same arguments and returns, so form
            ' properties are only changed on the thread that owns them.
            If frmMainAppRef.InvokeRequired Then
                Dim x As New TaskShowHandler(AddressOf TaskShow)
                frmMainAppRef.Invoke(x, New Object() {window, oCancelTokenSource})
                Exit Sub
            End If

            ' Only windows whose form exists and is not already top-level are handled; floating
            ' windows and missing forms are left alone.
            If window.Form IsNot Nothing AndAlso Not window.Form.TopLevel Then


                ' Negative sizes are replaced with 20 percent, and a negative client area falls
                ' back to 800 pixels. These writes change the controller and the shared MainVar
                ' values, not just this layout pass.
                If window.Width < 0 Then
                    window.Width = 20
                End If
                If window.Height < 0 Then
                    window.Height = 20
                End If
                If MainVar.MaxWidth < 0 Then
                    MainVar.MaxWidth = 800
                End If
                If MainVar.MaxHeight < 0 Then
                    MainVar.MaxHeight = 800
                End If

                ' Docked windows get pixel bounds from their percentages here. A window marked
                ' FormInOut is positioned in the second block instead.
                If Not (window.FormInOut) Then
                    window.Form.Width = window.Width * MainVar.MaxWidth / 100
                    window.Form.Height = window.Height * MainVar.MaxHeight / 100
                    window.Form.Top = window.Top * MainVar.MaxHeight / 100 + MainVar.TopPos
                    window.Form.Left = window.Left * MainVar.MaxWidth / 100 + MainVar.LeftPos
                End If

                ' Width and height are capped at MaxWidth and MaxHeight, top and left are moved no
                ' higher than TopPos and no further left than LeftPos, and UpdateController is
                ' called after each correction. A failure here is logged and the detach step below
                ' still runs.
                Try


                    'explains the size of window out of mdi parent
                    If (window.Form.Width > MainVar.MaxWidth) Then
                        window.Form.Width = MainVar.MaxWidth

                        window.Form.UpdateController()
                    End If
                    If (window.Form.Height > MainVar.MaxHeight) Then
                        window.Form.Height = MainVar.MaxHeight

                        window.Form.UpdateController()
                    End If


                    If window.Form.Top < MainVar.TopPos Then
                        window.Form.Top = MainVar.TopPos

                        window.Form.UpdateController()
                    End If
                    If window.Form.Left < MainVar.LeftPos Then
                        window.Form.Left = MainVar.LeftPos

                        window.Form.UpdateController()
                    End If

                    ' A window touching or crossing the right edge is snapped to it. Example:
                    ' MaxWidth 1000, width 400, left 700: 700 >= 600, so left becomes 600, or 750
                    ' when a 150-pixel QuickBarMenu is visible.
                    If window.Form.Left >= MainVar.MaxWidth - window.Form.Width Then


                        PopupAutoTradeWidth = 0
                        If mdiPortal.QuickBarMenu.Visible = True Then
                            PopupAutoTradeWidth = mdiPortal.QuickBarMenu.Width


                        End If

                        window.Form.Left = (MainVar.MaxWidth - window.Form.Width) + PopupAutoTradeWidth
                        window.Form.UpdateController()

                    End If


                    ' A window whose bottom lies more than 200 pixels below MaxHeight is moved to
                    ' half the client height. Example: MaxHeight 800, bottom 1100: 900 > 800, so
                    ' top becomes 400.
                    If (window.Form.Bottom - 200) > MainVar.MaxHeight Then
                        window.Form.Top = MainVar.MaxHeight / 2

                        window.Form.UpdateController()
                    End If
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
                End Try


                Try

                    ' Windows saved as floating are restored outside the main panel. They use the
                    ' saved OUT_* geometry when all four values are present; otherwise they get
                    ' the same percentage layout and clamps as docked windows.
                    If window.FormInOut = True Then

                        If Not window.GetParameter("OUT_LEFT", Nothing) = "" AndAlso Not window.GetParameter("OUT_TOP", Nothing) = "" AndAlso Not window.GetParameter("OUT_WIDTH", Nothing) = "" AndAlso Not window.GetParameter("OUT_HEIGHT", Nothing) = "" Then
                            If window.GetParameter("OUT_LEFT", Nothing) < 0 Then
                                window.Form.Left = 0
                            Else
                                window.Form.Left = window.GetParameter("OUT_LEFT", Nothing)
                            End If
                            If window.GetParameter("OUT_TOP", Nothing) < 0 Then
                                window.Form.Top = 0
                            Else
                                window.Form.Top = window.GetParameter("OUT_TOP", Nothing)
                            End If
                            window.Form.Width = window.GetParameter("OUT_WIDTH", Nothing)
                            window.Form.Height = window.GetParameter("OUT_HEIGHT", Nothing)


                        Else


                            window.Form.Width = window.Width * MainVar.MaxWidth / 100
                            window.Form.Height = window.Height * MainVar.MaxHeight / 100
                            window.Form.Top = window.Top * MainVar.MaxHeight / 100 + MainVar.TopPos
                            window.Form.Left = window.Left * MainVar.MaxWidth / 100 + MainVar.LeftPos


                            'explains the size of window out of mdi parent
                            If (window.Form.Width > MainVar.MaxWidth) Then
                                window.Form.Width = MainVar.MaxWidth

                                window.Form.UpdateController()
                            End If
                            If (window.Form.Height > MainVar.MaxHeight) Then
                                window.Form.Height = MainVar.MaxHeight

                                window.Form.UpdateController()
                            End If


                            If window.Form.Top < MainVar.TopPos Then
                                window.Form.Top = MainVar.TopPos

                                window.Form.UpdateController()
                            End If
                            If window.Form.Left < MainVar.LeftPos Then
                                window.Form.Left = MainVar.LeftPos

                                window.Form.UpdateController()
                            End If

                            If window.Form.Left >= MainVar.MaxWidth - window.Form.Width Then


                                OrderWidth = 0
                                If mdiPortal.QuickBarMenu.Visible = True Then
                                    OrderWidth = mdiPortal.QuickBarMenu.Width


                                End If

                                window.Form.Left = (MainVar.MaxWidth - window.Form.Width) + OrderWidth
                                window.Form.UpdateController()

                            End If


                            If (window.Form.Bottom - 200) > MainVar.MaxHeight Then
                                window.Form.Top = MainVar.MaxHeight / 2

                                window.Form.UpdateController()
                            End If


                        End If


                        ' The form is shown, removed from PanelMdi and only then made top-level
                        ' with its own taskbar entry. Its check-out button then reads IN, and the
                        ' controller is marked FormInOut.
                        If window.Form.Visible = False Then window.Form.Show()
                        mdiPortal.PanelMdi.Controls.Remove(window.Form)

                        window.Form.TopLevel = True
                        window.Form.pnlRef = Nothing

                        window.Form.ShowInTaskbar = True
                        window.Form.CheckOutButton.Text = " IN "

                        window.FormInOut = True

                    End If
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
                End Try

                ' Shows docked windows, and floating ones whose setup threw before they were
                ' shown, if they are still hidden.
                If Not window.Form.Visible Then
                    window.Form.Show()
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Returns the symbol of the first Graph window in list order, or an empty string when there is
    ''' none or a window without a form throws.
    ''' </summary>
    Public Function GetSymbolFormGraph() As String
        Dim strSymbol As String = ""
        Try
            For Each Window In Windows
                If Window.Form.FeatureTypeID = FeatureType.Graph Then
                    strSymbol = Window.Form.GetSymbolControl()

                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

        Return strSymbol
    End Function
    ''' <summary>
    ''' List.Remove drops the first matching reference and does nothing when the controller is not
    ''' in the list. The form itself is not closed here.
    ''' </summary>
    Public Sub RemoveModuleController(ByVal Controller As ModuleController)
        Try
            Windows.Remove(Controller)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns False as soon as any window already has the given feature type, and True when none
    ''' does. An empty list, or an exception that is logged, also gives True. Example: with Graph
    ''' and News windows, News gives False and FundInfo gives True.
    ''' </summary>
    Public Function SetFormLink(ByVal feature As FeatureType) As Boolean
        Try
            For Each wTemp In Windows
                If wTemp.FeatureTypeId = feature Then
                    Return False
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        Return True
    End Function


    ''' <summary>
    ''' The window that was current before the last SetCurrentForm call. Not serialized.
    ''' </summary>
    <XmlIgnore()>
    Public BeforeForm As ModuleController


    ''' <summary>
    ''' Saves the previous current window in BeforeForm before assigning, so the setter's
    ''' deactivation and toolbar logic run while the old window can still be reached.
    ''' </summary>
    Public Sub SetCurrentForm(ByVal window As ModuleController)
        Try
            BeforeForm = CurrentForm
            CurrentForm = window
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try


    End Sub
    ''' <summary>
    ''' Each form gets the lock flag and is invalidated, limited to its Region when it has one, so
    ''' it repaints with the new state. A window without a form throws and ends the loop, leaving
    ''' later windows with their old flag.
    ''' </summary>
    Public Sub Locked(ByVal value As Boolean)
        Try
            For Each Window In Windows
                Window.Form.Locked = value
                If Window.Form.Region Is Nothing Then Window.Form.Invalidate() Else Window.Form.Invalidate(Window.Form.Region)
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Sends a symbol to the two window types named below and to the main window's bar trade.
    ''' Symbols that are not keys of dicSET are ignored entirely.
    ''' </summary>
    Public Sub SendSymbolToefinBarTrade(strSymbol As String)
        Try

            If dicSET.ContainsKey(strSymbol) = False Then
                Exit Sub
            End If

            Dim bFind As Boolean = False
            Dim module1 As ModuleController = Nothing
            Dim intCount As Integer = 0
            ' Only windows with both a form and a RefControl are considered. Continue For inside
            ' Select Case moves on to the next window.
            For intCount = 0 To (Windows.Count - 1)
                module1 = Windows(intCount)

                bFind = False
                If Not module1 Is Nothing Then
                    If module1.Form Is Nothing Then Continue For
                    If module1.Form.RefControl Is Nothing Then Continue For

                    Select Case module1.FeatureTypeId
                        ' Only the buy/sell widget and the melbevio window take the symbol;
                        ' every other window is skipped.
                        Case FeatureType.efinTradeBuySellWidget, FeatureType.valsaTecWindowInfo
                        Case Else
                            Continue For
                    End Select

                    bFind = True


                    If bFind Then

                        ' Each matching type is cast to its own form class so SetCurrentStock can
                        ' be called on it.
                        Select Case module1.FeatureTypeId
                            Case FeatureType.efinTradeBuySellWidget
                                CType(module1.Form, efinTradeBuySellWidgetF).SetCurrentStock(strSymbol)
                            Case FeatureType.valsaTecWindowInfo
                                CType(module1.Form, valsaTecF).SetCurrentStock(strSymbol)
                            Case Else
                                Continue For
                        End Select
                    End If
                End If
            Next


            ' The main window's bar trade is updated last, after all template windows.
            If Not frmMainAppRef.BarTrade1 Is Nothing Then
                frmMainAppRef.BarTrade1.SetCurrentStock(strSymbol)
            End If


        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        Finally
            ' Finally runs on every exit, including the early Exit Sub, and resets the shared
            ' LinkModuleNumber to -1, so a following link call updates all windows unless a group
            ' is set again.
            LinkModuleNumber = -1
        End Try

    End Sub

#Region "Fund"

    ''' <summary>
    ''' Pushes a fund symbol into Graph and FundInfo windows of the link group chosen by the shared
    ''' LinkModuleNumber, then resets that number to -1.
    ''' </summary>
    Public Sub SendSymbolFundLink(Text As String)
        Try
            Dim bCanUpdate As Boolean = False
            Dim module1 As ModuleController = Nothing
            Dim intCount As Integer = 0
            For intCount = 0 To (Windows.Count - 1)
                module1 = Windows(intCount)
                Select Case module1.FeatureTypeId

                    Case FeatureType.Graph, FeatureType.FundInfo
                        ' LinkModuleNumber decides which flag a window needs: 1 to 4 check Link1
                        ' to Link4, -1 takes every Graph and FundInfo window, and any other value
                        ' updates none. FundInfo windows take the symbol through ChangeSymbol,
                        ' graphs through RefControl.SymbolList.
                        If LinkModuleNumber = 1 Then
                            If module1.Link1 Then
                                If module1.FeatureTypeId = FeatureType.FundInfo Then
                                    If Not module1.Form Is Nothing Then
                                        ' Comparing first means an unchanged symbol neither
                                        ' reloads the window nor raises bCanUpdate. Example: group
                                        ' 2, a Graph with Link2 and SymbolList A, Text B:
                                        ' SymbolList becomes B and IsCanUpdate is set.
                                        If CType(module1.Form, wcFundInfoF).GetSaveSymbol() <> Text Then
                                            CType(module1.Form, wcFundInfoF).ChangeSymbol(Text)
                                            bCanUpdate = True
                                        End If
                                    End If
                                Else
                                    If Not module1.Form.RefControl Is Nothing Then
                                        If module1.Form.RefControl.SymbolList <> Text Then
                                            module1.Form.RefControl.SymbolList = Text
                                            bCanUpdate = True
                                        End If
                                    End If

                                End If
                            End If
                        ElseIf LinkModuleNumber = 2 Then
                            If module1.Link2 Then
                                If module1.FeatureTypeId = FeatureType.FundInfo Then
                                    If Not module1.Form Is Nothing Then
                                        If CType(module1.Form, wcFundInfoF).GetSaveSymbol() <> Text Then
                                            CType(module1.Form, wcFundInfoF).ChangeSymbol(Text)
                                            bCanUpdate = True
                                        End If
                                    End If
                                Else
                                    If Not module1.Form.RefControl Is Nothing Then
                                        If module1.Form.RefControl.SymbolList <> Text Then
                                            module1.Form.RefControl.SymbolList = Text
                                            bCanUpdate = True
                                        End If
                                    End If

                                End If
                            End If

                        ElseIf LinkModuleNumber = 3 Then
                            If module1.Link3 Then
                                If module1.FeatureTypeId = FeatureType.FundInfo Then
                                    If Not module1.Form Is Nothing Then
                                        If CType(module1.Form, wcFundInfoF).GetSaveSymbol() <> Text Then
                                            CType(module1.Form, wcFundInfoF).ChangeSymbol(Text)
                                            bCanUpdate = True
                                        End If
                                    End If
                                Else
                                    If Not module1.Form.RefControl Is Nothing Then
                                        If module1.Form.RefControl.SymbolList <> Text Then
                                            module1.Form.RefControl.SymbolList = Text
                                            bCanUpdate = True
                                        End If
                                    End If

                                End If
                            End If
                        ElseIf LinkModuleNumber = 4 Then
                            If module1.Link4 Then
                                If module1.FeatureTypeId = FeatureType.FundInfo Then
                                    If Not module1.Form Is Nothing Then
                                        If CType(module1.Form, wcFundInfoF).GetSaveSymbol() <> Text Then
                                            CType(module1.Form, wcFundInfoF).ChangeSymbol(Text)
                                            bCanUpdate = True
                                        End If
                                    End If
                                Else
                                    If Not module1.Form.RefControl Is Nothing Then
                                        If module1.Form.RefControl.SymbolList <> Text Then
                                            module1.Form.RefControl.SymbolList = Text
                                            bCanUpdate = True
                                        End If
                                    End If

                                End If
                            End If
                        ElseIf LinkModuleNumber = -1 Then
                            ' The -1 branch ignores the Link flags, so the symbol goes to every
                            ' Graph and FundInfo window.
                            If module1.FeatureTypeId = FeatureType.FundInfo Then
                                If Not module1.Form Is Nothing Then
                                    If CType(module1.Form, wcFundInfoF).GetSaveSymbol() <> Text Then
                                        CType(module1.Form, wcFundInfoF).ChangeSymbol(Text)
                                        bCanUpdate = True
                                    End If
                                End If
                            Else
                                If Not module1.Form.RefControl Is Nothing Then
                                    If module1.Form.RefControl.SymbolList <> Text Then
                                        module1.Form.RefControl.SymbolList = Text
                                        bCanUpdate = True
                                    End If
                                End If

                            End If



                        End If

                End Select

            Next

            ' Raised only when at least one window changed, and never cleared here.
            If bCanUpdate Then
                IsCanUpdate = True
            End If


        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))

        Finally
            ' Reset in Finally so the group choice applies to this call only.
            LinkModuleNumber = -1
        End Try

    End Sub

#End Region


#Region "SET"

    ''' <summary>
    ''' Pushes a symbol into every listed window type of the chosen link group. bSendFormBarTrade
    ''' forces the first branch and ignores each window's Link1 flag, so every listed window gets
    ''' the symbol whatever LinkModuleNumber holds.
    ''' </summary>
    Public Sub SendSymbolSETLink(Text As String, Optional bSendFormBarTrade As Boolean = False)
        Try
            Dim bCanUpdate As Boolean = False
            Dim module1 As ModuleController = Nothing
            Dim intCount As Integer = 0
            For intCount = 0 To (Windows.Count - 1)
                module1 = Windows(intCount)
                Select Case module1.FeatureTypeId
                    ' These feature types take a symbol here. StockAnalysisWeb is updated through
                    ' its form's ChangeSymbol; the others through RefControl.SymbolList, and only
                    ' when the value differs.
                    Case FeatureType.ThreeBestBidOffer, FeatureType.ThreeBestBidOfferTFEX, FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.Form246_2, FeatureType.Forecast, FeatureType.Fundamental,
                         FeatureType.CancleAnalysis, FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX, FeatureType.PriceANDFundamental, FeatureType.BigVolumeAnalysis, FeatureType.DividendAnalysis,
                         FeatureType.NetProfileAnalysis, FeatureType.RevenueAnalysis, FeatureType.PerNetProfitMarginAnalysis, FeatureType.Graph, FeatureType.TradeLog, FeatureType.TradLogTFEX,
                          FeatureType.News, FeatureType.ShortFinancialAnalysis, FeatureType.BetaViewBySymbol, FeatureType.BetaViewBySector, FeatureType.PePbvAvgAnalysis, FeatureType.FundamentalStatus,
                          FeatureType.FScoreGScoreAnalysis, FeatureType.PePbvZoneAnalysis, FeatureType.BidOffer10Spread, FeatureType.BidOfferVol10Spread, FeatureType.StockAnalysisWeb
                        If LinkModuleNumber = 1 OrElse bSendFormBarTrade Then
                            If module1.Link1 OrElse bSendFormBarTrade = True Then
                                If module1.FeatureTypeId <> FeatureType.StockAnalysisWeb Then
                                    If Not module1.Form.RefControl Is Nothing Then
                                        If module1.Form.RefControl.SymbolList <> Text Then
                                            module1.Form.RefControl.SymbolList = Text
                                            bCanUpdate = True
                                        End If
                                    End If
                                Else
                                    If Not module1.Form Is Nothing Then
                                        If CType(module1.Form, frmStockAnalysisWebF).GetSaveSymbol() <> Text Then
                                            CType(module1.Form, frmStockAnalysisWebF).ChangeSymbol(Text)
                                            bCanUpdate = True
                                        End If
                                    End If

                                End If
                            End If
                        ElseIf LinkModuleNumber = 2 Then
                            If module1.Link2 Then
                                If module1.FeatureTypeId <> FeatureType.StockAnalysisWeb Then
                                    If Not module1.Form.RefControl Is Nothing Then
                                        If module1.Form.RefControl.SymbolList <> Text Then
                                            module1.Form.RefControl.SymbolList = Text
                                            bCanUpdate = True
                                        End If
                                    End If
                                Else
                                    If Not module1.Form Is Nothing Then
                                        If CType(module1.Form, frmStockAnalysisWebF).GetSaveSymbol() <> Text Then
                                            CType(module1.Form, frmStockAnalysisWebF).ChangeSymbol(Text)
                                            bCanUpdate = True
                                        End If
                                    End If

                                End If
                            End If

                        ElseIf LinkModuleNumber = 3 Then
                            If module1.Link3 Then
                                If module1.FeatureTypeId <> FeatureType.StockAnalysisWeb Then
                                    If Not module1.Form.RefControl Is Nothing Then
                                        If module1.Form.RefControl.SymbolList <> Text Then
                                            module1.Form.RefControl.SymbolList = Text
                                            bCanUpdate = True
                                        End If
                                    End If
                                Else
                                    If Not module1.Form Is Nothing Then
                                        If CType(module1.Form, frmStockAnalysisWebF).GetSaveSymbol() <> Text Then
                                            CType(module1.Form, frmStockAnalysisWebF).ChangeSymbol(Text)
                                            bCanUpdate = True
                                        End If
                                    End If

                                End If
                            End If
                        ElseIf LinkModuleNumber = 4 Then
                            If module1.Link4 Then
                                If module1.FeatureTypeId <> FeatureType.StockAnalysisWeb Then
                                    If Not module1.Form.RefControl Is Nothing Then
                                        If module1.Form.RefControl.SymbolList <> Text Then
                                            module1.Form.RefControl.SymbolList = Text
                                            bCanUpdate = True
                                        End If
                                    End If
                                Else
                                    If Not module1.Form Is Nothing Then
                                        If CType(module1.Form, frmStockAnalysisWebF).GetSaveSymbol() <> Text Then
                                            CType(module1.Form, frmStockAnalysisWebF).ChangeSymbol(Text)
                                            bCanUpdate = True
                                        End If
                                    End If

                                End If
                            End If
                        ElseIf LinkModuleNumber = -1 Then
                            ' With -1 the Link flags are ignored and every listed window is
                            ' updated.
                            If module1.FeatureTypeId <> FeatureType.StockAnalysisWeb Then
                                If Not module1.Form.RefControl Is Nothing Then
                                    If module1.Form.RefControl.SymbolList <> Text Then
                                        module1.Form.RefControl.SymbolList = Text
                                        bCanUpdate = True
                                    End If
                                End If
                            Else
                                If Not module1.Form Is Nothing Then
                                    If CType(module1.Form, frmStockAnalysisWebF).GetSaveSymbol() <> Text Then
                                        CType(module1.Form, frmStockAnalysisWebF).ChangeSymbol(Text)
                                        bCanUpdate = True
                                    End If
                                End If

                            End If

                        End If

                End Select

            Next


            ' Unlike the Fund and bar-trade methods, LinkModuleNumber is left unchanged here, so
            ' the caller's value stays for later calls.
            If bCanUpdate Then
                IsCanUpdate = True
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Passes the group name to every window's form. Returns True when all succeed. On an exception
    ''' the rest of the windows are skipped, the error is logged, and the function returns its
    ''' default False.
    ''' </summary>
    Public Function SetRankingType(ByVal GroupName As String) As Boolean
        Try

            For Each Window In Windows

                Window.Form.SetRankingType(GroupName)
            Next
            Return True
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))

        End Try

    End Function

#End Region

#Region "TFEX"
    ''' <summary>
    ''' Within groups 1 to 4 the value is written only to authorized forms and without comparing it
    ''' to the current one, so bCanUpdate is raised for every authorized linked window even when
    ''' nothing changed. OptionQuoteTFEX takes the text as its Series; the other types take it as
    ''' SymbolList.
    ''' </summary>
    Public Sub SendSymbolTFEXLink(Text As String)
        Try
            Dim bCanUpdate As Boolean = False
            Dim module1 As ModuleController = Nothing
            Dim intCount As Integer = 0
            For intCount = 0 To (Windows.Count - 1)
                module1 = Windows(intCount)
                Select Case module1.FeatureTypeId
                    Case FeatureType.ThreeBestBidOfferTFEX, FeatureType.ThreeBestBidOffer, FeatureType.VolumeAnalysisTFEX, FeatureType.VolumeAnalysis, FeatureType.TradLogTFEX, FeatureType.TradeLog,
                         FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX,
                         FeatureType.Graph, FeatureType.OptionQuoteTFEX, FeatureType.News, FeatureType.CombinationSeries, FeatureType.BidOffer10Spread, FeatureType.BidOfferVol10Spread
                        If LinkModuleNumber = 1 Then
                            If module1.Link1 Then
                                If module1.Form.Authorize Then
                                    If module1.FeatureTypeId = FeatureType.OptionQuoteTFEX Then
                                        module1.Form.RefControl.Series = Text
                                    Else
                                        module1.Form.RefControl.SymbolList = Text
                                    End If

                                    bCanUpdate = True
                                End If
                            End If
                        ElseIf LinkModuleNumber = 2 Then
                            If module1.Link2 Then
                                If module1.Form.Authorize Then
                                    If module1.FeatureTypeId = FeatureType.OptionQuoteTFEX Then
                                        module1.Form.RefControl.Series = Text
                                    Else
                                        module1.Form.RefControl.SymbolList = Text
                                    End If

                                    bCanUpdate = True
                                End If
                            End If
                        ElseIf LinkModuleNumber = 3 Then
                            If module1.Link3 Then
                                If module1.Form.Authorize Then
                                    If module1.FeatureTypeId = FeatureType.OptionQuoteTFEX Then
                                        module1.Form.RefControl.Series = Text
                                    Else
                                        module1.Form.RefControl.SymbolList = Text
                                    End If

                                    bCanUpdate = True
                                End If
                            End If
                        ElseIf LinkModuleNumber = 4 Then
                            If module1.Link4 Then
                                If module1.Form.Authorize Then
                                    If module1.FeatureTypeId = FeatureType.OptionQuoteTFEX Then
                                        module1.Form.RefControl.Series = Text
                                    Else
                                        module1.Form.RefControl.SymbolList = Text
                                    End If

                                    bCanUpdate = True
                                End If
                            End If
                        ElseIf LinkModuleNumber = -1 Then
                            ' With -1 the Authorize check is skipped and the value is compared
                            ' first, as in SendSymbolSETLink.
                            If module1.FeatureTypeId <> FeatureType.StockAnalysisWeb Then
                                If Not module1.Form.RefControl Is Nothing Then
                                    If module1.Form.RefControl.SymbolList <> Text Then
                                        module1.Form.RefControl.SymbolList = Text
                                        bCanUpdate = True
                                    End If
                                End If
                            Else
                                If Not module1.Form Is Nothing Then
                                    If CType(module1.Form, frmStockAnalysisWebF).GetSaveSymbol() <> Text Then
                                        CType(module1.Form, frmStockAnalysisWebF).ChangeSymbol(Text)
                                        bCanUpdate = True
                                    End If
                                End If

                            End If


                        End If

                End Select

            Next

            ' LinkModuleNumber is not reset here either.
            If bCanUpdate Then
                IsCanUpdate = True
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))

        End Try

    End Sub

#End Region


    ''' <summary>
    ''' Joins the symbol-list parameter of every page of portfolio windows linked to the given group
    ''' into one semicolon-separated string. A LinkNumber outside 1 to 4 matches no window and gives
    ''' an empty string.
    ''' </summary>
    Public Function GetAllSymbolListFromActivePortfolio(ByVal LinkNumber As Integer) As String
        Try
            Dim Text As String = ""
            For Each Window In Windows
                ' A failing window is logged and skipped, so one broken window does not empty the
                ' whole result.
                Try
                    If Window IsNot Nothing AndAlso Window.Form IsNot Nothing Then
                        If Window.FeatureTypeId = FeatureType.PortfolioSET OrElse Window.FeatureTypeId = FeatureType.PortfolioTFEX Then
                            If LinkNumber = 1 AndAlso Window.Link1 = True Then
                                For Each item In Window.Form.Controller.Pages
                                    Text = Text & item.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & ";"
                                Next

                            ElseIf LinkNumber = 2 AndAlso Window.Link2 = True Then
                                For Each item In Window.Form.Controller.Pages
                                    Text = Text & item.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & ";"

                                Next
                            ElseIf LinkNumber = 3 AndAlso Window.Link3 = True Then
                                For Each item In Window.Form.Controller.Pages
                                    Text = Text & item.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & ";"

                                Next
                            ElseIf LinkNumber = 4 AndAlso Window.Link4 = True Then
                                For Each item In Window.Form.Controller.Pages
                                    Text = Text & item.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & ";"

                                Next
                            End If

                        End If
                    End If
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
                End Try
            Next

            ' Drops the trailing separator. Example: two linked pages with X and Y give "X;Y;",
            ' returned as "X;Y". An empty page value still adds its own semicolon.
            If Text <> "" Then
                Text = Text.Substring(0, Text.Length - 1)
            End If

            Return Text
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))

            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same joining as the portfolio version, but over PriceNormal and PriceTFEX board windows.
    ''' </summary>
    Public Function GetAllSymbolListFromActiveBoard(ByVal LinkNumber As Integer) As String
        Try
            Dim Text As String = ""
            For Each Window In Windows
                Try
                    If Window IsNot Nothing AndAlso Window.Form IsNot Nothing Then
                        If Window.FeatureTypeId = FeatureType.PriceNormal OrElse Window.FeatureTypeId = FeatureType.PriceTFEX Then
                            If LinkNumber = 1 AndAlso Window.Link1 = True Then
                                For Each item In Window.Form.Controller.Pages
                                    Text = Text & item.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & ";"
                                Next

                            ElseIf LinkNumber = 2 AndAlso Window.Link2 = True Then
                                For Each item In Window.Form.Controller.Pages
                                    Text = Text & item.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & ";"

                                Next
                            ElseIf LinkNumber = 3 AndAlso Window.Link3 = True Then
                                For Each item In Window.Form.Controller.Pages
                                    Text = Text & item.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & ";"

                                Next
                            ElseIf LinkNumber = 4 AndAlso Window.Link4 = True Then
                                For Each item In Window.Form.Controller.Pages
                                    Text = Text & item.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & ";"

                                Next
                            End If

                        End If
                    End If
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
                End Try
            Next

            If Text <> "" Then
                Text = Text.Substring(0, Text.Length - 1)
            End If

            Return Text
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))

            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Gives every ticker window in the given link group the combined symbol list of the board
    ''' windows in that group. The list is rebuilt for each matching ticker, and a failing ticker is
    ''' logged without stopping the others.
    ''' </summary>
    Public Sub SetBoardSymbolListToTicker(ByVal LinkNumber As Integer)
        Try

            For Each Window In Windows
                Try
                    If Window IsNot Nothing Then

                        If Window.FeatureTypeId = FeatureType.TickerNormal OrElse Window.FeatureTypeId = FeatureType.TickerExpand OrElse Window.FeatureTypeId = FeatureType.TickerTFEX OrElse Window.FeatureTypeId = FeatureType.TickerTFEXExpand Then
                            If Window.Form.RefControl IsNot Nothing Then


                                If Window.Link1 = True AndAlso LinkNumber = 1 Then

                                    Window.Form.RefControl.BoardSymbolList = GetAllSymbolListFromActiveBoard(LinkNumber)

                                ElseIf Window.Link2 = True AndAlso LinkNumber = 2 Then

                                    Window.Form.RefControl.BoardSymbolList = GetAllSymbolListFromActiveBoard(LinkNumber)

                                ElseIf Window.Link3 = True AndAlso LinkNumber = 3 Then
                                    Window.Form.RefControl.BoardSymbolList = GetAllSymbolListFromActiveBoard(LinkNumber)
                                ElseIf Window.Link4 = True AndAlso LinkNumber = 4 Then
                                    Window.Form.RefControl.BoardSymbolList = GetAllSymbolListFromActiveBoard(LinkNumber)

                                End If

                            End If
                        End If
                    End If
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same as SetBoardSymbolListToTicker, but fills PortfolioSymbol from the portfolio windows of
    ''' the group.
    ''' </summary>
    Public Sub SetPortfolioSetSymbolListToTicker(ByVal LinkNumber As Integer)
        Try

            For Each Window In Windows
                Try
                    If Window IsNot Nothing Then

                        If Window.FeatureTypeId = FeatureType.TickerNormal OrElse Window.FeatureTypeId = FeatureType.TickerExpand OrElse Window.FeatureTypeId = FeatureType.TickerTFEX OrElse Window.FeatureTypeId = FeatureType.TickerTFEXExpand Then
                            If Window.Form.RefControl IsNot Nothing Then


                                If Window.Link1 = True AndAlso LinkNumber = 1 Then

                                    Window.Form.RefControl.PortfolioSymbol = GetAllSymbolListFromActivePortfolio(LinkNumber)

                                ElseIf Window.Link2 = True AndAlso LinkNumber = 2 Then

                                    Window.Form.RefControl.PortfolioSymbol = GetAllSymbolListFromActivePortfolio(LinkNumber)

                                ElseIf Window.Link3 = True AndAlso LinkNumber = 3 Then
                                    Window.Form.RefControl.PortfolioSymbol = GetAllSymbolListFromActivePortfolio(LinkNumber)
                                ElseIf Window.Link4 = True AndAlso LinkNumber = 4 Then
                                    Window.Form.RefControl.PortfolioSymbol = GetAllSymbolListFromActivePortfolio(LinkNumber)

                                End If

                            End If
                        End If
                    End If
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
                End Try
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds a fresh form for each controller. Properties are refreshed only on authorized forms.
    ''' One exception stops the remaining windows, because the Try is outside the loop.
    ''' </summary>
    Public Sub CreateWindows()
        Try

            For Each Window In Windows

                Window.CreateNewForm()
                If Window.Form IsNot Nothing Then

                    If Window.Form.Authorize Then
                        Window.Form.RefreshProperties()

                    End If
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Hides the template's windows and, when doSave is 1, also removes and closes non-Builtin
    ''' windows and disposes the Builtin ones. Any other value only hides windows, so they stay in
    ''' Windows.
    ''' </summary>
    Public Sub CloseForm(Optional ByVal doSave As Integer = 0)
        Dim tStrip As ToolStripDropDownItem
        Try

            ' A template no longer in TemplateList.Templates is treated as already closed, so a
            ' second call does nothing.
            If Not TemplateList.Templates.Contains(Me) Then
                Exit Sub
            End If

            If Not Windows Is Nothing AndAlso Windows.Count > 0 Then
                For Each Window In Windows
                    ' With doSave 1, UpdateController runs before hiding, while the form still has
                    ' its final state.
                    If doSave = 1 Then

                        Window.Form.UpdateController()

                    End If
                    ' Only docked windows are hidden; floating top-level windows stay visible.
                    If Not Window.Form.TopLevel Then
                        Window.Form.Visible = False
                    End If
                Next
            End If

            If frmHotKeyListView IsNot Nothing Then
                If frmHotKeyListView.Visible = True Then
                    frmHotKeyListView.Visible = False
                End If
            End If

            ' Tag is Object, so .form.visible is late-bound; the form of every browser drop-down
            ' item is hidden.
            If mdiPortal.ToolStripBrowser.DropDownItems.Count > 0 Then
                For Each tStrip In mdiPortal.ToolStripBrowser.DropDownItems
                    tStrip.Tag.form.visible = False
                Next
            End If

            If doSave = 1 Then

                'Close All Controller
                If Windows.Count > 0 Then
                    Dim WindowTemp As ModuleController

                    Try
                        Dim lsDeleteWindow As New ArrayList
                        Dim index As Integer
                        Dim windowCount As Integer
                        ' Non-Builtin controllers are collected first and removed afterwards,
                        ' because removing from Windows inside an index loop over it would shift
                        ' the indexes and skip entries.
                        For windowCount = 0 To (Windows.Count - 1)
                            If Not Windows(windowCount).Builtin Then
                                lsDeleteWindow.Add(Windows(windowCount))
                            End If
                        Next
                        For index = 0 To lsDeleteWindow.Count - 1
                            Windows.Remove(lsDeleteWindow(index))
                            lsDeleteWindow(index).Form.Close()
                        Next
                        lsDeleteWindow.Clear()
                        lsDeleteWindow = Nothing
                    Catch ex As Exception
                        AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
                    End Try

                    Dim i As Integer

                    WindowTemp = Nothing

                    ' Only Builtin windows remain. Their BuildIn flag is cleared, their queues
                    ' disposed, and the form disposed and closed, each in its own Try so one
                    ' failure does not stop the others. The controllers stay in Windows.
                    For i = 0 To Windows.Count - 1
                        WindowTemp = Windows(i)

                        Try
                            WindowTemp.Form.BuildIn = False
                            WindowTemp.Form.DisposeQueue()
                            WindowTemp.Form.Dispose()
                            WindowTemp.Form.RefControl = Nothing
                            WindowTemp.Form.Close()
                        Catch ex As Exception
                            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
                        End Try


                    Next
                End If
            End If
        Catch ex As Exception

            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Collects the distinct Top values of the windows in a SortedList, keyed by Top in ascending
    ''' order, with the first-seen index as the value.
    ''' </summary>
    Public Sub CalculateTopConvertTemplate()
        Try
            Dim IntionTop As New SortedList
            Dim count As Integer = 0

            For Each Window In Windows
                If Not IntionTop.Contains(Window.Top) Then
                    IntionTop.Add(Window.Top, count)
                    count += 1
                End If
            Next
            Dim intKey As Single
            ' The body returns after its first pass, so only windows at the smallest Top are
            ' changed: that Top is added to their Height and their Top becomes 0.
            For Each intKey In IntionTop.Keys
                For Each Window In Windows
                    If Window.Top = intKey Then
                        Window.Height += intKey
                        Window.Top = 0
                    End If

                Next
                IntionTop = Nothing
                Return
            Next


        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards a point-line move to every Graph window except FormCall, so the other charts
    ''' receive the same move. A Graph window without a form or RefControl throws and ends the loop.
    ''' </summary>
    Public Sub MovePointLine(ByVal Direction As Byte, ByVal FormCall As ModuleController)
        Try

            For Each Window In Windows
                If Window.FeatureTypeId = FeatureType.Graph Then
                    If Not Window Is FormCall Then
                        Window.Form.RefControl.MovePointLine(Direction)
                    End If
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
