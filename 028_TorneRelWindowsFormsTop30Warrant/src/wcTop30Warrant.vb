' Shows a fixed 30-row grid of warrants ranked by one value, filled from an asynchronous
' web-service call and drawn by a StockGridList onto PictureBox1. LoadControl builds the combo
' boxes, columns and rows, applies the stored appearance properties and starts the first request.
' GetWebServices then builds the request parameters from the two combo boxes, and
' ws_ReturnValueCompleted parses the reply into clsWarrant objects in oListOfWarrant before
' RefreshTextMatrix writes their text and colours into the grid. The bGetWs flag is shared by
' these steps and the mouse handlers, and it blocks new requests and grid interaction while a
' reply is pending. Property setters only store their value until bLoaded is True, because the
' load sequence reads the stored fields itself.
Imports System.Drawing.Drawing2D.GraphicsPath
Imports System.Windows.Forms.MouseEventArgs
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.ComponentModel
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter
Imports System.Web.Services


Public Class wcTop30Warrant

#Region "Declare Events"
    ''' <summary>
    ''' Every handled failure in this control is reported through this event with the failing sub's
    ''' name instead of being thrown to the host.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' StartGetWs and LoadComplete are always raised with an empty symbol and "SET" as the type.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event Active()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Column As String)
    Public Event ItemChanged()
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color)
    Public Event EnabledLoading()
    Public Event DisabledLoading()
#End Region

#Region "Declare Variables"
    ''' <summary>
    ''' Paints the grid and raises the row and column mouse events handled at the end of the class;
    ''' its text and colour cells are indexed by row number and by WarrantColumn value.
    ''' </summary>
    Private WithEvents oGridlist As New StockGridList
    ''' <summary>
    ''' Asynchronous web-service proxy; its ReturnValueCompleted event delivers the reply to
    ''' ws_ReturnValueCompleted.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' Set True at the end of LoadControl; before that, appearance setters only store values, and
    ''' ClearGridlist does nothing.
    ''' </summary>
    Private bLoaded As Boolean
    ''' <summary>
    ''' True when no request is pending. GetWebServices clears it and the completion handler sets it
    ''' back; the mouse handlers ignore the grid while it is False.
    ''' </summary>
    Private bGetWs As Boolean = True
    ''' <summary>
    ''' Columns are numbered 1 to intCol, so with N members in WarrantColumn the loops cover N - 1
    ''' grid columns and index 0 is never drawn as a column.
    ''' </summary>
    Private intCol As Integer = System.Enum.GetValues(GetType(WarrantColumn)).Length - 1
    ''' <summary>
    ''' Fixed row count: DrawRow adds this many rows below header row 0, and ClearGridlist and the
    ''' mouse handlers use it as the last valid row.
    ''' </summary>
    Private intRow As Integer = 30

    ''' <summary>
    ''' IPO prices by symbol, filled by the host; they are used as the reference price when a
    ''' warrant's previous close is 0.
    ''' </summary>
    Public dictIPO As New Dictionary(Of String, Single)
    ''' <summary>
    ''' Share type code to display title, filled by the host before InitialComboWarrantType runs.
    ''' </summary>
    Public dictShareType As New Dictionary(Of String, String)
    ''' <summary>
    ''' Share type codes that count as warrants; only codes present both here and in dictShareType
    ''' are offered in ComboBoxType.
    ''' </summary>
    Public dictShareTypeIsWarrant As New Generic.List(Of String)

    ''' <summary>
    ''' Holds the rows of the last reply in grid order: list index i is grid row i + 1.
    ''' </summary>
    Private oListOfWarrant As New clsListOfWarrants
    Private oWarrant As clsWarrant

    ''' <summary>
    ''' Semicolon-separated list of entries for ComboBoxValue; InitialComboWarrantValue splits it
    ''' into items.
    ''' </summary>
    Private strComboWarrantValue As String = "%Discount/Premium"


#End Region


#Region "Declare Default Properties"
    Private m_GridColor As Drawing.Color
    Private m_BgColor As Drawing.Color
    Private m_FontHeaderColor As Drawing.Color
    Private m_HeaderBgColor As Drawing.Color
    Private m_FontName As String = "Arial"
    Private m_FontSize As Integer = 10
    Private m_KeyAuth As String
    Private m_URL As String
    Private m_WarrantValue As String
    Private m_WarrantType As String
    Private m_DateNow As String
    Private m_DisplayVolume As Boolean
    Private m_SortHeaderBgColor As Drawing.Color
    Private m_UpColor As Drawing.Color
    Private m_DownColor As Drawing.Color
    Private m_NoChgColor As Drawing.Color
    Private m_CeilingColor As Drawing.Color
    Private m_FloorColor As Drawing.Color
    Private m_ValueColor As Drawing.Color
    Private m_VolumeColor As Drawing.Color
    Private m_AvgColor As Drawing.Color
    Private m_NormalColor As Drawing.Color
    Private m_DateTimeColor As Drawing.Color
#End Region


