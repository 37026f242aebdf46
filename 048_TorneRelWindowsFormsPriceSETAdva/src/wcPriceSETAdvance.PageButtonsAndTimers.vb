' Handles the price board's own buttons, its two timers and the reply of the description web
' service. Page buttons reset the grid's sort, scroll and selection, then call SetPageIndex, and
' several test buttons push fixed messages into DataIn. tmClearPoBgColor raises GetDateTimeServer
' and checks IsDisplayPoTime; when the result flips, it restyles the PO columns, repaints
' PictureBox1 on the UI thread and stores the new state in bDisplayPoTime.
' wsDesc_ReturnValueCompleted rebuilds dictClassId and dictMarketId from the reply, and its
' Finally then sets bGetWs and either loads m_SymbolList or activates the current page.
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' RefreshPictureBoxHandler wraps RefreshPictureBoxBg for the Invoke in
    ''' tmClearPoBgColor_Elapsed.
    ''' </summary>
    Public Delegate Sub ActivatedEventHandler()
    Public Delegate Sub AddProfileEventEventHandler(ByVal oProfile As clsProfile)
    Public Delegate Sub DataInHandler(ByVal TextDataIn As String)
    Public Delegate Sub DisableloadingEventHandler()
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Flag As String, ByVal CommID As String)
    Public Delegate Sub DragEventHandler(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Delegate Sub EnableLoadingEventHandler()
    Public Delegate Sub GetDateTimeServerEventHandler()
    Public Delegate Sub GetSymbolListByGroupEventHandler(ByVal strSymbolType As String, ByVal strSymbolGroup As String)
    Public Delegate Sub ItemChangeEventHandler(ByVal Page As Single, ByVal Symbol As String, ByVal idxItem As Integer)
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)
    Public Delegate Sub OpenBidOffPVolEventHandler(ByVal Symbol As String)
    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)
    Public Delegate Sub RefreshPictureBoxHandler()
    Public Delegate Sub RefreshPictureboxCallBack()
    Public Delegate Sub RemoveProfileEventEventHandler(ByVal oProfile As clsProfile)
    Public Delegate Sub SaveSortColumnEventHandler(ByVal strSaveColumn As String, ByVal strSortType As String)
    Public Delegate Sub SendAlertMsgEventHandler(ByVal AlertMsg As String)
    Public Delegate Sub SendBidOffEventHandler(ByVal Symbol As String, ByVal Value As String, ByVal Type As String)
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Delegate Sub SetCutomizeSymbolGroupEventHandler()
    Public Delegate Sub SetLoadPageStatusEventHandler(ByVal bAction As Boolean)
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)

