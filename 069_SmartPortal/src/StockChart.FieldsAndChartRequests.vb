' Handles requests raised by the embedded chart control wcStockChart1 and routes each one to a
' dialog, to the portal's main window (mdiPortal) or to a new client window opened through
' CreateClientForm. Template import and export pass file names from file dialogs to mdiPortal's
' chart combo box and XML-graph button, or to Controller.Save. Custom formulas are kept in step
' across three stores: the active chart's Formulas dictionary, AutoCPCustomSourceGraph and the
' chart combo box, all rebuilt from TemplateList.Formulars. DeleteFormular calls RefreshFormular,
' so deletions depend on the template list having been changed first. Nearly every handler catches
' its own exceptions and logs them instead of letting them reach the chart control.
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Web.Script.Serialization
Imports TorneRel.Libraries.BroadcastMsg
Imports System.IO
Imports TorneRel.Windows.Forms

Partial Public Class StockChart
    Inherits SmartPortal.frmMainModule
    Private TemplateVersion As String = "2.7"

    Public SupportFundData As Boolean = False
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' A fresh GUID string is created for each instance when its field initializers run, so every
    ''' chart window gets its own identifier.
    ''' </summary>
    Public MyGuId As String = System.Guid.NewGuid().ToString().Trim
    Private oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    ''' <summary>
    ''' Holds TradeLineOrderItem entries in first-in, first-out order, for moves that are processed
    ''' one at a time.
    ''' </summary>
    Private oQueueMoveTradeLineOrderPosition As New Queue(Of TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem)
    ''' <summary>
    ''' Declared WithEvents so its BackgroundWorker events can be bound with Handles clauses on this
    ''' class.
    ''' </summary>
    Private WithEvents BGUpdate As New BackgroundWorker
    Private strTempChartProperties As String = "Chart Properties"
    Private bThisStockChartIsSender As Boolean = False
    Private doPassdefaultxml As Boolean = False
    Private bDoLoadTradeLineOrderAction As Boolean = False
    Private bInitializingAddTradeLineOrder As Boolean = False
    Public intevelTOCOM As Integer = 60000

    ''' <summary>
    ''' Lets the user pick a template XML file, then hands its bare name to the portal's template
    ''' loader through the portal's chart combo box.
    ''' </summary>
    Friend Sub wcStockChart1_RequestImportTemplate() Handles wcStockChart1.RequestImportTemplate
        Dim ofdlog As New OpenFileDialog()
        Try
            With ofdlog
                .Filter = "Text files (*.xml)|*.xml|All files (*.*)|*.*"
                .FilterIndex = 1
                .InitialDirectory = "C:\"
                .Title = "Open File Template Graph"
                ' Turning off the existence check lets a typed name that matches no file pass to
                ' the loader unchanged.
                .CheckFileExists = False
            End With

            Dim res As DialogResult = ofdlog.ShowDialog()
            ' The empty branch makes Cancel, or any result other than OK, a no-op.
            If Not res = Windows.Forms.DialogResult.OK Then
            Else
                Dim stArr() As String
                Dim p As String = ofdlog.FileName
                ' Splitting on backslashes and taking the last element with UBound leaves only the
                ' file name, e.g. "C:\charts\Trend.xml" gives "Trend.xml".
                stArr = p.Split("\"c)

                ' Removes every ".xml" with a case-sensitive match, so "Trend.xml" becomes "Trend"
                ' but "Trend.XML" stays as it is.
                mdiPortal.ComboBoxChart.Text = stArr(UBound(stArr)).Replace(".xml", "")

                ' The portal's button handler is called directly and is given the dialog as
                ' sender; it reads the template name from the combo box set just above.
                mdiPortal.ButtonAddXMLGraph_Click(ofdlog, New System.EventArgs)

            End If
            ofdlog.Dispose()
            ofdlog = Nothing

        Catch ex As Exception
            ' The log entry is built as "declaring type, method signature : message, line number";
            ' the same pattern recurs in the handlers below.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current chart setup as a template file chosen in a save dialog, asking before
    ''' overwriting an existing file.
    ''' </summary>
    Private Sub wcStockChart1_RequestExportTemplate() Handles wcStockChart1.RequestExportTemplate
        Try
            Dim strname As String = ""
            Dim ofdlog As New SaveFileDialog()
            With ofdlog
                .DefaultExt = "txt"
                .FileName = "Name_Template"
                .Filter = "Text files (*.xml)|*.xml|All files (*.*)|*.*"
                .FilterIndex = 1
                .OverwritePrompt = True
                .Title = "Save Template File Dialog"

            End With
            Dim res As DialogResult = ofdlog.ShowDialog()
            If Not res = Windows.Forms.DialogResult.OK Then
            Else
                Try
                    strname = ""
                    strname = ofdlog.FileName
                    If Not Controller Is Nothing Then
                        ' The form pushes its current state into the controller before Save, so
                        ' the file reflects what is on screen.
                        Controller.Form.UpdateController()
                        ' When Controller is Nothing no file is written and no message is shown.
                        Controller.Save(strname)
                        MsgBox("Export " & strname & " success now ", MsgBoxStyle.Information)
                    End If

                Catch ex As Exception
                    ' Failures in the save are logged here, without a line number, so execution
                    ' still reaches the dialog disposal below.
                    AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().ToString() & " : " & ex.Message)
                End Try

            End If
            ofdlog.Dispose()
            ofdlog = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Deletes default.xml from the local chart cache and removes the "default" entry from the
    ''' portal's template combo box.
    ''' </summary>
    Private Sub wcStockChart1_RequestRemoveDefault() Handles wcStockChart1.RequestRemoveDefault
        Try
            Dim isexist As Boolean = False
            isexist = My.Computer.FileSystem.FileExists(MainConfig.LocalCacheChart & "\default.xml")
            If isexist Then
                ' The file is deleted permanently rather than sent to the recycle bin, and only
                ' error dialogs are shown to the user.
                FileIO.FileSystem.DeleteFile(
                MainConfig.LocalCacheChart & "\default.xml",
            Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
            Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)

                mdiPortal.ComboBoxChart.Items.Remove("default")
                MsgBox("Remove default template  successful ", MsgBoxStyle.Information)
            Else
                MsgBox("Default template is not set ", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the chart settings dialog on its general page; the price style and axis handlers below
    ''' open the same dialog with one flag set.
    ''' </summary>
    Private Sub wcStockChart1_ShowChartSettings() Handles wcStockChart1.ShowChartSettings
        Try

            Using FrChartSettings As New frmChartSettings()
                FrChartSettings.FrmGraph = Me
                FrChartSettings.MainChart = wcStockChart1
                ' FrmGraph and MainChart are assigned before the modal call so the dialog acts on
                ' this window's chart; Using disposes the dialog once it closes.
                FrChartSettings.ShowDialog()
            End Using
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub wcStockChart1_OpenNewWindowCompare(ByVal Symbolas As String) Handles wcStockChart1.OpenNewWindowCompare
        Try
            ' Opens a separate Graph-feature window in the active template, passing the chosen
            ' symbol as its start-up argument.
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.Graph, 20, 20, 50, 50, False, Symbolas, False)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Forwards a typed command to the chart control, always with False as the second argument.
    ''' </summary>
    Public Sub EnterCommand(ByVal strCommand As String)
        Try
            wcStockChart1.EnterCommand(strCommand, False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Records a simulated indicator alert in the alert popup and, depending on the alert settings,
    ''' shows the popup first.
    ''' </summary>
    Private Sub wcStockChart1_AlertSimulation(ByVal Symbol As String, ByVal IndicatorName As String, ByVal Value As Double, ByVal BS As String, ByVal ColorsLine As System.Drawing.Color) Handles wcStockChart1.AlertSimulation
        Try

            ' When the popup has not been shown yet, it is parented briefly inside PanelMdi as a
            ' child window, shown and hidden, then detached and made top-level again, so it is set
            ' up without staying on screen.
            If Not frmAlertPopupWindow.oVisibled Then
                frmAlertPopupWindow.TopLevel = False
                mdiPortal.PanelMdi.Controls.Add(frmAlertPopupWindow)
                frmAlertPopupWindow.Show()
                frmAlertPopupWindow.Hide()
                mdiPortal.PanelMdi.Controls.Remove(frmAlertPopupWindow)

                frmAlertPopupWindow.TopLevel = True
            End If

            ' The popup is shown only when popups are enabled in the alert settings and the main
            ' portal window is not minimized.
            If frmAlert.wcAlertSetting._ConditionList.AlertPopup AndAlso
                mdiPortal.WindowState <> FormWindowState.Minimized Then

                ' Visibility and TopLevel are captured before any Show call so the branches below
                ' act on the popup's prior state.
                Dim _visible As Boolean = frmAlertPopupWindow.Visible
                Dim _TopLevel As Boolean = frmAlertPopupWindow.TopLevel

                frmAlertPopupWindow.MinimizeBox = False

                ' For a top-level popup in Normal style an already visible window is left alone;
                ' in every other case it is shown and brought to the front again.
                If _TopLevel AndAlso frmAlert.wcAlertSetting._ConditionList.AlertPopUpStyle = TorneRel.Windows.Forms.AlertSettings.PopupStyle.Normal Then
                    If Not _visible Then
                        frmAlertPopupWindow.Show()
                        frmAlertPopupWindow.BringToFront()
                    End If
                Else
                    frmAlertPopupWindow.Show()
                    frmAlertPopupWindow.BringToFront()
                End If

                If Not _visible Then
                    ' Switching to page 0 happens only when the popup was hidden beforehand, so an
                    ' open popup keeps the page the user is on.
                    frmAlertPopupWindow.SwapPageIdx(0)
                End If
            End If
            ' The alert row is added whether or not the popup was shown; it carries the server
            ' time formatted as "yyyy-MM-dd HH:mm:ss" and the value converted by CStr in the
            ' current culture.
            frmAlertPopupWindow.wcPopup.AddAlertSimulate(Symbol, IndicatorName, CStr(Value), FormatDateForDateTimeServer(MainConfig.DateTimeServer, "yyyy-MM-dd HH:mm:ss"), BS, ColorsLine)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the report file in a browser-feature window; exceptions here are not caught and go
    ''' back to the chart control.
    ''' </summary>
    Private Sub wcStockChart1_DisplayBestCaseReport(ByVal HTMLFilename As String) Handles wcStockChart1.DisplayBestCaseReport
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 5, 80, 90, False, HTMLFilename, False)
    End Sub

    ''' <summary>
    ''' Builds an activity URL from a permission-stored format string and opens it in a
    ''' browser-feature window.
    ''' </summary>
    Private Sub wcStockChart1_OpenActivity(ByVal Symbol As String, ByVal StartDate As String, ByVal EndDate As String) Handles wcStockChart1.OpenActivity
        Try
            ' Every "&" in the symbol becomes "_", e.g. "AB&C" becomes "AB_C", before it is
            ' inserted into the URL.
            Symbol = Symbol.Replace("&", "_")
            Dim strURL As String = Decode(GetValuePermission(FeatureType.Graph, "ACTIVITY_PATH"))
            ' An empty format string means no activity path is configured, so nothing is opened.
            If Not strURL = "" Then
                ' The format's {0} placeholder gets the symbol and {1} gets StartDate.
                strURL = String.Format(strURL, Symbol, StartDate)
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 5, 80, 90, False, strURL, False)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the News window linked to this chart's parent template when there is one; otherwise
    ''' it opens a new News window filtered by symbol, date and category.
    ''' </summary>
    Private Sub wcStockChart1_OpenNews(ByVal Symbol As String, ByVal StartDate As String, ByVal EndDate As String, ByVal Category As String) Handles wcStockChart1.OpenNews
        Try
            Dim newsid As String = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_Ind_News
            ' With no linked news window ID, the new window gets its filter as one
            ' "symbol:date:category" string.
            If newsid = "" Then
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.News, 0, 50, 50, 30, False, Symbol & ":" & StartDate & ":" & Category, False)
            Else
                Try
                    ' Searches the parent template's windows for the one whose FormID matches the
                    ' linked ID.
                    For Each item As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                        If item.FormID = newsid Then
                            Dim ctrol As News = DirectCast(item.Form, News)
                            ctrol.wcNews1.FilterSymbol = Symbol
                            ctrol.wcNews1.WhereDate = prjNews.wcNews.TypeDate.StartEndDate
                            ' CDate parses the incoming date text with the current culture before
                            ' it is reformatted as "yyyy-MM-dd" for the news filter.
                            ctrol.wcNews1.StartDate = CDate(StartDate).ToString("yyyy-MM-dd")
                            ctrol.wcNews1.EndDate = CDate(StartDate).ToString("yyyy-MM-dd")
                            ' The search button's handler runs directly so the new filter takes
                            ' effect at once; the method then returns and opens no new window.
                            ctrol.wcNews1.Button_search_Click(Nothing, New System.EventArgs)
                            ctrol.Active()
                            Exit Sub
                        End If
                    Next

                Catch ex As Exception

                End Try
                ' Reached when no matching window was found or the reuse attempt threw, since the
                ' inner Catch drops the error; a new News window opens instead.
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.News, 0, 50, 50, 30, False, Symbol & ":" & StartDate & ":" & Category, False)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the chart settings dialog directly on its price style page.
    ''' </summary>
    Private Sub wcStockChart1_ShowPriceStyleSetting() Handles wcStockChart1.ShowPriceStyleSetting
        Try

            Using FrChartSettings As New frmChartSettings()
                FrChartSettings.FrmGraph = Me
                FrChartSettings.OpenPriceStyle = True
                FrChartSettings.MainChart = wcStockChart1
                FrChartSettings.ShowDialog()
            End Using
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Sets the profile name in the portal's combo box, then runs the portal's selection handler
    ''' directly so the profile loads the same way as a user selection.
    ''' </summary>
    Private Sub wcStockChart1_LoadProfile(ByVal ProfileName As String) Handles wcStockChart1.LoadProfile
        mdiPortal.ComboBoxChart.Text = ProfileName
        mdiPortal.ComboBoxChart_SelectedValueChanged(Me, New System.EventArgs)
    End Sub

    Private Sub wcStockChart1_SaveProfile(ByVal ProfileName As String) Handles wcStockChart1.SaveProfile
        ' The portal flag is True only while ButtonAddXMLGraph_Click runs, so that handler can
        ' tell this save request apart from a manual click.
        mdiPortal.doingSaveGraphTemplate = True
        mdiPortal.ComboBoxChart.Text = ProfileName
        mdiPortal.ButtonAddXMLGraph_Click(Me, New System.EventArgs)
        mdiPortal.doingSaveGraphTemplate = False
    End Sub


    ''' <summary>
    ''' Sends the chart's latest record text to mdiPortal.IpDamons under this graph's name.
    ''' </summary>
    Private Sub wcStockChart1_UpdatedLastRecord(ByVal Text As String) Handles wcStockChart1.UpdatedLastRecord
        Try
            ' Unnamed graphs are skipped, and so is everything when IpDamons has not been created.
            If Controller.GraphName <> "" Then
                If mdiPortal.IpDamons IsNot Nothing Then
                    mdiPortal.IpDamons.RecieveGraphValue(Controller.GraphName, Text)
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Returns the chart's last record as text, or an empty string if reading it throws.
    ''' </summary>
    Public Function GetLastRecordValue() As String
        Dim ret As String = ""
        Try
            ret = wcStockChart1.GetLastRecordString
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Removes one named formula from the chart, the local source list and the combo box, then
    ''' rebuilds all three from TemplateList.Formulars.
    ''' </summary>
    Public Sub DeleteFormular(ByVal FormularName As String)
        Try

            ' When formula permission is off, none of the stores change.
            If wcStockChart1.ChartPermission.EnabledFormula Then

                Dim i As Integer
                ' The loop runs once per entry in TemplateList.Formulars, so with an empty
                ' template list the body never runs and nothing is removed before the refresh.
                For i = 0 To TemplateList.Formulars.Count - 1
                    ''remove formula from chart property
                    wcStockChart1.ActiveChart.Formulas.Remove(FormularName)

                    ''remove formula from local list
                    If AutoCPCustomSourceGraph.Contains(FormularName) Then
                        AutoCPCustomSourceGraph.Remove(FormularName)
                    End If

                    '' remove formula from combobox
                    If wcStockChart1.ComboBox.Items.Contains(FormularName) Then
                        wcStockChart1.ComboBox.Items.Remove(FormularName)
                    End If
                Next
                ' The refresh re-adds every name still in TemplateList.Formulars, so the formula
                ' stays deleted only if it has already been taken out of that list.
                RefreshFormular()

            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the chart's formula dictionary from TemplateList.Formulars and adds any missing
    ''' names to the local source list and the combo box.
    ''' </summary>
    Public Sub RefreshFormular()
        Try

            If wcStockChart1.ChartPermission.EnabledFormula Then
                Dim s() As String = Nothing
                Dim i As Integer
                ' Only the chart dictionary is cleared; the source list and the combo box keep
                ' their existing names and only gain new ones.
                wcStockChart1.ActiveChart.Formulas.Clear()
                For i = 0 To TemplateList.Formulars.Count - 1

                    ' Each entry is "name:value". For example "MA5:AVG(C,5)" gives Name "MA5" and
                    ' Value "AVG(C,5)". All text after the first colon becomes the value. An entry
                    ' with no colon throws, and the remaining entries are skipped.
                    s = TemplateList.Formulars(i).Split(New Char() {":"c}, 2)
                    Dim f As New TorneRel.Windows.Forms.StockChart.Formula

                    f.Name = s(0)
                    f.Value = s(1)
                    ' When two entries share a name, the first one is kept, e.g. "MA5:A" followed
                    ' by "MA5:B" leaves MA5 = "A" in the chart.
                    If Not wcStockChart1.ActiveChart.Formulas.ContainsKey(s(0)) Then
                        wcStockChart1.ActiveChart.Formulas.Add(s(0), f)
                    End If
                    If Not AutoCPCustomSourceGraph.Contains(s(0)) Then
                        AutoCPCustomSourceGraph.Add(s(0))
                    End If
                    If Not wcStockChart1.ComboBox.Items.Contains(s(0)) Then
                        wcStockChart1.ComboBox.Items.Add(s(0))
                    End If

                Next

            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Returns early when the chart control is gone, so neither the base deactivation nor the
    ''' timeout cancel runs.
    ''' </summary>
    Public Overrides Sub Deactive()
        Try
            If wcStockChart1 Is Nothing Then Exit Sub
            MyBase.Deactive()
            ' The chart's pending timeout is cancelled after the base deactivation has run.
            wcStockChart1.CancelTimeout()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' When the chart cancels a drawing tool, the portal's tool buttons are reset, with Nothing
    ''' passed as the selection.
    ''' </summary>
    Private Sub wcStockChart1_ToolCancelled() Handles wcStockChart1.ToolCancelled
        Try
            mdiPortal.ResetToolButton(Nothing)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the chart settings dialog directly on its X-axis scale page.
    ''' </summary>
    Private Sub wcStockChart1_openScaleX() Handles wcStockChart1.openScaleX
        Try

            Using FrChartSettings As New frmChartSettings()
                FrChartSettings.FrmGraph = Me
                FrChartSettings.OpenScaleX = True
                FrChartSettings.MainChart = wcStockChart1
                FrChartSettings.ShowDialog()
            End Using
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the chart settings dialog directly on its Y-axis scale page.
    ''' </summary>
    Private Sub wcStockChart1_openScaleY() Handles wcStockChart1.openScaleY
        Try

            Using FrChartSettings As New frmChartSettings()
                FrChartSettings.FrmGraph = Me
                FrChartSettings.OpenScaleY = True
                FrChartSettings.MainChart = wcStockChart1
                FrChartSettings.ShowDialog()
            End Using
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A click on the chart marks this window as the active main window and then checks template
    ''' visibility with an empty name.
    ''' </summary>
    Private Sub wcStockChart1_AxMouseClick() Handles wcStockChart1.AxMouseClick
        MainActiveStatus = True
        ' Assigning Nothing to an IntPtr gives IntPtr.Zero, so the check receives an empty window
        ' pointer.
        Dim window As IntPtr = Nothing
        CheckVisibleStandardTemplate("", window)
    End Sub

    Private Sub wcStockChart1_UpdateControllerSave() Handles wcStockChart1.UpdateControllerSave
        ' Lets the chart ask its host form to push the current chart state into the controller.
        UpdateController()
    End Sub

    ''' <summary>
    ''' The constructor body is empty; the field initializers above, such as the new GUID, still run
    ''' whenever it executes.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The symbol and signs are stored in shared fields before the menu handler runs, because that
    ''' handler gets no arguments of its own.
    ''' </summary>
    Private Sub wcStockChart1_OpenStockFocusRight(ByVal symbol As String, ByVal strSigns As String) Handles wcStockChart1.OpenStockFocusRight
        Try
            OpenWithSymbol = symbol
            Signs = strSigns
            RightBenefitsToolStripMenuItem_Click(Nothing, New System.EventArgs)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the rights handler: shared fields are set first, then the par-change menu
    ''' handler is called directly.
    ''' </summary>
    Private Sub wcStockChart1_OpenStockFocusParChange(ByVal symbol As String, ByVal strSigns As String) Handles wcStockChart1.OpenStockFocusParChange
        Try
            OpenWithSymbol = symbol
            Signs = strSigns
            PaidUpCapitalParChangeToolStripMenuItem_Click(Nothing, New System.EventArgs)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcStockChart1_DeleateFileTS(ByVal Paths As String, ByVal Files As String) Handles wcStockChart1.DeleateFileTS
        Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
