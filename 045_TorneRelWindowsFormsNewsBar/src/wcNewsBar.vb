' A Windows Forms user control that shows news headlines as rows in ListViewNews and fills them in
' two ways. At load, SetValueStrTemp copies the filter properties into oNews, GetNewsSource joins
' them into a pipe-separated request, and ws.ReturnValueAsync sends it. The reply arrives in
' ws_ReturnValueCompleted, is decompressed with KeyAuth as the passphrase, and is passed through
' bgWorker back to the UI thread, where LoadNewsEfinanceThai rebuilds every row. Messages pushed
' into DataIn are checked against the same Source, Sector, Category and excluded-category settings
' and added one at a time, with optional flashing. The Loaded flag decides whether style setters
' repaint at once, FlagGetWS keeps a second request from starting while one is pending, and clicks
' and keys are reported to the host through events.
Imports System.ComponentModel
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.Compression


Public Class wcNewsBar
    Dim ListOfService As Hashtable
    ''' <summary>
    ''' Set True in the Finally of Load, even when a load step fails. Until then the style setters
    ''' only store their value, and Load applies the stored values once.
    ''' </summary>
    Dim Loaded As Boolean = False
    ''' <summary>
    ''' True while no request is pending. GetWebServiceeFinNews clears it and
    ''' ws_ReturnValueCompleted sets it again, so a NewsNumber change made while a reply is
    ''' outstanding sends nothing.
    ''' </summary>
    Dim FlagGetWS As Boolean = True
    Private WithEvents ws As New wsRef.Service
    ''' <summary>
    ''' Snapshot of the request fields. SetValueStrTemp fills it and GetNewsSource reads it, so a
    ''' property changed later reaches a request only after SetValueStrTemp runs again.
    ''' </summary>
    Dim oNews As strNews = Nothing

    ''' <summary>
    ''' Carries each decompressed reply to the UI thread. RunWorkerAsync throws if the worker is
    ''' still busy with an earlier reply.
    ''' </summary>
    Private WithEvents bgWorker As New BackgroundWorker()
    Dim oAddNewsOptions As clsAddNewsOptions = Nothing
    Dim oListView As clsListView
    ''' <summary>
    ''' Turns the source code of a record or pushed message into the source text shown in its row.
    ''' Both the bulk load and DataIn use it.
    ''' </summary>
    Public oSource As clsNode
    ''' <summary>
    ''' Reference day for row times. Records dated before this day show their date as well as their
    ''' time. The value must parse with CDate, otherwise only the time is shown.
    ''' </summary>
    Private m_CurrentDate As String = ""
    Private m_NewsNumber As Integer = 0
    ''' <summary>
    ''' Filled from the category groups of NewsOptions. Each key and its value are the same quoted
    ''' code, such as 'A'. The dictionary stays Nothing until a category group has been parsed.
    ''' </summary>
    Public dictAllNewsCategory As Dictionary(Of String, String)
    ''' <summary>
    ''' When True and Category is empty, InitialNewsCategory sends every parsed category code
    ''' instead of an empty category field.
    ''' </summary>
    Public SupportTfexOnly As Boolean

#Region "Properties"
#Region "Style Properties"
    Private m_BgColor As System.Drawing.Color = Drawing.Color.Black
    Private m_StartDate As String
    Private m_EndDate As String
    ''' <summary>
    ''' A quoted, comma-separated code list, sent unchanged as the seventh request field. The single
    ''' quotes are part of the value sent.
    ''' </summary>
    Private m_NewsSource As String = "'1700','0100','0200','0400','0500','0600','0700','0800','0900','1000','1100','1200','1300','1400','1500','2000'"
    Private m_FontName As String = "TAHOMA"
    Private m_FontSize As Integer = 13
    Private m_URL As String = ""
    Private m_KeyAuth As String = "YOUR_AUTH_KEY"
    Private m_Category As String = ""
    Private m_Topic As String = ""
    ''' <summary>
    ''' Sent as the second request field. DataIn also uses it as a filter: a pushed message passes
    ''' only if its editor code occurs inside this text.
    ''' </summary>
    Private m_Source As String = "0200"
    Private m_Sector As String = ""
    Private m_WhereDate As enumYesNo = enumYesNo.No
    ''' <summary>
    ''' Sent unchanged in the request. Together with m_PrevNum it forms the ninth and tenth fields.
    ''' </summary>
    Private m_PrevTypeDate As String = "D"
    Private m_PrevNum As Integer = 1
    Private m_Language As enumLanguage = enumLanguage.ThaiEng
    Private m_MultimediaType As enumMultimedia = enumMultimedia.With_Multimedia
    ''' <summary>
    ''' Sent as the thirteenth request field.
    ''' </summary>
    Private m_CurrentPage As Integer = 1
    Private m_FilterSymbol As String = ""
    Private m_HotNewsColor As Drawing.Color = Drawing.Color.Red
    Private m_FontColor As Drawing.Color = Drawing.Color.Lime
    ''' <summary>
    ''' When True, each row added by DataIn gets its own one-second timer that drives
    ''' clsFlashActive.
    ''' </summary>
    Private m_Flash As Boolean = True
    Private m_FlashColor As Drawing.Color = Drawing.Color.Coral
    Private m_NewsOptions As String = ""
    Private m_CustomerID As String = ""
    Public Event OpenWith(ByVal Symbol As String)
    ''' <summary>
    ''' StartGetWs is raised after a request is attempted and LoadComplete after its reply is
    ''' handled, both with empty arguments. LoadComplete can fire before the rows are built, because
    ''' the rows are built through bgWorker.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Raised by a double-click or by the Enter key on a row. It carries the row text, whether its
    ''' category allows reading, and the parts split from the row's Tag.
    ''' </summary>
    Public Event ItemDoubleClick(ByVal strNewsID As String, ByVal bCanReadNews As Boolean, ByVal strTempSymbol As String, ByVal strNewsefinColumnId As String, ByVal strNewsefinColumnTypeId As String, ByVal strNewsefinColumnFile As String)
    ''' <summary>
    ''' Most methods catch their own exceptions and report them here with the method name instead of
    ''' rethrowing, so failures show up only through this event.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event Drag(ByVal Symbol As String, ByVal FontColor As System.Drawing.Color)
    Public Event MouseUpOnListView()