#Region " All Button In PriceSET (user control) "

    ''' <summary>
    ''' Sorting, scroll position and row selection are cleared before switching, so page 0 opens in
    ''' its default state; btnPage2 runs the same sequence with index 1.
    ''' </summary>
    Private Sub btnPage1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPage1.Click
        Try
            oGridList.UnSorted()
            oGridList.SetDefaultScrollBar()
            oGridList.CanSelectionRow = False

            nPageIndex = 0
            SetPageIndex(nPageIndex)
        Catch ex As Exception
            MsgBox("Sub btnPage1_Click " & ex.Message)
        End Try

    End Sub

    Private Sub btnPage2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPage2.Click

        Try
            oGridList.UnSorted()
            oGridList.SetDefaultScrollBar()
            oGridList.CanSelectionRow = False

            nPageIndex = 1
            SetPageIndex(nPageIndex)
        Catch ex As Exception
            MsgBox("Sub btnPage2_Click " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Wired to btnLoadSymbolPage2. It loads a fixed semicolon-separated list with empty slots into
    ''' page index 1, then resets sorting, scrolling and selection; unlike the page buttons, it
    ''' loads first and resets afterwards.
    ''' </summary>
    Private Sub btnLoadSymbolPage1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoadSymbolPage2.Click

        Try
            nPageIndex = 1
            Dim strSymbolList As String = "BBL;BANPU;QH;SCB;A;;;;THAI;;"
            LoadSymbolList(strSymbolList, 1)
            oGridList.UnSorted()
            oGridList.SetDefaultScrollBar()
            oGridList.CanSelectionRow = False
        Catch ex As Exception
            MsgBox("Sub btnLoadSymbolPage1_Click " & ex.Message)
        End Try

    End Sub

    Private Sub Button1_Click_2(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDataInPO.Click
        ' Pushes a fixed 3P message through DataIn so its handling can run without a live message.
        DataIn("3P,TGB5U11;B;855.55555;150;572.5555;400;571.60888;100;12:30:00;571.608778;100;571.60865;100")
    End Sub

    ''' <summary>
    ''' Works as a one-shot: it repaints PictureBox1 and then stops itself, so each Start gives one
    ''' refresh, and errors are dropped.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Try
            PictureBox1.Refresh()
            Timer1.Stop()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Because this swallows its own errors, the retry loop in tmClearPoBgColor_Elapsed only sees
    ''' failures of Invoke itself, such as a window handle not yet created.
    ''' </summary>
    Private Sub RefreshPictureBoxBg()
        Try
            PictureBox1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Polls until the PO display state differs from bDisplayPoTime, acts once on the change, then
    ''' stops. If the state never changes, the timer keeps firing.
    ''' </summary>
    Private Sub tmClearPoBgColor_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmClearPoBgColor.Elapsed
        Try
            RaiseEvent GetDateTimeServer()
            Dim bDisplayPoTimeTemp As Boolean = False
            bDisplayPoTimeTemp = IsDisplayPoTime()
            If bDisplayPoTimeTemp <> bDisplayPoTime Then
                ' Restyles the PO and PO volume columns and the related display for the new state
                ' before the repaint.
                Call SetPOPOVolumeBgStyle(Nothing)
                Call SetDisplayPOPC()
                Try
                    Dim bResult As Boolean = False
                    ' Allows up to four Invoke attempts: the Finally forces bResult once i passes
                    ' 3, so the fourth failure ends the loop.
                    Dim i As Integer = 0
                    While Not bResult
                        i += 1
                        Try
                            ' Elapsed of a System.Timers.Timer can run off the UI thread, so the
                            ' repaint is marshalled to it through Invoke.
                            Me.Invoke(New RefreshPictureBoxHandler(AddressOf RefreshPictureBoxBg))
                            bResult = True
                        Catch ex As Exception
                        Finally
                            If i > 3 AndAlso Not bResult Then
                                bResult = True
                            End If
                        End Try
                    End While
                Catch ex As Exception

                End Try
                ' The new state is stored and the timer stopped only after a change, so the next
                ' check compares against this state.
                bDisplayPoTime = bDisplayPoTimeTemp
                tmClearPoBgColor.Enabled = False
                tmClearPoBgColor.Stop()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub tmClearPoBgColor_Elapsed ", ex.Message)
            If tmClearPoBgColor Is Nothing = False Then
                tmClearPoBgColor.Stop()
            End If
        End Try
    End Sub

    Private Sub wsDesc_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsDesc.ReturnValueCompleted
        Try
            Dim WSText As String
            Try
                ' Reading Result throws when the call failed or was cancelled; that case is
                ' handled as an empty reply.
                WSText = e.Result
            Catch ex As Exception
                WSText = ""
            End Try
            ' A reply containing ERROR or EXCEPTION anywhere, in any letter case, also counts as
            ' empty.
            If InStr(WSText.ToUpper, "ERROR", CompareMethod.Text) > 0 OrElse InStr(WSText.ToUpper, "EXCEPTION", CompareMethod.Text) > 0 Then
                WSText = ""
            End If
            If dictClassId Is Nothing Then
                dictClassId = New Dictionary(Of String, String)
            End If
            ' Both dictionaries are emptied on every reply, so an empty or failed reply leaves no
            ' IDs behind.
            dictClassId.Clear()
            If dictMarketId Is Nothing Then
                dictMarketId = New Dictionary(Of String, String)
            End If
            dictMarketId.Clear()
            'Data format as following.
            '<INSTRUMENT_TYPE>;<ID>;<DESC_TH>;<DESC_EN>
            'Eg.
            'I;SET50M11;F;SET50M11 ;SET50M11;SET50;;;;;1211;;Y;;;6;0;0;0:0:0;0; SET50 Futures Dec 11|C;2000;M;2000;TFEX
            If WSText <> "" Then
                Dim WSTextArr() As String = Split(WSText, "|")
                Dim subTextArr() As String = Nothing
                For iRowText As Integer = 0 To UBound(WSTextArr)
                    subTextArr = Nothing
                    subTextArr = Split(WSTextArr(iRowText).Trim, ";")
                    If subTextArr Is Nothing = False Then
                        ' Only C and M records are kept, mapping field 1 to field 2; in the
                        ' sample, C;2000;M;2000;TFEX adds key 2000 with value M. A repeated ID
                        ' keeps its first value. A C or M record with fewer than three fields
                        ' throws, and the outer Catch ends parsing with the entries already added.
                        If subTextArr(0).Trim = "C" Then '"<INSTRUMENT_TYPE>" = "C" -> dictClassId
                            If dictClassId.ContainsKey(subTextArr(1).Trim) = False Then
                                dictClassId.Add(subTextArr(1).Trim, subTextArr(2).Trim)
                            End If
                        ElseIf subTextArr(0).Trim = "M" Then '"<INSTRUMENT_TYPE>" = "M" -> dictMarketId
                            If dictMarketId.ContainsKey(subTextArr(1).Trim) = False Then
                                dictMarketId.Add(subTextArr(1).Trim, subTextArr(2).Trim)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wsDesc_ReturnValueCompleted ", ex.Message)
        Finally
            ' Runs whatever the reply held: it reports the load, marks the reply as received, and
            ' then loads m_SymbolList. When that list holds only semicolons, as in ";;;", it shows
            ' the page at nPageIndex instead.
            RaiseEvent LoadComplete("", "TFEX")

            bGetWs = True
            If m_SymbolList Is Nothing = False AndAlso m_SymbolList.Trim <> "" AndAlso m_SymbolList.Replace(";", "") <> "" Then
                Call GetLoadSymbolList(m_SymbolList)
            Else
                oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This and btnOldSS feed two fixed SS messages through DataIn that differ in a few fields.
    ''' </summary>
    Private Sub btnSSNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSSNew.Click
        DataIn("SS,1114;8;6;0;;N;;;C;;92;50;CS;0;0;S;XD;;;100;S;Y;F;E")
    End Sub

    Private Sub btnOldSS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOldSS.Click
        DataIn("SS,1114;8;6;0;;N;;;C;;52;28;CS;0;0;S;;;;100;S;Y;;")
    End Sub

#End Region

End Class
