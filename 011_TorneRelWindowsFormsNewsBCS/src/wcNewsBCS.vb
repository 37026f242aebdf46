' A Windows Forms user control that shows broker news and trade-line order notices in a list view.
' It loads them from a web service at start-up and adds live items pushed in through DataIn and
' AddTradeLineOrder. InitialBCS runs once: it loads the read-message list from XML, fetches the
' current date and the service-name table with blocking calls, then starts two asynchronous
' requests whose completion handlers fill the list view and the trade-line status table. Work from
' background workers is marshalled back to the UI thread with Invoke before it touches the list.
' oListOfMsgs keeps items in memory for sorting and full rebuilds, while read state lives on each
' row's first sub-item tag and is persisted through oListOfReadMsg.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.BroadcastMsg
Imports Newtonsoft.Json


Public Class wcNewsBCS
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Set only in InitialBCS's Finally, even after a failed start-up; until then the appearance
    ''' setters only store their values, and InitialBCS applies them.
    ''' </summary>
    Dim Loaded As Boolean = False
    Dim FlagGetWS As Boolean = True
    ''' <summary>
    ''' Two separate clients, so the news reply and the status reply each arrive on their own
    ''' ReturnValueCompleted handler; the write-only setters below copy each network setting onto
    ''' both.
    ''' </summary>
    Private WithEvents ws As New wsRef.Service
    Private WithEvents wsGetStatus As New wsRef.Service
    ''' <summary>
    ''' One shared worker hands each news reply to AsignDataToListView; a BackgroundWorker refuses a
    ''' second RunWorkerAsync while it is still busy.
    ''' </summary>
    Private WithEvents bgWorker As New BackgroundWorker
    ''' <summary>
    ''' Created in the constructor and used for every column and row creation, so the constructor
    ''' has to succeed before InitialBCS or any row method can work.
    ''' </summary>
    Dim oListView As clsListView = Nothing
    Private m_CurrentDate As String = ""
    Private bIsSupportBCS As Boolean = False
    Private bIsSupportTradeLineOrder As Boolean = False
    Public strUserId As String = ""
    ''' <summary>
    ''' Account ids are joined with semicolons into the last field of the news request; an empty or
    ''' Nothing list sends an empty field.
    ''' </summary>
    Public oListAccountId As New List(Of String)

    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event ItemDoubleClick(ByVal strID As String, ByVal oitem As Object)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)

    Private m_BgColor As Color = Drawing.Color.Black
    Private m_FontName As String = "TAHOMA"
    Private m_FontSize As Integer = 13
    Private m_URL As String = ""
    Private m_KeyAuth As String = "<KEY_AUTH>"
    Private m_Category As String = ""
    Private m_FontColor As Color = Drawing.Color.Lime
    Private m_Flash As Boolean = True
    Private m_FlashColor As Color = Drawing.Color.Coral
    Private m_CustomerID As String = ""
    Private strXMLPath As String
    ''' <summary>
    ''' Second field of the news request; the integer literal is stored as the text "30".
    ''' </summary>
    Public strShowRecord As String = 30

    Private m_FlashInterval As Integer = 1000
    ''' <summary>
    ''' These count failed reply reads for the news and status requests, allowing up to 15 retries
    ''' each; nothing here resets them, so the limit spans the control's whole lifetime.
    ''' </summary>
    Private intGetWebServiceBrokerNewsNumber As Integer = 0
    Private intGetTradeLineStatusNumber As Integer = 0

    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
            wsGetStatus.Proxy = value
        End Set
    End Property


    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not (ws Is Nothing) Then
                ws.Timeout = value
            End If
            If Not (wsGetStatus Is Nothing) Then
                wsGetStatus.Timeout = value
            End If
        End Set
    End Property


    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not (ws Is Nothing) Then
                ws.MyKeepAlive = value
            End If
            If Not (wsGetStatus Is Nothing) Then
                wsGetStatus.MyKeepAlive = value
            End If
        End Set
    End Property


    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not (ws Is Nothing) Then
                ws.SoapVersion = value
            End If
            If Not (wsGetStatus Is Nothing) Then
                wsGetStatus.SoapVersion = value
            End If
        End Set
    End Property


    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not (ws Is Nothing) Then
                ws.MyHttpVersion = value
            End If
            If Not (wsGetStatus Is Nothing) Then
                wsGetStatus.MyHttpVersion = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' An unchanged value returns early; before InitialBCS has run, the new name is only stored,
    ''' and InitialBCS's SetFont applies it.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName = value Then Exit Property
            m_FontName = value

            If Loaded Then
                SetFont()
                Me.ResizeListView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same rule as FontName; SetFont uses the size as the em-size of the new Font.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If m_FontSize = value Then Exit Property
            m_FontSize = value
            If Loaded Then
                SetFont()
                Me.ResizeListView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Once loaded, this repaints the control, the list and every existing row; before that, only
    ''' the field changes.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If m_BgColor = value Then Exit Property
            m_BgColor = value
            If Loaded Then
                SetBgColor()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored and read back; nothing else in this control uses it.
    ''' </summary>
    Public Property Category() As String
        Get
            Return m_Category
        End Get
        Set(ByVal value As String)
            m_Category = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other appearance setters there is no equality check, so every set reapplies the
    ''' colour once loaded.
    ''' </summary>
    Public Property FontColor() As Color
        Get
            Return m_FontColor
        End Get
        Set(ByVal value As Color)
            m_FontColor = value
            If Loaded Then
                SetFontColor()
            End If
        End Set
    End Property

    Private Sub SetFontColor()
        Try
            ListViewNews.ForeColor = m_FontColor
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each existing row's BackColor is set too, because rows keep their own colour and flashing
    ''' rows are created with m_BgColor.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            Me.BackColor = m_BgColor

            ListViewNews.BackColor = m_BgColor
            For Each item As ListViewItem In ListViewNews.Items
                item.BackColor = m_BgColor
            Next
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Delegate Sub GetWebServiceHandler()
    ''' <summary>
    ''' Public entry for a fresh news request; it runs GetWebServiceBrokerNews on the UI thread
    ''' because that method clears ListViewNews.
    ''' </summary>
    Public Sub GetWebService()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New GetWebServiceHandler(AddressOf GetWebServiceBrokerNews))
            Else
                GetWebServiceBrokerNews()
            End If
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the pipe-separated request parameter and starts the asynchronous news call; the reply
    ''' arrives in ws_ReturnValueCompleted.
    ''' </summary>
    Private Sub GetWebServiceBrokerNews()
        Dim strInputValue As String = ""
        Dim sbListAccountId As New System.Text.StringBuilder

        Try
            ' FlagGetWS lets only one news request be outstanding at a time. It is set False in
            ' Finally below and set back to True in ws_ReturnValueCompleted.
            If FlagGetWS = False Then Exit Sub
            If Not oListAccountId Is Nothing Then
                If oListAccountId.Count > 0 Then
                    ' With accounts A1 and A2 this builds "A1;A2;", and the trailing semicolon is
                    ' cut below, giving "A1;A2".
                    For Each strAccountId As String In oListAccountId
                        sbListAccountId.Append(strAccountId).Append(";")
                    Next
                End If
            End If

            strInputValue = sbListAccountId.ToString.Trim

            ' The Substring drops the final separator. The request then sends
            ' CustomerID|strShowRecord|True or False|strUserId|accounts, for example
            ' 01|30|False|u1|A1;A2.
            If strInputValue <> "" Then
                strInputValue = Trim(strInputValue.Substring(0, strInputValue.Length - 1))
            End If
            'bIsSupportTradeLineOrder must be sending to back-end before request "ws.ReturnValueAsync"

            ws.ReturnValueAsync(m_KeyAuth, "066", CustomerID & "|" & strShowRecord & "|" & bIsSupportTradeLineOrder & "|" & strUserId & "|" & strInputValue)

        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            ' Leaving through the FlagGetWS guard also runs this Finally, so a refused call still
            ' clears the rows and raises StartGetWs; after a started call the rows stay empty
            ' until the reply is shown.
            Me.ListViewNews.Items.Clear()
            FlagGetWS = False
            RaiseEvent StartGetWs("", "")
        End Try
    End Sub

    ''' <summary>
    ''' Starts the asynchronous fetch of trade-line status templates with an empty parameter;
    ''' wsGetStatus_ReturnValueCompleted fills dictTradeLineStatus from the reply.
    ''' </summary>
    Private Sub GetWebServiceTradeLineStatus()
        Try

            wsGetStatus.ReturnValueAsync(m_KeyAuth, "TRADE_LINE_0005", "")
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the exception's stack trace, with file and line data where symbols exist, or an
    ''' empty string if building the trace fails.
    ''' </summary>
    Private Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strEx As String = ""
        Try
            Dim st As StackTrace = New StackTrace(oEx, True)
            strEx = st.ToString.Trim

        Catch ex As Exception

        End Try
        Return strEx
    End Function


    ''' <summary>
    ''' Raises SendErrorMsg with the exception message and its trace joined by ", "; ex must not be
    ''' Nothing, since its Message is read directly.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal ex As Exception)
        RaiseEvent SendErrorMsg(strMethodName, ex.Message & ", " & GetErrorLineNumber(ex))
    End Sub

    ''' <summary>
    ''' Builds a new Font from the stored name and size; if the Font constructor throws, the error
    ''' is logged and the list keeps its old font.
    ''' </summary>
    Private Sub SetFont()
        Try
            Dim font As System.Drawing.Font = Nothing
            font = New System.Drawing.Font(m_FontName, CSng(m_FontSize))
            ListViewNews.Font = font
            font = Nothing
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stretches the list over the whole control and makes two columns: a 20-pixel image column and
    ''' a detail column 50 pixels narrower than the list. A 400-wide control therefore gives a
    ''' 350-wide detail column, and ResizeListView keeps the same widths later.
    ''' </summary>
    Private Sub SetListViewSizeAndPosition()
        Try
            ListViewNews.Left = 0
            ListViewNews.Top = 0
            ListViewNews.Width = Me.Width
            ListViewNews.Height = Me.Height
            oListView.ListViewMakeColumnHeaders(ListViewNews, "Image", HorizontalAlignment.Left, 20, _
                                                "Detail", HorizontalAlignment.Left, ListViewNews.Width - 50)
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Merges a batch of items without making the caller wait. Each call uses its own
    ''' BackgroundWorker, so it does not share bgWorker's busy state, and that worker is disposed
    ''' when it finishes.
    ''' </summary>
    Public Sub InitializeTradeLineOrder(ByVal oTempListOfMsg As List(Of NewsBarTradeLineItem))
        Try
            Dim bgInitializeTradeLineOrder As New BackgroundWorker()
            AddHandler bgInitializeTradeLineOrder.DoWork, AddressOf Me.bgInitializeTradeLineOrder_DoWork
            AddHandler bgInitializeTradeLineOrder.RunWorkerCompleted, AddressOf Me.bgInitializeTradeLineOrder_RunWorkerCompleted

            bgInitializeTradeLineOrder.RunWorkerAsync(oTempListOfMsg)
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub bgInitializeTradeLineOrder_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Dim oTempListOfMsg As List(Of NewsBarTradeLineItem) = Nothing

        Try

            ' The worker marshals straight back to the UI thread, because the merge redraws
            ' ListViewNews; InitializeTradeLineOrder itself returns as soon as the worker starts.
            oTempListOfMsg = CType(e.Argument, List(Of NewsBarTradeLineItem))

            If Me.InvokeRequired Then
                Me.Invoke(New InitializeTradeLineOrderHandler(AddressOf InitializeTradeLineOrderProcess), New Object() {oTempListOfMsg})
            Else
                InitializeTradeLineOrderProcess(oTempListOfMsg)
            End If

        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Delegate Sub InitializeTradeLineOrderHandler(ByVal oTempListOfMsg As List(Of NewsBarTradeLineItem))
    ''' <summary>
    ''' Appends the batch without removing duplicates, sorts newest first, and rebuilds every row
    ''' from oListOfMsgs.
    ''' </summary>
    Private Sub InitializeTradeLineOrderProcess(ByVal oTempListOfMsg As List(Of NewsBarTradeLineItem))
        Try

            oListOfMsgs.AddRange(oTempListOfMsg.ToArray())
            oListOfMsgs.Sort(AddressOf SortNewsBcsByTimestampDesc)

            InitializeBrokerMessageProcess()

        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub bgInitializeTradeLineOrder_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Try
            ' Disposes the per-call worker created in InitializeTradeLineOrder.
            CType(sender, BackgroundWorker).Dispose()
            sender = Nothing
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Comparison for List.Sort that orders items newest first. An item whose timestamp is not a
    ''' date sorts ahead of dated ones; a parsed value equal to DateTime.MinValue also counts as
    ''' undated, since VB compares a DateTime against Nothing as MinValue.
    ''' </summary>
    Private Function SortNewsBcsByTimestampDesc(ByVal y As NewsBarTradeLineItem, ByVal x As NewsBarTradeLineItem) As Integer
        Dim dateLeft As DateTime = New DateTime
        Dim dateRight As DateTime = New DateTime

        If IsDate(y.timestamp) Then
            dateLeft = DateTime.Parse(y.timestamp)
        Else
            dateLeft = Nothing
        End If

        If IsDate(x.timestamp) Then
            dateRight = DateTime.Parse(x.timestamp)
        Else
            dateRight = Nothing
        End If

        If dateLeft = Nothing AndAlso Not dateRight = Nothing Then
            Return -1
        ElseIf Not dateLeft = Nothing AndAlso dateRight = Nothing Then
            Return 1
        End If

        ' Comparing right to left reverses the order: with y at 10:00 and x at 11:00 the result is
        ' 1, so y goes after x. Equal dates, including two undated items, fall back to a reversed
        ' text comparison of the raw timestamps.
        Dim result As Integer = dateRight.CompareTo(dateLeft)
        If result = 0 Then
            Return x.timestamp.CompareTo(y.timestamp)
        Else
            Return result
        End If

    End Function

    ''' <summary>
    ''' Parses a full news reply and rebuilds the rows. Records are split by "|" and fields by ";",
    ''' and titles are decoded only after splitting, because separators inside a title arrive
    ''' escaped.
    ''' </summary>
    Private Sub LoadBrokerMessage(ByVal strTemp As String)
        Dim mystring() As String = Nothing
        Dim mystring2() As String = Nothing
        Dim strTitle As String = ""
        Dim strLang As String = ""
        Dim strService As String = ""
        Dim strTimestamp As String = ""
        Dim strVerbose As String = ""
        Dim strId As String = ""
        Dim strSymbol As String = ""
        Dim strSide As String = ""
        Dim strPrice As String = ""
        Dim strStatus As String = ""
        Dim strVol As String = ""
        Dim strTradeLineConId As String = ""
        Dim strUserId As String = ""
        Dim strBrokerId As String = ""
        Dim strAccountId As String = ""
        Dim i As Integer
        Dim k As Integer
        Dim strTempTime As String

        Try
            ListViewNews.SuspendLayout()
            ListViewNews.Items.Clear()

            If Trim(strTemp) <> "" Then

                mystring = Split(strTemp, "|")

                For i = 0 To UBound(mystring)
                    If Trim(mystring(i)) <> "" Then
                        ' A record with seven or fewer fields, or 14 or more with a blank field 7,
                        ' is treated as broker news. One with 18 or more and field 7 filled is a
                        ' trade-line order. Records with 8 to 13 fields, or 14 to 17 with field 7
                        ' filled, are skipped.
                        mystring2 = Split(mystring(i), ";")

                        'บาง record ของ B จะ 7 ค่า ของ T จะ 12 ค่า
                        'ป้องกันกรณี T ไม่สมบูรณ์ 7 ค่า
                        If mystring2.Length <= 7 OrElse (mystring2.Length >= 14 AndAlso mystring2(7).Trim = "") Then
                            ' Field 5 equal to "Y" selects image 9 for the row, otherwise no image
                            ' (-1); a record with fewer than seven fields throws on field 5 or 6,
                            ' and the outer handler stops the parse.
                            k = -1
                            If mystring2(5) = "Y" Then
                                k = 9
                            End If

                            mystring2(1) = Decode(mystring2(1))

                            strTempTime = ""

                            Try

                                ' Older items get the day prepended: an item from the previous day
                                ' at 23:50 shows as "dd/MM/yy 23:50", a same-day one as just
                                ' "23:50". DateDiff runs on date-only values, so the time of day
                                ' does not affect the count.
                                Dim dDate As DateTime = CDate(mystring2(2))
                                Dim dCurDate As DateTime = CDate(CurrentDate)

                                'ถ้าข่าวเป็นของวันเก่า ให้เติมวัน/เดือน ต่อท้ายเวลา
                                If DateDiff(DateInterval.Day, CDate(dDate.ToString("yyyy-MM-dd")), CDate(dCurDate.ToString("yyyy-MM-dd"))) > 0 Then
                                    strTempTime = CDate(mystring2(2)).ToString("dd/MM/yy") & " " & CDate(mystring2(2)).ToString("HH:mm")
                                Else
                                    strTempTime = CDate(mystring2(2)).ToString("HH:mm")
                                End If
                            Catch ex As Exception
                                ' If CurrentDate does not parse but the timestamp does, only the
                                ' time is shown; a timestamp that is not a date skips the whole
                                ' record.
                                If Not IsDate(mystring2(2)) Then Continue For
                                strTempTime = CDate(mystring2(2)).ToString("HH:mm")
                            End Try

                            ' The row key is "B" plus field 0, the date as yyyy/MM/dd and field 4,
                            ' joined by semicolons. The row shows the time, the bracketed service
                            ' name from field 6 and the decoded title; an unknown service id gives
                            ' Nothing from the Hashtable, so the brackets are empty.
                            oListView.ListViewMakeRowBCS(ListViewNews, k, "B" & mystring2(0) & ";" & _
                                                     CDate(mystring2(2)).ToString("yyyy/MM/dd") & ";" & _
                                                     mystring2(4), New String() {(strTempTime & " " & "[ " & ListOfService(mystring2(6)) & " ]" & " " & _
                                                                                  mystring2(1))}
                                                    ).Tag = ListOfService(mystring2(6))

                            Dim oNewsItem As New NewsBarTradeLineItem
                            strTitle = strTempTime & " " & "[ " & ListOfService(mystring2(6)) & " ]" & " " & Decode(mystring2(1))
                            strId = ("B" & mystring2(0))
                            strTimestamp = mystring2(2)
                            strService = mystring2(6)

                            With oNewsItem
                                .id = strId
                                .title = strTitle
                                .lang = strLang
                                .service_id = strService
                                .timestamp = strTimestamp
                                .img_idx = k
                                .service_name = ListOfService(mystring2(6))
                            End With
                            ' Removing by id first keeps one entry per news id in oListOfMsgs, so
                            ' reloading the same reply does not duplicate items; trade-line
                            ' records in the other branch are shown but not stored there.
                            oListOfMsgs.RemoveAll(Function(m As NewsBarTradeLineItem) m.id = oNewsItem.id)
                            oListOfMsgs.Add(oNewsItem)
                        ElseIf mystring2.Length >= 18 Then
                            Dim oitem As New NewsBarTradeLineItem
                            Dim imageIndex As Integer = -1
                            Dim strTimestamp2 As String

                            strTitle = Decode(mystring2(1))
                            strId = mystring2(7)
                            strSymbol = mystring2(8)
                            strSide = mystring2(9)
                            strPrice = mystring2(10)
                            strVol = mystring2(11)
                            strStatus = mystring2(12)
                            strTimestamp = mystring2(13)
                            strTradeLineConId = mystring2(14)
                            strUserId = mystring2(15)
                            strBrokerId = mystring2(16)
                            strAccountId = mystring2(17)

                            With oitem
                                .title = strTitle
                                .id = strId
                                .symbol = strSymbol
                                .side = strSide
                                .price = strPrice
                                .vol = strVol
                                .status = strStatus
                                .timestamp = strTimestamp
                                ' CInt throws on a non-numeric field 14; the outer handler catches
                                ' it, and the remaining records are not added.
                                .trade_line_condition_id = CInt(strTradeLineConId)
                                .user_id = strUserId
                                .broker_id = strBrokerId
                                .account_id = strAccountId
                            End With

                            strTimestamp2 = ""
                            Try
                                Dim dDate As DateTime = CDate(strTimestamp)
                                Dim dCurDate As DateTime = CDate(CurrentDate)

                                'ถ้าข่าวเป็นของวันเก่า ให้เติมวัน/เดือน ต่อท้ายเวลา
                                If DateDiff(DateInterval.Day, CDate(dDate.ToString("yyyy-MM-dd")), CDate(dCurDate.ToString("yyyy-MM-dd"))) > 0 Then
                                    strTimestamp2 = CDate(strTimestamp).ToString("dd/MM/yy") & " " & CDate(strTimestamp).ToString("HH:mm")
                                Else
                                    strTimestamp2 = CDate(strTimestamp).ToString("HH:mm")
                                End If
                            Catch ex As Exception
                                strTimestamp2 = CDate(strTimestamp).ToString("HH:mm")
                            End Try

                            ' The trade-line row shows the decoded title from field 1 with no
                            ' image and keeps the parsed item in its Tag.
                            oListView.ListViewMakeRowBCS(ListViewNews, imageIndex, "TRADE_LINE_ORDER_" & strId & ";", New String() {strTitle}).Tag = oitem
                        End If
                    End If
                Next
            End If

            ListViewNews.ResumeLayout(False)

        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds every row from oListOfMsgs in its current order. Items with no service_id are
    ''' treated as trade-line orders and get the TRADE_LINE_ORDER_ key that AddTradeLineOrderProcess
    ''' also uses; the rest get an id;timestamp;lang key.
    ''' </summary>
    Private Sub InitializeBrokerMessageProcess()
        Try
            ListViewNews.SuspendLayout()
            ListViewNews.Items.Clear()

            For Each oitem As NewsBarTradeLineItem In oListOfMsgs
                Dim k As Integer = oitem.img_idx
                Dim strTempTime As String = ""
                Try

                    If DateDiff(DateInterval.Day, CDate(CDate(oitem.timestamp).ToString("yyyy-MM-dd")), CDate(CDate(CurrentDate).ToString("yyyy-MM-dd"))) > 0 Then
                        strTempTime = CDate(oitem.timestamp).ToString("dd/MM/yy") & " " & CDate(oitem.timestamp).ToString("HH:mm")
                    Else
                        strTempTime = CDate(oitem.timestamp).ToString("HH:mm")
                    End If

                Catch ex As Exception
                    If IsDate(oitem.timestamp) Then strTempTime = CDate(oitem.timestamp).ToString("HH:mm")
                End Try

                If String.IsNullOrEmpty(oitem.service_id) Then
                    oListView.ListViewMakeRowBCS(ListViewNews, k, "TRADE_LINE_ORDER_" & oitem.id & ";", New String() {oitem.title}).Tag = oitem
                Else
                    oListView.ListViewMakeRowBCS(ListViewNews, k, oitem.id & ";" & oitem.timestamp & ";" & oitem.lang, New String() {oitem.title}).Tag = oitem
                End If
            Next

            ListViewNews.ResumeLayout(False)
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one trade-line row. With flashing on, a System.Timers.Timer calls
    ''' clsFlashActive.ActiveFlash every m_FlashInterval milliseconds, and its Elapsed event fires
    ''' on a thread-pool thread.
    ''' </summary>
    Private Sub AddTradeLineOrderProcess(ByVal oitem As NewsBarTradeLineItem)
        Dim imageIndex As Integer = -1
        Dim oListItem As ListViewItem
        Dim strKey As String = ""
        Dim strTitle As String = ""

        Try
            strKey = "TRADE_LINE_ORDER_" & oitem.id & ";"
            strTitle = oitem.title

            If m_Flash Then

                oListItem = oListView.ListViewDataIn(ListViewNews, imageIndex, strKey, strTitle, oitem)
                oListItem.BackColor = m_BgColor

                Dim tmr As New System.Timers.Timer
                Dim clsFlash As New clsFlashActive(oListItem, BgColor, FlashColor)
                tmr.Enabled = True
                tmr.Interval = m_FlashInterval
                AddHandler tmr.Elapsed, AddressOf clsFlash.ActiveFlash
            Else
                ' Here the key is passed to ListViewDataIn, and the row's Tag is then set to oitem
                ' directly.
                oListView.ListViewDataIn(ListViewNews, imageIndex, strKey, strTitle, strKey).Tag = oitem

            End If

            ListViewNews.ResumeLayout(True)
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the row title from the status template that matches oitem.status. {$SIDE} becomes BUY
    ''' for side "B" and SELL for any other value, {$SYMBOL} becomes the symbol, and {$TIMESTAMP}
    ''' becomes dd/MM/yyyy HH:mm:ss. The template "{$SIDE} {$SYMBOL}" with side B and symbol ABC
    ''' gives "BUY ABC".
    ''' </summary>
    Public Function InitializeTradeLineOrderTitle(ByRef oitem As NewsBarTradeLineItem) As NewsBarTradeLineItem
        Dim strSide As String = ""
        Dim strStatus As String = ""

        Try
            If oitem.side = "B" Then
                strSide = "BUY"
            Else
                strSide = "SELL"
            End If

            ' The template table stays empty until the status reply has been handled, so items
            ' added before then get the not-found title.
            If dictTradeLineStatus.ContainsKey(oitem.status) Then
                strStatus = dictTradeLineStatus(oitem.status).cmd
                strStatus = strStatus.Replace("{$SIDE}", strSide)
                strStatus = strStatus.Replace("{$SYMBOL}", oitem.symbol)
                strStatus = strStatus.Replace("{$TIMESTAMP}", CDate(oitem.timestamp).ToString("dd/MM/yyyy HH:mm:ss"))
            Else
                strStatus = "NOT FOUND MASTER DATA TRADE LINE ORDER STATUS !"
            End If

            ' The title is written into the ByRef oitem, so callers see it without using the
            ' return value; after an exception, such as a timestamp that is not a date, the title
            ' is left as it was.
            oitem.title = strStatus
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

        Return oitem
    End Function

    Private Delegate Sub AddTradeLineOrderHandler(ByVal oitem As NewsBarTradeLineItem)
    ''' <summary>
    ''' Public entry for a live trade-line order: the title is built on the calling thread, then the
    ''' row is added on the UI thread. The item is not added to oListOfMsgs, so a later rebuild from
    ''' that list does not include it.
    ''' </summary>
    Public Sub AddTradeLineOrder(ByRef oitem As NewsBarTradeLineItem)
        Try
            InitializeTradeLineOrderTitle(oitem)

            If Me.InvokeRequired Then
                Me.Invoke(New AddTradeLineOrderHandler(AddressOf AddTradeLineOrderProcess), New Object() {oitem})
            Else
                AddTradeLineOrderProcess(oitem)
            End If
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called from bgWorker_DoWork: it parses the reply and, when no row results, adds a single "No
    ''' Information..." row with an empty key. Layout suspensions nest, so the final
    ''' ResumeLayout(True) here performs the layout.
    ''' </summary>
    Public Sub AsignDataToListView(ByVal strTemp As String)

        Try
            ListViewNews.SuspendLayout()
            LoadBrokerMessage(strTemp)
            If ListViewNews.Items.Count = 0 Then
                oListView.ListViewMakeRow(ListViewNews, -1, "", "No Information...")
            End If
            ListViewNews.ResumeLayout(True)
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Holds the server's current date as text. It starts as the time the control is created and is
    ''' replaced in InitialBCS; each date check parses it again with CDate, so it must stay in a
    ''' format CDate accepts.
    ''' </summary>
    Public CurrentDate As String = Now()
    ''' <summary>
    ''' Maps service id to display name and is filled by InitialBCS; it stays Nothing until then, so
    ''' a lookup made earlier throws and is logged.
    ''' </summary>
    Dim ListOfService As Hashtable = Nothing
    ''' <summary>
    ''' Items kept for sorting and full rebuilds: news from the start-up reply, live NH news
    ''' inserted at the front, and batches from InitializeTradeLineOrder.
    ''' </summary>
    Private oListOfMsgs As List(Of NewsBarTradeLineItem) = New List(Of NewsBarTradeLineItem)
    ''' <summary>
    ''' Handles one pushed message; only type NH is used. The headline is decoded, the item is
    ''' inserted at the front of oListOfMsgs, and one row is added, flashing when m_Flash is set.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Dim oMsg As Message = New Message
        Try
            If Text = "" Then Exit Sub
            oMsg.DataInMsg(Text)
            If oMsg.MsgType = "NH" Then
                Dim strTitle As String = ""
                Dim strTimestamp As String = ""
                Dim strSTimestamp As String = ""
                Dim strVerbose As String = ""
                Dim strLang As String = ""
                Dim strHeadLine As String = ""
                Dim strAlert As String = ""

                Dim strService As String = ""

                Dim mystring() As String = Nothing

                Dim imageIndex As Integer = -1
                Dim strId As String = ""

                strTimestamp = oMsg.GetValue(Message.NEWS_NH.news_time)
                strTitle = oMsg.GetValue(Message.NEWS_NH.head_line)
                strTitle = Decode(strTitle)
                strSTimestamp = oMsg.GetValue(Message.NEWS_NH.service_id)
                strId = oMsg.GetValue(Message.NEWS_NH.id)
                strLang = oMsg.GetValue(Message.NEWS_NH.lang)
                strAlert = oMsg.GetValue(Message.NEWS_NH.alert)
                strService = oMsg.GetValue(Message.NEWS_NH.service_symbol)

                ' Characters 3 and 4 of the service id must equal CustomerID or the message is
                ' dropped, so service id 1234 passes only when CustomerID is "34". An id shorter
                ' than four characters throws and is logged.
                If strSTimestamp.Substring(2, 2) <> CustomerID Then Exit Sub


                ' Alert messages get image 9 and raise AlertMessage with the service name, looked
                ' up after semicolons are removed from the symbol.
                If strAlert = "Y" Then
                    imageIndex = 9
                    RaiseEvent AlertMessage(strId, ListOfService(strService.Replace(";", "")), strTitle)
                End If

                If strSTimestamp = "3098" Then
                    strSTimestamp = "0200"
                End If

                '--add NH on listview
                ListViewNews.SuspendLayout()

                Dim oitem As NewsBarTradeLineItem = New NewsBarTradeLineItem()

                Dim t_ServiceId As String = ""
                Dim t_HeadId As String = ""
                Dim t_Lang As String = ""
                Dim t_Title As String = ""
                Dim t_Timestamp As String = ""

                t_ServiceId = strService.Replace(";", "")
                t_HeadId = "B" & strId
                t_Lang = strLang
                t_Title = strTitle
                t_Timestamp = strTimestamp

                ' Normalising the stored timestamp to yyyy-MM-dd HH:mm:ss keeps the sort and the
                ' date checks working on one format; a value that does not parse is stored
                ' unchanged.
                If Not t_Timestamp = "" Then
                    If IsDate(t_Timestamp) Then
                        Dim t_date As Date = CDate(t_Timestamp)
                        t_Timestamp = t_date.ToString("yyyy-MM-dd HH:mm:ss")
                    End If
                End If

                '' Add detail to Trade Line Order Object
                With oitem
                    .id = t_HeadId
                    .title = t_Title
                    .lang = t_Lang
                    .service_id = t_ServiceId
                    .timestamp = t_Timestamp
                    .img_idx = imageIndex
                    .service_name = ListOfService(.service_id)
                End With

                ' Inserting at the front matches the newest-first order of the sorted list without
                ' sorting again.
                oListOfMsgs.Insert(0, oitem)
                Dim oListItem As ListViewItem = Nothing

                If m_Flash = True Then
                    ' The row text is the part of the raw news time after the first space, then
                    ' the bracketed service name and the title. A time with no space throws here,
                    ' after the item was already stored in oListOfMsgs.
                    oListItem = oListView.ListViewDataIn(ListViewNews, imageIndex, "B" & strId & ";" & strTimestamp & ";" & strLang, strTimestamp.Split(" ")(1) & " [ " & ListOfService(strService.Replace(";", "")) & " ]" & " " & strTitle, "B" & strId)
                    oListItem.BackColor = m_BgColor
                    Dim tmr As New System.Timers.Timer
                    ' clsFlashActive receives the row and both colours, and its ActiveFlash runs
                    ' on every Elapsed tick of this timer.
                    Dim clsFlash As New clsFlashActive(oListItem, BgColor, FlashColor)
                    tmr.Enabled = True
                    tmr.Interval = m_FlashInterval
                    AddHandler tmr.Elapsed, AddressOf clsFlash.ActiveFlash
                Else
                    oListItem = oListView.ListViewDataIn(ListViewNews, imageIndex, "B" & strId & ";" & strTimestamp & ";" & strLang, strTimestamp.Split(" ")(1) & " [ " & ListOfService(strService.Replace(";", "")) & " ]" & " " & strTitle, "B" & strId)
                End If

                ListViewNews.ResumeLayout(True)
                ' Raised once for each added NH message, after its row is in place.
                RaiseEvent AlertMinimum()
            End If

        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally

            oMsg = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reverses the escapes used for characters that would clash with the | and ; separators or
    ''' with quoting, so "A&amp;59B&amp;166C" becomes "A;B|C". Each replacement runs once over the
    ''' whole string, in the order shown.
    ''' </summary>
    Private Function Decode(ByVal Value As String) As String
        Dim strData As String = ""

        strData = Replace(Value, "&166", "|")
        strData = Replace(strData, "&59", ";")
        strData = Replace(strData, "&44", ",")
        strData = Replace(strData, "&39", "'")
        strData = Replace(strData, "&34", Chr(34))
        strData = Replace(strData, "&58", ":")
        strData = Replace(strData, "&35", "#")
        strData = Replace(strData, "&nbsp;", " ")

        Return strData
    End Function

    Public Event AlertMessage(ByVal NewID As String, ByVal ServiceSymbol As String, ByVal Title As String)
    Public Event AlertMinimum()

    ''' <summary>
    ''' Keeps the list as wide as the control and the detail column 50 pixels narrower. It does
    ''' nothing before load or at zero size, because the columns are only created during InitialBCS.
    ''' </summary>
    Private Sub ResizeListView()
        Try
            Dim CX As Long = 0
            If Me.Width > 0 And Me.Height > 0 And Loaded = True Then
                ListViewNews.Width = Me.Width
                ListViewNews.Columns.Item(0).Width = 20
                ListViewNews.Columns.Item(1).Width = ListViewNews.Width - 50

            End If
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Folder that holds BCSMsg.xml; it must be set before InitialBCS for the read list to load.
    ''' </summary>
    Public Property XMLPath() As String
        Get
            Return strXMLPath
        End Get
        Set(ByVal value As String)
            strXMLPath = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and read back; nothing else in this control uses it.
    ''' </summary>
    Public Property IsSupportBCS() As Boolean
        Get
            Return bIsSupportBCS
        End Get
        Set(ByVal value As Boolean)
            bIsSupportBCS = value
        End Set
    End Property

    Public Property IsSupportTradeLineOrder() As Boolean
        Get
            Return bIsSupportTradeLineOrder
        End Get
        Set(ByVal value As Boolean)
            bIsSupportTradeLineOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Compared with characters 3 and 4 of each pushed service id in DataIn, and sent as the first
    ''' field of the news request.
    ''' </summary>
    Public Property CustomerID() As String
        Get
            Return m_CustomerID
        End Get
        Set(ByVal value As String)
            m_CustomerID = value
        End Set
    End Property

    ''' <summary>
    ''' Read when rows are added through DataIn and AddTradeLineOrderProcess; changing it does not
    ''' affect rows already shown.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            m_Flash = value
        End Set
    End Property

    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            m_FlashColor = value
        End Set
    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property

    ''' <summary>
    ''' Points both service clients at the same endpoint; the blocking calls in InitialBCS need this
    ''' set first.
    ''' </summary>
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ws.Url = m_URL
            wsGetStatus.Url = m_URL
        End Set
    End Property

    ''' <summary>
    ''' Ids the user has opened, kept in BCSMsg.xml under XMLPath; the open handlers and SaveNewid
    ''' append to it and save the whole list each time.
    ''' </summary>
    Public oListOfReadMsg As clsNewsIDList = Nothing


    ''' <summary>
    ''' An empty path returns early and leaves oListOfReadMsg as Nothing. The read-marking code then
    ''' throws on it and logs the error. Any failure while loading is logged, and an empty read
    ''' list is used.
    ''' </summary>
    Private Sub DeserializeBCSConfig()
        Try
            If strXMLPath = "" Then
                Exit Sub
            End If

            'ตรวจสอบ Path ก่อน ถ้าไม่มี src ให้สร้าง Path ขึ้นมาก่อน
            If Dir(strXMLPath, FileAttribute.Normal) = "" Then
                My.Computer.FileSystem.CreateDirectory(strXMLPath)
            End If

            ' An existing file is deserialized; otherwise a new empty list is created and written
            ' through its Save method, so later start-ups find the file.
            If Dir(strXMLPath + "\" + "BCSMsg.xml", FileAttribute.Normal) <> "" Then

                Dim deserializer As New XmlSerializer(GetType(clsNewsIDList))
                Using reader As New StreamReader(strXMLPath + "\" + "BCSMsg.xml")
                Dim oTmpListOfReadMsg As clsNewsIDList = Nothing
                oTmpListOfReadMsg = CType(deserializer.Deserialize(reader), clsNewsIDList)
                oListOfReadMsg = New clsNewsIDList()
                oListOfReadMsg = oTmpListOfReadMsg
                reader.Close()
                End Using
            Else
                oListOfReadMsg = New clsNewsIDList()

                oListOfReadMsg.Save(strXMLPath)
            End If

        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
            If oListOfReadMsg Is Nothing Then oListOfReadMsg = New clsNewsIDList()
        End Try
    End Sub

    ''' <summary>
    ''' One-time start-up, ignored after the first call. The read list loads first, then CurrentDate
    ''' and the service table come from blocking calls before the asynchronous requests start,
    ''' because reply parsing compares dates against CurrentDate and looks up service names.
    ''' </summary>
    Public Sub InitialBCS()

        Try
            If Loaded = False Then

                Dim CusId As String = ""
                Dim strServices As String = ""
                Dim strTempServices() As String = Nothing

                DeserializeBCSConfig()

                CurrentDate = ws.ReturnValue(m_KeyAuth, "200", "")
                SetBgColor()
                SetFont()

                ListOfService = New Hashtable
                Try
                    ' The service reply has records split by "|", each with the id in field 0 and
                    ' the name in field 2, so "S1;x;News|S2;y;Market" maps S1 to News and S2 to
                    ' Market. Any failure here is swallowed and leaves the table empty or partial.
                    strServices = ws.ReturnValue(m_KeyAuth, "067", "")

                    If strServices <> "" Then
                        strTempServices = strServices.Split(CType("|", Char))

                        For k As Integer = 0 To strTempServices.Length - 1
                            ListOfService(strTempServices(k).Split(CType(";", Char))(0)) = strTempServices(k).Split(CType(";", Char))(2)
                        Next
                    End If
                Catch ex As Exception

                End Try

                GetWebServiceBrokerNews()
                GetWebServiceTradeLineStatus()

                SetFontColor()

                ' Columns are created only here, which is why ResizeListView waits for Loaded.
                SetListViewSizeAndPosition()
                ListViewNews.Focus()
            End If


        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)

        Finally
            ' Set even when start-up failed, so a second call does not retry and the appearance
            ' setters begin applying changes directly.
            Loaded = True
        End Try

    End Sub

    ''' <summary>
    ''' Marks the row whose Tag equals NewID as read by setting its first sub-item tag to 1, which
    ''' the draw handler shows with image 10. The id is then appended and the list saved, whether or
    ''' not a row matched.
    ''' </summary>
    Public Sub SaveNewid(ByVal NewID As String)
        Try
            Dim oNewsID As clsNewsID = New clsNewsID

            oNewsID.NewsID = NewID

            For Each oListViewItem As ListViewItem In ListViewNews.Items
                If oListViewItem.Tag = NewID Then
                    oListViewItem.SubItems(0).Tag = 1
                    Exit For
                End If
            Next

            oListOfReadMsg.ListOfReadMsg.Add(oNewsID)
            oListOfReadMsg.Save(strXMLPath)
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' This receives the data from the webservice.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim strListOfMsg As String = ""
            Try
                ' Reading Result throws when the call failed; the failure is counted and a new
                ' request is made, up to 15 times. After a retry is started, the empty string
                ' still goes to bgWorker, so the list shows the "No Information..." row until the
                ' retried reply arrives.
                strListOfMsg = e.Result
            Catch ex As Exception
                intGetWebServiceBrokerNewsNumber = intGetWebServiceBrokerNewsNumber + 1
                If intGetWebServiceBrokerNewsNumber <= 15 Then
                    FlagGetWS = True
                    GetWebService()
                Else
                    Exit Sub
                End If
            End Try

            bgWorker.RunWorkerAsync(strListOfMsg)
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            ' Runs on every path, including the exit at the retry limit, so LoadComplete is raised
            ' and the next GetWebService call is allowed.
            FlagGetWS = True
            RaiseEvent LoadComplete("", "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread and at once invokes AsignDataToListView on the UI thread with
    ''' the reply text, so the parsing happens on the UI thread while the worker waits.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork
        Try

            If Me.InvokeRequired Then
                Me.Invoke(New SetListViewhandler(AddressOf Me.AsignDataToListView), New Object() {e.Argument})
            Else
                Me.AsignDataToListView(e.Argument)
            End If
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Registers this instance in mdlMain.frmMainApp, a module-level field, so with several
    ''' controls it refers to the last one built; oListView needs this instance for all row work.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Try
            mdlMain.frmMainApp = Me
            Me.oListView = New clsListView(Me)
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opening a row records the text before its first semicolon as read and saves the list, sets
    ''' the first sub-item tag to 1 and redraws it, then raises ItemDoubleClick with the full text
    ''' and Tag. With nothing selected, SelectedItems(0) throws and the error is logged; an id
    ''' already read is appended again.
    ''' </summary>
    Private Sub ListViewNews_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewNews.DoubleClick
        Dim oNewsID As clsNewsID
        Dim strID As String
        Try
            If ListViewNews.SelectedItems(0).Text <> "" Then
                strID = ListViewNews.SelectedItems(0).Text.Split(CType(";", Char))(0)

                If strID <> "" Then
                    oNewsID = New clsNewsID
                    oNewsID.NewsID = strID

                    oListOfReadMsg.ListOfReadMsg.Add(oNewsID)
                    oListOfReadMsg.Save(strXMLPath)
                End If

                ListViewNews.SelectedItems(0).SubItems(0).Tag = 1
                ListViewNews.Invalidate(ListViewNews.SelectedItems(0).SubItems(0).Bounds)

                RaiseEvent ItemDoubleClick(ListViewNews.SelectedItems(0).Text, ListViewNews.SelectedItems(0).Tag)
            End If
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Headers keep default drawing, while sub-items are drawn in ListViewNews_DrawSubItem.
    ''' </summary>
    Private Sub ListViewNews_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles ListViewNews.DrawColumnHeader
        e.DrawDefault = True
    End Sub

    ''' <summary>
    ''' Fill colour for the selected row while the list has focus.
    ''' </summary>
    Private _HighLightColor As Color = Drawing.Color.Blue
    Property HighLightColor() As Color
        Get
            Return _HighLightColor
        End Get
        Set(ByVal value As Color)
            _HighLightColor = value
        End Set
    End Property

    Private Dictionary_Placeholder As Boolean
    ''' <summary>
    ''' Maps each status code to its template and is filled from the status reply; the first entry
    ''' for a code wins, and nothing here removes entries.
    ''' </summary>
    Private dictTradeLineStatus As New Dictionary(Of String, GetTradeLineStatusItem)

    ''' <summary>
    ''' Draws every sub-item except the first by hand: background, highlight, a read-state icon,
    ''' then the text shifted right by the icon width. A first sub-item tag of Nothing or the string
    ''' "0" draws image 11; any other tag, such as the integer 1 set when a row is opened, draws
    ''' image 10.
    ''' </summary>
    Private Sub ListViewNews_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles ListViewNews.DrawSubItem
        If Not e.Item.SubItems(0) Is e.SubItem Then
            e.DrawDefault = False
            e.DrawBackground()
            If (ListViewNews.Focused AndAlso e.Item.Selected) Then
                Using oHighLightBrush As New SolidBrush(HighLightColor)
                    e.Graphics.FillRectangle(oHighLightBrush, e.SubItem.Bounds)
                End Using
            End If
            If e.Item.SubItems(0).Tag Is Nothing OrElse (TypeOf e.Item.SubItems(0).Tag Is String AndAlso e.Item.SubItems(0).Tag.ToString() = "0") Then
                e.Graphics.DrawImage(ImageList1.Images(11), e.SubItem.Bounds.Location)
            Else
                e.Graphics.DrawImage(ImageList1.Images(10), e.SubItem.Bounds.Location)
            End If

            Using oTextBrush As New SolidBrush(e.SubItem.ForeColor)
                e.Graphics.DrawString(e.SubItem.Text, e.SubItem.Font, oTextBrush, CSng(e.SubItem.Bounds.Location.X + ImageList1.Images(10).Width), e.SubItem.Bounds.Location.Y)
            End Using
        Else
            e.DrawDefault = True
        End If
    End Sub

    ''' <summary>
    ''' Enter (character 13) does the same as a double-click: it marks the row read, saves the read
    ''' list and raises ItemDoubleClick.
    ''' </summary>
    Private Sub ListViewNews_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListViewNews.KeyPress

        Dim oNewsID As clsNewsID
        Dim strID As String = ""
        Try
            oNewsID = Nothing
            If Asc(e.KeyChar) = 13 Then 'Enter
                If ListViewNews.SelectedItems(0).Text <> "" Then
                    strID = ListViewNews.SelectedItems(0).Text.Split(CType(";", Char))(0)

                    If strID <> "" Then
                        oNewsID = New clsNewsID
                        oNewsID.NewsID = strID

                        oListOfReadMsg.ListOfReadMsg.Add(oNewsID)
                        oListOfReadMsg.Save(strXMLPath)
                    End If

                    ListViewNews.SelectedItems(0).SubItems(0).Tag = 1
                    ListViewNews.Invalidate(ListViewNews.SelectedItems(0).SubItems(0).Bounds)

                    RaiseEvent ItemDoubleClick(ListViewNews.SelectedItems(0).Text, ListViewNews.SelectedItems(0).Tag)
                End If
            End If
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the list and its columns in step with the control's size.
    ''' </summary>
    Private Sub wcNewsBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ResizeListView()
        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills dictTradeLineStatus from the JSON status reply. A failed call leaves the text empty
    ''' and ends without a retry; only a reply that cannot be deserialized, or that deserializes to
    ''' Nothing, is retried, up to 15 times.
    ''' </summary>
    Private Sub wsGetStatus_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles wsGetStatus.ReturnValueCompleted
        Dim strJSon As String = ""
        Dim oGetTradeLineStatusResult As GetTradeLineStatusResult = Nothing

        Try


            Try
                strJSon = e.Result
            Catch ex As Exception

            End Try

            If strJSon Is Nothing Then strJSon = ""
            strJSon = strJSon.Trim()


            If strJSon <> "" Then

                Try
                    oGetTradeLineStatusResult = JsonConvert.DeserializeObject(Of GetTradeLineStatusResult)(strJSon)

                    ' A reply whose data is Nothing adds nothing and is not retried.
                    If Not oGetTradeLineStatusResult.data Is Nothing Then
                        For Each oGetTradeLineStatusItem As GetTradeLineStatusItem In oGetTradeLineStatusResult.data
                            If Not dictTradeLineStatus.ContainsKey(oGetTradeLineStatusItem.status_code) Then
                                dictTradeLineStatus.Add(oGetTradeLineStatusItem.status_code, oGetTradeLineStatusItem)
                            End If
                        Next
                    End If

                Catch ex As Exception

                    intGetTradeLineStatusNumber = intGetTradeLineStatusNumber + 1

                    If intGetTradeLineStatusNumber <= 15 Then
                        GetWebServiceTradeLineStatus()
                    Else
                        Exit Sub
                    End If

                End Try
            End If

        Catch ex As Exception
            Call mdlMain.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Feeds one fixed NH-formatted message into DataIn, the same path a pushed message takes.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DataIn("NH,#ท่านผู้มีอุปการะคุณทุกท่านครับต่อไปนี้จะเป็นการ Add message ทดสอบนะครับ#2023-03-27 16:56:00#34#3098#;;;;##T##7###12#Y#3;;")
    End Sub

    ''' <summary>
    ''' Signature used to invoke AsignDataToListView on the UI thread from bgWorker_DoWork.
    ''' </summary>
    Public Delegate Sub SetListViewhandler(ByVal Text As String)
End Class