#Region "Newsbar2 Properties"
    '#Newsbar1#18200|0200|#OOSN--1|#20100302|20100302|0200|#1800|#D|#L|1|#false||#||#3|#T|#1000#1700
    Private _ExceptCatgory As New List(Of String)
    Private _CanNotReadCategoryNews As New List(Of String)
    ''' <summary>
    ''' Maps a code fragment to a color string that ColorTranslator.FromHtml reads, such as a
    ''' #RRGGBB value or a color name. The first key found inside a row's category colors that row,
    ''' unless the row already has the hot news color.
    ''' </summary>
    Public dictNewsTypeColor As New Dictionary(Of String, String)
#End Region

#End Region
#End Region

    Public Property CurrentDate() As String
        Get
            Return m_CurrentDate
        End Get
        Set(ByVal value As String)
            m_CurrentDate = value
        End Set
    End Property

    Public Property ExceptCatgory() As List(Of String)
        Get
            Return _ExceptCatgory
        End Get
        Set(ByVal value As List(Of String))
            _ExceptCatgory = value
        End Set
    End Property

    Public Property CanNotReadCategoryNews() As List(Of String)
        Get
            Return _CanNotReadCategoryNews
        End Get
        Set(ByVal value As List(Of String))
            _CanNotReadCategoryNews = value
        End Set
    End Property

    Public Property CustomerID() As String
        Get
            Return m_CustomerID
        End Get
        Set(ByVal value As String)
            m_CustomerID = value
        End Set
    End Property


#Region "Style Properties Procedure"
    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal Value As Boolean)
            m_Flash = Value
        End Set
    End Property

    Public Property FlashColor() As Drawing.Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal Value As Drawing.Color)
            m_FlashColor = Value
        End Set
    End Property


    Public Property HotNewsColor() As Drawing.Color
        Get
            Return m_HotNewsColor
        End Get
        Set(ByVal Value As Drawing.Color)
            ' Repaints only on a real change and only after Load. Before Load, rows built later
            ' read m_HotNewsColor directly, so they still pick up the stored color.
            If m_HotNewsColor <> Value Then
                m_HotNewsColor = Value
                'Procedure
                If Loaded = True Then
                    SetHotNewsColor()
                End If
            End If
        End Set
    End Property

    Public Property CurrentPage() As Integer
        Get
            Return m_CurrentPage
        End Get
        Set(ByVal Value As Integer)
            m_CurrentPage = Value
        End Set
    End Property

    Public Property Sector() As String
        Get
            Return m_Sector
        End Get
        Set(ByVal value As String)
            m_Sector = value
        End Set
    End Property

    Public Property Source() As String
        Get
            Return m_Source
        End Get
        Set(ByVal value As String)
            m_Source = value
        End Set
    End Property

    Public Property StartDate() As String
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As String)
            m_StartDate = value
        End Set
    End Property

    Public Property EndDate() As String
        Get
            Return m_EndDate
        End Get
        Set(ByVal value As String)
            m_EndDate = value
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

    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ' Points ws at the new address straight away, so the next request goes there without
            ' reloading the control.
            ws.Url = m_URL
        End Set
    End Property

    'set Proxy to use web Service
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ' These write-only setters pass transport settings straight to ws and keep no copy on
            ' the control.
            ws.Proxy = value
        End Set
    End Property

    'set TimeOut to use web Service
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If ws IsNot Nothing Then
                ws.Timeout = value
            End If
        End Set
    End Property

    'set MyKeepAlive to use web Service
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If ws IsNot Nothing Then
                ws.MyKeepAlive = value
            End If
        End Set
    End Property

    'set MySoapVersion to use web Service
    Public WriteOnly Property SetMySoapVersion() As Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If ws IsNot Nothing Then
                ws.SoapVersion = value
            End If
        End Set
    End Property

    'set MyHttpVersion to use web Service
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As System.Version)
            If ws IsNot Nothing Then
                ws.MyHttpVersion = value
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal Value As String)
            ' Only a real change rebuilds the font. After Load the column widths are recalculated
            ' as well.
            If m_FontName <> Value Then
                m_FontName = Value
                'Procedure
                If Loaded = True Then
                    SetFont()
                    ResizeListView()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal Value As Integer)
            If m_FontSize <> Value Then
                m_FontSize = Value
                If Loaded = True Then
                    SetFont()
                    ResizeListView()
                End If
            End If
        End Set
    End Property

    Public Property NewsSource() As String
        Get
            Return m_NewsSource
        End Get
        Set(ByVal Value As String)
            If m_NewsSource <> Value Then
                m_NewsSource = Value
            End If
        End Set
    End Property

    Public Property NewsOptions() As String
        Get
            Return m_NewsOptions
        End Get
        Set(ByVal Value As String)
            ' Every set reparses the category groups. Codes are only ever added, so codes from an
            ' earlier value stay in dictAllNewsCategory.
            m_NewsOptions = Value
            Call InitialDictAllCategoty()
        End Set
    End Property

    ''' <summary>
    ''' Parses groups separated by |, each headed by the text before its first #. Only groups headed
    ''' category are read. Each later #-part adds the text before its first ; as a quoted key.
    ''' Example: category#A;x#B|other#C adds 'A' and 'B' and ignores the other group. Empty parts
    ''' are skipped, a repeated code is added once, and any error is swallowed, leaving the codes
    ''' added so far.
    ''' </summary>
    Private Sub InitialDictAllCategoty()
        Try
            If Trim(m_NewsOptions) <> "" Then
                Dim oSplitOptionGroup() As String = Split(Trim(m_NewsOptions), "|")
                Dim X, Y As Integer
                For X = 0 To UBound(oSplitOptionGroup)
                    If Trim(oSplitOptionGroup(X)) <> "" Then
                        Select Case oSplitOptionGroup(X).Split("#")(0) 'head of category
                            Case "category"
                                For Y = 1 To oSplitOptionGroup(X).Split("#").GetLength(0) - 1 'Category sub 
                                    If oSplitOptionGroup(X).Split("#")(Y) <> "" Then
                                        Dim temp() As String = oSplitOptionGroup(X).Split("#")(Y).Split(";")
                                        If dictAllNewsCategory Is Nothing Then
                                            dictAllNewsCategory = New Dictionary(Of String, String)
                                        End If
                                        If dictAllNewsCategory.ContainsKey("'" & temp(0).Trim & "'") = False Then
                                            dictAllNewsCategory.Add("'" & temp(0).Trim & "'", "'" & temp(0).Trim & "'")
                                        End If
                                    End If
                                Next
                        End Select
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Property Topic() As String
        Get
            Return m_Topic
        End Get
        Set(ByVal Value As String)
            m_Topic = Value
        End Set
    End Property

    Public Property BgColor() As Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Value As Drawing.Color)
            ' Same rule as the other style setters: repaint only on a real change after Load.
            If m_BgColor <> Value Then
                m_BgColor = Value
                'Procedure
                If Loaded = True Then
                    SetBgColor()
                End If
            End If
        End Set
    End Property

    Public Property NewsNumber() As Integer
        Get
            Return m_NewsNumber
        End Get
        Set(ByVal Value As Integer)
            ' After Load, a changed value sends a new request at once, built from the oNews
            ' snapshot plus the new number. Before Load the value is only stored for the first
            ' request.
            If m_NewsNumber <> Value Then
                m_NewsNumber = Value
                If Loaded = True Then
                    Dim strTempRetry As String = ""
                    strTempRetry = GetNewsSource()
                    GetWebServiceeFinNews(strTempRetry)
                End If
            End If
        End Set
    End Property

    Public Property Category() As String
        Get
            Return m_Category
        End Get
        Set(ByVal Value As String)
            m_Category = Value
        End Set
    End Property


    Public Property WhereDate() As enumYesNo
        Get
            Return m_WhereDate
        End Get
        Set(ByVal Value As enumYesNo)
            m_WhereDate = Value
        End Set
    End Property

    Public Property PrevTypeDate() As String
        Get
            Return m_PrevTypeDate
        End Get
        Set(ByVal Value As String)
            m_PrevTypeDate = Value
        End Set
    End Property

    Public Property FontColor() As Drawing.Color
        Get
            Return m_FontColor
        End Get
        Set(ByVal Value As Drawing.Color)
            ' Unlike the other style setters, this one repaints even when the value has not
            ' changed.
            m_FontColor = Value
            If Loaded = True Then
                SetFontColor()
            End If
        End Set
    End Property

    Public Property PrevNum() As Integer
        Get
            Return m_PrevNum
        End Get
        Set(ByVal Value As Integer)
            m_PrevNum = Value
        End Set
    End Property