#Region "Public Properties"
    ''' <summary>
    ''' The colour setters below share one pattern: store the value, and only once the control is
    ''' loaded re-apply it to the existing cells and repaint.
    ''' </summary>
    Public Property DateTimeColor() As System.Drawing.Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If bLoaded = True Then
                    SetDateTimeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NormalColor() As System.Drawing.Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_NormalColor <> value Then
                m_NormalColor = value
                If bLoaded = True Then
                    SetNormalColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property AvgColor() As System.Drawing.Color
        Get
            Return m_AvgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_AvgColor <> value Then
                m_AvgColor = value
                If bLoaded = True Then
                    SetAvgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property SortHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_SortHeaderBgColor <> value Then
                m_SortHeaderBgColor = value
                If bLoaded = True Then
                    SetSortHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If bLoaded Then
                    SetValueColor()
                    PictureBox1.Refresh()
                End If

            End If
        End Set
    End Property

    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_VolumeColor <> value Then
                m_VolumeColor = value
                If bLoaded Then
                    SetVolumeColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ceiling, floor, up, down and no-change colours all feed the same price comparison, so each
    ''' of these setters re-runs SetFontColor over all rows.
    ''' </summary>
    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If value <> m_CeilingColor Then
                m_CeilingColor = value
                If bLoaded Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If value <> m_FloorColor Then
                m_FloorColor = value
                If bLoaded = True Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If

            End If
        End Set
    End Property

    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If bLoaded = True Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If bLoaded = True Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If bLoaded Then
                    SetFontColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value
                If bLoaded = True Then
                    SetDisplayVolume()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Returns 0 when the symbol is not in dictIPO or the lookup fails, which the colour logic
    ''' treats as "no IPO price".
    ''' </summary>
    Private Function GetIPO(ByVal strSymbol) As Single
        Dim iIPOPrice As Single
        Try
            If Not dictIPO Is Nothing AndAlso dictIPO.ContainsKey(strSymbol) Then
                iIPOPrice = dictIPO(strSymbol)
            End If
        Catch ex As Exception
            Return iIPOPrice
        End Try
        Return iIPOPrice
    End Function

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    Public Property ComboBoxValue1() As ComboBox
        Get
            Return ComboBoxValue
        End Get
        Set(ByVal Value As ComboBox)
            ComboBoxValue = Value
        End Set
    End Property

    Public Property ComboBoxType1() As ComboBox
        Get
            Return ComboBoxType
        End Get
        Set(ByVal Value As ComboBox)
            ComboBoxType = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged as the third part of the request parameter string.
    ''' </summary>
    Public Property DateNow() As String
        Get
            Return m_DateNow
        End Get
        Set(ByVal value As String)
            m_DateNow = value
        End Set
    End Property

    ''' <summary>
    ''' The combo handler stores a bare type code here, but InnitialParamWarrantType replaces it
    ''' with a quoted, comma-separated list just before each request.
    ''' </summary>
    Public Property WarrantType() As String
        Get
            Return m_WarrantType
        End Get
        Set(ByVal value As String)
            If m_WarrantType <> value Then
                m_WarrantType = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the code of the selected ranking value as text, where "0" stands for
    ''' %Discount/Premium.
    ''' </summary>
    Public Property WarrantValue() As String
        Get
            Return m_WarrantValue
        End Get
        Set(ByVal value As String)
            If value <> m_WarrantValue Then
                m_WarrantValue = value
            End If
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
    ''' Untyped, so it is Object; setting it also points the proxy at the new address at once.
    ''' </summary>
    Public Property URL()
        Get
            Return m_URL
        End Get
        Set(ByVal value)
            m_URL = value
            ws.Url = m_URL
        End Set
    End Property

    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
        End Set
    End Property

    ''' <summary>
    ''' These proxy settings are applied straight to ws and affect the next request.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not ws Is Nothing Then
                ws.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not ws Is Nothing Then
                ws.MyKeepAlive = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not ws Is Nothing Then
                ws.SoapVersion = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not ws Is Nothing Then
                ws.MyHttpVersion = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Exposed as String over an Integer field, so a value must convert to Integer or the
    ''' comparison in the setter throws.
    ''' </summary>
    Public Property FontSize() As String
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As String)
            If m_FontSize <> value Then
                m_FontSize = value
                If bLoaded Then
                    SetFontSize()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal Value As String)
            If m_FontName <> Value Then
                m_FontName = Value
                If bLoaded = True Then
                    SetFontName()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                If bLoaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                If bLoaded Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BgColor <> Value Then
                m_BgColor = Value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_GridColor <> Value Then
                m_GridColor = Value
                If bLoaded Then
                    SetBorderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
#End Region

#Region "Private Set Color Value"
    ''' <summary>
    ''' Recolours the Symbol, Last, Chg, %Chg, %Discount/Premium and In/Out Money cells from the
    ''' list, using the same rules as RefreshTextMatrix; it is called when one of the price colours
    ''' changes after load.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            Dim intRow As Integer
            Dim MyColor As Drawing.Color
            For i As Integer = 0 To oListOfWarrant.ListOfWarrant.Count - 1
                intRow = i + 1
                With oListOfWarrant.ListOfWarrant.Item(i)
                    ' Order of checks: no last price or no reference price gives no-change, then
                    ' ceiling and floor win over the plain comparison, then the last price is
                    ' compared with the previous close, or with the IPO price when there is no
                    ' previous close.
                    If .Last = 0 OrElse (.Prev = 0 AndAlso .IPOPrice = 0) Then
                        MyColor = m_NoChgColor
                    ElseIf .Last = .Ceiling Then
                        MyColor = m_CeilingColor
                    ElseIf .Last = .Floor Then
                        MyColor = m_FloorColor
                    ElseIf .Prev <> 0 Then
                        MyColor = GetCompareColor(CDbl(.Prev), CDbl(.Last))
                    ElseIf .IPOPrice <> 0 Then
                        MyColor = GetCompareColor(CDbl(.IPOPrice), CDbl(.Last))
                    Else
                        MyColor = m_NoChgColor
                    End If
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.Symbol) = MyColor
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.Last) = MyColor


                    ' With neither a previous close nor an IPO price the change cells have no
                    ' reference, so they use the no-change colour.
                    If .Prev = 0 AndAlso .IPOPrice = 0 Then
                        oGridlist.ForeColorMatrix(intRow, WarrantColumn.Chg) = m_NoChgColor
                        oGridlist.ForeColorMatrix(intRow, WarrantColumn.PChg) = m_NoChgColor
                    Else
                        oGridlist.ForeColorMatrix(intRow, WarrantColumn.Chg) = GetCompareColor(0, .Chg)
                        oGridlist.ForeColorMatrix(intRow, WarrantColumn.PChg) = GetCompareColor(0, .PChg)
                    End If
                    ' Signed values are coloured by their sign: GetCompareColor against 0 gives up
                    ' for positive, down for negative and no-change for 0.
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.PerDiscountPremium) = GetCompareColor(0, .PerDiscountPremium)
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.InOutMoney) = GetCompareColor(0, .InOutMoney)
                End With

            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetDateTimeColor()
        Try
            For i As Integer = 0 To oListOfWarrant.ListOfWarrant.Count - 1
                oGridlist.ForeColorMatrix(i + 1, WarrantColumn.RemainDay) = m_DateTimeColor
                oGridlist.ForeColorMatrix(i + 1, WarrantColumn.ExpirationDate) = m_DateTimeColor
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetNormalColor()
        Try
            For i As Integer = 0 To oListOfWarrant.ListOfWarrant.Count - 1
                oGridlist.ForeColorMatrix(i + 1, WarrantColumn.PerPremiumOnBS) = m_NormalColor
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetAvgColor()
        Try
            For i As Integer = 0 To oListOfWarrant.ListOfWarrant.Count - 1
                oGridlist.ForeColorMatrix(i + 1, WarrantColumn.AvgVal5) = m_AvgColor
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetSortHeaderBgColor()
        Try
            oGridlist.SortColor = m_SortHeaderBgColor
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetValueColor()
        Try
            For i As Integer = 0 To oListOfWarrant.ListOfWarrant.Count - 1
                oGridlist.ForeColorMatrix(i + 1, WarrantColumn.AccVal) = m_ValueColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetPrevColor", ex.Message)
        End Try
    End Sub

    Private Sub SetVolumeColor()
        Try
            For i As Integer = 0 To oListOfWarrant.ListOfWarrant.Count - 1
                oGridlist.ForeColorMatrix(i + 1, WarrantColumn.AccVol) = m_VolumeColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetPrevColor", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies accumulated volume by the board lot when DisplayVolume is False and shows it raw
    ''' when True. Example: AccVol 250 with Boardlot 100 shows "25,000" when False and "250" when
    ''' True.
    ''' </summary>
    Private Sub SetDisplayVolume()
        Dim iBoardlot As Integer = 1
        Try
            For i As Integer = 0 To oListOfWarrant.ListOfWarrant.Count - 1
                If Not DisplayVolume Then
                    iBoardlot = oListOfWarrant.ListOfWarrant.Item(i).Boardlot
                End If
                oGridlist.TextMatrix(i + 1, WarrantColumn.AccVol) = FormatNumber((oListOfWarrant.ListOfWarrant.Item(i).AccVol * iBoardlot), 0, TriState.True, TriState.UseDefault, TriState.UseDefault)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayVolume ", ex.Message)
        End Try
    End Sub

    Private Sub SetFontName()
        Try
            oGridlist.FontName = m_FontName
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontName", ex.Message)
        End Try
    End Sub

    Private Sub SetFontSize()
        Try
            oGridlist.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetFontSize", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Header cells are row 0, columns 1 to intCol.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            For i As Integer = 1 To intCol
                oGridlist.BackColorMatrix(0, i) = m_HeaderBgColor
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetFontHeaderColor()
        Try
            For i As Integer = 1 To intCol
                oGridlist.ForeColorMatrix(0, i) = m_FontHeaderColor
            Next
            ' The sort arrow is drawn in the header text colour.
            oGridlist.PolygonColor = m_FontHeaderColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Every surface that shows through behind the grid gets the same background.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            Me.BackColor = m_BgColor
            Panel1.BackColor = m_BgColor
            Panel2.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor
            oGridlist.BackColor = m_BgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("wcTop30Warrant Sub SetBgColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetBorderColor()
        Try
            oGridlist.BorderColor = m_GridColor
            oGridlist.ColumnBorderColor = m_GridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("SetBorderColor", ex.Message)
        End Try
    End Sub


#End Region

#Region "Public Function"
    ''' <summary>
    ''' Both values are rounded to two decimals before comparing, so differences below half a cent
    ''' count as equal. Example: compare 1.234, input 1.2349 both become 1.23 and give the no-change
    ''' colour; compare 1.23, input 1.24 gives the up colour. On a conversion failure the function
    ''' returns the default Color value.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As String, ByVal InputValue As String) As Drawing.Color
        Try
            CompareValue = Format(CDbl(CompareValue), "#,##0.00")
            InputValue = Format(CDbl(InputValue), "#,##0.00")
            If CDbl(InputValue) > CDbl(CompareValue) Then
                Return m_UpColor
            ElseIf CDbl(InputValue) < CDbl(CompareValue) Then
                Return m_DownColor
            Else
                Return m_NoChgColor
            End If
        Catch ex As Exception
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Width is the text width of the enum name in the current font plus a fixed padding per column
    ''' group; for example Symbol gets 50 extra pixels. Widths are worked out only when DrawHeadGrid
    ''' adds the columns, and a failure returns the width reached so far, or 0.
    ''' </summary>
    Private Function GetWidthColumnByName(ByVal strName As String) As Double
        Dim W As Integer
        Try
            Dim iFont As New Font(m_FontName, m_FontSize)
            Dim oText As SizeF
            oText = New SizeF
            oText = System.Windows.Forms.TextRenderer.MeasureText(strName, iFont)
            iFont.Dispose()
            W = oText.Width
            Select Case strName
                Case WarrantColumn.Symbol.ToString
                    W = W + 50
                Case WarrantColumn.Last.ToString, WarrantColumn.Chg.ToString, WarrantColumn.PChg.ToString
                    W = W + 20
                Case WarrantColumn.PerDiscountPremium.ToString
                    W = W + 35
                Case WarrantColumn.PerPremiumOnBS.ToString, WarrantColumn.InOutMoney.ToString, WarrantColumn.RemainDay.ToString, WarrantColumn.ExpirationDate.ToString
                    W = W + 22
                Case WarrantColumn.AccVol.ToString, WarrantColumn.AccVal.ToString, WarrantColumn.AvgVal5.ToString
                    W = W + 40

            End Select
        Catch ex As Exception

        End Try
        Return W

    End Function

    ''' <summary>
    ''' Gives the header caption for a column; Symbol, Last, Chg and AccVol get "" here, so
    ''' DrawHeadGrid uses their enum names directly. These captions are also the names
    ''' GetColumnByName looks up.
    ''' </summary>
    Private Function GetNameColumnByEnum(ByVal strEnum As String)
        Try
            Select Case strEnum
                Case WarrantColumn.PChg.ToString
                    Return "%Chg"
                Case WarrantColumn.PerDiscountPremium.ToString
                    Return "%Discount/Premium"
                Case WarrantColumn.PerPremiumOnBS.ToString
                    Return "%Premium on BS"
                Case WarrantColumn.InOutMoney.ToString
                    Return "In/Out Money"
                Case WarrantColumn.AccVal.ToString
                    Return "AccVal(K฿)"
                Case WarrantColumn.AvgVal5.ToString
                    Return "AvgVal5(K฿)"
                Case WarrantColumn.RemainDay.ToString
                    Return "Remain(Days)"
                Case WarrantColumn.ExpirationDate.ToString
                    Return "Expiration Date"

            End Select
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Only 0 maps to a caption; any other value gives "". Under late binding the string case "0"
    ''' is converted for comparison with the Integer.
    ''' </summary>
    Private Function GetWarrantValueByInt(ByVal _valueInt As Integer)
        Try
            Select Case _valueInt
                Case "0"
                    Return "%Discount/Premium"
            End Select
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Inverse of GetWarrantValueByInt: only the %Discount/Premium caption maps to "0", and
    ''' anything else gives "".
    ''' </summary>
    Private Function GetWarrantValueByStr(ByVal _valueStr As String)
        Try
            Select Case _valueStr
                Case "%Discount/Premium"
                    Return "0"
            End Select
        Catch ex As Exception

        End Try
        Return ""
    End Function

    Public Sub OnESC()

    End Sub

    ''' <summary>
    ''' Moves keyboard focus to the ranking combo box.
    ''' </summary>
    Public Sub OnSpaceBar()
        ComboBoxValue.Focus()
    End Sub


#End Region

#Region "Private Sub"

#Region "Private Sub Set properties"

    ''' <summary>
    ''' Shows a descending arrow on the column named by the current WarrantValue and highlights the
    ''' %Discount/Premium header. Only the arrow is drawn: rows keep the order they arrived in,
    ''' since sorting is turned off by SetNonSortColumn and DrawHeadGrid.
    ''' </summary>
    Private Sub SetSortColumn()
        Try
            oGridlist.GetColumnByName(GetWarrantValueByInt(WarrantValue)).TypeDrawPolygon = StockGridList.TypeSort.Descending
            oGridlist.GetColumnByName(GetWarrantValueByInt(WarrantValue)).DrawPolygon = True
            oGridlist.BackColorMatrix(0, WarrantColumn.PerDiscountPremium) = m_SortHeaderBgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortColumn ", ex.Message)
        End Try
    End Sub

    Private Sub SetNonSortColumn()
        Try
            For Each oColumn As clsColumn In oGridlist.Columns
                oColumn.CanSort = False
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNonSortColumn ", ex.Message)
        End Try
    End Sub


#End Region

#Region "Private Sub Refresh"
    ''' <summary>
    ''' Writes each warrant's text and every cell colour into its grid row. Unlike the other subs,
    ''' failures are rethrown to the caller, so ws_ReturnValueCompleted reports them.
    ''' </summary>
    Private Sub RefreshTextMatrix()
        Dim intRow As Integer
        Dim MyColor As Drawing.Color
        Dim iBoardlot As Integer = 1
        Try
            For i As Integer = 0 To oListOfWarrant.ListOfWarrant.Count - 1
                intRow = i + 1
                With oListOfWarrant.ListOfWarrant.Item(i)
                    ' iBoardlot starts at 1 and is only replaced when volume is shown in lots
                    ' multiplied out, so with DisplayVolume True every row shows raw AccVol.
                    If Not DisplayVolume Then
                        iBoardlot = .Boardlot
                    End If
                    oGridlist.TextMatrix(intRow, WarrantColumn.Symbol) = .Symbol
                    oGridlist.TextMatrix(intRow, WarrantColumn.Last) = .Last
                    oGridlist.TextUnderlineMatrix(intRow, WarrantColumn.Last) = True
                    ' Without a previous close or IPO price there is no base for a change, so
                    ' "N/A" is shown and the Chg cell loses its underline.
                    If .Prev = 0 AndAlso .IPOPrice = 0 Then
                        oGridlist.TextMatrix(intRow, WarrantColumn.Chg) = "N/A"
                        oGridlist.TextMatrix(intRow, WarrantColumn.PChg) = "N/A"
                        oGridlist.TextUnderlineMatrix(intRow, WarrantColumn.Chg) = False
                    Else
                        oGridlist.TextMatrix(intRow, WarrantColumn.Chg) = .Chg
                        oGridlist.TextMatrix(intRow, WarrantColumn.PChg) = .PChg
                        oGridlist.TextUnderlineMatrix(intRow, WarrantColumn.Chg) = True
                    End If

                    oGridlist.TextMatrix(intRow, WarrantColumn.PerDiscountPremium) = .PerDiscountPremium
                    oGridlist.TextMatrix(intRow, WarrantColumn.PerPremiumOnBS) = .PerPremiumOnBS
                    oGridlist.TextMatrix(intRow, WarrantColumn.InOutMoney) = .InOutMoney
                    oGridlist.TextMatrix(intRow, WarrantColumn.AccVol) = FormatNumber((.AccVol * iBoardlot), 0, TriState.True, TriState.UseDefault, TriState.UseDefault)
                    oGridlist.TextMatrix(intRow, WarrantColumn.AccVal) = .AccVal
                    oGridlist.TextMatrix(intRow, WarrantColumn.AvgVal5) = .AvgVal5
                    oGridlist.TextMatrix(intRow, WarrantColumn.RemainDay) = .RemainDay
                    oGridlist.TextMatrix(intRow, WarrantColumn.ExpirationDate) = .ExpirationDate


                    ' Example: Last 2.50, Prev 2.40, Ceiling 3.10, Floor 1.70 gives the up colour.
                    ' Prev 0 with IPO price 1.00 and Last 1.20 also gives up, compared against the
                    ' IPO price. Last equal to Ceiling gives the ceiling colour whatever the
                    ' previous close.
                    If .Last = 0 OrElse (.Prev = 0 AndAlso .IPOPrice = 0) Then
                        MyColor = m_NoChgColor
                    ElseIf .Last = .Ceiling Then
                        MyColor = m_CeilingColor
                    ElseIf .Last = .Floor Then
                        MyColor = m_FloorColor
                    ElseIf .Prev <> 0 Then
                        MyColor = GetCompareColor(.Prev, .Last)
                    ElseIf .IPOPrice <> 0 Then
                        MyColor = GetCompareColor(.IPOPrice, .Last)
                    Else
                        MyColor = m_NoChgColor
                    End If

                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.Symbol) = MyColor
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.Last) = MyColor
                    If .Prev = 0 AndAlso .IPOPrice = 0 Then
                        oGridlist.ForeColorMatrix(intRow, WarrantColumn.Chg) = m_NoChgColor
                        oGridlist.ForeColorMatrix(intRow, WarrantColumn.PChg) = m_NoChgColor
                    Else
                        oGridlist.ForeColorMatrix(intRow, WarrantColumn.Chg) = GetCompareColor(0, .Chg)
                        oGridlist.ForeColorMatrix(intRow, WarrantColumn.PChg) = GetCompareColor(0, .PChg)
                    End If
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.PerDiscountPremium) = GetCompareColor(0, .PerDiscountPremium)
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.PerPremiumOnBS) = m_NormalColor
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.InOutMoney) = GetCompareColor(0, .InOutMoney)
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.AccVol) = m_VolumeColor
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.AccVal) = m_ValueColor
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.AvgVal5) = m_AvgColor
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.RemainDay) = m_DateTimeColor
                    oGridlist.ForeColorMatrix(intRow, WarrantColumn.ExpirationDate) = m_DateTimeColor

                End With


            Next
        Catch ex As Exception
            Throw New Exception(" Sub PainDataToGrid " & ex.Message)
        End Try

    End Sub
#End Region

#Region "Private Sub Initial"

    ''' <summary>
    ''' Fills ComboBoxValue from strComboWarrantValue and selects the caption for the current
    ''' WarrantValue.
    ''' </summary>
    Public Sub InitialComboWarrantValue()
        Dim strValue As String
        Dim sBuilder As New StringBuilder
        Try
            If strComboWarrantValue <> "" Then
                strValue = strComboWarrantValue
                Dim strSet() As String = Split(strComboWarrantValue, ";")
                ComboBoxValue.Items.Clear()
                ComboBoxValue.Items.AddRange(strSet)
                If ComboBoxValue.Items.Count > 0 Then
                    ' OrElse stops before the numeric comparison when WarrantValue is not numeric,
                    ' so a missing or text value becomes 0 without an exception.
                    If Not IsNumeric(WarrantValue) OrElse WarrantValue <= 0 Then
                        WarrantValue = 0
                    End If
                    ComboBoxValue.Sorted = True
                    ' Selecting the item raises ComboBoxValue_SelectedValueChanged, which writes
                    ' the code back into WarrantValue.
                    ComboBoxValue.SelectedItem = GetWarrantValueByInt(WarrantValue)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialSymbolType ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills ComboBoxType with "ALL" first, then one clsWarrantType per share type that is also
    ''' flagged as a warrant, and selects the current type.
    ''' </summary>
    Public Sub InitialComboWarrantType()
        Try
            If (Not dictShareType Is Nothing) AndAlso (Not dictShareTypeIsWarrant Is Nothing) Then
                ComboBoxType.Items.Clear()
                ComboBoxType.Items.Add("ALL")
                For Each strType As String In dictShareType.Keys
                    If dictShareTypeIsWarrant.Contains(strType) Then
                        Dim oWarrantType As New clsWarrantType
                        oWarrantType.ShareType = strType
                        oWarrantType.ShareTitle = dictShareType(strType)
                        ComboBoxType.Items.Add(oWarrantType)
                    End If
                Next
                If ComboBoxType.Items.Count > 0 Then
                    ' With no type chosen yet, "W" is preferred when it is a known warrant type;
                    ' otherwise the last entry of dictShareTypeIsWarrant is used.
                    If WarrantType = "" Then
                        If dictShareType.ContainsKey("W") AndAlso dictShareTypeIsWarrant.Contains("W") Then
                            WarrantType = "W"
                        ElseIf dictShareTypeIsWarrant.Count > 0 Then
                            WarrantType = dictShareTypeIsWarrant.Item(dictShareTypeIsWarrant.Count - 1)
                        End If
                    End If
                    ComboBoxType.Sorted = True
                    ' The combo shows the title for the type, or "ALL" when WarrantType is not a
                    ' known code.
                    If dictShareType.ContainsKey(WarrantType) Then
                        ComboBoxType.Text = dictShareType.Item(WarrantType)
                    Else
                        ComboBoxType.Text = "ALL"
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialSymbolType ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Adds the intRow empty data rows and sets their alignment: Symbol left, all other columns
    ''' right. Columns must already exist, so this runs after DrawHeadGrid.
    ''' </summary>
    Private Sub DrawRow()
        Try
            With oGridlist
                For Drow As Byte = 1 To intRow
                    .AddItem("")
                    .TextAlignMatrix(Drow, WarrantColumn.Symbol) = StockGridList.TextAlign.CENTER_LEFT
                    .TextAlignMatrix(Drow, WarrantColumn.Last) = StockGridList.TextAlign.Right_CENTER
                    .TextAlignMatrix(Drow, WarrantColumn.Chg) = StockGridList.TextAlign.Right_CENTER
                    .TextAlignMatrix(Drow, WarrantColumn.PChg) = StockGridList.TextAlign.Right_CENTER
                    .TextAlignMatrix(Drow, WarrantColumn.PerDiscountPremium) = StockGridList.TextAlign.Right_CENTER
                    .TextAlignMatrix(Drow, WarrantColumn.PerPremiumOnBS) = StockGridList.TextAlign.Right_CENTER
                    .TextAlignMatrix(Drow, WarrantColumn.InOutMoney) = StockGridList.TextAlign.Right_CENTER

                    .TextAlignMatrix(Drow, WarrantColumn.AccVol) = StockGridList.TextAlign.Right_CENTER
                    .TextAlignMatrix(Drow, WarrantColumn.AccVal) = StockGridList.TextAlign.Right_CENTER
                    .TextAlignMatrix(Drow, WarrantColumn.AvgVal5) = StockGridList.TextAlign.Right_CENTER

                    .TextAlignMatrix(Drow, WarrantColumn.RemainDay) = StockGridList.TextAlign.Right_CENTER
                    .TextAlignMatrix(Drow, WarrantColumn.ExpirationDate) = StockGridList.TextAlign.Right_CENTER
                Next

            End With


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawRow ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Adds the columns in Dcol order 1 to intCol. Cells are later addressed by WarrantColumn
    ''' value, so each enum value must equal the Dcol at which its column is added here; for example
    ''' RemainDay must be 8 and AccVol 9.
    ''' </summary>
    Private Sub DrawHeadGrid()
        Try
            With oGridlist
                For Dcol As Single = 1 To Me.intCol
                    If Dcol = 1 Then
                        .AddColumn(WarrantColumn.Symbol.ToString, GetWidthColumnByName(WarrantColumn.Symbol.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(WarrantColumn.Symbol.ToString, GetWidthColumnByName(WarrantColumn.Symbol.ToString), StockGridList.TypeColumnSort.Text)
                    ElseIf Dcol = 2 Then
                        .AddColumn(WarrantColumn.Last.ToString, GetWidthColumnByName(WarrantColumn.Last.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(WarrantColumn.Last.ToString, GetWidthColumnByName(WarrantColumn.Last.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 3 Then
                        .AddColumn(WarrantColumn.Chg.ToString, GetWidthColumnByName(WarrantColumn.Chg.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(WarrantColumn.Chg.ToString, GetWidthColumnByName(WarrantColumn.Chg.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 4 Then
                        .AddColumn(GetNameColumnByEnum(WarrantColumn.PChg.ToString), GetWidthColumnByName(WarrantColumn.PChg.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(GetNameColumnByEnum(WarrantColumn.PChg.ToString), GetWidthColumnByName(WarrantColumn.PChg.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 5 Then
                        .AddColumn(GetNameColumnByEnum(WarrantColumn.PerDiscountPremium.ToString), GetWidthColumnByName(WarrantColumn.PerDiscountPremium.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(GetNameColumnByEnum(WarrantColumn.PerDiscountPremium.ToString), GetWidthColumnByName(WarrantColumn.PerDiscountPremium.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 6 Then
                        .AddColumn(GetNameColumnByEnum(WarrantColumn.PerPremiumOnBS.ToString), GetWidthColumnByName(WarrantColumn.PerPremiumOnBS.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(GetNameColumnByEnum(WarrantColumn.PerPremiumOnBS.ToString), GetWidthColumnByName(WarrantColumn.PerPremiumOnBS.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 7 Then
                        .AddColumn(GetNameColumnByEnum(WarrantColumn.InOutMoney.ToString), GetWidthColumnByName(WarrantColumn.InOutMoney.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(GetNameColumnByEnum(WarrantColumn.InOutMoney.ToString), GetWidthColumnByName(WarrantColumn.InOutMoney.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 9 Then
                        .AddColumn(WarrantColumn.AccVol.ToString, GetWidthColumnByName(WarrantColumn.AccVol.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(WarrantColumn.AccVol.ToString, GetWidthColumnByName(WarrantColumn.AccVol.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 10 Then
                        .AddColumn(GetNameColumnByEnum(WarrantColumn.AccVal.ToString), GetWidthColumnByName(WarrantColumn.AccVal.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(GetNameColumnByEnum(WarrantColumn.AccVal.ToString), GetWidthColumnByName(WarrantColumn.AccVal.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 11 Then
                        .AddColumn(GetNameColumnByEnum(WarrantColumn.AvgVal5.ToString), GetWidthColumnByName(WarrantColumn.AvgVal5.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(GetNameColumnByEnum(WarrantColumn.AvgVal5.ToString), GetWidthColumnByName(WarrantColumn.AvgVal5.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 8 Then
                        .AddColumn(GetNameColumnByEnum(WarrantColumn.RemainDay.ToString), GetWidthColumnByName(WarrantColumn.RemainDay.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(GetNameColumnByEnum(WarrantColumn.RemainDay.ToString), GetWidthColumnByName(WarrantColumn.RemainDay.ToString), StockGridList.TypeColumnSort.Numeric)
                    ElseIf Dcol = 12 Then
                        .AddColumn(GetNameColumnByEnum(WarrantColumn.ExpirationDate.ToString), GetWidthColumnByName(WarrantColumn.ExpirationDate.ToString), m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.CENTER_LEFT)
                        .InitialEditColumn(GetNameColumnByEnum(WarrantColumn.ExpirationDate.ToString), GetWidthColumnByName(WarrantColumn.ExpirationDate.ToString), StockGridList.TypeColumnSort.Numeric)
                    End If
                    .FontBoldMatrix(0, Dcol) = True
                Next
                .PolygonColor = m_FontHeaderColor


                ' The second ColumnBorder3D assignment below replaces this one.
                .ColumnBorder3D = Border3DStyle.Adjust
                .PictureBox = PictureBox1
                .AutoScrollBar = True
                .ColumnHeaderVisible = True
                .CanSelectionRow = False
                .CanResizeColumn = True
                .ColumnBorder3D = Border3DStyle.RaisedInner
                .CanSwapColumn = False
                ' Header clicks do not re-sort; the data keeps the order it arrived in.
                .CanSortByColumn = False
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadGrid ", ex.Message)
        End Try
    End Sub

#End Region

#Region "Methode"

    Private Sub SetEnableControl(ByVal bEnable As Boolean)
        Try
            ComboBoxValue.Enabled = bEnable
            ComboBoxType.Enabled = bEnable
            btnOK.Enabled = bEnable
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetEnableControl ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Empties the warrant list and every cell's text, but leaves colours and underlines in place
    ''' until the next refresh rewrites them. It does nothing before the control is loaded.
    ''' </summary>
    Private Sub ClearGridlist()
        Try
            If bLoaded Then
                oListOfWarrant.ListOfWarrant.Clear()
                For Drow As Integer = 1 To intRow
                    For Dcol As Byte = 1 To intCol
                        oGridlist.TextMatrix(Drow, Dcol) = ""
                    Next
                Next
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridlist", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets WarrantValue to "0" only when the selected item matches this exact text; otherwise the
    ''' value from the combo handler is kept.
    ''' </summary>
    Private Sub InnitialParamWarrantValue()
        Try
            If ComboBoxValue.SelectedItem = "%Discount(D)/Premium(P)" Then
                WarrantValue = "0"
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InnitialParamSymbolType ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the share-type part of the request as quoted codes. Example: selecting the type "W"
    ''' gives "'W'"; selecting "ALL" (a plain string) lists every clsWarrantType item, e.g.
    ''' "'W','X'", with the trailing comma removed by Mid; no items gives "".
    ''' </summary>
    Private Sub InnitialParamWarrantType()
        Try
            If (ComboBoxType.SelectedItem IsNot Nothing) AndAlso (TypeOf (ComboBoxType.SelectedItem) Is clsWarrantType) Then
                Dim oWarrantType As clsWarrantType
                oWarrantType = ComboBoxType.SelectedItem
                WarrantType = "'" & oWarrantType.ShareType & "'"
            Else
                WarrantType = ""
                For Each obj As Object In ComboBoxType.Items
                    If (obj IsNot Nothing AndAlso TypeOf (obj) Is clsWarrantType) Then
                        Dim oWarrantType As clsWarrantType
                        oWarrantType = obj
                        WarrantType = WarrantType & "'" & oWarrantType.ShareType & "',"
                    End If
                Next
                If WarrantType <> "" Then
                    WarrantType = Mid(WarrantType, 1, Len(WarrantType) - 1)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InnitialParamSymbolType ", ex.Message)
        End Try
    End Sub

#Region "Get Web Services"
    ''' <summary>
    ''' Order matters: controls are disabled and the grid cleared before the parameters are read
    ''' from the combos and the request starts, and the loading events come last.
    ''' </summary>
    Private Sub GetWebServices()
        Try
            ' bGetWs is False while a request is in flight. It is cleared here before the
            ' async call and set back in the Finally block of ws_ReturnValueCompleted, or in
            ' the Catch below if starting the call fails, so a second click during loading
            ' does nothing.
            If bGetWs Then
                bGetWs = False
                SetEnableControl(False)
                ClearGridlist()
                oGridlist.SetDefaultScrollBar()
                InnitialParamWarrantValue()
                InnitialParamWarrantType()
                ' The third argument is the ranking code, the quoted type list and DateNow joined
                ' by "|", for example "0|'W'|" followed by the date.
                ws.ReturnValueAsync(KeyAuth, "0038", WarrantValue & "|" & WarrantType & "|" & DateNow)
                RaiseEvent StartGetWs("", "SET")
                RaiseEvent EnabledLoading()
            End If
        Catch ex As Exception
            bGetWs = True
            SetEnableControl(True)
            RaiseEvent SendErrorMsg("Sub GetWebServices ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The reply is rows separated by "|" and fields separated by ";", read at fixed positions 0 to
    ''' 16 with the symbol decoded. A row with too few fields or a field that does not convert
    ''' throws: rows parsed before it stay in the list, but RefreshTextMatrix is not reached, so the
    ''' grid stays blank. Reading e.Result throws if the call failed, which is reported the same
    ''' way.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            ' An empty reply adds no rows, so the grid stays cleared and only repaints.
            If e.Result <> "" Then
                Dim strGrid() As String = e.Result.Split(New Char() {"|"c})
                Dim arrFields As String()
                For i As Integer = 0 To UBound(strGrid)
                    arrFields = strGrid(i).Split(New Char() {";"c})
                    oWarrant = New clsWarrant()
                    With oWarrant
                        .Symbol = oEncryptDecrypt.Decode(arrFields(0))
                        .Last = arrFields(1)
                        .Chg = arrFields(2)
                        .PChg = arrFields(3)
                        .PerDiscountPremium = arrFields(4)
                        .PerPremiumOnBS = arrFields(5)
                        .InOutMoney = arrFields(6)
                        .AccVol = arrFields(7)
                        .AccVal = arrFields(8)
                        .AvgVal5 = arrFields(9)
                        .Prev = arrFields(10)
                        ' The IPO price is looked up only when there is no previous close, which
                        ' is the only case where the colour rules use it.
                        If .Prev = 0 Then
                            .IPOPrice = GetIPO(.Symbol)
                        End If
                        .Ceiling = arrFields(12)
                        .Floor = arrFields(13)
                        .Boardlot = CInt(arrFields(14))
                        .RemainDay = arrFields(15)
                        .ExpirationDate = arrFields(16)
                    End With
                    oListOfWarrant.ListOfWarrant.Add(oWarrant)
                Next
                RefreshTextMatrix()
                SetSortColumn()
                SetNonSortColumn()
            End If
            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", ex.Message)
        Finally
            RaiseEvent ItemChanged()
            RaiseEvent LoadComplete("", "SET")
            RaiseEvent DisabledLoading()
            bGetWs = True
            SetEnableControl(True)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Runs once. Columns must exist before rows, and appearance is applied before the first
    ''' request; bLoaded is set only after that, so setters called earlier just store their values
    ''' and ClearGridlist skips the first request.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                InitialComboWarrantValue()
                InitialComboWarrantType()
                DrawHeadGrid()
                DrawRow()
                SetFontSize()
                SetFontName()
                SetBgColor()
                SetBorderColor()
                SetSortHeaderBgColor()
                GetWebServices()
                bLoaded = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("wcTop30Warrant Sub LoadControl ", ex.Message)
        End Try
    End Sub
#End Region


#End Region


#Region "User Control Event"

    Private Sub wcTop30Warrant_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Forwards wheel scrolling to the grid, which manages its own scroll bar.
    ''' </summary>
    Private Sub wcTop30Warrant_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        Try
            If Not oGridlist Is Nothing Then
                oGridlist.OnMouseWheel(sender, e)
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

#End Region


#Region "Control Event"
    ''' <summary>
    ''' Keeps WarrantValue in step with the chosen caption; an unknown caption gives "".
    ''' </summary>
    Private Sub ComboBoxValue_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxValue.SelectedValueChanged
        Try
            WarrantValue = GetWarrantValueByStr(ComboBoxValue.SelectedItem)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBoxValue_SelectedValueChanged ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' "ALL" is a plain string, not a clsWarrantType, so choosing it clears WarrantType and a
    ''' request then covers every listed type.
    ''' </summary>
    Private Sub ComboBoxType_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxType.SelectedValueChanged
        Try
            If Not ComboBoxType.SelectedItem Is Nothing AndAlso (TypeOf (ComboBoxType.SelectedItem) Is clsWarrantType) Then
                Dim oWarrantType As clsWarrantType
                oWarrantType = ComboBoxType.SelectedItem
                WarrantType = oWarrantType.ShareType
            Else
                WarrantType = ""
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ComboBoxType_SelectedValueChanged ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Combo text is only checked while a request is pending; in that case GetWebServices would
    ''' ignore the click anyway because bGetWs is False.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            RaiseEvent Active()
            If Not bGetWs Then
                If ComboBoxValue.Text = "" OrElse ComboBoxType.Text = "" Then Exit Sub
            End If
            GetWebServices()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub btnOK_Click ", ex.Message)
        End Try
    End Sub

#Region "PictureBox Event"

    ''' <summary>
    ''' A double-click on a data row that has a symbol passes the symbol and the clicked column
    ''' number to the host; header row 0 and empty rows are ignored.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            ' OnMouseDown hit-tests the point and updates RowSel and ColSel; False means nothing
            ' usable was hit.
            If oGridlist.OnMouseDown(e.X, e.Y) = False Then Exit Sub
            Dim Symbol As String = ""
            Dim Row As Integer = 0
            Dim Column As Integer = 0
            Row = oGridlist.RowSel
            Column = oGridlist.ColSel

            If Row = 0 Then Exit Sub
            Symbol = oGridlist.TextMatrix(Row, WarrantColumn.Symbol)
            If Not Symbol = "" Then
                RaiseEvent DoubleClickColumn(Symbol, Column)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A mouse-down on any of these controls marks this control as the active one for the host.
    ''' </summary>
    Private Sub lblSelect_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBoxValue.MouseDown, _
                                                                                                                    Panel2.MouseDown, _
                                                                                                                    Panel1.MouseDown, _
                                                    lblSelect.MouseDown, lblType.MouseDown, ComboBoxType.MouseDown
        RaiseEvent Active()
    End Sub

    ''' <summary>
    ''' Right-click raises OpenWith with the row's symbol in upper case, or "" on an empty row or
    ''' the header. Left-click on a Symbol cell raises Drag with the symbol and its current price
    ''' colour. Nothing happens while a request is pending.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            PictureBox1.Focus()
            RaiseEvent Active()
            If oGridlist.OnMouseDown(e.X, e.Y) = False Then Exit Sub
            If bGetWs = True Then
                If Not oGridlist Is Nothing Then
                    Dim Row As Byte = oGridlist.RowSel
                    Dim Column As Byte = oGridlist.ColSel
                    If Not Row = 0 Then


                        If e.Button = MouseButtons.Right Then
                            If Not oGridlist.TextMatrix(Row, WarrantColumn.Symbol) = "" Then
                                RaiseEvent OpenWith(oGridlist.TextMatrix(Row, WarrantColumn.Symbol).Trim.ToUpper)
                            Else
                                RaiseEvent OpenWith("")
                            End If
                        ElseIf e.Button = MouseButtons.Left AndAlso Column = WarrantColumn.Symbol AndAlso Not oGridlist.TextMatrix(Row, WarrantColumn.Symbol) = "" Then
                            RaiseEvent Drag(oGridlist.TextMatrix(Row, WarrantColumn.Symbol), oGridlist.ForeColorMatrix(Row, WarrantColumn.Symbol))
                        End If
                    Else
                        RaiseEvent OpenWith("")
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub
#End Region

#Region "oGridlist Event"
    ''' <summary>
    ''' Shows a hand cursor only over non-empty Last or Chg cells in rows 1 to intRow, matching the
    ''' underlined cells; everywhere else the cursor is the default.
    ''' </summary>
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Try
            If Not bGetWs Then Exit Sub

            RaiseEvent MouseLeaveColumn(False)
            If Not (Row < 1 OrElse Row > intRow) Then
                If Col = WarrantColumn.Last OrElse Col = WarrantColumn.Chg Then
                    If oGridlist.TextMatrix(Row, Col) <> "" Then
                        PictureBox1.Cursor = Cursors.Hand
                    Else
                        PictureBox1.Cursor = Cursors.Default
                    End If
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridlist_MouseLeave ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passes non-numeric cell text, such as a symbol or a caption, to the host and sends "" for
    ''' numbers and empty cells. Numbers with thousands separators such as "25,000" still count as
    ''' numeric. Cursor handling matches oGridlist_MouseLeave.
    ''' </summary>
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        Try
            If Not bGetWs Then Exit Sub

            If Not oGridlist.TextMatrix(Row, Col) = "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col).Trim)
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If Not (Row < 1 OrElse Row > intRow) Then
                If Col = WarrantColumn.Last OrElse Col = WarrantColumn.Chg Then
                    If oGridlist.TextMatrix(Row, Col) <> "" Then
                        PictureBox1.Cursor = Cursors.Hand
                    Else
                        PictureBox1.Cursor = Cursors.Default
                    End If
                Else
                    PictureBox1.Cursor = Cursors.Default
                End If
            Else
                PictureBox1.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)
        End Try
    End Sub

#End Region


#End Region

#Region "Declare Language"
    ''' <summary>
    ''' Decodes the symbol field of each reply row in ws_ReturnValueCompleted.
    ''' </summary>
    Private oEncryptDecrypt As New EncryptCharacter
#End Region

End Class