#Region "Newsbar2 Properties"
    Public Property Language() As enumLanguage
        Get
            Return m_Language
        End Get
        Set(ByVal Value As enumLanguage)
            m_Language = Value
        End Set
    End Property

    Public Property MultimediaType() As enumMultimedia
        Get
            Return m_MultimediaType
        End Get
        Set(ByVal Value As enumMultimedia)
            m_MultimediaType = Value
        End Set
    End Property

    Public Property FilterSymbol() As String
        Get
            Return m_FilterSymbol
        End Get
        Set(ByVal Value As String)
            m_FilterSymbol = Value
        End Set
    End Property
#End Region
#End Region

#Region "Style Private Procedure"
    Private Sub SetFontColor()
        Try
            ListViewNews.ForeColor = m_FontColor
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", objExcept.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each existing row carries its own BackColor, so every item is repainted, not just the
    ''' control and the list.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            Dim subNew As ListViewItem

            Me.BackColor = m_BgColor
            ListViewNews.BackColor = m_BgColor

            For Each subNew In ListViewNews.Items
                subNew.BackColor = m_BgColor
            Next
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor ", objExcept.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends two fields to the request and starts the asynchronous call. Its reply is handled in
    ''' ws_ReturnValueCompleted.
    ''' </summary>
    Private Sub GetWebServiceeFinNews(ByVal strTemp As String)
        Try
            ' Exit Sub still runs the Finally block, so a skipped call also clears the list,
            ' leaves FlagGetWS False and raises StartGetWs.
            If FlagGetWS = False Then
                Exit Sub
            End If
            'Procedure
            Dim flagCompress As String = "TRUE"
            ' Example: a request ending in |0|'PCH' is sent as ...|0|'PCH'|1|TRUE.
            strTemp = strTemp & "|1" & "|" & flagCompress
            ws.ReturnValueAsync(m_KeyAuth, "#003COMMA", strTemp)
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService ", objExcept.Message)
        Finally
            ' The list is emptied as soon as the request is attempted, so it stays empty until the
            ' reply has been parsed.
            Me.ListViewNews.Items.Clear()
            FlagGetWS = False
            RaiseEvent StartGetWs("", "")
        End Try
    End Sub

    ''' <summary>
    ''' Maps the numeric language setting to the letter sent as the eleventh field: 0 gives L, 1
    ''' gives E and 2 gives T. Any other value falls back to the starting value T.
    ''' </summary>
    Private Function GetLang(ByVal lang As Integer) As String
        Dim TempLang As String = "T"
        Try
            Select Case lang
                Case 0
                    TempLang = "L"
                Case 1
                    TempLang = "E"
                Case 2
                    TempLang = "T"
            End Select
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Function GetLang ", objExcept.Message)
        End Try
        Return TempLang
    End Function

    ''' <summary>
    ''' Recolors only rows whose ImageIndex is 3. Other rows keep their current color.
    ''' </summary>
    Private Sub SetHotNewsColor()
        Try
            Dim objItem As System.Windows.Forms.ListViewItem
            For Each objItem In ListViewNews.Items
                If objItem.ImageIndex = 3 Then
                    objItem.ForeColor = m_HotNewsColor
                End If
            Next
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub SetHotNewsColor ", objExcept.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the font from FontName and FontSize. A size the Font constructor rejects, such as
    ''' zero, is reported through SendErrorMsg and leaves the old font in place.
    ''' </summary>
    Private Sub SetFont()
        Try
            Dim rFontDefault As System.Drawing.Font = Nothing
            rFontDefault = New System.Drawing.Font(m_FontName, m_FontSize)

            ListViewNews.Font = rFontDefault
            rFontDefault = Nothing
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub SetFont ", objExcept.Message)
        End Try
    End Sub

    Public Sub SetIndexZone()
        Try
            If Category <> "" Then
                Exit Sub
            End If
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub SetIndexZone ", objExcept.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the category field of the request. With SupportTfexOnly set, an empty Category and
    ''' parsed codes 'A' and 'B', it returns 'A','B'. In every other case it returns Category
    ''' unchanged.
    ''' </summary>
    Public Function InitialNewsCategory() As String
        Dim Rtn As String = ""
        Try
            ' AndAlso reads Count only when the first two tests pass. If no category group was
            ' ever parsed, the dictionary is Nothing, the exception is swallowed and an empty
            ' string is returned.
            If SupportTfexOnly AndAlso Category = "" AndAlso dictAllNewsCategory.Count > 0 Then
                For Each index As String In dictAllNewsCategory.Keys
                    Rtn &= index & ","
                Next
                If Rtn = "" Then
                    Return Rtn
                Else
                    ' Drops the trailing comma, so 'A','B', becomes 'A','B'.
                    Rtn = Rtn.Substring(0, Rtn.Length - 1)
                    Return Rtn
                End If
            Else
                Return Category
            End If
        Catch ex As Exception
        End Try
        Return Rtn
    End Function

    ''' <summary>
    ''' Copies the current properties into oNews so that GetNewsSource can join them. It must run
    ''' before any GetNewsSource call that should see new settings.
    ''' </summary>
    Public Sub SetValueStrTemp()
        Dim strTemp As String
        Dim arr As String()
        Dim i As Integer
        Try
            SetIndexZone()

            oNews.strTmp = "" 'Refresh
            oNews.strTopic = m_Topic
            oNews.strSource = m_Source
            oNews.strSector = m_Sector
            oNews.strCategory = InitialNewsCategory()
            oNews.strStartdate = m_StartDate
            oNews.strEnddate = m_EndDate
            oNews.strNewssource = m_NewsSource
            oNews.intWheredate = m_WhereDate
            oNews.strPrevtype = m_PrevTypeDate
            oNews.strPrevnum = m_PrevNum
            oNews.strLanguage = GetLang(m_Language)
            oNews.intMultimedia = m_MultimediaType
            oNews.intGdirect = m_CurrentPage
            oNews.strFiltersymbol = m_FilterSymbol

            '' filter category Ex. Dict = PCH;ESN 
            If ExceptCatgory.ToArray.Length > 0 Then
                arr = ExceptCatgory.ToArray
                strTemp = ""
                For i = 0 To arr.Length - 1
                    strTemp = strTemp & "'" & arr(i) & "',"
                Next
                If strTemp <> "" Then
                    strTemp = strTemp.Substring(0, strTemp.Length - 1)
                End If
                oNews.strExceptCatgory = strTemp
            End If

        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub SetValueStrTemp ", objExcept.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Joins 16 pipe-separated fields in this order: topic, source, category, sector, start date,
    ''' end date, news source, where-date flag, previous type, previous number, language,
    ''' multimedia, page, filter symbol, NewsNumber and excluded categories. NewsNumber comes from
    ''' the live field; all the others come from the oNews snapshot. No return type is declared, so
    ''' the result is an Object that callers assign to String.
    ''' </summary>
    Public Function GetNewsSource()
        Try
            oNews.strTmp = "" 'Refresh
            oNews.strTmp = oNews.strTmp & oNews.strTopic & "|" & oNews.strSource & "|" & oNews.strCategory
            oNews.strTmp = oNews.strTmp & "|" & oNews.strSector & "|" & oNews.strStartdate & "|" & oNews.strEnddate
            oNews.strTmp = oNews.strTmp & "|" & oNews.strNewssource & "|" & oNews.intWheredate & "|" & oNews.strPrevtype
            oNews.strTmp = oNews.strTmp & "|" & oNews.strPrevnum & "|" & oNews.strLanguage & "|" & oNews.intMultimedia
            oNews.strTmp = oNews.strTmp & "|" & oNews.intGdirect & "|" & oNews.strFiltersymbol & "|" & m_NewsNumber & "|" & oNews.strExceptCatgory
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Function GetNewsSource ", objExcept.Message)
        End Try

        Return oNews.strTmp
    End Function

    ''' <summary>
    ''' Makes the list fill the control and creates its two columns. With a width of 400, the detail
    ''' column is 350 wide. ResizeListView later relies on these two columns existing.
    ''' </summary>
    Private Sub SetListViewSizeAndPosition()
        Try
            ListViewNews.Left = 0
            ListViewNews.Top = 0
            ListViewNews.Width = Me.Width
            ListViewNews.Height = Me.Height

            oListView.ListViewMakeColumnHeaders(ListViewNews, _
                                                "Image", HorizontalAlignment.Left, 20, _
                                                "Detail", HorizontalAlignment.Left, ListViewNews.Width - 50)
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub SetListViewSizeAndPosition ", objExcept.Message)
        End Try
    End Sub

    'Load News efin + Thai Vers. 4006 FONT
    ' strTemp as string (in response value from wsRef.ReturnValue)
    Private Sub LoadNewsEfinanceThai(ByVal strTemp As String)
        ' Rebuilds every row from one reply and shows a single Not Found... row when nothing is
        ' usable.
        Dim bHotNewsColored As Boolean
        Try
            Me.ListViewNews.SuspendLayout()

            Dim strReplace() As String = Nothing
            Dim strItemPrev As String = Nothing
            Dim strDotDotDot() As String = Nothing
            Dim RtnDateTime As String = ""
            Dim strSymbol As String = ""
            Dim NewsCode(0 To 3) As String
            NewsCode(0) = "6700" 'CODENEWSCODE
            NewsCode(1) = "6800"
            NewsCode(2) = "6900"
            NewsCode(3) = "7300"
            Dim intSubType As Integer = -1
            ' clear current (display) item
            Me.ListViewNews.Items.Clear()

            ' --------------------------------------------------
            Dim strEFTime As String = ""
            Dim strSource As String = ""
            Dim strNewsidVer As String = ""
            Dim strSector As String = ""
            Dim strCategory As String = ""
            Dim strHeadline As String = ""

            If Trim(strTemp) <> "" Then
                ' Only the text before the first | is read. Records inside it are separated by ,,
                ' and fields by #.
                Dim arryText() As String = Split(strTemp, "|", -1, CompareMethod.Text)
                If Trim(arryText(0)) <> "" Then
                    Dim arry() As String = Split(arryText(0), ",,", -1, CompareMethod.Text)
                    Dim i As Integer
                    For i = 0 To UBound(arry)
                        If Trim(arry(i)) <> "" Then
                            Dim arrySubText() As String = Split(arry(i), "#", -1, CompareMethod.Text)
                            ' Any error in one record, such as too few fields, is swallowed and
                            ' the loop moves on. A row already added for that record stays.
                            Try
                                ' Field 2 holds the date and time separated by a space. A record
                                ' whose field 2 is blank is skipped.
                                If Trim(arrySubText(2)) <> "" Then
                                    Dim arryTimeStr() As String = Split(arrySubText(2), " ")
                                    Try
                                        Dim tmpdate As Date
                                        tmpdate = arryTimeStr(0)
                                        ' Example: a record dated 2010-03-01 10:15 with
                                        ' CurrentDate 2010-03-02 gives a difference of 1 day, so
                                        ' 01/03/10 10:15 is shown. A record from the same day
                                        ' shows only 10:15.
                                        If DateDiff(DateInterval.Day, CDate(tmpdate.ToString("yyyy-MM-dd")), _
                                                    CDate(CDate(Me.m_CurrentDate).ToString("yyyy-MM-dd"))) > 0 Then
                                            tmpdate = arryTimeStr(0)
                                            strEFTime = tmpdate.ToString("dd/MM/yy") & " " & arryTimeStr(1)
                                        Else
                                            strEFTime = arryTimeStr(1)
                                        End If
                                    Catch ex As Exception
                                        ' If either date fails to parse, for example when
                                        ' CurrentDate is empty, only the time is shown.
                                        strEFTime = arryTimeStr(1)
                                    End Try
                                    intSubType = -1
                                    ' Field 10, when present, sets the icon subtype: 1, 2 and 3
                                    ' map to 0, 1 and 2. Value 4 maps to 7, unless multimedia is
                                    ' excluded, in which case the record is dropped.
                                    If UBound(arrySubText) > 9 Then
                                        Select Case Val(arrySubText(10))
                                            Case "1"
                                                intSubType = 0
                                            Case "2"
                                                intSubType = 1
                                            Case "3"
                                                intSubType = 2
                                            Case "4"
                                                Select Case Me.m_MultimediaType
                                                    Case enumMultimedia.Without_Multimedia  'Filter out (TV news)
                                                        Continue For
                                                    Case Else
                                                        intSubType = 7
                                                End Select
                                        End Select
                                    End If

                                    ' A code found in field 5 overrides the subtype taken from
                                    ' field 10. The checks run in order, so the first code present
                                    ' wins. Example: field 5 containing 6800 gives subtype 4.
                                    If InStr(arrySubText(5), NewsCode(0), CompareMethod.Text) > 0 Then
                                        intSubType = 3
                                    ElseIf InStr(arrySubText(5), NewsCode(1), CompareMethod.Text) > 0 Then
                                        intSubType = 4
                                    ElseIf InStr(arrySubText(5), NewsCode(2), CompareMethod.Text) > 0 Then
                                        intSubType = 6
                                    ElseIf InStr(arrySubText(5), NewsCode(3), CompareMethod.Text) > 0 Then
                                        intSubType = 8
                                    End If
                                    If arrySubText(4) <> "" Then
                                        strSource = oSource.CheckSource(arrySubText(4))
                                    End If
                                    ' A non-empty field 0 is shown in brackets and also kept as
                                    ' the sector. Otherwise [ - ] is shown.
                                    If arrySubText(0) <> "" Then
                                        strSector = arrySubText(0)
                                        strCategory = "[ " & arrySubText(0) & " ]"
                                    Else
                                        strCategory = "[ - ]"
                                    End If

                                    strDotDotDot = Nothing
                                    strItemPrev = Nothing

                                    Dim tmpstrPatchnoEng As String = ""
                                    Dim tmpstrMultiMedia As String = ""
                                    strNewsidVer = ""
                                    ' The optional trailing fields 12 to 14 are read only when the
                                    ' record is long enough to hold them.
                                    If arrySubText.Length >= 13 Then
                                        strNewsidVer = arrySubText(12).Trim
                                    End If
                                    If arrySubText.Length >= 14 Then
                                        tmpstrPatchnoEng = arrySubText(13).Trim
                                    End If
                                    If arrySubText.Length >= 15 Then
                                        tmpstrMultiMedia = arrySubText(14).Trim
                                    End If
                                    ' Example row text: 10:15, the source text, [ ABC ] and the
                                    ' headline from field 1, with two spaces between the parts.
                                    strItemPrev = strEFTime & "  " & strSource & "  " & strCategory & "  " & arrySubText(1)

                                    ' Passes field 5 as the row key and the subtype as the icon.
                                    ' It also passes a ;-joined tag made of field 3, the date and
                                    ' field 7, and a second ;-joined string made of the sector,
                                    ' the source and the optional fields.
                                    Me.oListView.ListViewMakeRow(arrySubText(5), Me.ListViewNews, _
                                                                 intSubType, arrySubText(3) & ";" & arryTimeStr(0) & ";" & arrySubText(7), _
                                                                 strSector & ";" & strSource & ";" & strNewsidVer & ";" & tmpstrPatchnoEng & ";" & tmpstrMultiMedia, strItemPrev)
                                    bHotNewsColored = False
                                    If intSubType = 3 Then
                                        ' Colors the row at index Count - 1 with the hot news
                                        ' color. Subtype 3 takes priority over any
                                        ' dictNewsTypeColor match.
                                        Me.oListView.ListViewMakeForeColor(Me.ListViewNews, Me.ListViewNews.Items.Count - 1, m_HotNewsColor)
                                        bHotNewsColored = True
                                    End If
                                    ' '' set newstype color
                                    If bHotNewsColored = False AndAlso dictNewsTypeColor.Count > 0 Then
                                        Dim strInputColorType As String = arrySubText(5).Trim
                                        For Each temp As String In dictNewsTypeColor.Keys

                                            If InStr(strInputColorType, temp, CompareMethod.Text) > 0 Then
                                                Dim rtnColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(dictNewsTypeColor(temp))
                                                Me.oListView.ListViewMakeForeColor(Me.ListViewNews, Me.ListViewNews.Items.Count - 1, rtnColor)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                        ' Cleared after each record, so an empty field 0 in the next record leaves
                        ' the sector empty.
                        strSector = ""
                    Next
                End If

            End If

            ' An empty result still shows one placeholder row, so the list is never blank after a
            ' load.
            If ListViewNews.Items.Count = 0 Then
                oListView.ListViewMakeRow("", ListViewNews, -1, "", "", "Not Found...")
            End If
            Me.ListViewNews.ResumeLayout(False)
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub AddLoadNewsEfinanceThai ", objExcept.Message)
        End Try
    End Sub

    Public Sub testEnter(ByVal strValue As String)
        If strValue = "" Then

        Else

        End If
    End Sub

    ''' <summary>
    ''' Undoes the compression of a reply, using UTF-8 and KeyAuth as the passphrase. Any failure is
    ''' rethrown with a [CompressData] prefix, and ws_ReturnValueCompleted reports it.
    ''' </summary>
    Public Function UnCompressData(ByVal Text As String) As String
        Try
            Dim RtnValue As String = ""
            Dim oCpmpress As New CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            oCpmpress.Passphrase = m_KeyAuth
            oCpmpress.Compressed = Text
            RtnValue = oCpmpress.UnCompressed
            Return RtnValue
        Catch ex As Exception
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function

#End Region

#Region "Style Public Procedure"
    ' Debug ListView
    Public Sub AsignDataToListView(ByVal strTemp As String)
        ' Called on the UI thread by bgWorker_DoWork. It wraps the full rebuild in its own layout
        ' suspension, and ResumeLayout(True) lays the list out once at the end.
        Try
            Me.ListViewNews.SuspendLayout()

            LoadNewsEfinanceThai(strTemp)
            If ListViewNews.Items.Count = 0 Then
                oListView.ListViewMakeRow("", ListViewNews, -1, "", "", "Not Found...")
            End If
            Me.ListViewNews.ResumeLayout(True)
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub AsignDataToListView ", objExcept.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles one pushed message. Message parses the text and only type NH is used. The message is
    ''' dropped unless it passes the excluded-category, Sector, Source and Category filters. Empty
    ''' text and all other types do nothing.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Dim objMessage As New Message
        Try

            If Text = "" Then
                Exit Sub
            End If
            Dim overLine() As String = Nothing
            Dim headlineStr As String = ""
            Dim msgIDStr As String = ""
            Dim headlinemer As String = ""
            objMessage.DataInMsg(Text)
            Select Case objMessage.MsgType
                Case "NH"
                    Dim ProgramNewsID As String = ""
                    Dim EFTime As String = ""
                    Dim successType As String = ""
                    Dim successSymbol As String = ""

                    Dim newsSource As String = ""
                    Dim newsSector As String = ""
                    Dim newsCategory As String = ""
                    Dim headline As String = ""
                    Dim strSource As String = ""
                    Dim strSymbol As String = ""
                    Dim strItemPrev As String = ""

                    Dim tmpstrPatchnoEng As String = ""
                    Dim tmpstrCompanyName As String = ""
                    Dim tmpstrMultimedia As String = ""

                    Dim strPatchnoEng As String = ""
                    Dim strMultiMedia As String = ""
                    Dim strNewsCode As String = ""
                    Dim NewsCode(0 To 3) As String
                    NewsCode(0) = "6700" 'CODENEWSCODE
                    NewsCode(1) = "6800"
                    NewsCode(2) = "6900"
                    NewsCode(3) = "7300"
                    Dim nSubType As Integer = -1
                    Dim ByteContent As String = ""
                    Dim strContent As String = ""
                    Dim bHotNewsColored As Boolean


                    successType = "" : successSymbol = "" : EFTime = "" : newsSource = "" : newsSector = "" : newsCategory = "" : headline = "" : tmpstrCompanyName = ""
                    newsSource = objMessage.GetValue(Message.NEWS_NH.Editor)
                    newsSector = objMessage.GetValue(Message.NEWS_NH.Sector)
                    successSymbol = objMessage.GetValue(Message.NEWS_NH.SymbolList)
                    headline = objMessage.GetValue(Message.NEWS_NH.Headline)
                    newsCategory = objMessage.GetValue(Message.NEWS_NH.Category)
                    successType = objMessage.GetValue(Message.NEWS_NH.SubTypeNews)
                    EFTime = objMessage.GetValue(Message.NEWS_NH.Time)
                    ByteContent = objMessage.GetValue(Message.NEWS_NH.ByteContent)

                    strNewsCode = objMessage.GetValue(Message.NEWS_NH.NewsCode)

                    ' Example: a category of A;B with B in ExceptCatgory drops the message. The
                    ' comparison is exact, per ;-separated part.
                    If ExceptCatgory.Count > 0 Then
                        Dim tmpArr() As String = newsCategory.Split(";")
                        For i As Integer = 0 To tmpArr.Length - 1
                            If ExceptCatgory.Contains(tmpArr(i)) Then
                                Exit Sub 'Except News
                            End If
                        Next
                    End If
                    ' Each filter checks, case-sensitively, whether the message value occurs
                    ' inside the property text. For example, a Source of '0200','0400' accepts
                    ' 0200 and rejects 0100. An empty message value always passes, because InStr
                    ' with an empty search string returns 1.
                    If Not Sector = "" Then
                        If InStr(Sector, newsSector, CompareMethod.Binary) = 0 Then
                            Exit Sub 'Not Sector
                        End If
                    End If
                    If Not Source = "" Then
                        If InStr(Source, newsSource, CompareMethod.Binary) = 0 Then
                            Exit Sub 'Not Source
                        End If
                    End If
                    If Not Category = "" Then
                        If InStr(Category, newsCategory, CompareMethod.Binary) = 0 Then
                            Exit Sub 'Not Category
                        End If
                    End If
                    If Trim(EFTime) <> "" Then
                        Dim arryTimeStr() As String = Split(EFTime, " ")

                        ' The time is expected as a date, a space, then the time. Only the time
                        ' part is shown. Text without a space throws here, is reported, and no row
                        ' is added.
                        EFTime = arryTimeStr(1)


                        strSource = ""
                        If Not newsSource = "" Then
                            strSource = oSource.CheckSource(newsSource)
                        End If
                        If Not successSymbol = "" Then
                            strSymbol = "[ " & successSymbol & " ]"
                        Else
                            strSymbol = "[ - ]"
                        End If
                        ' A news code of 0 leaves the subtype at -1. Code 4 with multimedia
                        ' excluded returns without adding a row, and the Finally block still runs.
                        If Not strNewsCode = "0" Then
                            Select Case Val(strNewsCode)
                                Case "1"
                                    nSubType = 0
                                Case "2"
                                    nSubType = 1
                                Case "3"
                                    nSubType = 2
                                Case "4"
                                    Select Case Me.m_MultimediaType
                                        Case enumMultimedia.Without_Multimedia  'Filter out (TV news)
                                            Return
                                        Case Else
                                            nSubType = 7
                                    End Select
                            End Select
                        End If

                        tmpstrPatchnoEng = "" : tmpstrMultimedia = "" : tmpstrCompanyName = ""
                        ' The optional fields are taken from the raw text split on #, not from
                        ' Message, at positions 12, 13 and 16.
                        Dim arrySubText() As String = Split(Text.Trim, "#")
                        If arrySubText IsNot Nothing AndAlso arrySubText.Length >= 13 Then
                            tmpstrPatchnoEng = arrySubText(12).Trim
                        End If
                        If arrySubText IsNot Nothing AndAlso arrySubText.Length >= 14 Then
                            tmpstrMultimedia = arrySubText(13).Trim
                        End If

                        If arrySubText IsNot Nothing AndAlso arrySubText.Length >= 17 Then
                            tmpstrCompanyName = arrySubText(16).Trim
                        End If


                        ' As in the bulk load, a code found here overrides the subtype. Here,
                        ' though, the match is case-sensitive and runs against the category rather
                        ' than field 5.
                        If Not InStr(newsCategory, NewsCode(0), CompareMethod.Binary) <= 0 Then
                            nSubType = 3
                        ElseIf Not InStr(newsCategory, NewsCode(1), CompareMethod.Binary) <= 0 Then
                            nSubType = 4
                        ElseIf Not InStr(newsCategory, NewsCode(2), CompareMethod.Binary) <= 0 Then
                            nSubType = 6
                        ElseIf Not InStr(newsCategory, NewsCode(3), CompareMethod.Binary) <= 0 Then
                            nSubType = 8
                        End If

                        strItemPrev = EFTime & "  " & strSource & "  " & strSymbol & "  " & headline

                        Dim objItem As System.Windows.Forms.ListViewItem = Nothing
                        Me.ListViewNews.SuspendLayout()
                        ' In flash mode each row gets a new timer that raises Elapsed every second
                        ' on a thread-pool thread and calls clsFlashActive.ActiveFlash. This
                        ' method keeps no reference to the timer.
                        If m_Flash Then
                            objItem = oListView.ListViewDataIn(newsCategory, Me.ListViewNews, nSubType, successType & ";" & arryTimeStr(0) & ";" & ByteContent, strItemPrev, successSymbol & ";" & strSource & ";" & tmpstrPatchnoEng & ";" & tmpstrMultimedia & ";" & tmpstrCompanyName)
                            objItem.BackColor = m_BgColor
                            'Flash
                            Dim oTimeRefresh As New System.Timers.Timer
                            Dim objFlash As New clsFlashActive(Me, objItem)
                            oTimeRefresh.Enabled = True
                            oTimeRefresh.Interval = 1000
                            AddHandler oTimeRefresh.Elapsed, New System.Timers.ElapsedEventHandler(AddressOf objFlash.ActiveFlash)
                        Else
                            objItem = oListView.ListViewDataIn(newsCategory, Me.ListViewNews, nSubType, successType & ";" & arryTimeStr(0) & ";" & ByteContent, strItemPrev, successSymbol & ";" & strSource & ";" & tmpstrPatchnoEng & ";" & tmpstrMultimedia.ToString & ";" & tmpstrCompanyName)
                        End If

                        If nSubType = 3 Then
                            ' Colors the row at index 0, whereas the bulk load colors the row at
                            ' Count - 1.
                            Me.oListView.ListViewMakeForeColor(Me.ListViewNews, 0, m_HotNewsColor)
                            bHotNewsColored = True
                        End If

                        '' set newstype color
                        If bHotNewsColored = False AndAlso dictNewsTypeColor.Count > 0 Then
                            Dim strInputColorType As String = newsCategory
                            For Each temp As String In dictNewsTypeColor.Keys

                                If InStr(strInputColorType, temp, CompareMethod.Text) > 0 Then
                                    Dim rtnColor As Drawing.Color = Drawing.ColorTranslator.FromHtml(dictNewsTypeColor(temp))
                                    Me.oListView.ListViewMakeForeColor(Me.ListViewNews, 0, rtnColor)
                                    Exit For
                                End If
                            Next
                        End If

                        Me.ListViewNews.ResumeLayout()
                    End If
                Case Else
            End Select
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", objExcept.Message)
        Finally
            objMessage = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Turns &amp;-escaped tokens back into the characters listed beside them. For example,
    ''' A&amp;44B&amp;35C becomes A,B#C. &amp;166 is replaced first and &amp;nbsp; last.
    ''' </summary>
    Private Function Decode(ByVal Value As String) As String
        Dim RtnVal As String = ""
        ' Decoding XML Format 3
        RtnVal = Replace(Value, "&166", "|")
        RtnVal = Replace(RtnVal, "&59", ";")
        RtnVal = Replace(RtnVal, "&44", ",")
        RtnVal = Replace(RtnVal, "&39", "'")
        RtnVal = Replace(RtnVal, "&34", """")
        RtnVal = Replace(RtnVal, "&58", ":")
        RtnVal = Replace(RtnVal, "&35", "#")
        RtnVal = Replace(RtnVal, "&nbsp;", " ")
        Return RtnVal
    End Function

    Public Event AlertMessage(ByVal NewID As String, ByVal ServiceSymbol As String, ByVal Title As String)

#End Region

#Region "Style Private Property Events"
    ''' <summary>
    ''' Runs only after Load and only with a positive size. Column 0 stays 20 wide and column 1 gets
    ''' the list width minus 50.
    ''' </summary>
    Private Sub ResizeListView()
        Try
            Dim ItemWidth As Long = 0

            If Me.Width > 0 And Me.Height > 0 And Loaded Then
                ListViewNews.Width = Me.Width
                ListViewNews.Columns().Item(0).Width = 20
                ListViewNews.Columns().Item(1).Width = ListViewNews.Width - 50
            End If
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub ResizeNews ", objExcept.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs its body once. In order, it starts the options worker, applies the colors and font,
    ''' snapshots the properties, sends the first request, and then builds the columns.
    ''' </summary>
    Private Sub wcNewsBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Loaded = False Then
                Dim RtnSourceStr As String = ""
                Dim RtnSourceStrTemp As String = ""

                Dim GetLevelText() As String = Nothing

                'Initial Option Values
                If m_NewsOptions <> "" Then
                    ' Options are applied by oAddNewsOptions on a separate worker that runs
                    ' alongside the rest of Load. Nothing here waits for it to finish.
                    Dim oAddNoOptions As New BackgroundWorker
                    AddHandler oAddNoOptions.DoWork, AddressOf BgWorkerSetOptions_DoWork
                    AddHandler oAddNoOptions.RunWorkerCompleted, AddressOf BgWorkerSetOptions_Complete
                    oAddNoOptions.RunWorkerAsync(m_NewsOptions)
                End If

                'End Initial Option Values

                SetBgColor()

                SetFont()

                ' SetValueStrTemp must run before GetNewsSource, or the first request would not
                ' reflect the properties set before Load.
                SetValueStrTemp()
                'Start Get News
                RtnSourceStr = GetNewsSource()


                GetWebServiceeFinNews(RtnSourceStr)

                SetFontColor()

                SetListViewSizeAndPosition()

                ListViewNews.Focus()
            End If
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub wcNewsBar_Load ", objExcept.Message)
        Finally
            ' Set even if a step above failed, so later property changes take effect immediately.
            Loaded = True
        End Try
    End Sub

#End Region


#Region "Event Private Sub"
    ''' <summary>
    ''' Runs on a worker thread and passes the NewsOptions text to
    ''' oAddNewsOptions.AssignValueToVariable.
    ''' </summary>
    Private Sub BgWorkerSetOptions_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            oAddNewsOptions.AssignValueToVariable(CType(e.Argument, String))

        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub BgSetNewsOptions_DoWork ", objExcept.Message)
        End Try
    End Sub

    Private Sub BgWorkerSetOptions_Complete(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' Each options worker is created by Load and disposed here once it has finished.
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub BgWorkerSetOptions_Complete ", objExcept.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Receives the reply to the request sent by GetWebServiceeFinNews, decompresses it and queues
    ''' it for row building.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim strTemp As String = ""
            Try
                ' Reading e.Result throws when the call failed or was cancelled. That case becomes
                ' an empty reply here.
                strTemp = e.Result
            Catch ex As Exception

            End Try
            If strTemp Is Nothing Then
                strTemp = ""
            End If
            strTemp = strTemp.Trim
            strTemp = UnCompressData(strTemp)
            ' Hands the decompressed text to bgWorker. RunWorkerAsync throws if the worker is
            ' still busy with an earlier reply, and that error is reported.
            bgWorker.RunWorkerAsync(strTemp)

        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub wcNewsBar_Load ", objExcept.Message)
        Finally
            ' Runs whatever happened above and allows requests again. LoadComplete can fire before
            ' the rows exist.
            FlagGetWS = True
            RaiseEvent LoadComplete("", "")
        End Try
    End Sub

    ''' <summary>
    ''' Signature used to marshal AsignDataToListView onto the UI thread.
    ''' </summary>
    Public Delegate Sub SetListViewhandler(ByVal Text As String)

    ' BW Worker
    Private Sub bgWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles bgWorker.DoWork
        Try
            ' Invoke blocks the worker until AsignDataToListView has finished on the UI thread, so
            ' parsing and row building both run on the UI thread.
            Me.Invoke(New SetListViewhandler(AddressOf AsignDataToListView), e.Argument)
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub bgWorker_DoWork ", objExcept.Message)
        End Try
    End Sub

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' oListView gets a back reference to this control, and oAddNewsOptions receives it in its
        ' constructor.
        Try
            ' Add any initialization after the InitializeComponent() call.
            oListView = New clsListView
            oSource = New clsNode
            oAddNewsOptions = New clsAddNewsOptions(Me)
            oListView.RefMain = Me
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub New ", objExcept.Message)
        End Try
    End Sub
    ' ListView Event
    Private Sub ListViewNews_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewNews.DoubleClick
        Try
            ' With nothing selected, SelectedItems(0) throws and the error is reported. Rows with
            ' empty text are ignored.
            If Not ListViewNews.SelectedItems(0).Text = "" Then

                Dim bCanReadNews As Boolean = True
                Dim strtitle As String = ListViewNews.SelectedItems(0).SubItems(1).Text
                Dim strCategory As String = ListViewNews.SelectedItems(0).SubItems(2).Text
                If Not strCategory = "" Then
                    ' Reading is refused when the third column contains the code from
                    ' mdlMain.strFixCanNotReadNews in parentheses, compared case-insensitively.
                    If InStr(strCategory, "(" & mdlMain.strFixCanNotReadNews & ")", CompareMethod.Text) > 0 Then 'Fix can not read news
                        bCanReadNews = False
                    End If
                End If
                Dim selectedNewsId As String = ""
                selectedNewsId = ListViewNews.SelectedItems(0).Tag
                If selectedNewsId Is Nothing Then
                    selectedNewsId = ""
                End If
                ' The Tag is ;-separated. Part 0 is the id, trimmed and uppercased, and parts 2 to
                ' 4 are passed on when present. Example: abc;x;12;3;f.pdf gives ABC, 12, 3 and
                ' f.pdf.
                Dim oSpSelectIdNews() As String = Split(selectedNewsId, ";", -1, CompareMethod.Text)
                selectedNewsId = oSpSelectIdNews(0).Trim.ToUpper

                Dim NewsEFinColumId As String = ""
                Dim NewsEFINColTypeId As String = ""
                Dim NewsEfinColumnFile As String = ""
                If oSpSelectIdNews.Length >= 3 Then
                    NewsEFinColumId = oSpSelectIdNews(2).Trim
                End If
                If oSpSelectIdNews.Length >= 4 Then
                    NewsEFINColTypeId = oSpSelectIdNews(3).Trim
                End If
                If oSpSelectIdNews.Length >= 5 Then
                    NewsEfinColumnFile = oSpSelectIdNews(4).Trim
                End If

                RaiseEvent ItemDoubleClick(ListViewNews.SelectedItems(0).Text, bCanReadNews, selectedNewsId, NewsEFinColumId, NewsEFINColTypeId, NewsEfinColumnFile)
            End If
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub ListViewNews_DoubleClick ", objExcept.Message)
        End Try
    End Sub

    Private Sub ListViewNews_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListViewNews.KeyPress
        Try
            ' Enter (character 13) repeats the double-click logic, so a row can be opened from the
            ' keyboard.
            If Asc(e.KeyChar) = 13 Then
                If Not ListViewNews.SelectedItems(0).Text = "" Then
                    Dim bCanReadNews As Boolean = True
                    Dim strtitle As String = ListViewNews.SelectedItems(0).SubItems(1).Text
                    Dim strCategory As String = ListViewNews.SelectedItems(0).SubItems(2).Text
                    If Not strCategory = "" Then
                        If InStr(strCategory, "(" & mdlMain.strFixCanNotReadNews & ")", CompareMethod.Text) > 0 Then 'Fix can not read news
                            bCanReadNews = False
                        End If
                    End If
                    Dim selectedNewsId As String = ""
                    selectedNewsId = ListViewNews.SelectedItems(0).Tag
                    If selectedNewsId Is Nothing Then
                        selectedNewsId = ""
                    End If
                    Dim oSpSelectIdNews() As String = Split(selectedNewsId, ";", -1, CompareMethod.Text)
                    selectedNewsId = oSpSelectIdNews(0).Trim.ToUpper

                    Dim NewsEFinColumId As String = ""
                    Dim NewsEFINColTypeId As String = ""
                    Dim NewsEfinColumnFile As String = ""
                    If oSpSelectIdNews.Length >= 3 Then
                        NewsEFinColumId = oSpSelectIdNews(2).Trim
                    End If
                    If oSpSelectIdNews.Length >= 4 Then
                        NewsEFINColTypeId = oSpSelectIdNews(3).Trim
                    End If
                    If oSpSelectIdNews.Length >= 5 Then
                        NewsEfinColumnFile = oSpSelectIdNews(4).Trim
                    End If

                    RaiseEvent ItemDoubleClick(ListViewNews.SelectedItems(0).Text, bCanReadNews, selectedNewsId, NewsEFinColumId, NewsEFINColTypeId, NewsEfinColumnFile)
                End If
            End If
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub ListViewNews_KeyPress ", objExcept.Message)
        End Try
    End Sub

    Private Sub wcNewsBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ResizeListView()
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub wcNews_Resize ", objExcept.Message)
        End Try
    End Sub

    Private Sub ListViewNews_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewNews.MouseDown
        Try

            ' Left button: the first row under the pointer with a non-empty Tag raises Drag with
            ' its id and FontColor, then the search stops.
            If e.Button = MouseButtons.Left Then
                For Each objItem As ListViewItem In ListViewNews.Items

                    If objItem.Bounds.Contains(e.X, e.Y) Then
                        If Not objItem.Tag Is Nothing Then
                            If objItem.Tag <> "" Then
                                Dim SourceSymbol() As String = Nothing
                                Dim strSelectedNewsId As String = ""
                                strSelectedNewsId = Trim(objItem.Tag)
                                SourceSymbol = Split(strSelectedNewsId, ";", -1, CompareMethod.Text)
                                strSelectedNewsId = Trim(SourceSymbol(0))

                                If strSelectedNewsId <> "" Then
                                    RaiseEvent Drag(strSelectedNewsId, FontColor)
                                End If
                                Exit For
                            End If
                        End If
                    End If
                Next
            ElseIf e.Button = MouseButtons.Right Then
                ' Right button: the row under the pointer raises OpenWith with its id, which may
                ' be empty. A click on empty space raises nothing.
                For Each objItem As ListViewItem In ListViewNews.Items
                    If objItem.Bounds.Contains(e.X, e.Y) Then
                        Dim SourceSymbol() As String = Nothing
                        Dim strSelectedNewsId As String = ""
                        strSelectedNewsId = Trim(objItem.Tag)
                        SourceSymbol = Split(strSelectedNewsId, ";", -1, CompareMethod.Text)
                        strSelectedNewsId = Trim(SourceSymbol(0))
                        RaiseEvent OpenWith(strSelectedNewsId)
                        Exit For
                    End If
                Next
            Else
                ' Any other button raises OpenWith with an empty id.
                RaiseEvent OpenWith("")
            End If
        Catch objExcept As Exception
            RaiseEvent SendErrorMsg("Sub ListViewNews_MouseDown ", objExcept.Message)
        End Try
    End Sub

    Private Sub ListViewNews_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewNews.MouseUp
        ' Forwarded on release of any button, so the host can act after the MouseDown events
        ' above.
        RaiseEvent MouseUpOnListView()
    End Sub

#End Region

End Class
